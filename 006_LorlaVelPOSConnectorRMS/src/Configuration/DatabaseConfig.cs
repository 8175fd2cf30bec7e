/*
 * Builds the Database tab of a configuration window, which edits the server, database, user and
 * password held in DataConnector.Current.DataAccessFactory.CurrentSettings. The first read of Page
 * creates the controls once, then LoadPage copies the current settings into the text boxes. Every
 * text change re-runs UpdateButtonStates, so Save, Update and Test are enabled only while all four
 * boxes hold non-blank text. Save writes the boxes back into the shared settings, persists them
 * and notifies the IConfiguration owner. Update also writes the boxes into the settings, then runs
 * UpdateDatabase behind a progress window. Test builds its own Npgsql connection from the box
 * values and does not assign the settings.
 */
using System;
using System.Windows.Forms;

using LorlaVel.POSConnector.Core.Configuration;
using LorlaVel.VSFramework;
using LorlaVel.VSFramework.Base.Data;
using LorlaVel.VSFramework.Data;
using IConfiguration = LorlaVel.POSConnector.Core.IConfiguration;

namespace LorlaVel.POSConnector.RMS.Configuration
{
    /// <summary>
    /// Configuration page that holds the tab's controls as fields; none of them exist until Page is
    /// first read.
    /// </summary>
    public class DatabaseConfig : IConfigPage
    {
        /// <summary>
        /// CurrentPassword returns this value in place of the box text when the box holds exactly
        /// PasswordHolder.
        /// </summary>
        private string _originalPassword;
        /// <summary>
        /// Owner that is told about saves through ConfigChanged and is handed the Save button each
        /// time the tab is entered.
        /// </summary>
        private IConfiguration _configuration;
        private TabPage _page;
        private System.Windows.Forms.Label _serverLabel;
        private System.Windows.Forms.Label _databaseLabel;
        private System.Windows.Forms.Label _userLabel;
        private System.Windows.Forms.Label _passwordLabel;
        private System.Windows.Forms.Button _saveButton;
        private System.Windows.Forms.Button _updateButton;
        private System.Windows.Forms.Button _testButton;
        private System.Windows.Forms.TextBox _serverText;
        private System.Windows.Forms.TextBox _databaseText;
        private System.Windows.Forms.TextBox _userText;
        private System.Windows.Forms.TextBox _passwordText;

        private static readonly string PasswordHolder = "B194597FB4845072";

        /// <summary>
        /// Password used by SaveButtonOnClick. If the box text equals PasswordHolder exactly,
        /// _originalPassword is returned. Any other text, including an empty box, is returned as
        /// typed.
        /// </summary>
        private string CurrentPassword
        {
            get { return _passwordText.Text == PasswordHolder ? _originalPassword : _passwordText.Text; }
        }

        /// <summary>
        /// Only stores the owner. Controls are built later, on the first read of Page, so no
        /// handler can run before then.
        /// </summary>
        public DatabaseConfig(IConfiguration configuration)
        {
            _configuration = configuration;
        }

        public int PageNumber { get { return 1; } }

        public TabPage Page
        {
            get
            {
                // Only the first read builds the page and loads the settings. Later reads return
                // the same TabPage, so they do not reload values into the boxes.
                if(_page == null)
                    _page = CreatePage();

                return _page;
            }
        }

