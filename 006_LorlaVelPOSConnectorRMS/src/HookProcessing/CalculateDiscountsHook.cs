using System;
using System.Windows.Forms;

namespace LorlaVel.POSConnector.RMS.HookProcessing
{
  /// <summary>
  /// The calculate discounts button: the cart is calculated, the discounts shown (with coupons,
  /// exclusions and preview), and on OK the calculated cart is written into the transaction.
  /// </summary>
  public class CalculateDiscountsHook : LoyaltyEngineHook
  {
    public CalculateDiscountsHook(object rmsSession) : base(CompositeRoot.Client, rmsSession) { }

    public bool Process()
    {
      try
      {
        if (CheckForDisabledHooks())
          return true;

        if (RMSHelpers.CheckForInvalidDbVersion())
          return true;

        var calculatedCart = CalculateDiscounts(false, BuildCalculateCartCommandAsync);
        if (calculatedCart != null)
        {
          SetCalculatedCartToRMS(calculatedCart);
          RMSHelpers.SetFocusToRMS();
          return false;
        }
      }
      catch (Exception ex)
      {
        RMSHelpers.DisplayMessageBox(ShortConnectorTitle, "Exception processing Calculate Discounts Hook: " + ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Error);
      }
      RMSHelpers.SetFocusToRMS();
      return true;
    }
  }
}
