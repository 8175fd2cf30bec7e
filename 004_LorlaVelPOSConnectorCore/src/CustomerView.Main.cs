/*
 * Drives the customer form. A customer is loaded through the legacy service with related entities
 * included; the summary, notes and membership pages are filled from them, then the remaining lists
 * are fetched one after another. _customer and _offLine decide which menu and page buttons are
 * enabled, and every path that changes either of them calls SetMenuStates and
 * SetButtonStateAfterLoad. The static helpers build SOAP proxies with device credentials and cache
 * reference lists for the older screens.
 */
using System;
using System.Text.RegularExpressions;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using LorlaVel.Controls;
using LorlaVel.POSConnector.Core.Configuration;
using LorlaVel.VSFramework.OrderProcessing;
using LorlaVel.VSFramework.ReferenceEntityMgmt;
using lorlaVel.Utilities;

namespace LorlaVel.POSConnector.Core
{
    /// <summary>
    /// The pages of the customer view; each value is the page index in <c>views</c>.
    /// </summary>
    public enum CustomerViewPage
    {
        /// <summary>
        /// Values follow the order in which InitializeComponent calls AddPage, so inserting a page
        /// there shifts every later value.
        /// </summary>
        CustomerInfo = 0,
        CustomerNotes = 1,
        PurchaseHistory = 2,
        Visits = 3,
        ClubMemberships = 4,
        GroupMemberships = 5,
        EventMemberships = 6,
        OrderPickups = 7,
        LoyaltyBalances = 8,
        /// <summary>
        /// Both names map to page 8, the loyalty page whose split view holds program balances and
        /// coupons.
        /// </summary>
        ProductBalances = LoyaltyBalances,
        DiscountRules = 9
    }

    /// <summary>
    /// The customer screen: a customer is chosen by account number, read through the legacy
    /// service and shown page by page; histories, addresses, balances, rules, pickups and coupons
    /// are loaded after the summary.
    /// </summary>
    public partial class CustomerView : Form
    {
        readonly ILoyaltyClient _loyaltyClient;
        /// <summary>
        /// Null means no customer. Menu and action-button states are computed from this field.
        /// </summary>
        Customer _customer;
        /// <summary>
        /// Set from the selection dialog before loading, then replaced by the loaded customer's own
        /// AccountNumber.
        /// </summary>
        string _accountNumber;
        string _cashierCode;
        /// <summary>
        /// Changed only through SetOffLine; while it is true, SetButtonStateAfterLoad disables the
        /// customer action buttons.
        /// </summary>
        bool _offLine;
        DataGridViewRow _selectedRow;
        /// <summary>
        /// The side-menu buttons in page order. customerSummaryButton is never disabled, so the
        /// info page stays reachable.
        /// </summary>
        readonly ToolStripButton[] _menuButtons;
        /// <summary>
        /// The page buttons that act on a customer. All of them are disabled when a load starts.
        /// </summary>
        readonly Control[] _actionButtons;

        public CustomerView(ILoyaltyClient client)
        {
            // Throws ArgumentNullException before any control is created.
            Guard.NotNull(client, nameof(client));
            _loyaltyClient = client;
            InitializeComponent();

            // Built after InitializeComponent, because the button fields are null until it runs.
            _menuButtons = new[] { customerSummaryButton, notesButton, purchaseHistoryButton, visitsButton, clubsButton, groupsButton, eventsButton, pickupButton, loyaltyButton, discountRulesButton };
            _actionButtons = new Control[] { addNoteButton, clubSignupButton, editClubMembershipButton, addGroupMembershipButton, leaveGroupMembershipButton, addRSVPButton, pickupOrderButton, pickupDetailsButton, pickupReceiptButton };
            // With no customer yet, this disables every menu button except the summary and shows
            // the info page.
            SetMenuStates();
        }

        public event BeforeSelectCustomerEventHandler BeforeSelectCustomer;
        public event CustomerChangedEventHandler CustomerChanged;
        public event ConfigurationChangedEventHandler ConfigurationChanged;

        public string AccountNumber
        {
            get { return _accountNumber; }
            // Only stores the value; setting it does not load a customer.
            set { _accountNumber = value; }
        }

        public string CashierName
        {
            get { return cashierLabel.Text; }
            // Stored directly in the status-bar label text.
            set { cashierLabel.Text = value; }
        }

        public string CashierCode
        {
            get { return _cashierCode; }
            set { _cashierCode = value; }
        }

        /// <summary>
        /// Passed on to ConfigurationForm when Configure is clicked.
        /// </summary>
        public bool IsManager { get; set; }

