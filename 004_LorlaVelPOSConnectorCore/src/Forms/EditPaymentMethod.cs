using System.Windows.Forms;
using LorlaVel.VSFramework.OrderProcessing;

namespace LorlaVel.POSConnector.Core
{
	/// <summary>
	/// Edits a credit card payment method of a customer; OK writes the boxes back into
	/// <see cref="PaymentMethod"/>, which the club membership then carries.
	/// </summary>
	public class EditPaymentMethod : SimpleDialog
	{
		static readonly string[] Fields = { "CreditCardName", "CreditCardMask", "CreditCardType", "CreditCardExpiration", "BillingAddress1", "BillingAddress2", "BillingCity", "BillingState", "BillingZipCode" };

		public EditPaymentMethod() : base("Payment Method")
		{
			foreach (var field in Fields)
				AddRow(field, new TextBox { Name = field + "Text", Width = 250 });
			Load += (s, e) =>
			{
				foreach (var field in Fields)
					Content.Controls[field + "Text"].Text = (string)typeof(PaymentMethod).GetProperty(field).GetValue(PaymentMethod) ?? "";
			};
			OkButton.Click += (s, e) =>
			{
				foreach (var field in Fields)
					typeof(PaymentMethod).GetProperty(field).SetValue(PaymentMethod, Content.Controls[field + "Text"].Text);
				PaymentMethod.CustomerId = Customer?.Id ?? PaymentMethod.CustomerId;
				DialogResult = DialogResult.OK;
			};
		}

		public PaymentMethod PaymentMethod { get; set; }
		public Customer Customer { get; set; }
		public OrderProcessingWse OrderSvc { get; set; }
	}
}
