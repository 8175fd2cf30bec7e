/*
 * Shows and edits the database connection settings (server, database, user, password) on a tab
 * page of a host configuration form. CreatePage must run first, because LoadPage, EnableOK,
 * ValidateOK, ProcessOK and the event handlers all read the text boxes it creates. LoadPage fills
 * the boxes from the shared current data access settings. Each edit refreshes both the host's
 * buttons and this tab's Test and Update buttons through EnableOK. ValidateOK and the Test button
 * try a SQL connection built from the typed values; ProcessOK and the Update button write those
 * values back into the same shared settings object.
 */
using LorlaVel.POSConnector.Core;
using LorlaVel.VSFramework.Base.Configuration;
using LorlaVel.VSFramework.Base.Data;
using LorlaVel.VSFramework.Configuration;
using LorlaVel.VSFramework.Data;
using LorlaVel.VSFramework.Forms;
using LorlaVel.VSFramework.Logging;
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Data.SqlClient;

namespace LorlaVel.POSConnector.RMS.Configuration
{
    #region CLASS DatabaseConfigTab: Tab for changing database values for the POS Extension
	
    [ExtensionConfigPage("Database", RequireAdmin = true, ExposeToOtherExtensions = true, PageNumber = 1)]
    public class DatabaseConfigTab
    {
        #region Private Members

        //Reference to to the Configuration Form
        IConfiguration _config = null;

        /// <summary>
        /// Holds the page built by the latest CreatePage call and stays null until that call.
        /// </summary>
        TabPage _page = null;

        Label _lblServer;
        Label _lblDatabase;
        Label _lblUser;
        Label _lblPassword;

        /// <summary>
        /// Both buttons are enabled or disabled together by UpdateButtonStates, based on EnableOK.
        /// </summary>
        Button _btnUpdateDB;
        Button _btnTestConnection;

        /// <summary>
        /// The validation, save and test methods read these boxes directly, so calling any of them
        /// before CreatePage hits null fields.
        /// </summary>
        TextBox _txtServer;
        TextBox _txtDatabase;
        TextBox _txtUser;
        TextBox _txtDBPassword;

        #endregion

        #region PUBLIC METHODS

