/*
 * Builds a settings tab where an administrator edits the database server, database name, user and
 * password, tests the connection and runs a database update. CreatePage must run first, because it
 * creates every control the other page methods read. LoadPage then fills the boxes from the shared
 * DataAccessSettings.Current object. ValidateOK copies the typed values into that shared object
 * only after a connection opens. ProcessOK saves the object, while ProcessCancel reloads it and so
 * discards unsaved in-memory edits. Each text change re-checks that all four fields are non-blank
 * and enables or disables both buttons to match.
 */
using System;
using System.Windows.Forms;
using System.Data.SqlClient;

using LorlaVel.VSFramework.Configuration;
using LorlaVel.VSFramework.Data;
using LorlaVel.VSFramework.Base.Data;
using LorlaVel.VSFramework.Mapper;
using LorlaVel.POSConnector.RMS;
using LorlaVel.POSConnector.Core;

namespace LorlaVel.POSConnector
{
    /// <summary>
    /// Registered as the "Database" configuration page, marked admin-only and visible to other
    /// extensions.
    /// </summary>
    [ExtensionConfigPage("Database", RequireAdmin=true, ExposeToOtherExtensions=true)]
    public class DatabaseConfigTab 
    {
        /// <summary>
        /// Host configuration object; it supplies the owner window for the progress dialog and is
        /// told to refresh its own buttons when text changes.
        /// </summary>
        private IConfiguration _config;
        private TabPage _page;
        private Label _lblServer;
        private Label _lblDatabase;
        private Label _lblUser;
        private Label _lblPassword;
        private Button _btnUpdateDB;
        private Button _btnTestConnection;
        private TextBox _txtServer;
        private TextBox _txtDatabase;
        private TextBox _txtUser;
        private TextBox _txtDBPassword;

        public DatabaseConfigTab(IConfiguration config)
        {
            _config = config;
        }

     
        /// <summary>
        /// Creates the controls and wires their events; call it once before LoadPage, since the
        /// control fields hold null until then. Layout is suspended while the ten controls are
        /// placed and resumed at the end, so the page lays out once. Tab order runs Server,
        /// Database, User, Password, Test, Update (TabIndex 1, 3, 5, 7, 8, 9).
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

            _page.SuspendLayout();

            //
            // _btnUpdateDB
            // 
            _btnUpdateDB.Location = new System.Drawing.Point(298, 46);
            _btnUpdateDB.Name = "btnUpdateDB";
            _btnUpdateDB.Size = new System.Drawing.Size(87, 25);
            _btnUpdateDB.TabIndex = 9;
            _btnUpdateDB.Text = "Update";
            _btnUpdateDB.UseVisualStyleBackColor = true;
            _btnUpdateDB.Click += new EventHandler(UpdateDB_Click);

            // 
            // _btnTestConnection
            // 
            _btnTestConnection.Location = new System.Drawing.Point(298, 13);
            _btnTestConnection.Name = "btnTestConnection";
            _btnTestConnection.Size = new System.Drawing.Size(87, 25);
            _btnTestConnection.TabIndex = 8;
            _btnTestConnection.Text = "Test";
            _btnTestConnection.UseVisualStyleBackColor = true;
            _btnTestConnection.Click += new EventHandler(TestConnection_Click);

            // 
            // _txtDBPassword
            // 
            _txtDBPassword.Location = new System.Drawing.Point(96, 99);
            _txtDBPassword.Name = "txtDBPassword";
            // Masks the password on screen with asterisks; Text still holds the plain value that
            // the other methods read.
            _txtDBPassword.PasswordChar = '*';
            _txtDBPassword.Size = new System.Drawing.Size(182, 22);
            _txtDBPassword.TabIndex = 7;
            _txtDBPassword.TextChanged += new EventHandler(txt_TextChanged);
            // Focus handler selects the whole value so typing replaces it rather than appending.
            _txtDBPassword.Enter += new EventHandler(txt_Enter);

            // 
            // _lblPassword
            // 
            _lblPassword.AutoSize = true;
            _lblPassword.Location = new System.Drawing.Point(28, 102);
            _lblPassword.Name = "lblPassword";
            _lblPassword.Size = new System.Drawing.Size(58, 14);
            _lblPassword.TabIndex = 6;
            _lblPassword.Text = "Password";

