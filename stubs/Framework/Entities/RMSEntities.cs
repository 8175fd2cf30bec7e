// Stand-in for the maker's RMS entities (LorlaVel.VSFramework.Entities: RMSButton, ButtonType,
// RMSCustomer, RMSProduct, RMSTender, RMSSalesTransaction, RMSSalesTransactionLine,
// VSFShippingAddress), which the repository does not hold. Each maps an RMS table of the database
// stand-in (stubs/RmsDatabase/schema.sql); columns marked Internal are the connector's own, added by
// DataConnector.UpdateDatabase.
using System;
using LorlaVel.VSFramework.Mapper;

namespace LorlaVel.VSFramework.Entities
{
    /// <summary>What RMS does when a custom POS button is pressed.</summary>
    public enum ButtonType
    {
        RunsFunction = 0,
        External = 1,
        Internet = 2,
        ExcludesTransaction = 3
    }

    /// <summary>A custom button on the RMS POS screen.</summary>
    [DbTable("CustomButton")]
    public class RMSButton
    {
        [DbColumn("ID", Key = true)] public int LocalId { get; set; }
        [DbColumn("SequenceNumber")] public int SequenceNumber { get; set; }
        [DbColumn("Type")] public ButtonType Type { get; set; }
        /// <summary>The ProgId of the object RMS creates, or the URL it opens.</summary>
        [DbColumn("Command")] public string Command { get; set; }
        [DbColumn("Caption")] public string Caption { get; set; }
        [DbColumn("Picture")] public string Picture { get; set; }

        public static RMSButton CreateRMSButton(int sequenceNumber, string command, string caption, string picture)
        {
            return CreateRMSButton(sequenceNumber, ButtonType.External, command, caption, picture);
        }

        public static RMSButton CreateRMSButton(int sequenceNumber, ButtonType type, string command, string caption, string picture)
        {
            return new RMSButton { SequenceNumber = sequenceNumber, Type = type, Command = command, Caption = caption, Picture = picture };
        }
    }

    [DbTable("Customer", BusinessKey = "AccountNumber", LorlaVelKey = "LorlaVelId")]
    public class RMSCustomer
    {
        [DbColumn("ID", Key = true)] public int LocalId { get; set; }
        [DbColumn("AccountNumber")] public string AccountNumber { get; set; }
        [DbColumn("FirstName")] public string FirstName { get; set; }
        [DbColumn("LastName")] public string LastName { get; set; }
        [DbColumn("Company")] public string Company { get; set; }
        [DbColumn("Address")] public string Address { get; set; }
        [DbColumn("Address2")] public string Address2 { get; set; }
        [DbColumn("City")] public string City { get; set; }
        [DbColumn("State")] public string State { get; set; }
        [DbColumn("Zip")] public string Zip { get; set; }
        [DbColumn("Country")] public string Country { get; set; }
        [DbColumn("PhoneNumber")] public string PhoneNumber { get; set; }
        [DbColumn("EmailAddress")] public string EmailAddress { get; set; }
        /// <summary>The lorlaVel customer this RMS customer is linked to; 0 when none.</summary>
        [DbColumn("LorlaVelId", Internal = true)] public int LorlaVelId { get; set; }
    }

    /// <summary>An RMS item, found by its lookup code.</summary>
    [DbTable("Item", BusinessKey = "ItemLookupCode")]
    public class RMSProduct
    {
        [DbColumn("ID", Key = true)] public int LocalId { get; set; }
        [DbColumn("ItemLookupCode")] public string ItemLookupCode { get; set; }
        [DbColumn("Description")] public string Description { get; set; }
        [DbColumn("Price")] public decimal Price { get; set; }
        [DbColumn("Taxable")] public bool Taxable { get; set; }
    }

    [DbTable("Tender", BusinessKey = "Code")]
    public class RMSTender
    {
        [DbColumn("ID", Key = true)] public int LocalId { get; set; }
        [DbColumn("Description")] public string Description { get; set; }
        [DbColumn("Code")] public string Code { get; set; }
    }

    /// <summary>An RMS transaction, by transaction number.</summary>
    [DbTable("Transaction")]
    public class RMSSalesTransaction
    {
        [DbColumn("TransactionNumber", Key = true)] public int LocalId { get; set; }
        [DbColumn("CustomerID")] public int CustomerId { get; set; }
        [DbColumn("Total")] public decimal Total { get; set; }
        /// <summary>The transaction this one recalled (an order), 0 when none.</summary>
        [DbColumn("RecallID")] public int RecallId { get; set; }
        [DbColumn("LorlaVelReferenceNumber", Internal = true)] public string LorlaVelReferenceNumber { get; set; }
        [DbColumn("ReturnUid", Internal = true)] public Guid? ReturnUid { get; set; }
        [DbColumn("OrderId", Internal = true)] public int OrderId { get; set; }
    }

    /// <summary>An RMS transaction entry, by its id.</summary>
    [DbTable("TransactionEntry")]
    public class RMSSalesTransactionLine
    {
        [DbColumn("ID", Key = true)] public int LocalId { get; set; }
        [DbColumn("TransactionNumber")] public int TransactionNumber { get; set; }
        [DbColumn("ItemID")] public int ItemId { get; set; }
        [DbColumn("Price")] public decimal Price { get; set; }
        [DbColumn("Quantity")] public decimal Quantity { get; set; }
        [DbColumn("LineNumber", Internal = true)] public int LineNumber { get; set; }
        [DbColumn("ReturnUid", Internal = true)] public Guid? ReturnUid { get; set; }
    }

    /// <summary>A ship-to address of an RMS customer.</summary>
    [DbTable("ShipTo", LorlaVelKey = "LorlaVelId")]
    public class VSFShippingAddress
    {
        [DbColumn("ID", Key = true)] public int LocalId { get; set; }
        [DbColumn("CustomerID")] public int CustomerId { get; set; }
        [DbColumn("Name")] public string Name { get; set; }
        [DbColumn("Company")] public string CompanyName { get; set; }
        [DbColumn("Address")] public string Address1 { get; set; }
        [DbColumn("Address2")] public string Address2 { get; set; }
        [DbColumn("City")] public string City { get; set; }
        [DbColumn("State")] public string State { get; set; }
        [DbColumn("Zip")] public string Zip { get; set; }
        [DbColumn("Country")] public string Country { get; set; }
        [DbColumn("LorlaVelId", Internal = true)] public int LorlaVelId { get; set; }

        /// <summary>"First Last", without the space when either is missing.</summary>
        public static string BuildName(string firstName, string lastName)
        {
            return string.Join(" ", new[] { firstName, lastName }).Trim();
        }
    }
}
