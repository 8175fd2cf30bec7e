/*
 * A dialog that lists the discounts applied to CurrentCart and the rule exclusions already on it,
 * lets the user check items in either list, and sends an add- or remove-exclusions command for the
 * checked items through the loyalty client. Load fills both lists from CurrentCart.LoyaltySummary,
 * so CurrentCart must be set before the form is shown. ItemCheck handlers keep each list's buttons
 * enabled in step with its checked count, and Enter handlers point the form's accept button at the
 * action for the list that has focus. A successful call sets DialogResult to OK and closes the
 * form; a failure shows a message and leaves it open.
 */
using lorlaVel.Connectors.LoyaltyEngine;
using LorlaVel.POSConnector.Core;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using System.Windows.Forms;

namespace LorlaVel.POSConnector.RMS.Dialogs
{
    public partial class ExcludeDiscountsForm : Form
    {
        private readonly ILoyaltyClient _client;

        /// <summary>
        /// Load reads CurrentCart.LoyaltySummary and both command builders read
        /// CurrentCart.Cart.Uid, so this must be assigned before the form loads.
        /// </summary>
        public CalculatedCart CurrentCart { get; set; }

        public ExcludeDiscountsForm(ILoyaltyClient client)
        {
            // Every add or remove command goes through this client, so a null client is rejected
            // here.
            if (client == null)
            {
                throw new ArgumentNullException(nameof(client));
            }

            _client = client;

            InitializeComponent();
        }

        private void ExcludeDiscountsForm_Load(object sender, EventArgs e)
        {
            // Applied discounts
            currentCheckedList.BeginUpdate();
            currentCheckedList.FormattingEnabled = true;
            currentCheckedList.Items.Clear();

            foreach (CartDiscount discount in CurrentCart.LoyaltySummary.AppliedDiscounts)
            {
                currentCheckedList.Items.Add(discount);
            }

            currentCheckedList.EndUpdate();
            // Select All is enabled only when there is something to check; Exclude and Select None
            // start disabled and are enabled by the ItemCheck handler once an item is checked.
            selectAllCurrent.Enabled = currentCheckedList.Items.Count > 0;

            // Rule exclusions
            excludedCheckedList.FormattingEnabled = true;
            excludedCheckedList.BeginUpdate();

            foreach (Rule exclusion in CurrentCart.LoyaltySummary.RuleExclusions)
            {
                excludedCheckedList.Items.Add(exclusion);
            }

            excludedCheckedList.EndUpdate();
            selectAllExcluded.Enabled = excludedCheckedList.Items.Count > 0;
        }


        /// <summary>
        /// Builds the display text as "Name (Code)" when both are non-blank, otherwise whichever
        /// one is present, else "Unknown Rule". For example, Name "Summer" and Code "S10" show
        /// "Summer (S10)", while a whitespace-only name with Code "S10" shows "S10".
        /// </summary>
        private void DiscountsCheckedList_Format(object sender, ListControlConvertEventArgs e)
        {
            CartDiscount discount = e.ListItem as CartDiscount;

            if (discount != null)
            {
                bool hasName = string.IsNullOrWhiteSpace(discount.Name) == false;
                bool hasCode = string.IsNullOrWhiteSpace(discount.Code) == false;

                if (hasName && hasCode)
                {
                    e.Value = discount.Name + " (" + discount.Code + ")";
                }
                else if (hasName)
                {
                    e.Value = discount.Name;
                }
                else if (hasCode)
                {
                    e.Value = discount.Code;
                }
                else
                {
                    e.Value = "Unknown Rule";
                }
            }
            else
            {
                e.Value = "Unknown Rule";
            }
        }

        /// <summary>
        /// Applies the same text rules to the Rule items in the excluded list.
        /// </summary>
        private void ExcludedCheckedList_Format(object sender, ListControlConvertEventArgs e)
        {
            Rule discount = e.ListItem as Rule;

            if (discount != null)
            {
                bool hasName = string.IsNullOrWhiteSpace(discount.Name) == false;
                bool hasCode = string.IsNullOrWhiteSpace(discount.Code) == false;

                if (hasName && hasCode)
                {
                    e.Value = discount.Name + " (" + discount.Code + ")";
                }
                else if (hasName)
                {
                    e.Value = discount.Name;
                }
                else if (hasCode)
                {
                    e.Value = discount.Code;
                }
                else
                {
                    e.Value = "Unknown Rule";
                }
            }
            else
            {
                e.Value = "Unknown Rule";
            }
        }

        private async void IncludeExcluded_ClickAsync(object sender, EventArgs e)
        {
            // ConfigureAwait(true) resumes on the UI thread, so the DialogResult, Close and
            // MessageBox calls after the await run there.
            await RemoveExclusionsAsync().ConfigureAwait(true);
        }

