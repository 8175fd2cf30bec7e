/*
 * Event handlers for the customer view form. Most handlers either switch the visible page through
 * ShowPage or open a modal dialog and, when it returns OK, call a web service and then restart
 * loading through StartCustomerDataLoad. Keys 1 to 7 and the header buttons choose pages. Escape
 * and FormClosing both keep the form open while _requireCustomerOnClose is set and _customer is
 * still null. Country and state lists are held in static fields, so every form instance shares one
 * fetched copy.
 */
namespace LorlaVel.POSConnector
{
	using System;
	using System.Drawing;
	using System.Windows.Forms;
	using LorlaVel.VSFramework.OrderProcessing;
	using LorlaVel.Controls;
	using LorlaVel.Controls.Properties;
	using LorlaVel.VSFramework.ReferenceEntityMgmt;
	using LorlaVel.VSFramework.Logging;

	/// <summary>
	/// This form is the main form for the POS Connector and provides member detail functionality
	/// </summary>
	public partial class CustomerView : System.Windows.Forms.Form
	{
		#region NoteListBox Event
		/// <summary>
		/// Sizes each variable-height note row from its wrapped message text. With a 300 px wide
		/// list, text wraps at 270 px. A message measuring 15.2 px high gives ceil 16 + 20 = 36.
		/// One measuring 8.4 px gives 9 + 20 = 29, which is raised to the 30 px minimum.
		/// </summary>
		void lbNotes_MeasureItem(object sender, System.Windows.Forms.MeasureItemEventArgs e) 
		{
            // A negative index can arrive when there is no item to measure, so the cast below is
            // skipped.
            if (e.Index >= 0)
            {
                ListBox lbSender = (ListBox)sender;
                CustomerNote aNote = (CustomerNote)lbSender.Items[e.Index];

                string noteLabel = aNote.Message;
                e.ItemHeight = Math.Max(30, (int)Math.Ceiling(e.Graphics.MeasureString(noteLabel, lbSender.Font, lbSender.Width - 30).Height) + 20);
            }
		}
		#endregion
		#region HeaderButtons
        void btnAddNote_Click(object sender, EventArgs e)
        {
            using (EditNote frm = new EditNote())
            {
                if (frm.ShowDialog(this) == DialogResult.OK)
                {
                    OrderProcessingWse ws = GetOrderProcessingWebService();

					CustomerNote newNote = frm.Note;
					// The service call comes before the insert, so a note is shown only if
					// AddCustomerNote returns without throwing.
					ws.AddCustomerNote(_customerId, newNote);
                    // Index 0 puts the newest note at the top of the list.
                    lbNotes.Items.Insert(0, newNote);
                }
            }
        }

        /// <summary>
        /// Closes the form
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnExit_Click(object sender, System.EventArgs e)
        {
            Close();
        }
		
        private void CustomerSummary_Click(object sender, EventArgs e)
        {
            ShowPage(CustomerViewPage.CustomerInfo);
        }

        private void ViewNotes_Click(object sender, EventArgs e)
        {
            ShowPage(CustomerViewPage.CustomerNotes);
        }
		
		private void SelectCustomer_Click(object sender, EventArgs e)
		{
			//SelectCustomer returns true if CustomerId is valid
			if(this.SelectCustomer())
			{
				//Show the page.
				ShowPage(CustomerViewPage.CustomerInfo);
			}
		}

        private void CustomerView_KeyPress(object sender, KeyPressEventArgs e)
        {
            // Marked handled up front so every listed key is consumed, and the default branch
            // gives the rest back.
            e.Handled = true;
            switch (e.KeyChar)
            {
                case '1': ShowPage(CustomerViewPage.CustomerInfo); break;
                case '2': ShowPage(CustomerViewPage.CustomerNotes); break;
                case '3': ShowPage(CustomerViewPage.LoyaltyBalances); break;
                case '4': ShowPage(CustomerViewPage.EventMemberships); break;
                case '5': ShowPage(CustomerViewPage.ClubMemberships); break;
                case '6': ShowPage(CustomerViewPage.GroupMemberships); break;
                case '7': ShowPage(CustomerViewPage.OrderPickups); break;
                // Escape behaves like the FormClosing rule: with a customer required and none
                // loaded, the key is swallowed and the form stays open.
                case '\x1b':
                    if (_requireCustomerOnClose && _customer == null)
                        break;
                    Close();
                    break;
                default:
                    e.Handled = false;
                    break;
            }
        }
		
        private void btnNewCustomer_Click(object sender, EventArgs e)
        {
            CreateCustomer();
        }

		/// <summary>
		/// Fetches the countries, with synonyms, on the first call and caches them in a static
		/// field. Later calls from any instance return the same array. If the service returned
		/// null, the next call would fetch again.
		/// </summary>
		public static LorlaVel.VSFramework.ReferenceEntityMgmt.Country[] GetCountryList()
		{
			if(_countryList == null)
			{
				LorlaVel.VSFramework.ReferenceEntityMgmt.ReferenceEntityMgmtWse ws = GetEntityMgmtService();
				_countryList = ws.GetAllCountries(LorlaVel.VSFramework.ReferenceEntityMgmt.CountryEntities.Synonyms);
			}

			return _countryList;
		}
		public static LorlaVel.VSFramework.ReferenceEntityMgmt.State[] GetStateList()
		{
			if(_stateList == null)
			{
				LorlaVel.VSFramework.ReferenceEntityMgmt.ReferenceEntityMgmtWse ws = GetEntityMgmtService();
				_stateList = ws.GetAllStates(LorlaVel.VSFramework.ReferenceEntityMgmt.StateEntities.Synonyms);
			}

			return _stateList;
		}
		/// <summary>
		/// After the dialog returns OK, the new customer's id and account number replace the
		/// current ones before the reload starts. On cancel, nothing changes.
		/// </summary>
		private void CreateCustomer()
		{
			using (EditCustomer frm  = new EditCustomer())
			{
				frm.CountryList = GetCountryList();
				frm.StateList = GetStateList();

				if (frm.ShowDialog(this) == DialogResult.OK)
				{
					_customerId = frm.Customer.Id;
					_accountNumber = frm.Customer.AccountNumber;
					StartCustomerDataLoad(_customerId);
				}
			}
		}
		
