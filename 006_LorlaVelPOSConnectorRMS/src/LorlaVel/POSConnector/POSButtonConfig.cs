/*
 * Controls which add-on buttons appear on the point-of-sale screen and whether a customer status
 * window is shown. The page's choices are kept in two places: a flag mask in a machine-wide
 * registry value, which LoadPage reads to set the check boxes, and button rows saved through the
 * RMSButton entity mapper. ProcessOK and the static ConfigureButtons handler both start by
 * deleting every button recognised as this add-on's own. They then append new rows after the last
 * remaining one, giving each the next sequence number. The status window is switched by writing or
 * clearing a file path in the register's display registry key.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Reflection;
using System.IO;
using Microsoft.Win32;

using LorlaVel.VSFramework.Configuration;
using LorlaVel.VSFramework.Entities;
using LorlaVel.VSFramework.Data;
using LorlaVel.VSFramework.Mapper;
using LorlaVel.POSConnector.Core;

namespace LorlaVel.POSConnector
{
    /// <summary>
    /// Registered as an admin-only page that is not exposed to other extensions.
    /// </summary>
    [ExtensionConfigPage("POSButtonConfig", RequireAdmin = true, ExposeToOtherExtensions = false)]
    public class POSButtonConfig
    {
        /// <summary>
        /// Key under HKEY_LOCAL_MACHINE that holds the Hooks mask.
        /// </summary>
        private const string _regKeySettings = @"Software\BeldaVex\RMSEnhancementPack";
        private const string _regValueHooks = "Hooks";
        /// <summary>
        /// Command given to the Internet-type button added for the first check box.
        /// </summary>
        private const string _directorURL = "https://director.loyaltyvendor.example";
        /// <summary>
        /// Display key whose file-name value points at the status window page.
        /// </summary>
        private const string _rmsAppUserHive = @"SOFTWARE\Microsoft\Retail Management System\Store Operations\POSUser\Display";
        private const string _regKeyTransactionWebStatusFilename = "TransactionWebStatusFilename";

        /// <summary>
        /// Flags are powers of two so several combine in one int; for example, Director | Shipping
        /// is 1 + 16 = 17.
        /// </summary>
        enum HookList { None = 0, Director = 1, Discounting = 2, POSConnector = 4, GiftCards = 8, Shipping = 16, EmailRegistration = 32, LoyaltyTender = 64 };

        private IConfiguration _config;
        private TabPage _page;
        private System.Windows.Forms.CheckedListBox _clbButtons;

        public POSButtonConfig(IConfiguration config)
        {
            _config = config;
        }

        public TabPage CreatePage()
        {
            _page = new TabPage();
            _clbButtons = new CheckedListBox();
            _page.SuspendLayout();

            // 
            // _clbButtons
            // 
            _clbButtons.Location = new System.Drawing.Point(30, 30);
            _clbButtons.Name = "clbButtons";
            _clbButtons.Size = new System.Drawing.Size(350, 150);
            _clbButtons.CheckOnClick = true;
            _clbButtons.TabIndex = 0;

            _page.Controls.Add(_clbButtons);
            _page.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            _page.Padding = new Padding(3, 4, 3, 4);
            _page.Name = "tabPOSButtons";
            _page.Text = "POS Buttons";

            _page.ResumeLayout(false);
            _page.PerformLayout();

            return _page;
        }

        /// <summary>
        /// Builds the seven check boxes. When the Hooks value is absent, the mask defaults to
        /// Director, Discounting, POSConnector and Shipping (1 + 2 + 4 + 16 = 23). A stored value
        /// is unboxed straight into the enum, which matches the int that ProcessOK writes. For a
        /// stored 34 (Discounting 2 + EmailRegistration 32), items 2 and 5 start checked.
        /// </summary>
        public void LoadPage()
        {
            RegistryKey registryKlient = Registry.LocalMachine.CreateSubKey(_regKeySettings);
            //read the registry
            object oHooks = registryKlient.GetValue(_regValueHooks);
            HookList hooks = HookList.Director | HookList.Discounting | HookList.POSConnector | HookList.Shipping;
            if (registryKlient.GetValue(_regValueHooks) != null)
            {
                hooks = (HookList)oHooks;
            }
            // Item positions 0 to 6 are the indices ProcessOK tests, and their order (Director,
            // POSConnector, Discounting, Shipping, ...) differs from the flag order.
            _clbButtons.Items.Add("Display 'lorlaVel Director' Button", (hooks & HookList.Director) == HookList.Director);
            _clbButtons.Items.Add("Display 'lorlaVel POS Connector for RMS' Button", (hooks & HookList.POSConnector) == HookList.POSConnector);
            _clbButtons.Items.Add("Display 'lorlaVel Preview Discount' Button", (hooks & HookList.Discounting) == HookList.Discounting);
            _clbButtons.Items.Add("Display 'lorlaVel Shipping' Button", (hooks & HookList.Shipping) == HookList.Shipping);
            _clbButtons.Items.Add("Display 'lorlaVel Loyalty Tender' Button", (hooks & HookList.LoyaltyTender) == HookList.LoyaltyTender);
            _clbButtons.Items.Add("Display 'lorlaVel Email Registration' Button", (hooks & HookList.EmailRegistration) == HookList.EmailRegistration);
            // The last item reflects the status window registry value rather than the mask.
            _clbButtons.Items.Add("Display 'lorlaVel Customer Status' Window", this.IsStatusWindowInstalled());
        }

        /// <summary>
        /// Rebuilds this add-on's buttons from the checked items. Existing add-on buttons are
        /// removed first, so numbering continues after whatever rows remain, and each checked item
        /// adds one button and moves the number on. Example: if the last remaining row has sequence
        /// 7 and items 0 and 3 are checked, the first button gets 8, Shipping gets 9, and the mask
        /// written is 1 + 16 = 17.
        /// </summary>
        public bool ProcessOK()
        {
            string imagePath;

            // Button images are looked up in an Images folder beside the running assembly.
            string imgFolder = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);

            RemoveLorlavelButtons();
            int sequenceNumber = GetNextSequenceNumber();

            HookList actHooks = HookList.None;
            if (_clbButtons.CheckedIndices.Contains(0))
            {
                actHooks |= HookList.Director;
                imagePath = Path.Combine(imgFolder, @"Images\lorlavel-director.gif");
                AddButton(sequenceNumber, ButtonType.Internet, "lorlaVel Director", POSButtonConfig._directorURL, imagePath);
                sequenceNumber++;
            }
            if (_clbButtons.CheckedIndices.Contains(1))
            {
                actHooks |= HookList.POSConnector;
                imagePath = Path.Combine(imgFolder, @"Images\view-customer.gif");
                AddButton(sequenceNumber, ButtonType.External, "Customer View", "LorlaVel.RMSComHooks.POSConnectorHook", imagePath);
                sequenceNumber++;
            }
            if (_clbButtons.CheckedIndices.Contains(2))
            {
                actHooks |= HookList.Discounting;
                imagePath = Path.Combine(imgFolder, @"Images\preview-discount.gif");
                AddButton(sequenceNumber, ButtonType.External, "Calculate Discounts", "LorlaVel.RMSComHooks.CalculateDiscountsHook", imagePath);
                sequenceNumber++;
            }
            if (_clbButtons.CheckedIndices.Contains(3))
            {
                actHooks |= HookList.Shipping;
                imagePath = Path.Combine(imgFolder, @"Images\ship-order.gif");
                AddButton(sequenceNumber, ButtonType.External, "Shipping", "LorlaVel.RMSComHooks.ShippingHook", imagePath);
                sequenceNumber++;
            }
            if (_clbButtons.CheckedIndices.Contains(4))
            {
                actHooks |= HookList.LoyaltyTender;
                imagePath = Path.Combine(imgFolder, @"Images\loyalty-tender.gif");
                AddButton(sequenceNumber, ButtonType.External, "Loyalty Tender", "LorlaVel.RMSComHooks.LoyaltyTenderHook", imagePath);
                sequenceNumber++;
            }
            if (_clbButtons.CheckedIndices.Contains(5))
            {
                actHooks |= HookList.EmailRegistration;
                imagePath = Path.Combine(imgFolder, @"Images\email-registration.gif");
                AddButton(sequenceNumber, ButtonType.External, "Email Registration", "LorlaVel.RMSComHooks.EmailRegistrationHook", imagePath);
                sequenceNumber++;
            }
            //write back to the registry
            RegistryKey registryKlient = Registry.LocalMachine.CreateSubKey(_regKeySettings);
            // The mask is built only from the items actually checked, so the next LoadPage shows
            // the same choices.
            registryKlient.SetValue(_regValueHooks, (int)actHooks);

            // Item 6 is not part of the mask; it installs or clears the status window instead.
            if (_clbButtons.CheckedIndices.Contains(6))
            {
                InstallStatusWindow();
            }
            else
            {
                RemoveStatusWindow();
            }

            return true;
        }

        /// <summary>
        /// The buttons the device profile asks for, each with the caption, handler ProgId and
        /// image it gets.
        /// </summary>
        private static readonly (Func<IDeviceSettings, bool> Wanted, string Caption, string ProgId, string Image)[] _profileButtons =
        {
            (d => d.FindCustomerButton, "Find Customer", "FindCustomerHook", "find-customer.gif"),
            (d => d.CustomerDetailButton, "Customer Details", "CustomerDetailsHook", "view-customer.gif"),
            (d => d.ClearCustomerButton, "Clear Customer", "ClearCustomerHook", "clear-customer.gif"),
            (d => d.QuickSignupButton, "Quick Signup", "QuickSignupHook", "quick-signup.gif"),
            (d => d.QuickEditButton, "Quick Edit", "QuickEditHook", "quick-edit.gif"),
            (d => d.RecordVisitButton, "Record Visit", "RecordVisitHook", "record-visit.gif"),
            (d => d.ApplyCouponButton, "Apply Coupon", "ApplyCouponHook", "apply-coupon.gif"),
            (d => d.CalculateCartButton, "Calculate Discounts", "CalculateDiscountsHook", "preview-discount.gif"),
            (d => d.LoyaltyTenderButton, "Loyalty Tender", "LoyaltyTenderHook", "loyalty-tender.gif"),
            (d => d.CardTenderButton, "Gift Card Tender", "GiftCardTenderHook", "gift-card-tender.gif"),
            (d => d.CardBalanceButton, "Gift Card Balance", "GiftCardBalanceHook", "gift-card-balance.gif"),
            (d => d.CheckInventoryButton, "Check Inventory", "CheckInventoryHook", "check-inventory.gif"),
            (d => d.CreateOrdersButton, "Create Order", "CreateOrderHook", "ship-order.gif"),
            (d => d.TransactionOptionsButton, "Transaction Options", "SalesTransactionOptionsHook", "transaction-options.gif"),
            (d => d.MultStoreReturnButton, "Multi-Store Return", "MultiStoreReturnHook", "multi-store-return.gif"),
            (d => d.ConfigureButton != false, "Configure", "ConfigureHook", "configure.gif"),
        };

        /// <summary>
        /// Registration handler: replaces this add-on's buttons with the ones the registered
        /// device's profile asks for.
        /// </summary>
        public static void ConfigureButtons(object sender, ConnectorRegisteredEventArgs e)
        {
            var settings = e.Client.DeviceSettings;
            // The instance is built with a null configuration, which works because
            // RemoveLorlavelButtons, GetNextSequenceNumber and AddButton never use _config. Only
            // the button rows change here; the Hooks mask and the status window are left as they
            // are.
            var buttons = new POSButtonConfig(null);
            string imgFolder = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);

            buttons.RemoveLorlavelButtons();
            int sequenceNumber = buttons.GetNextSequenceNumber();
            // Buttons are added in table order and unwanted ones are skipped, so sequence numbers
            // stay consecutive. For example, with only Find Customer and Record Visit wanted and a
            // next number of 5, they get 5 and 6.
            foreach (var button in _profileButtons)
            {
                if (!button.Wanted(settings))
                    continue;
                // Each handler ProgId gets the shared namespace prefix, and each image path points
                // into the Images folder beside the assembly.
                buttons.AddButton(sequenceNumber, ButtonType.External, button.Caption, "LorlaVel.RMSComHooks." + button.ProgId, Path.Combine(imgFolder, @"Images\" + button.Image));
                sequenceNumber++;
            }
        }

        /// <summary>
        /// Returns one more than the sequence number of the last row in the order GetAll returns
        /// them, or 0 when there are no buttons.
        /// </summary>
        int GetNextSequenceNumber()
        {
            int sequenceNumber = 0;
            List<RMSButton> buttonList = DBEntityMapper.GetMapper<RMSButton>().GetAll<RMSButton>();
            if (buttonList.Count > 0)
                sequenceNumber = buttonList[buttonList.Count - 1].SequenceNumber + 1;

            return sequenceNumber;
        }

        /// <summary>
        /// The url argument carries either a web address (Internet type) or a handler ProgId
        /// (External type). The type is set after creation, and the row is saved at once.
        /// </summary>
        void AddButton(int sequenceNumber, ButtonType type, string title, string url, string imagePath)
        {
            RMSButton newItem = RMSButton.CreateRMSButton(sequenceNumber, url, title, imagePath);
            newItem.Type = type;

            DBEntityMapper.GetMapper<RMSButton>().Save(newItem);
        }

        /// <summary>
        /// Deletes every button whose command, compared in lower case, contains one of the listed
        /// markers, including the handler prefix AddButton callers use. A web command is also
        /// deleted when it is an http or https address on one of the two listed hosts. Buttons
        /// matching none of these are left in place.
        /// </summary>
        void RemoveLorlavelButtons()
        {
            DBEntityMapper buttonMapper = DBEntityMapper.GetMapper<RMSButton>();

            List<RMSButton> buttonList = buttonMapper.GetAll<RMSButton>();

            foreach (RMSButton button in buttonList)
            {
                string command = button.Command.ToLower();

                if (command.Contains("beldavex") || command.Contains("evtrmshooks") || command.Contains("lorlavel.rmshooks") || command.Contains("lorlavel.rmscomhooks") ||
                    ((command.Contains("http://") || command.Contains("https://")) && (command.Contains("legacyvendor.example") || command.Contains("loyaltyvendor.example"))))
                {
                    buttonMapper.DeleteEntity(button, false);
                }
            }
        }

        /// <summary>
        /// Points the display key's file-name value at status.htm in the Images folder beside the
        /// assembly.
        /// </summary>
        private void InstallStatusWindow()
        {
            string imgFolder = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            string statusWindowHTMLPath = Path.Combine(imgFolder, @"Images\status.htm");

            RegistryKey registryKlient = Registry.LocalMachine.CreateSubKey(_rmsAppUserHive);
            registryKlient.SetValue(_regKeyTransactionWebStatusFilename, statusWindowHTMLPath);

        }

        /// <summary>
        /// Clears the value only when it points at this add-on's page, so a page set by anything
        /// else is kept.
        /// </summary>
        private void RemoveStatusWindow()
        {
            if (this.IsStatusWindowInstalled())
            {
                RegistryKey registryKlient = Registry.LocalMachine.CreateSubKey(_rmsAppUserHive);
                registryKlient.SetValue(_regKeyTransactionWebStatusFilename, "");
            }
        }

        /// <summary>
        /// True only when the value is a string exactly equal to the expected path. String equality
        /// here is case-sensitive, so a path differing only in letter case counts as not installed.
        /// </summary>
        private bool IsStatusWindowInstalled()
        {
            string imgFolder = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            string statusWindowHTMLPath = Path.Combine(imgFolder, @"Images\status.htm");

            RegistryKey registryKlient = Registry.LocalMachine.CreateSubKey(_rmsAppUserHive);
            object filenameValue = registryKlient.GetValue(_regKeyTransactionWebStatusFilename);

            return filenameValue != null && filenameValue is string && filenameValue.Equals(statusWindowHTMLPath);
        }
    }
}
