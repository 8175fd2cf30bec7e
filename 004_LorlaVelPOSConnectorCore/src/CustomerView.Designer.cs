using System.Drawing;
using System.Windows.Forms;
using LorlaVel.Controls;

namespace LorlaVel.POSConnector.Core
{
	partial class CustomerView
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

		#region Windows Form Designer generated code

		private ToolStrip toolStrip;
		private ToolStripButton selectCustomerButton;
		private ToolStripButton newCustomerButton;
		private ToolStripButton configureButton;
		private ToolStripButton exitToolStripMenuItem;
		private ToolStrip tsMenu;
		private ToolStripButton customerSummaryButton;
		private ToolStripButton notesButton;
		private ToolStripButton purchaseHistoryButton;
		private ToolStripButton visitsButton;
		private ToolStripButton clubsButton;
		private ToolStripButton groupsButton;
		private ToolStripButton eventsButton;
		private ToolStripButton pickupButton;
		private ToolStripButton loyaltyButton;
		private ToolStripButton discountRulesButton;
		private StatusStrip statusStrip;
		private ToolStripStatusLabel statusText;
		private ToolStripProgressBar statusProgressBar;
		private ToolStripStatusLabel cashierLabel;
		private ImageList formImages;
		private PagePanel views;

		private Label birthDateValueLabel;
		private Label emailAddressValueLabel;
		private Label loyaltyCardValueLabel;
		private Label phone1ValueLabel;
		private Label phone2ValueLabel;
		private Label mobilePhoneValueLabel;
		private Label address1ValueLabel;
		private Label address2ValueLabel;
		private Label address3ValueLabel;
		private Label accountBalanceValueLabel;
		private Label creditLimitValueLabel;
		private Label accountNumberValueLabel;
		private Label taxExemptValueLabel;
		private Label companyValueLabel;
		private Label loyaltyAmountValueLabel;
		private Label loyaltyPointsValueLabel;
		private Label totalSalesValueLabel;
		private Label totalPurchasesValueLabel;
		private Label lastPurchaseValueLabel;
		private TextBox programsTextBox;
		private TextBox clubsTextBox;
		private TextBox groupsTextBox;
		private TextBox notesTextBox;
		private DataGridView shippingAddressGrid;

		private ListBox notesListBox;
		private Button addNoteButton;
		private DataGridView purchaseHistoryGrid;
		private DataGridView visitHistoryGrid;
		private DataGridView clubsList;
		private Button clubSignupButton;
		private Button editClubMembershipButton;
		private DataGridView groupsList;
		private Button addGroupMembershipButton;
		private Button leaveGroupMembershipButton;
		private DataGridView eventsList;
		private Button addRSVPButton;
		private DataGridView orderPickupList;
		private Button pickupOrderButton;
		private Button pickupDetailsButton;
		private Button pickupReceiptButton;
		private DataGridView programBalanceGrid;
		private DataGridView couponGrid;
		private DataGridView discountRuleGrid;
		private Button exitButton;

		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.SuspendLayout();

			// Toolbar
			this.toolStrip = new ToolStrip { Name = "toolStrip" };
			this.selectCustomerButton = ToolButton("selectCustomerButton", "Select Customer", this.SelectCustomer_Click);
			this.newCustomerButton = ToolButton("newCustomerButton", "New Customer", this.NewCustomerButton_Click);
			this.configureButton = ToolButton("configureButton", "Configure", this.ConfigureButton_Click);
			this.exitToolStripMenuItem = ToolButton("exitToolStripMenuItem", "Exit", this.ExitToolStripMenuItem_Click);
			this.toolStrip.Items.AddRange(new ToolStripItem[] { this.selectCustomerButton, this.newCustomerButton, this.configureButton, this.exitToolStripMenuItem });

