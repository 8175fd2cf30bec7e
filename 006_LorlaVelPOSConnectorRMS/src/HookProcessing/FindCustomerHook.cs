/*
 * Handles the RMS find-customer hook. After the same disabled-hook and database-version checks, it
 * shows the POS/FindCustomer form with the cashier's code, the manager flag and CalculateCartAsync
 * as its callback. Only an OK result copies the form's calculated cart into RMS.
 */
using LorlaVel.POSConnector.Core;
using LorlaVel.POSConnector.RMS.RMSWrappers;
using System;
using System.Windows.Forms;

namespace LorlaVel.POSConnector.RMS.HookProcessing
{
	public class FindCustomerHook : LoyaltyEngineHook
	{
		public FindCustomerHook(object rmsSession)
			: base(CompositeRoot.Client, rmsSession)
		{
		}

		public bool Process()
		{
			try
			{
				if (CheckForDisabledHooks())
					return true;

				if (RMSHelpers.CheckForInvalidDbVersion())
					return true;
				DebugHelpers.DisplayMessageBox("Creating URL Form");
				using (URLForm form = URLForm.Factory(LoyaltyClient, "POS/FindCustomer", CalculateCartAsync))
				{
					form.CashierCode = Session.Cashier.Number;
					form.IsManager = Session.Cashier.HasPrivilege(POSCashier.Privileges.ManagerRights);
					DebugHelpers.DisplayMessageBox("Displaying Snippet");
					// Any result other than OK leaves the cart untouched and falls through to
					// return true.
					if (RMSHelpers.DisplayDialog(form) == DialogResult.OK)
					{
						DebugHelpers.DisplayMessageBox("Setting customer to client in Hook");
						SetCalculatedCartToRMS(form.CalculatedCart);
											
						RMSHelpers.SetFocusToRMS();
						return false;
					}
				}
			}
			catch (Exception ex)
			{
				RMSHelpers.DisplayMessageBox(ShortConnectorTitle, "Exception processing Find Customer Hook: " + ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}

			// This is also reached after an exception has been reported.
			RMSHelpers.SetFocusToRMS();
			return true;
		}
	}
}
