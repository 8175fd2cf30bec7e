/*
 * Dialog that lists the stores returned by the loyalty client and lets the user pick one. On Load
 * it shows a marquee progress bar, awaits GetAllStoresAsync and hides the progress again. It then
 * fills a sorted list box with StoreWrapper items whose display text comes from StoreToStringImpl.
 * The store whose Code matches CurrentCode is preselected; otherwise the first item is. The Select
 * button or a double-click copies the chosen wrapper's Store into SelectedStore.
 * OperationCanceledException is ignored silently, and any other load error is shown in a warning
 * box.
 */
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using System.Windows.Forms;

using LorlaVel.VSFramework.OrderProcessing;

using Store = LorlaVel.VSFramework.OrderProcessing.Store;
using LorlaVel.POSConnector.Core;
using LorlaVel.VSFramework;
using LorlaVel.VSFramework.Base;
using LorlaVel.VSFramework.Base.Wrappers;
using lorlaVel.Utilities;

namespace LorlaVel.POSConnector.RMS.Dialogs
{
	public class SelectStore : Form
	{
        private readonly ILoyaltyClient _client;

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.ListBox storeListBox;
        private System.Windows.Forms.Label storesLabel;
        private System.Windows.Forms.Button selectButton;
        private System.Windows.Forms.Button cancelButton;
        private System.Windows.Forms.StatusStrip statusBar;
        private System.Windows.Forms.ToolStripProgressBar statusProgressBar;
        private System.Windows.Forms.ToolStripStatusLabel statusInfoLabel;

        public Store SelectedStore { get; private set; }

        /// <summary>
        /// Write-only input, read only by LoadStoreList. Set it before the dialog loads to
        /// preselect the matching store.
        /// </summary>
        public string CurrentCode { private get; set; }

        public SelectStore(ILoyaltyClient client)
        {
            Guard.NotNull(client, nameof(client));
            _client = client;
            InitializeComponent();
        }

