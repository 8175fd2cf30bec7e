/*
 * Shows a modal "approving" dialog while the loyalty client approves a cart in the background,
 * then closes with OK and the resulting CartApproval, or with Cancel on failure or cancellation.
 * The Load handler reads two delays from the client's device settings: one keeps the form hidden
 * at first, the other reveals a bypass button later. Both buttons cancel the same token that the
 * approval call observes. The catch path then uses _bypassClicked to decide whether to call
 * FailOver before the form closes.
 */
using LorlaVel.POSConnector.Core;
using lorlaVel.Connectors.LoyaltyEngine;
using lorlaVel.Utilities;
using System;
using System.ComponentModel;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using LorlaVel.VSFramework.Logging;

namespace LorlaVel.POSConnector.RMS.Dialogs
{
    public class ApproveCart : System.Windows.Forms.Form
    {
        private readonly ApproveCartCommand _approveCartCommand;
        private readonly ILoyaltyClient _client;
        /// <summary>
        /// Set only by the bypass button, so the cancellation handler can tell a bypass from a
        /// plain Cancel.
        /// </summary>
        private bool _bypassClicked = false;
        /// <summary>
        /// When true, bypassTimer_Tick never makes the bypass button visible.
        /// </summary>
        private bool _shippingOrder;

        private System.ComponentModel.IContainer components;
        internal System.Windows.Forms.ProgressBar pgDiscount;
        internal System.Windows.Forms.Button cancelButton;
        internal System.Windows.Forms.Label lblProgress1;
        internal System.Windows.Forms.Button bypassButton;
        private System.Windows.Forms.Timer bypassTimer;
        private System.Windows.Forms.Timer delayDisplayTimer;

        /// <summary>
        /// Assigned only when approval succeeds, so it stays null after any cancel or error.
        /// </summary>
        public CartApproval CartApproval { get; private set; }

        public Exception ErrorInfo { get; private set; }

        /// <summary>
        /// Its token goes to the client call, so either button can abort the pending request.
        /// </summary>
        private CancellationTokenSource _cancelSource = new CancellationTokenSource();

        public ApproveCart(ILoyaltyClient client,
                            ApproveCartCommand command, bool shippingOrder)
        {
            Guard.NotNull(client, nameof(client));
            Guard.NotNull(command, "calculation");

            _client = client;
            _approveCartCommand = command;
            _shippingOrder = shippingOrder;

            InitializeComponent();
        }

        private void DelayDisplayTimer_Tick(object sender, System.EventArgs e)
        {            
            // A result is already set once approval finishes, so a fast approval never makes the
            // hidden dialog appear.
            if ((DialogResult == DialogResult.None))
            {
                this.Visible = true;
            }            
        }

        private void CancelButton_Click(object sender, System.EventArgs e)
        {
            // WinForms applies cancelButton's designer DialogResult of Cancel before Click fires;
            // resetting it to None keeps the dialog open until ApproveCartAsync handles the
            // cancellation and closes it.
            DialogResult = DialogResult.None;
            _cancelSource.Cancel(true);
        }

        private async void ApproveCart_Load(object sender, System.EventArgs e)
        {
            // See if we should even delay display by configured seconds
            var seconds = _client.DeviceSettings.DelayCalcDialogInSeconds; ;
            if (seconds > 0)
            {
                // For example, 3 seconds becomes a 3000 ms interval, and the form stays hidden
                // until that tick.
                delayDisplayTimer.Interval = seconds * 1000;
                delayDisplayTimer.Enabled = true;
                this.Visible = false;
            }
            else
            {
                this.Visible = true;
            }


            // see if we need to show bypass button
            var secondsBypass = _client.DeviceSettings.DelayBypassCalculationInSeconds; ;
            if (secondsBypass > 0)
            {
                bypassTimer.Interval = secondsBypass * 1000;
                bypassTimer.Enabled = true;
                bypassButton.Visible = false; // Force to not visible at first
            }

            // ConfigureAwait(true) resumes on the UI thread, which the DialogResult and Close
            // calls need.
            await ApproveCartAsync().ConfigureAwait(true);
        }

