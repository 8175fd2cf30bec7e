/*
 * Builds and drives the Device page of the configuration dialog, which edits the device key held
 * in ConnectorSettings.Current. CreatePage must run before LoadPage, ValidateOK or the handlers,
 * because they use the controls it creates. ValidateOK writes the key into the shared settings
 * and, for a non-empty key, asks the order processing web service for the current device, keeping
 * its id in DeviceId. ProcessOK saves the settings and ProcessCancel reloads them, which discards
 * whatever ValidateOK wrote.
 */
using System;
using System.Collections.Generic;
using LorlaVel.VSFramework.Configuration;
using LorlaVel.CommonControls;
using LorlaVel.VSFramework.Logging;
using LorlaVel.VSFramework;
using System.Windows.Forms;
using LorlaVel.POSConnector.Core;



namespace LorlaVel.POSConnector
{
    [ExtensionConfigPage("Device", RequireAdmin=true, ExposeToOtherExtensions = true)]
    public class DeviceConfigTab
    {
        IConfiguration _config;

        TabPage _page;
        Label _lbl;
        TextBox _txt;
        Label _disabled;

        /// <summary>
        /// Zero means no device. It is set to zero when the key is empty, when the lookup throws,
        /// or when the service reports no device.
        /// </summary>
        int _deviceId;

        #region Property List

        public int DeviceId
        {
            get { return _deviceId; }
            set { _deviceId = value; }
        }        

        #endregion        

        public DeviceConfigTab(IConfiguration config)
        {
            _config = config;
        }

        public TabPage CreatePage()
        {            
            _page = new TabPage();
            _page.SuspendLayout();
            
            _page.Text = "Device";
            _page.Location = new System.Drawing.Point(4, 23);
            _page.Padding = new System.Windows.Forms.Padding(3);
            _page.Size = new System.Drawing.Size(406, 212);
            _page.UseVisualStyleBackColor = true;
            _page.Name = "tabDevice";

            _lbl = new Label();
            _lbl.Location = new System.Drawing.Point(22, 40);
            _lbl.Text = "Key";
            _lbl.Size = new System.Drawing.Size(27, 14);
            _lbl.TabIndex = 0;
            _lbl.Name = "lblKey";
            _lbl.AutoSize = true;
            _page.Controls.Add(_lbl);

            _txt = new TextBox();
            _txt.Location = new System.Drawing.Point(65, 37);
            _txt.Name = "txtKey";
            _txt.Size = new System.Drawing.Size(283, 22);
            _txt.TabIndex = 1;
            // Selecting all text on entry lets a new key be pasted straight over the old one.
            _txt.Enter += new EventHandler(TextCtl_Entered);
            _txt.TextChanged += new EventHandler(TextCtl_TextChanged);
            _page.Controls.Add(_txt);

            _disabled = new Label();
            _disabled.AutoSize = true;
            _disabled.Location = new System.Drawing.Point(65, 70);
            _disabled.Name = "lblDisabled";
            _disabled.TabIndex = 2;
            _disabled.TabStop = false;
            _disabled.Text = "** Disabled **";
            _page.Controls.Add(_disabled);            

            _page.ResumeLayout(false);
            _page.PerformLayout();          

            return _page;
        }

        public void LoadPage()
        {
            _txt.Text = ConnectorSettings.Current.DeviceKey;            

            // The label is shown only while the key is empty, matching the text-changed handler.
            _disabled.Visible = string.IsNullOrEmpty(_txt.Text);
        }

        void TextCtl_Entered(object sender, EventArgs e)
        {
            if (sender is TextBox)
            {
                ((TextBox)sender).SelectAll();
            }
        }

        void TextCtl_TextChanged(object sender, EventArgs e)
        {
            // Only the key box drives the label, even if this handler is attached to other text
            // boxes.
            if ((sender is TextBox) && (sender == _txt))
            {
                _disabled.Visible = string.IsNullOrEmpty(_txt.Text);
            }
        }

        /// <summary>
        /// Always true, so this page never disables the dialog's OK button.
        /// </summary>
        public bool EnableOK()
        {
            return true;
        }

        /// <summary>
        /// Checks the values held in settings, not the text box. It returns false if either the key
        /// or the password is empty.
        /// </summary>
        public bool ValidateConfiguration()
        {
            if (string.IsNullOrEmpty(ConnectorSettings.Current.DeviceKey))
            {
                return false;
            }

            if (string.IsNullOrEmpty(ConnectorSettings.Current.DevicePassword))
            {
                return false;
            }

            return true;
        }

        public bool ValidateOK()
        {
            // Settings are changed before the lookup and stay changed even when it fails; only
            // ProcessCancel's Load reverts them.
            ConnectorSettings.Current.DeviceKey = _txt.Text;
            // A fixed non-empty password is stored, so ValidateConfiguration's password check
            // passes whenever a key is present.
            ConnectorSettings.Current.DevicePassword = "x";

            // An empty key is accepted without any web call and leaves DeviceId at 0.
            if (string.IsNullOrEmpty(_txt.Text))
            {
                _deviceId = 0;                

                return true;
            }

            try
            {
                int tenantId;
                int deviceProfileId;

                // The device id is written straight into _deviceId; the tenant and profile ids are
                // discarded.
                CustomerView.GetOrderProcessingWebService().GetCurrentDeviceInfo(out tenantId, out deviceProfileId, out _deviceId);
            }
            catch (Exception ex)
            {
                // On any failure the error is logged and shown, the id is reset and false is
                // returned.
                VSFramework.Logging.Logger.LogException(LogCategory.Exception, ex, "DeviceConfig - GetCurrentDeviceInfo()");
                MessageBox.Show(_config.GetOwnerWindow(), string.Format("Unable to get device information from director.  {0}", ex.Message), "lorlaVel POS Connector", MessageBoxButtons.OK, MessageBoxIcon.Error);
                _deviceId = 0;
                return false;
            }

            // The call succeeded but reported device 0, which is treated as not found.
            if (_deviceId == 0)
            {
                MessageBox.Show(_config.GetOwnerWindow(), "Device was not found in director.", "lorlaVel POS Connector", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return false;
            }

            return true;
        }

        public void ProcessCancel()
        {
            ConnectorSettings.Current.Load();
        }

        public bool ProcessOK()
        {
            ConnectorSettings.Current.Save();
            return true;
        }
    }
}
