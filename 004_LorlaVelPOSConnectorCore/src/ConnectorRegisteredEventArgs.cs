/*
 * Deferrable event arguments carrying the registered loyalty client and owner window; only this
 * assembly creates them.
 */
using System.Windows.Forms;

namespace LorlaVel.POSConnector.Core
{
	public sealed class ConnectorRegisteredEventArgs : AsyncEventArgs
	{
		public ILoyaltyClient Client { get; }
		public IWin32Window Window { get; }

		internal ConnectorRegisteredEventArgs(ILoyaltyClient client, IWin32Window window)
		{
			Client = client;
			Window = window;
		}
	}
}
