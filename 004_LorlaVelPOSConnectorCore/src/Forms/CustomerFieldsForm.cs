/*
 * Builds a customer entry dialog from a fixed list of property names and leaves saving to a
 * subclass. The constructor lays out one label and text box per enabled field. On Load, reflection
 * copies the matching Customer properties into the boxes. OK checks the required boxes, copies
 * every box back by reflection and awaits SaveAsync; the dialog stays open on problems or
 * exceptions. Subclasses supply only SaveAsync and can read Client and CashierCode.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using LorlaVel.VSFramework.OrderProcessing;
using lorlaVel.Utilities;
using POSConnector.Core.Services;

namespace LorlaVel.POSConnector.Core
{
	/// <summary>
	/// A customer's fields as text boxes (named after the field with "Text" appended), with OK
	/// and Cancel. OK copies the boxes into <see cref="Customer"/>, checks the required fields and
	/// saves through the legacy service; the dialog stays open while the service reports problems.
	/// </summary>
	public abstract class CustomerFieldsForm : Form
	{
		/// <summary>
		/// Each name must be a string property of Customer, because reflection reads and writes it
		/// by this name and casts it to string. The order here is also the layout order.
		/// </summary>
		protected static readonly string[] AllFields = { "FirstName", "LastName", "CompanyName", "EmailAddress", "Phone1", "Address1", "Address2", "City", "State", "ZipCode", "Country" };

		protected readonly ILoyaltyClient Client;
		readonly Dictionary<string, TextBox> _boxes = new Dictionary<string, TextBox>();
		readonly ISet<string> _required;
		Customer _customer;

		public readonly Button OkButton = new Button { Name = "okButton", Text = "OK" };
		public readonly Button CancelButton_ = new Button { Name = "cancelButton", Text = "Cancel", DialogResult = DialogResult.Cancel };

		protected CustomerFieldsForm(ILoyaltyClient client, string title, IEnumerable<string> enabledFields, ISet<string> requiredFields)
		{
			Guard.NotNull(client, nameof(client));
			Client = client;
			_required = requiredFields ?? new HashSet<string>();
			// A null or empty enabledFields shows all fields. Otherwise the AllFields order is
			// kept and unknown names are dropped, so {"City", "FirstName"} shows FirstName and
			// then City.
			var fields = enabledFields != null && enabledFields.Any() ? AllFields.Where(enabledFields.Contains).ToArray() : AllFields;

			Text = title;
			FormBorderStyle = FormBorderStyle.FixedDialog;
			StartPosition = FormStartPosition.CenterParent;
			MinimizeBox = MaximizeBox = false;
			var table = new TableLayoutPanel { Dock = DockStyle.Fill, ColumnCount = 2, AutoSize = true, Padding = new Padding(8) };
			foreach (var field in fields)
			{
				var box = new TextBox { Name = field + "Text", Width = 220 };
				_boxes[field] = box;
				// With two columns the panel fills each row as label then box. Required fields get
				// " *" after the name.
				table.Controls.Add(new Label { Text = field + (_required.Contains(field) ? " *" : ""), AutoSize = true, Anchor = AnchorStyles.Left });
				table.Controls.Add(box);
			}
			var buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, AutoSize = true };
			buttons.Controls.Add(CancelButton_);
			buttons.Controls.Add(OkButton);
			Controls.Add(table);
			Controls.Add(buttons);
			AcceptButton = OkButton;
			CancelButton = CancelButton_;
			AutoSize = true;
			AutoSizeMode = AutoSizeMode.GrowAndShrink;
			OkButton.Click += OkButton_Click;
			Load += (s, e) => ShowCustomer();
		}

		public string CashierCode { get; set; }

		public Customer Customer
		{
			get { return _customer; }
			set { _customer = value; }
		}

		protected abstract Task<ValueOrProblems<Customer>> SaveAsync(Customer customer, CancellationToken token);

		void ShowCustomer()
		{
			// With no Customer set, the boxes stay empty and OK builds a new Customer.
			if (_customer == null)
				return;
			foreach (var pair in _boxes)
				pair.Value.Text = (string)typeof(Customer).GetProperty(pair.Key).GetValue(_customer) ?? "";
		}

		async void OkButton_Click(object sender, EventArgs e)
		{
			// Only fields that have a box are checked, so a required name that is not enabled is
			// never reported.
			var missing = _boxes.Where(b => _required.Contains(b.Key) && string.IsNullOrWhiteSpace(b.Value.Text)).Select(b => b.Key).ToList();
			if (missing.Count > 0)
			{
				MessageBox.Show(this, "Please fill in: " + string.Join(", ", missing), Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				return;
			}

			// The boxes are written into the existing Customer object, blanks as empty strings, so
			// the caller's instance changes even if the save then fails.
			var customer = _customer ?? new Customer();
			foreach (var pair in _boxes)
				typeof(Customer).GetProperty(pair.Key).SetValue(customer, pair.Value.Text);

			// This keeps a second click from starting another save while the first is awaited. The
			// finally block turns OK back on whichever way the save ends.
			OkButton.Enabled = false;
			try
			{
				var result = await SaveAsync(customer, CancellationToken.None).ConfigureAwait(true);
				if (result.Problems != null && result.Problems.Count > 0)
				{
					MessageBox.Show(this, string.Join(Environment.NewLine, result.Problems.Select(p => p.Message)), Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
					return;
				}
				// From here Customer holds the object the service returned, not the one that was
				// edited.
				_customer = result.Value;
				DialogResult = DialogResult.OK;
			}
			catch (Exception ex)
			{
				MessageBox.Show(this, "The customer could not be saved. " + ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
			finally
			{
				OkButton.Enabled = true;
			}
		}
	}
}
