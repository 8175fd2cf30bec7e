/*
 * Plugs a list of OrderProcessing Customer records into the DuplicateCustomerResolution base by
 * overriding its index-based hooks. A caller assigns the list through DuplicateCustomers, and each
 * override then reads the entry at the given index: its account number as the code, a web-account
 * flag derived from AccountType, and grid cell text. LoadExistingCustomer copies the entry at an
 * index into a field that ExistingCustomer exposes afterward. Row and column indexes map directly
 * onto list order and a fixed five-column layout.
 */
using LorlaVel.VSFramework.OrderProcessing;
using System.Collections.Generic;
using System.ComponentModel;
using System.Text;
using System.Windows.Forms;

namespace LorlaVel.POSConnector.Core
{
    public class LegacyDuplicateCustomerResolution : DuplicateCustomerResolution
    {
        /// <summary>
        /// Can only be replaced from outside, never read back; it stays null until
        /// DuplicateCustomers is assigned.
        /// </summary>
        private List<Customer> _duplicateCustomers;
        /// <summary>
        /// Null until LoadExistingCustomer runs.
        /// </summary>
        private Customer _existingCustomer;
        private IContainer components;

        public List<Customer> DuplicateCustomers
        {
            set { _duplicateCustomers = value; }
        }

        public Customer ExistingCustomer
        {
            get { return _existingCustomer; }
        }

        protected override int DuplicateCustomerCount
        {
            // A null list reports zero rows instead of throwing.
            get { return _duplicateCustomers?.Count ?? 0; }
        }

        public LegacyDuplicateCustomerResolution()
        {
            InitializeComponent();
        }

        protected override bool DuplicateCustomerHasWebAccount(int index)
        {
            // The enum is cast to int, so only the zero value counts as having no web account;
            // every other AccountType counts as having one.
            return (int)_duplicateCustomers[index].AccountType != 0;
        }

        protected override string GetDuplicateCustomerCode(int index)
        {
            return _duplicateCustomers[index].AccountNumber;
        }

        protected override void LoadExistingCustomer(int index)
        {
            _existingCustomer = _duplicateCustomers[index];
        }

        protected override void GetCellValue(DataGridViewCellValueEventArgs e)
        {
            // RowIndex indexes the list directly, so grid rows follow list order.
            Customer customer = _duplicateCustomers[e.RowIndex];

            switch (e.ColumnIndex)
            {
                case 0:
                    e.Value = customer.AccountNumber;
                    return;

                case 1:
                    // Joins first and last name and adds the space only when both are present:
                    // "Ann" plus "Lee" gives "Ann Lee", an empty first name gives "Lee", and an
                    // empty last name gives "Ann".
                    StringBuilder b = new StringBuilder();

                    b.Append(customer.FirstName);

                    if (!string.IsNullOrEmpty(customer.LastName))
                    {
                        if (b.Length > 0)
                        {
                            b.Append(" ");
                        }
                        b.Append(customer.LastName);
                    }

                    e.Value = b.ToString();
                    return;

                case 2:
                    e.Value = customer.Phone1;
                    return;

                case 3:
                    e.Value = customer.Address1;
                    return;

                case 4:
                    e.Value = customer.ZipCode;
                    return;

                // Any column past index 4 shows an empty string.
                default:
                    e.Value = "";
                    return;
            }
        }

        protected override void Dispose(bool disposing)
        {
            // Releases the component container when it is set and disposal was explicit, then
            // always defers to the base.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
        }
    }
}
