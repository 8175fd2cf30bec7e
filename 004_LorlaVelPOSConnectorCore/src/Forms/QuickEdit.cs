using System.Threading;
using System.Threading.Tasks;
using LorlaVel.VSFramework.OrderProcessing;
using POSConnector.Core.Services;

namespace LorlaVel.POSConnector.Core
{
	/// <summary>
	/// Edits the loaded customer with the fields the device profile enables for quick edit.
	/// With AutoDisplay on, the customer is then shown in the customer view.
	/// </summary>
	public class QuickEdit : CustomerFieldsForm
	{
		public QuickEdit(ILoyaltyClient client)
			: base(client, "Quick Edit", client.DeviceSettings?.QuickEditEnabledFields, client.DeviceSettings?.QuickEditRequiredFields)
		{
			FormClosed += (s, e) =>
			{
				if (AutoDisplay && DialogResult == System.Windows.Forms.DialogResult.OK && Customer != null)
					using (var view = new CustomerView(Client) { AccountNumber = Customer.AccountNumber, CashierCode = CashierCode })
						view.ShowDialog(Owner);
			};
		}

		public bool AutoDisplay { get; set; } = true;

		protected override Task<ValueOrProblems<Customer>> SaveAsync(Customer customer, CancellationToken token)
		{
			return Client.LegacyService.SaveCustomerAsync(customer, false, true, 0, token);
		}
	}
}