        /// <summary>
        /// The host configuration is kept for two uses: its owner window parents the progress
        /// dialog, and its button state is refreshed on every edit.
        /// </summary>
        public DatabaseConfigTab(IConfiguration config)
        {
            _config = config;
        }
        /// <summary>
        /// Each call builds a fresh set of controls and replaces every field, so handlers and reads
        /// always refer to the latest page.
        /// </summary>
        public TabPage CreatePage()
        {
            _page = new TabPage();

            _lblDatabase = new Label();
            _lblServer = new Label();
            _lblUser = new Label();
            _lblPassword = new Label();
            _btnUpdateDB = new Button();
            _btnTestConnection = new Button();
            _txtServer = new TextBox();
            _txtDatabase = new TextBox();
            _txtUser = new TextBox();
            _txtDBPassword = new TextBox();

            // Layout stays suspended while all ten controls are configured and added, then it
            // resumes and runs once at the end.
            _page.SuspendLayout();
            
            // 
            // _btnUpdateDB
            // 
            _btnUpdateDB.Location = new System.Drawing.Point(298, 46);
            _btnUpdateDB.Name = "btnUpdateDB";
            _btnUpdateDB.Size = new System.Drawing.Size(87, 25);
            // Tab order runs from 0 for the Server label down to 9 for Update, so the Test button
            // (8) is reached before Update.
            _btnUpdateDB.TabIndex = 9;
            _btnUpdateDB.Text = "Update";
            _btnUpdateDB.UseVisualStyleBackColor = true;
            _btnUpdateDB.Click += new System.EventHandler(this.UpdateDB_Click);

            // 
            // _btnTestConnection
            // 
            _btnTestConnection.Location = new Point(298, 13);
            _btnTestConnection.Name = "btnTestConnection";
            _btnTestConnection.Size = new Size(87, 25);
            _btnTestConnection.TabIndex = 8;
            _btnTestConnection.Text = "Test";
            _btnTestConnection.UseVisualStyleBackColor = true;
            _btnTestConnection.Click += new System.EventHandler(this.TestConnection_Click);
            // 
            // _txtDBPassword
            // 
            _txtDBPassword.Location = new Point(96, 99);
            _txtDBPassword.Name = "txtDBPassword";
            // The password comes from ReadablePassword in plain form, so this mask is the only
            // thing hiding it on screen.
            _txtDBPassword.PasswordChar = '*';
            _txtDBPassword.Size = new Size(182, 22);
            _txtDBPassword.TabIndex = 7;
            // All four text boxes share the same two handlers: one revalidates the buttons on
            // every keystroke and one selects all the text on entry.
            _txtDBPassword.TextChanged += new System.EventHandler(this.txt_TextChanged);
            _txtDBPassword.Enter += new System.EventHandler(this.txt_Enter);
            // 
            // _lblPassword
            // 
            _lblPassword.AutoSize = true;
            _lblPassword.Location = new Point(28, 102);
            _lblPassword.Name = "lblPassword";
            _lblPassword.Size = new Size(58, 14);
            _lblPassword.TabIndex = 6;
            _lblPassword.Text = "Password";
            // 
            // _txtUser
            // 
            _txtUser.Location = new Point(96, 71);
            _txtUser.Name = "txtUser";
            _txtUser.Size = new Size(182, 22);
            _txtUser.TabIndex = 5;
            _txtUser.TextChanged += new System.EventHandler(this.txt_TextChanged);
            _txtUser.Enter += new System.EventHandler(this.txt_Enter);
            // 
            // _lblUser
            // 
            _lblUser.AutoSize = true;
            _lblUser.Location = new Point(28, 74);
            _lblUser.Name = "lblUser";
            _lblUser.Size = new Size(31, 14);
            _lblUser.TabIndex = 4;
            _lblUser.Text = "User";
            // 
            // _txtDatabase
            // 
            _txtDatabase.Location = new Point(96, 43);
            _txtDatabase.Name = "txtDatabase";
            _txtDatabase.Size = new Size(182, 22);
            _txtDatabase.TabIndex = 3;
            _txtDatabase.TextChanged += new System.EventHandler(this.txt_TextChanged);
            _txtDatabase.Enter += new System.EventHandler(this.txt_Enter);
            // 
            // _lblDatabase
            // 
            _lblDatabase.AutoSize = true;
            _lblDatabase.Location = new Point(28, 46);
            _lblDatabase.Name = "lblDatabase";
            _lblDatabase.Size = new Size(57, 14);
            _lblDatabase.TabIndex = 2;
            _lblDatabase.Text = "Database";
            // 
            // _txtServer
            // 
            _txtServer.Location = new Point(96, 15);
            _txtServer.Name = "txtServer";
            _txtServer.Size = new Size(182, 22);
            _txtServer.TabIndex = 1;
            _txtServer.TextChanged += new System.EventHandler(this.txt_TextChanged);
            _txtServer.Enter += new System.EventHandler(this.txt_Enter);
            // 
            // _lblServer
            // 
            _lblServer.AutoSize = true;
            _lblServer.Location = new Point(28, 18);
            _lblServer.Name = "lblServer";
            _lblServer.Size = new Size(42, 14);
            _lblServer.TabIndex = 0;
            _lblServer.Text = "Server";

            // tabDatabase
            // 
            _page.Controls.Add(_btnUpdateDB);
            _page.Controls.Add(_btnTestConnection);
            _page.Controls.Add(_txtDBPassword);
            _page.Controls.Add(_lblPassword);
            _page.Controls.Add(_txtUser);
            _page.Controls.Add(_lblUser);
            _page.Controls.Add(_txtDatabase);
            _page.Controls.Add(_lblDatabase);
            _page.Controls.Add(_txtServer);
            _page.Controls.Add(_lblServer);
            _page.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            _page.Padding = new System.Windows.Forms.Padding(3, 4, 3, 4);
            _page.Name = "tabDatabase";
            _page.Text = "Database";
            _page.ResumeLayout(false);
            _page.PerformLayout();
            return _page;
        }
        
