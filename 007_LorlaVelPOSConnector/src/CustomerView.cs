/*
 * Shows one customer's details and related data in a Windows Forms window, using results from SOAP
 * web services: purchase history, pickup orders, groups, clubs and loyalty. Two static factory
 * methods build authenticated service proxies from the device credentials in the connector
 * settings. Asynchronous completion handlers pass their results into shared completion methods.
 * Those methods store results in fields such as _customer, _purchaseHistory and _pickupOrders.
 * They then run UI work (hiding the progress indicator, setting sidebar buttons, filling grids)
 * through delegate fields passed to CheckAndInvoke. Sidebar state depends only on whether
 * _customer is set: with no customer, the view returns to the customer info page and the data
 * pages are disabled.
 */
using System;
using System.Drawing;
using System.Collections.Generic;
using System.Xml.Serialization;
using System.Windows.Forms;

using LorlaVel.Connector;

using LorlaVel.VSFramework;
using LorlaVel.VSFramework.ReferenceEntityMgmt;
using LorlaVel.VSFramework.OrderProcessing;

using LorlaVel.Controls;
using System.Runtime.CompilerServices;

namespace LorlaVel.POSConnector
{
    public partial class CustomerView : Form
    {
        private bool _customerChanged = false;
        /// <summary>
        /// Read by CheckAndInvoke: once true, no queued delegate is invoked on the form, so late
        /// service callbacks do nothing to the UI.
        /// </summary>
        private bool _formClosing = false;
        /// <summary>
        /// Copied from the customer on each successful load in LoadCustomerComplete; failed loads
        /// leave the previous values in place.
        /// </summary>
        private int _customerId;
        private string _cashierName;
        private string _accountNumber;

        /// <summary>
        /// Null until a customer load succeeds; SetMenuStatesImpl enables or disables every data
        /// page button based only on this field.
        /// </summary>
        private Customer _customer;
        /// <summary>
        /// Reset to null whenever a new customer loads, so an earlier customer's history is never
        /// kept. It is filled again only by a successful LoadPurchaseHistoryComplete.
        /// </summary>
        private Transaction[] _purchaseHistory;
        /// <summary>
        /// Set only by a successful LoadPickupOrdersComplete, before the grid-fill delegate runs so
        /// that the fill reads the new array.
        /// </summary>
        private Order[] _pickupOrders;

        /// <summary>
        /// These parameterless delegates wrap the *Impl methods so that completion callbacks can
        /// hand UI work to Control.Invoke through CheckAndInvoke.
        /// </summary>
        private delegate void LoadPurchaseHistoryData();
        private LoadPurchaseHistoryData _LoadPurchaseHistoryData;

        private delegate void LoadPickupOrderData();
        private LoadPickupOrderData _LoadPickupOrderData;

        private delegate void CloseProgress();
        private CloseProgress _CloseProgress;
        
        private delegate void SetMenuStates();
        private SetMenuStates _SetMenuStates;

        private bool _fLoyaltyBalancesSet = false;

        /// <summary>
        /// Cleared on each failed customer-load path (cancelled, error or null result); a
        /// successful load leaves it unchanged.
        /// </summary>
        private bool _quickSet = false;

        /// <summary>
        /// Static, so one country and state list is shared by every open instance of this form.
        /// </summary>
        private static Country[] _countryList;
        private static State[] _stateList;

        /// <summary>
        /// Replaced by the groups-load completion: an empty list when the service returns no
        /// result, and unchanged when the call is cancelled or fails.
        /// </summary>
        private List<SubscriberGroup> _availableGroups;
        private List<SubscriberGroupMembership> _currentGroupMembership;
        private List<Club> _availableClubs;
        private List<ClubMembership> _currentClubMembership;

        private bool _requireCustomerOnClose = false;

        private DataGridViewRow _selectedRow;

        private ListBoxDelegates _listboxDelegates;
        private ControlDelegates _controlDelegates;

        private string[] _args;

        /// <summary>
        /// Groups the nine page action buttons so they can be handled together; the constructor
        /// builds it after InitializeComponent has created the buttons.
        /// </summary>
        private Button[] actionButtons;

