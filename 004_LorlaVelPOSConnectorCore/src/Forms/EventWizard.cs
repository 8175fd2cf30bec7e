/*
 * Lists the events from the legacy service once the form loads, and saves an EventMembership for
 * the chosen event and Customer. Customer must be set before OK because its Id goes into the
 * membership. If the service reports problems, only the first message is shown and the dialog
 * stays open.
 */
using System;
using System.Threading;
using System.Windows.Forms;
using LorlaVel.VSFramework.OrderProcessing;

namespace LorlaVel.POSConnector.Core
{
	/// <summary>
	/// Records the customer's RSVP for an event.
	/// </summary>
	public class EventWizard : SimpleDialog
	{
		readonly ILoyaltyClient _client;
		readonly ComboBox _events;

		public EventWizard(ILoyaltyClient client) : base("RSVP")
		{
			_client = client;
			_events = AddRow("Event", new ComboBox { Name = "eventCombo", Width = 250, DropDownStyle = ComboBoxStyle.DropDownList, DisplayMember = "Name" });
			Load += async (s, e) =>
			{
				// ConfigureAwait(true) resumes on the UI thread, which adding items to the combo
				// box needs.
				foreach (var evt in await _client.LegacyService.GetAllEventsAsync(Event.Entities.None, CancellationToken.None).ConfigureAwait(true))
					_events.Items.Add(evt);
			};
			OkButton.Click += OkButton_Click;
		}

		public Customer Customer { get; set; }

		async void OkButton_Click(object sender, EventArgs e)
		{
			// With nothing selected, OK does nothing; this includes the time while the list is
			// still loading.
			if (!(_events.SelectedItem is Event evt))
				return;
			// Created uses local time, unlike the UTC stamps in the note and alert forms.
			var membership = new EventMembership { CustomerId = Customer.Id, EventId = evt.Id, Event = evt, Created = DateTime.Now };
			var result = await _client.LegacyService.SaveEventMembershipAsync(membership, false, true, CancellationToken.None).ConfigureAwait(true);
			if (result.Problems != null && result.Problems.Count > 0)
			{
				MessageBox.Show(this, result.Problems[0].Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				return;
			}
			DialogResult = DialogResult.OK;
		}
	}
}