			// Side menu: one button per page
			this.tsMenu = new ToolStrip { Name = "tsMenu", Dock = DockStyle.Left, LayoutStyle = ToolStripLayoutStyle.VerticalStackWithOverflow, Width = 140 };
			this.customerSummaryButton = ToolButton("customerSummaryButton", "Customer", this.CustomerSummary_Click);
			this.notesButton = ToolButton("notesButton", "Notes", this.ViewNotes_Click);
			this.purchaseHistoryButton = ToolButton("purchaseHistoryButton", "Purchase History", this.PurchaseHistoryButton_Click);
			this.visitsButton = ToolButton("visitsButton", "Visits", this.VisitsButton_Click);
			this.clubsButton = ToolButton("clubsButton", "Clubs", this.ClubsButton_Click);
			this.groupsButton = ToolButton("groupsButton", "Groups", this.GroupsButton_Click);
			this.eventsButton = ToolButton("eventsButton", "Events", this.EventsButton_Click);
			this.pickupButton = ToolButton("pickupButton", "Pickups", this.PickupButton_Click);
			this.loyaltyButton = ToolButton("loyaltyButton", "Loyalty", this.LoyaltyButton_Click);
			this.discountRulesButton = ToolButton("discountRulesButton", "Discount Rules", this.DiscountRulesButton_Click);
			this.tsMenu.Items.AddRange(new ToolStripItem[] { this.customerSummaryButton, this.notesButton, this.purchaseHistoryButton, this.visitsButton, this.clubsButton, this.groupsButton, this.eventsButton, this.pickupButton, this.loyaltyButton, this.discountRulesButton });

			// Status bar
			this.statusStrip = new StatusStrip { Name = "statusStrip" };
			this.statusText = new ToolStripStatusLabel { Name = "statusText", Visible = false, Spring = true, TextAlign = ContentAlignment.MiddleLeft };
			this.statusProgressBar = new ToolStripProgressBar { Name = "statusProgressBar", Visible = false, Style = ProgressBarStyle.Marquee };
			this.cashierLabel = new ToolStripStatusLabel { Name = "cashierLabel" };
			this.statusStrip.Items.AddRange(new ToolStripItem[] { this.statusText, this.statusProgressBar, this.cashierLabel });

			// Note icon: blank placeholder
			this.formImages = new ImageList(this.components) { ImageSize = new Size(16, 16) };
			this.formImages.Images.Add(new Bitmap(16, 16));

			// Customer info page
			this.birthDateValueLabel = ValueLabel("birthDateValueLabel");
			this.emailAddressValueLabel = ValueLabel("emailAddressValueLabel");
			this.loyaltyCardValueLabel = ValueLabel("loyaltyCardValueLabel");
			this.phone1ValueLabel = ValueLabel("phone1ValueLabel");
			this.phone2ValueLabel = ValueLabel("phone2ValueLabel");
			this.mobilePhoneValueLabel = ValueLabel("mobilePhoneValueLabel");
			this.address1ValueLabel = ValueLabel("address1ValueLabel");
			this.address2ValueLabel = ValueLabel("address2ValueLabel");
			this.address3ValueLabel = ValueLabel("address3ValueLabel");
			this.accountBalanceValueLabel = ValueLabel("accountBalanceValueLabel");
			this.creditLimitValueLabel = ValueLabel("creditLimitValueLabel");
			this.accountNumberValueLabel = ValueLabel("accountNumberValueLabel");
			this.taxExemptValueLabel = ValueLabel("taxExemptValueLabel");
			this.companyValueLabel = ValueLabel("companyValueLabel");
			this.loyaltyAmountValueLabel = ValueLabel("loyaltyAmountValueLabel");
			this.loyaltyPointsValueLabel = ValueLabel("loyaltyPointsValueLabel");
			this.totalSalesValueLabel = ValueLabel("totalSalesValueLabel");
			this.totalPurchasesValueLabel = ValueLabel("totalPurchasesValueLabel");
			this.lastPurchaseValueLabel = ValueLabel("lastPurchaseValueLabel");
			this.programsTextBox = SummaryBox("programsTextBox");
			this.clubsTextBox = SummaryBox("clubsTextBox");
			this.groupsTextBox = SummaryBox("groupsTextBox");
			this.notesTextBox = SummaryBox("notesTextBox");
			this.shippingAddressGrid = Grid("shippingAddressGrid", "Title", "Name", "Address", "City", "State", "Zip");
			var info = new TableLayoutPanel { Dock = DockStyle.Fill, ColumnCount = 4, AutoScroll = true };
			AddField(info, "Account", this.accountNumberValueLabel);
			AddField(info, "Company", this.companyValueLabel);
			AddField(info, "Address", this.address1ValueLabel);
			AddField(info, "", this.address2ValueLabel);
			AddField(info, "", this.address3ValueLabel);
			AddField(info, "Email", this.emailAddressValueLabel);
			AddField(info, "Phone", this.phone1ValueLabel);
			AddField(info, "Phone 2", this.phone2ValueLabel);
			AddField(info, "Mobile", this.mobilePhoneValueLabel);
			AddField(info, "Birth date", this.birthDateValueLabel);
			AddField(info, "Loyalty card", this.loyaltyCardValueLabel);
			AddField(info, "Loyalty points", this.loyaltyPointsValueLabel);
			AddField(info, "Loyalty amount", this.loyaltyAmountValueLabel);
			AddField(info, "Balance", this.accountBalanceValueLabel);
			AddField(info, "Credit limit", this.creditLimitValueLabel);
			AddField(info, "Tax exempt", this.taxExemptValueLabel);
			AddField(info, "Total sales", this.totalSalesValueLabel);
			AddField(info, "Purchases", this.totalPurchasesValueLabel);
			AddField(info, "Last purchase", this.lastPurchaseValueLabel);
			AddField(info, "Programs", this.programsTextBox);
			AddField(info, "Clubs", this.clubsTextBox);
			AddField(info, "Groups", this.groupsTextBox);
			AddField(info, "Notes", this.notesTextBox);
			AddField(info, "Ship to", this.shippingAddressGrid);