        /// <summary>
        /// Designer-created controls; InitializeComponent builds them, so none can be used before
        /// the constructor has called it.
        /// </summary>
        private System.ComponentModel.IContainer components;
        private DataGridView clubsList;
        private CustomToolStrip customToolStrip1;
        private PagePanel views;
        private Page pgCustomer;
        private Page pgLoyalty;
        private Page pgClubs;
        private Page pgEvents;
        private Page pgGroups;
        private Page pgPickup;
        private DataGridView eventsList;
        private DataGridView groupsList;
        private Label lblPageTitle;
        private DataGridView orderPickupList;
        private Button btnAddClubMembership;
        private Button btnAddGroupMembership;
        private Label label11;
        private Label label12;
        private Line separator1;
        private Button btnEditClubMembership;
        private Button btnAddRSVP;
        private Button btnPickupOrder;
        private Label lblFirstName;
        private Label lblLastName;
        private DataGridView loyaltyBalances;
        private DataGridViewTextBoxColumn Column16;
        private DataGridViewTextBoxColumn Column17;
        private DataGridViewTextBoxColumn Column6;
        private DataGridViewTextBoxColumn Column13;
        private DataGridViewTextBoxColumn Column14;
        private DataGridViewTextBoxColumn Column15;
        private DataGridViewTextBoxColumn Column18;
        private Label label2;
        private Label label4;
        private Label lblAccountNumber;
        private Label lblHomePhone;
        private Label lblCompanyName;
        private Label label8;
        private Label label7;
        private Label label6;
        private Label label5;
        private Label label1;
        private Label label9;
        private Label label13;
        private Label label10;
        private Label label14;
        private Line separator2;
        private Line separator3;
        private Label lblLoyaltyCardNumber;
        private Label lblLoyaltyBalance;
        private Label lblLoyaltyPoints;
        private Label lblBirthDate;
        private Label lblTaxExempt;
        private Label lblCreditLimit;
        private Label lblAccountBalance;
        private TableLayoutPanel tableLayoutPanel1;
        private TableLayoutPanel tableLayoutPanel2;
        private DataGridViewTextBoxColumn Id;
        private DataGridViewTextBoxColumn EventName;
        private DataGridViewTextBoxColumn eventListCreated;
        private DataGridViewTextBoxColumn Column7;
        private DataGridViewTextBoxColumn Column5;
        private DataGridViewTextBoxColumn GroupCreated;
        private Page pgNotes;
        private NotesListBox lbNotes;
        private Button btnAddNote;
        private ImageList formImages;
        private ToolStripButton btnExit;
        private ToolStripButton btnCustomerInfo;
        private ToolStrip tsMenu;
        private ToolStripButton btnPickup;
        private ToolStripButton btnSummaryInfo;
        private ToolStripButton btnNotes;
        private ToolStripButton btnLoyalty;
        private ToolStripButton btnEvents;
        private ToolStripButton btnGroups;
        private ToolStripButton btnClubs;
        private ToolStripButton btnNewCustomer;
        private Button btnEditCustomer;
        private ToolStripButton btnDiscountRules;
        private Page pgDiscounts;
        private DataGridView discountList;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn1;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn4;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn5;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn7;
        private DataGridViewTextBoxColumn Scope;
        private DataGridViewTextBoxColumn Priority;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn6;
        private StatusStrip statusStrip1;
        private ToolStripProgressBar statusProgressBar;
        private ToolStripStatusLabel statusText;
        private Button btnLeaveGroupMembership;
        private Label lblGroups;
        private TableLayoutPanel tableLayoutPanel3;
        private Label label18;
        private Label label19;
        private Line separator5;
        private Label label21;
        private Label lblEmailAddress;
        private Label label22;
        private Label label23;
        private Label lblAddress1;
        private Label lblAddress2;
        private Label lblAddress3;
        private Label label15;
        private TextBox txtGroups;
        private TextBox txtClubs;
        private Line separator4;
        private Label label16;
        private Label lblWorkPhone;
        private Label label17;
        private Label lblMobilePhone;
        private Label label24;
        private ToolStripButton btnPurchaseHistory;
        private Page pgPurchaseHistory;
        private ToolStripButton btnRefreshCustomer;
        private DataGridViewTextBoxColumn status;
        private DataGridViewTextBoxColumn Column8;
        private DataGridViewTextBoxColumn Column9;
        private DataGridViewTextBoxColumn Column10;
        private DataGridView purchaseHistoryGrid;
        private Button btnPickupDetails;
        private Button btnPurchaseDetails;
        private Label label25;
        private Line notesSeparator;
        private Line programSeparator;
        private TextBox txtPrograms;
        private TextBox txtNotes;
        private DataGridViewTextBoxColumn Column1;
        private DataGridViewTextBoxColumn Column3;
        private DataGridViewTextBoxColumn Column2;
        private ToolStripButton btnConfigure;
        private ToolStripButton toolStripButton1;
        private ToolStripButton toolStripButton2;
        private Button btnLoadBalance;
        private PictureBox pbLogo;
        private Button btnLoadPickup;
        private DataGridViewTextBoxColumn purchaseHistoryIdColumn;
        private DataGridViewTextBoxColumn purchaseHistoryDateColumn;
        private DataGridViewTextBoxColumn purchaseHistoryStoreColumn;
        private DataGridViewTextBoxColumn purchaseHistoryReferenceNumberColumn;
        private DataGridViewTextBoxColumn purchaseHistoryLookupCodeColumn;
        private DataGridViewTextBoxColumn purchaseHistoryDescriptionColumn;
        private DataGridViewTextBoxColumn purchaseHistoryPriceColumn;
        private DataGridViewTextBoxColumn purchaseHistoryQuantityColumn;

