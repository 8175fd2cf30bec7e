/*
 * Searches customers by the typed text and lets the user pick one. Search binds the legacy
 * service's quick-search results to a grid, and OK loads the full customer for the current row by
 * its account number. A failed search or load shows the error and keeps the dialog open.
 */
using System;
using System.Threading;
using System.Windows.Forms;
using LorlaVel.VSFramework.OrderProcessing;

namespace LorlaVel.POSConnector.Core
{
	/// <summary>
	/// Searches customers through the legacy service; OK loads the selected row's customer.
	/// </summary>
	public class SelectCustomer : SimpleDialog
	{
		readonly ILoyaltyClient _client;
		readonly TextBox _search;
		readonly DataGridView _results;

		public SelectCustomer(ILoyaltyClient client) : base("Select Customer")
		{
			_client = client;
			_search = AddRow("Search", new TextBox { Name = "searchText", Width = 300 });
			var searchButton = AddRow("", new Button { Name = "searchButton", Text = "Search" });
			_results = AddRow("", new DataGridView
			{
				Name = "resultsGrid", Width = 500, Height = 200, ReadOnly = true, AllowUserToAddRows = false,
				SelectionMode = DataGridViewSelectionMode.FullRowSelect, MultiSelect = false, AutoGenerateColumns = false
			});
			// Each column binds through DataPropertyName to the same-named property of the result
			// rows; with AutoGenerateColumns off, only these six show.
			foreach (var column in new[] { "AccountNumber", "FirstName", "LastName", "EmailAddress", "Phone1", "ZipCode" })
				_results.Columns.Add(new DataGridViewTextBoxColumn { Name = column, HeaderText = column, DataPropertyName = column });
			searchButton.Click += SearchButton_Click;
			// Replaces the base dialog's accept button, so Enter runs a search instead of pressing
			// OK.
			AcceptButton = searchButton;
			OkButton.Click += OkButton_Click;
		}

		public string AccountNumber { get; private set; }
		public Customer SelectedCustomer { get; private set; }

		async void OkButton_Click(object sender, EventArgs e)
		{
			// With no current row, or a row not bound to a QuickSearchCustomer, OK does nothing.
			if (!(_results.CurrentRow?.DataBoundItem is QuickSearchCustomer customer))
				return;
			// AccountNumber is set before the load, so it keeps this value even when the load
			// fails.
			AccountNumber = customer.AccountNumber;
			try
			{
				SelectedCustomer = await _client.LegacyService.LoadCustomerByAccountNumberAsync(AccountNumber, Customer.Entities.None, CancellationToken.None).ConfigureAwait(true);
				DialogResult = DialogResult.OK;
			}
			catch (Exception ex)
			{
				MessageBox.Show(this, "The customer could not be loaded. " + ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		async void SearchButton_Click(object sender, EventArgs e)
		{
			try
			{
				_results.DataSource = await _client.LegacyService.QuickSearchCustomerAsync(_search.Text, ConnectorUserSettings.Current.SearchMaximumRows, CancellationToken.None).ConfigureAwait(true);
			}
			catch (Exception ex)
			{
				MessageBox.Show(this, "The search failed. " + ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}
	}
}
