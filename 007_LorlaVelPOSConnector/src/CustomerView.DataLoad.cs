/*
 * Fills a customer view form's labels, notes list and grids from a loaded customer, a purchase
 * history list and a pickup order list, and starts the web-service calls that supply them. Loading
 * begins in CustomerView_Shown: a nonzero customer id or a non-empty account number starts an
 * asynchronous load, and otherwise a selection dialog runs and LoadCustomerData fills the screen
 * at once. Each Start method shows a progress message and subscribes a completion handler before
 * it calls the service's async method, so it returns before any data arrives. The fill methods
 * read _customer, _purchaseHistory and _pickupOrders, and clear their grids first so a reload
 * replaces rows instead of adding to them. The club, group and event wizards start a fresh
 * customer load when they finish.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using System.Xml.XPath;

using LorlaVel.VSFramework;
using LorlaVel.VSFramework.OrderProcessing;

namespace LorlaVel.POSConnector
{
	public partial class CustomerView : System.Windows.Forms.Form
	{
		

		/// <summary>
		/// Copies _customer into every label through _controlDelegates.SetText, then rebuilds the
		/// notes list, the program and club text, and the club, event, group and discount grids.
		/// _customer must not be null, because it is dereferenced at once. The method also empties
		/// the pickup and purchase history grids, so rows from an earlier customer do not stay on
		/// screen. It ends with SetButtonStateAfterLoad.
		/// </summary>
		private void LoadCustomerData()
		{
            // personal customerinfo
            _controlDelegates.SetText(this.lblFirstName, _customer.FirstName);
            _controlDelegates.SetText(this.lblLastName, _customer.LastName);

            // A BirthDate of DateTime.MinValue is treated as no birth date and shown as empty
            // text, not as the minimum date.
            if (!_customer.BirthDate.Equals(DateTime.MinValue))
            {
                _controlDelegates.SetText(this.lblBirthDate, _customer.BirthDate.ToShortDateString());
            }
            else
            {
                _controlDelegates.SetText(this.lblBirthDate, "");
            }
            _controlDelegates.SetText(this.lblEmailAddress, _customer.EmailAddress);
            _controlDelegates.SetText(this.lblLoyaltyCardNumber, _customer.LoyaltyCardNumber);

            _controlDelegates.SetText(this.lblHomePhone, _customer.Phone1);
            _controlDelegates.SetText(this.lblWorkPhone, _customer.Phone2);
            _controlDelegates.SetText(this.lblMobilePhone, _customer.MobilePhone);
            // address23 builds the city, state and zip line. For City "Dover", State "DE" and Zip
            // "19901" it becomes "Dover, DE  19901". With no city it becomes "DE  19901". With
            // only a zip it is "19901", because the two-space separator is added only when text
            // comes before it.
            StringBuilder address23 = new StringBuilder();
            if (!string.IsNullOrEmpty(_customer.City))
            {
                address23.Append(_customer.City);
                if (!string.IsNullOrEmpty(_customer.State))
                {
                    address23.AppendFormat(", {0}", _customer.State);
                }
            }
            else if (!string.IsNullOrEmpty(_customer.State))
            {
                address23.Append(_customer.State);
            }
            if (!string.IsNullOrEmpty(_customer.ZipCode))
            {
                if (address23.Length > 0)
                {
                    address23.Append("  ");
                }

                address23.Append(_customer.ZipCode);
            }

            _controlDelegates.SetText(this.lblAddress1, _customer.Address1);

            // When Address2 is empty, the city line moves up into the second label so no blank
            // line sits between the street and the city. The third label is then set to empty,
            // which clears text left by the previous customer.
            if (string.IsNullOrEmpty(_customer.Address2))
            {
                _controlDelegates.SetText(this.lblAddress2, address23.ToString());
                _controlDelegates.SetText(this.lblAddress3, "");
            }
            else
            {
                _controlDelegates.SetText(this.lblAddress2, _customer.Address2);
                _controlDelegates.SetText(this.lblAddress3, address23.ToString());
            }
            // acount info
            _controlDelegates.SetText(this.lblAccountBalance, _customer.CreditBalance.ToString("C"));
            _controlDelegates.SetText(this.lblCreditLimit, _customer.CreditLimit.ToString("C"));
            _controlDelegates.SetText(this.lblAccountNumber, _customer.AccountNumber);
            _controlDelegates.SetText(this.lblTaxExempt, (_customer.IsTaxExempt ? "Yes" : "No"));
            _controlDelegates.SetText(this.lblCompanyName, _customer.CompanyName);
            _controlDelegates.SetText(this.lblLoyaltyBalance, _customer.LoyaltyDollars.ToString("C"));
            _controlDelegates.SetText(this.lblLoyaltyPoints, _customer.LoyaltyPoints.ToString());
                
                // notes
            StringBuilder sbNotes = new StringBuilder();
            // The list box is filled with the CustomerNote objects themselves, which
            // lbNotes_DrawItem casts back in order to draw each entry. txtNotes gets the same
            // notes as plain text, one "message (title)" per line.
            _listboxDelegates.BeginUpdate(this.lbNotes);
            _listboxDelegates.Clear(lbNotes);
            _listboxDelegates.ClearSelected(lbNotes);

            foreach (CustomerNote note in _customer.Notes)
            {
                sbNotes.AppendFormat("{0} ({1})", note.Message, note.Title);
                sbNotes.AppendLine();
                _listboxDelegates.AddItem(this.lbNotes, note);
            }
            _listboxDelegates.EndUpdate(this.lbNotes);
            _controlDelegates.SetText(this.txtNotes, sbNotes.ToString());
            // programs
            
            {					
                // Program names are joined with ", ", and the trailing separator is removed by
                // shortening the builder by two characters. For "Gold" and "Silver" the builder
                // holds "Gold, Silver, " and ends as "Gold, Silver". The Length > 0 guard keeps an
                // empty builder from being shortened.
                StringBuilder sbPrograms = new StringBuilder();
                foreach (LoyaltyProgramMembership membership in _customer.ProgramMemberships)
                {
                    // Memberships without a loaded program are left out of the text here, as they
                    // are from the discount rule grid below.
                    if (membership.LoyaltyProgram != null)
                    {
                        sbPrograms.AppendFormat("{0}, ", membership.LoyaltyProgram.Name);
                    }
                }

                if (sbPrograms.Length > 0)
                {
                    sbPrograms.Length -= 2;
                }

                _controlDelegates.SetText(this.txtPrograms, sbPrograms.ToString());
            }
            // clubs
            {
                // Each club row keeps its ClubMembership in Tag, and btnEditClubMembership_Click
                // reads it back from the selected row.
                StringBuilder sbClubs = new StringBuilder();

                this.clubsList.Rows.Clear();
                this.clubsList.ClearSelection();

                foreach (ClubMembership membership in _customer.ClubMemberships)
                {
                    // update displayed text
                    sbClubs.AppendFormat("{0}, ", membership.Club.Name);

                    // update club membership grid
                    DataGridViewRow row = new DataGridViewRow();

                    row.CreateCells(this.clubsList);
                    row.Cells[0].Value = membership.Club.Name;
                    row.Cells[1].Value = membership.Status;
                    row.Cells[2].Value = membership.StartDate;
                    row.Tag = membership;

                    this.clubsList.Rows.Add(row);
                }

                // Selecting the first row means a row is already chosen when the page opens. With
                // no rows, nothing is selected.
                if (this.clubsList.Rows.Count > 0)
                {
                    this.clubsList.Rows[0].Selected = true;
                }

                // The grid was cleared above and each membership adds exactly one row and one
                // "name, " entry. A nonzero row count therefore means the builder ends with ", ".
                if (clubsList.Rows.Count > 0)
                {
                    sbClubs.Length -= 2;
                }

                txtClubs.Text = sbClubs.ToString();
            }

            // Events
            {
                this.eventsList.Rows.Clear();
                this.eventsList.ClearSelection();

                // Each event row holds the membership id, the event name and the creation time. A
                // Created of DateTime.MinValue is shown as empty. Otherwise the format gives
                // month-day-year with a 12-hour clock and an AM/PM designator.
                foreach (EventMembership membership in _customer.EventMemberships)
                {
                    // update event membership grid
                    if (membership.Created == DateTime.MinValue)
                    {
                        this.eventsList.Rows.Add(membership.Id, membership.Event.Name, "");
                    }
                    else
                    {
                        this.eventsList.Rows.Add(membership.Id, membership.Event.Name, membership.Created.ToString("MM-dd-yyyy hh:mm:ss tt"));
                    }
                }

                if (this.eventsList.Rows.Count > 0)
                {
                    this.eventsList.Rows[0].Selected = true;
                }
            }

            // groups
            {
                StringBuilder sbGroups = new StringBuilder();

                this.groupsList.Rows.Clear();
                this.groupsList.ClearSelection();

                foreach (SubscriberGroupMembership membership in _customer.GroupMemberships)
                {
                    // update displayed text
                    sbGroups.AppendFormat("{0}, ", membership.SubscriberGroup.Name);

                    // update group membership grid
                    if (membership.Created == DateTime.MinValue)
                    {
                        this.groupsList.Rows.Add(membership.Id, membership.SubscriberGroup.Name, "");
                    }
                    else
                    {
                        this.groupsList.Rows.Add(membership.Id, membership.SubscriberGroup.Name, membership.Created.ToString("MM-dd-yyyy hh:mm:ss tt"));
                    }
                }

                // As with clubs, each membership adds one row and one "name, " entry, so the
                // trailing two characters are removed only when rows exist.
                if (this.groupsList.Rows.Count > 0)
                {
                    this.groupsList.Rows[0].Selected = true;
                    sbGroups.Length -= 2;
                }
                txtGroups.Text = sbGroups.ToString();
            }

            // discount rules
            {
                this.discountList.Rows.Clear();
                this.discountList.ClearSelection();

                // One row per program membership that has a loaded program. The columns are the
                // membership id, the program name, the membership's Updated value and the program
                // status text, followed by three fixed strings.
                foreach (LoyaltyProgramMembership membership in _customer.ProgramMemberships)
                {
                    // update discount rule grid
                    if (membership.LoyaltyProgram == null)
                    {
                        continue;
                    }
                    this.discountList.Rows.Add(membership.Id, membership.LoyaltyProgram.Name, membership.Updated, membership.LoyaltyProgram.Status.ToString(), "Scp", "Pri", "Exc");
                }

                if (this.discountList.Rows.Count > 0)
                {
                    this.discountList.Rows[0].Selected = true;
                }

                // These grids are filled only by their own loads, so they are emptied here to keep
                // them from showing another customer's orders or purchases.
                this.orderPickupList.Rows.Clear();
                this.orderPickupList.ClearSelection();
                this.purchaseHistoryGrid.Rows.Clear();
                this.purchaseHistoryGrid.ClearSelection();
                SetButtonStateAfterLoad();
            }
            
        }
			
		/// <summary>
		/// Flattens _purchaseHistory into one grid row per transaction line. The transaction's id,
		/// date, store and reference are repeated on each of its lines' rows, so a transaction with
		/// no lines adds no rows. Cells are set by position 0 to 7, so the grid's column order must
		/// match. One 8-point font in the grid's font family is created once and shared by the
		/// cells.
		/// </summary>
		private void LoadPurchaseHistoryDataImpl()
		{
			this.purchaseHistoryGrid.Rows.Clear();
			this.purchaseHistoryGrid.ClearSelection();

			Font smallFont = new Font(this.purchaseHistoryGrid.Font.FontFamily, 8.0F);

			foreach (Transaction transaction in _purchaseHistory)
			{
				foreach (TransactionLine line in transaction.TransactionLines)
				{
					DataGridViewRow dataRow = new DataGridViewRow();

					dataRow.CreateCells(this.purchaseHistoryGrid);
					dataRow.Cells[0].Value = transaction.Id;
					dataRow.Cells[0].Style.Font = smallFont;

					// Created is nullable, and a null leaves the date cell empty. "d" is the
					// current culture's short date pattern.
					if (transaction.Created.HasValue)
					{
						dataRow.Cells[1].Value = transaction.Created.Value.ToString("d");
					}
					dataRow.Cells[1].Style.Font = smallFont;

					// With no Store, the store cell keeps no value and also keeps the grid's
					// default font, because the small font is applied only inside this branch.
					if (transaction.Store != null)
					{
						dataRow.Cells[2].Value = transaction.Store.Name;
						dataRow.Cells[2].Style.Font = smallFont;
					}
				
					dataRow.Cells[3].Value = transaction.ReferenceNumber;
					dataRow.Cells[3].Style.Font = smallFont;
                    
					dataRow.Cells[4].Value = line.LookupCode;
					dataRow.Cells[4].Style.Font = smallFont;
					
					dataRow.Cells[5].Value = line.Description;
					dataRow.Cells[5].Style.Font = smallFont;

					// The cell value stays a number, and Style.Format "C" makes the grid display
					// it as currency.
					dataRow.Cells[6].Value = line.Price;
					dataRow.Cells[6].Style.Format = "C";
					dataRow.Cells[6].Style.Font = smallFont;

					dataRow.Cells[7].Value = line.Quantity;
					dataRow.Cells[7].Style.Font = smallFont;

					this.purchaseHistoryGrid.Rows.Add(dataRow);
				}
			}

			SetButtonStateAfterLoad();
		}

		/// <summary>
		/// Adds one row per order in _pickupOrders: a status text in column 0, then the id, the
		/// comment and the total from OrderCalcUtility.TotalAmount. Tag holds the Order, which
		/// btnPickupOrder_Click passes to the confirm dialog. The first row is selected when any
		/// exist.
		/// </summary>
		private void LoadPickupOrderDataImpl()
		{
			this.orderPickupList.Rows.Clear();
			this.orderPickupList.ClearSelection();

			foreach (Order order in _pickupOrders)
			{
				DataGridViewRow dataRow = new DataGridViewRow();
				dataRow.CreateCells(this.orderPickupList);

				// A Processed order is "Available" in green if at least one package is Packed. For
				// example, if the first of two packages is not Packed and the second is, the loop
				// stops at the second. A Processed order with no Packed package, including one
				// with no packages, shows "Picked up", as Completed does. Any other status shows
				// "Problem" in red. SelectionForeColor matches ForeColor so the colour stays
				// visible on a selected row.
				switch (order.Status)
				{
						// packed, but not picked up (available)
					case OrderStatus.Processed:
						bool atLeastOnePacked = false;

						foreach (OrderPackage package in order.Packages)
						{
							if (package.Status == PackageStatus.Packed)
							{
								atLeastOnePacked = true;
								break;
							}
						}

						if (atLeastOnePacked)
						{
							// orderPickupList_SelectionChanged compares against this exact text to
							// enable the pickup button, so the two strings must change together.
							dataRow.Cells[0].Value = "Available";
							dataRow.Cells[0].Style.ForeColor = Color.Green;
							dataRow.Cells[0].Style.SelectionForeColor = Color.Green;
						}
						else
						{
							dataRow.Cells[0].Value = "Picked up";
							dataRow.Cells[0].Style.ForeColor = Color.Black;
							dataRow.Cells[0].Style.SelectionForeColor = Color.Black;
						}
						break;

						// picked up
					case OrderStatus.Completed:
						dataRow.Cells[0].Value = "Picked up";
						dataRow.Cells[0].Style.ForeColor = Color.Black;
						dataRow.Cells[0].Style.SelectionForeColor = Color.Black;
						break;

					default:
						dataRow.Cells[0].Value = "Problem";
						dataRow.Cells[0].Style.ForeColor = Color.Red;
						dataRow.Cells[0].Style.SelectionForeColor = Color.Red;
						break;
				}

				dataRow.Cells[1].Value = order.Id;

				dataRow.Cells[2].Value = order.Comment;

				dataRow.Cells[3].Value = OrderCalcUtility.TotalAmount(order);
				dataRow.Cells[3].Style.Format = "C";
				dataRow.Tag = order;

				this.orderPickupList.Rows.Add(dataRow);
			}

			if (this.orderPickupList.Rows.Count > 0)
			{
				this.orderPickupList.Rows[0].Selected = true;
			}

			this.btnLoadPickup.Enabled = true;
			SetButtonStateAfterLoad();
		}

		private void RemoveFromCurrentGroupList(int membershipId)
		{
		}

		private void RemoveFromCurrentClubList(int membershipId)
		{
		}



		/// <summary>
		/// When true and no customer is loaded, CustomerView_Load disables the Exit button.
		/// </summary>
		public bool RequireCustomerOnClose
		{
			get
			{
				return _requireCustomerOnClose;
			}
			set
			{
				_requireCustomerOnClose = value;
			}
		}

		/// <summary>
		/// CustomerView_Shown checks a nonzero id first, then a non-empty AccountNumber, and
		/// otherwise lets the user pick a customer. Both must be set before the form is shown.
		/// </summary>
		public int CustomerId
		{
			get
			{
				return _customerId;
			}
			set
			{
				_customerId = value;
			}
		}

		public string AccountNumber
		{
			get
			{
				return _accountNumber;
			}
			set
			{
				_accountNumber = value;
			}
		}

		public string CashierName
		{
			get
			{
				return _cashierName;
			}
			set
			{
				_cashierName = value;
			}
		}

		/// <summary>
		/// Steps run in this order: the Exit button may be disabled, the first page is selected, an
		/// explicit configuration dialog is shown if the first argument asks for it, and then the
		/// configuration is validated. If it is invalid and the user is not an admin, the form
		/// cancels and closes. An admin gets the configuration dialog instead, and any result other
		/// than OK cancels and closes the form.
		/// </summary>
		private void CustomerView_Load(object sender, System.EventArgs e)
		{

			if (_requireCustomerOnClose && _customer == null)
			{
				this.btnExit.Enabled = false;
			}

			this.views.SelectedPage = 0;



			// For a one-dimensional array, GetLength(0) is its length. The comparison is exact and
			// case-sensitive, so "/configure" does not match.
			if (_args != null && _args.GetLength(0) > 0
				&& string.Equals(_args[0], "/Configure",
				StringComparison.InvariantCulture))
			{
				using (Configuration config = new Configuration())
				{
					config.TopLevel = true;
					config.ShowInTaskbar = true;
					config.ShowDialog(this);
				}
			}

			// Validation runs even after the explicit dialog above, so a configuration that is
			// still invalid still stops the form.
			using (Configuration config = new Configuration())
			{
				if (!config.ValidateConfig())
				{
					if (!IsUserAdmin()) // Are we an admin user?
					{
						MessageBox.Show(this, "lorlaVel POS Connector is not configured.  Administrator privilege is required to configure lorlaVel POS Connector.", "lorlaVel POS Connector", MessageBoxButtons.OK, MessageBoxIcon.Error);
						this.DialogResult = DialogResult.Cancel;
						this.Close();
						// Close inside Load does not end the method, so this return keeps the
						// admin branch from running.
						return;
					}
					else
					{
						// The user will not see the auto-configure menu option unless
						// the configuration system determines a problem, yet this is
						// exactly when you need it most.
						config.TopLevel = true;
						config.ShowInTaskbar = true;
						DialogResult tempDlg = config.ShowDialog(this);
						if (tempDlg != DialogResult.OK)
						{
							this.DialogResult = DialogResult.Cancel;
							this.Close();
						}
					}
				}
			}
		}

		private void btnSelectCustomer_Click(object sender, System.EventArgs e)
		{
			if (this.SelectCustomer())
			{
				this.ShowPage(CustomerViewPage.CustomerInfo);
			}
		}

		/// <summary>
		/// Shows the selection dialog modally and forwards its two events to this form's own
		/// events. It asks for the same four entity sets as the async loads. On OK it stores
		/// SelectedCustomer, calls _SetMenuStates, fills the screen synchronously and returns true.
		/// Any other result leaves _customer unchanged and returns false. The dialog is disposed
		/// only after SelectedCustomer has been read.
		/// </summary>
		private bool SelectCustomer()
		{

			using (SelectCustomer selectForm = new SelectCustomer())
			{
				selectForm.BeforeSelectCustomer += new SelectCustomer.BeforeSelectCustomerEventHandler(selectForm_BeforeSelectCustomer);
				selectForm.CustomerChanged += new SelectCustomer.CustomerChangedEventHandler(selectForm_CustomerChanged);

				CustomerEntities entities =
					CustomerEntities.CustomerAddress |
					CustomerEntities.LoyaltyProgramMembership |
					CustomerEntities.SubscriberGroupMembership |
					CustomerEntities.CustomerNote;

				selectForm.LoadEntities = entities;

				DialogResult result = selectForm.ShowDialog(this);

				if (result == DialogResult.OK)
				{
					_customer = selectForm.SelectedCustomer;

					_SetMenuStates();

					LoadCustomerData();
					return true;
				}
			}

			return false;
		}

		/// <summary>
		/// The same CancelEventArgs instance is passed on, so a subscriber that sets Cancel sets it
		/// on the dialog's own arguments. With no subscribers nothing is raised.
		/// </summary>
		void selectForm_BeforeSelectCustomer(object sender, CancelEventArgs e)
		{
            if (BeforeSelectCustomerEvent != null)
            {
                BeforeSelectCustomerEvent(sender, e);
            }
		}

		void selectForm_CustomerChanged(object sender, CustomerChangedEventArgs e)
		{
            if (CustomerChangedEvent != null)
            {
                CustomerChangedEvent(sender, e);
            }
		}

		/// <summary>
		/// Disables every button in actionButtons, shows the progress status and starts
		/// LoadCustomerAsync. The result is handled later in OrderService_LoadCustomerCompleted.
		/// </summary>
		private void StartCustomerDataLoad(int id)
		{
			foreach (Button button in actionButtons)
			{
				button.Enabled = false;
			}

			OrderProcessingWse service = GetOrderProcessingWebService();

			// Start the progress indicator

			this.statusProgressBar.Enabled = true;
			this.statusProgressBar.Visible = true;
			this.statusText.Text = "Loading customer information... Press <Esc> to cancel.";
			this.statusText.Visible = true;

			// Start the customer load async

			service.LoadCustomerCompleted += new LoadCustomerCompletedEventHandler(OrderService_LoadCustomerCompleted);

			// Only retrieve key entities to speed accessing records.

			CustomerEntities entities =
                CustomerEntities.CustomerAddress |
				CustomerEntities.LoyaltyProgramMembership |
				CustomerEntities.SubscriberGroupMembership |
				CustomerEntities.CustomerNote;

			service.LoadCustomerAsync(id, entities);
		}


		/// <summary>
		/// Works like the id overload but looks the customer up by account number and reports to
		/// its own completion handler. Unlike that overload, it does not disable actionButtons.
		/// </summary>
		private void StartCustomerDataLoad(string accountNumber)
		{
			OrderProcessingWse service = GetOrderProcessingWebService();

			// Start the progress indicator

			this.statusProgressBar.Enabled = true;
			this.statusProgressBar.Visible = true;
			this.statusText.Text = "Loading customer information... Press <Esc> to cancel.";
			this.statusText.Visible = true;

			// Start the customer load async

			service.LoadCustomerFromAccountNumberCompleted += new LoadCustomerFromAccountNumberCompletedEventHandler(OrderService_LoadCustomerFromAccountNumberCompleted);

			// Only retrieve key entities to speed accessing records.

			CustomerEntities entities =
                CustomerEntities.CustomerAddress |
				CustomerEntities.LoyaltyProgramMembership |
				CustomerEntities.SubscriberGroupMembership |
				CustomerEntities.CustomerNote;

			service.LoadCustomerFromAccountNumberAsync(accountNumber, entities);
		}

		/// <summary>
		/// Requests every subscriber group without related entities. The result goes to
		/// LoyaltyService_GetAllSubscriberGroupsCompleted.
		/// </summary>
		private void StartCustomerMembershipListLoad()
		{
			OrderProcessingWse service = GetOrderProcessingWebService();
			service.GetAllSubscriberGroupsCompleted += new GetAllSubscriberGroupsCompletedEventHandler(LoyaltyService_GetAllSubscriberGroupsCompleted);
			service.GetAllSubscriberGroupsAsync(SubscriberGroupEntities.None);
		}

		/// <summary>
		/// Needs a loaded _customer, because its Id is read. Transactions are requested with their
		/// lines, which LoadPurchaseHistoryDataImpl iterates.
		/// </summary>
		private void StartPurchaseHistoryDataLoad()
		{
			foreach (Button button in actionButtons)
			{
				button.Enabled = false;
			}

			OrderProcessingWse service = GetOrderProcessingWebService();

			// Start the progress indicator

			this.statusProgressBar.Enabled = true;
			this.statusProgressBar.Visible = true;
			this.statusText.Text = "Loading purchase history... Press <Esc> to cancel.";
			this.statusText.Visible = true;

			// Disable controls

			this.btnLoadBalance.Enabled = false;
			this.btnRefreshCustomer.Enabled = false;

			// Start the customer load async

			service.GetAllTransactionsByCustomerCompleted += new GetAllTransactionsByCustomerCompletedEventHandler(OrderService_GetAllTransactionsByCustomerCompleted);

			service.GetAllTransactionsByCustomerAsync(_customer.Id, TransactionEntities.TransactionLine);
		}

		/// <summary>
		/// Orders are requested with their packages, because LoadPickupOrderDataImpl reads each
		/// package's status to decide "Available". Needs a loaded _customer.
		/// </summary>
		private void StartPickupOrderDataLoad()
		{
			foreach (Button button in actionButtons)
			{
				button.Enabled = false;
			}

			OrderProcessingWse service = GetOrderProcessingWebService();

			// Start the progress indicator

			this.statusProgressBar.Enabled = true;
			this.statusProgressBar.Visible = true;
			this.statusText.Text = "Loading pickup orders... Press <Esc> to cancel.";
			this.statusText.Visible = true;

			// Disable controls

			this.btnPickupDetails.Enabled = false;
			this.btnLoadBalance.Enabled = false;
			this.btnRefreshCustomer.Enabled = false;

			// Start the customer load async

			service.GetPickupOrdersByCustomerCompleted += new GetPickupOrdersByCustomerCompletedEventHandler(OrderService_GetPickupOrdersByCustomerCompleted);

			service.GetPickupOrdersByCustomerAsync(_customer.Id, OrderEntities.OrderPackage);
		}

		/// <summary>
		/// Runs after Load. A nonzero id takes precedence over an account number. In both of those
		/// cases the info page is shown at once while the data is still loading. Without either,
		/// the selection dialog runs, and the cursor is reset afterwards.
		/// </summary>
		private void CustomerView_Shown(object sender, System.EventArgs e)
		{
			if (_customerId != 0)
			{
				StartCustomerDataLoad(_customerId);
				this.ShowPage(CustomerViewPage.CustomerInfo);
			}
			else
			{
				if (string.IsNullOrEmpty(_accountNumber))
				{
					if (this.SelectCustomer())
					{
						this.ShowPage(CustomerViewPage.CustomerInfo);
					}

					this.Cursor = Cursors.Default;
				}
				else
				{
					StartCustomerDataLoad(_accountNumber);
					this.ShowPage(CustomerViewPage.CustomerInfo);
				}
			}
		}

		private void btnLoyalty_Click(object sender, System.EventArgs e)
		{
			ShowPage(CustomerViewPage.LoyaltyBalances);
		}

		private void btnClubs_Click(object sender, System.EventArgs e)
		{
			ShowPage(CustomerViewPage.ClubMemberships);
		}

		private void btnEvents_Click(object sender, System.EventArgs e)
		{
			ShowPage(CustomerViewPage.EventMemberships);
		}

		private void btnGroups_Click(object sender, System.EventArgs e)
		{
			ShowPage(CustomerViewPage.GroupMemberships);
		}

		private void btnPickup_Click(object sender, System.EventArgs e)
		{
			ShowPage(CustomerViewPage.OrderPickups);
		}

		private void btnDiscountRules_Click(object sender, System.EventArgs e)
		{
			ShowPage(CustomerViewPage.DiscountRules);
		}

		private void btnPurchaseHistory_Click(object sneder, System.EventArgs e)
		{
			ShowPage(CustomerViewPage.PurchaseHistory);
		}

		/// <summary>
		/// The page index is the enum's integer value cast directly, so CustomerViewPage values
		/// must match the page order in views. The purchase history page enables btnLoadBalance
		/// only when a customer is loaded. A value with no case changes only the page.
		/// </summary>
		private void ShowPage(CustomerViewPage page)
		{
			this.views.SelectedPage = (int)page;

			switch (page)
			{

				case CustomerViewPage.CustomerInfo:
					this.lblPageTitle.Text = "Customer Information";
					break;

				case CustomerViewPage.LoyaltyBalances:
					this.lblPageTitle.Text = "Loyalty Balances";
					break;

				case CustomerViewPage.ClubMemberships:
					this.lblPageTitle.Text = "Club Memberships";
					break;

				case CustomerViewPage.EventMemberships:
					this.lblPageTitle.Text = "Event RSVPs";
					break;

				case CustomerViewPage.GroupMemberships:
					this.lblPageTitle.Text = "Group Membership";
					break;

				case CustomerViewPage.OrderPickups:
					this.lblPageTitle.Text = "Order Pickup";
					break;

				case CustomerViewPage.CustomerNotes:
					this.lblPageTitle.Text = "Customer Notes";
					break;

				case CustomerViewPage.DiscountRules:
					this.lblPageTitle.Text = "Discount Rules";
					break;

				case CustomerViewPage.PurchaseHistory:
					this.btnLoadBalance.Enabled = (_customer != null);
					this.lblPageTitle.Text = "Purchase History";
					break;
			}
		}

		/// <summary>
		/// Runs the XPath expression against nav and returns the string value of the first node it
		/// matches.
		/// </summary>
		private string GetNodeValue(XPathNavigator nav, string node)
		{
			XPathNodeIterator it = nav.Select(node);
			it.MoveNext();
			return it.Current.Value;
		}

		/// <summary>
		/// An Abort result from the wizard means no club membership could be created, and it is
		/// shown as a warning. The customer is reloaded whatever the wizard returned, after the
		/// wizard is disposed. An exception from either step is caught and shown as a generic
		/// message.
		/// </summary>
		private void btnClubSignup_Click(object sender, System.EventArgs e)
		{
			try
			{
				using (ClubSignupWizard wiz = new ClubSignupWizard())
				{
					wiz.Customer = _customer;

					DialogResult result = wiz.ShowDialog(this);

					if (result == DialogResult.Abort)
					{
						MessageBox.Show(this, "Cannot create a club membership for this customer.\n\nEither there are no clubs available for signup, or\nthis customer is already a member of all available clubs.", "Club Signup", MessageBoxButtons.OK, MessageBoxIcon.Warning);
					}
				}

				StartCustomerDataLoad(_customer.Id);
			}
			catch (Exception)
			{
				MessageBox.Show("An internal error has occured while attempting to process your request.  Please try again.\r\n\r\nIf this error persists, please contact technical support.");
			}
		}

		/// <summary>
		/// The customer is reloaded only when the wizard returns OK. A caught exception is passed
		/// along with the generic message.
		/// </summary>
		private void btnAddGroupMembership_Click(object sender, System.EventArgs e)
		{
			try
			{
				using (GroupWizard wiz = new GroupWizard())
				{
					wiz.Customer = _customer;

					if (wiz.ShowDialog(this) == DialogResult.OK)
					{
						StartCustomerDataLoad(_customer.Id);
					}
				}
			}
			catch (Exception ex)
			{
				LorlaVel.Controls.GARLAVEXMessageBox.Show(this, "An internal error has occured while attempting to process your request.  Please try again.\r\n\r\nIf this error persists, please contact technical support.", "BeldaVex Loyalty", null, ex);
			}
		}

		/// <summary>
		/// A row must be selected, because SelectedRows[0] is read. The same wizard used for signup
		/// is opened with Membership set to the row's Tag, and the customer is reloaded on OK.
		/// </summary>
		private void btnEditClubMembership_Click(object sender, System.EventArgs e)
		{
			ClubMembership membership = clubsList.SelectedRows[0].Tag as ClubMembership;

			using (ClubSignupWizard editForm = new ClubSignupWizard())
			{
				editForm.Customer = _customer;
				editForm.Membership = membership;

				if (editForm.ShowDialog(this) == DialogResult.OK)
				{
					StartCustomerDataLoad(_customer.Id);
				}
			}
		}

		private void btnAddRSVP_Click(object sender, System.EventArgs e)
		{
			try
			{
				using (EventWizard wiz = new EventWizard())
				{
					wiz.Customer = _customer;

					if (wiz.ShowDialog(this) == DialogResult.OK)
					{
						StartCustomerDataLoad(_customer.Id);
					}
				}
			}
			catch (Exception)
			{
				MessageBox.Show("An internal error has occured while attempting to process your request.  Please try again.\r\n\r\nIf this error persists, please contact technical support.");
			}
		}

		private void btnEditRSVP_Click(object sender, System.EventArgs e)
		{
		}

		/// <summary>
		/// A row must be selected. The dialog is shown without an owner, and on OK only the pickup
		/// orders are reloaded, not the whole customer.
		/// </summary>
		private void btnPickupOrder_Click(object sender, System.EventArgs e)
		{
			using (PickupConfirm confirmForm = new PickupConfirm())
			{
				confirmForm.Order = orderPickupList.SelectedRows[0].Tag as Order;

				if (confirmForm.ShowDialog() == DialogResult.OK)
				{
					StartPickupOrderDataLoad();
				}
			}
		}

		private void eventsList_SelectionChanged(object sender, System.EventArgs e)
		{
		}

		/// <summary>
		/// With a row selected the handler changes nothing. With no selection it disables the Edit
		/// button and resets its text.
		/// </summary>
		private void clubsList_SelectionChanged(object sender, System.EventArgs e)
		{
			if (clubsList.SelectedRows.Count > 0)
			{
				return;
			}
			this.btnEditClubMembership.Enabled = false;
			this.btnEditClubMembership.Text = "Edit";
		}

		/// <summary>
		/// Records the first selected row in _selectedRow and enables the leave-group button. With
		/// no selection the button is disabled.
		/// </summary>
		private void groupsList_SelectionChanged(object sender, System.EventArgs e)
		{
			if (groupsList.SelectedRows.Count > 0)
			{
				_selectedRow = groupsList.SelectedRows[0];
				this.btnLeaveGroupMembership.Enabled = true;
				return;
			}
			this.btnLeaveGroupMembership.Enabled = false;
		}

		/// <summary>
		/// Details are available for any selected order. Pickup is enabled only when the status
		/// cell holds "Available", the text set in LoadPickupOrderDataImpl.
		/// </summary>
		private void orderPickupList_SelectionChanged(object sender, System.EventArgs e)
		{
			if (orderPickupList.SelectedRows.Count > 0)
			{
				this.btnPickupDetails.Enabled = true;

				if ((string)orderPickupList.SelectedRows[0].Cells[0].Value == "Available")
				{
					this.btnPickupOrder.Enabled = true;
				}
				else
				{
					this.btnPickupOrder.Enabled = false;
				}

				return;
			}

			this.btnPickupOrder.Enabled = false;
			this.btnPickupDetails.Enabled = false;
		}

		private void exitToolStripMenuItem_Click(object sender, System.EventArgs e)
		{
			this.Close();
		}

		/// <summary>
		/// An Index of -1, as with an empty list, draws only the background and the focus
		/// rectangle. For a real item, the area is filled with the list's own back colour, image 0
		/// from formImages is drawn at an offset of 2,2, and then a "date - title" line is drawn in
		/// 7-point Tahoma at 20 pixels in. The message goes into a rectangle starting 30 pixels in
		/// and 14 pixels down, so the item height must leave room below the title.
		/// </summary>
		private void lbNotes_DrawItem(object sender, DrawItemEventArgs e)
		{
			e.DrawBackground();
			if (e.Index >= 0)
			{
				ListBox lb = (ListBox)sender;

				// First clear the area to be drawn on
				Color backColor = lb.BackColor;
				Brush backBrush = new SolidBrush(backColor);
				e.Graphics.FillRectangle(backBrush, e.Bounds);
				backBrush.Dispose();

				CustomerNote curNote = (CustomerNote)(lb.Items[e.Index]);

				string note = curNote.Message;

				// draw the image
				e.Graphics.DrawImage(this.formImages.Images[0],
					e.Bounds.Left + 2,
					e.Bounds.Top + 2);

				// A CreateDate of DateTime.MinValue gives an empty date, so the title line reads "
				// - Title".
				string strDate = curNote.CreateDate == DateTime.MinValue ? "" : curNote.CreateDate.ToString();


				string strTitle = string.Format("{0} - {1}", strDate, curNote.Title);

				// draw the title and date
				Font titleFont = new Font("Tahoma", 7.0F, FontStyle.Regular );
				e.Graphics.DrawString(strTitle,
					titleFont, new SolidBrush(Color.DarkBlue), e.Bounds.Left + 20, e.Bounds.Top + 2);
				titleFont.Dispose();

				// draw the note
				RectangleF RectF1 = new RectangleF(e.Bounds.Left + 30, e.Bounds.Top + 14, e.Bounds.Width - 30, e.Bounds.Height - 14);
				e.Graphics.DrawString(note,
					lb.Font, new SolidBrush(lb.ForeColor), RectF1);
			}
			e.DrawFocusRectangle();
		}
		
	}
}
