using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using lorlaVel.Connectors.LoyaltyEngine;
using lorlaVel.Connectors.LoyaltyEngine.Entities;
using lorlaVel.Entities;
using LorlaVel.POSConnector.Core;
using LorlaVel.POSConnector.RMS.RMSWrappers;

namespace LorlaVel.POSConnector.RMS.HookProcessing
{
  /// <summary>
  /// Base of the hooks that calculate the RMS transaction as a loyalty cart: it builds the cart
  /// from the transaction, calculates it, and writes the calculated prices, discounts and customer
  /// back into the transaction.
  /// </summary>
  public abstract class LoyaltyEngineHook : BaseHook
  {
    protected LoyaltyEngineHook(ILoyaltyClient client, object rmsSession)
      : base(client, rmsSession)
    {
    }

    /// <summary>
    /// The current cart of the client, with one line per transaction entry. Each line carries the
    /// entry key, so the calculated line finds its way back to the entry.
    /// </summary>
    protected async Task<CalculateCartCommand> BuildCalculateCartCommandAsync()
    {
      var cart = new Cart
      {
        Uid = LoyaltyClient.CurrentCartUid,
        ChannelCode = (await GetChannelAsync().ConfigureAwait(false))?.Code,
        Customer = LoyaltyClient.CurrentCustomer,
        CashierCode = Session.Cashier.Number,
        ReferenceNumber = Session.Transaction.ReferenceNumber,
        Comment = Session.Transaction.Comment,
        CouponCodes = GetAdditionalCouponCodes(),
        Lines = BuildCartLines()
      };
      return new CalculateCartCommand { Uid = Guid.NewGuid(), Cart = cart };
    }

    private IList<CartLine> BuildCartLines()
    {
      return Session.Transaction.Entries
        .Select(entry => new CartLine
        {
          ExternalKey = entry.Key,
          ProductCode = entry.Item.LookupCode,
          ProductName = entry.Description,
          Quantity = IsWorkOrder ? entry.QuantityOnOrder : entry.QuantityPurchased,
          Price = entry.FullPrice
        })
        .ToList();
    }

    protected async Task<CalculatedCart> CalculateCartAsync(CancellationToken? token)
    {
      var command = await BuildCalculateCartCommandAsync().ConfigureAwait(false);
      return await LoyaltyClient.LoyaltyService.CartResource.CalculateAsync(command, token).ConfigureAwait(false);
    }

    /// <summary>
    /// Writes a calculated cart into the RMS transaction: the cart's customer becomes the
    /// transaction's customer, and each entry gets the engine's unit price, the line's per-unit
    /// discount and order discount share as its discount, and the discount's reason code. Entries
    /// without a line are left alone.
    /// </summary>
    protected void SetCalculatedCartToRMS(CalculatedCart calculatedCart)
    {
      if (calculatedCart?.Cart == null)
        return;

      var customer = calculatedCart.Cart.Customer;
      if (customer != null && customer.Uid != Guid.Empty)
      {
        LoyaltyClient.SetCurrentCustomer(customer);
        CustomerMapping.SetCustomerToTransaction(Session, LoyaltyClient, customer);
      }

      var lines = calculatedCart.Cart.Lines ?? new List<CartLine>();
      foreach (var entry in Session.Transaction.Entries)
      {
        var line = lines.FirstOrDefault(l => l.ExternalKey == entry.Key);
        if (line == null)
          continue;

        entry.Price = line.SalePrice;
        entry.Discount = line.SalePrice - line.NetPrice;
        if (entry.Discount != 0)
          entry.SetDiscountReason(Session, line.DiscountReasonCode);
      }
    }

    /// <summary>
    /// Shows the alerts and asks whether to go on. No alerts means go on.
    /// </summary>
    protected bool DisplayAlerts(IEnumerable<Alert> alerts)
    {
      var messages = alerts?.Where(a => a?.Message != null).SelectMany(a => a.Message).ToList();
      if (messages == null || messages.Count == 0)
        return true;

      var text = new StringBuilder();
      foreach (var message in messages)
        text.AppendLine(message);
      text.AppendLine();
      text.Append("Continue with this transaction?");
      return RMSHelpers.DisplayMessageBox(ShortConnectorTitle, text.ToString(), MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) == DialogResult.Yes;
    }

    /// <summary>
    /// Calculates the discounts of the transaction and writes them into RMS. A calculation that
    /// ends without a cart stops the caller, unless it left the client offline or bypassed.
    /// </summary>
    protected bool ProcessLoyalty(bool automated)
    {
      var calculatedCart = CalculateDiscounts(automated, BuildCalculateCartCommandAsync);
      if (calculatedCart == null)
        return !LoyaltyClient.EnabledAndOnline || LoyaltyClient.BypassCurrentTransaction;

      SetCalculatedCartToRMS(calculatedCart);
      return true;
    }

    /// <summary>
    /// False only when the device requires a customer and neither a loyalty customer nor an
    /// offline loyalty reference is on the transaction.
    /// </summary>
    protected bool CheckRequiredCustomer()
    {
      if (!LoyaltyClient.DeviceSettings.RequireCustomerOnTransaction)
        return true;

      if (LoyaltyClient.CurrentCustomer != null)
        return true;

      return (!LoyaltyClient.EnabledAndOnline || LoyaltyClient.BypassCurrentTransaction) &&
             !string.IsNullOrWhiteSpace(GetTransInfo().LoyaltyReferenceNumber);
    }
  }
}
