/*
 * Drives a wizard that either signs a customer up for a club they have not yet joined or modifies,
 * suspends, closes or re-activates an existing membership. Load picks the mode from whether
 * Membership was set. The wizard's LeavePage and EnterPage handlers then route between pages, skip
 * those that do not apply to the chosen action, and copy each page's inputs onto the shared
 * _membership object. Entering the progress page sends that object to the order-processing service
 * asynchronously, and the completion handler either advances to the final page or turns Next into
 * Retry. Customer must be set before the form loads.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using LorlaVel.Controls;
using System.Text;

using LorlaVel.VSFramework.OrderProcessing;
using LorlaVel.VSFramework.Wrappers;
using LorlaVel.POSConnector.Core;

namespace LorlaVel.POSConnector
{
	public partial class ClubSignupWizard : Form
	{
        /// <summary>
        /// Kinds of change the wizard can make. Create is the first member and so the default value
        /// of _action. Nothing assigns it for a new signup, so new memberships rely on that
        /// default.
        /// </summary>
        enum MembershipAction
        {
            Create,
            Edit,
            Suspend,
            Cancel,
            ReActivate
        }

        /// <summary>
        /// Each value is cast to and from the wizard's page index, so the order here must match the
        /// order of the wizard's Pages collection: SelectClub is 0, Action is 1, and so on up to
        /// Complete at 9. Inserting a page in one place without the other shifts every route in
        /// LeavePage and EnterPage.
        /// </summary>
        enum WizardPages
        {
            SelectClub,
            Action,
            MembershipOptions,
            DeliveryPreference,
            Billing,
            CustomCodes,
            SuspendMembership,
            Summary,
            Progress,
            Complete
        }

        #region Member Variables
        /// <summary>
        /// The customer whose memberships are handled. Load reads its ClubMemberships and Id, so it
        /// must be set before the form is shown.
        /// </summary>
        private Customer _customer;
        /// <summary>
        /// Shared working copy that every page handler edits and that is finally sent to the
        /// service. If it is null on load, this is a new signup and Load creates it.
        /// </summary>
        private ClubMembership _membership;
        /// <summary>
        /// Custom code drop-downs keyed by the definition's slot number. It stays null until
        /// BuildCustomCodePage lays out a club that has code definitions, which is why the Summary
        /// back route checks it for null.
        /// </summary>
        private Dictionary<int, ComboBox> _customCodeControls;
        /// <summary>
        /// Set on the first call to BuildCustomCodePage. This makes sure the dynamic controls are
        /// added to the page only once, even when the user passes the billing page several times.
        /// </summary>
        private bool _customCodeLayoutComplete;
        /// <summary>
        /// Pickup locations are fetched from the service only on the first entry to the delivery
        /// page.
        /// </summary>
        private bool _locationsLoaded;
        /// <summary>
        /// Set by the save completion handler after an error. The next press of Next on the
        /// progress page then resends the save instead of advancing.
        /// </summary>
        private bool _saveFailed;
        /// <summary>
        /// Chosen on the Action page for existing memberships. It selects the save routine in
        /// ProcessMembership and the back routes from the summary page.
        /// </summary>
        private MembershipAction _action;
        #endregion

        #region Properties
        /// <summary>
        /// Set by the caller before the form is shown. Load, the delivery page, the billing page
        /// and the address handlers all read it.
        /// </summary>
        public Customer Customer
        {
            get { return _customer; }
            set { _customer = value; }
        }
        /// <summary>
        /// Leave this null to sign up for a new club, or set it to an existing membership to open
        /// the wizard on the Action page. After the wizard runs, it holds the object that was sent
        /// to the service.
        /// </summary>
        public ClubMembership Membership
        {
            get { return _membership; }
            set { _membership = value; }
        }
        #endregion
        #region Construction & Finialization

        /// <summary>
        /// Builds the designer controls only. With this constructor _client stays unset and is
        /// passed as-is to the customer search dialogs.
        /// </summary>
        public ClubSignupWizard()
		{
			InitializeComponent();
		}

        /// <summary>
        /// The client finds the referral and gift customers.
        /// </summary>
        public ClubSignupWizard(ILoyaltyClient client) : this()
        {
            _client = client;
        }

        /// <summary>
        /// Read-only, so it can be assigned only in a constructor. It is handed to every
        /// SelectCustomer dialog.
        /// </summary>
        private readonly ILoyaltyClient _client;

        #endregion
        #region Wizard Form Events

        /// <summary>
        /// Picks the mode. With no membership, it offers only clubs the customer has not joined and
        /// starts a new membership. With a membership, it loads its values and opens on the Action
        /// page.
        /// </summary>
        private void ClubSignupWizard_Load(object sender, EventArgs e)
        {
            // The status strip's marquee bar starts hidden.
            toolStripProgressBar1.Visible = false;

            // Build selectable club list
            if (_membership == null)
            {
                OrderProcessingWse orderSvc = CustomerView.GetOrderProcessingWebService();
                // Clubs are fetched together with their code definitions, which
                // BuildCustomCodePage later lays out for the chosen club.
                Club[] clubs = orderSvc.GetAllClubs(ClubEntities.CodeDefinitions);

                lbClubList.BeginUpdate();
                // Nested scan: a club is listed only when none of the customer's memberships has
                // the same club id. A customer already in every club therefore gets an empty list.
                foreach (Club club in clubs)
                {
                    bool matched = false;
                    foreach (ClubMembership existing in _customer.ClubMemberships)
                    {
                        if (existing.ClubId == club.Id)
                        {
                            matched = true;
                            break;
                        }
                    }
                    if (!matched)
                    {
                        lbClubList.Items.Add(new ClubWrapper(club));
                    }
                }
                // Preselects the first club so Next works without a click.
                if (lbClubList.Items.Count > 0)
                {
                    lbClubList.SelectedIndex = 0;
                }
                lbClubList.EndUpdate();
                // With nothing left to join, the form closes at once with Abort, which the caller
                // can tell apart from OK and Cancel.
                if (lbClubList.Items.Count == 0)
                {
                    this.DialogResult = DialogResult.Abort;
                    this.Close();
                    return;
                }
                else
                {
                    // The new membership is linked to the customer both by id and by object.
                    // OnBillingEnterPage reads payment methods from _membership.Customer.
                    _membership = new ClubMembership();
                    _membership.CustomerId = _customer.Id;
                    _membership.Customer = _customer;
                }
            }
            else
            {
                // LoadExistingMembership runs first and may check rbShipToLocation. That handler
                // sets NextEnabled from the shipping combo, which is still empty at this point, so
                // NextEnabled is set again afterwards to let the Action page go forward.
                LoadExistingMembership();
                // Pages[1] is the Action page. Back is disabled because the club list is not
                // filled for an existing membership.
                signupWizard.SelectedPage = signupWizard.Pages[1];
                signupWizard.BackEnabled = false;
                signupWizard.NextEnabled = true;

                // A timed suspension must end no earlier than tomorrow.
                dtReactivate.MinDate = DateTime.Now.AddDays(1);
            }

        }
        #endregion
        #region Other Methods

        /// <summary>
        /// One-line label for a customer: first name, a space, last name, then the first phone
        /// number in parentheses when it is not empty.
        /// </summary>
        private string GetCustomerSummary(Customer customer)
        {
            string summary = customer.FirstName + " " + customer.LastName;
            if (String.IsNullOrEmpty(customer.Phone1) == false)
            {
                summary += " (" + customer.Phone1 + ")";
            }
            return summary;
        }

        /// <summary>
        /// Copies an existing membership into the controls and limits the Action choices by status.
        /// A suspended membership can only be re-activated or closed, and a closed one can only be
        /// re-activated. Any other status keeps the designer default of Modify checked.
        /// </summary>
        private void LoadExistingMembership()
        {
            switch (_membership.Status)
            {
                case ClubMembershipStatus.Suspended:
                    rbReactivateMembership.Checked = true;
                    rbReactivateMembership.Visible = true;
                    rbEditMembership.Enabled = false;
                    rbSuspendMembership.Enabled = false;
                    lblReactivate.Visible = true;
                    break;


                case ClubMembershipStatus.Closed:
                    rbReactivateMembership.Checked = true;
                    rbReactivateMembership.Visible = true;
                    lblReactivate.Visible = true;
                    rbCancelMembership.Enabled = false;
                    rbSuspendMembership.Enabled = false;
                    rbEditMembership.Enabled = false;
                    break;
            }
            dtStart.Value = _membership.StartDate;
            // Expiry dates on or after 2999-01-01 mean no expiration. The wizard itself stores
            // 3000-01-01 for that case, so a membership saved with Does not expire loads back with
            // that option checked.
            if (_membership.ExpireDate >= new DateTime(2999, 1, 1))
            {
                rbNoExpiration.Checked = true;
            }
            else
            {
                rbExpires.Checked = true;
                dtExpiration.Value = _membership.ExpireDate;
            }
            // The sponsor is the gift giver. Having one also switches the billing page to the
            // sponsor's payment methods.
            if (_membership.Sponsor != null)
            {
                txtGiftCustomer.Text = GetCustomerSummary(_membership.Sponsor);
                btnDeleteGiftMember.Enabled = true;
            }
            if (_membership.Referral != null)
            {
                txtReferralCustomer.Text = GetCustomerSummary(_membership.Referral);
                btnDeleteReferral.Enabled = true;
            }
            if (_membership.InventoryLocation != null)
            {
                // Selects by a new wrapper, so a match depends on LocationWrapper's own equality.
                // The pickup list is only filled on entering the delivery page, where the
                // selection is made again.
                cbPickupLocations.SelectedItem = new LocationWrapper(_membership.InventoryLocation);
            }
            else
            {
                // Checking this runs rbShipToLocation_CheckedChanged, which clears the inventory
                // location on the membership.
                rbShipToLocation.Checked = true;
            }

            if (_membership.ReferenceNumber != null)
            {
                txtReferenceNum.Text = _membership.ReferenceNumber;
            }

            if (_membership.PaymentMethod != null)
            {
                // This display includes the billing address, unlike the payment block on the
                // summary page.
                txtPaymentMethod.Rtf = WrapRtf(GenPaymentSummary(_membership.PaymentMethod, true));
            }
        }

        /// <summary>
        /// Selects the first item whose Value equals value. With no match, the combo keeps its
        /// current selection, such as the default set in BuildCustomCodePage.
        /// </summary>
        private void FindCustomCodeItem(ComboBox combo, int value)
        {
            for (int loop = 0; loop < combo.Items.Count; loop++)
            {
                if (((CustomCodeItem)combo.Items[loop]).Value == value)
                {
                    combo.SelectedIndex = loop;
                    return;
                }
            }
        }

        /// <summary>
        /// The expiration picker is usable only while Membership expires is checked.
        /// </summary>
        private void rbExpires_CheckedChanged(object sender, EventArgs e)
        {
            dtExpiration.Enabled = rbExpires.Checked;
        }

        /// <summary>
        /// Leave-page helpers return the value for e.Cancel, and true keeps the user on the page.
        /// Here, a missing club selection blocks the move; otherwise the chosen club and its id are
        /// copied to the membership.
        /// </summary>
        private bool OnLeaveSelectClubPage()
        {
            if (lbClubList.SelectedIndex == -1)
            {
                MessageBox.Show(this, "Please select a club to continue");
                return true;
            }
            // The Club object is kept alongside the id because later pages read Club.StoreId and
            // Club.CodeDefinitions from it.
            _membership.ClubId = ((ClubWrapper)lbClubList.SelectedItem).Club.Id;
            _membership.Club = ((ClubWrapper)lbClubList.SelectedItem).Club;
            return false;
        }

        /// <summary>
        /// Copies the options page to the membership and never blocks the move.
        /// </summary>
        private bool OnLeaveOptionsPage()
        {
            _membership.ReferenceNumber = txtReferenceNum.Text;
            // Time parts are dropped so only calendar dates are saved.
            _membership.StartDate = dtStart.Value.Date;
            // With Does not expire checked, the sentinel 3000-01-01 is stored.
            // LoadExistingMembership recognises it through its 2999 threshold.
            _membership.ExpireDate = (rbExpires.Checked ? dtExpiration.Value.Date : new DateTime(3000, 1, 1));
            // ActiveDate is otherwise given a real value only by SuspendMembership.
            _membership.ActiveDate = DateTime.MinValue;

            return false;
        }

        /// <summary>
        /// Fills the delivery page on each entry and picks the delivery mode from the membership.
        /// It chooses pickup when the membership has an inventory location and pickup locations
        /// exist, and shipping otherwise.
        /// </summary>
        private void OnDeliveryEnterPage()
        {
            if (_locationsLoaded == false)
            {
                OrderProcessingWse orderSvc = CustomerView.GetOrderProcessingWebService();
                // Locations come from the store of the selected club, so _membership.Club must
                // already be set when this page is entered.
                Location[] locations = orderSvc.GetPickupLocations(_membership.Club.StoreId, LocationEntities.None);

                cbPickupLocations.BeginUpdate();
                cbPickupLocations.Items.Clear();
                foreach (Location location in locations)
                {
                    cbPickupLocations.Items.Add(new LocationWrapper(location));
                }
                if (cbPickupLocations.Items.Count > 0)
                {
                    cbPickupLocations.SelectedIndex = 0;    // Set a default location
                }
                cbPickupLocations.EndUpdate();
                // With no locations, the pickup option is disabled, leaving shipping as the only
                // choice.
                if (cbPickupLocations.Items.Count == 0)
                {
                    cbPickupLocations.Enabled = false;
                    rbPickupLocation.Enabled = false;
                }
                _locationsLoaded = true;
            }

            // The shipping address list is rebuilt on every entry from the customer's list.
            cbShippingAddress.BeginUpdate();
            cbShippingAddress.Items.Clear();
            // The addresses are fetched from the service only once and then kept on the customer
            // object.
            if (this.Customer.ShippingAddresses == null)
            {
                this.Customer.ShippingAddresses = CustomerView.GetOrderProcessingWebService().GetAllShippingAddressesByCustomer(_customer.Id, ShippingAddressEntities.None);
            }
            foreach (ShippingAddress address in this.Customer.ShippingAddresses)
            {
                ShippingAddressWrapper wrapper = new ShippingAddressWrapper(address);
                cbShippingAddress.Items.Add(wrapper);
            }
            cbShippingAddress.EndUpdate();

            // Returns early so the shipping address selection below is skipped when pickup
            // applies.
            if (cbPickupLocations.Items.Count > 0 && _membership.InventoryLocationId != 0)
            {
                rbPickupLocation.Checked = true;
                cbPickupLocations.SelectedItem = new LocationWrapper(_membership.InventoryLocation);
                return;
            }
            else
            {
                // If this radio button was already checked, no CheckedChanged is raised, so the
                // loop below selects the saved address directly.
                rbShipToLocation.Checked = true;
            }

            // Matches by address id rather than by wrapper. For example, a saved ShippingAddressId
            // of 42 selects whichever item holds the address with Id 42.
            if (_membership.ShippingAddressId != 0)
            {
                for (int loop = 0; loop < cbShippingAddress.Items.Count; loop++)
                {
                    if (((ShippingAddressWrapper)cbShippingAddress.Items[loop]).Address.Id == _membership.ShippingAddressId)
                    {
                        cbShippingAddress.SelectedIndex = loop;
                        btnEditShipAddress.Enabled = true;
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Writes the chosen delivery mode to the membership and clears the other mode's fields, so
        /// only one of location and shipping address is set. It blocks the move only when neither
        /// radio button is checked.
        /// </summary>
        private bool OnLeaveDeliveryPage()
        {
            if (rbPickupLocation.Checked)
            {
                _membership.InventoryLocationId = ((LocationWrapper)cbPickupLocations.SelectedItem).Location.Id;
                _membership.InventoryLocation = ((LocationWrapper)cbPickupLocations.SelectedItem).Location;
                _membership.ShippingAddressId = 0;
                _membership.ShippingAddress = null;
            }
            else if (rbShipToLocation.Checked)
            {
                _membership.InventoryLocationId = 0;
                _membership.InventoryLocation = null;
                _membership.ShippingAddressId = ((ShippingAddressWrapper)cbShippingAddress.SelectedItem).Address.Id;
                _membership.ShippingAddress = ((ShippingAddressWrapper)cbShippingAddress.SelectedItem).Address;
            }
            else
            {
                MessageBox.Show(this, "A delivery method must be selected.", "Club Signup Wizard", MessageBoxButtons.OK);
                return true;
            }
            return false;
        }

        /// <summary>
        /// Never blocks, because cbPaymentMethod_SelectedIndexChanged has already written the
        /// payment choice to the membership.
        /// </summary>
        private bool OnLeaveBillingPage()
        {
            return false;
        }

        /// <summary>
        /// Never blocks. SuspendMembership reads the suspend options later, when the save runs.
        /// </summary>
        private bool OnLeaveSuspendPage()
        {
            return false;
        }

        /// <summary>
        /// Copies the selected code values back to the membership. Only slots 1 to 4 map to
        /// membership fields, and the lookup by slot lets clubs with fewer codes pass through.
        /// </summary>
        private bool OnLeaveCustomCodePage()
        {
            if (_customCodeControls.ContainsKey(1))
            {
                _membership.Code1 = ((CustomCodeItem)_customCodeControls[1].SelectedItem).Value;
            }
            if (_customCodeControls.ContainsKey(2))
            {
                _membership.Code2 = ((CustomCodeItem)_customCodeControls[2].SelectedItem).Value;
            }
            if (_customCodeControls.ContainsKey(3))
            {
                _membership.Code3 = ((CustomCodeItem)_customCodeControls[3].SelectedItem).Value;
            }
            if (_customCodeControls.ContainsKey(4))
            {
                _membership.Code4 = ((CustomCodeItem)_customCodeControls[4].SelectedItem).Value;
            }
            return false;
        }
        /// <summary>
        /// On the first call, lays out one label and one drop-down per custom code definition of
        /// the chosen club, and reports whether the club has any codes. Later calls only report, so
        /// the controls are never added twice. LeavePage uses the result to decide whether to show
        /// the custom codes page.
        /// </summary>
        private bool BuildCustomCodePage()
        {
            if (_customCodeLayoutComplete)
            {
                return (_membership.Club.CodeDefinitions.GetLength(0) > 0);
            }
            _customCodeLayoutComplete = true;
            if (_membership.Club.CodeDefinitions.GetLength(0) == 0)
            {
                return false;
            }

            // The capacity is the definition count. Add throws if two definitions share a slot
            // number.
            _customCodeControls = new Dictionary<int, ComboBox>(_membership.Club.CodeDefinitions.GetLength(0));

            int tabIndex = 0;
            // Rows start 88 pixels down and move 28 pixels per code. Labels sit 10 pixels in, and
            // combos sit 100 pixels further right until the column is widened below.
            int vOffset = 88;
            int leading = 10;
            int column1Width = 100;
            foreach (CustomCodeDefinition customCode in _membership.Club.CodeDefinitions)
            {
                Label label = new Label();
                label.Text = customCode.Label;
                label.Location = new System.Drawing.Point(leading, vOffset);
                label.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
                label.Name = string.Format("CustomCodeLabel{0}", customCode.Slot);
                label.Font = pgCustomCodes.Font;
                // The label width becomes the measured text width plus 8 pixels, with a fixed
                // height of 14. The widest label is tracked for the column adjustment.
                label.Size = TextRenderer.MeasureText(customCode.Label, label.Font);
                label.Size = new System.Drawing.Size(label.Size.Width + 8, 14);
                if (column1Width < label.Size.Width)
                {
                    column1Width = label.Size.Width;
                }
                // Label and combo tab indexes interleave as 0,1 then 2,3, so tabbing follows the
                // rows.
                label.TabIndex = tabIndex * 2;

                ComboBox combo = new ComboBox();
                // The combo is raised 6 pixels relative to its label.
                combo.Location = new System.Drawing.Point(leading + 100, vOffset - 6);
                combo.Size = new System.Drawing.Size(250, 20);
                combo.TabIndex = tabIndex * 2 + 1;
                combo.Name = string.Format("CustomCodeCombo{0}", customCode.Slot);
                combo.DropDownStyle = ComboBoxStyle.DropDownList;

                CustomCodeItem defaultItem = null;
                // Optional codes get a leading <None> entry with value 0, so a stored 0 selects
                // it.
                if (customCode.Required == false)
                {
                    CodeDefinitionItem noneItem = new CodeDefinitionItem();
                    noneItem.Name = "<None>";
                    noneItem.Value = 0;
                    combo.Items.Add(new CustomCodeItem(noneItem));
                }
                foreach (CodeDefinitionItem item in customCode.Items)
                {
                    // If several items are marked Default, the last one wins.
                    if (item.Default)
                    {
                        defaultItem = new CustomCodeItem(item);
                    }
                    combo.Items.Add(new CustomCodeItem(item));
                }
                if (defaultItem != null)
                {
                    // Selecting through a new wrapper matches only if CustomCodeItem compares by
                    // content. The first item is the fallback only when no item is marked Default.
                    combo.SelectedItem = defaultItem;
                }
                else if (combo.Items.Count > 0)
                {
                    combo.SelectedIndex = 0;
                }

                pgCustomCodes.Controls.Add(label);
                pgCustomCodes.Controls.Add(combo);

                _customCodeControls.Add(customCode.Slot, combo);
                vOffset += 28;
                tabIndex++;
            }

            // When a label is wider than 100 pixels, all labels take that width and every combo
            // moves to sit 8 pixels past the label column. For example, a widest label of 130 puts
            // combos at x = 10 + 8 + 130 = 148. The page has no designer controls, so the loop
            // touches only the rows added here.
            if (column1Width > 100)
            {
                foreach (Control control in pgCustomCodes.Controls)
                {
                    if (control is Label)
                    {
                        control.Size = new System.Drawing.Size(column1Width, control.Size.Height);

                    }
                    else if (control is ComboBox)
                    {
                        control.Location = new System.Drawing.Point(leading + 8 + column1Width, control.Location.Y);
                    }
                }
            }

            // Saved code values override the defaults chosen above wherever a matching item
            // exists.
            if (_customCodeControls.ContainsKey(1))
            {
                FindCustomCodeItem(_customCodeControls[1], _membership.Code1);
            }
            if (_customCodeControls.ContainsKey(2))
            {
                FindCustomCodeItem(_customCodeControls[2], _membership.Code2);
            }
            if (_customCodeControls.ContainsKey(3))
            {
                FindCustomCodeItem(_customCodeControls[3], _membership.Code3);
            }
            if (_customCodeControls.ContainsKey(4))
            {
                FindCustomCodeItem(_customCodeControls[4], _membership.Code4);
            }
            return true;
        }
        #endregion

        /// <summary>
        /// Selecting pickup enables the location list and moves the membership to pickup at once.
        /// Next is enabled only when a location is selected.
        /// </summary>
        private void rbPickupLocation_CheckedChanged(object sender, EventArgs e)
        {
            cbPickupLocations.Enabled = rbPickupLocation.Checked;
            if (rbPickupLocation.Checked)
            {
                _membership.ShippingAddressId = 0;
                // The cast assumes a location is selected. The radio button is disabled when no
                // locations were found.
                _membership.InventoryLocationId = ((LocationWrapper)cbPickupLocations.SelectedItem).Location.Id;
                _membership.InventoryLocation = ((LocationWrapper)cbPickupLocations.SelectedItem).Location;
                signupWizard.NextEnabled = (cbPickupLocations.SelectedIndex != -1);
                cbPickupLocations.Focus();
            }
        }

        /// <summary>
        /// Selecting shipping enables the address controls, clears the pickup location and selects
        /// an address. It uses the membership's saved address, else the customer's primary address,
        /// else the first address in the list.
        /// </summary>
        private void rbShipToLocation_CheckedChanged(object sender, EventArgs e)
        {
            cbShippingAddress.Enabled = rbShipToLocation.Checked;
            btnAddShipAddress.Enabled = rbShipToLocation.Checked;
            btnEditShipAddress.Enabled = rbShipToLocation.Checked;

            if (rbShipToLocation.Checked)
            {
                _membership.InventoryLocationId = 0;
                _membership.InventoryLocation = null;
                if (_membership.ShippingAddressId != 0)
                {
                    rbShipToLocation.Checked = true;
                    cbShippingAddress.SelectedItem = new ShippingAddressWrapper(_membership.ShippingAddress);
                }
                else
                {
                    if (Customer.PrimaryShippingAddress != null)
                    {
                        // Selects by a new wrapper, so it matches only through
                        // ShippingAddressWrapper's equality.
                        cbShippingAddress.SelectedItem = new ShippingAddressWrapper(Customer.PrimaryShippingAddress);
                    }
                    // Falls back to the first address when the primary one was missing or not
                    // matched.
                    if (cbShippingAddress.SelectedItem == null && cbShippingAddress.Items.Count > 0)
                    {
                        cbShippingAddress.SelectedIndex = 0;
                    }
                }
                // Next stays disabled until some address is selected.
                signupWizard.NextEnabled = (cbShippingAddress.SelectedIndex != -1);

                btnEditShipAddress.Enabled = (cbShippingAddress.SelectedIndex == -1) ? false : true;
            }
        }

        /// <summary>
        /// Edits the payment method currently selected in the combo.
        /// </summary>
        private void btnEditPaymentMethod_Click(object sender, EventArgs e)
        {
            PaymentMethodWrapper wrapper = (PaymentMethodWrapper)cbPaymentMethod.SelectedItem;
            EditPayment(wrapper.Method);
        }

        /// <summary>
        /// Wraps an RTF body in a document header. The header sets Tahoma as the default font at
        /// \fs16, which is 8 points since RTF sizes are in half-points. It also sets the two tab
        /// stops used by the \tab-separated lines in the summaries.
        /// </summary>
        private string WrapRtf(string value)
        {
            return @"{\rtf1\ansi\ansicpg1252\deff0\deflang1033{\fonttbl{\f0\fswiss\fprq2\fcharset0 Tahoma;}{\f1\fswiss\fcharset0 Arial;}}\viewkind4\uc1\pard\tx180\tx1360\f0\fs16 " + value + "}";
        }

        /// <summary>
        /// Only credit card methods can be edited; others get a warning and nothing changes. For
        /// gift memberships the dialog works for the sponsor, whose methods the billing page lists.
        /// </summary>
        private void EditPayment(PaymentMethod method)
        {
            if (method.PaymentType != PaymentTypes.CreditCard)
            {
                MessageBox.Show(this, "Only credit card payment methods can be edited.", "Edit Payment Method", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }

            using (EditPaymentMethod dlg = new EditPaymentMethod())
            {
                dlg.PaymentMethod = method;
                dlg.OrderSvc = CustomerView.GetOrderProcessingWebService();
                if (_membership.Sponsor != null)
                {
                    dlg.Customer = _membership.Sponsor;
                }
                else
                {
                    dlg.Customer = _customer;
                }

                DialogResult result = dlg.ShowDialog(this);
                // On OK, the entry is replaced in place so the combo shows the edited text.
                // Re-selecting the same index runs cbPaymentMethod_SelectedIndexChanged again to
                // copy the method and refresh the summary, and that handler ignores a null
                // selection.
                if (result == DialogResult.OK)
                {
                    cbPaymentMethod.BeginUpdate();
                    int index = cbPaymentMethod.SelectedIndex;
                    cbPaymentMethod.Items.RemoveAt(index);
                    cbPaymentMethod.Items.Insert(index, new PaymentMethodWrapper(method));
                    cbPaymentMethod.SelectedIndex = index;
                    cbPaymentMethod.EndUpdate();
                }
            }
        }
        /// <summary>
        /// Builds an RTF fragment for a shipping address, one \tab-indented line per non-empty
        /// part, and returns an empty string for null. The last line joins city, state and zip:
        /// with both city and state it gives city, comma, state and two spaces before the zip; with
        /// only a state, the state and two spaces; with neither, the zip alone. A final \par adds a
        /// blank line.
        /// </summary>
        private string GenLocation(ShippingAddress address)
        {
            if (address == null)
            {
                return "";
            }
            StringBuilder summary = new StringBuilder();
            if (!String.IsNullOrEmpty(address.Title))
            {
                summary.AppendFormat(@"\tab {0}\par", address.Title);
            }
            if (!String.IsNullOrEmpty(address.FirstName))
            {
                summary.AppendFormat(@"\tab {0} {1}\par", address.FirstName, address.LastName);
            }
            if (!String.IsNullOrEmpty(address.CompanyName))
            {
                summary.AppendFormat(@"\tab {0}\par", address.CompanyName);
            }
            // Address1 and the zip line are written even when empty.
            summary.AppendFormat(@"\tab {0}\par", address.Address1);
            if (!String.IsNullOrEmpty(address.Address2))
            {
                summary.AppendFormat(@"\tab {0}\par", address.Address2);
            }
            summary.Append(@"\tab ");
            if (!String.IsNullOrEmpty(address.City))
            {
                summary.Append(address.City);
                if (!String.IsNullOrEmpty(address.State))
                {
                    summary.AppendFormat(@", {0}  ", address.State);
                }
                else
                {
                    summary.Append(@"  ");
                }
            }
            else if (!String.IsNullOrEmpty(address.State))
            {
                summary.AppendFormat(@"{0}  ", address.State);
            }
            summary.AppendFormat(@"{0}\par", address.ZipCode);
            summary.Append(@"\par");
            return summary.ToString();
        }

        /// <summary>
        /// Returns an RTF credit card block, plus the billing address block when generateAddress is
        /// true. For a null method it returns an empty string.
        /// </summary>
        private string GenPaymentSummary(PaymentMethod method, bool generateAddress)
        {
            string summary = "";

            if (method != null)
            {
                // The format arguments are reordered: the card type comes first on its line, then
                // the mask, then the expiry as month/year, then the cardholder name. Backslashes
                // in the name are doubled so RTF reads them as text rather than control words.
                summary = string.Format(@"\ul\b Credit Card:\ulnone\b0\par" +
                    @"\tab {2}\tab {1}\par\tab Expires:\tab {3:MM/yyyy}\par\tab Cardholder:\tab {0}\par\par",
                    method.CreditCardName.Replace("\\", "\\\\"),
                    method.CreditCardMask,
                    method.CreditCardType,
                    method.CreditCardExpiration
                    );
                if (generateAddress)
                {
                    // Backslashes in each address value are doubled as well. The second address
                    // line adds its own \tab and \par only when present, so an empty one leaves no
                    // blank line.
                    summary += string.Format(@"\ul\b Billing Address:\ulnone\b0\par" +
                        @"\tab {0}\par {1}\tab {2}, {3} {4}\f1\fs20\par\pard\par",
                        method.BillingAddress1.Replace("\\", "\\\\"),
                        string.IsNullOrEmpty(method.BillingAddress2) ? "" : @"\tab " + method.BillingAddress2.Replace("\\", "\\\\") + @"\par",
                        method.BillingCity.Replace("\\", "\\\\"),
                        method.BillingState.Replace("\\", "\\\\"),
                        method.BillingZipCode.Replace("\\", "\\\\")
                    );
                }
            }
                        return summary;
        }

        /// <summary>
        /// Renders the summary page from the membership and current controls. It shows the
        /// membership dates, then the shipping address or pickup location, then the card without
        /// its billing address.
        /// </summary>
        private void CreateWizardSummary()
        {
            StringBuilder summary = new StringBuilder();

            // The club name is the list box's current text. The cast to object gives both branches
            // of the conditional a common type, so either the date or the word Never can fill the
            // same format slot.
            summary.AppendFormat(@"\ul\b Membership:\ulnone\b0\par" +
                @"\tab Club:\tab {0}\par\tab Start Date:\tab {1}\par\tab Expires:\tab {2}\par\par",
                lbClubList.Text,
                dtStart.Value,
                rbExpires.Checked ? dtExpiration.Value : (object)"Never"
            );

            // Pickup is assumed whenever shipping is not checked, so the membership's
            // InventoryLocation must be set in that case.
            if (rbShipToLocation.Checked)
            {
                string wrapped = GenLocation(_membership.ShippingAddress);
                summary.Append(wrapped);
            }
            else
            {
                summary.AppendFormat(@"\ul\b Pickup Location:\ulnone\b0\par" +
                    @"\tab {0}\par\par",
                    _membership.InventoryLocation.Name
                    );
            }

            summary.Append(GenPaymentSummary(_membership.PaymentMethod, false));

            wizardSummary.Rtf = WrapRtf(summary.ToString());
        }
        #region Button Click Events

        /// <summary>
        /// Looks up a customer through the search dialog, records them as the referral by id and
        /// object, and enables the remove button.
        /// </summary>
        private void btnReferralCustomer_Click(object sender, EventArgs e)
        {
            using (SelectCustomer dlg = new SelectCustomer(_client))
            {
                if (dlg.ShowDialog(this) == DialogResult.OK)
                {
                    CustomerView.GetOrderProcessingWebService();
                    Customer customer = dlg.SelectedCustomer;
                    this._membership.ReferralId = customer.Id;
                    this._membership.Referral = customer;
                    txtReferralCustomer.Text = GetCustomerSummary(customer);
                    btnDeleteReferral.Enabled = true;
                }
            }
        }

        /// <summary>
        /// Records the chosen customer as the gift sponsor and clears the payment method. The
        /// billing page then lists the sponsor's methods, so a method picked from the earlier list
        /// is dropped.
        /// </summary>
        private void btnGiftCustomer_Click(object sender, EventArgs e)
        {
            using (SelectCustomer dlg = new SelectCustomer(_client))
            {
                if (dlg.ShowDialog(this) == DialogResult.OK)
                {
                    Customer customer = dlg.SelectedCustomer;
                    _membership.SponsorId = customer.Id;
                    _membership.Sponsor = customer;
                    _membership.PaymentMethodId = 0;
                    _membership.PaymentMethod = null;
                    txtGiftCustomer.Text = GetCustomerSummary(customer);
                    btnDeleteGiftMember.Enabled = true;
                }
            }
        }
        #endregion
        #region Wizard Page Events

        /// <summary>
        /// Routes navigation between pages. e.CurrentIndex is the page being left and e.NewIndex
        /// the requested one; cases change NewIndex to skip pages that do not apply and set
        /// e.Cancel to stay. A new signup goes SelectClub, Options, Delivery, Billing, optional
        /// CustomCodes, Summary. Modify goes from Action into that route at Options. Suspend goes
        /// Action, Suspend, Summary. Close and re-activate go from Action straight to Summary.
        /// </summary>
        private void signupWizard_LeavePage(object sender, LeavePageEventArgs e)
        {
            switch ((WizardPages)e.CurrentIndex)
            {
                case WizardPages.Action:
                    // The checked radio button sets _action, the next page and the wording of the
                    // summary page.
                    if (_membership != null)
                    {
                        if (rbEditMembership.Checked)
                        {
                            _action = MembershipAction.Edit;
                            e.NewIndex = (int)WizardPages.MembershipOptions;
                            pgCreate.Title = "Ready to Update Membership";
                            pgCreate.Description = "You have successfully completed the steps to update the following club membership:";
                        }
                        else if (rbCancelMembership.Checked)
                        {
                            _action = MembershipAction.Cancel;
                            e.NewIndex = (int)WizardPages.Summary;
                            pgCreate.Title = "Ready to Close Membership";
                            pgCreate.Description = "You have successfully completed the steps to close the following club membership:";
                        }
                        else if (rbSuspendMembership.Checked)
                        {
                            _action = MembershipAction.Suspend;
                            e.NewIndex = signupWizard.Pages.IndexOf(pgSuspendMembership);
                            pgCreate.Title = "Ready to Suspend Membership";
                            pgCreate.Description = "You have successfully completed the steps to suspend the following club membership:";
                        }
                        else if (rbReactivateMembership.Checked)
                        {
                            _action = MembershipAction.ReActivate;
                            e.NewIndex = signupWizard.Pages.IndexOf(pgCreate);
                            pgCreate.Title = "Ready to activate membership.";
                            pgCreate.Description = "You have successfully completed the steps to re-activate the following club membership:";
                        }
                    }
                    signupWizard.BackEnabled = true;
                    break;

                case WizardPages.SelectClub:
                    // New signups skip the Action page, which only applies to existing
                    // memberships.
                    e.NewIndex = (int)WizardPages.MembershipOptions;
                    e.Cancel = OnLeaveSelectClubPage();
                    if (!e.Cancel)
                    {
                        signupWizard.BackEnabled = true;
                    }
                    break;

                case WizardPages.MembershipOptions:
                    // Options are saved only when moving forward. Going back from a new signup
                    // returns to club selection instead of the Action page.
                    if (e.NewIndex > e.CurrentIndex)
                    {
                        e.Cancel = OnLeaveOptionsPage();
                    }
                    else if (_action == MembershipAction.Create)
                    {
                        e.NewIndex = (int)WizardPages.SelectClub;
                    }
                    break;

                case WizardPages.DeliveryPreference:
                    if (e.NewIndex > e.CurrentIndex)
                    {
                        e.Cancel = OnLeaveDeliveryPage();
                    }
                    else
                    {
                        // Going back re-enables Next, which the radio button handlers may have
                        // disabled while no address or location was selected.
                        signupWizard.NextEnabled = true;
                    }
                    break;

                case WizardPages.Billing:
                    e.Cancel = OnLeaveBillingPage();
                    if (!e.Cancel && e.NewIndex > e.CurrentIndex)
                    {
                        // The custom code page is built when first needed and skipped when the
                        // club defines no codes.
                        bool hasCodePage = BuildCustomCodePage();
                        if (!hasCodePage)
                        {
                            e.NewIndex = (int)WizardPages.Summary;
                        }
                    }
                    break;

                case WizardPages.CustomCodes:
                    e.Cancel = OnLeaveCustomCodePage();
                    if (e.NewIndex > e.CurrentIndex)
                    {
                        // Going forward from custom codes jumps over the suspend page, which sits
                        // between them in page order.
                        e.NewIndex = (int)WizardPages.Summary;
                    }
                    break;
                case WizardPages.SuspendMembership:
                    e.Cancel = OnLeaveSuspendPage();
                    // Going back from the suspend page returns to the Action page.
                    if (e.NewIndex < e.CurrentIndex)
                    {
                        e.NewIndex = (int)WizardPages.Action;
                    }
                    break;

                case WizardPages.Summary:
                    // Going back from the summary mirrors the forward route of each action. For a
                    // suspend, the requested index is kept.
                    if (e.NewIndex < e.CurrentIndex)
                    {
                        switch (_action)
                        {
                            case MembershipAction.Suspend:
                                break;
                            case MembershipAction.Cancel:
                                e.NewIndex = (int)WizardPages.Action;
                                break;

                            case MembershipAction.ReActivate:
                                e.NewIndex = (int)WizardPages.Action;
                                break;

                            case MembershipAction.Create:
                            case MembershipAction.Edit:
                                // Create and Modify go back to custom codes only if that page was
                                // built with at least one code.
                                if (_customCodeControls != null && _customCodeControls.Count > 0)
                                {
                                    e.NewIndex = signupWizard.Pages.IndexOf(pgCustomCodes);
                                }
                                else
                                {
                                    e.NewIndex = signupWizard.Pages.IndexOf(pgBillTo);
                                }
                                break;
                        }
                    }
                    break;

                case WizardPages.Complete:
                    // Going back from the completion page returns to the summary and skips the
                    // progress page, whose entry would send the membership again.
                    if (!e.Cancel && e.NewIndex < e.CurrentIndex)
                    {
                        e.NewIndex = signupWizard.Pages.IndexOf(pgCreate);
                    }
                    break;

                case WizardPages.Progress:
                    // After a failed save, Next (shown as Retry) saves again instead of advancing.
                    if (_saveFailed && e.NewIndex > e.CurrentIndex)
                    {
                        // Cancelling keeps the progress page shown. The flag is cleared before the
                        // retry so a new failure can set it again.
                        e.Cancel = true;
                        _saveFailed = false;
                        ProcessMembership();
                    }
                    break;
            }
        }

        /// <summary>
        /// Runs page set-up on entry. It disables Back on the first pages and the completion page,
        /// fills the delivery and billing lists, renders the summary, and starts the save when the
        /// progress page appears.
        /// </summary>
        private void signupWizard_EnterPage(object sender, EnterPageEventArgs e)
		{
			switch((WizardPages)e.NewIndex)
			{
                case WizardPages.Action:
                    signupWizard.BackEnabled = false;
                    break;

                case WizardPages.SelectClub:
                    signupWizard.BackEnabled = false;
                    break;

                case WizardPages.DeliveryPreference:
                    OnDeliveryEnterPage();
                    break;

                case WizardPages.Billing:
                    OnBillingEnterPage();
                    break;

                case WizardPages.Summary:
                    CreateWizardSummary();
                    break;

                case WizardPages.Progress:
                    // Entering this page is what sends the membership, which is why LeavePage
                    // routes around it when going back.
                    ProcessMembership();
                    break;

                case WizardPages.Complete:
                    signupWizard.BackEnabled = false;
                    break;
            }
		}


        /// <summary>
        /// Saves a new shipping address straight away through the service, then appends and selects
        /// it. A null result means the save failed, and the reported problems are shown instead.
        /// </summary>
        private void btnAddShipAddress_Click(object sender, EventArgs e)
        {
            using (EditShippingAddress dlg = new EditShippingAddress())
            {
                dlg.Customer = _customer;
                dlg.CountryList = CustomerView.GetCountryList();
                dlg.StateList = CustomerView.GetStateList();

                dlg.ShippingAddress = new ShippingAddress();
                dlg.ShippingAddress.CustomerId = this.Customer.Id;
                if (dlg.ShowDialog(this) == DialogResult.OK)
                {
                    OrderProcessingWse orderSvc = CustomerView.GetOrderProcessingWebService();

                    ProblemReport[] problems;
                    ShippingAddress address = orderSvc.SaveShippingAddress(dlg.ShippingAddress, false, false, out problems);
                    if (address == null)
                    {
                        ShowAddressProblems(problems);
                        return;
                    }
                    cbShippingAddress.Items.Add(new ShippingAddressWrapper(address));
                    // Selecting the new item runs cbShippingAddress_SelectedIndexChanged, which
                    // renders the address and checks ship-to-address.
                    cbShippingAddress.SelectedIndex = cbShippingAddress.Items.Count - 1;
                    signupWizard.NextEnabled = true;
                }
            }
        }
        /// <summary>
        /// Tells the user why a shipping address was not saved, one problem report a line.
        /// </summary>
        private void ShowAddressProblems(ProblemReport[] problems)
        {
            // The problems come from the out parameter of the failed SaveShippingAddress call; the
            // message is a header followed by one line per report.
            StringBuilder summary = new StringBuilder("Unable to save address:");
            summary.AppendLine();
            foreach (ProblemReport item in problems)
            {
                summary.AppendLine(item.Message);
            }
            MessageBox.Show(this, summary.ToString(), "lorlaVel POS Connector", MessageBoxButtons.OK, MessageBoxIcon.Warning);
        }

        /// <summary>
        /// Edits the selected address in a dialog and saves it. On success, it replaces the combo
        /// entry at the same position with the saved copy.
        /// </summary>
        private void btnEditAddress_Click(object sender, EventArgs e)
        {
            using (EditShippingAddress dlg = new EditShippingAddress())
            {
                ShippingAddressWrapper wrapper = (ShippingAddressWrapper)cbShippingAddress.SelectedItem;
                dlg.Customer = _customer;
                dlg.ShippingAddress = wrapper.Address;
                dlg.CountryList = CustomerView.GetCountryList();
                dlg.StateList = CustomerView.GetStateList();

                if (dlg.ShowDialog(this) == DialogResult.OK)
                {
                    OrderProcessingWse orderSvc = CustomerView.GetOrderProcessingWebService();

                    ProblemReport[] problems;
                    ShippingAddress address = orderSvc.SaveShippingAddress(dlg.ShippingAddress, false, false, out problems);
                    if (address == null)
                    {
                        ShowAddressProblems(problems);
                        return;
                    }
                    int index = cbShippingAddress.SelectedIndex;
                    cbShippingAddress.Items.RemoveAt(index);
                    cbShippingAddress.Items.Insert(index, new ShippingAddressWrapper(address));
                    cbShippingAddress.SelectedIndex = index;
                }
            }
        }



        /// <summary>
        /// Finishing closes the form with OK. The completion page is entered from the success
        /// branch of the save handler.
        /// </summary>
        private void signupWizard_Finish(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.OK;
            this.Close();
        }

        #endregion
        #region Membership Functions
        /// <summary>
        /// Disables navigation while the save is in flight and dispatches on _action. Each branch
        /// ends in an asynchronous save whose completion handler re-enables the buttons.
        /// </summary>
        private void ProcessMembership()
        {
            signupWizard.BackEnabled = false;
            signupWizard.NextEnabled = false;
            progressBar.Enabled = true;

            switch (_action)
            {
                case MembershipAction.Suspend:
                    SuspendMembership();
                    break;
                case MembershipAction.Cancel:
                    CancelMembership();
                    break;
                case MembershipAction.ReActivate:
                    ReactivateMembership();
                    break;
                case MembershipAction.Create:
                case MembershipAction.Edit:
                    SaveMembership();
                    break;
            }
        }
        #endregion

        /// <summary>
        /// After confirmation, clears the referral id and object together.
        /// </summary>
        private void btnDeleteReferral_Click(object sender, EventArgs e)
        {
            if (MessageBox.Show(this, "Would you you like to remove this referral?", "Confirm Delete", MessageBoxButtons.YesNo) == DialogResult.Yes)
            {
                _membership.ReferralId = 0;
                _membership.Referral = null;
                txtReferralCustomer.Text = "";
                btnDeleteReferral.Enabled = false;
            }
        }

        /// <summary>
        /// Removing the gift sponsor also clears the payment method, since that method was chosen
        /// from the sponsor's list.
        /// </summary>
        private void btnDeleteGiftMember_Click(object sender, EventArgs e)
        {
            if (MessageBox.Show(this, "Would you you like to remove this gift customer?", "Confirm Delete", MessageBoxButtons.YesNo) == DialogResult.Yes)
            {
                _membership.SponsorId = 0;
                _membership.Sponsor = null;
                _membership.PaymentMethodId = 0;
                _membership.PaymentMethod = null;
                txtGiftCustomer.Text = "";
                btnDeleteGiftMember.Enabled = false;
            }
        }

        /// <summary>
        /// The re-activation date applies only to a timed suspension.
        /// </summary>
        private void radioButton1_CheckedChanged(object sender, EventArgs e)
        {
            dtReactivate.Enabled = rbSuspendUntil.Checked;
        }

        /// <summary>
        /// Sends the membership as the pages edited it, without changing its status.
        /// </summary>
        private void SaveMembership()
        {
            OrderProcessingWse orderSvc = CustomerView.GetOrderProcessingWebService();
            // The handler is attached before the call starts so the completion event cannot be
            // missed.
            orderSvc.SaveClubMembershipCompleted += new SaveClubMembershipCompletedEventHandler(OrderSvc_SaveClubMembershipCompleted);
            orderSvc.SaveClubMembershipAsync(_membership, false, false);
        }

        /// <summary>
        /// Runs when the asynchronous save ends. A cancelled call closes the wizard with Cancel. An
        /// error shows a message, renames Next to Retry and sets _saveFailed so LeavePage resends
        /// on the next press. Success moves on to the completion page.
        /// </summary>
        void OrderSvc_SaveClubMembershipCompleted(object sender, SaveClubMembershipCompletedEventArgs e)
        {
            if (e.Cancelled)
            {
                this.DialogResult = DialogResult.Cancel;
                this.Close();
                return;
            }
            signupWizard.BackEnabled = true;
            signupWizard.NextEnabled = true;
            if (e.Error != null)
            {
                GARLAVEXMessageBox.Show(this, "An error has occured while attempting to save this membership.  Please try again.\r\n\r\nIf this error persists, please contact technical support.", "LorlaVel Club Membership", null, e.Error);
                signupWizard.NextText = "Retry";
                _saveFailed = true;
            }
            else
            {
                // Next raises LeavePage for the progress page. _saveFailed is false here, so the
                // move is not cancelled.
                signupWizard.Next();
            }
        }

        /// <summary>
        /// Re-activation sets the status to Active and stores the no-expiry sentinel 3000-01-01,
        /// whatever expiry the membership had before.
        /// </summary>
        private void ReactivateMembership()
        {
            _membership.Status = ClubMembershipStatus.Active;
            _membership.ExpireDate = new DateTime(3000, 1, 1);

            OrderProcessingWse orderSvc = CustomerView.GetOrderProcessingWebService();
            orderSvc.SaveClubMembershipCompleted += new SaveClubMembershipCompletedEventHandler(OrderSvc_SaveClubMembershipCompleted); ;
            orderSvc.SaveClubMembershipAsync(_membership, false, false);
        }

        /// <summary>
        /// Suspends either until the chosen date, which Load keeps at tomorrow or later, or
        /// indefinitely, in which case the sentinel 3000-01-01 is stored as the re-activation date.
        /// </summary>
        private void SuspendMembership()
        {
            _membership.Status = ClubMembershipStatus.Suspended;
            if (rbSuspendIndefinitely.Checked)
            {
                _membership.ActiveDate = new DateTime(3000, 1, 1);
            }
            else
            {
                _membership.ActiveDate = dtReactivate.Value;
            }

            OrderProcessingWse orderSvc = CustomerView.GetOrderProcessingWebService();
            orderSvc.SaveClubMembershipCompleted += new SaveClubMembershipCompletedEventHandler(OrderSvc_SaveClubMembershipCompleted); ;
            orderSvc.SaveClubMembershipAsync(_membership, false, false);
        }

        /// <summary>
        /// Closing sets the status to Closed and the expiry to the current date and time.
        /// </summary>
        private void CancelMembership()
        {
            _membership.Status = ClubMembershipStatus.Closed;
            _membership.ExpireDate = DateTime.Now;

            OrderProcessingWse orderSvc = CustomerView.GetOrderProcessingWebService();
            orderSvc.SaveClubMembershipCompleted += new SaveClubMembershipCompletedEventHandler(OrderSvc_SaveClubMembershipCompleted); ;
            orderSvc.SaveClubMembershipAsync(_membership, false, false);
        }

        private void CreateMembership()
        {
            DateTime start = _membership.StartDate;
            if (start.Date > DateTime.Now.Date)
            {
                _membership.Status = ClubMembershipStatus.Suspended;
            }
            else
            {
                _membership.Status = ClubMembershipStatus.Active;
            }

            OrderProcessingWse orderSvc = CustomerView.GetOrderProcessingWebService();
			ProblemReport[] reports;
			orderSvc.SaveClubMembership(_membership, false, false, out reports);
        }

        private void SignupComboBox_DrawItem(object sender, DrawItemEventArgs e)
        {
            ComboBox combo = (ComboBox)sender;

            if (e.Index >= 0)        // Index will equal -1 if Control can contain no items.
            {
                e.DrawBackground();
                Color background = e.BackColor;
                Color foreColor = e.ForeColor;

                if ((e.State & DrawItemState.Selected) == DrawItemState.Selected)
                {
                    background = SystemColors.Highlight;
                }
                else if ((e.State & DrawItemState.Disabled) == DrawItemState.Disabled)
                {
                    background = SystemColors.Control;
                    foreColor = SystemColors.GrayText;
                }

                using (Brush backBrush = new SolidBrush(background))
                {
                    e.Graphics.FillRectangle(backBrush, e.Bounds);
                }
                Font font = e.Font;
                bool disposeFont = false;
                if (e.Index == combo.Items.Count - 1)
                {
                    font = new Font(e.Font, FontStyle.Italic);
                    disposeFont = true;
                }

                using (Brush foreBrush = new SolidBrush(foreColor))
                {
                    e.Graphics.DrawString(combo.Items[e.Index].ToString(), font, foreBrush, e.Bounds);
                }
                if (disposeFont)
                {
                    font.Dispose();
                }
            }
            e.DrawFocusRectangle();
        }

        /// <summary>
        /// Double-clicking a club acts like Next, so it passes through the same LeavePage checks.
        /// </summary>
        private void lbClubList_DoubleClick(object sender, EventArgs e)
        {
            signupWizard.Next();
        }

        /// <summary>
        /// Renders the selected address into the read-only box, or clears the box when nothing is
        /// selected. Any selection also switches the delivery mode to shipping.
        /// </summary>
        private void cbShippingAddress_SelectedIndexChanged(object sender, EventArgs e)
        {
            ShippingAddressWrapper wrapper = (ShippingAddressWrapper)cbShippingAddress.SelectedItem;
            if (wrapper != null)
            {
                txtShipLocation.Rtf = WrapRtf(GenLocation(wrapper.Address));
            }
            else
            {
                txtShipLocation.Text = "";
            }
            rbShipToLocation.Checked = true;
        }

        /// <summary>
        /// Fills the payment combo with the sponsor's methods for a gift membership, showing the
        /// warning label, or with the member's own methods otherwise. It then selects the
        /// membership's saved method if present, else the first one.
        /// </summary>
        private void OnBillingEnterPage()
        {
            PaymentMethod[] methods;
            if (_membership.Sponsor != null)
            {
                methods = _membership.Sponsor.PaymentMethods;
                lblGiftPaymentWarning.Visible = true;
            }
            else
            {
                methods = _membership.Customer.PaymentMethods;
                lblGiftPaymentWarning.Visible = false;
            }
            btnAddPaymentMethod.Enabled = true;
            // Edit is enabled only when at least one method exists.
            btnEditPaymentMethod.Enabled = (methods.GetLength(0) > 0);
            txtPaymentMethod.Text = "";

            cbPaymentMethod.BeginUpdate();
            cbPaymentMethod.Items.Clear();
            PaymentMethodWrapper wrapper;
            foreach (PaymentMethod method in methods)
            {
                wrapper = new PaymentMethodWrapper(method);
                cbPaymentMethod.Items.Add(wrapper);
                // A PaymentMethodId cleared to 0 by a sponsor change leaves nothing selected here
                // unless some method has Id 0. In that case the fallback below picks the first
                // method.
                if (method.Id == _membership.PaymentMethodId)
                {
                    cbPaymentMethod.SelectedItem = wrapper;
                }
            }
            // Setting the selection raises cbPaymentMethod_SelectedIndexChanged, which writes the
            // method to the membership. With an empty list, the membership keeps whatever payment
            // it already had.
            if (cbPaymentMethod.SelectedIndex == -1 && cbPaymentMethod.Items.Count > 0)
            {
                cbPaymentMethod.SelectedIndex = 0;
            }
            cbPaymentMethod.EndUpdate();
        }

        /// <summary>
        /// Any selection becomes the membership's payment method by object and id, and is shown
        /// with its billing address.
        /// </summary>
        private void cbPaymentMethod_SelectedIndexChanged(object sender, EventArgs e)
        {
            PaymentMethodWrapper wrapper = (PaymentMethodWrapper)cbPaymentMethod.SelectedItem;
            if (wrapper != null)
            {
                _membership.PaymentMethod = wrapper.Method;
                _membership.PaymentMethodId = wrapper.Method.Id;
                txtPaymentMethod.Rtf = WrapRtf(GenPaymentSummary(wrapper.Method, true));
            }
        }

        /// <summary>
        /// A new method is always a credit card. It belongs to the sponsor for gift memberships and
        /// to the member otherwise.
        /// </summary>
        private void btnAddPaymentMethod_Click(object sender, EventArgs e)
        {
            PaymentMethod method = new PaymentMethod();
            if (_membership.Sponsor != null)
            {
                method.CustomerId = _membership.SponsorId;
            }
            else
            {
                method.CustomerId = _customer.Id;
            }
            method.PaymentType = PaymentTypes.CreditCard;
            AddPayment(method);
        }

        /// <summary>
        /// On OK, the dialog's PaymentMethod is added and selected, which makes it the membership's
        /// payment method through the selection handler.
        /// </summary>
        private void AddPayment(PaymentMethod method)
        {
            using (EditPaymentMethod dlg = new EditPaymentMethod())
            {
                dlg.PaymentMethod = method;
                dlg.OrderSvc = CustomerView.GetOrderProcessingWebService();
                if (_membership.Sponsor != null)
                {
                    dlg.Customer = _membership.Sponsor;
                }
                else
                {
                    dlg.Customer = _customer;
                }

                DialogResult result = dlg.ShowDialog(this);
                if (result == DialogResult.OK)
                {
                    cbPaymentMethod.BeginUpdate();
                    PaymentMethodWrapper wrapper = new PaymentMethodWrapper(dlg.PaymentMethod);
                    cbPaymentMethod.Items.Add(wrapper);
                    cbPaymentMethod.SelectedItem = wrapper;
                    cbPaymentMethod.EndUpdate();
                }
            }
        }
    }
}
