/*
 * Collects a note title and text. When OK is pressed with a non-blank message, it builds a
 * CustomerNote stamped with the current UTC time and closes with OK.
 */
using System;
using System.Windows.Forms;
using LorlaVel.VSFramework.OrderProcessing;

namespace LorlaVel.POSConnector.Core
{
	/// <summary>
	/// Writes a customer note; OK needs a message.
	/// </summary>
	public class EditNote : SimpleDialog
	{
		readonly TextBox _title;
		readonly TextBox _message;

		public EditNote() : base("Add Note")
		{
			_title = AddRow("Title", new TextBox { Name = "titleText", Width = 300 });
			_message = AddRow("Note", new TextBox { Name = "messageText", Width = 300, Height = 120, Multiline = true, AcceptsReturn = true });
			OkButton.Click += (s, e) =>
			{
				// A blank message leaves the dialog open and Note null, without any message to the
				// user.
				if (string.IsNullOrWhiteSpace(_message.Text))
					return;
				Note = new CustomerNote { Title = _title.Text, Message = _message.Text, CreateDate = DateTime.UtcNow };
				DialogResult = DialogResult.OK;
			};
		}

		public CustomerNote Note { get; private set; }
	}
}