			// Notes page
			this.notesListBox = new ListBox { Name = "notesListBox", Dock = DockStyle.Fill, DrawMode = DrawMode.OwnerDrawVariable, IntegralHeight = false };
			this.notesListBox.DrawItem += this.NotesListBox_DrawItem;
			this.notesListBox.MeasureItem += this.NotesListBox_MeasureItem;
			this.addNoteButton = PageButton("addNoteButton", "Add Note", this.AddNoteButton_Click);

			// History pages
			this.purchaseHistoryGrid = Grid("purchaseHistoryGrid", "purchaseHistoryIdColumn", "purchaseHistoryDateColumn", "purchaseHistoryStoreColumn", "purchaseHistoryReferenceNumberColumn",
				"purchaseHistoryLookupCodeColumn", "purchaseHistoryDescriptionColumn", "purchaseHistoryPriceColumn", "purchaseHistoryQuantityColumn", "purchaseHistoryLineCommentColumn", "purchaseHistoryTransactionCommentColumn");
			Headers(this.purchaseHistoryGrid, "Id", "Date", "Store", "Reference", "Item", "Description", "Price", "Quantity", "Line Comment", "Comment");
			this.visitHistoryGrid = Grid("visitHistoryGrid", "Id", "Date", "Store", "Reference", "Type", "Description", "Quantity");

			// Membership pages
			this.clubsList = Grid("clubsList", "Club", "Delivery", "Status", "Started");
			this.clubsList.SelectionChanged += this.ClubsList_SelectionChanged;
			this.clubSignupButton = PageButton("clubSignupButton", "Sign Up", this.ClubSignupButton_Click);
			this.editClubMembershipButton = PageButton("editClubMembershipButton", "Edit", this.EditClubMembershipButton_Click);
			this.groupsList = Grid("groupsList", "Id", "Edit at POS", "Group", "Joined");
			this.groupsList.SelectionChanged += this.GroupsList_SelectionChanged;
			this.addGroupMembershipButton = PageButton("addGroupMembershipButton", "Join", this.AddGroupMembershipButton_Click);
			this.leaveGroupMembershipButton = PageButton("leaveGroupMembershipButton", "Leave", null);
			this.eventsList = Grid("eventsList", "Id", "Event", "RSVP");
			this.eventsList.SelectionChanged += this.EventsList_SelectionChanged;
			this.addRSVPButton = PageButton("addRSVPButton", "RSVP", this.AddRSVPButton_Click);

			// Pickup page
			this.orderPickupList = Grid("orderPickupList", "Status", "Order", "Title", "Comment");
			this.orderPickupList.SelectionChanged += this.OrderPickupList_SelectionChanged;
			this.pickupOrderButton = PageButton("pickupOrderButton", "&Pickup", this.PickupOrderButton_Click);
			this.pickupDetailsButton = PageButton("pickupDetailsButton", "Details", null);
			this.pickupReceiptButton = PageButton("pickupReceiptButton", "Receipt", null);

			// Loyalty and rule pages
			this.programBalanceGrid = Grid("programBalanceGrid", "Id", "Code", "Name", "Quantity");
			this.couponGrid = Grid("couponGrid", "Status", "Code", "Name", "Used", "Active", "Start", "End");
			this.discountRuleGrid = Grid("discountRuleGrid", "Code", "Name", "Type", "Scope", "Priority", "Reason");