        /// <summary>
        /// Creates every control, lays it out, wires its handlers and only then calls LoadPage.
        /// This order matters because setting the box text fires TextChanged, and that handler
        /// touches all three buttons and all four boxes.
        /// </summary>
        private TabPage CreatePage()
        {
            _page = new TabPage();
            _databaseLabel = new System.Windows.Forms.Label();
            _serverLabel = new System.Windows.Forms.Label();
            _userLabel = new System.Windows.Forms.Label();
            _passwordLabel = new System.Windows.Forms.Label();
            _updateButton = new System.Windows.Forms.Button();
            _testButton = new System.Windows.Forms.Button();
            _saveButton = new System.Windows.Forms.Button();
            _serverText = new System.Windows.Forms.TextBox();
            _databaseText = new System.Windows.Forms.TextBox();
            _userText = new System.Windows.Forms.TextBox();
            _passwordText = new System.Windows.Forms.TextBox();
            // Suspended layout is resumed at the end of the method, after all controls are added,
            // so layout runs once instead of once per property change.
            _page.SuspendLayout();
            // 
            // saveButton
            // 
            _saveButton.Location = new System.Drawing.Point(306, 20);
            _saveButton.Name = "saveButton";
            _saveButton.Size = new System.Drawing.Size(112, 36);
            _saveButton.TabIndex = 10;
            _saveButton.Text = "Save";
            _saveButton.UseVisualStyleBackColor = true;
            _saveButton.Click += new System.EventHandler(this.SaveButtonOnClick);
            // 
            // updateButton
            // 
            _updateButton.Location = new System.Drawing.Point(202, 135);
            _updateButton.Name = "updateButton";
            _updateButton.Size = new System.Drawing.Size(87, 31);
            _updateButton.TabIndex = 9;
            _updateButton.Text = "Update";
            _updateButton.UseVisualStyleBackColor = true;
            _updateButton.Click += new System.EventHandler(this.UpdateDB_Click);
            // 
            // testButton
            // 
            _testButton.Location = new System.Drawing.Point(107, 135);
            _testButton.Name = "testButton";
            _testButton.Size = new System.Drawing.Size(87, 31);
            _testButton.TabIndex = 8;
            _testButton.Text = "Test";
            _testButton.UseVisualStyleBackColor = true;
            _testButton.Click += new System.EventHandler(this.TestConnection_Click);
            // 
            // passwordText
            // 
            _passwordText.Location = new System.Drawing.Point(107, 105);
            _passwordText.Name = "passwordText";
            _passwordText.Size = new System.Drawing.Size(182, 22);
            _passwordText.TabIndex = 7;
            // Masks the typed characters. The Text property still returns the real value, which is
            // what CurrentPassword and the test connection read.
            _passwordText.UseSystemPasswordChar = true;
            // All four text boxes share the same TextChanged and Enter handlers, so button states
            // and select-all behave the same in each box.
            _passwordText.TextChanged += new System.EventHandler(this.TextCtl_TextChanged);
            _passwordText.Enter += new System.EventHandler(this.TextCtl_Enter);
            // 
            // passwordLabel
            // 
            _passwordLabel.AutoSize = true;
            _passwordLabel.Location = new System.Drawing.Point(33, 108);
            _passwordLabel.Name = "passwordLabel";
            _passwordLabel.Size = new System.Drawing.Size(58, 14);
            _passwordLabel.TabIndex = 6;
            _passwordLabel.Text = "Password";
            // 
            // userText
            // 
            _userText.Location = new System.Drawing.Point(107, 77);
            _userText.Name = "userText";
            _userText.Size = new System.Drawing.Size(182, 22);
            _userText.TabIndex = 5;
            _userText.TextChanged += new System.EventHandler(this.TextCtl_TextChanged);
            _userText.Enter += new System.EventHandler(this.TextCtl_Enter);
            // 
            // userLabel
            // 
            _userLabel.AutoSize = true;
            _userLabel.Location = new System.Drawing.Point(33, 80);
            _userLabel.Name = "userLabel";
            _userLabel.Size = new System.Drawing.Size(31, 14);
            _userLabel.TabIndex = 4;
            _userLabel.Text = "User";
            // 
            // databaseText
            // 
            _databaseText.Location = new System.Drawing.Point(107, 49);
            _databaseText.Name = "databaseText";
            _databaseText.Size = new System.Drawing.Size(182, 22);
            _databaseText.TabIndex = 3;
            _databaseText.TextChanged += new System.EventHandler(this.TextCtl_TextChanged);
            _databaseText.Enter += new System.EventHandler(this.TextCtl_Enter);
            // 
            // databaseLabel
            // 
            _databaseLabel.AutoSize = true;
            _databaseLabel.Location = new System.Drawing.Point(33, 52);
            _databaseLabel.Name = "databaseLabel";
            _databaseLabel.Size = new System.Drawing.Size(57, 14);
            _databaseLabel.TabIndex = 2;
            _databaseLabel.Text = "Database";
            // 
            // serverText
            // 
            _serverText.Location = new System.Drawing.Point(107, 21);
            _serverText.Name = "serverText";
            _serverText.Size = new System.Drawing.Size(182, 22);
            _serverText.TabIndex = 1;
            _serverText.TextChanged += new System.EventHandler(this.TextCtl_TextChanged);
            _serverText.Enter += new System.EventHandler(this.TextCtl_Enter);
            // 
            // serverLabel
            // 
            _serverLabel.AutoSize = true;
            _serverLabel.Location = new System.Drawing.Point(33, 24);
            _serverLabel.Name = "serverLabel";
            _serverLabel.Size = new System.Drawing.Size(42, 14);
            _serverLabel.TabIndex = 0;
            _serverLabel.Text = "Server";
            // 
            // tabDatabase
            // 
            _page.Controls.Add(_saveButton);
            _page.Controls.Add(_updateButton);
            _page.Controls.Add(_testButton);
            _page.Controls.Add(_passwordText);
            _page.Controls.Add(_passwordLabel);
            _page.Controls.Add(_userText);
            _page.Controls.Add(_userLabel);
            _page.Controls.Add(_databaseText);
            _page.Controls.Add(_databaseLabel);
            _page.Controls.Add(_serverText);
            _page.Controls.Add(_serverLabel);
            // Controls that do not set their own font use the page font, so this one setting
            // styles every label, box and button on the tab.
            _page.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            _page.Padding = new System.Windows.Forms.Padding(3, 4, 3, 4);
            _page.Name = "tabDatabase";
            _page.Text = "Database";
            // Runs on every entry into the tab, not only the first, and passes the Save button to
            // _configuration.SetAcceptButton.
            _page.Enter += (sender, args) => { _configuration.SetAcceptButton(_saveButton); };
            _page.ResumeLayout(false);
            _page.PerformLayout();
            // Loads the settings after the handlers are attached. LoadPage also calls
            // UpdateButtonStates directly, which covers boxes whose text does not change and
            // therefore raise no TextChanged.
            LoadPage();
            return _page;
        }

