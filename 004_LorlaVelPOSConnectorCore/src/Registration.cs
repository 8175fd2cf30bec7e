/*
 * Splash form that drives client registration. Register returns true at once when the client is
 * already online and false when it is disabled; otherwise it shows this form modally, then reports
 * EnabledAndOnline. Once shown, the form awaits the client's registration, sending each status
 * message to the status label, and then closes itself.
 */
using System;
using System.Diagnostics.CodeAnalysis;
using System.Threading.Tasks;
using System.Windows.Forms;
using lorlaVel.Utilities;

namespace LorlaVel.POSConnector.Core
{
	public partial class Registration : Form
	{
		readonly ILoyaltyClient _client;

		[SuppressMessage("Reliability", "CA2007:Consider calling ConfigureAwait on the awaited task", Justification = "We want the full context to return")]
		public static bool Register(ILoyaltyClient client, IWin32Window window = null)
		{
			if (client.EnabledAndOnline) 
				return true;

			if (!client.Enabled) 
				return false;

			using(var frm = new Registration(client))
			{
				frm.ShowDialog(window);
			}

			return client.EnabledAndOnline;
		}

		public Registration(ILoyaltyClient client)
		{
			Guard.NotNull(client, nameof(client));

			_client = client;
			InitializeComponent();
		}

		private async void Registration_Shown(object sender, EventArgs e)
		{
			// Resumes on the UI thread, so the label updates and Close run there.
			await RegisterAsync().ConfigureAwait(true);
		}

		private async Task RegisterAsync()
		{
			await _client.RegisterAsync(this, status: UpdateStatus).ConfigureAwait(true);
			Close();
		}

		private void Registration_Load(object sender, EventArgs e)
		{
			versionLabel.Text = ConnectorSettings.Current.VersionInfo;
		}

		void UpdateStatus(string statusMsg)
		{
			statusLabel.Text = statusMsg;
		}
	}
}
