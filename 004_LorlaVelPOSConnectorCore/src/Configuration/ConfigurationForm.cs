/*
 * Loads the connector settings into three built-in tabs (device, local engine, custom URLs) and
 * adds extra tabs built from IConfigPage types found in sibling POSConnector.*.dll files. Each
 * save path writes to ConnectorSettings.Current, calls Save, passes the settings to
 * Client.UpdateSettings and in most cases re-registers with Client.RegisterAsync. Locking resolves
 * a grid URL, requests an access token from a KeyDispenser with the typed domain and key, and
 * stores that token encrypted. Plug-in pages receive this form as IConfiguration and can call
 * ConfigChanged, which makes a user-initiated close return DialogResult.OK.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading.Tasks;
using System.Windows.Forms;
using lorlaVel.Connectors;
using LorlaVel.Controls;
using lorlaVel.Utilities;
using LorlaVel.VSFramework;

namespace LorlaVel.POSConnector.Core.Configuration
{
    /// <summary>
    /// The configuration form
    /// </summary>
    /// <seealso cref="System.Windows.Forms.Form" />
    /// <seealso cref="LorlaVel.POSConnector.Core.Configuration.IConfiguration" />
    public partial class ConfigurationForm : Form, IConfiguration
    {
        /// <summary>
        /// Passed as the first argument to GetAccessKeyAsync, together with the device key typed on
        /// the device tab.
        /// </summary>
        private const string ConnectorKey = "<connector-key>";

        /// <summary>
        /// Set by ConfigChanged after a successful lock, after a URL save, or by a plug-in page,
        /// and read only in FormClosing.
        /// </summary>
        private bool _configChanged;

        /// <summary>
        /// Initializes a new instance of the <see cref="ConfigurationForm"/> class.
        /// </summary>
        /// <param name="client">The client.</param>
        public ConfigurationForm(ILoyaltyClient client)
        {
            // The client is required because the load code and every save handler call into it.
            Guard.NotNull(client, nameof(client));

            Client = client;
            InitializeComponent();
        }

        /// <summary>
        /// Gets the client.
        /// </summary>
        public ILoyaltyClient Client { get; }

        private void ConfigurationForm_Load(object sender, EventArgs e)
        {
            // The built-in tabs are filled before the plug-in tabs are appended, so plug-in tabs
            // always come after the three designer tabs.
            LoadDeviceKeyPage();
            LoadLocalEnginePage();
            LoadCustomUrlPage();

            Assembly assembly = Assembly.GetExecutingAssembly();
            string fullDir = Path.GetDirectoryName(assembly.Location);
            string assemblyName = Path.GetFileName(assembly.Location);
            // This assembly's own file is left out by a case-insensitive file-name comparison, so
            // only other POSConnector.*.dll files in the same directory are scanned.
            List<string> files = Directory.GetFiles(fullDir, "POSConnector.*.dll")
                .Where(f => !Path.GetFileName(f).Equals(assemblyName, StringComparison.OrdinalIgnoreCase)).ToList();

            foreach (string file in files)
            {
                IEnumerable<IConfigPage> pages = GetConfigPages(file);

                // Sorting by PageNumber applies within one file only. Files are taken in the order
                // GetFiles returns them, so file A with pages 2 and 1 followed by file B with page
                // 0 yields the tabs A1, A2, B0.
                foreach (var page in pages.OrderBy(p => p.PageNumber))
                {
                    configTabControl.TabPages.Add(page.Page);
                }
            }
        }

        private void LoadDeviceKeyPage()
        {
            domainText.Text = ConnectorSettings.Current.LoginDomain;
            keyText.Text = ConnectorSettings.Current.DeviceKey;
            // Only one of the two buttons stays clickable, matching the client's current Enabled
            // state.
            if (Client.Enabled)
            {
                enableDeviceButton.Enabled = false;
            }
            else
            {
                disableDeviceButton.Enabled = false;
            }

            // A whitespace-only access key is treated as having no key.
            if (ConnectorSettings.Current.AccessKey.Trim().Length > 0)
            {
                lockedLabel.Visible = true;
            }
        }

        private void LoadLocalEnginePage()
        {
            localEngineUrllText.Text = ConnectorSettings.Current.LocalEngineUrl;
        }

        private void LoadCustomUrlPage()
        {
            domainUrlText.Text = ConnectorSettings.Current.OverrideDomainUrl;
            loyaltyUrlText.Text = ConnectorSettings.Current.OverrideLoyaltyUrl;
            gridUrlText.Text = ConnectorSettings.Current.OverrideGridUrl;
            orderUrlText.Text = ConnectorSettings.Current.OverrideOrderUrl;
            posSnippetUrlText.Text = ConnectorSettings.Current.OverridePOSSnippetUrl;
        }

        public bool IsManager { get; set; }

        /// <summary>
        /// The query is lazy, so page construction happens as Load enumerates it. A type whose
        /// public constructor does not take an IConfiguration gives null through CreatePage and is
        /// filtered out.
        /// </summary>
        private IEnumerable<IConfigPage> GetConfigPages(string fullFilePath)
        {
            Assembly asm = Assembly.LoadFrom(fullFilePath);

            // ReSharper disable once RedundantCaseLabel
            switch (asm)
            {
                case null:
                    return Enumerable.Empty<IConfigPage>();

                default:
                    // ReSharper restore RedundantCaseLabel
                    return asm.GetTypes()
                        .Where(t => typeof(IConfigPage).IsAssignableFrom(t))
                        .Select(CreatePage)
                        .Where(p => p != null);
            }
        }

        private IConfigPage CreatePage(Type type)
        {
            // Each page is handed this form as its IConfiguration, which lets it set the accept
            // button, find the owner window and mark the configuration as changed.
            return type.GetConstructor(new[] { typeof(IConfiguration) })?.Invoke(new object[] { this }) as IConfigPage;
        }

        /// <summary>
        /// The settings are saved to disk, the confirmation is shown, and only after the user
        /// dismisses it is the client updated and re-registered.
        /// </summary>
        private async void SaveLocalEngine_Click(object sender, EventArgs e)
        {
            ConnectorSettings.Current.LocalEngineUrl = localEngineUrllText.Text;
            ConnectorSettings.Current.Save();

            MessageBox.Show(this, "Settings saved.", "lorlaVel POS Connector", MessageBoxButtons.OK,
                MessageBoxIcon.Information);

            Client.UpdateSettings(ConnectorSettings.Current);
            await Client.RegisterAsync().ConfigureAwait(true);
        }

        /// <summary>
        /// An async void wrapper that matches the EventHandler signature; the work is done in the
        /// Task-returning method.
        /// </summary>
        private async void EnableDeviceButton_ClickAsync(object sender, EventArgs e)
        {
            await EnableDeviceButton_ClickImplAsync(sender, e);
        }

        private async Task EnableDeviceButton_ClickImplAsync(object sender, EventArgs e)
        {
            if (MessageBox.Show(@"Are you sure you want to enable lorlaVel features?", @"lorlaVel POS Connector",
                    MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) ==
                DialogResult.No)
            {
                return;
            }

            // Nothing happens if the client is already enabled. Saving OverrideDisable as false
            // makes the enabled state persist in the settings.
            if (!Client.Enabled)
            {
                Client.EnableProcessing();
                enableDeviceButton.Enabled = false;
                disableDeviceButton.Enabled = true;
                SetAndSaveOverrideDisable(false);
                await Client.RegisterAsync().ConfigureAwait(true);
            }
        }

        private async void DisableDeviceButton_ClickAsync(object sender, EventArgs e)
        {
            await DisableDeviceButton_ClickImplAsync(sender, e);
        }

        private async Task DisableDeviceButton_ClickImplAsync(object sender, EventArgs e)
        {
            if (MessageBox.Show(@"Are you sure you want to disable lorlaVel features?", @"lorlaVel POS Connector",
                    MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) ==
                DialogResult.No)
            {
                return;
            }

            // The disable branch runs whenever Enabled is true, which covers EnabledAndOnline. If
            // the client is neither enabled nor online, it is only re-registered, and the buttons
            // and settings stay unchanged.
            if (Client.EnabledAndOnline || Client.Enabled)
            {
                Client.DisableProcessing();
                disableDeviceButton.Enabled = false;
                enableDeviceButton.Enabled = true;
                SetAndSaveOverrideDisable(true);
            }
            else if (!Client.Online)
            {
                await Client.RegisterAsync().ConfigureAwait(true);
            }
        }

        /// <summary>
        /// Persists the settings before passing them to the client, the same order the other save
        /// paths use.
        /// </summary>
        private void SetAndSaveOverrideDisable(bool disable)
        {
            ConnectorSettings.Current.OverrideDisable = disable;
            ConnectorSettings.Current.Save();
            Client.UpdateSettings(ConnectorSettings.Current);
        }

        private async void LockDeviceButton_ClickAsync(object sender, EventArgs e)
        {
            await LockDeviceButton_ClickImplAsync(sender, e).ConfigureAwait(true);
        }

        private async Task LockDeviceButton_ClickImplAsync(object sender, EventArgs e)
        {
            // The confirmation is asked only when an access key is stored. The comparison is with
            // an exact empty string, so a whitespace-only key still prompts.
            if (ConnectorSettings.Current.AccessKey != "" && MessageBox.Show(
                    @"Connector is already locked.  Are you sure you want to connect to a different device?",
                    @"lorlaVel POS Connector",
                    MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) ==
                DialogResult.No)
            {
                return;
            }

            try
            {
                // LockDeviceAsync returns null after it has already shown its own rejection
                // message, so nothing is saved in that case.
                string s = await LockDeviceAsync().ConfigureAwait(true);

                // user cancel process?
                if (s == null)
                {
                    return;
                }

                // The device key and login domain are stored exactly as typed; only the returned
                // token is encrypted before it is stored.
                EncryptDecrypt encDec = new EncryptDecrypt();
                ConnectorSettings.Current.DeviceKey = keyText.Text;
                ConnectorSettings.Current.LoginDomain = domainText.Text;
                ConnectorSettings.Current.AccessKey = encDec.EncryptData(s);
                ConnectorSettings.Current.Save();
                // Notify user
                MessageBox.Show(this, "Device Key Locked.", "lorlaVel POS Connector", MessageBoxButtons.OK,
                    MessageBoxIcon.Information);
                Client.UpdateSettings(ConnectorSettings.Current);

                // An exception from saving, updating the client or registering is caught below and
                // reported with the same message.
                await Client.RegisterAsync().ConfigureAwait(true);

                // The configuration is marked as changed only after registration has completed.
                ConfigChanged();
            }
            catch (Exception)
            {
                MessageBox.Show(this, "This device key could not be saved.", "lorlaVel POS Connector",
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// Obtains an encrypted key used to access the grid.
        /// </summary>
        /// <returns>Encrypted key.</returns>
        private async Task<string> LockDeviceAsync()
        {
            try
            {
                string domain = domainText.Text;
                // The grid URL is resolved before the KeyDispenser is built, because the dispenser
                // needs both the domain and that URL.
                string gridUrl = await GetGridServiceUrlAsync();
                KeyDispenser kd = new KeyDispenser(domain, gridUrl);

                string secureToken = await kd.GetAccessKeyAsync(ConnectorKey, keyText.Text).ConfigureAwait(true);
                return secureToken;
            }
            catch (Exception ex)
            {
                // Any failure, including failure to resolve the grid URL, is shown with its
                // details and turned into a null result.
                GARLAVEXMessageBox.Show(this, "This device key was not accepted.", "lorlaVel POS Connector", ex.Message,
                    ex.InnerException, GARLAVEXMessageBoxButtons.OK, GARLAVEXMessageBoxIcon.Exclamation,
                    GARLAVEXMessageBoxDefaultButton.Button1);
                return null;
            }
        }

        /// <summary>
        /// Obtains the grid service URL from the lorlaVel domain
        /// </summary>
        /// <returns></returns>
        private async Task<string> GetGridServiceUrlAsync()
        {
            // This reads the grid URL text box, not the saved settings, so an unsaved override on
            // the custom URL tab still takes effect here.
            if (!string.IsNullOrWhiteSpace(gridUrlText.Text))
            {
                return gridUrlText.Text;
            }

            // Without a grid override, the service URLs are fetched for the login domain from the
            // domain URL text box, or from the built-in default when that box is blank.
            ServiceUrlResponse urls = await lorlaVelService.GetServiceUrlsAsync(domainText.Text,
                string.IsNullOrWhiteSpace(domainUrlText.Text) ? "https://domain.rewards.example" : domainUrlText.Text).ConfigureAwait(true);

            return urls.GridApiUrl;
        }

        /// <summary>
        /// Validates the domain settings
        /// </summary>
        public bool ValidateSettings()
        {
            // The check uses the saved settings rather than the text boxes, and returns true only
            // when the access key, login domain and device key are all non-blank.
            if (string.IsNullOrWhiteSpace(ConnectorSettings.Current.AccessKey))
            {
                return false;
            }

            if (string.IsNullOrWhiteSpace(ConnectorSettings.Current.LoginDomain))
            {
                return false;
            }

            if (string.IsNullOrWhiteSpace(ConnectorSettings.Current.DeviceKey))
            {
                return false;
            }

            return true;
        }

        private async void saveUrlButton_Click(object sender, EventArgs e)
        {
            // All five overrides are saved together from their text boxes, so a blank box stores a
            // blank override.
            ConnectorSettings.Current.OverrideDomainUrl = domainUrlText.Text;
            ConnectorSettings.Current.OverrideLoyaltyUrl = loyaltyUrlText.Text;
            ConnectorSettings.Current.OverrideGridUrl = gridUrlText.Text;
            ConnectorSettings.Current.OverrideOrderUrl = orderUrlText.Text;
            ConnectorSettings.Current.OverridePOSSnippetUrl = posSnippetUrlText.Text;
            ConnectorSettings.Current.Save();

            // Here the client re-registers before the confirmation is shown, the reverse of the
            // order in the local engine handler.
            Client.UpdateSettings(ConnectorSettings.Current);
            await Client.RegisterAsync().ConfigureAwait(true);

            MessageBox.Show(this, "Settings saved.", "lorlaVel POS Connector", MessageBoxButtons.OK,
                MessageBoxIcon.Information);

            ConfigChanged();
        }

        private void DevicePage_Enter(object sender, EventArgs e)
        {
            // Each tab's Enter handler points AcceptButton at that tab's main button, so pressing
            // Enter triggers the button for the visible tab.
            AcceptButton = lockDeviceButton;
        }

        private void CustomUrlPage_Enter(object sender, EventArgs e)
        {
            AcceptButton = saveUrlButton;
        }

        private void LocalEnginePage_Enter(object sender, EventArgs e)
        {
            AcceptButton = saveLocalEngineButton;
        }

        /// <inheritdoc />
        public IWin32Window GetOwnerWindow()
        {
            return this;
        }

        /// <inheritdoc />
        public Form GetOwnerForm()
        {
            return this;
        }

        /// <inheritdoc />
        public void ConfigChanged()
        {
            _configChanged = true;
        }

        /// <inheritdoc />
        public void SetAcceptButton(Button button)
        {
            AcceptButton = button;
        }

        /// <inheritdoc />
        /// <remarks>Each page saves through its own buttons; the form has no OK button to update.</remarks>
        public void UpdateButtonState()
        {
        }

        /// <inheritdoc />
        /// <remarks>This form hosts no extension objects.</remarks>
        public object RequestExtensionObject(string title)
        {
            return null;
        }

        private void ConfigurationForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Only a close started by the user after a change sets OK; in every other case
            // DialogResult is left as it was.
            if (e.CloseReason == CloseReason.UserClosing && _configChanged)
            {
                DialogResult = DialogResult.OK;
            }
        }

        private void Form_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
            {
                Close();
            }
        }

        protected override bool ProcessDialogKey(Keys keyData)
        {
            // Escape with no modifier keys is handled here, so it closes the form even when a
            // child control has focus; returning true marks the key as handled.
            if (ModifierKeys == Keys.None && keyData == Keys.Escape)
            {
                Close();
                return true;
            }

            return base.ProcessDialogKey(keyData);
        }
    }
}