			this.exitButton = new Button { Name = "exitButton", Text = "Close", Dock = DockStyle.Bottom };
			this.exitButton.Click += this.ExitButton_Click;

			this.views = new PagePanel { Name = "views", Dock = DockStyle.Fill };
			AddPage("customerInfoPage", info);
			AddPage("notesPage", this.notesListBox, this.addNoteButton);
			AddPage("purchaseHistoryPage", this.purchaseHistoryGrid);
			AddPage("visitsPage", this.visitHistoryGrid);
			AddPage("clubsPage", this.clubsList, this.clubSignupButton, this.editClubMembershipButton);
			AddPage("groupsPage", this.groupsList, this.addGroupMembershipButton, this.leaveGroupMembershipButton);
			AddPage("eventsPage", this.eventsList, this.addRSVPButton);
			AddPage("pickupsPage", this.orderPickupList, this.pickupOrderButton, this.pickupDetailsButton, this.pickupReceiptButton);
			var balances = new SplitContainer { Dock = DockStyle.Fill, Orientation = Orientation.Horizontal };
			balances.Panel1.Controls.Add(this.programBalanceGrid);
			balances.Panel2.Controls.Add(this.couponGrid);
			AddPage("loyaltyPage", balances);
			AddPage("discountRulesPage", this.discountRuleGrid);

			// CustomerView
			this.AutoScaleMode = AutoScaleMode.Font;
			this.ClientSize = new Size(900, 600);
			this.Controls.Add(this.views);
			this.Controls.Add(this.tsMenu);
			this.Controls.Add(this.exitButton);
			this.Controls.Add(this.toolStrip);
			this.Controls.Add(this.statusStrip);
			this.KeyPreview = true;
			this.Name = "CustomerView";
			this.StartPosition = FormStartPosition.CenterParent;
			this.Text = "lorlaVel Customer View";
			this.Shown += this.CustomerView_Shown;
			this.KeyPress += this.CustomerView_KeyPress;
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		#endregion

		private static ToolStripButton ToolButton(string name, string text, System.EventHandler click)
		{
			var button = new ToolStripButton { Name = name, Text = text, DisplayStyle = ToolStripItemDisplayStyle.Text };
			button.Click += click;
			return button;
		}

		private static Label ValueLabel(string name)
		{
			return new Label { Name = name, AutoSize = true };
		}

		private static TextBox SummaryBox(string name)
		{
			return new TextBox { Name = name, ReadOnly = true, Multiline = true, Width = 300, Height = 40 };
		}

		private static Button PageButton(string name, string text, System.EventHandler click)
		{
			var button = new Button { Name = name, Text = text, Enabled = false };
			if (click != null)
				button.Click += click;
			return button;
		}

		private static DataGridView Grid(string name, params string[] columns)
		{
			var grid = new DataGridView
			{
				Name = name, Dock = DockStyle.Fill, ReadOnly = true, AllowUserToAddRows = false, AllowUserToDeleteRows = false,
				SelectionMode = DataGridViewSelectionMode.FullRowSelect, MultiSelect = false, RowHeadersVisible = false
			};
			foreach (var column in columns)
				grid.Columns.Add(new DataGridViewTextBoxColumn { Name = column, HeaderText = column });
			return grid;
		}

		/// <summary>Gives the grid's columns, in order, headers other than their names.</summary>
		private static void Headers(DataGridView grid, params string[] headers)
		{
			for (int i = 0; i < headers.Length; i++)
				grid.Columns[i].HeaderText = headers[i];
		}

		private static void AddField(TableLayoutPanel table, string caption, Control value)
		{
			table.Controls.Add(new Label { Text = caption, AutoSize = true });
			table.Controls.Add(value);
		}

		private void AddPage(string name, Control content, params Button[] buttons)
		{
			var page = new Page { Name = name, Dock = DockStyle.Fill };
			page.Controls.Add(content);
			if (buttons.Length > 0)
			{
				var bar = new FlowLayoutPanel { Dock = DockStyle.Bottom, AutoSize = true };
				bar.Controls.AddRange(buttons);
				page.Controls.Add(bar);
			}
			this.views.Controls.Add(page);
		}
	}
}
