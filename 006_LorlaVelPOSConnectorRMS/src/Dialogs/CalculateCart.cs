/*
 * Runs a supplied async cart calculation while a modal wait dialog is shown, and closes the dialog
 * when the calculation ends. The Load handler starts the calculation with the form's own
 * cancellation token and maps the outcome to a DialogResult. Cancel and Bypass both cancel that
 * same token, and only the flag set by Bypass turns the result into Abort. A timer armed from the
 * device settings reveals the Bypass button after a delay, except on shipping orders.
 */
using System;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using lorlaVel.Connectors.LoyaltyEngine;
using lorlaVel.Utilities;
using LorlaVel.POSConnector.Core;
using LorlaVel.VSFramework.Logging;

namespace LorlaVel.POSConnector.RMS.Dialogs
{
  /// <summary>
  /// Wait dialog around a cart calculation. It closes itself: OK with CalculatedCart set, Cancel
  /// when the cashier cancels or the calculation fails (ErrorInfo then holds the error), Abort
  /// when the cashier bypasses the engine.
  /// </summary>
  public class CalculateCart : Form
  {
    private readonly ILoyaltyClient _client;
    private readonly Func<CancellationToken?, Task<CalculatedCart>> _calculationAsync;
    private readonly bool _shippingOrder;
    private readonly CancellationTokenSource _cancelSource = new CancellationTokenSource();
    /// <summary>
    /// Set only by the Bypass button; read when the calculation ends in cancellation to choose
    /// Abort over Cancel.
    /// </summary>
    private bool _bypassClicked;

    private System.ComponentModel.IContainer components;
    internal ProgressBar pgCalculate;
    internal Label lblProgress;
    internal Button cancelButton;
    internal Button bypassButton;
    private System.Windows.Forms.Timer bypassTimer;

    public CalculateCart(ILoyaltyClient client, Func<CancellationToken?, Task<CalculatedCart>> calculationAsync, bool shippingOrder = false)
    {
      Guard.NotNull(client, nameof(client));
      Guard.NotNull(calculationAsync, nameof(calculationAsync));
      _client = client;
      _calculationAsync = calculationAsync;
      _shippingOrder = shippingOrder;

      InitializeComponent();
    }

    public CalculatedCart CalculatedCart { get; private set; }
    public Exception ErrorInfo { get; private set; }

    private async void CalculateCart_Load(object sender, EventArgs e)
    {
      // Zero or less leaves the timer off, so the Bypass button never appears; 15 gives a 15000 ms
      // interval.
      var secondsBypass = _client.DeviceSettings.DelayBypassCalculationInSeconds;
      if (secondsBypass > 0)
      {
        bypassTimer.Interval = secondsBypass * 1000;
        bypassTimer.Enabled = true;
      }

      try
      {
        // ConfigureAwait(true) resumes on the UI thread, which the following DialogResult and
        // Close calls need.
        CalculatedCart = await _calculationAsync(_cancelSource.Token).ConfigureAwait(true);
        DialogResult = DialogResult.OK;
      }
      catch (OperationCanceledException ex)
      {
        // Cancellation is only logged and not stored in ErrorInfo, so on Cancel a null ErrorInfo
        // means the cashier cancelled rather than a failure.
        Logger.LogErrorEx(ex, "CalculateCart.CalculateCartAsync");
        DialogResult = _bypassClicked ? DialogResult.Abort : DialogResult.Cancel;
      }
      catch (Exception ex)
      {
        // Any other failure leaves CalculatedCart null and hands the exception to the caller.
        ErrorInfo = ex;
        DialogResult = DialogResult.Cancel;
      }
      Close();
    }

    private void CancelButton_Click(object sender, EventArgs e)
    {
      // The dialog stays open until the calculation sees the cancellation and closes it.
      DialogResult = DialogResult.None;
      _cancelSource.Cancel();
    }