        /// <summary>
        /// Requires CreatePage first. Setting Text raises TextChanged only when the value actually
        /// changes, which also refreshes the host's buttons. That is why the explicit call below is
        /// still needed, for example when a box stays empty.
        /// </summary>
        public void LoadPage()
        {
            _txtServer.Text = DataConnector.Current.DataAccessFactory.CurrentSettings.Server;
            _txtDatabase.Text = DataConnector.Current.DataAccessFactory.CurrentSettings.Database;
            _txtUser.Text = DataConnector.Current.DataAccessFactory.CurrentSettings.UserName;
            _txtDBPassword.Text = DataConnector.Current.DataAccessFactory.CurrentSettings.ReadablePassword;

            UpdateButtonStates();
        }

        /// <summary>
        /// The host's OK state is refreshed separately in txt_TextChanged; this method only touches
        /// the tab's own two buttons.
        /// </summary>
        private void UpdateButtonStates()
        {
            //Update State of UpdateDB Button
            bool bEnable = EnableOK();
            _btnTestConnection.Enabled = bEnable;
            _btnUpdateDB.Enabled = bEnable;
        }

        /// <summary>
        /// Always returns true.
        /// </summary>
        public bool DefaultPage()
        {
            return true;
        }

        /// <summary>
        /// Text is trimmed before the length check, so a box that holds only spaces, such as "  ",
        /// counts as empty and disables both buttons.
        /// </summary>
        public bool EnableOK()
        {
            if (_txtServer.Text.Trim().Length == 0)
                return false;

            if (_txtDatabase.Text.Trim().Length == 0)
                return false;

            if (_txtUser.Text.Trim().Length == 0)
                return false;
            if (_txtDBPassword.Text.Trim().Length == 0)
                return false;

            return true;
        }

        /// <summary>
        /// Uses the raw, untrimmed text of all four boxes. It returns true only if a connection
        /// opens, and on any exception it shows the exception message and returns false.
        /// </summary>
        public bool ValidateOK()
        {
            //Check the connection
            SqlConnection connection = new SqlConnection(DataAccessSettings.BuildConnectionString(_txtServer.Text, _txtDatabase.Text, _txtUser.Text, _txtDBPassword.Text, 60));
            try
            {
                connection.Open();
                return true;
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("Unable to connect to database.  {0}", ex.Message, "lorlaVel"));
                return false;
            }
        }

        /// <summary>
        /// Writes the untrimmed box values into the shared settings object before adding it to the
        /// list. It always returns true, so connection checking is left to ValidateOK.
        /// </summary>
        public bool ProcessOK(SettingsList settings)
        {
            DataConnector.Current.DataAccessFactory.CurrentSettings.Server = _txtServer.Text;
            DataConnector.Current.DataAccessFactory.CurrentSettings.Database = _txtDatabase.Text;
            DataConnector.Current.DataAccessFactory.CurrentSettings.UserName = _txtUser.Text;
            DataConnector.Current.DataAccessFactory.CurrentSettings.ReadablePassword = _txtDBPassword.Text;

            settings.AddSettings(DataConnector.Current.DataAccessFactory.CurrentSettings);
            return true;
        }
        #endregion

        #region Private Methods

