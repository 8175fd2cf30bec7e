/*
 * Signup dialog that shows every field, requires FirstName and LastName, and adds a checked list
 * of subscriber groups docked on the right. Saving sends the customer, CashierCode and the Ids of
 * the ticked groups to QuickSignupAsync with the POS signup point.
 */
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using LorlaVel.VSFramework.OrderProcessing;
using POSConnector.Core.Services;

namespace LorlaVel.POSConnector.Core
{
	/// <summary>
	/// Creates a customer with all fields; the groups ticked in the list are joined at signup.
	/// </summary>
	public class EditCustomer : CustomerFieldsForm
	{
		readonly CheckedListBox _groups = new CheckedListBox { Name = "groupsList", Dock = DockStyle.Right, Width = 180, DisplayMember = "Name", CheckOnClick = true };

		public EditCustomer(ILoyaltyClient client)
			: base(client, "New Customer", null, new HashSet<string> { "FirstName", "LastName" })
		{
			Controls.Add(_groups);
		}

		public bool IsManager { get; set; }

		public List<SubscriberGroup> GroupList
		{
			// The getter returns every listed group, ticked or not. The setter replaces the items,
			// and null just clears them.
			get { return _groups.Items.Cast<SubscriberGroup>().ToList(); }
			set
			{
				_groups.Items.Clear();
				foreach (var group in value ?? new List<SubscriberGroup>())
					_groups.Items.Add(group);
			}
		}

		public Customer CurrentCustomer => Customer;

		protected override Task<ValueOrProblems<Customer>> SaveAsync(Customer customer, CancellationToken token)
		{
			var groups = _groups.CheckedItems.Cast<SubscriberGroup>().Select(g => g.Id).ToList();
			return Client.LegacyService.QuickSignupAsync(customer, CashierCode, CustomerSignupPoints.POS, Customer.Entities.None, groups, token);
		}
	}
}