        /// <summary>
        /// The method is async void because it is an event handler, so every exception is caught
        /// here; any that escaped would go unobserved by the caller.
        /// </summary>
        private async void SelectStore_Load(object sender, EventArgs e)
        {
            try
            {
                LoadStoreList(await GetStoresFromServiceAsync());
            }
            catch (OperationCanceledException)
            {
            }
            catch (Exception ex)
            {
                MessageBox.Show(this, $"An error occurred requesting store information from lorlaVel. {ex.Message}", "lorlaVel POS Connector", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        private async Task<IList<Store>> GetStoresFromServiceAsync()
        {
            try
            {
                ShowProgress("Requesting store information from lorlaVel...Press <esc> to cancel");
                // ConfigureAwait(true) resumes on the UI thread, so HideProgress and the list
                // updates that follow touch controls on the thread that owns them.
                return await _client.LegacyService.GetAllStoresAsync(Store.Entities.None).ConfigureAwait(true);
            }
            finally 
            {
                // Runs on success and on failure. It disables Select, and LoadStoreList re-enables
                // it afterwards only when at least one store was added.
                HideProgress();
            }
        }

        private void LoadStoreList(IEnumerable<Store> stores)
        {
            // A null result shows a warning and leaves the list empty. An empty but non-null
            // result shows no message and also leaves Select disabled.
            if (stores == null)
            {
                MessageBox.Show(this, "No stores were found found in lorlaVel.", "lorlaVel POS Connector", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }

            storeListBox.BeginUpdate();
            storeListBox.Items.Clear();
            foreach (var store in stores)
            {
                var wrapper = new StoreWrapper(store, StoreToStringImpl);
                storeListBox.Items.Add(wrapper);
                // Selection is set by item, which stays correct in the sorted list. If several
                // stores share the code, the last one added stays selected.
                if (store.Code == CurrentCode)
                    storeListBox.SelectedItem = wrapper;
            }
            storeListBox.EndUpdate();

            if(storeListBox.Items.Count >0)
            {
                selectButton.Enabled = true;
                // Falls back to the first item in sorted order when no code matched.
                if (storeListBox.SelectedIndex == -1)
                    storeListBox.SelectedIndex = 0;
            }
        }

        private void ShowProgress(string statusMsg)
        {
            statusProgressBar.Visible = true;
            statusProgressBar.Enabled = true ;
            statusInfoLabel.Text = statusMsg;
            statusInfoLabel.Visible = true;
            selectButton.Enabled = false;
        }

        private void HideProgress()
        {
            statusProgressBar.Visible = false;
            statusProgressBar.Enabled = false;
            statusInfoLabel.Visible = false;
            statusInfoLabel.Text = "";
            selectButton.Enabled = false;
            cancelButton.Enabled = true;
        }

        /// <summary>
        /// Builds the list text. For example, Name "Main" with Code "01" gives "Main (01)", Code
        /// "01" with an empty Name gives "01", and neither set with Id 7 gives "&lt;Unknown store:
        /// 7&gt;".
        /// </summary>
        private string StoreToStringImpl(Store store)
        {
            return !string.IsNullOrEmpty(store.Name) && !string.IsNullOrEmpty(store.Code)
                ? $"{store.Name} ({store.Code})"
                : !string.IsNullOrEmpty(store.Name)
                    ? store.Name
                    : !string.IsNullOrEmpty(store.Code)
                        ? store.Code
                        : $"<Unknown store: {store.Id}>";
        }

        private void SelectStoreFromList()
        {
            // With no selection, SelectedStore keeps its previous value, which is null if it was
            // never set.
            if (storeListBox.SelectedIndex == -1)
                return;

            SelectedStore = ((StoreWrapper) storeListBox.SelectedItem).Store; 
        }

        /// <summary>
        /// Closes with OK even when nothing is selected, in which case SelectedStore stays at its
        /// previous value.
        /// </summary>
        private void StoreListBox_DoubleClick(object sender, EventArgs e)
        {
            SelectStoreFromList();
            DialogResult = DialogResult.OK;
            Close();
        }

        /// <summary>
        /// Only records the choice. Closing the dialog comes from the button's DialogResult of OK
        /// when the form is shown with ShowDialog.
        /// </summary>
        private void SelectButton_Click(object sender, EventArgs e)
        {
            SelectStoreFromList();
        }

		protected override void Dispose(bool disposing)
		{
			if(disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Sets Select as the accept button and Cancel as the cancel button, so Enter and Escape
		/// map to them. The control box is hidden, and the list is sorted by its display text.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SelectStore));
			this.storeListBox = new System.Windows.Forms.ListBox();
			this.storesLabel = new System.Windows.Forms.Label();
			this.selectButton = new System.Windows.Forms.Button();
			this.cancelButton = new System.Windows.Forms.Button();
			this.statusBar = new System.Windows.Forms.StatusStrip();
			this.statusProgressBar = new System.Windows.Forms.ToolStripProgressBar();
			this.statusInfoLabel = new System.Windows.Forms.ToolStripStatusLabel();
			this.statusBar.SuspendLayout();
			this.SuspendLayout();
			// 
			// storeListBox
			// 
			this.storeListBox.FormattingEnabled = true;
			this.storeListBox.ItemHeight = 16;
			this.storeListBox.Location = new System.Drawing.Point(28, 46);
			this.storeListBox.Name = "storeListBox";
			this.storeListBox.Size = new System.Drawing.Size(319, 244);
			this.storeListBox.Sorted = true;
			this.storeListBox.TabIndex = 0;
			this.storeListBox.DoubleClick += new System.EventHandler(this.StoreListBox_DoubleClick);
			// 
			// storesLabel
			// 
			this.storesLabel.AutoSize = true;
			this.storesLabel.Location = new System.Drawing.Point(25, 27);
			this.storesLabel.Name = "storesLabel";
			this.storesLabel.Size = new System.Drawing.Size(45, 16);
			this.storesLabel.TabIndex = 1;
			this.storesLabel.Text = "Stores";
			// 
			// selectButton
			// 
			this.selectButton.DialogResult = DialogResult.OK;
			this.selectButton.Enabled = false;
			this.selectButton.Location = new System.Drawing.Point(353, 46);
			this.selectButton.Name = "selectButton";
			this.selectButton.Size = new System.Drawing.Size(89, 33);
			this.selectButton.TabIndex = 2;
			this.selectButton.Text = "Select";
			this.selectButton.UseVisualStyleBackColor = true;
			this.selectButton.Click += new System.EventHandler(this.SelectButton_Click);
			// 
			// cancelButton
			// 
			this.cancelButton.DialogResult = DialogResult.Cancel;
			this.cancelButton.Location = new System.Drawing.Point(353, 85);
			this.cancelButton.Name = "cancelButton";
			this.cancelButton.Size = new System.Drawing.Size(89, 33);
			this.cancelButton.TabIndex = 3;
			this.cancelButton.Text = "Cancel";
			this.cancelButton.UseVisualStyleBackColor = true;
			// 
			// statusBar
			// 
			this.statusBar.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.statusProgressBar,
            this.statusInfoLabel});
			this.statusBar.Location = new System.Drawing.Point(0, 315);
			this.statusBar.Name = "statusBar";
			this.statusBar.Size = new System.Drawing.Size(454, 22);
			this.statusBar.TabIndex = 4;
			this.statusBar.Text = "statusStrip1";
			// 
			// statusProgressBar
			// 
			this.statusProgressBar.Enabled = false;
			this.statusProgressBar.Name = "statusProgressBar";
			this.statusProgressBar.Size = new System.Drawing.Size(100, 16);
			this.statusProgressBar.Style = System.Windows.Forms.ProgressBarStyle.Marquee;
			this.statusProgressBar.Visible = false;
			// 
			// statusInfoLabel
			// 
			this.statusInfoLabel.Enabled = false;
			this.statusInfoLabel.Name = "statusInfoLabel";
			this.statusInfoLabel.Size = new System.Drawing.Size(0, 17);
			this.statusInfoLabel.Visible = false;
			// 
			// SelectStore
			// 
			this.AcceptButton = this.selectButton;
			this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 16F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.cancelButton;
			this.ClientSize = new System.Drawing.Size(454, 337);
			this.ControlBox = false;
			this.Controls.Add(this.statusBar);
			this.Controls.Add(this.cancelButton);
			this.Controls.Add(this.selectButton);
			this.Controls.Add(this.storesLabel);
			this.Controls.Add(this.storeListBox);
			this.Font = new System.Drawing.Font("Tahoma", 9.75F);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.Margin = new System.Windows.Forms.Padding(3, 4, 3, 4);
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "SelectStore";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Select Store";
			this.Load += new System.EventHandler(this.SelectStore_Load);
			this.statusBar.ResumeLayout(false);
			this.statusBar.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();

		}
	}
}