        private async Task RemoveExclusionsAsync()
        {
            try
            {
                // Each request gets a fresh Uid. The Cast succeeds because Load adds only Rule
                // objects to the excluded list.
                RemoveRuleExclusionsCommand command = new RemoveRuleExclusionsCommand
                {
                    Uid = Guid.NewGuid(),
                    CartUid = CurrentCart.Cart.Uid,
                    Rules = excludedCheckedList.CheckedItems.Cast<Rule>().ToList(),
                };

                await _client.LoyaltyService.CartResource.RemoveRuleExclusionAsync(command).ConfigureAwait(true);

                // This line is reached only when the remove call did not throw.
                DialogResult = DialogResult.OK;
                Close();
            }
            catch (Exception ex)
            {
                // Any exception, including one from building the command, lands here and the form
                // stays open.
                MessageBox.Show("Unable to clear exclusions. " + ex.Message);
            }
        }

        private void SelectAllCurrent_Click(object sender, EventArgs e)
        {
            SetAllChecked(currentCheckedList, CheckState.Checked);
        }

        private void SelectNoneCurrent_Click(object sender, EventArgs e)
        {
            SetAllChecked(currentCheckedList, CheckState.Unchecked);
        }

        private void SelectAllExcluded_Click(object sender, EventArgs e)
        {
            SetAllChecked(excludedCheckedList, CheckState.Checked);
        }

        private void SelectNoneExcluded_Click(object sender, EventArgs e)
        {
            SetAllChecked(excludedCheckedList, CheckState.Unchecked);
        }

        /// <summary>
        /// Each SetItemCheckState call raises ItemCheck, which keeps the button states up to date.
        /// Moving focus back to the list raises its Enter handler, which sets the matching accept
        /// button.
        /// </summary>
        private void SetAllChecked(CheckedListBox listBox, CheckState state)
        {
            for (int i = 0; i < listBox.Items.Count; i++)
            {
                listBox.SetItemCheckState(i, state);
            }

            listBox.Focus();
        }

        private async void btnOK_Click(object sender, EventArgs e)
        {
            // Each checked discount becomes a Rule whose Uid is the discount's RuleUid, carrying
            // the discount's Code and Name.
            var rules = currentCheckedList.CheckedItems.Cast<CartDiscount>()
                .Select(d => new Rule { Code = d.Code, Name = d.Name, Uid = d.RuleUid }).ToList();

            // With nothing checked, no request is sent and only DialogResult is set to OK.
            if (rules.Count == 0)
            {
                DialogResult = DialogResult.OK;
                return;
            }

            await AddExclusionsToCartAsync(rules).ConfigureAwait(true);
        }

        private async Task AddExclusionsToCartAsync(List<Rule> rules)
        {
            try
            {
                AddRuleExclusionsCommand command = new AddRuleExclusionsCommand
                {
                    Uid = Guid.NewGuid(),
                    CartUid = CurrentCart.Cart.Uid,
                    Rules = rules
                };

                await _client.LoyaltyService.CartResource.AddRuleExclusionsAsync(command).ConfigureAwait(true);

                DialogResult = DialogResult.OK;
                Close();
            }
            catch (Exception ex)
            {
                MessageBox.Show("Unable to add exclusions. " + ex.Message);
            }
        }

        private void CurrentCheckedList_Enter(object sender, EventArgs e)
        {
            // While the current list has focus, pressing Enter triggers Exclude.
            this.AcceptButton = this.excludeCurrent;
        }

        private void excludedCheckedList_Enter(object sender, EventArgs e)
        {
            // While the excluded list has focus, pressing Enter triggers Include.
            this.AcceptButton = this.includeExcluded;
        }

        private void CurrentCheckedList_ItemCheck(object sender, ItemCheckEventArgs e)
        {
            // ItemCheck fires before the check state changes, so CheckedItems.Count still holds
            // the old count and is adjusted by one. For example, with 2 of 3 items checked and a
            // third being checked, the count becomes 3: Exclude and Select None are enabled, and
            // Select All is disabled because 3 is not less than 3.
            int newCheckedItemsCount = currentCheckedList.CheckedItems.Count + (e.NewValue == CheckState.Checked ? 1 : -1);
            excludeCurrent.Enabled = newCheckedItemsCount > 0;
            selectNoneCurrent.Enabled = newCheckedItemsCount > 0;
            selectAllCurrent.Enabled = newCheckedItemsCount < currentCheckedList.Items.Count;
        }

        private void ExcludedCheckedList_ItemCheck(object sender, ItemCheckEventArgs e)
        {
            // The same count rule applies to the excluded list, driving the Include, Select None
            // and Select All buttons.
            int newCheckedItemsCount = excludedCheckedList.CheckedItems.Count + (e.NewValue == CheckState.Checked ? 1 : -1);
            includeExcluded.Enabled = newCheckedItemsCount > 0;
            selectNoneExcluded.Enabled = newCheckedItemsCount > 0;
            selectAllExcluded.Enabled = newCheckedItemsCount < excludedCheckedList.Items.Count;

        }
    }
}
