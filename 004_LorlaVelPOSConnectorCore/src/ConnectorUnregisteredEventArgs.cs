/*
 * Deferrable event arguments carrying only the owner window, created within this assembly.
 */
using System.Windows.Forms;

namespace LorlaVel.POSConnector.Core
{
	public sealed class ConnectorUnregisteredEventArgs : AsyncEventArgs
	{
		public IWin32Window Window { get; }

		internal ConnectorUnregisteredEventArgs(IWin32Window window)
		{
			Window = window;
		}
	}
}
