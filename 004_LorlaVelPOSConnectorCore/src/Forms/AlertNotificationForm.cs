/*
 * Shows a single alert notification and lets the cashier acknowledge it. The labels are filled
 * from AlertTitle and AlertMessage on Load, so those and NotificationId must be set before the
 * form is shown. Acknowledge sends NotificationId, the Windows user name and the current UTC time
 * to the legacy service, and the form closes with OK only after that call returns.
 */
using System;
using System.Threading;
using System.Windows.Forms;
using lorlaVel.Utilities;

namespace LorlaVel.POSConnector.Core
{
	/// <summary>
	/// Shows one customer alert; OK acknowledges it with the service so it is not shown again.
	/// </summary>
	public class AlertNotificationForm : SimpleDialog
	{
		readonly ILoyaltyClient _client;
		readonly Label _title;
		readonly Label _message;

		public AlertNotificationForm(ILoyaltyClient client) : base("lorlaVel - Alert Notification")
		{
			Guard.NotNull(client, nameof(client));
			_client = client;
			_title = AddRow("", new Label { Name = "titleLabel", AutoSize = true });
			_message = AddRow("", new Label { Name = "messageLabel", AutoSize = true, MaximumSize = new System.Drawing.Size(400, 0) });
			OkButton.Text = "Acknowledge";
			CancelButton_.Text = "Close";
			OkButton.Click += OkButton_Click;
			// The labels are copied once, when the form loads, so later changes to the properties
			// do not show.
			Load += (s, e) =>
			{
				_title.Text = AlertTitle;
				_message.Text = AlertMessage;
			};
		}

		public int NotificationId { get; set; }
		public string AlertTitle { get; set; }
		public string AlertMessage { get; set; }

		async void OkButton_Click(object sender, EventArgs e)
		{
			try
			{
				await _client.LegacyService.AcknowledgeAlertNotificationAsync(NotificationId, Environment.UserName, DateTime.UtcNow, CancellationToken.None).ConfigureAwait(true);
				DialogResult = DialogResult.OK;
			}
			catch (Exception ex)
			{
				// On failure DialogResult is left unset, so the dialog stays open and the cashier
				// can try again or close it.
				MessageBox.Show(this, "The alert could not be acknowledged. " + ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
			}
		}
	}
}