            // 
            // _txtUser
            // 
            _txtUser.Location = new System.Drawing.Point(96, 71);
            _txtUser.Name = "txtUser";
            _txtUser.Size = new System.Drawing.Size(182, 22);
            _txtUser.TabIndex = 5;
            _txtUser.TextChanged += new EventHandler(txt_TextChanged);
            _txtUser.Enter += new EventHandler(txt_Enter);

            // 
            // _lblUser
            // 
            _lblUser.AutoSize = true;
            _lblUser.Location = new System.Drawing.Point(28, 74);
            _lblUser.Name = "lblUser";
            _lblUser.Size = new System.Drawing.Size(31, 14);
            _lblUser.TabIndex = 4;
            _lblUser.Text = "User";

            // 
            // _txtDatabase
            // 
            _txtDatabase.Location = new System.Drawing.Point(96, 43);
            _txtDatabase.Name = "txtDatabase";
            _txtDatabase.Size = new System.Drawing.Size(182, 22);
            _txtDatabase.TabIndex = 3;
            _txtDatabase.TextChanged += new EventHandler(txt_TextChanged);
            _txtDatabase.Enter += new EventHandler(txt_Enter);

            // 
            // _lblDatabase
            // 
            _lblDatabase.AutoSize = true;
            _lblDatabase.Location = new System.Drawing.Point(28, 46);
            _lblDatabase.Name = "lblDatabase";
            _lblDatabase.Size = new System.Drawing.Size(57, 14);
            _lblDatabase.TabIndex = 2;
            _lblDatabase.Text = "Database";

            // 
            // _txtServer
            // 
            _txtServer.Location = new System.Drawing.Point(96, 15);
            _txtServer.Name = "txtServer";
            _txtServer.Size = new System.Drawing.Size(182, 22);
            _txtServer.TabIndex = 1;
            _txtServer.TextChanged += new EventHandler(txt_TextChanged);
            _txtServer.Enter += new EventHandler(txt_Enter);

            // 
            // _lblServer
            // 
            _lblServer.AutoSize = true;
            _lblServer.Location = new System.Drawing.Point(28, 18);
            _lblServer.Name = "lblServer";
            _lblServer.Size = new System.Drawing.Size(42, 14);
            _lblServer.TabIndex = 0;
            _lblServer.Text = "Server";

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
            // Font is an ambient property, so child controls that set no font of their own take
            // this one.
            _page.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            _page.Padding = new Padding(3, 4, 3, 4);
            _page.Name = "tabDatabase";
            _page.Text = "Database";

            _page.ResumeLayout(false);
            _page.PerformLayout();

            return _page;
        }
        /// <summary>
        /// Copies the current in-memory settings into the boxes. Each assignment that changes a
        /// box's Text raises TextChanged, which refreshes the buttons. The final UpdateButtonStates
        /// call covers the case where no text changed, such as settings that are empty like the new
        /// boxes.
        /// </summary>
        public void LoadPage()
        {
            _txtServer.Text = DataAccessSettings.Current.Server;
            _txtDatabase.Text = DataAccessSettings.Current.Database;
            _txtUser.Text = DataAccessSettings.Current.UserName;
            _txtDBPassword.Text = DataAccessSettings.Current.ReadablePassword;
            UpdateButtonStates();
        }

        #region Private UI methods
        /// <summary>
        /// Test and Update are enabled or disabled together, and only enabled when EnableOK passes.
        /// </summary>
        private void UpdateButtonStates()
        {
            bool settingsOK = EnableOK();

            _btnTestConnection.Enabled = settingsOK;
            _btnUpdateDB.Enabled = settingsOK;
        }
        #endregion

        #region ConfigPage Overrides

        /// <summary>
        /// Returns true only when all four boxes hold something other than whitespace, so " "
        /// counts as empty. Trimming is only for this test; the untrimmed text is what the
        /// connection string and settings receive.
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
        /// Builds a connection string from the typed values and tries to open it. Only if Open
        /// succeeds are the values copied into DataAccessSettings.Current, and nothing reaches
        /// storage until ProcessOK. On any exception the message is shown and false is returned,
        /// leaving the shared settings as they were.
        /// </summary>
        public bool ValidateOK()
        {
            string connectionString = DataAccessSettings.BuildConnectionString(_txtServer.Text, _txtDatabase.Text, _txtUser.Text, _txtDBPassword.Text, 60);
            SqlConnection myConn = new SqlConnection(connectionString);
            
            try
            {
                myConn.Open();
                DataAccessSettings.Current.Server = _txtServer.Text;
                DataAccessSettings.Current.Database = _txtDatabase.Text;
                DataAccessSettings.Current.UserName = _txtUser.Text;
                DataAccessSettings.Current.ReadablePassword = _txtDBPassword.Text;
                return true;
            }
            catch (Exception connectException)
            {
                MessageBox.Show(string.Format("Unable to connect to database.  {0}", connectException.Message), "lorlaVel");
                return false;
            }
        }

