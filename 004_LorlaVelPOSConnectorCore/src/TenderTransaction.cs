using System;
using System.Diagnostics.CodeAnalysis;

namespace LorlaVel.POSConnector.Core
{
  /// <summary>
  ///   The details of a tender transaction.
  /// </summary>
  public class TenderTransaction
  {
    /// <summary>
    ///   Gets the type of tender (cash, giftcard, etc).
    /// </summary>
    public TenderTransactionType Type { get; private set; }

    /// <summary>
    ///   Gets the transaction action (add, delete, cancel).
    /// </summary>
    public TenderActions Action { get; private set; }

    /// <summary>
    ///   Gets the tender code.
    /// </summary>
    public string TenderCode { get; private set; }

    /// <summary>
    ///   Gets the number associated with the tender type (credit card, giftcard, etc).
    /// </summary>
    public string Number { get; private set; }

    /// <summary>
    ///   Gets a value indicating whether the number was swiped.
    /// </summary>
    public bool Swiped { get; private set; }

    /// <summary>
    ///   Gets the amount of the tender.
    /// </summary>
    public decimal Amount { get; private set; }

    /// <summary>
    ///   Initializes a new instance of the TenderTransaction class.
    /// </summary>
    /// <param name="type">The transaction type.</param>
    /// <param name="action">The transaction action.</param>
    /// <param name="tenderCode">The tender code.</param>
    /// <param name="number">The tender number.</param>
    /// <param name="swiped">Indicates whether the number was swiped.</param>
    /// <param name="amount">The amount.</param>
    public TenderTransaction (TenderTransactionType type,
                              TenderActions action,
                              string tenderCode,
                              string number,
                              bool swiped,
                              decimal amount)
    {
      // Both Undefined values are rejected so every instance carries a real type and action; code,
      // number, amount and swipe flag are taken as given, with no check for null, empty, zero or
      // negative values.
      if (type == TenderTransactionType.Undefined)
      {
        // The message text says loyalty transaction although the class records a tender step.
        throw new ArgumentException("Loyalty transaction must have a type.");
      }
      if (action == TenderActions.Undefined)
      {
        throw new ArgumentException("Loyalty transaction must have an action.");
      }
      // Properties have private setters and are assigned only here, so an instance never changes
      // after construction.
      Type = type;
      Action = action;
      TenderCode = tenderCode;
      Number = number;
      Swiped = swiped;
      Amount = amount;
    }
  }
}
