using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Windows.Forms;

using LorlaVel.VSFramework.OrderProcessing;

namespace LorlaVel.POSConnector
{
    public partial class DuplicateCustomerResolution : Form
    {
        /// <summary>
        /// Must be set before the form is shown. Load reads its Count and fails if it is null.
        /// </summary>
        private List<Customer> _duplicateCustomers;
        /// <summary>
        /// Only Load reads this, so it must be set before the form is shown.
        /// </summary>
        private bool _showLoadButton = false;

        private Customer _existingCustomer = null;
                
        public DuplicateCustomerResolution()
        {
            InitializeComponent();            
        }

        public List<Customer> DuplicateCustomers
        {
            set { _duplicateCustomers = value; }
        }

        public bool ShowLoadButton
        {
            set { _showLoadButton = value; }
        }

        /// <summary>
        /// Create and Load both close the dialog with OK. Callers tell them apart by whether this
        /// is null.
        /// </summary>
        public Customer ExistingCustomer
        {
            get { return _existingCustomer; }
        }

        private void DuplicateCustomerResolution_Load(object sender, EventArgs e)
        {
            if (_showLoadButton == true)
            {
                btnLoad.Visible = true;
                AcceptButton = btnLoad;

                // Double-click loading is wired only when loading is offered.
                gridDupCustomers.CellDoubleClick += new DataGridViewCellEventHandler(gridDupCustomers_CellDoubleClick);
            }

            // The grid is in virtual mode: RowCount drives CellValueNeeded, and each row index is
            // an index into _duplicateCustomers.
            gridDupCustomers.RowCount = _duplicateCustomers.Count;

            // With no candidates, Enter creates a new customer instead.
            if (_duplicateCustomers.Count == 0)
            {
                btnLoad.Enabled = false;
                AcceptButton = btnCreate;
            }
            else
            {
                gridDupCustomers.ClearSelection();
                gridDupCustomers.Rows[0].Selected = true;
            }
        }

        private void btnLoad_Click(object sender, EventArgs e)
        {
            // The grid row index maps straight to the list index, as in CellValueNeeded.
            _existingCustomer = _duplicateCustomers[gridDupCustomers.CurrentRow.Index];
        }

        private void gridDupCustomers_CellValueNeeded(object sender, DataGridViewCellValueEventArgs e)
        {
            Customer customer = _duplicateCustomers[e.RowIndex];

            switch (e.ColumnIndex)
            {
                case 0: // Account Number
                    e.Value = customer.AccountNumber;
                    break;
                case 1: // Name
                    // A single space goes between the names only when both are present. "Ann" and
                    // "Lee" give "Ann Lee"; an empty first name with "Lee" gives "Lee".
                    StringBuilder sb = new StringBuilder();

                    sb.Append(customer.FirstName);
                    if (string.IsNullOrEmpty(customer.LastName) == false)
                    {
                        if (sb.Length > 0)
                        {
                            sb.Append(" ");
                        }
                        sb.Append(customer.LastName);
                    }

                    e.Value = sb.ToString();
                    break;
                case 2: // Phone
                    e.Value = customer.Phone1;
                    break;
                case 3: // Address
                    e.Value = customer.Address1;
                    break;
                case 4: // Zip Code
                    e.Value = customer.ZipCode;
                    break;
                default:
                    e.Value = "";
                    break;
            }

        }

        private void gridDupCustomers_CellDoubleClick(object sender, DataGridViewCellEventArgs e)
        {
            // A double-click on the column header gives row index -1.
            if (e.RowIndex < 0)
            {
                return;
            }

            _existingCustomer = _duplicateCustomers[e.RowIndex];
            // Setting DialogResult closes the modal dialog with OK, the same as the Load button.
            this.DialogResult = DialogResult.OK;
        }        
    }
}
