/*
 * Records a pickup for the order set on the dialog. OK collects the ids of its pickup packages not
 * yet marked picked up and sends them to the legacy service with the comment, the current time and
 * the store's default pickup location. Store and Order must be set before OK is pressed.
 */
using System;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using LorlaVel.VSFramework.OrderProcessing;

namespace LorlaVel.POSConnector.Core
{
	/// <summary>
	/// Confirms the pickup of an order's pickup packages not yet picked up, at the store's default
	/// pickup location.
	/// </summary>
	public class PickupConfirm : SimpleDialog
	{
		readonly ILoyaltyClient _client;
		readonly Label _order;
		readonly TextBox _comment;

		public PickupConfirm(ILoyaltyClient client) : base("Confirm Pickup")
		{
			_client = client;
			_order = AddRow("Order", new Label { Name = "orderLabel", AutoSize = true });
			_comment = AddRow("Comment", new TextBox { Name = "commentText", Width = 300 });
			OkButton.Click += OkButton_Click;
			Load += (s, e) => _order.Text = Order == null ? "" : $"{Order.Id} {Order.Title}";
		}

		public Store Store { get; set; }
		public Order Order { get; set; }

		async void OkButton_Click(object sender, EventArgs e)
		{
			// A null package list counts as empty, and a package whose PickedUp is null counts as
			// not picked up.
			var packages = (Order.Packages ?? Enumerable.Empty<OrderPackage>())
				.Where(p => p.Type == OrderPackage.PackageType.Pickup && !(p.PickedUp ?? false))
				.Select(p => p.Id).ToList();
			try
			{
				await _client.LegacyService.PickupPackageAsync(Order.Id, packages, DateTime.Now, _comment.Text, Store.DefaultPickupLocationId, CancellationToken.None).ConfigureAwait(true);
				DialogResult = DialogResult.OK;
			}
			catch (Exception ex)
			{
				MessageBox.Show(this, "The pickup could not be recorded. " + ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}
	}
}