        private async Task ApproveCartAsync()
        {
            try
            {
                var result = await _client.ApproveCartAsync(_approveCartCommand, _cancelSource.Token).ConfigureAwait(true);

                CartApproval = result;
                DialogResult = DialogResult.OK;
            }
            catch (TaskCanceledException tce)
            {
                Logger.LogErrorEx(tce, "TaskCanceledException in ApproveCart.ApproceCartAsync()");
                // Both buttons lead here; only a bypass switches the client over with FailOver.
                if (_bypassClicked)
                {
                    _client.FailOver();
                }
                DialogResult = DialogResult.Cancel;
            }
            catch (Exception e)
            {
                // Any other failure is shown to the user and logged before the dialog cancels.
                BypassMessageBox.Show(this, _client, "Unable to approve transaction.", e);
                Logger.LogErrorEx(e, "ApproveCart.ApproceCartAsync()");
                DialogResult = DialogResult.Cancel;
            }

            // Runs after every outcome, so the dialog always closes once the call ends.
            Close();
        }

        private void bypassTimer_Tick(object sender, EventArgs e)
        {
            if (_client.SupportFailover && _client.PrimaryEngine)
            {
                bypassButton.Text = "Use Local";
            }
            // Disabling the timer makes it fire only once, so the button is shown a single time.
            bypassTimer.Enabled = false;
            if (!this._shippingOrder)
            {
                bypassButton.Visible = true;
            }
        }

        private void BypassButton_Click(object sender, EventArgs e)
        {
            _bypassClicked = true;
            _cancelSource.Cancel();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ApproveCart));
            this.pgDiscount = new System.Windows.Forms.ProgressBar();
            this.cancelButton = new System.Windows.Forms.Button();
            this.lblProgress1 = new System.Windows.Forms.Label();
            this.delayDisplayTimer = new System.Windows.Forms.Timer(this.components);
            this.bypassButton = new System.Windows.Forms.Button();
            this.bypassTimer = new System.Windows.Forms.Timer(this.components);
            this.SuspendLayout();
            // 
            // pgDiscount
            // 
            this.pgDiscount.Location = new System.Drawing.Point(27, 62);
            this.pgDiscount.MarqueeAnimationSpeed = 250;
            this.pgDiscount.Name = "pgDiscount";
            this.pgDiscount.Size = new System.Drawing.Size(273, 25);
            this.pgDiscount.Style = System.Windows.Forms.ProgressBarStyle.Marquee;
            this.pgDiscount.TabIndex = 3;
            // 
            // cancelButton
            // 
            this.cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.cancelButton.Location = new System.Drawing.Point(193, 104);
            this.cancelButton.Name = "cancelButton";
            this.cancelButton.Size = new System.Drawing.Size(107, 38);
            this.cancelButton.TabIndex = 2;
            this.cancelButton.Text = "&Cancel";
            this.cancelButton.UseVisualStyleBackColor = true;
            this.cancelButton.Click += new System.EventHandler(this.CancelButton_Click);
            // 
            // lblProgress1
            // 
            this.lblProgress1.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblProgress1.Location = new System.Drawing.Point(24, 24);
            this.lblProgress1.Name = "lblProgress1";
            this.lblProgress1.Size = new System.Drawing.Size(297, 20);
            this.lblProgress1.TabIndex = 1;
            this.lblProgress1.Text = "Approving the cart...";
            // 
            // delayDisplayTimer
            // 
            this.delayDisplayTimer.Interval = 1000;
            this.delayDisplayTimer.Tick += new System.EventHandler(this.DelayDisplayTimer_Tick);
            // 
            // bypassButton
            // 
            this.bypassButton.DialogResult = System.Windows.Forms.DialogResult.Abort;
            this.bypassButton.Location = new System.Drawing.Point(80, 104);
            this.bypassButton.Name = "bypassButton";
            this.bypassButton.Size = new System.Drawing.Size(107, 38);
            this.bypassButton.TabIndex = 4;
            this.bypassButton.Text = "&Bypass";
            this.bypassButton.UseVisualStyleBackColor = true;
            this.bypassButton.Visible = false;
            this.bypassButton.Click += new System.EventHandler(this.BypassButton_Click);
            // 
            // bypassTimer
            // 
            this.bypassTimer.Interval = 1000;
            this.bypassTimer.Tick += new System.EventHandler(this.bypassTimer_Tick);
            // 
            // ApproveCart
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 14F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.cancelButton;
            this.ClientSize = new System.Drawing.Size(319, 162);
            this.ControlBox = false;
            this.Controls.Add(this.bypassButton);
            this.Controls.Add(this.pgDiscount);
            this.Controls.Add(this.cancelButton);
            this.Controls.Add(this.lblProgress1);
            this.Font = new System.Drawing.Font("Tahoma", 9F);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ApproveCart";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "lorlaVel Approve Cart";
            this.Load += new System.EventHandler(this.ApproveCart_Load);
            this.ResumeLayout(false);
        }
    }
}