        /// <summary>
        /// Persists whatever DataAccessSettings.Current holds, including values copied in by
        /// ValidateOK or UpdateDB_Click.
        /// </summary>
        public bool ProcessOK()
        {
            DataAccessSettings.Current.Save();
            
            return true;
        }

        /// <summary>
        /// Reloads the settings from storage, dropping in-memory edits made by ValidateOK or
        /// UpdateDB_Click since the last save.
        /// </summary>
        public void ProcessCancel()
        {
            DataAccessSettings.Current.Load();
        }

        #endregion

        #region client events

        /// <summary>
        /// Makes the same connection attempt as ValidateOK but only reports the result; the shared
        /// settings are not touched.
        /// </summary>
        void TestConnection_Click(object sender, EventArgs e)
        {
            string connectionString = DataAccessSettings.BuildConnectionString(_txtServer.Text, _txtDatabase.Text, _txtUser.Text, _txtDBPassword.Text, 60);
            SqlConnection myConn = new SqlConnection(connectionString);
            
            try
            {
                myConn.Open();
                MessageBox.Show("Successfully connected.", "lorlaVel");
            }
            catch (Exception connectException)
            {
                MessageBox.Show(string.Format("Unable to connect.  {0}", connectException.Message), "lorlaVel");
            }
        }

        /// <summary>
        /// Copies the typed values into the shared settings before the update runs. They stay there
        /// even when the update fails, until ProcessCancel reloads or ProcessOK saves them.
        /// </summary>
        void UpdateDB_Click(object sender, EventArgs e)
        {
            bool success = false;

            try
            {
                DataAccessSettings.Current.Server = _txtServer.Text;
                DataAccessSettings.Current.Database = _txtDatabase.Text;
                DataAccessSettings.Current.UserName = _txtUser.Text;
                DataAccessSettings.Current.ReadablePassword = _txtDBPassword.Text;

                // The progress window is shown owned by the host window, and its UpdateProgress
                // method is the callback the update reports through. The using block disposes the
                // window whether or not the update throws.
                using (DatabaseProgress progress = new DatabaseProgress())
                {
                    progress.Show(_config.GetOwnerWindow());
                    DataConnector.UpdateProgress p = new DataConnector.UpdateProgress(progress.UpdateProgress);
                    success = DataConnector.Current.UpdateDatabase(p);
                    progress.Close();
                }

            }
            catch (Exception connectException)
            {
                success = false;
                // Any exception from the copy or the update is logged as Critical, and success is
                // forced to false so the failure message is shown.
                VSFramework.Logging.Logger.LogException(VSFramework.Logging.LogCategory.Critical, connectException, "DatabaseConfig - Update Database");
            }

            if (success)
            {
                MessageBox.Show("Database upgrade completed successfully.", "lorlaVel Database Configuration");
            }
            else
            {
                MessageBox.Show("Database upgrade failed.  Check log for details..", "lorlaVel Database Configuration");
            }
        }

        /// <summary>
        /// A change in any of the four boxes tells the host to re-evaluate its buttons, then
        /// refreshes this page's Test and Update buttons.
        /// </summary>
        void txt_TextChanged(object sender, System.EventArgs e)
        {
            _config.UpdateButtonState();
            UpdateButtonStates();
        }

        void txt_Enter(object sender, System.EventArgs e)
        {
            ((TextBox)sender).SelectAll();
        }

        #endregion

        #region IExtensionPage implementation

        /// <summary>
        /// Checks the shared settings rather than the text boxes, so it works without the page
        /// having been created. It uses IsNullOrEmpty, so a whitespace-only value passes here
        /// although EnableOK would reject it.
        /// </summary>
        public bool ValidateConfiguration()
        {
            if (string.IsNullOrEmpty(DataAccessSettings.Current.UserName))
                return false;
            if (string.IsNullOrEmpty(DataAccessSettings.Current.ReadablePassword))
                return false;
            if (string.IsNullOrEmpty(DataAccessSettings.Current.Server))
                return false;
            if (string.IsNullOrEmpty(DataAccessSettings.Current.Database))
                return false;

            return true;
        }
        #endregion


    }
}
