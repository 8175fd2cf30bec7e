/*
 * Fills a customer detail form from a Customer object and loads extra customer data on demand from
 * the loyalty client's legacy service. The summary labels, notes, program text, and the club,
 * event and group grids are filled straight from properties already on the customer. Purchase
 * history, visit history, shipping addresses, program balances and discount rules are each fetched
 * separately, and every one follows the same sequence. A Load method disables the action buttons
 * and awaits a Get…FromService method. That method shows a progress bar around the service call
 * and closes it in a finally block. Then a Load…Grid method clears and refills its grid, and the
 * menu and button states are restored. Cancellation is ignored silently, any other exception is
 * shown in a message box, and ClearLateLoadedData empties those grids.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using LorlaVel.LoyaltyEngine;
using LorlaVel.POSConnector.Core;
using LorlaVel.POSConnector.Properties;
using LorlaVel.VSFramework.OrderProcessing;
using LorlaVel.Controls;
using System.Threading.Tasks;
using System.Threading;

namespace LorlaVel.POSConnector.Core
{
    public partial class CustomerView : Form
    {
        /// <summary>
        /// Copies the customer's fields into the summary labels and lays the postal address out
        /// over three labels, depending on whether a second street line exists.
        /// </summary>
        private void LoadCustomerSummaryPage(Customer customer)
        {
            // A birth date that is null or equal to DateTime.MinValue is treated as unset and
            // shown blank.
            birthDateValueLabel.Text = customer.BirthDate.HasValue && customer.BirthDate != DateTime.MinValue
                                        ? customer.BirthDate.Value.ToShortDateString()
                                        : "";
            emailAddressValueLabel.Text = customer.EmailAddress;
            loyaltyCardValueLabel.Text = customer.LoyaltyCardNumber;
            phone1ValueLabel.Text = customer.Phone1;
            phone2ValueLabel.Text = customer.Phone2;
            mobilePhoneValueLabel.Text = customer.MobilePhone;

            address1ValueLabel.Text = customer.Address1;
            // With no Address2, city/state/zip moves up to the second line and the third line
            // holds only the country, blank for the default country. Otherwise Address2 takes the
            // second line and city, state, zip and country share the third.
            if (string.IsNullOrEmpty(customer.Address2))
            {
                address2ValueLabel.Text = BuildCityStateZip(customer);
                address3ValueLabel.Text = IsDefaultCountry(customer.Country) ? "" : customer.Country;
            }
            else
            {
                address2ValueLabel.Text = customer.Address2;
                address3ValueLabel.Text = BuildCityStateZipCountry(customer);
            }

            // The "C" format renders currency in the current culture, so the symbol and separators
            // follow the machine's regional settings.
            accountBalanceValueLabel.Text = customer.CreditBalance.ToString("C");
            creditLimitValueLabel.Text = customer.CreditLimit.ToString("C");
            accountNumberValueLabel.Text = customer.AccountNumber;
            // A null IsTaxExempt is shown as "No", the same as false.
            taxExemptValueLabel.Text = customer.IsTaxExempt.HasValue && customer.IsTaxExempt.Value ? "Yes" : "No";
            companyValueLabel.Text = customer.CompanyName;
            loyaltyAmountValueLabel.Text = customer.LoyaltyDollars.ToString("C");
            loyaltyPointsValueLabel.Text = customer.LoyaltyPoints.ToString();
            totalSalesValueLabel.Text = customer.TotalSales.ToString("C");
            totalPurchasesValueLabel.Text = customer.TotalTransactions.ToString();
            lastPurchaseValueLabel.Text = customer.LastPurchase.ToShortDateString();
        }

        /// <summary>
        /// A blank country never counts as default. Otherwise the match uses EndsWith against the
        /// default country's code, so any country string ending in that code also matches, not only
        /// an exact code.
        /// </summary>
        private bool IsDefaultCountry(string country)
        {
            if (string.IsNullOrWhiteSpace(country))
                return false;
            return country.EndsWith(_loyaltyClient.DefaultCountry?.Code);
        }

        /// <summary>
        /// Joins city and state with ", " only when both exist, and puts two spaces before the zip
        /// only when text precedes it. Example: City "Springfield", State "IL", Zip "62701" gives
        /// "Springfield, IL  62701". With only a zip, the result is just "62701". With none of
        /// them, it is an empty string.
        /// </summary>
        private string BuildCityStateZip(Customer customer)
        {
            var sb = new StringBuilder();
            if (!string.IsNullOrEmpty(customer.City))
            {
                sb.Append(customer.City);
                if (!string.IsNullOrEmpty(customer.State))
                {
                    sb.AppendFormat(", {0}", customer.State);
                }
            }
            else if (!string.IsNullOrEmpty(customer.State))
            {
                sb.Append(customer.State);
            }

            if (!string.IsNullOrEmpty(customer.ZipCode))
            {
                if (sb.Length > 0)
                    sb.Append("  ");
                sb.Append(customer.ZipCode);
            }

            return sb.ToString();
        }

        private string BuildCityStateZipCountry(Customer customer)
        {
            // Appends two spaces and the country after the city/state/zip text unless
            // IsDefaultCountry reports the default country.
            return BuildCityStateZip(customer)+ (IsDefaultCountry(customer.Country) ? "" : "  " + customer.Country);
        }

        /// <summary>
        /// Rebuilds the notes list from customer.Notes and then refreshes the note detail from the
        /// rebuilt list.
        /// </summary>
        private void LoadCustomerNotes(Customer customer)
        {
            // BeginUpdate and EndUpdate suppress repainting while the list is cleared and refilled
            // item by item.
            notesListBox.BeginUpdate();

            notesListBox.ClearSelected();
            notesListBox.Items.Clear();

            // Inserting each note at index 0 reverses the collection's order, so the last note in
            // customer.Notes appears at the top.
            foreach (CustomerNote customerNote in customer.Notes)
                notesListBox.Items.Insert(0, customerNote);

            notesListBox.EndUpdate();
            // Runs after EndUpdate so the note shown reflects the new list contents rather than
            // the previous customer's notes.
            SetCustomerNoteFromNotesList();
        }

        private void LoadProgramMemberships(Customer customer)
        {
            programsTextBox.Text = BuildProgramMemberships(customer);
        }

        /// <summary>
        /// Builds a comma-separated list of program names and skips memberships whose
        /// LoyaltyProgram is null. For example, "Gold, Silver, " becomes "Gold, Silver" after
        /// trimming.
        /// </summary>
        private static string BuildProgramMemberships(Customer customer)
        {
            var memList = new StringBuilder();
            foreach (LoyaltyProgramMembership membership in customer.ProgramMemberships)
            {
                if (membership.LoyaltyProgram != null)
                    memList.AppendFormat("{0}, ", membership.LoyaltyProgram.Name);
            }
            // Shortening Length by 2 drops the trailing ", ". The guard keeps an empty builder
            // from going negative when no membership has a program.
            if (memList.Length > 0)
                memList.Length -= 2;

            return memList.ToString();
        }

        /// <summary>
        /// Fills the clubs grid and the one-line clubs text in the same loop, so every grid row has
        /// a matching "Name [type], " entry in the text.
        /// </summary>
        private void LoadClubMemberships(Customer customer)
        {
            var clubList = new StringBuilder();

            clubsList.Rows.Clear();
            clubsList.ClearSelection();

            foreach (ClubMembership membership in customer.ClubMemberships)
            {
                var type = string.Empty;
                // A shipping address takes precedence over a pickup location. If a shipping
                // address exists but its title is empty, the type stays empty even when an
                // inventory location is set.
                if (membership.ShippingAddress != null)
                {
                    if (!string.IsNullOrEmpty(membership.ShippingAddress.Title))
                        type = "SHIP: " + membership.ShippingAddress.Title;
                }
                else if (membership.InventoryLocation != null && !string.IsNullOrEmpty(membership.InventoryLocation.Name))
                    type = "PICKUP: " + membership.InventoryLocation.Name;

                // Each club is appended as, for example, "Wine Club [SHIP: Home], ". An empty type
                // still produces "[]".
                clubList.AppendFormat("{0} [{1}], ", membership.Club.Name, type);

                var membershipRow = new DataGridViewRow();
                membershipRow.CreateCells(clubsList);
                membershipRow.Cells[0].Value = membership.Club.Name;
                membershipRow.Cells[1].Value = type;
                membershipRow.Cells[2].Value = membership.Status;
                membershipRow.Cells[3].Value = membership.StartDate;
                // The membership object is kept on the row so handlers can get it back from the
                // selected row.
                membershipRow.Tag = membership;
                clubsList.Rows.Add(membershipRow);
            }

            // At least one row means at least one entry was appended, so removing the final two
            // characters removes only the trailing ", ".
            if (clubsList.Rows.Count > 0)
            {
                clubsList.Rows[0].Selected = true;
                clubList.Length -= 2;
            }

            clubsTextBox.Text = clubList.ToString();
        }

        /// <summary>
        /// Lists event memberships as Id, event name and creation time in the "G" general date/long
        /// time format.
        /// </summary>
        private void LoadEventMemberships(Customer customer)
        {
            eventsList.Rows.Clear();
            eventsList.ClearSelection();

            foreach (EventMembership membership in customer.EventMemberships)
            {
                // An unset creation date (DateTime.MinValue) is shown blank instead of as the
                // minimum date.
                if (membership.Created == DateTime.MinValue)
                    eventsList.Rows.Add(membership.Id, membership.Event.Name, "");
                else
                    eventsList.Rows.Add(membership.Id, membership.Event.Name, membership.Created.ToString("G"));
            }

            // Selecting the first row gives the grid a current item after each reload.
            if (eventsList.Rows.Count > 0)
                eventsList.Rows[0].Selected = true;
        }

        /// <summary>
        /// Fills the groups grid and the comma-separated groups text. The second column says
        /// whether the group allows signup through the purchase form.
        /// </summary>
        private void LoadGroupMemberships(Customer customer)
        {
            var memList = new StringBuilder();

            groupsList.Rows.Clear();
            groupsList.ClearSelection();

            foreach (SubscriberGroupMembership membership in customer.GroupMemberships)
            {
                memList.AppendFormat("{0}, ", membership.SubscriberGroup.Name);

                // The bitwise AND tests only the PurchaseForm flag, so it holds even when
                // SignupAllowed combines several signup methods.
                if (membership.Created == DateTime.MinValue)
                    groupsList.Rows.Add(membership.Id, ((membership.SubscriberGroup.SignupAllowed & SubscriberGroup.AllowedSignupMethods.PurchaseForm) == SubscriberGroup.AllowedSignupMethods.PurchaseForm) ? "true" : "false",
                            membership.SubscriberGroup.Name, "");
                else
                    groupsList.Rows.Add(membership.Id, ((membership.SubscriberGroup.SignupAllowed & SubscriberGroup.AllowedSignupMethods.PurchaseForm) == SubscriberGroup.AllowedSignupMethods.PurchaseForm) ? "true" : "false",
                            membership.SubscriberGroup.Name, membership.Created.ToString("G"));

            }

            if (groupsList.Rows.Count > 0)
            {
                groupsList.Rows[0].Selected = true;
                // Trimming is tied to the row count because every row appended exactly one "Name,
                // " entry.
                memList.Length -= 2;
            }

            groupsTextBox.Text = memList.ToString();
        }

        /// <summary>
        /// Empties the grids filled on demand so a previously shown customer's rows and selection
        /// do not remain.
        /// </summary>
        private void ClearLateLoadedData()
        {
            orderPickupList.ClearSelection();
            orderPickupList.Rows.Clear();

            purchaseHistoryGrid.ClearSelection();
            purchaseHistoryGrid.Rows.Clear();

            shippingAddressGrid.ClearSelection();
            shippingAddressGrid.Rows.Clear();

            couponGrid.ClearSelection();
            couponGrid.Rows.Clear();

            programBalanceGrid.ClearSelection();
            programBalanceGrid.Rows.Clear();

            discountRuleGrid.ClearSelection();
            discountRuleGrid.Rows.Clear();

            visitHistoryGrid.ClearSelection();
            visitHistoryGrid.Rows.Clear();
        }

        /// <summary>
        /// Disables actions, fetches the current customer's purchase history, fills the grid and
        /// then restores the menu and button states.
        /// </summary>
        private async Task LoadPurchaseHistory()
        {
            DisableActionButtons();

            try
            {
                // Relies on _customer already being set, because its Uid keys the service request.
                var purchaseHistory = await GetPurchaseHistoryFromService(_customer.Uid);
                LoadPurchaseHistoryGrid(purchaseHistory);
            }
            catch (OperationCanceledException)
            {
            }
            catch (Exception ex)
            {
                GARLAVEXMessageBox.Show("An error occured while contacting lorlaVel.", "lorlaVel POS Connector", ex: ex);
            }

            // Reached after success, cancellation or a reported error, so the buttons disabled
            // above are always re-enabled.
            SetMenuStates();
            SetButtonStateAfterLoad();
        }

        /// <summary>
        /// Shows a progress bar for the duration of the service call, and the finally block closes
        /// it whether the call returns or throws.
        /// </summary>
        private async Task<IList<Transaction>> GetPurchaseHistoryFromService(Guid customerUid)
        {
            try
            {
                ShowProgressBar("Loading purchase history... Press <Esc> to cancel.");

                // Requests transaction lines and store together with each transaction, because the
                // grid reads TransactionLines and Store.
                return await _loyaltyClient.LegacyService.GetTransactionsByCustomerUid(
                    customerUid,
                    Transaction.Entities.TransactionLine | Transaction.Entities.Store,
                    CancellationToken.None
                );
            }
            finally
            {
                CloseProgress();
            }
        }

        /// <summary>
        /// Adds one row per transaction line and repeats the parent transaction's id, date, store,
        /// reference number and comment on each row.
        /// </summary>
        private void LoadPurchaseHistoryGrid(IEnumerable<Transaction> purchaseHistory)
        {

            purchaseHistoryGrid.Rows.Clear();
            purchaseHistoryGrid.ClearSelection();
            // One 8-point font in the grid's family is shared by every cell styled in this load.
            var smallerFont = new Font(purchaseHistoryGrid.Font.FontFamily, 8);
            // A null result leaves the grid empty and still resets the buttons before returning.
            if (purchaseHistory == null)
            {
                SetButtonStateAfterLoad();
                return;
            }

            foreach (var trans in purchaseHistory)
            {
                foreach (var transLine in trans.TransactionLines)
                {
                    // The row keeps its transaction line in Tag so handlers can reach it from the
                    // selected row.
                    var row = new DataGridViewRow {Tag = transLine};
                    row.CreateCells(purchaseHistoryGrid);
                    row.Cells[GetGridColumnIndex(purchaseHistoryGrid, "purchaseHistoryIdColumn")].Value = trans.Id;
                    row.Cells[GetGridColumnIndex(purchaseHistoryGrid, "purchaseHistoryIdColumn")].Style.Font = smallerFont;
                    // A missing creation date leaves the date cell empty. Otherwise the date is
                    // converted to local time and shown as a short date.
                    if (trans.Created.HasValue)
                        row.Cells[GetGridColumnIndex(purchaseHistoryGrid, "purchaseHistoryDateColumn")].Value = trans.Created.Value.ToLocalTime().ToString("d");
                    row.Cells[GetGridColumnIndex(purchaseHistoryGrid, "purchaseHistoryDateColumn")].Style.Font = smallerFont;
                    if (trans.Store != null)
                    {
                        row.Cells[GetGridColumnIndex(purchaseHistoryGrid, "purchaseHistoryStoreColumn")].Value = trans.Store.Name;
                        row.Cells[GetGridColumnIndex(purchaseHistoryGrid, "purchaseHistoryStoreColumn")].Style.Font = smallerFont;
                    }
                    row.Cells[GetGridColumnIndex(purchaseHistoryGrid, "purchaseHistoryReferenceNumberColumn")].Value = trans.ReferenceNumber;
                    row.Cells[GetGridColumnIndex(purchaseHistoryGrid, "purchaseHistoryReferenceNumberColumn")].Style.Font = smallerFont;
                    row.Cells[GetGridColumnIndex(purchaseHistoryGrid, "purchaseHistoryLookupCodeColumn")].Value = transLine.LookupCode;
                    row.Cells[GetGridColumnIndex(purchaseHistoryGrid, "purchaseHistoryLookupCodeColumn")].Style.Font = smallerFont;
                    row.Cells[GetGridColumnIndex(purchaseHistoryGrid, "purchaseHistoryDescriptionColumn")].Value = transLine.Description;
                    row.Cells[GetGridColumnIndex(purchaseHistoryGrid, "purchaseHistoryDescriptionColumn")].Style.Font = smallerFont;
                    // Net unit price is the price minus the line discount minus the transaction
                    // discount divided per unit and rounded to 2 places. For example, Price 10.00,
                    // Discount 1.00, TransactionDiscount 3.00 and Quantity 2 give 10 - 1 - 1.50 =
                    // 7.50. A zero quantity skips the division.
                    row.Cells[GetGridColumnIndex(purchaseHistoryGrid, "purchaseHistoryPriceColumn")].Value = transLine.Price - transLine.Discount - (transLine.Quantity != decimal.Zero ? Math.Round(transLine.TransactionDiscount / transLine.Quantity, 2) : 0);
                    row.Cells[GetGridColumnIndex(purchaseHistoryGrid, "purchaseHistoryPriceColumn")].Style.Format = "C";
                    row.Cells[GetGridColumnIndex(purchaseHistoryGrid, "purchaseHistoryPriceColumn")].Style.Font = smallerFont;
                    row.Cells[GetGridColumnIndex(purchaseHistoryGrid, "purchaseHistoryQuantityColumn")].Value = transLine.Quantity;
                    row.Cells[GetGridColumnIndex(purchaseHistoryGrid, "purchaseHistoryQuantityColumn")].Style.Font = smallerFont;
                    row.Cells[GetGridColumnIndex(purchaseHistoryGrid, "purchaseHistoryLineCommentColumn")].Value = transLine.Comment;
                    row.Cells[GetGridColumnIndex(purchaseHistoryGrid, "purchaseHistoryLineCommentColumn")].Style.Font = smallerFont;
                    row.Cells[GetGridColumnIndex(purchaseHistoryGrid, "purchaseHistoryTransactionCommentColumn")].Value = trans.Comment;
                    row.Cells[GetGridColumnIndex(purchaseHistoryGrid, "purchaseHistoryTransactionCommentColumn")].Style.Font = smallerFont;

                    purchaseHistoryGrid.Rows.Add(row);
                }
            }

            // Sorts by the grid's second column, descending, after all rows are added.
            purchaseHistoryGrid.Sort(purchaseHistoryGrid.Columns[1], ListSortDirection.Descending);
            SetButtonStateAfterLoad();
        }

        /// <summary>
        /// Loads the current customer's visit history with the same disable, fetch, fill and
        /// restore sequence as the purchase history.
        /// </summary>
        private async Task LoadVisitHistory()
        {
            DisableActionButtons();

            try
            {
                var visits = await GetVisitHistoryFromService(_customer.Uid);
                LoadVisitHistoryGrid(visits);
            }
            catch (OperationCanceledException)
            {
            }
            catch (Exception ex)
            {
                GARLAVEXMessageBox.Show("An error occured while contacting lorlaVel.", "lorlaVel POS Connector", ex: ex);
            }

            SetMenuStates();
            SetButtonStateAfterLoad();
        }

        /// <summary>
        /// Requests store and visit-type entities with each visit, and closes the progress bar in
        /// finally whether the call succeeds or throws.
        /// </summary>
        private async Task<IList<VisitTransaction>> GetVisitHistoryFromService(Guid customerUid)
        {
            try
            {
                ShowProgressBar("Loading visit history... Press <Esc> to cancel.");

                return await _loyaltyClient.LegacyService.GetVisitTransactionsByCustomerUid(
                    customerUid,
                    VisitTransaction.Entities.Store | VisitTransaction.Entities.VisitType,
                    CancellationToken.None
                );
            }
            finally
            {
                CloseProgress();
            }
        }

        /// <summary>
        /// Fills the visit grid by fixed column position, 0 through 6, and styles each cell with an
        /// 8-point font.
        /// </summary>
        private void LoadVisitHistoryGrid(IEnumerable<VisitTransaction> visits)
        {
            visitHistoryGrid.Rows.Clear();
            visitHistoryGrid.ClearSelection();

            var smallerFont = new Font(visitHistoryGrid.Font.FontFamily, 8);

            // A null result leaves the grid empty and resets the buttons.
            if(visits == null)
            {
                SetButtonStateAfterLoad();
                return;
            }

            foreach (var visit in visits)
            {
                var row = new DataGridViewRow();
                row.CreateCells(visitHistoryGrid);

                row.Cells[0].Value = visit.Id;
                row.Cells[0].Style.Font = smallerFont;
                if (visit.Created.HasValue)
                {
                    row.Cells[1].Value = visit.Created.Value.ToLocalTime().ToString("d");
                    // The cell Tag keeps the raw creation value next to the local short-date text
                    // shown in the cell.
                    row.Cells[1].Tag = visit.Created.Value;
                }
                row.Cells[1].Style.Font = smallerFont;
                // The store name comes through the visit's Device, and it is skipped when the
                // device or its store is null.
                if(visit.Device != null && visit.Device.Store != null)
                {
                    row.Cells[2].Value = visit.Device.Store.Name;
                    row.Cells[2].Style.Font = smallerFont;
                }
                row.Cells[3].Value = visit.ExternalId;
                row.Cells[3].Style.Font = smallerFont;
                // A visit without a type leaves both the code and description cells empty.
                if(visit.VisitType != null)
                {
                    row.Cells[4].Value = visit.VisitType.Code;
                    row.Cells[4].Style.Font = smallerFont;
                    row.Cells[5].Value = visit.VisitType.Description;
                    row.Cells[5].Style.Font = smallerFont;
                }
                row.Cells[6].Value = visit.Quantity;
                row.Cells[6].Style.Font = smallerFont;

                visitHistoryGrid.Rows.Add(row);
            }

            // Sorts on column 1, which holds the short-date text, in descending order.
            visitHistoryGrid.Sort(visitHistoryGrid.Columns[1], ListSortDirection.Descending);
        }

        /// <summary>
        /// Loads the current customer's shipping addresses with the shared disable, fetch, fill and
        /// restore sequence.
        /// </summary>
        private async Task LoadShippingAddresses()
        {
            DisableActionButtons();

            try
            {
                var shippingAddresses = await GetShippingAddressesFromService(_customer.Uid);
                LoadShippingAddressGrid(shippingAddresses);
            }
            catch (OperationCanceledException)
            {
            }
            catch (Exception ex)
            {
                GARLAVEXMessageBox.Show("An error occured while contacting lorlaVel.", "lorlaVel POS Connector", ex: ex);
            }

            SetMenuStates();
            SetButtonStateAfterLoad();
        }

        /// <summary>
        /// Passes the enum default for entities, which sets no flags, so no extra related entities
        /// are requested with the addresses.
        /// </summary>
        private async Task<IList<ShippingAddress>> GetShippingAddressesFromService(Guid customerUid)
        {
            try
            {
                ShowProgressBar("Loading shipping addresses... Press <Esc> to cancel.");

                return await _loyaltyClient.LegacyService.GetAllShippingAddressesByCustomerUidAsync(
                    customerUid, 
                    default(ShippingAddress.Entities),
                    CancellationToken.None
                );
            }
            finally
            {
                CloseProgress();
            }
        }

        /// <summary>
        /// Rebuilds the shipping address grid, with each row's Tag holding its ShippingAddress. A
        /// null result leaves the grid empty.
        /// </summary>
        private void LoadShippingAddressGrid(IEnumerable<ShippingAddress> addresses)
        {
            shippingAddressGrid.Rows.Clear();
            shippingAddressGrid.ClearSelection();

            if (addresses == null)
                return;

            foreach (var address in addresses)
            {
                var row = new DataGridViewRow();
                row.CreateCells(shippingAddressGrid);
                row.Cells[0].Value = address.Title;
                // Trim removes the stray space when the first or last name is missing. For
                // example, "" and "Smith" give "Smith".
                row.Cells[1].Value = string.Format("{0} {1}", address.FirstName, address.LastName).Trim();
                row.Cells[2].Value = address.Address1;
                row.Cells[3].Value = address.City;
                row.Cells[4].Value = address.State;
                row.Cells[5].Value = address.ZipCode;

                row.Tag = address;
                shippingAddressGrid.Rows.Add(row);
            }

            // Re-applies the column and direction the user last sorted by, so the refilled rows
            // follow that order.
            if (shippingAddressGrid.SortedColumn != null)
                shippingAddressGrid.Sort(shippingAddressGrid.SortedColumn, shippingAddressGrid.SortOrder == SortOrder.Ascending ? ListSortDirection.Ascending : ListSortDirection.Descending);

            // Selects the first row so the grid has a current address after each reload.
            if (shippingAddressGrid.Rows.Count > 0)
                shippingAddressGrid.Rows[0].Selected = true;
        }

        /// <summary>
        /// Loads frequent buyer program balances for the current customer with the shared disable,
        /// fetch, fill and restore sequence.
        /// </summary>
        private async Task LoadProgramBalances()
        {
            DisableActionButtons();

            try
            {
                var programBalances = await GetFrequentBuyerProgramsFromService(_customer.Uid);
                LoadProgramBalanceGrid(programBalances);
            }
            catch (OperationCanceledException)
            {
            }
            catch (Exception ex)
            {
                GARLAVEXMessageBox.Show("An error occured while contacting lorlaVel.", "lorlaVel POS Connector", ex: ex);
            }

            SetMenuStates();
            SetButtonStateAfterLoad();
        }

        /// <summary>
        /// Shows progress during the balance request and closes it in finally whether the call
        /// succeeds or throws.
        /// </summary>
        private async Task<IList<FrequentBuyerProgramBalance>> GetFrequentBuyerProgramsFromService(Guid customerUid)
        {
            try
            {
                ShowProgressBar("Loading program balances... Press <Esc> to cancel.");

                return await _loyaltyClient.LegacyService.GetFrequentBuyerProgramBalancesByCustomerUidAsync(customerUid, CancellationToken.None);
            }
            finally
            {
                CloseProgress();
            }
        }

        /// <summary>
        /// Fills the balance grid with id, code, name and quantity, and keeps each balance on its
        /// row's Tag.
        /// </summary>
        private void LoadProgramBalanceGrid(IEnumerable<FrequentBuyerProgramBalance> balances)
        {
            programBalanceGrid.Rows.Clear();
            programBalanceGrid.ClearSelection();

            foreach (var balance in balances)
            {
                var row = new DataGridViewRow();
                row.CreateCells(programBalanceGrid);
                row.Cells[0].Value = balance.Id;
                row.Cells[1].Value = balance.Code;
                row.Cells[2].Value = balance.Name;
                row.Cells[3].Value = balance.Quantity;
                row.Tag = balance;
               
                programBalanceGrid.Rows.Add(row);
            }

            // Restores the user's previous sort column and direction after the refill.
            if (programBalanceGrid.SortedColumn != null)
                programBalanceGrid.Sort(programBalanceGrid.SortedColumn, programBalanceGrid.SortOrder == SortOrder.Ascending ? ListSortDirection.Ascending : ListSortDirection.Descending);
        }

        /// <summary>
        /// Loads the customer's discount rules with the shared disable, fetch, fill and restore
        /// sequence.
        /// </summary>
        private async Task LoadDiscountRules()
        {
            DisableActionButtons();

            try
            {
                var discountRules = await GetDiscountRulesFromService(_customer.Uid);
                LoadDiscountRuleGrid(discountRules);
            }
            catch (OperationCanceledException)
            {
            }
            catch (Exception ex)
            {
                GARLAVEXMessageBox.Show("An error occured while contacting lorlaVel.", "lorlaVel POS Connector", ex: ex);
            }

            SetMenuStates();
            SetButtonStateAfterLoad();
        }

        /// <summary>
        /// Asks for rules on the DeliveryMethod channel and includes each rule's DiscountReason so
        /// the grid can show the reason code.
        /// </summary>
        private async Task<IList<DiscountRule>> GetDiscountRulesFromService(Guid customerUid)
        {
            try
            {
                ShowProgressBar("Loading discount rules... Press <Esc> to cancel.");

                return await _loyaltyClient.LegacyService.GetDiscountRulesByCustomerUidAsync(
                    customerUid, 
                    Order.Channels.DeliveryMethod, 
                    DiscountRule.Entities.DiscountReason,
                    CancellationToken.None
                );
            }
            finally
            {
                CloseProgress();
            }
        }

        /// <summary>
        /// Fills the discount rule grid by fixed column position and keeps each rule on its row's
        /// Tag.
        /// </summary>
        private void LoadDiscountRuleGrid(IEnumerable<DiscountRule> rules)
        {
            discountRuleGrid.Rows.Clear();
            discountRuleGrid.ClearSelection();

            foreach (var rule in rules)
            {
                var row = new DataGridViewRow();
                row.CreateCells(discountRuleGrid);
                row.Cells[0].Value = rule.Code;
                row.Cells[1].Value = rule.Name;
                // Type and scope go through display helpers instead of showing their raw values.
                row.Cells[2].Value = GetViewableDiscountType(rule.Type);
                row.Cells[3].Value = GetViewableDiscountScope(rule.Scope);
                row.Cells[4].Value = rule.Priority;

                // A rule without a reason leaves the reason cell empty.
                if (rule.Reason != null)
                {
                    row.Cells[5].Value = rule.Reason.Code;
                }

                row.Tag = rule;
                discountRuleGrid.Rows.Add(row);
            }

            // Keeps the user's last chosen sort after the rows are replaced.
            if (discountRuleGrid.SortedColumn != null)
                discountRuleGrid.Sort(discountRuleGrid.SortedColumn, discountRuleGrid.SortOrder == SortOrder.Ascending ? ListSortDirection.Ascending : ListSortDirection.Descending);
        }
    }
}
