/*
 * Host services a configuration page calls: owner window and form, accept button, state refresh,
 * change notice.
 */
using System.Windows.Forms;

namespace LorlaVel.POSConnector.Core
{
	public interface IConfiguration
	{
		void UpdateButtonState();
		object RequestExtensionObject(string title);
		IWin32Window GetOwnerWindow();
		Form GetOwnerForm();
		void ConfigChanged();
		void SetAcceptButton(Button button);
	}
}
