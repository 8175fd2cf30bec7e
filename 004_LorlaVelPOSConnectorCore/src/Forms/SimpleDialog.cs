/*
 * Builds a fixed, centred dialog that sizes itself to a two-column table of label and control rows
 * above a right-aligned OK and Cancel bar. Subclasses add rows with AddRow and handle
 * OkButton.Click themselves, since OK has no DialogResult of its own.
 */
using System.Windows.Forms;

namespace LorlaVel.POSConnector.Core
{
	/// <summary>
	/// A fixed dialog with OK and Cancel under a content panel, for the small forms of the
	/// customer view.
	/// </summary>
	public class SimpleDialog : Form
	{
		public readonly Button OkButton = new Button { Name = "okButton", Text = "OK" };
		public readonly Button CancelButton_ = new Button { Name = "cancelButton", Text = "Cancel", DialogResult = DialogResult.Cancel };
		protected readonly TableLayoutPanel Content = new TableLayoutPanel { Dock = DockStyle.Fill, ColumnCount = 2, AutoSize = true, Padding = new Padding(8) };

		public SimpleDialog(string title)
		{
			Text = title;
			FormBorderStyle = FormBorderStyle.FixedDialog;
			StartPosition = FormStartPosition.CenterParent;
			MinimizeBox = MaximizeBox = false;
			var buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, AutoSize = true };
			buttons.Controls.Add(CancelButton_);
			buttons.Controls.Add(OkButton);
			Controls.Add(Content);
			Controls.Add(buttons);
			AcceptButton = OkButton;
			CancelButton = CancelButton_;
			AutoSize = true;
			AutoSizeMode = AutoSizeMode.GrowAndShrink;
		}

		protected T AddRow<T>(string label, T control) where T : Control
		{
			// The table has two columns and fills them in order, so each call puts the label in
			// the first column and the control in the second of a new row.
			Content.Controls.Add(new Label { Text = label, AutoSize = true, Anchor = AnchorStyles.Left });
			Content.Controls.Add(control);
			return control;
		}
	}
}
