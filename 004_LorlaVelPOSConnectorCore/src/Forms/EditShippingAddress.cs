/*
 * Edits a ShippingAddress in place through text boxes named after its string properties, plus
 * State and Country combo boxes. On Load the combos are filled with codes from StateList and
 * CountryList, and each box is filled from ShippingAddress by reflection, so ShippingAddress must
 * be set before showing. OK copies the boxes and the combo text back into the same object.
 */
using System.Linq;
using System.Windows.Forms;
using LorlaVel.VSFramework.OrderProcessing;
using Reference = LorlaVel.VSFramework.ReferenceEntityMgmt;

namespace LorlaVel.POSConnector.Core
{
	/// <summary>
	/// Edits a shipping address; the country and state lists come from the reference service.
	/// OK writes the fields back into <see cref="ShippingAddress"/>; the caller saves it.
	/// </summary>
	public class EditShippingAddress : SimpleDialog
	{
		/// <summary>
		/// Each name must be a string property of ShippingAddress. State and Country are left out
		/// because the combo boxes handle them.
		/// </summary>
		static readonly string[] Fields = { "Title", "FirstName", "LastName", "Company", "Address1", "Address2", "City", "ZipCode", "EmailAddress", "Phone1" };
		readonly ComboBox _state;
		readonly ComboBox _country;

		public EditShippingAddress() : base("Shipping Address")
		{
			foreach (var field in Fields)
				AddRow(field, new TextBox { Name = field + "Text", Width = 250 });
			_state = AddRow("State", new ComboBox { Name = "stateCombo", Width = 250 });
			_country = AddRow("Country", new ComboBox { Name = "countryCombo", Width = 250 });
			Load += (s, e) =>
			{
				_state.Items.AddRange((StateList ?? new Reference.State[0]).Select(x => (object)x.Code).ToArray());
				_country.Items.AddRange((CountryList ?? new Reference.Country[0]).Select(x => (object)x.Code).ToArray());
				foreach (var field in Fields)
					Content.Controls[field + "Text"].Text = (string)typeof(ShippingAddress).GetProperty(field).GetValue(ShippingAddress) ?? "";
				// Setting Text rather than SelectedItem keeps a code even when it is not in the
				// lists.
				_state.Text = ShippingAddress.State;
				_country.Text = ShippingAddress.Country;
			};
			OkButton.Click += (s, e) =>
			{
				foreach (var field in Fields)
					typeof(ShippingAddress).GetProperty(field).SetValue(ShippingAddress, Content.Controls[field + "Text"].Text);
				ShippingAddress.State = _state.Text;
				ShippingAddress.Country = _country.Text;
				DialogResult = DialogResult.OK;
			};
		}

		public Customer Customer { get; set; }
		public ShippingAddress ShippingAddress { get; set; }
		public Reference.Country[] CountryList { get; set; }
		public Reference.State[] StateList { get; set; }
	}
}
