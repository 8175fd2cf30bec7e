/*
 * Collects order details for the customer's current POS transaction in a modal dialog. On load it
 * disables the action controls and then fetches, one after another, the sales channels, the
 * inventory locations and the customer's shipping addresses from the loyalty client. It then
 * builds the custom code rows, seeds the fields from POSTransInfo.Current and re-enables the
 * controls. Picking a ship-to address renders it into the address label and starts further async
 * work. The load and the address-change work share one cancellation source field, and the Cancel
 * button cancels whichever operation is pending instead of closing the dialog.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;
using System.Drawing;

using System.Threading;
using System.Threading.Tasks;
using lorlaVel.Connectors.LoyaltyEngine;
using LorlaVel.POSConnector.Core;
using LorlaVel.POSConnector.RMS.RMSWrappers;
using lorlaVel.Utilities;
using LorlaVel.VSFramework.Base.Wrappers;
using LorlaVel.VSFramework.OrderProcessing;

using lorlaVel.Connectors.Grid.Customers;
using ShippingAddress = lorlaVel.Connectors.Grid.Customers.ShippingAddress;

namespace LorlaVel.POSConnector.RMS.Dialogs
{
    public class CreateOrder : Form
    {
        /// <summary>
        /// Vertical offset of the first custom code row; row n sits at CodeTop + n * CodeSpacing,
        /// so row 2 is at 20 + 2 * 28 = 76.
        /// </summary>
        private const int CodeTop = 20;
        private const int CodeSpacing = 28;
        private readonly ILoyaltyClient _client;
        private readonly POSSession _session;
        private readonly Guid _customerUid;

        /// <summary>
        /// Holds the source for the async operation in progress, or null when none is running;
        /// btnCancel_Click uses the null check to decide whether to cancel or let the dialog close.
        /// </summary>
        private CancellationTokenSource _cancellationSource;
        /// <summary>
        /// Maps each custom code definition's Slot, not its row index, to the combo box built for
        /// it.
        /// </summary>
        private IDictionary<int, ComboBox> _customCodeControls;
        /// <summary>
        /// True only while DisplayAddress is rewriting the address display and the instructions
        /// box.
        /// </summary>
        private bool _addressChanging;
        private bool _instructionsModified;

        private IContainer components;
        internal GroupBox destinationGroupBox;
        internal Button btnAddAddress;
        internal Button btnMakePrimary;
        internal Label lblAddress;
        internal Button btnEditAddress;
        internal GroupBox orderTypeGroupBox;
        internal Label orderTypeLabel;
        internal RadioButton pickupRadioButton;
        internal RadioButton shipmentRadioButton;
        internal Label lblInstructions;
        internal TextBox txtInstructions;
        internal TextBox txtGiftComment;
        internal Label lblGiftComment;
        internal ComboBox cbFulfillmentLocation;
        internal Label lblFulfillmentLocation;
        internal ComboBox cbChannel;
        internal CheckBox cbIsGift;
        internal Label lblChannel;
        internal Label lblComment;
        internal DateTimePicker dtShipDate;
        internal TextBox txtComment;
        internal StatusStrip StatusStrip1;
        internal ToolStripProgressBar progressBar;
        internal ToolStripStatusLabel statusBar;
        internal LorlaVel.Controls.Line3D Line3D1;
        internal Label lblShipDate;
        internal Label lblShipWait;
        internal Label Label8;
        internal TabPage pageCodes;
        internal TabPage pageOptions;
        internal TabControl tabOrder;
        internal Panel Panel1;
        internal ComboBox cbShipLocations;
        internal BackgroundWorker shipRateWorker;
        internal Button btnCancel;
        internal Button btnOK;

        public bool IsManager { get; set; }

        /// <summary>
        /// All three arguments are checked before InitializeComponent runs. This means the Load
        /// handler, which InitializeComponent wires up, always finds the client, session and
        /// customer already set.
        /// </summary>
        public CreateOrder( ILoyaltyClient client, POSSession session, Guid customerUid )
        {
            if ( client == null )
            {
                throw new ArgumentNullException( "client" );
            }

            if ( session == null )
            {
                throw new ArgumentNullException( "session" );
            }

            // IsEmpty() decides whether the customer id counts as missing, and the dialog is
            // refused in that case.
            if ( customerUid.IsEmpty() )
            {
                throw new ArgumentException( "CustomerUid is required", "customerUid" );
            }

            _client = client;
            _session = session;
            _customerUid = customerUid;

            InitializeComponent();
        }

        #region UI Event Handlers

        /// <summary>
        /// The loads run in a fixed sequence and each one resumes on the UI thread
        /// (ConfigureAwait(true)), because each fills a control right after its await. If any load
        /// is cancelled or fails, the dialog closes, and the controls disabled at the start are
        /// never re-enabled.
        /// </summary>
        private async void CreateOrder_Load( object sender, EventArgs e )
        {
            CancellationToken token = PrepareForAsync( );

            try
            {
                // Blocks OK and the address actions until every list is filled, so the user cannot
                // act on a half-loaded form.
                SetControlState( false );

                await LoadChannelsAsync( token ).ConfigureAwait( true );
                await LoadFulfillmentLocationsAsync( token ).ConfigureAwait( true );
                await LoadShippingAddressesAsync( token ).ConfigureAwait( true );
                
                LoadCustomCodes();
                LoadValuesFromTransInfo();

                SetControlState( true );
            }
            catch ( TaskCanceledException )
            {
                // This is reached when Cancel was pressed during the load; btnCancel_Click kept
                // the dialog open, so it is closed here instead.
                Close();
            }
            catch ( Exception ex )
            {
                MessageBox.Show(
                    this,
                    string.Format( "Unable to create order. {0}", ex.Message ),
                    "lorlaVel POS Connector",
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Exclamation
                    );

                Close( );
            }
            finally
            {
                // Runs on success, failure and cancellation alike, so the shared source is always
                // disposed and reset to null.
                AsyncComplete();
            }
        }

        private void SetControlState( bool enabled )
        {
            btnOK.Enabled = enabled;
            btnAddAddress.Enabled = enabled;
            btnEditAddress.Enabled = enabled;
            btnMakePrimary.Enabled = enabled;
            cbShipLocations.Enabled = enabled;
        }

        /// <summary>
        /// DisplayMember makes the combo show each Channel's Name property. Clearing the items
        /// first means a repeated load replaces the list instead of appending to it, and
        /// BeginUpdate/EndUpdate hold off repainting until all items are added.
        /// </summary>
        private async Task LoadChannelsAsync( CancellationToken token )
        {
            var channels = await _client.GetChannelsAsync( token ).ConfigureAwait( true );

            cbChannel.DisplayMember = "Name";
            cbChannel.BeginUpdate();
            cbChannel.Items.Clear();

            foreach ( Channel channel in channels )
            {
                cbChannel.Items.Add( channel );
            }

            cbChannel.EndUpdate();
        }

        private async Task LoadFulfillmentLocationsAsync( CancellationToken token )
        {
            var locations = await _client.GridService.InventoryResource.GetAllInventoryLocationsAsync( token ).ConfigureAwait( true );

            cbFulfillmentLocation.DisplayMember = "Name";
            cbFulfillmentLocation.BeginUpdate();
            cbFulfillmentLocation.Items.Clear();

            foreach ( var location in locations )
            {
                cbFulfillmentLocation.Items.Add( location );
            }

            cbFulfillmentLocation.EndUpdate();
        }

        /// <summary>
        /// Fills the ship-to combo by the same pattern, showing each address's Title. Adding items
        /// does not select one, so the address display stays empty until the user picks an address.
        /// </summary>
        private async Task LoadShippingAddressesAsync( CancellationToken token )
        {
            var shippingAddresses = await _client.GridService.CustomerResource.GetShippingAddressesAsync( _customerUid, token ).ConfigureAwait( true );
            cbShipLocations.BeginUpdate();
            cbShipLocations.Items.Clear();
            cbShipLocations.DisplayMember = "Title";

            foreach ( ShippingAddress location in shippingAddresses )
            {
                cbShipLocations.Items.Add( location );
            }

            cbShipLocations.EndUpdate();
        }

        /// <summary>
        /// Each definition becomes one row on the Order Codes tab: a label and a drop-down list
        /// placed at codeIndex. The combo is stored under its Slot so it can be looked up later.
        /// Layout is suspended while the controls are added.
        /// </summary>
        private void LoadCustomCodes()
        {
            pageCodes.SuspendLayout();

            _customCodeControls = new Dictionary<int, ComboBox>( 0 );
            int codeIndex = 0;

            foreach ( var codeDefinition in Enumerable.Empty<CustomCodeDefinition>() )
            {
                var label = CreateCustomCodeLabel(codeIndex, codeDefinition);
                var comboBox = CreateCodeComboBox(codeIndex, codeDefinition);

                AddItemsFromDefinition(codeDefinition, comboBox);

                pageCodes.Controls.Add(label);
                pageCodes.Controls.Add(comboBox);
                _customCodeControls.Add(codeDefinition.Slot, comboBox);

                codeIndex++;
            }

            pageCodes.ResumeLayout( );
        }

        /// <summary>
        /// Builds the list in this order: an optional blank entry, then the definition's items. If
        /// several items are flagged Default, the last one wins. With no default, index 0 is
        /// selected, which is the blank entry for an optional code or the first real item for a
        /// required one. For example, an optional code with items A and B(default) gives
        /// [&lt;None&gt;, A, B] with B selected. A required code with no items is left with no
        /// selection.
        /// </summary>
        private static void AddItemsFromDefinition( CustomCodeDefinition codeDefinition, ComboBox combo )
        {

            AddEmptyItem( codeDefinition, combo );

            CustomCodeItem selectedItem = null;
            foreach ( CodeDefinitionItem item in codeDefinition.Items )
            {
                var codeItem = new CustomCodeItem( item );

                if ( codeItem.Default )
                {
                    selectedItem = codeItem;
                }

                combo.Items.Add( codeItem );
            }

            if ( selectedItem != null )
            {
                combo.SelectedItem = selectedItem;
            }
            else if ( combo.Items.Count > 0 )
            {
                combo.SelectedIndex = 0;
            }
        }

        /// <summary>
        ///     When added, the code definition should have a blank entry at the top of the list to allow deselection
        /// </summary>
        private static void AddEmptyItem( CustomCodeDefinition codeDefinition, ComboBox combo )
        {
            // Only optional codes get the blank entry, so a required code cannot be cleared back
            // to no value.
            if ( !codeDefinition.Required )
            {
                var blankItem = new CodeDefinitionItem { Name = "<None>", Value = 0 };
                combo.Items.Add( new CustomCodeItem( blankItem ) );
            }
        }

        private Label CreateCustomCodeLabel( int codeIndex, CustomCodeDefinition codeDefinition )
        {
            // Tab indexes 2n for the label and 2n+1 for the combo keep tabbing in row order. The
            // control name uses the Slot so that it stays unique per definition.
            var label = new Label
            {
                Text = codeDefinition.Label,
                Location = new Point(4, CodeTop + (codeIndex * CodeSpacing)),
                Margin = new Padding(4, 0, 4, 0),
                Name = string.Format("CustomCodeLabel{0}", codeDefinition.Slot),
                Font = Font,
                TabIndex = codeIndex * 2
            };

            // The label is sized to its text in the form's font. Its width is capped at 130 so it
            // ends before the combo, which starts at x = 134.
            label.Size = TextRenderer.MeasureText( codeDefinition.Label, Font );
            if ( label.Size.Width > 130 )
            {
                label.Size = new Size( 130, label.Size.Height );
            }
            return label;
        }

        private static ComboBox CreateCodeComboBox( int codeIndex, CustomCodeDefinition codeDefinition )
        {
            // The combo sits 3 pixels above the row's label offset, at x 134 and 240 wide.
            // DropDownList means only listed items can be chosen.
            return new ComboBox
            {
                Location = new Point(134, CodeTop + (codeIndex * CodeSpacing) - 3),
                Size = new Size(240, CodeTop),
                TabIndex = codeIndex * 2 + 1,
                Name = string.Format("CustomCodeCombo{0}", codeDefinition.Slot),
                DropDownStyle = ComboBoxStyle.DropDownList
            };
        }

        /// <summary>
        /// Copies gift, comment and instructions from the current transaction info. The order type
        /// defaults to Pickup unless the stored package type is Shipment. The device setting then
        /// decides whether the user may change the order type; when it is off, the radio still
        /// shows the stored type.
        /// </summary>
        private void LoadValuesFromTransInfo()
        {
            cbIsGift.Checked = POSTransInfo.Current.IsGift;
            txtComment.Text = POSTransInfo.Current.Comment;
            txtInstructions.Text = POSTransInfo.Current.Instructions;

            // Value is set to today before MinDate, so the current value already lies inside the
            // new range; dates before today cannot be chosen.
            dtShipDate.Value = DateTime.Today;
            dtShipDate.MinDate = DateTime.Today;

            if ( POSTransInfo.Current.PackageType == OrderPackage.PackageType.Shipment )
            {
                shipmentRadioButton.Checked = true;
            }
            else
            {
                pickupRadioButton.Checked = true;
            }

            orderTypeGroupBox.Enabled = _client.DeviceSettings.CreatePickups;
        }

        /// <summary>
        /// Only one source is tracked; a second call replaces the field, and AsyncComplete disposes
        /// whichever source is current at that moment.
        /// </summary>
        private CancellationToken PrepareForAsync()
        {
            _cancellationSource = new CancellationTokenSource();
            return _cancellationSource.Token;
        }

        private void AsyncComplete()
        {
            _cancellationSource?.Dispose();
            _cancellationSource = null;
        }

        /// <summary>
        /// The button's DialogResult of Cancel is applied to the form before this Click handler
        /// runs. With nothing pending the handler returns and the dialog closes. With work pending
        /// it cancels the token and resets DialogResult to None so the form stays open; the
        /// awaiting handler then reacts to the cancellation.
        /// </summary>
        private void btnCancel_Click( object sender, EventArgs e )
        {
            if ( _cancellationSource == null )
            {
                return;
            }

            _cancellationSource.Cancel();
            DialogResult = DialogResult.None;
        }

        /// <summary>
        /// SelectedItem is cast with as, so no selection gives null and DisplayAddress clears the
        /// label. The address is shown before the awaited call, so it appears immediately. A
        /// cancellation here is swallowed because the dialog should stay open.
        /// </summary>
        private async void ShippingAddress_SelectedIndexChanged( object sender, EventArgs e )
        {
            CancellationToken token = PrepareForAsync( );

            try
            {
                var address = cbShipLocations.SelectedItem as ShippingAddress;
                DisplayAddress( address );

                await GetServicesAsync( address, token ).ConfigureAwait( true );
            }
            catch ( TaskCanceledException )
            {
                /* ignored */
            }
            finally
            {
                AsyncComplete();
            }
        }

        private async Task GetServicesAsync( ShippingAddress address, CancellationToken token )
        {
            decimal weight = _session.Transaction.Entries.Sum(e => e.Item?.Weight ?? decimal.Zero);
            var totalPrice = _session.Transaction.Entries.Sum(e => e.ExtendedPrice);
        }

        /// <summary>
        /// Inserts/Clears the selected shipping address in the UI.
        /// </summary>
        private void DisplayAddress( ShippingAddress address )
        {
            // A null address only blanks the label; the Make Primary button and the instructions
            // keep their current state.
            if ( address == null )
            {
                lblAddress.Text = "";
                return;
            }

            _addressChanging = true;

            var addressBuilder = new System.Text.StringBuilder();

            // The name line uses both names when both are present, otherwise whichever one exists,
            // and it is omitted when both are blank.
            if ( !string.IsNullOrWhiteSpace( address.FirstName ) && !string.IsNullOrWhiteSpace( address.LastName ) )
            {
                addressBuilder.AppendLine( string.Format( "{0} {1}", address.FirstName, address.LastName ) );
            }
            else if ( !string.IsNullOrWhiteSpace( address.FirstName ) )
            {
                addressBuilder.AppendLine( address.FirstName );
            }
            else if ( !string.IsNullOrWhiteSpace( address.LastName ) )
            {
                addressBuilder.AppendLine( address.LastName );
            }

            if ( !string.IsNullOrWhiteSpace( address.Company ) )
            {
                addressBuilder.AppendLine( address.Company );
            }
            if ( !string.IsNullOrWhiteSpace( address.Address1 ) )
            {
                addressBuilder.AppendLine( address.Address1 );
            }
            if ( !string.IsNullOrWhiteSpace( address.Address2 ) )
            {
                addressBuilder.AppendLine( address.Address2 );
            }
            // The locality line is built from City, State and PostalCode. "Springfield", "IL",
            // "62701" gives "Springfield, IL  62701". With no city, state and code give "IL
            // 62701", and a postal code alone stands on its own line. A trailing AppendLine ends
            // the line when the postal code is missing.
            if ( !string.IsNullOrWhiteSpace( address.City ) )
            {
                addressBuilder.Append( address.City );

                if ( !string.IsNullOrWhiteSpace( address.State ) )
                {
                    addressBuilder.Append( string.Format( ", {0}", address.State ) );
                }

                if ( !string.IsNullOrWhiteSpace( address.PostalCode ) )
                {
                    addressBuilder.AppendLine( string.Format( "  {0}", address.PostalCode ) );
                }
                else
                {
                    addressBuilder.AppendLine();
                }
            }
            else if ( !string.IsNullOrWhiteSpace( address.State ) )
            {
                addressBuilder.Append( address.State );

                if ( !string.IsNullOrWhiteSpace( address.PostalCode ) )
                {
                    addressBuilder.AppendLine( string.Format( "  {0}", address.PostalCode ) );
                }
                else
                {
                    addressBuilder.AppendLine();
                }
            }
            else if ( !string.IsNullOrWhiteSpace( address.PostalCode ) )
            {
                addressBuilder.AppendLine( address.PostalCode );
            }

            if ( !string.IsNullOrWhiteSpace( address.Country ) )
            {
                addressBuilder.AppendLine( address.Country );
            }
            if ( !string.IsNullOrWhiteSpace( address.Phone1 ) )
            {
                addressBuilder.AppendLine( address.Phone1 );
            }
            if ( !string.IsNullOrWhiteSpace( address.EmailAddress ) )
            {
                addressBuilder.AppendLine( address.EmailAddress );
            }

            // Show the default shipping address message, and disable making it primary if so.
            if ( address.IsPrimary ?? false )
            {
                addressBuilder.AppendLine();
                addressBuilder.AppendLine( "** Default Shipping Address **" );
                btnMakePrimary.Enabled = false;
            }
            else
            {
                btnMakePrimary.Enabled = true;
            }

            lblAddress.Text = addressBuilder.ToString();

            // Unless the instructions were marked as modified, each newly shown address clears the
            // instructions box.
            if ( !_instructionsModified )
            {
                txtInstructions.Text = "";
            }

            _addressChanging = false;
        }

        #endregion UI Event Handlers

        /// <summary>
        /// components holds designer-created non-control components. The controls themselves are
        /// disposed by the base Form.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            if ( disposing && components != null )
            {
                components.Dispose();
            }
            base.Dispose( disposing );
        }

        /// <summary>
        /// Builds the control tree: the address group and ship-to combo in a white panel, the
        /// options and codes tabs, and the order type group, status strip and buttons on the form.
        /// It also wires the Load, ship-to SelectedIndexChanged and Cancel Click handlers. OK, Edit
        /// and Make Primary start disabled, and the Cancel button carries DialogResult.Cancel.
        /// </summary>
        private void InitializeComponent()
        {
            var resources = new ComponentResourceManager( typeof( CreateOrder ) );
            this.destinationGroupBox = new GroupBox();
            this.btnAddAddress = new Button();
            this.btnMakePrimary = new Button();
            this.lblAddress = new Label();
            this.btnEditAddress = new Button();
            this.orderTypeGroupBox = new GroupBox();
            this.orderTypeLabel = new Label();
            this.pickupRadioButton = new RadioButton();
            this.shipmentRadioButton = new RadioButton();
            this.lblInstructions = new Label();
            this.txtInstructions = new TextBox();
            this.txtGiftComment = new TextBox();
            this.lblGiftComment = new Label();
            this.cbFulfillmentLocation = new ComboBox();
            this.lblFulfillmentLocation = new Label();
            this.cbChannel = new ComboBox();
            this.cbIsGift = new CheckBox();
            this.lblChannel = new Label();
            this.lblComment = new Label();
            this.dtShipDate = new DateTimePicker();
            this.txtComment = new TextBox();
            this.StatusStrip1 = new StatusStrip();
            this.progressBar = new ToolStripProgressBar();
            this.statusBar = new ToolStripStatusLabel();
            this.Line3D1 = new LorlaVel.Controls.Line3D();
            this.lblShipDate = new Label();
            this.lblShipWait = new Label();
            this.Label8 = new Label();
            this.pageCodes = new TabPage();
            this.pageOptions = new TabPage();
            this.tabOrder = new TabControl();
            this.Panel1 = new Panel();
            this.cbShipLocations = new ComboBox();
            this.shipRateWorker = new BackgroundWorker();
            this.btnCancel = new Button();
            this.btnOK = new Button();
            this.destinationGroupBox.SuspendLayout();
            this.orderTypeGroupBox.SuspendLayout();
            this.StatusStrip1.SuspendLayout();
            this.pageOptions.SuspendLayout();
            this.tabOrder.SuspendLayout();
            this.Panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // destinationGroupBox
            // 
            this.destinationGroupBox.Controls.Add( this.btnAddAddress );
            this.destinationGroupBox.Controls.Add( this.btnMakePrimary );
            this.destinationGroupBox.Controls.Add( this.lblAddress );
            this.destinationGroupBox.Controls.Add( this.btnEditAddress );
            this.destinationGroupBox.Location = new Point( 12, 45 );
            this.destinationGroupBox.Name = "destinationGroupBox";
            this.destinationGroupBox.Size = new Size( 386, 233 );
            this.destinationGroupBox.TabIndex = 2;
            this.destinationGroupBox.TabStop = false;
            this.destinationGroupBox.Text = "Ship To:";
            // 
            // btnAddAddress
            // 
            this.btnAddAddress.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.btnAddAddress.FlatStyle = FlatStyle.System;
            this.btnAddAddress.Location = new Point( 21, 196 );
            this.btnAddAddress.Name = "btnAddAddress";
            this.btnAddAddress.Size = new Size( 86, 31 );
            this.btnAddAddress.TabIndex = 1;
            this.btnAddAddress.Text = "&Add...";
            this.btnAddAddress.UseVisualStyleBackColor = true;
            // 
            // btnMakePrimary
            // 
            this.btnMakePrimary.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.btnMakePrimary.Enabled = false;
            this.btnMakePrimary.FlatStyle = FlatStyle.System;
            this.btnMakePrimary.Location = new Point( 206, 196 );
            this.btnMakePrimary.Name = "btnMakePrimary";
            this.btnMakePrimary.Size = new Size( 86, 31 );
            this.btnMakePrimary.TabIndex = 3;
            this.btnMakePrimary.Text = "Make Primary";
            this.btnMakePrimary.UseVisualStyleBackColor = true;
            // 
            // lblAddress
            // 
            this.lblAddress.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.lblAddress.Location = new Point( 16, 28 );
            this.lblAddress.Name = "lblAddress";
            this.lblAddress.Size = new Size( 334, 156 );
            this.lblAddress.TabIndex = 0;
            // 
            // btnEditAddress
            // 
            this.btnEditAddress.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.btnEditAddress.Enabled = false;
            this.btnEditAddress.FlatStyle = FlatStyle.System;
            this.btnEditAddress.Location = new Point( 114, 196 );
            this.btnEditAddress.Name = "btnEditAddress";
            this.btnEditAddress.Size = new Size( 86, 31 );
            this.btnEditAddress.TabIndex = 2;
            this.btnEditAddress.Text = "&Edit...";
            this.btnEditAddress.UseVisualStyleBackColor = true;
            // 
            // orderTypeGroupBox
            // 
            this.orderTypeGroupBox.Controls.Add( this.orderTypeLabel );
            this.orderTypeGroupBox.Controls.Add( this.pickupRadioButton );
            this.orderTypeGroupBox.Controls.Add( this.shipmentRadioButton );
            this.orderTypeGroupBox.Location = new Point( 19, 531 );
            this.orderTypeGroupBox.Name = "orderTypeGroupBox";
            this.orderTypeGroupBox.Size = new Size( 379, 35 );
            this.orderTypeGroupBox.TabIndex = 12;
            this.orderTypeGroupBox.TabStop = false;
            // 
            // orderTypeLabel
            // 
            this.orderTypeLabel.AutoSize = true;
            this.orderTypeLabel.Location = new Point( 13, 15 );
            this.orderTypeLabel.Name = "orderTypeLabel";
            this.orderTypeLabel.Size = new Size( 74, 14 );
            this.orderTypeLabel.TabIndex = 2;
            this.orderTypeLabel.Text = "Order Type:";
            // 
            // pickupRadioButton
            // 
            this.pickupRadioButton.AutoSize = true;
            this.pickupRadioButton.Location = new Point( 189, 13 );
            this.pickupRadioButton.Name = "pickupRadioButton";
            this.pickupRadioButton.Size = new Size( 60, 18 );
            this.pickupRadioButton.TabIndex = 1;
            this.pickupRadioButton.Text = "Pickup";
            this.pickupRadioButton.UseVisualStyleBackColor = true;
            // 
            // shipmentRadioButton
            // 
            this.shipmentRadioButton.AutoSize = true;
            this.shipmentRadioButton.Location = new Point( 106, 13 );
            this.shipmentRadioButton.Name = "shipmentRadioButton";
            this.shipmentRadioButton.Size = new Size( 77, 18 );
            this.shipmentRadioButton.TabIndex = 0;
            this.shipmentRadioButton.Text = "Shipment";
            this.shipmentRadioButton.UseVisualStyleBackColor = true;
            // 
            // lblInstructions
            // 
            this.lblInstructions.AutoSize = true;
            this.lblInstructions.Location = new Point( 14, 123 );
            this.lblInstructions.Name = "lblInstructions";
            this.lblInstructions.Size = new Size( 71, 14 );
            this.lblInstructions.TabIndex = 8;
            this.lblInstructions.Text = "Instructions";
            // 
            // txtInstructions
            // 
            this.txtInstructions.Location = new Point( 131, 122 );
            this.txtInstructions.MaxLength = 500;
            this.txtInstructions.Name = "txtInstructions";
            this.txtInstructions.Size = new Size( 238, 22 );
            this.txtInstructions.TabIndex = 9;
            // 
            // txtGiftComment
            // 
            this.txtGiftComment.Enabled = false;
            this.txtGiftComment.Location = new Point( 131, 174 );
            this.txtGiftComment.MaxLength = 1000;
            this.txtGiftComment.Name = "txtGiftComment";
            this.txtGiftComment.Size = new Size( 238, 22 );
            this.txtGiftComment.TabIndex = 12;
            // 
            // lblGiftComment
            // 
            this.lblGiftComment.AutoSize = true;
            this.lblGiftComment.Enabled = false;
            this.lblGiftComment.Location = new Point( 32, 177 );
            this.lblGiftComment.Name = "lblGiftComment";
            this.lblGiftComment.Size = new Size( 83, 14 );
            this.lblGiftComment.TabIndex = 11;
            this.lblGiftComment.Text = "Gift Comment";
            // 
            // cbFulfillmentLocation
            // 
            this.cbFulfillmentLocation.DropDownStyle = ComboBoxStyle.DropDownList;
            this.cbFulfillmentLocation.FormattingEnabled = true;
            this.cbFulfillmentLocation.Location = new Point( 131, 94 );
            this.cbFulfillmentLocation.Name = "cbFulfillmentLocation";
            this.cbFulfillmentLocation.Size = new Size( 238, 22 );
            this.cbFulfillmentLocation.TabIndex = 7;
            // 
            // lblFulfillmentLocation
            // 
            this.lblFulfillmentLocation.AutoSize = true;
            this.lblFulfillmentLocation.Location = new Point( 14, 97 );
            this.lblFulfillmentLocation.Name = "lblFulfillmentLocation";
            this.lblFulfillmentLocation.Size = new Size( 111, 14 );
            this.lblFulfillmentLocation.TabIndex = 6;
            this.lblFulfillmentLocation.Text = "Fulfillment Location";
            // 
            // cbChannel
            // 
            this.cbChannel.DropDownStyle = ComboBoxStyle.DropDownList;
            this.cbChannel.FormattingEnabled = true;
            this.cbChannel.Location = new Point( 131, 66 );
            this.cbChannel.Name = "cbChannel";
            this.cbChannel.Size = new Size( 238, 22 );
            this.cbChannel.TabIndex = 5;
            // 
            // cbIsGift
            // 
            this.cbIsGift.AutoSize = true;
            this.cbIsGift.Location = new Point( 17, 150 );
            this.cbIsGift.Name = "cbIsGift";
            this.cbIsGift.Size = new Size( 124, 18 );
            this.cbIsGift.TabIndex = 10;
            this.cbIsGift.Text = "This order is a gift";
            this.cbIsGift.UseVisualStyleBackColor = true;
            // 
            // lblChannel
            // 
            this.lblChannel.AutoSize = true;
            this.lblChannel.Location = new Point( 14, 69 );
            this.lblChannel.Name = "lblChannel";
            this.lblChannel.Size = new Size( 81, 14 );
            this.lblChannel.TabIndex = 4;
            this.lblChannel.Text = "Sales Channel";
            // 
            // lblComment
            // 
            this.lblComment.AutoSize = true;
            this.lblComment.Location = new Point( 14, 41 );
            this.lblComment.Name = "lblComment";
            this.lblComment.Size = new Size( 60, 14 );
            this.lblComment.TabIndex = 2;
            this.lblComment.Text = "Comment";
            // 
            // dtShipDate
            // 
            this.dtShipDate.Location = new Point( 131, 10 );
            this.dtShipDate.Name = "dtShipDate";
            this.dtShipDate.Size = new Size( 238, 22 );
            this.dtShipDate.TabIndex = 1;
            // 
            // txtComment
            // 
            this.txtComment.Location = new Point( 131, 38 );
            this.txtComment.MaxLength = 4000;
            this.txtComment.Name = "txtComment";
            this.txtComment.Size = new Size( 238, 22 );
            this.txtComment.TabIndex = 3;
            // 
            // StatusStrip1
            // 
            this.StatusStrip1.Items.AddRange( new ToolStripItem[] { this.progressBar, this.statusBar } );
            this.StatusStrip1.Location = new Point( 0, 573 );
            this.StatusStrip1.Name = "StatusStrip1";
            this.StatusStrip1.Size = new Size( 668, 22 );
            this.StatusStrip1.TabIndex = 7;
            this.StatusStrip1.Text = "StatusStrip1";
            // 
            // progressBar
            // 
            this.progressBar.Enabled = false;
            this.progressBar.Name = "progressBar";
            this.progressBar.Size = new Size( 100, 16 );
            this.progressBar.Style = ProgressBarStyle.Marquee;
            this.progressBar.Visible = false;
            // 
            // statusBar
            // 
            this.statusBar.Name = "statusBar";
            this.statusBar.Size = new Size( 0, 17 );
            this.statusBar.Visible = false;
            // 
            // Line3D1
            // 
            this.Line3D1.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.Line3D1.Location = new Point( 2, 523 );
            this.Line3D1.Name = "Line3D1";
            this.Line3D1.Size = new Size( 668, 10 );
            this.Line3D1.TabIndex = 8;
            this.Line3D1.TabStop = false;
            this.Line3D1.Text = "Line3D1";
            // 
            // lblShipDate
            // 
            this.lblShipDate.AutoSize = true;
            this.lblShipDate.Location = new Point( 14, 13 );
            this.lblShipDate.Name = "lblShipDate";
            this.lblShipDate.Size = new Size( 85, 14 );
            this.lblShipDate.TabIndex = 0;
            this.lblShipDate.Text = "Est. Ship Date";
            // 
            // lblShipWait
            // 
            this.lblShipWait.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Right;
            this.lblShipWait.BackColor = Color.FromArgb( 224, 224, 224 );
            this.lblShipWait.Font = new Font( "Tahoma", 9.75F, FontStyle.Bold, GraphicsUnit.Point, 0 );
            this.lblShipWait.ForeColor = Color.Gray;
            this.lblShipWait.Location = new Point( 429, 15 );
            this.lblShipWait.Name = "lblShipWait";
            this.lblShipWait.Size = new Size( 223, 471 );
            this.lblShipWait.TabIndex = 5;
            this.lblShipWait.Text = "Please Wait...";
            this.lblShipWait.TextAlign = ContentAlignment.MiddleCenter;
            // 
            // Label8
            // 
            this.Label8.AutoSize = true;
            this.Label8.Location = new Point( 16, 20 );
            this.Label8.Name = "Label8";
            this.Label8.Size = new Size( 57, 14 );
            this.Label8.TabIndex = 0;
            this.Label8.Text = "Location:";
            // 
            // pageCodes
            // 
            this.pageCodes.Location = new Point( 4, 23 );
            this.pageCodes.Name = "pageCodes";
            this.pageCodes.Padding = new Padding( 3 );
            this.pageCodes.Size = new Size( 375, 209 );
            this.pageCodes.TabIndex = 1;
            this.pageCodes.Text = "Order Codes";
            this.pageCodes.UseVisualStyleBackColor = true;
            // 
            // pageOptions
            // 
            this.pageOptions.Controls.Add( this.lblInstructions );
            this.pageOptions.Controls.Add( this.txtInstructions );
            this.pageOptions.Controls.Add( this.txtGiftComment );
            this.pageOptions.Controls.Add( this.lblGiftComment );
            this.pageOptions.Controls.Add( this.cbFulfillmentLocation );
            this.pageOptions.Controls.Add( this.lblFulfillmentLocation );
            this.pageOptions.Controls.Add( this.cbChannel );
            this.pageOptions.Controls.Add( this.cbIsGift );
            this.pageOptions.Controls.Add( this.lblChannel );
            this.pageOptions.Controls.Add( this.lblComment );
            this.pageOptions.Controls.Add( this.dtShipDate );
            this.pageOptions.Controls.Add( this.txtComment );
            this.pageOptions.Controls.Add( this.lblShipDate );
            this.pageOptions.Location = new Point( 4, 23 );
            this.pageOptions.Name = "pageOptions";
            this.pageOptions.Padding = new Padding( 3 );
            this.pageOptions.Size = new Size( 375, 209 );
            this.pageOptions.TabIndex = 0;
            this.pageOptions.Text = "Order Options";
            this.pageOptions.UseVisualStyleBackColor = true;
            // 
            // tabOrder
            // 
            this.tabOrder.Controls.Add( this.pageOptions );
            this.tabOrder.Controls.Add( this.pageCodes );
            this.tabOrder.Location = new Point( 15, 284 );
            this.tabOrder.Name = "tabOrder";
            this.tabOrder.SelectedIndex = 0;
            this.tabOrder.Size = new Size( 383, 236 );
            this.tabOrder.TabIndex = 3;
            // 
            // Panel1
            // 
            this.Panel1.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.Panel1.BackColor = Color.White;
            this.Panel1.Controls.Add( this.tabOrder );
            this.Panel1.Controls.Add( this.lblShipWait );
            this.Panel1.Controls.Add( this.Label8 );
            this.Panel1.Controls.Add( this.cbShipLocations );
            this.Panel1.Controls.Add( this.destinationGroupBox );
            this.Panel1.Location = new Point( -1, -3 );
            this.Panel1.Margin = new Padding( 0 );
            this.Panel1.Name = "Panel1";
            this.Panel1.Size = new Size( 668, 523 );
            this.Panel1.TabIndex = 9;
            // 
            // cbShipLocations
            // 
            this.cbShipLocations.DropDownStyle = ComboBoxStyle.DropDownList;
            this.cbShipLocations.FormattingEnabled = true;
            this.cbShipLocations.Location = new Point( 77, 17 );
            this.cbShipLocations.Name = "cbShipLocations";
            this.cbShipLocations.Size = new Size( 321, 22 );
            this.cbShipLocations.TabIndex = 1;
            this.cbShipLocations.SelectedIndexChanged += new EventHandler( this.ShippingAddress_SelectedIndexChanged );
            // 
            // shipRateWorker
            // 
            this.shipRateWorker.WorkerSupportsCancellation = true;
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.btnCancel.DialogResult = DialogResult.Cancel;
            this.btnCancel.Location = new Point( 572, 535 );
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new Size( 86, 31 );
            this.btnCancel.TabIndex = 11;
            this.btnCancel.Text = "&Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new EventHandler( this.btnCancel_Click );
            // 
            // btnOK
            // 
            this.btnOK.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.btnOK.Enabled = false;
            this.btnOK.Location = new Point( 480, 535 );
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new Size( 86, 31 );
            this.btnOK.TabIndex = 10;
            this.btnOK.Text = "&OK";
            this.btnOK.UseVisualStyleBackColor = true;
            // 
            // CreateOrder
            // 
            this.AutoScaleDimensions = new SizeF( 7F, 14F );
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size( 668, 595 );
            this.ControlBox = false;
            this.Controls.Add( this.orderTypeGroupBox );
            this.Controls.Add( this.StatusStrip1 );
            this.Controls.Add( this.Line3D1 );
            this.Controls.Add( this.Panel1 );
            this.Controls.Add( this.btnCancel );
            this.Controls.Add( this.btnOK );
            this.Font = new Font( "Tahoma", 9F );
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.Icon = (Icon)resources.GetObject( "$this.Icon" );
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.MinimumSize = new Size( 620, 350 );
            this.Name = "CreateOrder";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.SizeGripStyle = SizeGripStyle.Hide;
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = "lorlaVel Create Order";
            this.Load += new EventHandler( this.CreateOrder_Load );
            this.destinationGroupBox.ResumeLayout( false );
            this.orderTypeGroupBox.ResumeLayout( false );
            this.orderTypeGroupBox.PerformLayout();
            this.StatusStrip1.ResumeLayout( false );
            this.StatusStrip1.PerformLayout();
            this.pageOptions.ResumeLayout( false );
            this.pageOptions.PerformLayout();
            this.tabOrder.ResumeLayout( false );
            this.Panel1.ResumeLayout( false );
            this.Panel1.PerformLayout();
            this.ResumeLayout( false );
            this.PerformLayout();
        }
    }
}
