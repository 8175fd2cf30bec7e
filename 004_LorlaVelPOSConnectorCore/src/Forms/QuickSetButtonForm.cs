/*
 * Edits a button caption and an account number held in two text boxes; the properties read and
 * write the boxes directly.
 */
using System.Windows.Forms;

namespace LorlaVel.POSConnector.Core
{
	/// <summary>
	/// Edits the caption and account number of a QuickSet button.
	/// </summary>
	public class QuickSetButtonForm : SimpleDialog
	{
		readonly TextBox _buttonText;
		readonly TextBox _accountNumber;

		public QuickSetButtonForm() : base("QuickSet Button")
		{
			_buttonText = AddRow("Button text", new TextBox { Name = "buttonText", Width = 200 });
			_accountNumber = AddRow("Account number", new TextBox { Name = "accountNumberText", Width = 200 });
			OkButton.Click += (s, e) =>
			{
				// With either box blank or whitespace, DialogResult stays unset, so OK leaves the
				// dialog open.
				if (!string.IsNullOrWhiteSpace(_buttonText.Text) && !string.IsNullOrWhiteSpace(_accountNumber.Text))
					DialogResult = DialogResult.OK;
			};
		}

		public string ButtonText
		{
			get { return _buttonText.Text; }
			set { _buttonText.Text = value; }
		}

		public string AccountNumber
		{
			get { return _accountNumber.Text; }
			set { _accountNumber.Text = value; }
		}
	}
}
