namespace LorlaVel.POSConnector.Core.Configuration
{
    partial class ConfigurationForm
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ConfigurationForm));
            this.customUrlPage = new System.Windows.Forms.TabPage();
            this.saveUrlButton = new System.Windows.Forms.Button();
            this.orderUrlText = new System.Windows.Forms.TextBox();
            this.gridUrlText = new System.Windows.Forms.TextBox();
            this.loyaltyUrlText = new System.Windows.Forms.TextBox();
            this.domainUrlText = new System.Windows.Forms.TextBox();
            this.posSnippetUrlText = new System.Windows.Forms.TextBox();
            this.orderUrlLabel = new System.Windows.Forms.Label();
            this.gridUrlLabel = new System.Windows.Forms.Label();
            this.loyaltyUrlLabel = new System.Windows.Forms.Label();
            this.domainUrlLabel = new System.Windows.Forms.Label();
            this.posSnippetUrlLabel = new System.Windows.Forms.Label();
            this.localEnginePage = new System.Windows.Forms.TabPage();
            this.saveLocalEngineButton = new System.Windows.Forms.Button();
            this.localEngineUrllText = new System.Windows.Forms.TextBox();
            this.localEngineUrlLabel = new System.Windows.Forms.Label();
            this.devicePage = new System.Windows.Forms.TabPage();
            this.lorlaVelEnableDisableLabel = new System.Windows.Forms.Label();
            this.disableDeviceButton = new System.Windows.Forms.Button();
            this.enableDeviceButton = new System.Windows.Forms.Button();
            this.lockedLabel = new System.Windows.Forms.Label();
            this.keyText = new System.Windows.Forms.TextBox();
            this.domainText = new System.Windows.Forms.TextBox();
            this.keyLabel = new System.Windows.Forms.Label();
            this.loginDomainLabel = new System.Windows.Forms.Label();
            this.lockDeviceButton = new System.Windows.Forms.Button();
            this.configTabControl = new System.Windows.Forms.TabControl();
            this.customUrlPage.SuspendLayout();
            this.localEnginePage.SuspendLayout();
            this.devicePage.SuspendLayout();
            this.configTabControl.SuspendLayout();
            this.SuspendLayout();
            // 
            // customUrlPage
            // 
            this.customUrlPage.Controls.Add(this.saveUrlButton);
            this.customUrlPage.Controls.Add(this.orderUrlText);
            this.customUrlPage.Controls.Add(this.gridUrlText);
            this.customUrlPage.Controls.Add(this.loyaltyUrlText);
            this.customUrlPage.Controls.Add(this.domainUrlText);
            this.customUrlPage.Controls.Add(this.posSnippetUrlText);
            this.customUrlPage.Controls.Add(this.orderUrlLabel);
            this.customUrlPage.Controls.Add(this.gridUrlLabel);
            this.customUrlPage.Controls.Add(this.loyaltyUrlLabel);
            this.customUrlPage.Controls.Add(this.domainUrlLabel);
            this.customUrlPage.Controls.Add(this.posSnippetUrlLabel);
            this.customUrlPage.Location = new System.Drawing.Point(4, 23);
            this.customUrlPage.Name = "customUrlPage";
            this.customUrlPage.Padding = new System.Windows.Forms.Padding(3);
            this.customUrlPage.Size = new System.Drawing.Size(431, 173);
            this.customUrlPage.TabIndex = 2;
            this.customUrlPage.Text = "Custom Urls";
            this.customUrlPage.UseVisualStyleBackColor = true;
            this.customUrlPage.Enter += new System.EventHandler(this.CustomUrlPage_Enter);
            // 
            // saveUrlButton
            // 
            this.saveUrlButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.saveUrlButton.Location = new System.Drawing.Point(341, 24);
            this.saveUrlButton.Margin = new System.Windows.Forms.Padding(3, 4, 3, 4);
            this.saveUrlButton.Name = "saveUrlButton";
            this.saveUrlButton.Size = new System.Drawing.Size(75, 33);
            this.saveUrlButton.TabIndex = 13;
            this.saveUrlButton.Text = "&Save";
            this.saveUrlButton.UseVisualStyleBackColor = true;
            this.saveUrlButton.Click += new System.EventHandler(this.saveUrlButton_Click);
            // 
            // orderUrlText
            // 
            this.orderUrlText.Location = new System.Drawing.Point(120, 108);
            this.orderUrlText.Name = "orderUrlText";
            this.orderUrlText.Size = new System.Drawing.Size(203, 22);
            this.orderUrlText.TabIndex = 7;
            // 
            // gridUrlText
            // 
            this.gridUrlText.Location = new System.Drawing.Point(120, 80);
            this.gridUrlText.Name = "gridUrlText";
            this.gridUrlText.Size = new System.Drawing.Size(203, 22);
            this.gridUrlText.TabIndex = 5;
            // 
            // loyaltyUrlText
            // 
            this.loyaltyUrlText.Location = new System.Drawing.Point(121, 52);
            this.loyaltyUrlText.Name = "loyaltyUrlText";
            this.loyaltyUrlText.Size = new System.Drawing.Size(203, 22);
            this.loyaltyUrlText.TabIndex = 3;
            // 
            // domainUrlText
            // 
            this.domainUrlText.Location = new System.Drawing.Point(121, 24);
            this.domainUrlText.Name = "domainUrlText";
            this.domainUrlText.Size = new System.Drawing.Size(202, 22);
            this.domainUrlText.TabIndex = 1;
            // 
            // posSnippetUrlText
            // 
            this.posSnippetUrlText.Location = new System.Drawing.Point(120, 136);
            this.posSnippetUrlText.Name = "posSnippetUrlText";
            this.posSnippetUrlText.Size = new System.Drawing.Size(203, 22);
            this.posSnippetUrlText.TabIndex = 15;
            // 
            // orderUrlLabel
            // 
            this.orderUrlLabel.AutoSize = true;
            this.orderUrlLabel.Location = new System.Drawing.Point(28, 111);
            this.orderUrlLabel.Name = "orderUrlLabel";
            this.orderUrlLabel.Size = new System.Drawing.Size(79, 14);
            this.orderUrlLabel.TabIndex = 6;
            this.orderUrlLabel.Text = "Order Engine";
            // 
            // gridUrlLabel
            // 
            this.gridUrlLabel.AutoSize = true;
            this.gridUrlLabel.Location = new System.Drawing.Point(28, 83);
            this.gridUrlLabel.Name = "gridUrlLabel";
            this.gridUrlLabel.Size = new System.Drawing.Size(70, 14);
            this.gridUrlLabel.TabIndex = 4;
            this.gridUrlLabel.Text = "Loyalty Grid";
            // 
            // loyaltyUrlLabel
            // 
            this.loyaltyUrlLabel.AutoSize = true;
            this.loyaltyUrlLabel.Location = new System.Drawing.Point(28, 55);
            this.loyaltyUrlLabel.Name = "loyaltyUrlLabel";
            this.loyaltyUrlLabel.Size = new System.Drawing.Size(86, 14);
            this.loyaltyUrlLabel.TabIndex = 2;
            this.loyaltyUrlLabel.Text = "Loyalty Engine";
            // 
            // domainUrlLabel
            // 
            this.domainUrlLabel.AutoSize = true;
            this.domainUrlLabel.Location = new System.Drawing.Point(28, 27);
            this.domainUrlLabel.Name = "domainUrlLabel";
            this.domainUrlLabel.Size = new System.Drawing.Size(47, 14);
            this.domainUrlLabel.TabIndex = 0;
            this.domainUrlLabel.Text = "Domain";
            // 
            // posSnippetUrlLabel
            // 
            this.posSnippetUrlLabel.AutoSize = true;
            this.posSnippetUrlLabel.Location = new System.Drawing.Point(28, 139);
            this.posSnippetUrlLabel.Name = "posSnippetUrlLabel";
            this.posSnippetUrlLabel.Size = new System.Drawing.Size(77, 14);
            this.posSnippetUrlLabel.TabIndex = 14;
            this.posSnippetUrlLabel.Text = "POSSnippets";
            // 
            // localEnginePage
            // 
            this.localEnginePage.Controls.Add(this.saveLocalEngineButton);
            this.localEnginePage.Controls.Add(this.localEngineUrllText);
            this.localEnginePage.Controls.Add(this.localEngineUrlLabel);
            this.localEnginePage.Location = new System.Drawing.Point(4, 23);
            this.localEnginePage.Name = "localEnginePage";
            this.localEnginePage.Padding = new System.Windows.Forms.Padding(3);
            this.localEnginePage.Size = new System.Drawing.Size(431, 173);
            this.localEnginePage.TabIndex = 1;
            this.localEnginePage.Text = "Local Engine";
            this.localEnginePage.UseVisualStyleBackColor = true;
            this.localEnginePage.Enter += new System.EventHandler(this.LocalEnginePage_Enter);
            // 
            // saveLocalEngineButton
            // 
            this.saveLocalEngineButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.saveLocalEngineButton.Location = new System.Drawing.Point(332, 29);
            this.saveLocalEngineButton.Margin = new System.Windows.Forms.Padding(3, 4, 3, 4);
            this.saveLocalEngineButton.Name = "saveLocalEngineButton";
            this.saveLocalEngineButton.Size = new System.Drawing.Size(75, 33);
            this.saveLocalEngineButton.TabIndex = 13;
            this.saveLocalEngineButton.Text = "&Save";
            this.saveLocalEngineButton.UseVisualStyleBackColor = true;
            this.saveLocalEngineButton.Click += new System.EventHandler(this.SaveLocalEngine_Click);
            // 
            // localEngineUrllText
            // 
            this.localEngineUrllText.Location = new System.Drawing.Point(81, 35);
            this.localEngineUrllText.Name = "localEngineUrllText";
            this.localEngineUrllText.Size = new System.Drawing.Size(234, 22);
            this.localEngineUrllText.TabIndex = 1;
            // 
            // localEngineUrlLabel
            // 
            this.localEngineUrlLabel.AutoSize = true;
            this.localEngineUrlLabel.Location = new System.Drawing.Point(29, 38);
            this.localEngineUrlLabel.Name = "localEngineUrlLabel";
            this.localEngineUrlLabel.Size = new System.Drawing.Size(21, 14);
            this.localEngineUrlLabel.TabIndex = 0;
            this.localEngineUrlLabel.Text = "Url";
            // 
            // devicePage
            // 
            this.devicePage.Controls.Add(this.lorlaVelEnableDisableLabel);
            this.devicePage.Controls.Add(this.disableDeviceButton);
            this.devicePage.Controls.Add(this.enableDeviceButton);
            this.devicePage.Controls.Add(this.lockedLabel);
            this.devicePage.Controls.Add(this.keyText);
            this.devicePage.Controls.Add(this.domainText);
            this.devicePage.Controls.Add(this.keyLabel);
            this.devicePage.Controls.Add(this.loginDomainLabel);
            this.devicePage.Controls.Add(this.lockDeviceButton);
            this.devicePage.Location = new System.Drawing.Point(4, 23);
            this.devicePage.Name = "devicePage";
            this.devicePage.Padding = new System.Windows.Forms.Padding(3);
            this.devicePage.Size = new System.Drawing.Size(431, 173);
            this.devicePage.TabIndex = 0;
            this.devicePage.Text = "Device";
            this.devicePage.UseVisualStyleBackColor = true;
            this.devicePage.Enter += new System.EventHandler(this.DevicePage_Enter);
            // 
            // lorlaVelEnableDisableLabel
            // 
            this.lorlaVelEnableDisableLabel.AutoSize = true;
            this.lorlaVelEnableDisableLabel.Location = new System.Drawing.Point(296, 118);
            this.lorlaVelEnableDisableLabel.Name = "lorlaVelEnableDisableLabel";
            this.lorlaVelEnableDisableLabel.Size = new System.Drawing.Size(92, 14);
            this.lorlaVelEnableDisableLabel.TabIndex = 15;
            this.lorlaVelEnableDisableLabel.Text = "lorlaVel Features";
            // 
            // disableDeviceButton
            // 
            this.disableDeviceButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.disableDeviceButton.Location = new System.Drawing.Point(343, 136);
            this.disableDeviceButton.Margin = new System.Windows.Forms.Padding(3, 4, 3, 4);
            this.disableDeviceButton.Name = "disableDeviceButton";
            this.disableDeviceButton.Size = new System.Drawing.Size(75, 33);
            this.disableDeviceButton.TabIndex = 14;
            this.disableDeviceButton.Text = "Disable";
            this.disableDeviceButton.UseVisualStyleBackColor = true;
            this.disableDeviceButton.Click += new System.EventHandler(this.DisableDeviceButton_ClickAsync);
            // 
            // enableDeviceButton
            // 
            this.enableDeviceButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.enableDeviceButton.Location = new System.Drawing.Point(262, 136);
            this.enableDeviceButton.Margin = new System.Windows.Forms.Padding(3, 4, 3, 4);
            this.enableDeviceButton.Name = "enableDeviceButton";
            this.enableDeviceButton.Size = new System.Drawing.Size(75, 33);
            this.enableDeviceButton.TabIndex = 13;
            this.enableDeviceButton.Text = "Enable";
            this.enableDeviceButton.UseVisualStyleBackColor = true;
            this.enableDeviceButton.Click += new System.EventHandler(this.EnableDeviceButton_ClickAsync);
            // 
            // lockedLabel
            // 
            this.lockedLabel.AutoSize = true;
            this.lockedLabel.Location = new System.Drawing.Point(89, 93);
            this.lockedLabel.Name = "lockedLabel";
            this.lockedLabel.Size = new System.Drawing.Size(96, 14);
            this.lockedLabel.TabIndex = 11;
            this.lockedLabel.Text = "*** Locked ***";
            // 
            // keyText
            // 
            this.keyText.Location = new System.Drawing.Point(92, 57);
            this.keyText.Name = "keyText";
            this.keyText.Size = new System.Drawing.Size(245, 22);
            this.keyText.TabIndex = 10;
            // 
            // domainText
            // 
            this.domainText.Location = new System.Drawing.Point(92, 29);
            this.domainText.Name = "domainText";
            this.domainText.Size = new System.Drawing.Size(245, 22);
            this.domainText.TabIndex = 8;
            // 
            // keyLabel
            // 
            this.keyLabel.AutoSize = true;
            this.keyLabel.Location = new System.Drawing.Point(6, 60);
            this.keyLabel.Name = "keyLabel";
            this.keyLabel.Size = new System.Drawing.Size(50, 14);
            this.keyLabel.TabIndex = 9;
            this.keyLabel.Text = "API Key";
            // 
            // loginDomainLabel
            // 
            this.loginDomainLabel.AutoSize = true;
            this.loginDomainLabel.Location = new System.Drawing.Point(6, 32);
            this.loginDomainLabel.Name = "loginDomainLabel";
            this.loginDomainLabel.Size = new System.Drawing.Size(80, 14);
            this.loginDomainLabel.TabIndex = 7;
            this.loginDomainLabel.Text = "Login Domain";
            // 
            // lockDeviceButton
            // 
            this.lockDeviceButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.lockDeviceButton.Location = new System.Drawing.Point(343, 29);
            this.lockDeviceButton.Margin = new System.Windows.Forms.Padding(3, 4, 3, 4);
            this.lockDeviceButton.Name = "lockDeviceButton";
            this.lockDeviceButton.Size = new System.Drawing.Size(75, 33);
            this.lockDeviceButton.TabIndex = 12;
            this.lockDeviceButton.Text = "&Lock";
            this.lockDeviceButton.UseVisualStyleBackColor = true;
            this.lockDeviceButton.Click += new System.EventHandler(this.LockDeviceButton_ClickAsync);
            // 
            // configTabControl
            // 
            this.configTabControl.Controls.Add(this.devicePage);
            this.configTabControl.Controls.Add(this.localEnginePage);
            this.configTabControl.Controls.Add(this.customUrlPage);
            this.configTabControl.Location = new System.Drawing.Point(12, 12);
            this.configTabControl.Name = "configTabControl";
            this.configTabControl.SelectedIndex = 0;
            this.configTabControl.Size = new System.Drawing.Size(439, 200);
            this.configTabControl.TabIndex = 0;
            // 
            // ConfigurationForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 14F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(463, 225);
            this.Controls.Add(this.configTabControl);
            this.Font = new System.Drawing.Font("Tahoma", 9F);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ConfigurationForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "lorlaVel Connector Configuration";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.ConfigurationForm_FormClosing);
            this.Load += new System.EventHandler(this.ConfigurationForm_Load);
            this.customUrlPage.ResumeLayout(false);
            this.customUrlPage.PerformLayout();
            this.localEnginePage.ResumeLayout(false);
            this.localEnginePage.PerformLayout();
            this.devicePage.ResumeLayout(false);
            this.devicePage.PerformLayout();
            this.configTabControl.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        private System.Windows.Forms.TabPage customUrlPage;
        private System.Windows.Forms.Button saveUrlButton;
        private System.Windows.Forms.TextBox orderUrlText;
        private System.Windows.Forms.TextBox gridUrlText;
        private System.Windows.Forms.TextBox loyaltyUrlText;
        private System.Windows.Forms.TextBox domainUrlText;
        private System.Windows.Forms.TextBox posSnippetUrlText;
        private System.Windows.Forms.Label orderUrlLabel;
        private System.Windows.Forms.Label gridUrlLabel;
        private System.Windows.Forms.Label loyaltyUrlLabel;
        private System.Windows.Forms.Label domainUrlLabel;
        private System.Windows.Forms.Label posSnippetUrlLabel;
        private System.Windows.Forms.TabPage localEnginePage;
        private System.Windows.Forms.Button saveLocalEngineButton;
        private System.Windows.Forms.TextBox localEngineUrllText;
        private System.Windows.Forms.Label localEngineUrlLabel;
        private System.Windows.Forms.TabPage devicePage;
        private System.Windows.Forms.Label lockedLabel;
        private System.Windows.Forms.TextBox keyText;
        private System.Windows.Forms.TextBox domainText;
        private System.Windows.Forms.Label keyLabel;
        private System.Windows.Forms.Label loginDomainLabel;
        private System.Windows.Forms.Button lockDeviceButton;
        private System.Windows.Forms.TabControl configTabControl;
        private System.Windows.Forms.Button enableDeviceButton;
        private System.Windows.Forms.Button disableDeviceButton;
        private System.Windows.Forms.Label lorlaVelEnableDisableLabel;
    }
}
