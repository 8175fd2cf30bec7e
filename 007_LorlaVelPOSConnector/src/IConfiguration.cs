using System.Windows.Forms;

namespace LorlaVel.POSConnector
{
	public interface IConfiguration
	{
		void UpdateButtonState();
		object RequestExtensionObject(string title);
		/// <summary>
		/// Owner for dialogs, so they open modal over the settings window.
		/// </summary>
		IWin32Window GetOwnerWindow();
	}
}