        public void AddMenuItem(ToolStripItem item)
        {
            // Added after the four built-in toolbar buttons.
            toolStrip.Items.Add(item);
        }

        /// <summary>
        /// Offline, no customer is shown and only the toolbar stays usable.
        /// </summary>
        public void SetOffLine(bool offLine)
        {
            _offLine = offLine;
            if (offLine)
            {
                // Going offline drops the customer and its late-loaded lists. Going back online
                // does not reload them, so the cashier must select the customer again.
                _customer = null;
                ClearLateLoadedData();
                statusText.Text = "lorlaVel is offline.";
                statusText.Visible = true;
            }
            else
            {
                statusText.Visible = false;
            }
            selectCustomerButton.Enabled = !offLine;
            newCustomerButton.Enabled = !offLine;
            // Runs after _customer is cleared, so the menu is disabled and the info page shown.
            // SetButtonStateAfterLoad then sees _offLine and disables the action buttons.
            SetMenuStates();
            SetButtonStateAfterLoad();
        }

        /// <summary>
        /// Registers the client; OK when it is enabled and online afterwards.
        /// </summary>
        public static async Task<DialogResult> RegisterConnector(ILoyaltyClient client)
        {
            // ConfigureAwait(true) resumes on the caller's context, such as the UI thread, before
            // EnabledAndOnline is read.
            await client.RegisterAsync().ConfigureAwait(true);
            return client.EnabledAndOnline ? DialogResult.OK : DialogResult.Cancel;
        }

        private void ConfigureButton_Click(object sender, EventArgs e)
        {
            using (var form = new ConfigurationForm(_loyaltyClient) { IsManager = IsManager })
            {
                // A cancelled dialog leaves the online state and the handlers untouched.
                if (form.ShowDialog(this) != DialogResult.OK)
                    return;
            }

            var args = new ConfigurationChangedEventArgs { ConnectorOnline = _loyaltyClient.EnabledAndOnline };
            // SetOffLine reads the args after the handlers have run, so a handler that changes
            // ConnectorOnline decides the online state.
            ConfigurationChanged?.Invoke(this, args);
            SetOffLine(!args.ConnectorOnline);
        }

        private bool OnBeforeSelectCustomer(string accountNumber)
        {
            var args = new BeforeCustomerChangeEventArgs(accountNumber);
            BeforeSelectCustomer?.Invoke(this, args);
            // Any handler that sets Cancel vetoes the change; with no handlers the change
            // proceeds.
            return !args.Cancel;
        }

        private Task OnSelectCustomerAsync()
        {
            // Raised only when a customer is loaded; the work is synchronous and a completed task
            // is returned.
            if (_customer != null)
                CustomerChanged?.Invoke(this, new CustomerChangedEventArgs(_customer));
            return Task.CompletedTask;
        }

        /// <summary>
        /// Lets the cashier search for a customer; true when one was chosen and loaded.
        /// </summary>
        private async Task<bool> SelectCustomerAsync()
        {
            using (var form = new SelectCustomer(_loyaltyClient))
            {
                // A cancelled dialog or an empty account number returns false without changing any
                // state.
                if (form.ShowDialog(this) != DialogResult.OK || string.IsNullOrEmpty(form.AccountNumber))
                    return false;
                // The veto comes before _accountNumber is overwritten, so a cancelled change keeps
                // the previous account.
                if (!OnBeforeSelectCustomer(form.AccountNumber))
                    return false;
                _accountNumber = form.AccountNumber;
            }

            // LoadCustomerAsync catches its own errors, so a failed load shows here only as a null
            // _customer.
            await LoadCustomerAsync(_accountNumber);
            if (_customer == null)
                return false;
            await OnSelectCustomerAsync();
            return true;
        }

        /// <summary>
        /// Related entities fetched with the customer. The summary, notes and membership pages are
        /// filled from these; the other lists are loaded separately afterwards.
        /// </summary>
        const Customer.Entities CustomerEntities = Customer.Entities.CustomerNote | Customer.Entities.LoyaltyProgramMembership |
            Customer.Entities.SubscriberGroupMembership | Customer.Entities.ClubMembership | Customer.Entities.EventMembership |
            Customer.Entities.PaymentMethod;

        private Task LoadCustomerAsync(string accountNumber)
        {
            // Both overloads differ only in the lookup call passed to the common loader below.
            return LoadCustomerAsync(t => _loyaltyClient.LegacyService.LoadCustomerByAccountNumberAsync(accountNumber, CustomerEntities, t));
        }

        private Task LoadCustomerAsync(Guid customerUid)
        {
            return LoadCustomerAsync(t => _loyaltyClient.LegacyService.LoadCustomerByUidAsync(customerUid, CustomerEntities, t));
        }

