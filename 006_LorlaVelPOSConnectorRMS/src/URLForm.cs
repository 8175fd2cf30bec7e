using System;
using System.Net;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using lorlaVel;
using lorlaVel.Connectors;
using lorlaVel.Connectors.LoyaltyEngine;
using lorlaVel.Utilities;
using LorlaVel.POSConnector.Core;

namespace LorlaVel.POSConnector.RMS
{
  /// <summary>
  /// Shows a POS snippet page of the loyalty service for the current cart. The page works on the
  /// service's cart; when the page (or the cashier) closes the window, the form reads that cart
  /// and its customer back. Given a calculation, CalculatedCart is the cart calculated again from
  /// the RMS transaction and the result is OK when there is one; without one, CalculatedCart is
  /// the cart as the page left it and the result stays Cancel.
  /// </summary>
  public class URLForm : Form
  {
    private readonly ILoyaltyClient _client;
    private readonly string _route;
    private readonly Func<CancellationToken?, Task<CalculatedCart>> _calculateCartAsync;
    private readonly Guid _cartUid;
    private readonly string _loginDomain;
    private WebBrowser webBrowser1;

    public static URLForm Factory(ILoyaltyClient client, string route, Func<CancellationToken?, Task<CalculatedCart>> calculateCartAsync = null)
    {
      return new URLForm(client, route, calculateCartAsync);
    }

    private URLForm(ILoyaltyClient client, string route, Func<CancellationToken?, Task<CalculatedCart>> calculateCartAsync)
    {
      Guard.NotNull(client, nameof(client));
      _client = client;
      _route = route;
      _calculateCartAsync = calculateCartAsync;
      _cartUid = client.CurrentCartUid;
      _loginDomain = ConnectorSettings.Current.LoginDomain;

      InitializeComponent();
    }

    public string CashierCode { get; set; }
    public bool IsManager { get; set; }
    public string SessionKey { get; private set; }
    public string Url { get; private set; }
    public CalculatedCart CalculatedCart { get; private set; }

    private void URLForm_Load(object sender, EventArgs e)
    {
      if (string.IsNullOrEmpty(_client.ServiceUrls.POSSnippetsUrl))
        throw new lorlaVelException("Client not assigned to a POS Snippets cluster.");

      SessionKey = AsyncHelper.RunSync(() => _client.LoyaltyService.SystemResource.GetSessionAsync())?.Key;
      Url = $"{_client.ServiceUrls.POSSnippetsUrl}/{_route}?"
            + $"SessionKey={SessionKey}&"
            + $"CartUID={_cartUid}&"
            + $"LoginDomain={_loginDomain}&"
            + $"CashierCode={CashierCode}&"
            + $"IsManager={(IsManager ? "Yes" : "No")}";

      WindowState = FormWindowState.Maximized;
      webBrowser1.Navigate(Url);
    }

    private void webBrowser1_DocumentCompleted(object sender, WebBrowserDocumentCompletedEventArgs e)
    {
      // Leaving the page closes the form, which is how the page ends the dialog.
      webBrowser1.Document.Window.Unload += (s, a) => Close();
    }

    private void URLForm_FormClosing(object sender, FormClosingEventArgs e)
    {
      CalculatedCart pageCart = null;
      try
      {
        pageCart = AsyncHelper.RunSync(() => _client.LoyaltyService.CartResource.GetAsync(_cartUid));
      }
      catch (RestException ex) when (ex.StatusCode == HttpStatusCode.NotFound)
      {
        // The page left no cart behind.
      }

      var customer = pageCart?.Cart?.Customer;
      if (customer != null && customer.Uid != Guid.Empty)
        _client.SetCurrentCustomer(customer);

      if (_calculateCartAsync == null)
      {
        CalculatedCart = pageCart;
        return;
      }

      CalculatedCart = AsyncHelper.RunSync(() => _calculateCartAsync(null));
      DialogResult = CalculatedCart != null ? DialogResult.OK : DialogResult.Cancel;
    }

    private void InitializeComponent()
    {
      this.webBrowser1 = new System.Windows.Forms.WebBrowser();
      this.SuspendLayout();
      // 
      // webBrowser1
      // 
      this.webBrowser1.Dock = System.Windows.Forms.DockStyle.Fill;
      this.webBrowser1.Location = new System.Drawing.Point(0, 0);
      this.webBrowser1.MinimumSize = new System.Drawing.Size(20, 20);
      this.webBrowser1.Name = "webBrowser1";
      this.webBrowser1.Size = new System.Drawing.Size(1219, 787);
      this.webBrowser1.TabIndex = 0;
      this.webBrowser1.DocumentCompleted += new System.Windows.Forms.WebBrowserDocumentCompletedEventHandler(this.webBrowser1_DocumentCompleted);
      // 
      // URLForm
      // 
      this.ClientSize = new System.Drawing.Size(1219, 787);
      this.Controls.Add(this.webBrowser1);
      this.Name = "URLForm";
      this.ShowIcon = false;
      this.ShowInTaskbar = false;
      this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
      this.Text = "lorlaVel POS Connector";
      this.Load += new System.EventHandler(this.URLForm_Load);
      this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.URLForm_FormClosing);
      this.ResumeLayout(false);
    }
  }
}
