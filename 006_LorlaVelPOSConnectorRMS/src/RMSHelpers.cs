/*
 * Shared helpers for the register integration. They provide a cached database version check that
 * warns the user and gates the hooks, and message boxes and dialogs owned by the register's main
 * window when that window can be found. They also return focus to the register's grid, test for
 * manager privilege, and test whether a transaction line is the configured shipping or sales-tax
 * item. A failed version check shows its warning through DisplayMessageBox, which looks up the
 * owner window on each call. Line tests compare trimmed lookup codes against the loyalty client's
 * device settings without regard to case.
 */
using System;
using System.Windows.Forms;
using System.Text;

using VSCHelpers = LorlaVel.VSFramework;
using LorlaVel.VSFramework.Base.Data;
using LorlaVel.POSConnector.Core;
using LorlaVel.POSConnector.RMS.RMSWrappers;
using LorlaVel.VSFramework;

namespace LorlaVel.POSConnector.RMS
{
    public static class RMSHelpers
    {
        public const string FullConnectorTitle = "lorlaVel POS Connector for RMS";
        public const string ShortConnectorTitle = "lorlaVel POS Connector";
        /// <summary>
        /// Null until the first check; once true it is kept, while false makes the next call query
        /// the database again.
        /// </summary>
        private static bool? _isDbVersionCurrent = null;
        private static bool _hooksDisabledForDbVersion = false;
        public static bool HooksDisabledForDbVersion { get; set; } = false;