        private async Task LoadCustomerAsync(Func<CancellationToken, Task<Customer>> load)
        {
            // Disabling and clearing before the request means nothing from the previous customer
            // stays actionable while the load runs.
            DisableActionButtons();
            ClearLateLoadedData();
            try
            {
                ShowProgressBar("Loading customer...");
                // CancellationToken.None: this load cannot be cancelled. The awaits here have no
                // ConfigureAwait(false), so they resume on the UI thread, which the control
                // updates that follow rely on.
                _customer = await load(CancellationToken.None);
            }
            catch (Exception ex)
            {
                // On any error the customer is cleared, so the menu falls back to the info page
                // below.
                _customer = null;
                GARLAVEXMessageBox.Show("An error occured while contacting lorlaVel.", "lorlaVel POS Connector", ex: ex);
            }
            finally
            {
                // The progress display is hidden on both the success and the error path.
                CloseProgress();
            }

            // Runs whether or not the load succeeded, so the buttons always match _customer.
            SetMenuStates();
            SetButtonStateAfterLoad();
            if (_customer == null)
                return;

            _accountNumber = _customer.AccountNumber;
            // These fill pages synchronously from the entities loaded with the customer.
            LoadCustomerSummaryPage(_customer);
            LoadCustomerNotes(_customer);
            LoadProgramMemberships(_customer);
            LoadClubMemberships(_customer);
            LoadEventMemberships(_customer);
            LoadGroupMemberships(_customer);

            // Each list is awaited in turn, so the next request starts only after the previous one
            // finishes, in this order.
            await LoadPurchaseHistory();
            await LoadVisitHistory();
            await LoadShippingAddresses();
            await LoadProgramBalances();
            await LoadDiscountRules();
            await LoadPickupOrdersAsync();
            await LoadCoupons();
        }

        private void SetMenuStates()
        {
            var enabled = _customer != null;
            // Without a customer, the view returns to the info page, the one menu button left
            // enabled.
            if (!enabled)
                ShowPage(CustomerViewPage.CustomerInfo);
            foreach (var button in _menuButtons)
            {
                if (button != customerSummaryButton)
                    button.Enabled = enabled;
            }
        }

        private void DisableActionButtons()
        {
            foreach (var button in _actionButtons)
                button.Enabled = false;
        }

        /// <summary>
        /// The buttons that act on the customer are usable while one is loaded; the selection
        /// handlers of the lists then narrow them down.
        /// </summary>
        private void SetButtonStateAfterLoad()
        {
            // Offline or without a customer, every customer action is off. Edit and Leave also
            // need a selected row in their list.
            var enabled = _customer != null && !_offLine;
            addNoteButton.Enabled = enabled;
            clubSignupButton.Enabled = enabled;
            addGroupMembershipButton.Enabled = enabled;
            addRSVPButton.Enabled = enabled;
            editClubMembershipButton.Enabled = enabled && clubsList.SelectedRows.Count > 0;
            leaveGroupMembershipButton.Enabled = enabled && groupsList.SelectedRows.Count > 0;
            // The pickup buttons are left to the pickup list's selection handler, called here
            // directly.
            OrderPickupList_SelectionChanged(this, EventArgs.Empty);
        }

        private void CloseProgress()
        {
            statusProgressBar.Visible = false;
            // statusText is hidden along with the bar, whatever message it holds.
            statusText.Visible = false;
        }

        private static int GetGridColumnIndex(DataGridView grid, string columnName)
        {
            // Columns[name] gives null for an unknown name, so .Index would then throw
            // NullReferenceException.
            return grid.Columns[columnName].Index;
        }

        private static bool IsCouponUsed(CustomerCoupon coupon)
        {
            // A coupon counts as used once it has any Used value.
            return coupon.Used.HasValue;
        }

        private static bool IsCouponActive(CustomerCoupon coupon)
        {
            var now = DateTime.Now;
            // Both bounds are inclusive and compared against local time.
            return coupon.Coupon.Active && coupon.Coupon.StartDate <= now && now <= coupon.Coupon.EndDate;
        }

        private static bool IsCouponAvailable(CustomerCoupon coupon)
        {
            // Available means unused and active right now.
            return !IsCouponUsed(coupon) && IsCouponActive(coupon);
        }

        private static string GetViewableDiscountType(object type)
        {
            return Viewable(type);
        }

        private static string GetViewableDiscountScope(object scope)
        {
            return Viewable(scope);
        }

