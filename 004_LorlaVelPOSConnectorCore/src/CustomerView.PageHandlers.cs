/*
 * Drives the customer window: when it is shown it either asks for a customer or loads the one
 * whose account number it already has, and toolbar buttons then switch pages of the `views` pager
 * while checking only the clicked button. Club, group and event wizards, and the new-customer
 * dialog, are run against the shared `_loyaltyClient` and `_customer`, and the customer is
 * reloaded after changes. Pickup orders and coupons are fetched and rebuilt into grids. Each load
 * disables action buttons, shows the status progress bar, then closes it and restores menu and
 * button states. The status text the pickup grid writes in column 0 ("Available", "Problem",
 * "Picked up") is read back by the selection and click handlers to decide what the pickup button
 * does. Notes are owner-drawn and summarised into a text box.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Text;
using System.Windows.Forms;
using System.Xml.Serialization;
using System.Threading.Tasks;
using System.Linq;
using LorlaVel.VSFramework;
using LorlaVel.VSFramework.Base;
using LorlaVel.VSFramework.Base.Messaging;
using LorlaVel.VSFramework.Base.Services;
using LorlaVel.VSFramework.OrderProcessing;
using LorlaVel.VSFramework.OrderProcessing.Promotions;
using LorlaVel.Controls;
using System.Drawing;
using System.Threading;
using LorlaVel.Controls.Extensions;
using POSConnector.Core.Services;

namespace LorlaVel.POSConnector.Core
{
    public partial class CustomerView : Form
    {
        #region Load event handlers

        /// <summary>
        /// Runs after the form first appears; an offline form stays empty. Without an account
        /// number the user is asked to choose a customer, and the info page is shown only if that
        /// succeeds; with one, OnBeforeSelectCustomer decides whether it is loaded, but the info
        /// page is shown either way.
        /// </summary>
        private async void CustomerView_Shown(object sender, EventArgs e)
        {
            if (_offLine)
                return;

            if (string.IsNullOrEmpty(_accountNumber))
            {
                if (await SelectCustomerAsync())
                    ShowPage(CustomerViewPage.CustomerInfo);

                // The cursor is reset only on the selection path, after the selection prompt has
                // returned.
                Cursor = Cursors.Default;
            }
            else
            {
                if (OnBeforeSelectCustomer(_accountNumber))
                {
                    await LoadCustomerAsync(_accountNumber);
                }

                //Set the Customer Profile to be the default shown
                ShowPage(CustomerViewPage.CustomerInfo);
            }
        }

        #region Tab Manipulation

        /// <summary>
        /// Each toolbar handler pairs a page switch with UncheckAllButMe so the checked button
        /// matches the visible page; the `as` cast gives null for any other sender, which leaves
        /// the button states unchanged.
        /// </summary>
        private void LoyaltyButton_Click(object sender, EventArgs e)
        {
            ShowPage(CustomerViewPage.ProductBalances);
            UncheckAllButMe(sender as ToolStripButton);
        }

        private void ClubsButton_Click(object sender, EventArgs e)
        {
            ShowPage(CustomerViewPage.ClubMemberships);
            UncheckAllButMe(sender as ToolStripButton);
        }

        private void EventsButton_Click(object sender, EventArgs e)
        {
            ShowPage(CustomerViewPage.EventMemberships);
            UncheckAllButMe(sender as ToolStripButton);
        }

        private void GroupsButton_Click(object sender, EventArgs e)
        {
            ShowPage(CustomerViewPage.GroupMemberships);
            UncheckAllButMe(sender as ToolStripButton);
        }

        private void PickupButton_Click(object sender, EventArgs e)
        {
            ShowPage(CustomerViewPage.OrderPickups);
            UncheckAllButMe(sender as ToolStripButton);
        }

        private void DiscountRulesButton_Click(object sender, EventArgs e)
        {
            ShowPage(CustomerViewPage.DiscountRules);
            UncheckAllButMe(sender as ToolStripButton);
        }

        private void PurchaseHistoryButton_Click(object sender, EventArgs e)
        {
            ShowPage(CustomerViewPage.PurchaseHistory);
            UncheckAllButMe(sender as ToolStripButton);
        }

        private void VisitsButton_Click(object sender, EventArgs e)
        {
            ShowPage(CustomerViewPage.Visits);
            UncheckAllButMe(sender as ToolStripButton);
        }
        
        /// <summary>
        /// The pager takes an int index, so each CustomerViewPage value must equal the position of
        /// its page in `views`.
        /// </summary>
        private void ShowPage(CustomerViewPage page)
        {
            views.SelectedPage = (int)page;
        }

        #endregion

        #region Club Memberships

        /// <summary>
        /// Runs the club signup wizard for the current customer; an Abort result means no club
        /// could be offered and shows a warning. The customer is reloaded by Uid after any result,
        /// including Cancel, because the reload sits outside the result check.
        /// </summary>
        private async void ClubSignupButton_Click(object sender, EventArgs e)
        {
            try
            {
                using (ClubSignupWizard wizard = new ClubSignupWizard(this._loyaltyClient))
                {
                    wizard.Customer = this._customer;
                    DialogResult result = wizard.ShowDialog(this);
                    if (result == DialogResult.Abort)
                    {
                        MessageBox.Show(this, "Cannot create a club membership for this customer.\n\nEither there are no clubs available for signup, or\nthis customer is already a member of all available clubs.", "Club Signup", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    }
                }

                // Refresh
                await LoadCustomerAsync(this._customer.Uid);
            }
            catch (Exception)
            {
                // Any failure from the wizard or the reload ends here; this box is shown without
                // an owner window.
                MessageBox.Show("An internal error has occured while attempting to process your request.  Please try again.\r\n\r\nIf this error persists, please contact technical support.");
            }
        }

        #endregion

        #region Group Memberships

        /// <summary>
        /// The group wizard also gets the cashier code; the customer is reloaded only when it
        /// returns OK, and failures are reported together with the exception.
        /// </summary>
        private async void AddGroupMembershipButton_Click(object sender, EventArgs e)
        {
            try
            {
                using (GroupWizard wizard = new GroupWizard(this._loyaltyClient))
                {
                    wizard.Customer = this._customer;
                    wizard.CashierCode = this._cashierCode;
                    DialogResult result = wizard.ShowDialog(this);
                    if (result == DialogResult.OK)
                    {
                        // Refresh
                        await LoadCustomerAsync(this._customer.Uid);
                    }
                }
            }
            catch (Exception ex)
            {
                GARLAVEXMessageBox.Show(this, "An internal error has occured while attempting to process your request.  Please try again.\r\n\r\nIf this error persists, please contact technical support.", "lorlaVel POS Connector", null, ex);
            }
        }

        /// <summary>
        /// Needs at least one selected club row whose Tag holds a ClubMembership. The wizard
        /// receives that membership together with the customer, and the customer is reloaded only
        /// on OK.
        /// </summary>
        private async void EditClubMembershipButton_Click(object sender, EventArgs e)
        {
            ClubMembership membership = (ClubMembership)this.clubsList.SelectedRows[0].Tag;
            using (ClubSignupWizard wizard = new ClubSignupWizard(this._loyaltyClient))
            {
                wizard.Customer = this._customer;
                wizard.Membership = membership;
                DialogResult result = wizard.ShowDialog(this);
                if (result == DialogResult.OK)
                {
                    // Refresh
                    await LoadCustomerAsync(this._customer.Uid);
                }
            }
        }

        #endregion

        #region EVENT HANDLERS

        /// <summary>
        /// Same pattern as the group wizard for event RSVPs: reload on OK, and a generic error box
        /// owned by this form on failure.
        /// </summary>
        private async void AddRSVPButton_Click(object sender, EventArgs e)
        {
            try
            {
                using (EventWizard wizard = new EventWizard(this._loyaltyClient))
                {
                    wizard.Customer = this._customer;
                    DialogResult result = wizard.ShowDialog(this);
                    if (result == DialogResult.OK)
                    {
                        // Refresh
                        await LoadCustomerAsync(this._customer.Uid);
                    }
                }
            }
            catch (Exception)
            {
                MessageBox.Show(this, "An internal error has occured while attempting to process your request.  Please try again.\r\n\r\nIf this error persists, please contact technical support.", "lorlaVel POS Connector", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void EditRSVPButton_Click(object sender, EventArgs e)
        {

        }

        #endregion

        #region Order Pickups

        /// <summary>
        /// Fills the pickup grid for the current customer. A cancelled fetch is ignored silently
        /// and any other error is shown. The menu and button states are restored after the try
        /// block, so they come back on success, cancellation and error alike.
        /// </summary>
        private async Task LoadPickupOrdersAsync()
        {
            DisableActionButtons();
            try
            {   
                IList<Order> pickupOrders = await GetPickupOrdersFromServiceAsync(_customer.Uid);
                LoadPickupOrderGrid(pickupOrders);
            }
            catch (OperationCanceledException) { }
            catch (Exception e)
            {
                GARLAVEXMessageBox.Show("An error occured while contacting lorlaVel.", "lorlaVel POS Connector", null, e);
            }
            SetMenuStates();
            SetButtonStateAfterLoad();
        }
        
        /// <summary>
        /// The progress bar is shown before the service call, and CloseProgress in the finally
        /// closes it whether the call returns, is cancelled or throws. Only the Packages entity is
        /// requested, so the orders come back partly loaded.
        /// </summary>
        private async Task<IList<Order>> GetPickupOrdersFromServiceAsync(Guid customerUid)
        {
            try
            {
                // Display a status message indicating we can cancel this task
                ShowProgressBar("Loading pickup orders... Press <Esc> to cancel.");
                IList<Order> orders = await this._loyaltyClient.LegacyService.GetPickupOrdersByCustomerUidAsync(customerUid, Order.Entities.Packages, CancellationToken.None);
                return orders;
            }
            finally
            {
                // Cancel button is clicked, or normal processing - ensure the progress bar is closed
                CloseProgress();
            }
        }

        /// <summary>
        /// Rebuilds the grid from scratch, one row per order, and derives the status in column 0
        /// from the order status and its packages.
        /// </summary>
        private void LoadPickupOrderGrid(IEnumerable<Order> pickupOrders)
        {
            this.orderPickupList.Rows.Clear();

            this.orderPickupList.ClearSelection();

            foreach (Order order in pickupOrders)
            {
                DataGridViewRow row = new DataGridViewRow();

                row.CreateCells(this.orderPickupList);

                // Any order that is neither Confirmed nor Suspended shows as a red "Problem",
                // whatever its packages say.
                if (order.Status != Order.OrderStatus.Confirmed && order.Status != Order.OrderStatus.Suspended)
                {
                    row.Cells[0].Value = "Problem";
                    row.Cells[0].Style.ForeColor = Color.Red;
                    row.Cells[0].Style.SelectionForeColor = Color.Red;
                }
                else
                {
                    // `success` means already picked up. Packages without a Type are skipped.
                    // Example: a Confirmed order with a picked-up Pickup package followed by a
                    // Shipping package first sets success to true, then the Shipping package
                    // resets it to false, because the order is not Suspended, and the row shows
                    // "Available".
                    bool success = false;
                    foreach (OrderPackage package in order.Packages)
                    {
                        if (package.Type.HasValue)
                        {
                            // The first Shipping package decides the result alone and stops the
                            // scan: true only for Suspended orders.
                            if (package.Type.Value == OrderPackage.PackageType.Shipping)
                            {
                                success = (order.Status == Order.OrderStatus.Suspended);
                                break;
                            }
                            else if (package.Type.Value == OrderPackage.PackageType.Pickup)
                            {
                                // Any picked-up Pickup package makes success true; a null PickedUp
                                // counts as not picked up.
                                success = success || (package.PickedUp ?? false);
                            }
                        }
                    }

                    if (!success)
                    {
                        row.Cells[0].Value = "Available";
                        row.Cells[0].Style.ForeColor = Color.Green;
                        row.Cells[0].Style.SelectionForeColor = Color.Green;
                    }
                    else
                    {
                        row.Cells[0].Value = "Picked up";
                        row.Cells[0].Style.ForeColor = Color.Black;
                        row.Cells[0].Style.SelectionForeColor = Color.Black;
                    }
                }

                // The Order object is kept in the row Tag so the click handlers can read it back
                // without another lookup.
                row.Cells[1].Value = order.Id;
                row.Cells[2].Value = order.Title;
                row.Cells[3].Value = order.Comment;
                row.Tag = order;

                this.orderPickupList.Rows.Add(row);
            }

            // Selects the first row so the selection-dependent buttons have a row to work on; an
            // empty list leaves nothing selected.
            if (this.orderPickupList.Rows.Count > 0)
            {
                this.orderPickupList.Rows[0].Selected = true;
            }
        }

        /// <summary>
        /// Pickup needs a store with a default pickup location; a missing store or a location id of
        /// 0 stops with a warning. The button then dispatches on the status text of the first
        /// selected row; "Picked up" rows do nothing.
        /// </summary>
        private async void PickupOrderButton_Click(object sender, EventArgs e)
        {
            Store store = await this._loyaltyClient.GetLegacyStoreAsync();
            
            if (store == null || store.DefaultPickupLocationId == 0)
            {
                MessageBox.Show(this, "This store is not configured for pickup.  Please complete pickup at another store location or add a pickup inventory location to this store.", "lorlaVel POS Connector", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }

            // Assumes a selected row; this relies on OrderPickupList_SelectionChanged keeping the
            // button disabled when nothing is selected.
            string status = (string)this.orderPickupList.SelectedRows[0].Cells[0].Value;

            switch (status)
            {
                case "Available":
                    await PickupAvailableOrderAsync(store);
                    break;
                case "Problem":
                    await ProcessProblemOrderAsync();
                    break;
                default:
                    break;
            }
        }
        
        /// <summary>
        /// Orders in the grid hold only packages, so if lines, packages or payments are missing the
        /// full order is loaded and stored back in the Tag, with a wait cursor shown during the
        /// load. If the load returns null, the Tag keeps the partial order. The confirm dialog
        /// reads the Tag again and so gets whichever order is stored there. On OK the whole pickup
        /// list is reloaded so the row's status updates.
        /// </summary>
        private async Task PickupAvailableOrderAsync(Store store)
        {
            Order order = (Order)this.orderPickupList.SelectedRows[0].Tag;
            if (order.Lines == null || order.Packages == null || order.Payments == null)
            {
                Cursor saveCursor = Cursor.Current;
                Cursor.Current = Cursors.WaitCursor;
                order = await this._loyaltyClient.LegacyService.LoadOrderAsync(order.Id, Order.Entities.ShippingAddress | Order.Entities.Lines | Order.Entities.Packages | Order.Entities.Payments, CancellationToken.None);
                if (order != null)
                {
                    this.orderPickupList.SelectedRows[0].Tag = order;
                }
                Cursor.Current = saveCursor;
            }

            using (PickupConfirm confirm = new PickupConfirm(this._loyaltyClient))
            {
                confirm.Store = store;
                confirm.Order = (Order)this.orderPickupList.SelectedRows[0].Tag;
                if (confirm.ShowDialog() == DialogResult.OK)
                {
                    await this.LoadPickupOrdersAsync();
                }
            }
        }

        /// <summary>
        /// Asks the service to process the order again and checks only the boolean Value of the
        /// result. False shows a warning naming the order id. True reloads the list, so a repaired
        /// order can turn from "Problem" into "Available".
        /// </summary>
        private async Task ProcessProblemOrderAsync()
        {
            Order order = (Order)this.orderPickupList.SelectedRows[0].Tag;

            // Attempt to reprocess
            ValueOrProblems<bool> result = await this._loyaltyClient.LegacyService.ProcessOrderAsync(order.Id, CancellationToken.None);

            if (!result.Value)
            {
                StringBuilder problems = new StringBuilder();
                problems.AppendFormat("Unable to process order {0}.  Please verify the customers payment method and re-process.", order.Id);

                MessageBox.Show(this, problems.ToString(), "lorlaVel QuickLink™", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
            else
            {
                await this.LoadPickupOrdersAsync();
            }
        }

        #endregion

        #region Customer Coupons

        /// <summary>
        /// Same structure as LoadPickupOrdersAsync: buttons disabled during the fetch, cancellation
        /// ignored, other errors shown, states restored afterwards.
        /// </summary>
        private async Task LoadCoupons()
        {
            DisableActionButtons();
            try
            {
                IList<CustomerCoupon> coupons = await GetCouponsFromService(_customer.Uid);
                LoadCouponGrid(coupons);
            }
            catch (OperationCanceledException) { }
            catch (Exception e)
            {
                GARLAVEXMessageBox.Show("An error occured while contacting lorlaVel.", "lorlaVel POS Connector", null, e);
            }
            SetMenuStates();
            SetButtonStateAfterLoad();
        }

        /// <summary>
        /// Coupons are requested with Coupon.Entities.None; the progress bar is closed in the
        /// finally on every exit path.
        /// </summary>
        private async Task<IList<CustomerCoupon>> GetCouponsFromService(Guid customerUid)
        {
            try
            {
                // Display a status message indicating we can cancel this task
                ShowProgressBar("Loading coupons... Press <Esc> to cancel.");
                List<CustomerCoupon> customerCoupons = await this._loyaltyClient.LegacyService.GetCouponsByCustomerUidAsync(customerUid, Coupon.Entities.None, CancellationToken.None);
                return customerCoupons;
            }
            finally
            {
                // Cancel button is clicked, or normal processing - ensure the progress bar is closed
                CloseProgress();
            }
        }

        /// <summary>
        /// Rebuilds the coupon grid. A coupon that IsCouponAvailable rejects has every filled cell
        /// greyed; all others use normal window text.
        /// </summary>
        private void LoadCouponGrid(IEnumerable<CustomerCoupon> coupons)
        {
            this.couponGrid.Rows.Clear();
            this.couponGrid.ClearSelection();

            foreach (CustomerCoupon aCoupon in coupons)
            {
                DataGridViewRow row = new DataGridViewRow();
                row.CreateCells(this.couponGrid);
                Color foreColor = SystemColors.WindowText;
                Color selectionForeColor = SystemColors.WindowText;
                
                if (!IsCouponAvailable(aCoupon))
                {
                    foreColor = SystemColors.GrayText;
                    selectionForeColor = SystemColors.GrayText;
                }

                // The checks run in order of precedence: a coupon that is both used and inactive
                // shows "Used", and "Active" appears only when neither check applies.
                if (IsCouponUsed(aCoupon))
                    row.Cells[0].Value = "Used";
                else if (!IsCouponActive(aCoupon))
                    row.Cells[0].Value = "Inactive";
                else
                    row.Cells[0].Value = "Active";

                row.Cells[0].Style.ForeColor = foreColor;
                row.Cells[0].Style.SelectionForeColor = selectionForeColor;
                row.Cells[1].Value = aCoupon.Coupon.Code;
                row.Cells[1].Style.ForeColor = foreColor;
                row.Cells[1].Style.SelectionForeColor = selectionForeColor;
                row.Cells[2].Value = aCoupon.Coupon.Name;
                row.Cells[2].Style.ForeColor = foreColor;
                row.Cells[2].Style.SelectionForeColor = selectionForeColor;

                // The used-date column stays empty for unused coupons.
                if(aCoupon.Used.HasValue)
                {
                    row.Cells[3].Value = aCoupon.Used.Value.ToShortDateString();
                    row.Cells[3].Style.ForeColor = foreColor;
                    row.Cells[3].Style.SelectionForeColor = selectionForeColor;
                }
                
                // Column 4 shows the coupon definition's own Active flag, which can differ from
                // the per-customer status in column 0.
                row.Cells[4].Value = aCoupon.Coupon.Active ? "Active" : "Inactive";
                row.Cells[4].Style.ForeColor = foreColor;
                row.Cells[4].Style.SelectionForeColor = selectionForeColor;
                row.Cells[5].Value = aCoupon.Coupon.StartDate.ToShortDateString();
                row.Cells[5].Style.ForeColor = foreColor;
                row.Cells[5].Style.SelectionForeColor = selectionForeColor;
                row.Cells[6].Value = aCoupon.Coupon.EndDate.ToShortDateString();
                row.Cells[6].Style.ForeColor = foreColor;
                row.Cells[6].Style.SelectionForeColor = selectionForeColor;
                row.Tag = aCoupon;

                this.couponGrid.Rows.Add(row);
            }

            // Rebuilding the rows does not reapply the user's sort, so the current column and
            // direction are sorted again; any order other than Ascending maps to Descending.
            if (couponGrid.SortedColumn != null)
            {
                couponGrid.Sort(couponGrid.SortedColumn, couponGrid.SortOrder == SortOrder.Ascending ? ListSortDirection.Ascending : ListSortDirection.Descending);
            }
        }
        #endregion

        /// <summary>
        /// Shows the status bar progress and message; CloseProgress undoes it in the fetch methods'
        /// finally blocks.
        /// </summary>
        private void ShowProgressBar(string msg)
        {
            statusProgressBar.Enabled = true;
            statusProgressBar.Visible = true;
            statusText.Text = msg;
            statusText.Visible = true;
        }

        #region NOTES TAB

        /// <summary>
        /// Owner-draws each note: the first image of `formImages` as an icon, a small dark-blue
        /// "date - title" line, then the message wrapped below it, indented 30 pixels.
        /// </summary>
        private void NotesListBox_DrawItem(object sender, DrawItemEventArgs e)
        {
            e.DrawBackground();

            if (e.Index >= 0)
            {
                ListBox listBox = (ListBox)sender;

                // Fill the background with the items background color
                Brush backgroundBrush = new SolidBrush(listBox.BackColor);
                e.Graphics.FillRectangle(backgroundBrush, e.Bounds);
                backgroundBrush.Dispose();

                CustomerNote note = (CustomerNote)listBox.Items[e.Index];
                string message = note.Message;


                // Draw the note icon
                e.Graphics.DrawImage(formImages.Images[0], e.Bounds.Left + 2, e.Bounds.Top + 2);

                // A CreateDate of DateTime.MinValue counts as unset and leaves the date blank, so
                // the line reads " - Title".
                string date = note.CreateDate != DateTime.MinValue ? note.CreateDate.ToLocalTime().ToString() : "";
                string description = string.Format("{0} - {1}", date, note.Title);

                // Draw the title and date
                Font titleFont = new Font("Tahoma", 7, FontStyle.Regular);
                e.Graphics.DrawString(description, titleFont, new SolidBrush(Color.DarkBlue), e.Bounds.Left + 20, e.Bounds.Top + 2);
                titleFont.Dispose();

                // Draw the note text
                RectangleF bounds = new RectangleF(e.Bounds.Left + 30, e.Bounds.Top + 14, e.Bounds.Width - 30, e.Bounds.Height - 14);
                e.Graphics.DrawString(note.Message, listBox.Font, new SolidBrush(listBox.ForeColor), bounds);
            }

            e.DrawFocusRectangle();
        }

        /// <summary>
        /// The row height must fit the wrapped message: Max(30, ceiling of the measured height at
        /// width minus 30, plus 20). Example: a message measuring 33.4 pixels gives 34 + 20 = 54;
        /// one measuring 8 gives 28, raised to the 30 minimum.
        /// </summary>
        private void NotesListBox_MeasureItem(object sender, MeasureItemEventArgs e)
        {
            if (e.Index >= 0)
            {
                ListBox listBox = (ListBox)sender;

                string message = ((CustomerNote)listBox.Items[e.Index]).Message;

                // Do our calculation
                e.ItemHeight = Math.Max(30, (int)Math.Ceiling(e.Graphics.MeasureString(message, listBox.Font, listBox.Width - 30).Height) + 20);
            }
        }
        
        /// <summary>
        /// The note is saved through the service by customer Id before it appears in the list; if
        /// the save throws, the list and summary stay unchanged.
        /// </summary>
        private async void AddNoteButton_Click(object sender, EventArgs e)
        {
            using (EditNote noteEditor = new EditNote())
            {
                if (noteEditor.ShowDialog(this) == DialogResult.OK)
                {
                    CustomerNote newNote = noteEditor.Note;

                    await this._loyaltyClient.LegacyService.AddCustomerNoteAsync(this._customer.Id, newNote, CancellationToken.None);
          
                    // Add the new note to the top of the list.
                    this.notesListBox.Items.Insert(0, newNote);

                    SetCustomerNoteFromNotesList();
                }
            }
        }

        /// <summary>
        /// Builds the summary text box from at most the first three notes in the list. Each message
        /// loses its carriage returns and has its newlines turned into spaces before it is
        /// shortened.
        /// </summary>
        private void SetCustomerNoteFromNotesList()
        {
            StringBuilder customerNote = new StringBuilder();
            int max = Math.Min(3, notesListBox.Items.Count);
            for (int i = 0; i < max; i++)
            {
                CustomerNote n = (CustomerNote)notesListBox.Items[i];
                string message = n.Message.Replace("\r", "").Replace('\n', ' ');
                // Messages over 50 characters are cut at the last space at or before index 50, and
                // "..." is appended. Example: an 80-character message whose last such space is at
                // 47 keeps 47 characters. With no usable space (pos -1 or 0) the cut falls at
                // exactly 50.
                if (message.Length > 50)
                {
                    int pos = message.LastIndexOf(' ', 50);
                    if (pos <= 0)
                        pos = 50;
                    message = message.Substring(0, pos) + "...";
                }
                // Each line reads "local date - message (title)".
                customerNote.AppendFormat("{0} - {1} ({2})", n.CreateDate.ToLocalTime(), message, n.Title);
                customerNote.AppendLine();
            }
            this.notesTextBox.Text = customerNote.ToString();
        }
#endregion
        
        /// <summary>
        /// Handle closing the form
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ExitToolStripMenuItem_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void ExitButton_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Checks the given button and gives it AntiqueWhite text, and unchecks every other button
        /// in _menuButtons with black text. A null button returns early, leaving all states as they
        /// were.
        /// </summary>
        private void UncheckAllButMe(ToolStripButton button)
        {
            if (button == null)
            {
                return;
            }
            foreach (var currentButton in _menuButtons)
            {
                if (currentButton == button)
                {
                    currentButton.ForeColor = Color.AntiqueWhite;
                    currentButton.Checked = true;
                }
                else
                {
                    currentButton.ForeColor = Color.Black;
                    currentButton.Checked = false;
                }
            }
        }

        private void CustomerSummary_Click(object sender, EventArgs e)
        {
            ShowPage(CustomerViewPage.CustomerInfo);
            UncheckAllButMe(sender as ToolStripButton);
        }

        private void ViewNotes_Click(object sender, EventArgs e)
        {
            ShowPage(CustomerViewPage.CustomerNotes);
            UncheckAllButMe(sender as ToolStripButton);
        }

        private async void SelectCustomer_Click(object sender, EventArgs e)
        {
            if (await SelectCustomerAsync())
                ShowPage(CustomerViewPage.CustomerInfo);
        }

        /// <summary>
        /// Handled is set first and kept only for Esc (char code 27), which closes the form; every
        /// other key has Handled cleared so it is processed normally.
        /// </summary>
        private void CustomerView_KeyPress(object sender, KeyPressEventArgs e)
        {
            // Cancel the key - don't do anything
            e.Handled = true;

            char keyChar = e.KeyChar;
            switch ((int)keyChar)
            {
                case 27:
                    // ESC was pressed
                    Close();
                    break;
                default:
                    e.Handled = false;
                    break;
            }
        }

        /// <summary>
        /// User clicks the btnNewCustomer in the toolbar at the top of the Customer View form
        ///     Fire off the creation of a new customer asyncronous.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private async void NewCustomerButton_Click(object sender, EventArgs e)
        {
            await CreateCustomerAsync();
        }

        /// <summary>
        /// Bring up the Edit Customer string variables to create a new customer
        /// </summary>
        private async Task CreateCustomerAsync()
        {
            // The group list is fetched before the dialog opens. On OK the new customer's account
            // number is kept in _accountNumber, the customer is loaded, and only then is
            // OnSelectCustomerAsync awaited, so it runs with the new customer loaded.
            using (EditCustomer form = new EditCustomer(this._loyaltyClient))
            {
                form.GroupList = await this._loyaltyClient.GetGroupListAsync();
                form.CashierCode = _cashierCode;
                form.IsManager = IsManager;
                if (form.ShowDialog(this) == DialogResult.OK)
                {
                    _accountNumber = form.CurrentCustomer.AccountNumber;
                    await LoadCustomerAsync(_accountNumber);
                    await OnSelectCustomerAsync();
                }
            }
        }

        #region Events

        private void EventsList_SelectionChanged(object sender, EventArgs e)
        {
        }

        #endregion

        #region Clubs

        /// <summary>
        /// This only disables and resets the edit button when the selection is empty; a non-empty
        /// selection leaves the button as it is.
        /// </summary>
        private void ClubsList_SelectionChanged(object sender, EventArgs e)
        {
            if (this.clubsList.SelectedRows.Count <= 0)
            {
                this.editClubMembershipButton.Enabled = false;
                this.editClubMembershipButton.Text = "Edit";
            }
        }
        #endregion

        #region Groups

        /// <summary>
        /// An empty selection disables leaving the group. Otherwise the first selected row is kept
        /// in _selectedRow. The customer's EditAtPOS wins when it has a value, and only a null
        /// falls back to converting the row's column 1. Example: EditAtPOS false disables the
        /// button even if column 1 is true.
        /// </summary>
        private void GroupsList_SelectionChanged(object sender, EventArgs e)
        {
            switch (this.groupsList.SelectedRows.Count)
            {
                case 0:
                    this.leaveGroupMembershipButton.Enabled = false;
                    break;
                default:
                    _selectedRow = this.groupsList.SelectedRows[0];
                    leaveGroupMembershipButton.Enabled = _customer.EditAtPOS ?? Convert.ToBoolean(_selectedRow.Cells[1].Value);
                    break;
            }
        }

        #endregion

        #region Pickups

        /// <summary>
        /// With a row selected, receipt and details are enabled, and the status text from
        /// LoadPickupOrderGrid sets the pickup button: "Available" gives an enabled "&amp;Pickup",
        /// "Problem" an enabled "&amp;Process", and anything else (i.e. "Picked up") a disabled
        /// "&amp;Pickup". The ampersand marks the Alt mnemonic. These strings must match those in
        /// PickupOrderButton_Click.
        /// </summary>
        private void OrderPickupList_SelectionChanged(object sender, EventArgs e)
        {
            if (this.orderPickupList.SelectedRows.Count > 0)
            {
                this.pickupReceiptButton.Enabled = true;
                this.pickupDetailsButton.Enabled = true;

                string status = (string)this.orderPickupList.SelectedRows[0].Cells[0].Value;
                if (status == "Available")
                {
                    this.pickupOrderButton.Text = "&Pickup";
                    this.pickupOrderButton.Enabled = true;
                }
                else if (status == "Problem")
                {
                    this.pickupOrderButton.Text = "&Process";
                    this.pickupOrderButton.Enabled = true;
                }
                else
                {
                    this.pickupOrderButton.Text = "&Pickup";
                    this.pickupOrderButton.Enabled = false;
                }
            }
            else
            {
                this.pickupReceiptButton.Enabled = false;
                this.pickupOrderButton.Text = "&Pickup";
                this.pickupOrderButton.Enabled = false;
                this.pickupDetailsButton.Enabled = false;
            }
        }

        #endregion
        #endregion
    }
}