    private void BypassButton_Click(object sender, EventArgs e)
    {
      DialogResult = DialogResult.None;
      // The flag is set before cancelling so that the catch in the Load handler sees it when it
      // picks the result.
      _bypassClicked = true;
      _cancelSource.Cancel();
    }

    private void bypassTimer_Tick(object sender, EventArgs e)
    {
      // The label changes only when failover is supported and the client is still on its primary
      // engine.
      if (_client.SupportFailover && _client.PrimaryEngine)
        bypassButton.Text = "Use Local";
      // One-shot: the timer turns itself off on its first tick.
      bypassTimer.Enabled = false;
      // Shipping orders never get the button, although the timer still fires for them.
      if (!_shippingOrder)
        bypassButton.Visible = true;
    }

    protected override void Dispose(bool disposing)
    {
      if (disposing)
      {
        components?.Dispose();
        // The token source belongs to the form and is released together with the designer
        // components.
        _cancelSource.Dispose();
      }
      base.Dispose(disposing);
    }

    private void InitializeComponent()
    {
      this.components = new System.ComponentModel.Container();
      this.pgCalculate = new System.Windows.Forms.ProgressBar();
      this.lblProgress = new System.Windows.Forms.Label();
      this.cancelButton = new System.Windows.Forms.Button();
      this.bypassButton = new System.Windows.Forms.Button();
      this.bypassTimer = new System.Windows.Forms.Timer(this.components);
      this.SuspendLayout();
      // 
      // pgCalculate
      // 
      this.pgCalculate.Location = new System.Drawing.Point(27, 62);
      this.pgCalculate.Name = "pgCalculate";
      this.pgCalculate.Size = new System.Drawing.Size(273, 25);
      this.pgCalculate.Style = System.Windows.Forms.ProgressBarStyle.Marquee;
      this.pgCalculate.TabIndex = 3;
      // 
      // lblProgress
      // 
      this.lblProgress.Location = new System.Drawing.Point(24, 24);
      this.lblProgress.Name = "lblProgress";
      this.lblProgress.Size = new System.Drawing.Size(297, 20);
      this.lblProgress.TabIndex = 1;
      this.lblProgress.Text = "Calculating the cart...";
      // 
      // cancelButton
      // 
      this.cancelButton.Location = new System.Drawing.Point(193, 104);
      this.cancelButton.Name = "cancelButton";
      this.cancelButton.Size = new System.Drawing.Size(107, 38);
      this.cancelButton.TabIndex = 2;
      this.cancelButton.Text = "&Cancel";
      this.cancelButton.Click += new System.EventHandler(this.CancelButton_Click);
      // 
      // bypassButton
      // 
      this.bypassButton.Location = new System.Drawing.Point(80, 104);
      this.bypassButton.Name = "bypassButton";
      this.bypassButton.Size = new System.Drawing.Size(107, 38);
      this.bypassButton.TabIndex = 4;
      this.bypassButton.Text = "&Bypass";
      this.bypassButton.Visible = false;
      this.bypassButton.Click += new System.EventHandler(this.BypassButton_Click);
      // 
      // bypassTimer
      // 
      this.bypassTimer.Interval = 1000;
      this.bypassTimer.Tick += new System.EventHandler(this.bypassTimer_Tick);
      // 
      // CalculateCart
      // 
      this.ClientSize = new System.Drawing.Size(319, 162);
      this.ControlBox = false;
      this.Controls.Add(this.bypassButton);
      this.Controls.Add(this.pgCalculate);
      this.Controls.Add(this.cancelButton);
      this.Controls.Add(this.lblProgress);
      this.Font = new System.Drawing.Font("Tahoma", 9F);
      this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
      this.MaximizeBox = false;
      this.MinimizeBox = false;
      this.Name = "CalculateCart";
      this.ShowIcon = false;
      this.ShowInTaskbar = false;
      this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
      this.Text = "lorlaVel Calculate Cart";
      this.Load += new System.EventHandler(this.CalculateCart_Load);
      this.ResumeLayout(false);
    }
  }
}