        private void btnEditCustomer_Click(object sender, EventArgs e)
        {
            using (EditCustomer frm = new EditCustomer())
            {
				// The lists are set before Customer is assigned and before the dialog is shown, so
				// the form has them when it displays the customer.
				frm.StateList = GetStateList();
				frm.CountryList = GetCountryList();
                frm.Customer = _customer;
                if (frm.ShowDialog(this) == DialogResult.OK)
                {
                    //Refresh the customer
                    StartCustomerDataLoad(_customer.Id);
                }
            }
        }

        private void btnLeaveGroupMembership_Click(object sender, EventArgs e)
        {
            DialogResult result = MessageBox.Show("Are you sure you wish to remove the customer from the selected group?" + "\r\n" + "This action cannot be undone.", "Leave the group?", MessageBoxButtons.YesNo);
            if (result == DialogResult.Yes)
            {
                OrderProcessingWse ws = GetOrderProcessingWebService();
                // Cell 0 of the selected group row holds the membership id passed to the service.
                // The customer is then reloaded so the grid drops the removed group.
                ws.DeleteSubscriberGroupMembership((int)_selectedRow.Cells[0].Value);
                StartCustomerDataLoad(_customer.Id);
            }
        }

        private void btnConfigure_Click(object sender, EventArgs e)
        {
            using (Configuration frm = new Configuration())
            {
                frm.ShowDialog(this);
            }
        }

        private void btnRefreshCustomer_Click(object sender, EventArgs e)
        {
            StartCustomerDataLoad(_customer.Id);
        }

        private void btnPickupDetails_Click(object sender, EventArgs e)
        {
            using (OrderViewer frm = new OrderViewer())
            {
                // The row's Tag carries the Order object itself, so no lookup is needed.
                frm.Order = (Order)orderPickupList.SelectedRows[0].Tag;
                frm.ShowDialog();
            }
        }
		
		/// <summary>
		/// Scans the current Windows token's groups for the built-in Administrators SID and stops
		/// at the first match. It returns false when there is no identity or no match.
		/// </summary>
		public static bool IsUserAdmin()
		{
			System.Security.Principal.WindowsIdentity wi = System.Security.Principal.WindowsIdentity.GetCurrent();
			if(wi == null)
				return false;

			bool isAdmin = false;
			foreach(System.Security.Principal.IdentityReference ir in wi.Groups)
			{
				System.Security.Principal.SecurityIdentifier si = ir as System.Security.Principal.SecurityIdentifier;
				if(si != null && si.IsWellKnown(System.Security.Principal.WellKnownSidType.BuiltinAdministratorsSid))
				{
					isAdmin = true;
					break;
				}
			}
			return isAdmin;
		}

        private void CustomerView_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (_requireCustomerOnClose && _customer == null)
            {
                e.Cancel = true;
                return;
            }

            // Set only when the close goes ahead. A cancelled close leaves the flag false.
            _formClosing = true;
        }

        #region Purchase History
        private void btnLoadBalance_Click(object sender, EventArgs e)
        {
            StartPurchaseHistoryDataLoad();
        }
        #endregion Purchase History

        #region Activate Order Pickups
        void CustomerView_Resize(object sender, EventArgs e)
        {
            SizeHeader();
        }

        private void SizeHeader()
        {
            // Leaves 120 px plus the menu width for other header items. For example, an 800 px
            // client with a 200 px menu gives 800 - 120 - 200 = 480 px.
            this.customToolStrip1.Width = this.ClientSize.Width - 120 - this.tsMenu.Width;
        }
        #endregion Activate Order Pickups

        private void btnLoadPickup_Click(object sender, EventArgs e)
        {
            StartPickupOrderDataLoad();
        }
	
        private void orderPickupList_DoubleClick(object sender, EventArgs e)
        {
            // With no selected row there is nothing to act on, and the SelectedRows[0] reads below
            // would fail.
            if (orderPickupList.SelectedRows.Count == 0)
                return;
            // Rows whose first cell reads "Available" go to the pickup action. Any other status
            // opens the read-only order details.
            if ((string)orderPickupList.SelectedRows[0].Cells[0].Value == "Available")
                btnPickupOrder_Click(sender, e);
            else
                btnPickupDetails_Click(sender, e);
        }
		
		private void purchaseHistoryGrid_SortCompare(object sender, DataGridViewSortCompareEventArgs e)
		{
			// Only the date column is compared as DateTime, so it sorts by date rather than by the
			// text it shows. Other columns keep Handled false and use the grid's default
			// comparison.
			if (e.Column.Name == "purchaseHistoryDateColumn")
			{
				e.SortResult = DateTime.Compare(Convert.ToDateTime(purchaseHistoryGrid.Rows[e.RowIndex1].Cells["purchaseHistoryDateColumn"].Value), Convert.ToDateTime(purchaseHistoryGrid.Rows[e.RowIndex2].Cells["purchaseHistoryDateColumn"].Value));
				e.Handled = true;
			}
		}
		#endregion

		#region Dispose
		protected override void Dispose( bool disposing )
		{
			// Designer-created components are released only on an explicit dispose, not from the
			// finalizer path.
			if( disposing && (components != null) )
                components.Dispose();
			base.Dispose( disposing );
		}
		#endregion
    }
}