        /// <summary>
        /// Uses the same connection attempt as ValidateOK, but only reports the result to the user
        /// and leaves the stored settings unchanged.
        /// </summary>
        private void TestConnection_Click(object sender, EventArgs e)
        {
            //Check the connection
            SqlConnection connection = new SqlConnection(DataAccessSettings.BuildConnectionString(_txtServer.Text, _txtDatabase.Text, _txtUser.Text, _txtDBPassword.Text, 60));
            try
            {
                connection.Open();
                MessageBox.Show("Successfully connected.", "lorlaVel");
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("Unable to connect.  {0}", ex.Message, "lorlaVel"));
            }
        }

        private void UpdateDB_Click(object sender, EventArgs e)
        {
            // Starts false, so an exception before UpdateDatabase returns is reported to the user
            // as a failure.
            bool bResult = false;
            try
            {
                // The shared settings take the typed values before the update runs. They stay
                // changed even if the update fails, and ProcessCancel later adds this same object.
                DataConnector.Current.DataAccessFactory.CurrentSettings.Server = _txtServer.Text;
                DataConnector.Current.DataAccessFactory.CurrentSettings.Database = _txtDatabase.Text;
                DataConnector.Current.DataAccessFactory.CurrentSettings.UserName = _txtUser.Text;
                DataConnector.Current.DataAccessFactory.CurrentSettings.ReadablePassword = _txtDBPassword.Text;


                // The using block disposes the progress window even when UpdateDatabase throws and
                // the Close call below is skipped.
                using (DatabaseProgress progress = new DatabaseProgress())
                {
                    progress.Show(_config.GetOwnerWindow());

                    // The progress window's UpdateProgress method is handed in as the callback, so
                    // the update reports its progress through that window.
                    bResult = DataConnector.Current.UpdateDatabase(new LorlaVel.VSFramework.Base.Data.DataConnector.UpdateProgress(progress.UpdateProgress));

                    progress.Close();
                }
            }
            catch (Exception ex)
            {
				// The details go only to the log, which is why the failure message below points
				// the user there.
				Logger.LogException(LogCategory.Error, ex, "DatabaseConfig - Update Database");
                bResult = false;
            }

            if (bResult)
                MessageBox.Show("Database upgrade completed successfully.", "lorlaVel Database Configuration");
            else
                MessageBox.Show("Database upgrade failed.  Check log for details..", "lorlaVel Database Configuration");
        }

        /// <summary>
        /// Refreshes the host's buttons first and then this tab's, so both follow the same edit.
        /// </summary>
        private void txt_TextChanged(object sender, EventArgs e)
        {
            _config.UpdateButtonState();
            UpdateButtonStates();
        }

        /// <summary>
        /// The cast assumes the sender is a TextBox, which holds because this handler is wired only
        /// to the four text boxes.
        /// </summary>
        private void txt_Enter(object sender, EventArgs e)
        {
            //Select all on enter
            ((TextBox)sender).SelectAll();
        }

        /// <summary>
        /// Adds the shared settings object without reading the boxes. If Update was clicked
        /// earlier, that object already holds the values typed at that time.
        /// </summary>
        public void ProcessCancel(SettingsList settings)
        {
            settings.AddSettings(DataConnector.Current.DataAccessFactory.CurrentSettings);
        }

        /// <summary>
        /// Checks the stored shared settings rather than the text boxes, so it works without
        /// CreatePage. It uses IsNullOrEmpty, so a value made only of spaces passes here even
        /// though EnableOK rejects it.
        /// </summary>
        public bool ValidateConfiguration()
        {
            if (string.IsNullOrEmpty(DataConnector.Current.DataAccessFactory.CurrentSettings.UserName))
            {
                return false;
            }

            if (string.IsNullOrEmpty(DataConnector.Current.DataAccessFactory.CurrentSettings.ReadablePassword))
            {
                return false;
            }

            if (string.IsNullOrEmpty(DataConnector.Current.DataAccessFactory.CurrentSettings.Server))
            {
                return false;
            }

            if (string.IsNullOrEmpty(DataConnector.Current.DataAccessFactory.CurrentSettings.Database))
            {
                return false;
            }
            return true;
        }
        #endregion
    }

    #endregion
}