        public CustomerView()
        {
            // Must run first, because every later step in the constructor reads controls that this
            // call creates.
            this.InitializeComponent();

            tsMenu.Renderer = new SidebarRenderer();

            // The order here does not matter for the shown code, which only builds the array.
            this.actionButtons = new Button[] {
                this.btnAddClubMembership,
                this.btnAddGroupMembership,
                this.btnLoadBalance,
                this.btnEditClubMembership,
                this.btnEditCustomer,
                this.btnLeaveGroupMembership,
                this.btnPickupDetails,
                this.btnPickupOrder,
                this.btnPurchaseDetails
            };
            
            // Each Impl method is wrapped once here, so every marshalled call reuses the same
            // delegate instance instead of allocating a new one.
            _LoadPurchaseHistoryData = new LoadPurchaseHistoryData(LoadPurchaseHistoryDataImpl);
            _LoadPickupOrderData = new LoadPickupOrderData(LoadPickupOrderDataImpl);
            _CloseProgress = new CloseProgress(CloseProgressImpl);
            _SetMenuStates = new SetMenuStates(SetMenuStatesImpl);


            _controlDelegates = new LorlaVel.VSFramework.ControlDelegates();
            _listboxDelegates = new LorlaVel.VSFramework.ListBoxDelegates();

            // Grid cells and column headers get the same 8-point regular font, so header and row
            // text match in size.
            purchaseHistoryGrid.DefaultCellStyle.Font = new Font("Tahoma", 8, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            purchaseHistoryGrid.ColumnHeadersDefaultCellStyle.Font = new Font("Tahoma", 8, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
        }
        /// <summary>
        /// Raised by LoadCustomerComplete after a successful load, with the new customer in the
        /// event args, once the customer data has been loaded into the form.
        /// </summary>
        public event CustomerChangedEventHandler CustomerChanged;

        public event BeforeSelectCustomerEventHandler BeforeSelectCustomer;
        

        /// <summary>
        /// Write-only: callers supply start-up arguments, and the value is kept in _args.
        /// </summary>
        public string[] Args
        {
            set { _args = value; }
        }

        /// <summary>
        /// Each call returns a new, separately configured proxy. It attaches a policy with a
        /// username-over-transport assertion, then a username token built from the device key and
        /// password. It points the proxy at the default endpoint or at the custom base URL with the
        /// service path appended.
        /// </summary>
        public static ReferenceEntityMgmtWse GetEntityMgmtService()
        {
            ReferenceEntityMgmtWse Soap = new ReferenceEntityMgmtWse();

            Microsoft.Web.Services3.Design.PolicyAssertion assertion;
            assertion = new Microsoft.Web.Services3.Design.UsernameOverTransportAssertion();

            //Create policy object
            Microsoft.Web.Services3.Design.Policy policy = new Microsoft.Web.Services3.Design.Policy(new Microsoft.Web.Services3.Design.PolicyAssertion[] { });

            //Add assertions
            policy.Assertions.Add(assertion);

            //Set policy on web service proxy                  
            Soap.SetPolicy(policy);

            // Credentials are read from ConnectorSettings.Current on every call, so a settings
            // change takes effect for the next proxy created. The password goes into the header
            // as-is, with protection left to the transport the assertion requires.
            Microsoft.Web.Services3.Security.Tokens.UsernameToken test = new Microsoft.Web.Services3.Security.Tokens.UsernameToken(ConnectorSettings.Current.DeviceKey, ConnectorSettings.Current.DevicePassword, Microsoft.Web.Services3.Security.Tokens.PasswordOption.SendPlainText);

            // add it to a SOAP header
            Soap.SetClientCredential<Microsoft.Web.Services3.Security.Tokens.UsernameToken>(test);

            string url;
            if (ConnectorSettings.Current.UseDefaultUrl)
                url = "https://ws.lorlavel.com/1.3/ReferenceEntityMgmt.asmx";
            else
                url = string.Format("{0}/1.3/ReferenceEntityMgmt.asmx", ConnectorSettings.Current.CustomUrl);

            Soap.Url = url;
            // Only this proxy changes the security timestamp TTL; the order-processing proxy keeps
            // the library default.
            Soap.RequestSoapContext.Security.Timestamp.TtlInSeconds = -1;

            return Soap;
        }

        /// <summary>
        /// Built the same way as GetEntityMgmtService: the same policy and credentials, with the
        /// order-processing endpoint and no timestamp TTL change.
        /// </summary>
        public static OrderProcessingWse GetOrderProcessingWebService()
        {
            OrderProcessingWse Soap = new OrderProcessingWse();

            //Create and initialize policy assertion 
            Microsoft.Web.Services3.Design.PolicyAssertion assertion;
            assertion = new Microsoft.Web.Services3.Design.UsernameOverTransportAssertion();

            //Create policy object
            Microsoft.Web.Services3.Design.Policy policy = new Microsoft.Web.Services3.Design.Policy(new Microsoft.Web.Services3.Design.PolicyAssertion[] { });

            //Add assertions
            policy.Assertions.Add(assertion);

            //Set policy on web service proxy                  
            Soap.SetPolicy(policy);

            Microsoft.Web.Services3.Security.Tokens.UsernameToken test = new Microsoft.Web.Services3.Security.Tokens.UsernameToken(ConnectorSettings.Current.DeviceKey, ConnectorSettings.Current.DevicePassword, Microsoft.Web.Services3.Security.Tokens.PasswordOption.SendPlainText);

            // add it to a SOAP header
            Soap.SetClientCredential<Microsoft.Web.Services3.Security.Tokens.UsernameToken>(test);

            string url;
            if (ConnectorSettings.Current.UseDefaultUrl)
                url = "https://ws.lorlavel.com/1.3/OrderProcessing.asmx";
            else
                url = string.Format("{0}/1.3/OrderProcessing.asmx", ConnectorSettings.Current.CustomUrl);

            Soap.Url = url;

            return Soap;
        }

        /// <summary>
        /// A cancelled or failed call shows a message and leaves _availableGroups as it was; a null
        /// result becomes an empty list, so later code can iterate without a null check.
        /// </summary>
        private void LoyaltyService_GetAllSubscriberGroupsCompleted(object sender, GetAllSubscriberGroupsCompletedEventArgs e)
        {
            if (e.Cancelled)
            {
                // On cancellation e.Error may be null; the message box is still passed it, as in
                // the error branch.
                GARLAVEXMessageBox.Show("Group load was cancelled.  Customer groups will not be available.", "BeldaVex Loyalty", null, e.Error);
            }
            else if (e.Error != null)
            {
                GARLAVEXMessageBox.Show("Unable to load the customer groups.  Customer groups will not be available.", "BeldaVex Loyalty", null, e.Error);
            }
            else if (e.Result == null)
            {
                this._availableGroups = new List<SubscriberGroup>(0);
            }
            else
            {
                // Sized to the result length before AddRange, so the copy needs no reallocation.
                this._availableGroups = new List<SubscriberGroup>(e.Result.Length);
                this._availableGroups.AddRange(e.Result);
            }
        }

        /// <summary>
        /// Touches controls, so it runs on the UI thread; the completion methods reach it through
        /// CheckAndInvoke(_SetMenuStates).
        /// </summary>
        private void SetMenuStatesImpl()
        {
            if (_customer != null)
            {
                btnDiscountRules.Enabled = true;
                btnNotes.Enabled = true;
                btnPurchaseHistory.Enabled = true;
                btnPickup.Enabled = true;
                btnClubs.Enabled = true;
                btnGroups.Enabled = true;
                btnLoyalty.Enabled = true;
                btnEvents.Enabled = true;
            }
            else
            {
                // The page switches before the buttons are disabled, so the user is never left on
                // a page whose sidebar button has just been turned off.
                ShowPage(CustomerViewPage.CustomerInfo);

                btnDiscountRules.Enabled = false;
                btnNotes.Enabled = false;
                btnPurchaseHistory.Enabled = false;
                btnPickup.Enabled = false;
                btnClubs.Enabled = false;
                btnGroups.Enabled = false;
                btnLoyalty.Enabled = false;
                btnEvents.Enabled = false;
            }
        }

        private void OrderService_LoadCustomerCompleted(object sender, LorlaVel.VSFramework.OrderProcessing.LoadCustomerCompletedEventArgs e)
        {
            // Loads by id and loads by account number both feed the same completion logic, so they
            // give identical UI results.
            LoadCustomerComplete(e.Cancelled, e.Error, e.Result);
        }

        private void OrderService_LoadCustomerFromAccountNumberCompleted(object sender, LorlaVel.VSFramework.OrderProcessing.LoadCustomerFromAccountNumberCompletedEventArgs e)
        {
            LoadCustomerComplete(e.Cancelled, e.Error, e.Result);
        }

        private void OrderService_GetAllTransactionsByCustomerCompleted(object sender, GetAllTransactionsByCustomerCompletedEventArgs e)
        {
            // Only unpacks the event args; all handling, including marshalling to the UI thread,
            // is in LoadPurchaseHistoryComplete.
            LoadPurchaseHistoryComplete(e.Cancelled, e.Error, e.Result);
        }

        private void OrderService_GetPickupOrdersByCustomerCompleted(object sender, GetPickupOrdersByCustomerCompletedEventArgs e)
        {
            // Only unpacks the event args; all handling is in LoadPickupOrdersComplete.
            LoadPickupOrdersComplete(e.Cancelled, e.Error, e.Result);
        }

        /// <summary>
        /// Returns null without calling the delegate if the form is disposed or closing, so
        /// callbacks that finish after close do nothing. Otherwise Control.Invoke runs the delegate
        /// on the UI thread and blocks until it returns. Its return value is passed back, and for
        /// the void delegates used here that value is null.
        /// </summary>
        private object CheckAndInvoke(Delegate method)
        {
            if (this.IsDisposed)
                return null;
            
            if (_formClosing)
                return null;
            
            return this.Invoke(method);
        }

        
        private void LoadCustomerComplete(bool cancelled, Exception error, Customer customer)
        {
            // Runs first on every path, so the progress indicator is hidden whether the load
            // succeeded, failed or was cancelled.
            CheckAndInvoke(_CloseProgress);

            // Each failure path refreshes the menu state but keeps any earlier _customer, so the
            // sidebar still reflects the customer shown before.
            if (cancelled)
            {
                _quickSet = false;
                CheckAndInvoke(_SetMenuStates);
            }
            else if (error != null)
            {
                _quickSet = false;
                GARLAVEXMessageBox.Show("An error occured while contacting lorlaVel.", "POS Connector for RMS", null, error);
                CheckAndInvoke(_SetMenuStates);
            }
            else if (customer == null)
            {
                _quickSet = false;
                GARLAVEXMessageBox.Show("Unable to load the customer.", "POS Connector for RMS");
                CheckAndInvoke(_SetMenuStates);
            }
            else
            {
                btnExit.Enabled = true;
                btnRefreshCustomer.Enabled = true;
                // Id, account number and customer object are all taken from the same result, so
                // they always describe one customer.
                _customerId = customer.Id;
                _accountNumber = customer.AccountNumber;
                _customer = customer;
                // Cleared so the earlier customer's transactions cannot stay attached to the new
                // customer; they load again on request.
                _purchaseHistory = null;

                // Runs after _customer is assigned, so SetMenuStatesImpl sees the new customer and
                // enables the data pages.
                CheckAndInvoke(_SetMenuStates);

                LoadCustomerData();

                // Checked for null because with no subscribers the event field is null and calling
                // it would throw.
                if (CustomerChanged != null)
                {
                    CustomerChanged(this, new CustomerChangedEventArgs(_customer));
                }
            }
        }

        /// <summary>
        /// Every path hides the progress indicator and re-enables refresh, so a failed or cancelled
        /// load never leaves the form stuck in a loading state.
        /// </summary>
        private void LoadPurchaseHistoryComplete(bool cancelled, Exception error, Transaction[] transactions)
        {
            CheckAndInvoke(_CloseProgress);
            btnRefreshCustomer.Enabled = true;

            if (cancelled)
            {
                CheckAndInvoke(_SetMenuStates);
            }
            else if (error != null)
            {
                GARLAVEXMessageBox.Show("An error occured while contacting lorlaVel.", "POS Connector for RMS", null, error);
                CheckAndInvoke(_SetMenuStates);
            }
            else if (transactions == null)
            {
                GARLAVEXMessageBox.Show("Unable to load the transactions.", "POS Connector for RMS");
                CheckAndInvoke(_SetMenuStates);
            }
            else
            {
                // Stored before the grid-fill delegate is invoked below, because
                // LoadPurchaseHistoryDataImpl reads this field.
                _purchaseHistory = transactions;
                btnLoadBalance.Enabled = true;
                
                CheckAndInvoke(_SetMenuStates);
                // Invoked after _SetMenuStates, so the buttons are set before the grid is filled.
                CheckAndInvoke(_LoadPurchaseHistoryData);
            }

        }

        /// <summary>
        /// Same pattern as LoadPurchaseHistoryComplete. The load-pickup button is re-enabled on
        /// every path, so the user can retry after a cancelled or failed call.
        /// </summary>
        private void LoadPickupOrdersComplete(bool cancelled, Exception error, Order[] orders)
        {
            CheckAndInvoke(_CloseProgress);
            btnLoadPickup.Enabled = true;
            btnRefreshCustomer.Enabled = true;

            if (cancelled)
            {
                CheckAndInvoke(_SetMenuStates);
            }
            else if (error != null)
            {
                GARLAVEXMessageBox.Show("An error occured while contacting lorlaVel.", "POS Connector for RMS", null, error);
                CheckAndInvoke(_SetMenuStates);
            }
            else if (orders == null)
            {
                // Shown when the service returns no order array; the call itself did not raise an
                // error.
                GARLAVEXMessageBox.Show("Unable to load the transactions.", "POS Connector for RMS");
                CheckAndInvoke(_SetMenuStates);
            }
            else
            {
                _pickupOrders = orders;

                CheckAndInvoke(_SetMenuStates);

                // Runs last, after _pickupOrders is set and the buttons are updated, so the grid
                // is filled from the new orders.
                CheckAndInvoke(_LoadPickupOrderData);
            }
        }

        /// <summary>
        /// Disables and hides the progress bar and clears and hides the status text, so nothing
        /// from an earlier load stays in the status strip.
        /// </summary>
        private void CloseProgressImpl()
        {
            statusProgressBar.Enabled = false;
            statusProgressBar.Visible = false;

            statusText.Text = "";
            statusText.Visible = false;
        }

        /// <summary>
        /// Edit and leave actions depend on the current grid row counts, so this is correct only
        /// after the clubs and groups grids are filled. For example, with 0 club rows, Edit club
        /// membership stays disabled while Add stays enabled.
        /// </summary>
        private void SetButtonStateAfterLoad()
        {
            btnEditCustomer.Enabled = true;

            btnAddClubMembership.Enabled = true;
            btnEditClubMembership.Enabled = (clubsList.Rows.Count > 0);

            btnAddRSVP.Enabled = true;

            btnAddGroupMembership.Enabled = true;
            btnLeaveGroupMembership.Enabled = (groupsList.Rows.Count > 0);

            btnLoadBalance.Enabled = true;
            
        }
    }
}
