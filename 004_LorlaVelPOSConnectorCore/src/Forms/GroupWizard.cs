/*
 * Does for subscriber groups what the event dialog does for events. Load fills the list from the
 * client's GetGroupListAsync. OK saves a SubscriberGroupMembership for the chosen group and the Id
 * of Customer, which must be set first. If the service reports any problems, only the first
 * message is shown and the dialog stays open.
 */
using System;
using System.Threading;
using System.Windows.Forms;
using LorlaVel.VSFramework.OrderProcessing;

namespace LorlaVel.POSConnector.Core
{
	/// <summary>
	/// Adds the customer to one of the groups open for signup at this store.
	/// </summary>
	public class GroupWizard : SimpleDialog
	{
		readonly ILoyaltyClient _client;
		readonly ComboBox _groups;

		public GroupWizard(ILoyaltyClient client) : base("Join Group")
		{
			_client = client;
			_groups = AddRow("Group", new ComboBox { Name = "groupCombo", Width = 250, DropDownStyle = ComboBoxStyle.DropDownList, DisplayMember = "Name" });
			Load += async (s, e) =>
			{
				foreach (var group in await _client.GetGroupListAsync().ConfigureAwait(true))
					_groups.Items.Add(group);
			};
			OkButton.Click += OkButton_Click;
		}

		public Customer Customer { get; set; }
		public string CashierCode { get; set; }

		async void OkButton_Click(object sender, EventArgs e)
		{
			// OK is ignored until a group is selected, including while the list is still loading.
			if (!(_groups.SelectedItem is SubscriberGroup group))
				return;
			// The membership carries both the group's Id and the group object itself; Created is
			// local time.
			var membership = new SubscriberGroupMembership { CustomerId = Customer.Id, SubscriberGroupId = group.Id, SubscriberGroup = group, Created = DateTime.Now };
			var result = await _client.LegacyService.SaveGroupMembershipAsync(membership, false, true, CancellationToken.None).ConfigureAwait(true);
			if (result.Problems != null && result.Problems.Count > 0)
			{
				MessageBox.Show(this, result.Problems[0].Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				return;
			}
			DialogResult = DialogResult.OK;
		}
	}
}
