/*
 * Handles the RMS customer-details hook. After the disabled-hook and database-version checks, it
 * makes sure a customer is selected, offering a search if none is, and shows the POS/ViewCustomer
 * form with the cashier's code and manager flag. It then writes the form's calculated cart back to
 * RMS.
 */
using LorlaVel.POSConnector.Core;
using LorlaVel.POSConnector.RMS.RMSWrappers;
using System;
using System.Windows.Forms;

namespace LorlaVel.POSConnector.RMS.HookProcessing
{
	public class CustomerDetailsHook : LoyaltyEngineHook
	{
		public CustomerDetailsHook(object rmsSession)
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

				using (URLForm form = URLForm.Factory(LoyaltyClient, "POS/ViewCustomer", null))
				{
					if (LoyaltyClient.CurrentCustomer == null || LoyaltyClient.CurrentCustomer.Uid == Guid.Empty)
					{
						ShowFindCustomer();

						// Checked again because the search can end with no customer; returning
						// false then skips the form.
						if (LoyaltyClient.CurrentCustomer == null || LoyaltyClient.CurrentCustomer.Uid == Guid.Empty)
							return false;
					}

					form.CashierCode = Session.Cashier.Number;
					form.IsManager = Session.Cashier.HasPrivilege(POSCashier.Privileges.ManagerRights);

					RMSHelpers.DisplayDialog(form);

					// The cart is applied whatever result the dialog returns.
					SetCalculatedCartToRMS(form.CalculatedCart);

					RMSHelpers.SetFocusToRMS();
					return false;	//on true, RMS will display detail, on false, it just goes thru here again
				}
			}
			catch (Exception ex)
			{
				RMSHelpers.DisplayMessageBox(ShortConnectorTitle, "Exception processing Customer Detail Hook: " + ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}

			RMSHelpers.SetFocusToRMS();
			return true;
		}
	}
}
