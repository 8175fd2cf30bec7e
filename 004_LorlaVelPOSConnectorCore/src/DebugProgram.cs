/*
 * Debug-only UI helpers: message boxes and dialogs appear, owned by the POS main window, only when
 * a file named Debug.On sits beside this assembly. Otherwise the caller's default result comes
 * back and nothing is shown. Win32Window wraps a raw window handle so it can serve as a dialog
 * owner.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using lorlaVel.Utilities;
using LorlaVel.VSFramework;

namespace LorlaVel.POSConnector.Core
{
	public static class DebugHelpers
	{
		public const string ShortConnectorTitle = "lorlaVel POS Connector - Info Message";

		static bool? _debugEnabled;
		static bool DebugEnabled
		{
			get
			{
				// Checked once and cached; any error while locating the file counts as disabled.
				if(_debugEnabled == null)
				{
					try
					{
						var debugFile = Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "Debug.On");
						_debugEnabled = File.Exists(debugFile);
					}
					catch
					{
						_debugEnabled = false;
					}
				}

				return _debugEnabled.Value;
			}
		}

		public static DialogResult DisplayMessageBox(string msg, string title = ShortConnectorTitle, MessageBoxButtons buttons = MessageBoxButtons.OK, MessageBoxIcon icon = MessageBoxIcon.Information, DialogResult defaultResult = DialogResult.OK)
		{
			if (!DebugEnabled) return defaultResult;
			// When the box is shown, the user's choice is returned and defaultResult is ignored.
			return MessageBox.Show(GetRMSParentWindow(), msg, title, buttons, icon);
		}

		public static DialogResult DisplayDialog(Form frm, DialogResult defaultResult = DialogResult.OK)
		{
			if (!DebugEnabled) return defaultResult;
			var parent = GetRMSParentWindow();
			return frm.ShowDialog(parent);
		}

		public static IWin32Window GetRMSParentWindow()
		{
			return new Win32Window(FindRMSParentWindow());
		}

		static IntPtr FindRMSParentWindow()
		{
			return WindowsHelper.FindWindow("ThunderRT6FormDC", "Store Operations POS");
		}
	}

	public class Win32Window : IWin32Window
	{
		public IntPtr Handle { get; }
		public Win32Window(IntPtr hwnd) => Handle = hwnd;
	}
}
