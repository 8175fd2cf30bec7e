/*
 * Base dialog that lists possible duplicate customers in a virtual-mode grid. The user can create
 * a new customer anyway or, when enabled, load an existing one. Subclasses supply the row count,
 * each cell value and the load action. The grid asks for every displayed cell through
 * CellValueNeeded, so it stores no row data itself. ShowLoadButton must be set before the form
 * loads, because the Load handler reads it only once.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Windows.Forms;

using LorlaVel.VSFramework.OrderProcessing;

namespace LorlaVel.POSConnector.Core
{
    /// <summary>
    /// The dialog over the duplicates; each kind of customer list is a subclass that counts,
    /// shows and loads its rows.
    /// </summary>
    public abstract partial class DuplicateCustomerResolution : Form
    {
        private bool _showLoadButton = false;

        public DuplicateCustomerResolution()
        {
            InitializeComponent();            
        }

        protected abstract int DuplicateCustomerCount { get; }
        protected abstract bool DuplicateCustomerHasWebAccount(int index);
        protected abstract string GetDuplicateCustomerCode(int index);
        protected abstract void LoadExistingCustomer(int index);
        protected abstract void GetCellValue(DataGridViewCellValueEventArgs e);

        public bool ShowLoadButton
        {
            set { _showLoadButton = value; }
        }

        private void DuplicateCustomerResolution_Load(object sender, EventArgs e)
        {
            if (_showLoadButton == true)
            {
                btnLoad.Visible = true;
                AcceptButton = btnLoad;

                gridDupCustomers.CellDoubleClick += new DataGridViewCellEventHandler(gridDupCustomers_CellDoubleClick);
            }

            // With zero rows the load button is disabled and Create becomes the accept button
            // again, even when ShowLoadButton was set.
            gridDupCustomers.RowCount = DuplicateCustomerCount;

            if (DuplicateCustomerCount == 0)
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
            // This uses the grid's current row. The button is disabled when there are no rows, and
            // its designer DialogResult of OK closes the dialog after this handler.
            LoadExistingCustomer(gridDupCustomers.CurrentRow.Index);
        }

        private void gridDupCustomers_CellValueNeeded(object sender, DataGridViewCellValueEventArgs e)
        {
            GetCellValue(e);
        }

        private void gridDupCustomers_CellDoubleClick(object sender, DataGridViewCellEventArgs e)
        {
            // Double-clicking a column header gives row index -1, so there is no customer to load.
            if (e.RowIndex < 0)
            {
                return;
            }

            LoadExistingCustomer(e.RowIndex);
            // Setting DialogResult closes the modal dialog with OK, as the load button does.
            this.DialogResult = DialogResult.OK;
        }        
    }
}
