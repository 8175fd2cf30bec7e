using System;
using System.Threading;
using System.Threading.Tasks;
using lorlaVel.Connectors.LoyaltyEngine;
using lorlaVel.Utilities;
using LorlaVel.POSConnector.Core;

namespace LorlaVel.POSConnector.RMS.Dialogs
{
  /// <summary>
  /// The cart calculation wait dialog for discounts: the cart command is built and calculated by
  /// the loyalty service while the dialog shows.
  /// </summary>
  public class CalculateDiscounts : CalculateCart
  {
    public CalculateDiscounts(ILoyaltyClient client, Func<Task<CalculateCartCommand>> cartBuilderAsync, bool shippingOrder)
      : base(client, token => CalculateAsync(client, cartBuilderAsync, token), shippingOrder)
    {
      Text = "lorlaVel Calculate Discounts";
      lblProgress.Text = "Calculating discounts...";
    }

    private static async Task<CalculatedCart> CalculateAsync(ILoyaltyClient client, Func<Task<CalculateCartCommand>> cartBuilderAsync, CancellationToken? token)
    {
      Guard.NotNull(cartBuilderAsync, nameof(cartBuilderAsync));
      var command = await cartBuilderAsync().ConfigureAwait(false);
      return await client.LoyaltyService.CartResource.CalculateAsync(command, token).ConfigureAwait(false);
    }
  }
}