        /// <summary>"PercentOff" reads "Percent Off".</summary>
        private static string Viewable(object value)
        {
            // A space goes only between a lowercase and an uppercase letter: "BuyXGetY" reads "Buy
            // XGet Y". Null gives "".
            return value == null ? "" : Regex.Replace(value.ToString(), "(?<=[a-z])(?=[A-Z])", " ");
        }

        // The service proxies and reference lists of the older screens (club signup wizard), kept
        // here with the customer view they belonged to.
        private static LorlaVel.VSFramework.ReferenceEntityMgmt.Country[] _countryList;
        /// <summary>
        /// Filled by GetStateList on its first call; being static, it is shared by all instances.
        /// </summary>
        private static LorlaVel.VSFramework.ReferenceEntityMgmt.State[] _stateList;

        /// <summary>
        /// Builds a ReferenceEntityMgmt client that sends the device key and password as a
        /// WS-Security UsernameToken over transport security. The password is sent in plain text,
        /// so the endpoint must be HTTPS for it to be protected.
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

            // Credentials are read from ConnectorSettings.Current each time a proxy is built, so a
            // settings change affects only proxies built afterwards.
            Microsoft.Web.Services3.Security.Tokens.UsernameToken test = new Microsoft.Web.Services3.Security.Tokens.UsernameToken(ConnectorSettings.Current.DeviceKey, ConnectorSettings.Current.DevicePassword, Microsoft.Web.Services3.Security.Tokens.PasswordOption.SendPlainText);

            // add it to a SOAP header
            Soap.SetClientCredential<Microsoft.Web.Services3.Security.Tokens.UsernameToken>(test);

            string url;
            // A CustomUrl of "X" gives "X/1.3/ReferenceEntityMgmt.asmx"; a CustomUrl ending in "/"
            // would produce a doubled slash.
            if (ConnectorSettings.Current.UseDefaultUrl)
                url = "https://ws.lorlavel.com/1.3/ReferenceEntityMgmt.asmx";
            else
                url = string.Format("{0}/1.3/ReferenceEntityMgmt.asmx", ConnectorSettings.Current.CustomUrl);

            Soap.Url = url;
            // A negative TTL is set only on this client; the order-processing client keeps the
            // default timestamp lifetime.
            Soap.RequestSoapContext.Security.Timestamp.TtlInSeconds = -1;

            return Soap;
        }

        /// <summary>
        /// Same credential and policy setup as GetEntityMgmtService, aimed at the OrderProcessing
        /// endpoint.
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

            // The same credentials as the ReferenceEntityMgmt proxy, read from the current
            // settings at call time.
            Microsoft.Web.Services3.Security.Tokens.UsernameToken test = new Microsoft.Web.Services3.Security.Tokens.UsernameToken(ConnectorSettings.Current.DeviceKey, ConnectorSettings.Current.DevicePassword, Microsoft.Web.Services3.Security.Tokens.PasswordOption.SendPlainText);

            // add it to a SOAP header
            Soap.SetClientCredential<Microsoft.Web.Services3.Security.Tokens.UsernameToken>(test);

            string url;
            // The URL is chosen the same way as for ReferenceEntityMgmt, but with the
            // OrderProcessing path.
            if (ConnectorSettings.Current.UseDefaultUrl)
                url = "https://ws.lorlavel.com/1.3/OrderProcessing.asmx";
            else
                url = string.Format("{0}/1.3/OrderProcessing.asmx", ConnectorSettings.Current.CustomUrl);

            Soap.Url = url;

            return Soap;
        }

        public static LorlaVel.VSFramework.ReferenceEntityMgmt.Country[] GetCountryList()
        {
            // Loaded on the first call and then kept in a static field. All CustomerView instances
            // share it, and it is not refreshed for the life of the process.
            if(_countryList == null)
            {
                // A new proxy is built for the fetch. If the call throws, _countryList stays null
                // and the next call tries again.
                LorlaVel.VSFramework.ReferenceEntityMgmt.ReferenceEntityMgmtWse ws = GetEntityMgmtService();
                _countryList = ws.GetAllCountries(LorlaVel.VSFramework.ReferenceEntityMgmt.CountryEntities.Synonyms);
            }

            return _countryList;
        }
        /// <summary>
        /// Same caching as GetCountryList. All states are fetched at once, not per country.
        /// </summary>
        public static LorlaVel.VSFramework.ReferenceEntityMgmt.State[] GetStateList()
        {
            if(_stateList == null)
            {
                LorlaVel.VSFramework.ReferenceEntityMgmt.ReferenceEntityMgmtWse ws = GetEntityMgmtService();
                _stateList = ws.GetAllStates(LorlaVel.VSFramework.ReferenceEntityMgmt.StateEntities.Synonyms);
            }

            return _stateList;
        }
    }
}
