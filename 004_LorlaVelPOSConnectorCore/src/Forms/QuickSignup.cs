using System.Threading;
using System.Threading.Tasks;
using LorlaVel.VSFramework.OrderProcessing;
using POSConnector.Core.Services;

namespace LorlaVel.POSConnector.Core
{
	/// <summary>
	/// Signs a new customer up with the fields the device profile enables for quick signup.
	/// With AutoDisplay on, the new customer is then shown in the customer view.
	/// </summary>
	public class QuickSignup : CustomerFieldsForm
	{
		public QuickSignup(ILoyaltyClient client)
			: base(client, "Quick Signup", client.DeviceSettings?.QuickSignupEnabledFields, client.DeviceSettings?.QuickSignupRequiredFields)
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
			return Client.LegacyService.QuickSignupAsync(customer, CashierCode, CustomerSignupPoints.POS, Customer.Entities.None, new int[0], token);
		}
	}
}