        /// <summary>
        /// True only when HooksDisabledForDbVersion is set and the version check fails; with the
        /// flag cleared the database is not queried at all.
        /// </summary>
        public static bool CheckForInvalidDbVersion()
        {
            if (HooksDisabledForDbVersion && !IsDbVersionCurrent())
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Runs the database check when no result is cached or the last result was false, so an
        /// outdated database shows the warning again on each call until it is updated. The out
        /// values fill the message with the required and current versions in major.minor.build
        /// form.
        /// </summary>
        public static bool IsDbVersionCurrent()
        {
            if (!_isDbVersionCurrent.HasValue || !_isDbVersionCurrent.Value)
            {
                int major, minor, build, reqMajor, reqMinor, reqBuild;
                _isDbVersionCurrent = DataConnector.Current.CheckVersion(out major, out minor, out build, out reqMajor, out reqMinor, out reqBuild);
                if (!_isDbVersionCurrent.Value)
                {
                    StringBuilder msg = new StringBuilder();
                    msg.AppendFormat("LorlaVel POS Connector requires database version {0}.{1}.{2}.  Current version {3}.{4}.{5} is not supported.", reqMajor,
                        reqMinor, reqBuild, major, minor, build);
                    msg.AppendLine();
                    msg.Append("Update the database from the POS Connector Configuration - Database Tab.  lorlaVel POS Connector is disabled.");
                    DisplayMessageBox(ShortConnectorTitle, msg.ToString(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }

            return _isDbVersionCurrent.Value;
        }

        /// <summary>
        /// Looks up the owner window on each call, so a register window that opens or closes later
        /// is picked up.
        /// </summary>
        public static DialogResult DisplayMessageBox(string title, string msg, MessageBoxButtons buttons, MessageBoxIcon icon)
        {
            IWin32Window parent = RMSHelpers.GetRMSParentWindow();
            return MessageBox.Show(parent, msg, title, buttons, icon);
        }

        public static DialogResult DisplayDialog(Form frm)
        {
            IWin32Window parent = RMSHelpers.GetRMSParentWindow();
            return frm.ShowDialog(parent);
        }

        /// <summary>
        /// Null when the register window is not found, so dialogs and message boxes open without
        /// an owner (an owner with a zero handle makes MessageBox fail on Mono).
        /// </summary>
        public static IWin32Window GetRMSParentWindow()
        {
            IntPtr hwnd = FindRMSParentWindow();
            return hwnd == IntPtr.Zero ? null : new Win32Window(hwnd);
        }

        /// <summary>
        /// The register window as the owner for windows of the loyalty client.
        /// </summary>
        public static IWin32Window GetNativeRMSParentWindow()
        {
            return GetRMSParentWindow();
        }

        /// <summary>
        /// Returns IntPtr.Zero when no window with this class name and title exists, and both
        /// callers check for that.
        /// </summary>
        private static IntPtr FindRMSParentWindow()
        {
            return VSCHelpers.WindowsHelper.FindWindow("ThunderRT6FormDC", "Store Operations POS");
        }

        /// <summary>
        /// Does nothing when the register window is missing. Otherwise it brings the window
        /// forward, then gives focus to the first child found, trying the first class name before
        /// VSFlexGrid; if neither is found, focus stays on the window.
        /// </summary>
        public static void SetFocusToRMS()
        {
            IntPtr hwnd = FindRMSParentWindow();
            if (hwnd != IntPtr.Zero)
            {
                    // file grid is the main window for transactions.
                    VSCHelpers.WindowsHelper.SetForegroundWindow(hwnd);
                    IntPtr child = VSCHelpers.WindowsHelper.FindChildWindow(hwnd, "ATL:1004F9A0");
                if (child == IntPtr.Zero)
                {
                    child = VSCHelpers.WindowsHelper.FindChildWindow(hwnd, "VSFlexGrid");
                }
                if (child != IntPtr.Zero)
                {
                    VSCHelpers.WindowsHelper.SetFocus(child);
                }
            }
        }

        /// <summary>
        /// Takes the cashier from the session and asks the register whether it holds ManagerRights.
        /// </summary>
        public static bool CashierIsManager(POSSession session)
        {
            return session.Cashier.HasPrivilege(POSCashier.Privileges.ManagerRights);
        }


        /// <summary>
        /// Gives the same answer as IsShippingOrTaxLine: true when the line's item is the shipping
        /// item or the sales-tax item.
        /// </summary>
        public static bool IsLorlaVelLine(ILoyaltyClient client, POSTransactionEntry entry)
        {
            var itemLookupCode = entry.Item.LookupCode.Trim();
            if (IsShippingCode(client, itemLookupCode))
            {
                return true;
            }
            if (IsTaxCode(client, itemLookupCode))
            {
                return true;
            }
            return false;
        }

        public static bool IsShippingOrTaxLine(ILoyaltyClient client, POSTransactionEntry entry)
        {
            var itemLookupCode = entry.Item.LookupCode.Trim();
            return IsShippingOrTaxCode(client, itemLookupCode);
        }

        public static bool IsShippingLine(ILoyaltyClient client, POSTransactionEntry entry)
        {
            var itemLookupCode = entry.Item.LookupCode.Trim();
            return IsShippingCode(client, itemLookupCode);
        }
        public static bool IsTaxLine(ILoyaltyClient client, POSTransactionEntry entry)
        {
            var itemLookupCode = entry.Item.LookupCode.Trim();
            return IsTaxCode(client, itemLookupCode);
        }
        public static bool IsShippingOrTaxCode(ILoyaltyClient client, string lookupCode)
        {
            if (IsShippingCode(client, lookupCode))
            {
                return true;
            }
            if (IsTaxCode(client, lookupCode))
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Trims the lookup code but not the configured code, and compares ignoring case; for
        /// example " ship " matches a setting of "SHIP", while a setting with its own trailing
        /// space never matches.
        /// </summary>
        public static bool IsShippingCode(ILoyaltyClient client, string lookupCode)
        {
            return string.Equals(lookupCode.Trim(), client.DeviceSettings.ShipServiceLookupCode, StringComparison.InvariantCultureIgnoreCase);
        }
        public static bool IsTaxCode(ILoyaltyClient client, string lookupCode)
        {
            return string.Equals(lookupCode.Trim(), client.DeviceSettings.SalesTaxLookupCode, StringComparison.InvariantCultureIgnoreCase);
        }
    }

    /// <summary>
    /// Lets a raw window handle serve as the owner argument of MessageBox.Show and Form.ShowDialog.
    /// </summary>
    public class Win32Window : IWin32Window
    {
        public IntPtr Handle { get; }
        public Win32Window(IntPtr hwnd)
        {
            this.Handle = hwnd;
        }
    }
}