        /// <summary>
        /// Copies the four boxes into the shared settings, sending the password through
        /// CurrentPassword, then calls Save and ConfigChanged. If Save throws, ConfigChanged is
        /// never reached.
        /// </summary>
        private void SaveButtonOnClick(object sender, EventArgs eventArgs)
        {
            DataConnector.Current.DataAccessFactory.CurrentSettings.Server = _serverText.Text;
            DataConnector.Current.DataAccessFactory.CurrentSettings.Database = _databaseText.Text;
            DataConnector.Current.DataAccessFactory.CurrentSettings.UserName = _userText.Text;
            DataConnector.Current.DataAccessFactory.CurrentSettings.ReadablePassword = CurrentPassword;
            DataConnector.Current.DataAccessFactory.CurrentSettings.Save();
            _configuration.ConfigChanged();
        }

        private void LoadPage()
        {
            _serverText.Text = DataConnector.Current.DataAccessFactory.CurrentSettings.Server;
            _databaseText.Text = DataConnector.Current.DataAccessFactory.CurrentSettings.Database;
            _userText.Text = DataConnector.Current.DataAccessFactory.CurrentSettings.UserName;
            // The box receives the readable saved password. It shows masked, and any edit replaces
            // it outright.
            _passwordText.Text = DataConnector.Current.DataAccessFactory.CurrentSettings.ReadablePassword;
            UpdateButtonStates();
        }

        private void UpdateButtonStates()
        {
            // One flag drives all three buttons, so they are always enabled or disabled together.
            var shouldEnable = ShouldEnableButtons();
            _saveButton.Enabled = shouldEnable;
            _updateButton.Enabled = shouldEnable;
            _testButton.Enabled = shouldEnable;
        }

        /// <summary>
        /// All three buttons stay disabled until the server, database, user and password boxes
        /// contain non-blank text.
        /// </summary>
        private bool ShouldEnableButtons()
        {
            // Trim makes whitespace count as empty. For example, a server box of three spaces
            // trims to length 0 and disables every button.
            if (_serverText.Text.Trim().Length == 0)
                return false;

            if (_databaseText.Text.Trim().Length == 0)
                return false;

            if (_userText.Text.Trim().Length == 0)
                return false;

            if (_passwordText.Text.Trim().Length == 0)
                return false;

            return true;
        }

        private void TestConnection_Click(object sender, EventArgs e)
        {
            // Built only from the raw box text, with 60 as the last argument. The shared settings
            // are neither read nor changed by a test.
            var cnxString = DataAccessSettings.BuildConnectionString(_serverText.Text, _databaseText.Text, _userText.Text, _passwordText.Text, 60);
            // The connection string is the data layer's (PostgreSQL, the RMS database stand-in).
            var cnx = new Npgsql.NpgsqlConnection(cnxString);

            try
            {
                // Any exception from Open, including a bad server name or bad credentials, is
                // caught below and its message is shown.
                cnx.Open();
                MessageBox.Show("Successfully connected.", "lorlaVel");
            }
            catch (Exception ex)
            {
                MessageBox.Show($"Unable to connect.  {ex.Message}", @"lorlaVel");
            }
        }

        /// <summary>
        /// Copies the box values into the shared settings before UpdateDatabase is called. Any
        /// exception in the whole sequence is reported as the same failure message.
        /// </summary>
        private void UpdateDB_Click(object sender, EventArgs e)
        {
            var upgradeSuccessful = false;

            try
            {
                DataConnector.Current.DataAccessFactory.CurrentSettings.Server = _serverText.Text;
                DataConnector.Current.DataAccessFactory.CurrentSettings.Database = _databaseText.Text;
                DataConnector.Current.DataAccessFactory.CurrentSettings.UserName = _userText.Text;
                DataConnector.Current.DataAccessFactory.CurrentSettings.ReadablePassword = _passwordText.Text;

                using (var dbProgress = new DatabaseProgress())
                {
                    // Shows the progress window owned by the page's parent, then passes
                    // dbProgress.UpdateProgress to UpdateDatabase as its progress callback.
                    dbProgress.Show(_page.Parent);
                    upgradeSuccessful = DataConnector.Current.UpdateDatabase(dbProgress.UpdateProgress);
                    dbProgress.Close();
                }
            }
            catch (Exception)
            {
                // The exception itself is discarded. Only the generic failure message below
                // reaches the user.
                upgradeSuccessful = false;
            }
            if (upgradeSuccessful)
            {
                MessageBox.Show("Database upgrade completed successfully.", "lorlaVel Database Configuration");
            }
            else
            {
                MessageBox.Show("Database upgrade failed.  Check log for details..", "lorlaVel Database Configuration");
            }
        }

        private void TextCtl_TextChanged(object sender, EventArgs e)
        {
            UpdateButtonStates();
        }

        /// <summary>
        /// Selects all of a box's text when it gains focus, so typing replaces the whole value
        /// instead of inserting into it.
        /// </summary>
        private void TextCtl_Enter(object sender, EventArgs e)
        {
            (sender as TextBox)?.SelectAll();
        }
    }
}
