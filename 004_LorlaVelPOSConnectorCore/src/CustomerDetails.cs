/*
 * Shows the current cart's customer in an embedded browser page. The constructor blocks on the
 * service to fetch the session key and the cart. When the cart exists, it also loads the cart's
 * customer and makes it the client's current customer. Load builds the page address from these
 * values plus CashierCode and IsManager, which must be set before the form is shown, and the form
 * closes itself when the loaded page unloads.
 */
using System;
using System.Windows.Forms;
using lorlaVel;
using lorlaVel.Utilities;
using LorlaVel.VSFramework;

namespace LorlaVel.POSConnector.Core
{
	public partial class CustomerDetails : Form
	{
		private Guid _cartUid;
		private string _loginDomain;
		private readonly ILoyaltyClient _client;

		public CustomerDetails(ILoyaltyClient client)
		{
			_client = client;
			_loginDomain = ConnectorSettings.Current.LoginDomain;
			_cartUid = client.CurrentCartUid;
			// A missing session gives a null key, which goes into the address as an empty value.
			SessionKey = AsyncHelper.RunSync(() => _client.LoyaltyService.SystemResource.GetSessionAsync())?.Key;

			var cart = AsyncHelper.RunSync(() => _client.LoyaltyService.CartResource.GetAsync(_cartUid));
			if (cart != null)
			{
				Customer = AsyncHelper.RunSync(() => client.LoyaltyService.CartResource.GetCustomerAsync(_cartUid));
				_client.SetCurrentCustomer(Customer);
			}

			InitializeComponent();
		}

		public lorlaVel.Connectors.LoyaltyEngine.Customer Customer { get; set; }
		public string CashierCode { get; set; }
		public string SessionKey { get; set; }
		public bool IsManager { get; set; }

		private void CustomerDetails_Load(object sender, System.EventArgs e)
		{
			if(string.IsNullOrEmpty(_client.ServiceUrls.POSSnippetsUrl))
				throw new lorlaVelException("Client not assigned to a POS Snippets cluster.");
			var createAccountWindow =$"{_client.ServiceUrls.POSSnippetsUrl}/{"POS/ViewCustomer"}?"
			                         + $"SessionKey={SessionKey}&"
			                         + $"CartUID={_cartUid}&"
			                         + $"LoginDomain={_loginDomain}&"
			                         + $"CashierCode={CashierCode}&"
			                         + $"IsManager={(IsManager ? "Yes" : "No")}";

			WindowState = FormWindowState.Maximized;
			webBrowser1.Navigate(createAccountWindow);
		}

		private void Window_Unload(object sender, HtmlElementEventArgs e)
		{
			Close();
		}

		private void webBrowser1_DocumentCompleted(object sender, WebBrowserDocumentCompletedEventArgs e)
		{
			// Hooks each loaded page so that its unload, such as the page closing, closes this
			// form.
			webBrowser1.Document.Window.Unload += Window_Unload;
		}
	}
}
