/*
 * Base class for RMS POS hooks that connects an RMS session to the loyalty client and gives
 * derived hooks shared helpers. The constructor wraps the RMS session object in a POSSession.
 * Every helper then reads or edits Session.Transaction, or calls the loyalty service through
 * LoyaltyClient. Cart work runs through modal dialogs shown by RMSHelpers.DisplayDialog. In those
 * dialogs an Abort result triggers LoyaltyClient.FailOver, a Cancel result reports any captured
 * error, and both return null, so callers must check for it. Hooks usually call
 * CheckForDisabledHooks first and stop when it returns true.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using System.Windows.Forms;
using lorlaVel.Connectors.LoyaltyEngine;
using lorlaVel.Utilities;
using LorlaVel.POSConnector.Core;
using LorlaVel.POSConnector.RMS.Dialogs;
using LorlaVel.POSConnector.RMS.RMSWrappers;
using LorlaVel.VSFramework;
using LorlaVel.VSFramework.Entities;
using LorlaVel.VSFramework.Logging;
using LorlaVel.VSFramework.Mapper;
using LorlaVel.VSFramework.OrderProcessing;
using System.Threading;

namespace LorlaVel.POSConnector.RMS.HookProcessing
{
  public abstract class BaseHook
  {
    /// <summary>
    /// The coupon-code session variable is split only on commas.
    /// </summary>
    private static readonly char[] Separator = new[] { ',' };

    public const string FullConnectorTitle = "lorlaVel POS Connector for RMS";
    public const string ShortConnectorTitle = "lorlaVel POS Connector";

    /// <summary>
    /// This flag is static, so every hook instance in the process shares it, and only derived hooks
    /// can set it.
    /// </summary>
    public static bool CompletingTransaction { get; protected set; }

    #region Construction

    protected BaseHook(ILoyaltyClient client, object rmsSession)
    {
      // A null client throws here, before the session is wrapped.
      lorlaVel.Utilities.Guard.NotNull(client, nameof(client));
      
      LoyaltyClient = client;
      Session = POSSession.FromRMSObject(rmsSession);
    }

    #endregion

    #region Properties

    protected POSSession Session { get; private set; }
    protected ILoyaltyClient LoyaltyClient { get; private set; }

    /// <summary>
    /// True only for a work order started fresh rather than recalled. CreateEntryIfNeeded and
    /// FindEntryForLookupCode use it to choose between quantity on order and quantity purchased.
    /// </summary>
    protected bool IsWorkOrder => Session.Transaction != null && Session.Transaction.TransactionType == POSTransaction.TransactionTypes.WorkOrder && Session.Transaction.RecallType == POSTransaction.RecallTypes.None;
    #endregion

    #region Methods

    #region Properties

    /// <summary>
    /// Splits the configured session variable on commas, drops empty pieces and trims each code, so
    /// "A1, B2,,C3" gives A1, B2, C3. A null or blank value gives an empty list, never null.
    /// </summary>
    protected IList<string> GetAdditionalCouponCodes()
    {
      var couponCodesStr = GetCouponCodesFromSessionVariable();
      return string.IsNullOrWhiteSpace(couponCodesStr) ?
          new List<string>(0) :
          couponCodesStr.Split(Separator, StringSplitOptions.RemoveEmptyEntries).Select(c => c.Trim()).ToList();
    }

    private string GetCouponCodesFromSessionVariable()
    {
      // A setting of 0 means no session variable is configured. A variable whose value is not a
      // string also yields null through the as cast.
      return LoyaltyClient.DeviceSettings.CouponCodeSessionVariable == 0 ? null :
          Session.Variable(LoyaltyClient.DeviceSettings.CouponCodeSessionVariable) as string;
    }

    #endregion

    /// <summary>
    /// Returns true when the hook should stop because loyalty is unavailable. When loyalty is
    /// enabled but offline, it registers again and returns false if that brings the client online.
    /// Otherwise, including when loyalty is disabled, it shows the offline message, returns focus
    /// to RMS and returns true.
    /// </summary>
    protected bool CheckForDisabledHooks()
    {
      //short cut to check if lorlavel is working
      if (LoyaltyClient.EnabledAndOnline)
        return false;

      //connect to DB if losing connection.
      if (LoyaltyClient.Enabled && !LoyaltyClient.Online)
      {
        Registration.Register(LoyaltyClient, RMSHelpers.GetRMSParentWindow());

        if (LoyaltyClient.Online)
          return false;
      }

      MessageBox.Show($"lorlaVel POS Customer Loyalty is not available in offline mode.{Environment.NewLine}{Environment.NewLine}" +
                      "When database access is restored, enable lorlaVel POS Customer Loyalty from the Configure Button.", "lorlaVel POS Customer Loyalty",
        MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
      RMSHelpers.SetFocusToRMS();
      return true;
    }

    protected void LogProcessTime(string hookType, DateTime startTime)
    {
      // Elapsed time is measured against local DateTime.Now, so startTime should also come from
      // DateTime.Now.
      var processTime = DateTime.Now.Subtract(startTime);
      Logger.LogTrace($"{hookType} (ProcessTime = {processTime})");
    }

    /// <summary>
    /// These two helpers work on the shared POSTransInfo.Current, not on this hook's Session.
    /// </summary>
    protected static POSTransInfo GetTransInfo()
    {
      return POSTransInfo.Current;
    }
    protected static void InitializeTransInfo(bool blankHeader=false)
    {
      POSTransInfo.InitializeCurrent(blankHeader);
    }

    /// <summary>
    /// Shows the resolver dialog for the given account. Only a Resolved status changes the client's
    /// current customer, but the resolution is returned in every case so the caller can inspect its
    /// status.
    /// </summary>
    protected CustomerResolution ResolveCustomer(string accountNumber)
    {
      //Attempt to resolve the RMS account
      using (var resolver = new CustomerResolver(LoyaltyClient))
      {
        resolver.AccountNumber = accountNumber;
        RMSHelpers.DisplayDialog(resolver);
        if (resolver.Resolution.Status == CustomerResolution.ResolutionStatus.Resolved)
          LoyaltyClient.SetCurrentCustomer(resolver.Resolution.Customer);
        return resolver.Resolution;
      }
    }

    /// <summary>
    /// When CheckEnabledAndOnline returns true, the find-customer form is skipped and Cancel is
    /// returned. Otherwise the form's result is returned, except that Cancel becomes OK after the
    /// customer is resynced.
    /// </summary>
    protected virtual DialogResult ShowFindCustomer()
    {
      var owner = RMSHelpers.GetRMSParentWindow();
      if (LoyaltyClient.CheckEnabledAndOnline(owner))
        return DialogResult.Cancel;

      //Attempt to resolve the RMS account
      using (var findCustomer = URLForm.Factory(LoyaltyClient, "POS/FindCustomer"))
      {
        findCustomer.CashierCode = Session.Cashier.Number;
        findCustomer.IsManager = RMSHelpers.CashierIsManager(Session);
        var dialogResult = RMSHelpers.DisplayDialog(findCustomer);
        if (dialogResult == DialogResult.Cancel)
        {
          // When the dialog was closed make sure that the POS is in sync with RMS.
          var cart = AsyncHelper.RunSync(() => LoyaltyClient.LoyaltyService.CartResource.GetAsync(LoyaltyClient.CurrentCartUid));
          // Check to make sure that the customer guid is not empty. The GUID will be empty when a customer is not attached.
          if (cart?.Cart?.Customer != null && (cart?.Cart?.Customer.Uid != Guid.Empty))
          {
            LoyaltyClient.SetCurrentCustomer(cart.Cart.Customer);
            // Copies the service-side customer onto the RMS transaction so both sides show the
            // same customer.
            CustomerMapping.SetCustomerToTransaction(Session, LoyaltyClient, LoyaltyClient.CurrentCustomer);
          }
          RMSHelpers.SetFocusToRMS();
          return DialogResult.OK;
        }
        return dialogResult;
      }
    }

    /// <summary>
    /// A blank key returns null without scanning; otherwise the first entry whose Key matches
    /// exactly is returned.
    /// </summary>
    protected POSTransactionEntry FindEntryFromKey(string key)
    {
      if (string.IsNullOrWhiteSpace(key))
        return null;
      var entry = Session.Transaction.Entries.FirstOrDefault(e => e.Key == key);
      return entry;
    }

    protected void RemoveEntry(POSTransactionEntry entry)
    {
      if (entry == null) return;
      try
      {
        // A cashier without the deletion privilege gets the line zeroed instead of removed. A
        // PermissionException from either path is reported with the item's lookup code.
        if (!Session.Cashier.HasPrivilege(POSCashier.Privileges.AllowTransactionEntryDeletion))
          entry.QuantityPurchased = 0;
        else
          Session.Transaction.RemoveEntry(entry);
      }
      catch (PermissionException)
      {
        MessageBox.Show("Cashier doesn't have privileges to delete or clear the item " + entry.Item.LookupCode, ShortConnectorTitle, MessageBoxButtons.OK);
      }
    }
    /// <summary>
    /// Reuses an existing live entry for the lookup code, so repeated calls add no duplicate lines;
    /// otherwise it creates one. The quantity goes to on-order for a work order and to purchased
    /// otherwise: quantity 2 on a work order creates an entry with 0 purchased and 2 on order. The
    /// result can be null when creation returns null.
    /// </summary>
    protected POSTransactionEntry CreateEntryIfNeeded(string lookupCode, decimal quantity, decimal fullPrice)
    {
      //check to see if they already have a row in the transaction for a discount
      var entry = FindEntryForLookupCode(lookupCode);

      if (entry == null)
      {
        var quantityPurchased = 0m;
        var quantityOnOrder = 0m;
        if (IsWorkOrder)
          quantityOnOrder = quantity;
        else
          quantityPurchased = quantity;
        entry = Session.Transaction.CreateEntry(lookupCode, quantityPurchased, quantityOnOrder, fullPrice);
        // The Retail price source is set only on a newly created entry; a reused entry keeps its
        // own.
        if (entry != null)
          entry.PriceSource = POSTransactionEntry.PriceSourceCode.Retail;
      }

      return entry;
    }

    /// <summary>
    /// The commit carries a fresh command Uid, the client's current cart and the RMS transaction
    /// number as external id.
    /// </summary>
    protected CommitCartCommand BuildCartCommitment()
    {
      var command = new CommitCartCommand();
      command.Uid = Guid.NewGuid();
      command.CartUid = LoyaltyClient.CurrentCartUid;
      // Tenders whose AmountIn equals AmountOut net to zero and are left out of the payments.
      command.Payments = GetPayments(Session.Transaction.Tenders.Where(c=>c.AmountIn != c.AmountOut));
      command.CartSourceExternalId = Session.Transaction.TransactionNumber.ToString();
      return command;
    }

    /// <summary>
    /// Each tender's RMS code is loaded by TenderId through the entity mapper. The payment amount
    /// is AmountIn minus AmountOut, so 50 in and 10 out gives 40, and every payment is marked as
    /// captured.
    /// </summary>
    private IList<CartPayment> GetPayments(IEnumerable<POSTender> tenders)
    {
      var payments = new List<CartPayment>();
      var mapper = DBEntityMapper.GetMapper<RMSTender>();
      foreach (var tender in tenders)
      {

        var rmsTender = (RMSTender)mapper.Load(tender.TenderId);
        var payment = new CartPayment
        {
          Captured = true,
          Amount = tender.AmountIn - tender.AmountOut,
          TenderCode = rmsTender.Code
        };
        payments.Add(payment);
      }
      return payments;
    }

    protected TransactionLine FindTransactionLineByKey(IEnumerable<TransactionLine> lines, string key)
    {
      // Exact, case-sensitive match on ExternalKey; returns null when no line matches.
      return lines.FirstOrDefault(l => l.ExternalKey == key);
    }

    /// <summary>
    /// Counts entries with the shipping service lookup code and entries with the sales tax lookup
    /// code, then sums them. The result is true only when the total is exactly 2: one shipping line
    /// plus one tax line gives 1 + 1 = 2.
    /// </summary>
    protected bool IsShippingOrder()
    {
      var entriesCount = Session.Transaction.Entries
        .Where(e => e.Item.LookupCode == LoyaltyClient.DeviceSettings.ShipServiceLookupCode)
        .Count() + 
        Session.Transaction.Entries
        .Where(e => e.Item.LookupCode == LoyaltyClient.DeviceSettings.SalesTaxLookupCode)
        .Count();

      return entriesCount == 2;
    }

    public static bool IsLookupCodeMatchForEntry(POSTransactionEntry entry, string lookupCode)
    {
      // Uses an invariant-culture, case-insensitive comparison, so "abc" matches "ABC".
      return string.Compare(lookupCode, entry.Item.LookupCode, StringComparison.InvariantCultureIgnoreCase) == 0;
    }

    private POSTransactionEntry FindEntryForLookupCode(string lookupCode)
    {
      // Only entries with a non-zero quantity count: on order for work orders, purchased
      // otherwise. A sale line zeroed by RemoveEntry is therefore not reused.
      return Session.Transaction.Entries.Where(e => IsWorkOrder ? e.QuantityOnOrder != 0 : e.QuantityPurchased != 0).FirstOrDefault(e => IsLookupCodeMatchForEntry(e, lookupCode));
    }

    public bool IsGiftCardItemLine(POSTransactionEntry entry)
    {
      // The lookup code is trimmed, then prefix-matched case-insensitively against the configured
      // activation and increment codes.
      var lookupCode = entry.Item.LookupCode.Trim();
      return IsGiftCardActivationCode(lookupCode) || IsGiftCardIncrementCode(lookupCode);
    }

    protected bool IsGiftCardActivationCode(string lookupCode)
    {
      return lookupCode.StartsWith(LoyaltyClient.DeviceSettings.GiftCardActivateLookupCode, StringComparison.InvariantCultureIgnoreCase);
    }

    protected bool IsGiftCardIncrementCode(string lookupCode)
    {
      return lookupCode.StartsWith(LoyaltyClient.DeviceSettings.GiftCardIncrementLookupCode, StringComparison.InvariantCultureIgnoreCase);
    }
    /// <summary>
    /// Shows the calculation dialog, which runs the supplied delegate. Returns the calculated cart,
    /// or null after fail-over on Abort, or null after reporting any error on Cancel.
    /// </summary>
    protected CalculatedCart CalculateCart(Func<CancellationToken?, Task<CalculatedCart>> calculationAsync)
    {
      Logger.LogTrace($"BaseHookImpl.CalculateCart - Found sales transaction (transaction type = {Session.Transaction.TransactionType})");

      using (var calculateCart = new CalculateCart(LoyaltyClient, calculationAsync))
      {
        var result = RMSHelpers.DisplayDialog(calculateCart);
        if (result == DialogResult.Abort)
        {
          LoyaltyClient.FailOver();
          return null;
        }

        if (result == DialogResult.Cancel)
        {
          if (calculateCart.ErrorInfo != null)
          {
            RMSHelpers.DisplayMessageBox(ShortConnectorTitle, $"Error calculating cart. {calculateCart.ErrorInfo.Message}", MessageBoxButtons.OK, MessageBoxIcon.Error);
            Logger.LogErrorEx(calculateCart.ErrorInfo, "CalculateCart.CalculateCartAsync");
          }
          return null;
        }

        return calculateCart.CalculatedCart;
      }
    }

    protected CartApproval ApproveCart(ApproveCartCommand command)
    {
      // The shipping-order flag is computed before the dialog opens and is passed into it.
      using (var approveCart = new ApproveCart(LoyaltyClient, command, IsShippingOrder()))
      {
        var dialogResult = RMSHelpers.DisplayDialog(approveCart);
        if (dialogResult == DialogResult.Abort)
        {
          LoyaltyClient.FailOver();
          return null;
        }

        if (dialogResult == DialogResult.Cancel)
        {
          if (approveCart.ErrorInfo != null)
          {
            RMSHelpers.DisplayMessageBox(ShortConnectorTitle, $"Error approving cart. {approveCart.ErrorInfo.Message}", MessageBoxButtons.OK, MessageBoxIcon.Error);
            Logger.LogErrorEx(approveCart.ErrorInfo, "ApproveCart.ApproveCartAsync()");
          }
          return null;
        }

        return approveCart.CartApproval;
      }
    }

    /// <summary>
    /// Loops until the cashier settles. Each pass builds a new calculation dialog from the same
    /// builder and, unless the run is automated with HideCalculationResults set, shows the results
    /// in DiscountForm. OK returns the cart, Cancel returns null, and any other result starts
    /// another pass.
    /// </summary>
    protected CalculatedCart CalculateDiscounts(bool automated, Func<Task<CalculateCartCommand>> cartBuilderAsync)
    {
      Guard.NotNull(cartBuilderAsync, nameof(cartBuilderAsync));
      Logger.LogTrace($"BaseHookImpl.CalculateDiscounts - Found sales transaction (transaction type = {Session.Transaction.TransactionType})");

      CalculatedCart outputCart = null;
      while (true)
      {
        // The cart calculation and the cart restuls screen are split into different dialogs. This
        // way the user will get immediate feedback on the discounts that will be added.
        using (var response = new CalculateDiscounts(LoyaltyClient, cartBuilderAsync, IsShippingOrder()))
        {
          var dialogResult = RMSHelpers.DisplayDialog(response);
          if (dialogResult == DialogResult.Abort)
          {
            LoyaltyClient.FailOver();
            return null;
          }
          if (dialogResult == DialogResult.Cancel)
          {
            if (response.ErrorInfo != null)
            {
              RMSHelpers.DisplayMessageBox(ShortConnectorTitle, $"Error calculating discounts. {response.ErrorInfo.Message}", MessageBoxButtons.OK, MessageBoxIcon.Error);
              Logger.LogErrorEx(response.ErrorInfo, "CalculateDiscounts.Process");
            }
            return null;
          }
          outputCart = response.CalculatedCart;
        }

        // Automated runs with hidden results skip the review form and return the calculated cart
        // directly.
        if (automated && LoyaltyClient.DeviceSettings.HideCalculationResults)
        {
          return outputCart;
        }

        using (var discountForm = new DiscountForm(LoyaltyClient))
        {
          discountForm.IsManager = RMSHelpers.CashierIsManager(Session);
          discountForm.CustomerExists = LoyaltyClient.CurrentCustomer != null;
          discountForm.CalculatedCart = outputCart;
          discountForm.AutomatedProcessing = automated;

          var dialogResult = RMSHelpers.DisplayDialog(discountForm);
          if (dialogResult == DialogResult.Cancel)
          {
            return null;
          }
          if (dialogResult == DialogResult.OK)
          {
            return outputCart;
          }
        }

      }
    }
    /// <summary>
    /// Matches the given name against the tender's Description, case-insensitively.
    /// </summary>
    protected POSTender FindTenderInTransaction(string name)
    {
      return Session.Transaction.Tenders.FirstOrDefault(t => string.Equals(t.Description, name, StringComparison.InvariantCultureIgnoreCase));
    }

    /// <summary>
    /// A missing tender is accepted only for a zero amount; otherwise an error is shown and false
    /// returned. The tender is reset before the new values are set. Zero or positive amounts go to
    /// AmountIn, and negative amounts go to AmountOut as their absolute value, so -15 sets
    /// AmountOut to 15.
    /// </summary>
    protected bool SetTenderAmount(string code, decimal amount, string cardNumber)
    {
      var tender = FindTenderInTransaction(code);
      if (tender == null)
      {
        if (amount == 0)
          return true;

        RMSHelpers.DisplayMessageBox(ShortConnectorTitle, $"Tender code {code} does not exist in RMS.", MessageBoxButtons.OK, MessageBoxIcon.Error);
        return false;
      }
      tender.Reset();
      tender.AccountNumber = cardNumber;
      if (amount >= 0)
        tender.AmountIn = amount;
      else
        tender.AmountOut = Math.Abs(amount);
      tender.Display = false;
      return true;
    }

    /// <summary>
    /// True for a recalled return or void, or when the transaction itself is in return mode.
    /// </summary>
    protected bool ReturnMode => Session.Transaction.RecallType == POSTransaction.RecallTypes.Return
      || Session.Transaction.RecallType == POSTransaction.RecallTypes.Void
      || Session.Transaction.ReturnMode;
    /// <summary>
    /// Uses the same condition GetChannelAsync applies to pick the web channel.
    /// </summary>
    protected bool IsThirdPartyWebOrder => LoyaltyClient.DeviceSettings.DiscountWebExchangeTransaction && Session.Transaction.ExchangeId != 0;

    /// <summary>
    /// Picks the fallback channel handed to the trans info's GetChannelOrDefault. Web exchange
    /// transactions, when enabled in device settings, fall back to the web channel. All other
    /// transactions fall back to the device's default channel, or to a new empty Channel when none
    /// is set.
    /// </summary>
    protected async Task<Channel> GetChannelAsync()
    {
      // Check the sales transaction of the device and only use the webchannel if the transaction is a web order
      // Note: Session.Transaction.ExchangeId != 0 means this is coming from the web channel
      if (LoyaltyClient.DeviceSettings.DiscountWebExchangeTransaction && Session.Transaction.ExchangeId != 0)
      {
        var info = GetTransInfo();
        // ConfigureAwait(false) keeps the continuation off the captured UI context.
        var webChannel = await LoyaltyClient.GetWebChannelAsync().ConfigureAwait(false);
        return info.GetChannelOrDefault(webChannel);
      }
      return GetTransInfo().GetChannelOrDefault(LoyaltyClient.DeviceSettings.DefaultChannel ?? new Channel());
    }

    #endregion
  }
}
