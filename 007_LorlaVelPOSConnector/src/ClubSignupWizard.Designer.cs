namespace LorlaVel.POSConnector
{
	partial class ClubSignupWizard
	{
		private System.ComponentModel.Container components = null;

		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Windows Form Designer generated code

		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ClubSignupWizard));
			this.statusStrip = new System.Windows.Forms.StatusStrip();
			this.toolStripProgressBar1 = new System.Windows.Forms.ToolStripProgressBar();
			this.statusBar = new System.Windows.Forms.ToolStripStatusLabel();
			this.signupWizard = new LorlaVel.Controls.Wizard();
			this.pgBillTo = new LorlaVel.Controls.WizardPage();
			this.lblGiftPaymentWarning = new System.Windows.Forms.Label();
			this.cbPaymentMethod = new System.Windows.Forms.ComboBox();
			this.btnAddPaymentMethod = new System.Windows.Forms.Button();
			this.groupBox2 = new System.Windows.Forms.GroupBox();
			this.txtPaymentMethod = new System.Windows.Forms.RichTextBox();
			this.btnEditPaymentMethod = new System.Windows.Forms.Button();
			this.label12 = new System.Windows.Forms.Label();
			this.pgMemberInfo = new LorlaVel.Controls.WizardPage();
			this.btnAddShipAddress = new System.Windows.Forms.Button();
			this.cbShippingAddress = new System.Windows.Forms.ComboBox();
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.txtShipLocation = new System.Windows.Forms.RichTextBox();
			this.btnEditShipAddress = new System.Windows.Forms.Button();
			this.rbShipToLocation = new System.Windows.Forms.RadioButton();
			this.rbPickupLocation = new System.Windows.Forms.RadioButton();
			this.cbPickupLocations = new System.Windows.Forms.ComboBox();
			this.pgMembershipOptions = new LorlaVel.Controls.WizardPage();
			this.txtReferenceNum = new System.Windows.Forms.TextBox();
			this.label1 = new System.Windows.Forms.Label();
			this.btnDeleteGiftMember = new System.Windows.Forms.Button();
			this.btnDeleteReferral = new System.Windows.Forms.Button();
			this.txtGiftCustomer = new System.Windows.Forms.TextBox();
			this.label19 = new System.Windows.Forms.Label();
			this.btnGiftCustomer = new System.Windows.Forms.Button();
			this.dtStart = new System.Windows.Forms.DateTimePicker();
			this.label21 = new System.Windows.Forms.Label();
			this.rbNoExpiration = new System.Windows.Forms.RadioButton();
			this.dtExpiration = new System.Windows.Forms.DateTimePicker();
			this.label14 = new System.Windows.Forms.Label();
			this.btnReferralCustomer = new System.Windows.Forms.Button();
			this.txtReferralCustomer = new System.Windows.Forms.TextBox();
			this.rbExpires = new System.Windows.Forms.RadioButton();
			this.pgAction = new LorlaVel.Controls.WizardPage();
			this.lblReactivate = new System.Windows.Forms.Label();
			this.rbReactivateMembership = new System.Windows.Forms.RadioButton();
			this.label5 = new System.Windows.Forms.Label();
			this.label4 = new System.Windows.Forms.Label();
			this.label3 = new System.Windows.Forms.Label();
			this.rbSuspendMembership = new System.Windows.Forms.RadioButton();
			this.rbCancelMembership = new System.Windows.Forms.RadioButton();
			this.rbEditMembership = new System.Windows.Forms.RadioButton();
			this.pgSelectClub = new LorlaVel.Controls.WizardPage();
			this.label11 = new System.Windows.Forms.Label();
			this.lbClubList = new System.Windows.Forms.ListBox();
			this.pgComplete = new LorlaVel.Controls.WizardPage();
			this.lblMembershipStatus = new System.Windows.Forms.Label();
			this.pgProgress = new LorlaVel.Controls.WizardPage();
			this.label13 = new System.Windows.Forms.Label();
			this.progressBar = new System.Windows.Forms.ProgressBar();
			this.pgCreate = new LorlaVel.Controls.WizardPage();
			this.wizardSummary = new System.Windows.Forms.RichTextBox();
			this.pgSuspendMembership = new LorlaVel.Controls.WizardPage();
			this.label6 = new System.Windows.Forms.Label();
			this.dtReactivate = new System.Windows.Forms.DateTimePicker();
			this.rbSuspendIndefinitely = new System.Windows.Forms.RadioButton();
			this.rbSuspendUntil = new System.Windows.Forms.RadioButton();
			this.pgCustomCodes = new LorlaVel.Controls.WizardPage();
			this.statusStrip.SuspendLayout();
			this.signupWizard.SuspendLayout();
			this.pgBillTo.SuspendLayout();
			this.groupBox2.SuspendLayout();
			this.pgMemberInfo.SuspendLayout();
			this.groupBox1.SuspendLayout();
			this.pgMembershipOptions.SuspendLayout();
			this.pgAction.SuspendLayout();
			this.pgSelectClub.SuspendLayout();
			this.pgComplete.SuspendLayout();
			this.pgProgress.SuspendLayout();
			this.pgCreate.SuspendLayout();
			this.pgSuspendMembership.SuspendLayout();
			this.SuspendLayout();
			// 
			// statusStrip
			// 
			this.statusStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
				this.toolStripProgressBar1,
				this.statusBar});
			this.statusStrip.Location = new System.Drawing.Point(0, 488);
			this.statusStrip.Name = "statusStrip";
			this.statusStrip.Size = new System.Drawing.Size(522, 22);
			this.statusStrip.TabIndex = 1;
			this.statusStrip.Text = "statusStrip1";
			// 
			// toolStripProgressBar1
			// 
			this.toolStripProgressBar1.AutoSize = false;
			this.toolStripProgressBar1.Enabled = false;
			this.toolStripProgressBar1.Name = "toolStripProgressBar1";
			this.toolStripProgressBar1.Size = new System.Drawing.Size(100, 16);
			this.toolStripProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Marquee;
			// 
			// statusBar
			// 
			this.statusBar.Name = "statusBar";
			this.statusBar.Size = new System.Drawing.Size(0, 17);
			this.statusBar.Visible = false;
			// 
			// signupWizard
			// 
			this.signupWizard.AutoSize = true;
			this.signupWizard.CausesValidation = false;
			this.signupWizard.Controls.Add(this.pgComplete);
			this.signupWizard.Controls.Add(this.pgProgress);
			this.signupWizard.Controls.Add(this.pgCreate);
			this.signupWizard.Controls.Add(this.pgSuspendMembership);
			this.signupWizard.Controls.Add(this.pgCustomCodes);
			this.signupWizard.Controls.Add(this.pgBillTo);
			this.signupWizard.Controls.Add(this.pgMemberInfo);
			this.signupWizard.Controls.Add(this.pgMembershipOptions);
			this.signupWizard.Controls.Add(this.pgAction);
			this.signupWizard.Controls.Add(this.pgSelectClub);
			this.signupWizard.Dock = System.Windows.Forms.DockStyle.Top;
			this.signupWizard.Location = new System.Drawing.Point(0, 0);
			this.signupWizard.Name = "signupWizard";
			this.signupWizard.Pages.AddRange(new LorlaVel.Controls.WizardPage[] {
				this.pgSelectClub,
				this.pgAction,
				this.pgMembershipOptions,
				this.pgMemberInfo,
				this.pgBillTo,
				this.pgCustomCodes,
				this.pgSuspendMembership,
				this.pgCreate,
				this.pgProgress,
				this.pgComplete});
			this.signupWizard.Size = new System.Drawing.Size(522, 492);
			this.signupWizard.TabIndex = 0;
			this.signupWizard.WelcomeImage = ((System.Drawing.Image)(resources.GetObject("signupWizard.WelcomeImage")));
			this.signupWizard.WelcomeTitleFont = new System.Drawing.Font("Tahoma", 14.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.signupWizard.Finish += new System.EventHandler(this.signupWizard_Finish);
			this.signupWizard.EnterPage += new LorlaVel.Controls.Wizard.EnterPageEventHandler(this.signupWizard_EnterPage);
			this.signupWizard.LeavePage += new LorlaVel.Controls.Wizard.LeavePageEventHandler(this.signupWizard_LeavePage);
			// 
			// pgBillTo
			// 
			this.pgBillTo.Controls.Add(this.lblGiftPaymentWarning);
			this.pgBillTo.Controls.Add(this.cbPaymentMethod);
			this.pgBillTo.Controls.Add(this.btnAddPaymentMethod);
			this.pgBillTo.Controls.Add(this.groupBox2);
			this.pgBillTo.Controls.Add(this.btnEditPaymentMethod);
			this.pgBillTo.Controls.Add(this.label12);
			this.pgBillTo.Description = "Enter the payment information below.";
			this.pgBillTo.Location = new System.Drawing.Point(0, 0);
			this.pgBillTo.Name = "pgBillTo";
			this.pgBillTo.Size = new System.Drawing.Size(522, 444);
			this.pgBillTo.TabIndex = 12;
			this.pgBillTo.Title = "Payment Information";
			// 
			// lblGiftPaymentWarning
			// 
			this.lblGiftPaymentWarning.AutoSize = true;
			this.lblGiftPaymentWarning.ForeColor = System.Drawing.Color.FromArgb(192, 0, 0);
			this.lblGiftPaymentWarning.Location = new System.Drawing.Point(33, 79);
			this.lblGiftPaymentWarning.Name = "lblGiftPaymentWarning";
			this.lblGiftPaymentWarning.Size = new System.Drawing.Size(444, 14);
			this.lblGiftPaymentWarning.TabIndex = 67;
			this.lblGiftPaymentWarning.Text = "** Payment methods belong to the member providing this gift membership. **";
			this.lblGiftPaymentWarning.Visible = false;
			// 
			// cbPaymentMethod
			// 
			this.cbPaymentMethod.CausesValidation = false;
			this.cbPaymentMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cbPaymentMethod.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.cbPaymentMethod.Location = new System.Drawing.Point(102, 110);
			this.cbPaymentMethod.Name = "cbPaymentMethod";
			this.cbPaymentMethod.Size = new System.Drawing.Size(326, 22);
			this.cbPaymentMethod.TabIndex = 66;
			this.cbPaymentMethod.SelectedIndexChanged += new System.EventHandler(this.cbPaymentMethod_SelectedIndexChanged);
			// 
			// btnAddPaymentMethod
			// 
			this.btnAddPaymentMethod.Enabled = false;
			this.btnAddPaymentMethod.Location = new System.Drawing.Point(434, 164);
			this.btnAddPaymentMethod.Name = "btnAddPaymentMethod";
			this.btnAddPaymentMethod.Size = new System.Drawing.Size(64, 24);
			this.btnAddPaymentMethod.TabIndex = 65;
			this.btnAddPaymentMethod.Text = "&Add";
			this.btnAddPaymentMethod.UseVisualStyleBackColor = true;
			this.btnAddPaymentMethod.Click += new System.EventHandler(this.btnAddPaymentMethod_Click);
			// 
			// groupBox2
			// 
			this.groupBox2.Controls.Add(this.txtPaymentMethod);
			this.groupBox2.Location = new System.Drawing.Point(104, 152);
			this.groupBox2.Name = "groupBox2";
			this.groupBox2.Size = new System.Drawing.Size(324, 154);
			this.groupBox2.TabIndex = 64;
			this.groupBox2.TabStop = false;
			this.groupBox2.Text = "Payment Method:";
			// 
			// txtPaymentMethod
			// 
			this.txtPaymentMethod.AutoWordSelection = true;
			this.txtPaymentMethod.BorderStyle = System.Windows.Forms.BorderStyle.None;
			this.txtPaymentMethod.Location = new System.Drawing.Point(19, 21);
			this.txtPaymentMethod.Name = "txtPaymentMethod";
			this.txtPaymentMethod.ReadOnly = true;
			this.txtPaymentMethod.Size = new System.Drawing.Size(289, 127);
			this.txtPaymentMethod.TabIndex = 64;
			this.txtPaymentMethod.Text = "";
			// 
			// btnEditPaymentMethod
			// 
			this.btnEditPaymentMethod.Enabled = false;
			this.btnEditPaymentMethod.Location = new System.Drawing.Point(434, 194);
			this.btnEditPaymentMethod.Name = "btnEditPaymentMethod";
			this.btnEditPaymentMethod.Size = new System.Drawing.Size(64, 24);
			this.btnEditPaymentMethod.TabIndex = 59;
			this.btnEditPaymentMethod.Text = "&Edit";
			this.btnEditPaymentMethod.UseVisualStyleBackColor = true;
			this.btnEditPaymentMethod.Click += new System.EventHandler(this.btnEditPaymentMethod_Click);
			// 
			// label12
			// 
			this.label12.AutoSize = true;
			this.label12.Location = new System.Drawing.Point(33, 113);
			this.label12.Name = "label12";
			this.label12.Size = new System.Drawing.Size(63, 14);
			this.label12.TabIndex = 56;
			this.label12.Text = "Pay Using:";
			// 
			// pgMemberInfo
			// 
			this.pgMemberInfo.CausesValidation = false;
			this.pgMemberInfo.Controls.Add(this.btnAddShipAddress);
			this.pgMemberInfo.Controls.Add(this.cbShippingAddress);
			this.pgMemberInfo.Controls.Add(this.groupBox1);
			this.pgMemberInfo.Controls.Add(this.btnEditShipAddress);
			this.pgMemberInfo.Controls.Add(this.rbShipToLocation);
			this.pgMemberInfo.Controls.Add(this.rbPickupLocation);
			this.pgMemberInfo.Controls.Add(this.cbPickupLocations);
			this.pgMemberInfo.Description = "Enter the delivery preferences for the customer.";
			this.pgMemberInfo.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.pgMemberInfo.Location = new System.Drawing.Point(0, 0);
			this.pgMemberInfo.Name = "pgMemberInfo";
			this.pgMemberInfo.Size = new System.Drawing.Size(522, 444);
			this.pgMemberInfo.TabIndex = 11;
			this.pgMemberInfo.Title = "Delivery Preferences";
			// 
			// btnAddShipAddress
			// 
			this.btnAddShipAddress.CausesValidation = false;
			this.btnAddShipAddress.Enabled = false;
			this.btnAddShipAddress.Location = new System.Drawing.Point(398, 210);
			this.btnAddShipAddress.Name = "btnAddShipAddress";
			this.btnAddShipAddress.Size = new System.Drawing.Size(64, 24);
			this.btnAddShipAddress.TabIndex = 10;
			this.btnAddShipAddress.Text = "&Add";
			this.btnAddShipAddress.UseVisualStyleBackColor = true;
			this.btnAddShipAddress.Click += new System.EventHandler(this.btnAddShipAddress_Click);
			// 
			// cbShippingAddress
			// 
			this.cbShippingAddress.CausesValidation = false;
			this.cbShippingAddress.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cbShippingAddress.Enabled = false;
			this.cbShippingAddress.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.cbShippingAddress.Location = new System.Drawing.Point(104, 176);
			this.cbShippingAddress.Name = "cbShippingAddress";
			this.cbShippingAddress.Size = new System.Drawing.Size(358, 22);
			this.cbShippingAddress.TabIndex = 9;
			this.cbShippingAddress.SelectedIndexChanged += new System.EventHandler(this.cbShippingAddress_SelectedIndexChanged);
			// 
			// groupBox1
			// 
			this.groupBox1.Controls.Add(this.txtShipLocation);
			this.groupBox1.Location = new System.Drawing.Point(104, 204);
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.Size = new System.Drawing.Size(288, 100);
			this.groupBox1.TabIndex = 6;
			this.groupBox1.TabStop = false;
			this.groupBox1.Text = "Shipping Address:";
			// 
			// txtShipLocation
			// 
			this.txtShipLocation.BackColor = System.Drawing.SystemColors.Control;
			this.txtShipLocation.BorderStyle = System.Windows.Forms.BorderStyle.None;
			this.txtShipLocation.CausesValidation = false;
			this.txtShipLocation.Location = new System.Drawing.Point(17, 14);
			this.txtShipLocation.Name = "txtShipLocation";
			this.txtShipLocation.ReadOnly = true;
			this.txtShipLocation.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Horizontal;
			this.txtShipLocation.Size = new System.Drawing.Size(265, 73);
			this.txtShipLocation.TabIndex = 7;
			this.txtShipLocation.Text = "";
			// 
			// btnEditShipAddress
			// 
			this.btnEditShipAddress.CausesValidation = false;
			this.btnEditShipAddress.Enabled = false;
			this.btnEditShipAddress.Location = new System.Drawing.Point(398, 240);
			this.btnEditShipAddress.Name = "btnEditShipAddress";
			this.btnEditShipAddress.Size = new System.Drawing.Size(64, 24);
			this.btnEditShipAddress.TabIndex = 8;
			this.btnEditShipAddress.Text = "&Edit";
			this.btnEditShipAddress.UseVisualStyleBackColor = true;
			this.btnEditShipAddress.Click += new System.EventHandler(this.btnEditAddress_Click);
			// 
			// rbShipToLocation
			// 
			this.rbShipToLocation.AutoSize = true;
			this.rbShipToLocation.CausesValidation = false;
			this.rbShipToLocation.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.rbShipToLocation.Location = new System.Drawing.Point(12, 152);
			this.rbShipToLocation.Name = "rbShipToLocation";
			this.rbShipToLocation.Size = new System.Drawing.Size(202, 18);
			this.rbShipToLocation.TabIndex = 3;
			this.rbShipToLocation.Text = "Ship to customer at this address";
			this.rbShipToLocation.UseVisualStyleBackColor = true;
			this.rbShipToLocation.CheckedChanged += new System.EventHandler(this.rbShipToLocation_CheckedChanged);
			// 
			// rbPickupLocation
			// 
			this.rbPickupLocation.AutoSize = true;
			this.rbPickupLocation.CausesValidation = false;
			this.rbPickupLocation.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.rbPickupLocation.Location = new System.Drawing.Point(12, 91);
			this.rbPickupLocation.Name = "rbPickupLocation";
			this.rbPickupLocation.Size = new System.Drawing.Size(253, 18);
			this.rbPickupLocation.TabIndex = 0;
			this.rbPickupLocation.Text = "Customer will pickup items at this location";
			this.rbPickupLocation.UseVisualStyleBackColor = true;
			this.rbPickupLocation.CheckedChanged += new System.EventHandler(this.rbPickupLocation_CheckedChanged);
			// 
			// cbPickupLocations
			// 
			this.cbPickupLocations.CausesValidation = false;
			this.cbPickupLocations.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cbPickupLocations.Enabled = false;
			this.cbPickupLocations.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.cbPickupLocations.Location = new System.Drawing.Point(104, 115);
			this.cbPickupLocations.Name = "cbPickupLocations";
			this.cbPickupLocations.Size = new System.Drawing.Size(358, 22);
			this.cbPickupLocations.TabIndex = 2;
			// 
			// pgMembershipOptions
			// 
			this.pgMembershipOptions.Controls.Add(this.txtReferenceNum);
			this.pgMembershipOptions.Controls.Add(this.label1);
			this.pgMembershipOptions.Controls.Add(this.btnDeleteGiftMember);
			this.pgMembershipOptions.Controls.Add(this.btnDeleteReferral);
			this.pgMembershipOptions.Controls.Add(this.txtGiftCustomer);
			this.pgMembershipOptions.Controls.Add(this.label19);
			this.pgMembershipOptions.Controls.Add(this.btnGiftCustomer);
			this.pgMembershipOptions.Controls.Add(this.dtStart);
			this.pgMembershipOptions.Controls.Add(this.label21);
			this.pgMembershipOptions.Controls.Add(this.rbNoExpiration);
			this.pgMembershipOptions.Controls.Add(this.dtExpiration);
			this.pgMembershipOptions.Controls.Add(this.label14);
			this.pgMembershipOptions.Controls.Add(this.btnReferralCustomer);
			this.pgMembershipOptions.Controls.Add(this.txtReferralCustomer);
			this.pgMembershipOptions.Controls.Add(this.rbExpires);
			this.pgMembershipOptions.Description = "Enter the membership options below";
			this.pgMembershipOptions.Location = new System.Drawing.Point(0, 0);
			this.pgMembershipOptions.Name = "pgMembershipOptions";
			this.pgMembershipOptions.Size = new System.Drawing.Size(522, 444);
			this.pgMembershipOptions.TabIndex = 13;
			this.pgMembershipOptions.Title = "Membership Options";
			// 
			// txtReferenceNum
			// 
			this.txtReferenceNum.Location = new System.Drawing.Point(140, 313);
			this.txtReferenceNum.MaxLength = 25;
			this.txtReferenceNum.Name = "txtReferenceNum";
			this.txtReferenceNum.Size = new System.Drawing.Size(240, 22);
			this.txtReferenceNum.TabIndex = 63;
			// 
			// label1
			// 
			this.label1.AutoSize = true;
			this.label1.Location = new System.Drawing.Point(54, 316);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(80, 14);
			this.label1.TabIndex = 62;
			this.label1.Text = "Reference #:";
			// 
			// btnDeleteGiftMember
			// 
			this.btnDeleteGiftMember.Enabled = false;
			this.btnDeleteGiftMember.Image = global::LorlaVel.POSConnector.Properties.Resources.cancel_btn;
			this.btnDeleteGiftMember.Location = new System.Drawing.Point(412, 267);
			this.btnDeleteGiftMember.Name = "btnDeleteGiftMember";
			this.btnDeleteGiftMember.Size = new System.Drawing.Size(32, 22);
			this.btnDeleteGiftMember.TabIndex = 61;
			this.btnDeleteGiftMember.UseVisualStyleBackColor = true;
			this.btnDeleteGiftMember.Click += new System.EventHandler(this.btnDeleteGiftMember_Click);
			// 
			// btnDeleteReferral
			// 
			this.btnDeleteReferral.Enabled = false;
			this.btnDeleteReferral.Image = global::LorlaVel.POSConnector.Properties.Resources.cancel_btn;
			this.btnDeleteReferral.Location = new System.Drawing.Point(412, 211);
			this.btnDeleteReferral.Name = "btnDeleteReferral";
			this.btnDeleteReferral.Size = new System.Drawing.Size(32, 22);
			this.btnDeleteReferral.TabIndex = 60;
			this.btnDeleteReferral.UseVisualStyleBackColor = true;
			this.btnDeleteReferral.Click += new System.EventHandler(this.btnDeleteReferral_Click);
			// 
			// txtGiftCustomer
			// 
			this.txtGiftCustomer.BackColor = System.Drawing.Color.White;
			this.txtGiftCustomer.Location = new System.Drawing.Point(75, 268);
			this.txtGiftCustomer.Name = "txtGiftCustomer";
			this.txtGiftCustomer.ReadOnly = true;
			this.txtGiftCustomer.Size = new System.Drawing.Size(305, 22);
			this.txtGiftCustomer.TabIndex = 59;
			// 
			// label19
			// 
			this.label19.AutoSize = true;
			this.label19.Location = new System.Drawing.Point(54, 250);
			this.label19.Name = "label19";
			this.label19.Size = new System.Drawing.Size(148, 14);
			this.label19.TabIndex = 58;
			this.label19.Text = "Membership is a gift from:";
			// 
			// btnGiftCustomer
			// 
			this.btnGiftCustomer.Image = global::LorlaVel.POSConnector.Properties.Resources.magnify_btn;
			this.btnGiftCustomer.Location = new System.Drawing.Point(381, 267);
			this.btnGiftCustomer.Name = "btnGiftCustomer";
			this.btnGiftCustomer.Size = new System.Drawing.Size(32, 22);
			this.btnGiftCustomer.TabIndex = 57;
			this.btnGiftCustomer.UseVisualStyleBackColor = true;
			this.btnGiftCustomer.Click += new System.EventHandler(this.btnGiftCustomer_Click);
			// 
			// dtStart
			// 
			this.dtStart.Format = System.Windows.Forms.DateTimePickerFormat.Short;
			this.dtStart.Location = new System.Drawing.Point(197, 84);
			this.dtStart.Name = "dtStart";
			this.dtStart.Size = new System.Drawing.Size(112, 22);
			this.dtStart.TabIndex = 23;
			// 
			// label21
			// 
			this.label21.AutoSize = true;
			this.label21.Location = new System.Drawing.Point(54, 88);
			this.label21.Name = "label21";
			this.label21.Size = new System.Drawing.Size(128, 14);
			this.label21.TabIndex = 22;
			this.label21.Text = "Membership starts on:";
			// 
			// rbNoExpiration
			// 
			this.rbNoExpiration.Checked = true;
			this.rbNoExpiration.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.rbNoExpiration.Location = new System.Drawing.Point(54, 119);
			this.rbNoExpiration.Name = "rbNoExpiration";
			this.rbNoExpiration.Size = new System.Drawing.Size(232, 24);
			this.rbNoExpiration.TabIndex = 2;
			this.rbNoExpiration.TabStop = true;
			this.rbNoExpiration.Text = "Membership does not expire.";
			// 
			// dtExpiration
			// 
			this.dtExpiration.CalendarFont = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.dtExpiration.Enabled = false;
			this.dtExpiration.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.dtExpiration.Format = System.Windows.Forms.DateTimePickerFormat.Short;
			this.dtExpiration.Location = new System.Drawing.Point(197, 145);
			this.dtExpiration.Name = "dtExpiration";
			this.dtExpiration.Size = new System.Drawing.Size(112, 22);
			this.dtExpiration.TabIndex = 4;
			// 
			// label14
			// 
			this.label14.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.label14.Location = new System.Drawing.Point(54, 192);
			this.label14.Name = "label14";
			this.label14.Size = new System.Drawing.Size(208, 16);
			this.label14.TabIndex = 21;
			this.label14.Text = "The member was referred by:";
			// 
			// btnReferralCustomer
			// 
			this.btnReferralCustomer.Image = global::LorlaVel.POSConnector.Properties.Resources.magnify_btn;
			this.btnReferralCustomer.Location = new System.Drawing.Point(381, 211);
			this.btnReferralCustomer.Name = "btnReferralCustomer";
			this.btnReferralCustomer.Size = new System.Drawing.Size(32, 22);
			this.btnReferralCustomer.TabIndex = 6;
			this.btnReferralCustomer.Click += new System.EventHandler(this.btnReferralCustomer_Click);
			// 
			// txtReferralCustomer
			// 
			this.txtReferralCustomer.BackColor = System.Drawing.Color.White;
			this.txtReferralCustomer.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.txtReferralCustomer.Location = new System.Drawing.Point(75, 211);
			this.txtReferralCustomer.Name = "txtReferralCustomer";
			this.txtReferralCustomer.ReadOnly = true;
			this.txtReferralCustomer.Size = new System.Drawing.Size(305, 22);
			this.txtReferralCustomer.TabIndex = 5;
			// 
			// rbExpires
			// 
			this.rbExpires.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.rbExpires.Location = new System.Drawing.Point(54, 143);
			this.rbExpires.Name = "rbExpires";
			this.rbExpires.Size = new System.Drawing.Size(148, 24);
			this.rbExpires.TabIndex = 3;
			this.rbExpires.Text = "Membership expires:";
			this.rbExpires.CheckedChanged += new System.EventHandler(this.rbExpires_CheckedChanged);
			// 
			// pgAction
			// 
			this.pgAction.Controls.Add(this.lblReactivate);
			this.pgAction.Controls.Add(this.rbReactivateMembership);
			this.pgAction.Controls.Add(this.label5);
			this.pgAction.Controls.Add(this.label4);
			this.pgAction.Controls.Add(this.label3);
			this.pgAction.Controls.Add(this.rbSuspendMembership);
			this.pgAction.Controls.Add(this.rbCancelMembership);
			this.pgAction.Controls.Add(this.rbEditMembership);
			this.pgAction.Description = "What action would you like to perform on this club membership?";
			this.pgAction.Location = new System.Drawing.Point(0, 0);
			this.pgAction.Name = "pgAction";
			this.pgAction.Size = new System.Drawing.Size(522, 444);
			this.pgAction.TabIndex = 16;
			this.pgAction.Title = "Club Membership";
			// 
			// lblReactivate
			// 
			this.lblReactivate.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.lblReactivate.Location = new System.Drawing.Point(77, 292);
			this.lblReactivate.Name = "lblReactivate";
			this.lblReactivate.Size = new System.Drawing.Size(389, 29);
			this.lblReactivate.TabIndex = 7;
			this.lblReactivate.Text = "Re-activate this suspended club membership.";
			this.lblReactivate.Visible = false;
			// 
			// rbReactivateMembership
			// 
			this.rbReactivateMembership.AutoSize = true;
			this.rbReactivateMembership.Location = new System.Drawing.Point(43, 271);
			this.rbReactivateMembership.Name = "rbReactivateMembership";
			this.rbReactivateMembership.Size = new System.Drawing.Size(242, 18);
			this.rbReactivateMembership.TabIndex = 6;
			this.rbReactivateMembership.TabStop = true;
			this.rbReactivateMembership.Text = "Re-activate this suspended membership";
			this.rbReactivateMembership.UseVisualStyleBackColor = true;
			this.rbReactivateMembership.Visible = false;
			// 
			// label5
			// 
			this.label5.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.label5.Location = new System.Drawing.Point(77, 234);
			this.label5.Name = "label5";
			this.label5.Size = new System.Drawing.Size(389, 29);
			this.label5.TabIndex = 5;
			this.label5.Text = "Customer will not receive any communications or shipments during club runs.";
			// 
			// label4
			// 
			this.label4.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.label4.Location = new System.Drawing.Point(77, 175);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(389, 29);
			this.label4.TabIndex = 4;
			this.label4.Text = "Cancel all communication and shipments to the customer for this club.";
			// 
			// label3
			// 
			this.label3.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.label3.Location = new System.Drawing.Point(77, 117);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(389, 29);
			this.label3.TabIndex = 3;
			this.label3.Text = "Change details of this club membership including payment and shipping options.";
			// 
			// rbSuspendMembership
			// 
			this.rbSuspendMembership.AutoSize = true;
			this.rbSuspendMembership.Location = new System.Drawing.Point(43, 214);
			this.rbSuspendMembership.Name = "rbSuspendMembership";
			this.rbSuspendMembership.Size = new System.Drawing.Size(141, 18);
			this.rbSuspendMembership.TabIndex = 2;
			this.rbSuspendMembership.Text = "Suspend Membership";
			this.rbSuspendMembership.UseVisualStyleBackColor = true;
			// 
			// rbCancelMembership
			// 
			this.rbCancelMembership.AutoSize = true;
			this.rbCancelMembership.Location = new System.Drawing.Point(43, 153);
			this.rbCancelMembership.Name = "rbCancelMembership";
			this.rbCancelMembership.Size = new System.Drawing.Size(122, 18);
			this.rbCancelMembership.TabIndex = 1;
			this.rbCancelMembership.Text = "Close Membership";
			this.rbCancelMembership.UseVisualStyleBackColor = true;
			// 
			// rbEditMembership
			// 
			this.rbEditMembership.AutoSize = true;
			this.rbEditMembership.Checked = true;
			this.rbEditMembership.Location = new System.Drawing.Point(43, 94);
			this.rbEditMembership.Name = "rbEditMembership";
			this.rbEditMembership.Size = new System.Drawing.Size(129, 18);
			this.rbEditMembership.TabIndex = 0;
			this.rbEditMembership.TabStop = true;
			this.rbEditMembership.Text = "Modify Membership";
			this.rbEditMembership.UseVisualStyleBackColor = true;
			// 
			// pgSelectClub
			// 
			this.pgSelectClub.Controls.Add(this.label11);
			this.pgSelectClub.Controls.Add(this.lbClubList);
			this.pgSelectClub.Description = "Select which club the customer would like to sign up for from the list below.";
			this.pgSelectClub.Location = new System.Drawing.Point(0, 0);
			this.pgSelectClub.Name = "pgSelectClub";
			this.pgSelectClub.Size = new System.Drawing.Size(522, 444);
			this.pgSelectClub.TabIndex = 10;
			this.pgSelectClub.Title = "Select Club";
			// 
			// label11
			// 
			this.label11.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.label11.Location = new System.Drawing.Point(32, 88);
			this.label11.Name = "label11";
			this.label11.Size = new System.Drawing.Size(376, 16);
			this.label11.TabIndex = 15;
			this.label11.Text = "Select the club the customer would like to join from the list below";
			// 
			// lbClubList
			// 
			this.lbClubList.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.lbClubList.ItemHeight = 16;
			this.lbClubList.Location = new System.Drawing.Point(56, 120);
			this.lbClubList.Name = "lbClubList";
			this.lbClubList.Size = new System.Drawing.Size(408, 164);
			this.lbClubList.TabIndex = 0;
			this.lbClubList.DoubleClick += new System.EventHandler(this.lbClubList_DoubleClick);
			// 
			// pgComplete
			// 
			this.pgComplete.Controls.Add(this.lblMembershipStatus);
			this.pgComplete.Location = new System.Drawing.Point(0, 0);
			this.pgComplete.Name = "pgComplete";
			this.pgComplete.Size = new System.Drawing.Size(522, 444);
			this.pgComplete.Style = LorlaVel.Controls.WizardPageStyle.Finish;
			this.pgComplete.TabIndex = 19;
			this.pgComplete.Title = "Membership Update Complete!";
			// 
			// lblMembershipStatus
			// 
			this.lblMembershipStatus.BackColor = System.Drawing.Color.Transparent;
			this.lblMembershipStatus.Location = new System.Drawing.Point(197, 119);
			this.lblMembershipStatus.Name = "lblMembershipStatus";
			this.lblMembershipStatus.Size = new System.Drawing.Size(287, 198);
			this.lblMembershipStatus.TabIndex = 0;
			this.lblMembershipStatus.Text = "The membership update is complete.  ";
			// 
			// pgProgress
			// 
			this.pgProgress.Controls.Add(this.label13);
			this.pgProgress.Controls.Add(this.progressBar);
			this.pgProgress.Description = "Please wait while the membership is being processed...";
			this.pgProgress.Location = new System.Drawing.Point(0, 0);
			this.pgProgress.Name = "pgProgress";
			this.pgProgress.Size = new System.Drawing.Size(522, 444);
			this.pgProgress.TabIndex = 18;
			this.pgProgress.Title = "Processing Membership";
			// 
			// label13
			// 
			this.label13.Location = new System.Drawing.Point(58, 140);
			this.label13.Name = "label13";
			this.label13.Size = new System.Drawing.Size(431, 33);
			this.label13.TabIndex = 5;
			this.label13.Text = "The membership is being submitted for processing.";
			// 
			// progressBar
			// 
			this.progressBar.Location = new System.Drawing.Point(111, 209);
			this.progressBar.Name = "progressBar";
			this.progressBar.Size = new System.Drawing.Size(275, 23);
			this.progressBar.Style = System.Windows.Forms.ProgressBarStyle.Marquee;
			this.progressBar.TabIndex = 0;
			// 
			// pgCreate
			// 
			this.pgCreate.Controls.Add(this.wizardSummary);
			this.pgCreate.Description = "Click Next to process membership";
			this.pgCreate.Location = new System.Drawing.Point(0, 0);
			this.pgCreate.Name = "pgCreate";
			this.pgCreate.Size = new System.Drawing.Size(522, 444);
			this.pgCreate.TabIndex = 15;
			this.pgCreate.Title = "Ready to Process Membership";
			// 
			// wizardSummary
			// 
			this.wizardSummary.BackColor = System.Drawing.SystemColors.Control;
			this.wizardSummary.BorderStyle = System.Windows.Forms.BorderStyle.None;
			this.wizardSummary.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.wizardSummary.Location = new System.Drawing.Point(25, 82);
			this.wizardSummary.Name = "wizardSummary";
			this.wizardSummary.Size = new System.Drawing.Size(454, 229);
			this.wizardSummary.TabIndex = 0;
			this.wizardSummary.Text = "Summary Information";
			// 
			// pgSuspendMembership
			// 
			this.pgSuspendMembership.Controls.Add(this.label6);
			this.pgSuspendMembership.Controls.Add(this.dtReactivate);
			this.pgSuspendMembership.Controls.Add(this.rbSuspendIndefinitely);
			this.pgSuspendMembership.Controls.Add(this.rbSuspendUntil);
			this.pgSuspendMembership.Description = "Select an option below to suspend the club membership.";
			this.pgSuspendMembership.Location = new System.Drawing.Point(0, 0);
			this.pgSuspendMembership.Name = "pgSuspendMembership";
			this.pgSuspendMembership.Size = new System.Drawing.Size(522, 444);
			this.pgSuspendMembership.TabIndex = 17;
			this.pgSuspendMembership.Title = "Suspend Membership Options";
			// 
			// label6
			// 
			this.label6.AutoSize = true;
			this.label6.Location = new System.Drawing.Point(94, 129);
			this.label6.Name = "label6";
			this.label6.Size = new System.Drawing.Size(110, 14);
			this.label6.TabIndex = 1;
			this.label6.Text = "Re-activation date:";
			// 
			// dtReactivate
			// 
			this.dtReactivate.Format = System.Windows.Forms.DateTimePickerFormat.Short;
			this.dtReactivate.Location = new System.Drawing.Point(210, 125);
			this.dtReactivate.Name = "dtReactivate";
			this.dtReactivate.Size = new System.Drawing.Size(134, 22);
			this.dtReactivate.TabIndex = 2;
			// 
			// rbSuspendIndefinitely
			// 
			this.rbSuspendIndefinitely.AutoSize = true;
			this.rbSuspendIndefinitely.Location = new System.Drawing.Point(56, 167);
			this.rbSuspendIndefinitely.Name = "rbSuspendIndefinitely";
			this.rbSuspendIndefinitely.Size = new System.Drawing.Size(231, 18);
			this.rbSuspendIndefinitely.TabIndex = 3;
			this.rbSuspendIndefinitely.Text = "Suspend this membership indefinitely.";
			this.rbSuspendIndefinitely.UseVisualStyleBackColor = true;
			// 
			// rbSuspendUntil
			// 
			this.rbSuspendUntil.AutoSize = true;
			this.rbSuspendUntil.Checked = true;
			this.rbSuspendUntil.Location = new System.Drawing.Point(56, 97);
			this.rbSuspendUntil.Name = "rbSuspendUntil";
			this.rbSuspendUntil.Size = new System.Drawing.Size(300, 18);
			this.rbSuspendUntil.TabIndex = 0;
			this.rbSuspendUntil.TabStop = true;
			this.rbSuspendUntil.Text = "Suspend this membership until the following date:";
			this.rbSuspendUntil.UseVisualStyleBackColor = true;
			this.rbSuspendUntil.CheckedChanged += new System.EventHandler(this.radioButton1_CheckedChanged);
			// 
			// pgCustomCodes
			// 
			this.pgCustomCodes.Description = "Set values specific to this customers membership.";
			this.pgCustomCodes.Location = new System.Drawing.Point(0, 0);
			this.pgCustomCodes.Name = "pgCustomCodes";
			this.pgCustomCodes.Size = new System.Drawing.Size(522, 444);
			this.pgCustomCodes.TabIndex = 20;
			this.pgCustomCodes.Title = "Custom Membership Codes";
			// 
			// ClubSignupWizard
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
			this.AutoValidate = System.Windows.Forms.AutoValidate.Disable;
			this.CausesValidation = false;
			this.ClientSize = new System.Drawing.Size(522, 510);
			this.Controls.Add(this.statusStrip);
			this.Controls.Add(this.signupWizard);
			this.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "ClubSignupWizard";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Club Signup Wizard";
			this.Load += new System.EventHandler(this.ClubSignupWizard_Load);
			this.statusStrip.ResumeLayout(false);
			this.statusStrip.PerformLayout();
			this.signupWizard.ResumeLayout(false);
			this.pgBillTo.ResumeLayout(false);
			this.pgBillTo.PerformLayout();
			this.groupBox2.ResumeLayout(false);
			this.pgMemberInfo.ResumeLayout(false);
			this.pgMemberInfo.PerformLayout();
			this.groupBox1.ResumeLayout(false);
			this.pgMembershipOptions.ResumeLayout(false);
			this.pgMembershipOptions.PerformLayout();
			this.pgAction.ResumeLayout(false);
			this.pgAction.PerformLayout();
			this.pgSelectClub.ResumeLayout(false);
			this.pgComplete.ResumeLayout(false);
			this.pgProgress.ResumeLayout(false);
			this.pgCreate.ResumeLayout(false);
			this.pgSuspendMembership.ResumeLayout(false);
			this.pgSuspendMembership.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		#endregion

		private LorlaVel.Controls.Wizard signupWizard;
		private LorlaVel.Controls.WizardPage pgSelectClub;
		private System.Windows.Forms.Label label11;
		private LorlaVel.Controls.WizardPage pgMembershipOptions;
		private System.Windows.Forms.Label label14;
		private System.Windows.Forms.TextBox txtReferralCustomer;
		private LorlaVel.Controls.WizardPage pgBillTo;
		private LorlaVel.Controls.WizardPage pgMemberInfo;
		private LorlaVel.Controls.WizardPage pgCreate;
		private System.Windows.Forms.RadioButton rbExpires;
		private System.Windows.Forms.RadioButton rbNoExpiration;
		private System.Windows.Forms.Button btnReferralCustomer;
		private System.Windows.Forms.ListBox lbClubList;
		private System.Windows.Forms.DateTimePicker dtExpiration;
		private System.Windows.Forms.ComboBox cbPickupLocations;
		private System.Windows.Forms.Label label21;
		private System.Windows.Forms.DateTimePicker dtStart;
		private System.Windows.Forms.RadioButton rbShipToLocation;
		private System.Windows.Forms.RadioButton rbPickupLocation;
		private System.Windows.Forms.Label label12;
		private System.Windows.Forms.Button btnGiftCustomer;
		private System.Windows.Forms.RichTextBox wizardSummary;
		private System.Windows.Forms.Label label19;
		private System.Windows.Forms.TextBox txtGiftCustomer;
		private System.Windows.Forms.Button btnEditShipAddress;
		private System.Windows.Forms.Button btnEditPaymentMethod;
		private System.Windows.Forms.GroupBox groupBox2;
		private System.Windows.Forms.RichTextBox txtPaymentMethod;
		private System.Windows.Forms.GroupBox groupBox1;
		private System.Windows.Forms.RichTextBox txtShipLocation;
		private System.Windows.Forms.Button btnDeleteReferral;
		private System.Windows.Forms.Button btnDeleteGiftMember;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.TextBox txtReferenceNum;
		private LorlaVel.Controls.WizardPage pgAction;
		private System.Windows.Forms.RadioButton rbCancelMembership;
		private System.Windows.Forms.RadioButton rbEditMembership;
		private System.Windows.Forms.Label label5;
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.RadioButton rbSuspendMembership;
		private LorlaVel.Controls.WizardPage pgSuspendMembership;
		private System.Windows.Forms.Label label6;
		private System.Windows.Forms.DateTimePicker dtReactivate;
		private System.Windows.Forms.RadioButton rbSuspendIndefinitely;
		private System.Windows.Forms.RadioButton rbSuspendUntil;
		private System.Windows.Forms.RadioButton rbReactivateMembership;
		private System.Windows.Forms.Label lblReactivate;
		private LorlaVel.Controls.WizardPage pgProgress;
		private System.Windows.Forms.ProgressBar progressBar;
		private LorlaVel.Controls.WizardPage pgComplete;
		private System.Windows.Forms.Label label13;
		private System.Windows.Forms.Label lblMembershipStatus;
		private LorlaVel.Controls.WizardPage pgCustomCodes;
		private System.Windows.Forms.StatusStrip statusStrip;
		private System.Windows.Forms.ToolStripProgressBar toolStripProgressBar1;
		private System.Windows.Forms.ToolStripStatusLabel statusBar;
		private System.Windows.Forms.ComboBox cbShippingAddress;
		private System.Windows.Forms.Button btnAddShipAddress;
		private System.Windows.Forms.Button btnAddPaymentMethod;
		private System.Windows.Forms.ComboBox cbPaymentMethod;
		private System.Windows.Forms.Label lblGiftPaymentWarning;
	}
}
