using System.Threading.Tasks;
using lorlaVel.Connectors.LoyaltyEngine;
using BLEntity = LorlaVel.VSFramework.OrderProcessing;

namespace LorlaVel.POSConnector.Core.Extensions
{
	/// <summary>
	/// Moves a customer between the loyalty engine's shape and the legacy order-processing shape.
	/// </summary>
	public static class CustomerExtensions
	{
		public static BLEntity.Customer ToLegacy(this Customer customer)
		{
			return new BLEntity.Customer
			{
				Id = customer.Id,
				Uid = customer.Uid,
				AccountNumber = customer.Code,
				FirstName = customer.FirstName,
				LastName = customer.LastName,
				CompanyName = customer.CompanyName,
				EmailAddress = customer.EmailAddress,
				Phone1 = customer.Phone1,
				Address1 = customer.Address1,
				Address2 = customer.Address2,
				City = customer.City,
				State = customer.State,
				ZipCode = customer.PostalCode,
				Country = customer.Country,
				BirthDate = customer.BirthDate,
				LoyaltyPoints = customer.CurrentLoyaltyPoints,
				LoyaltyDollars = customer.CurrentLoyaltyCurrency
			};
		}

		/// <summary>
		/// The loyalty engine's record of a legacy customer, by its Uid.
		/// </summary>
		public static Task<Customer> ToCustomerAsync(this BLEntity.Customer customer, ILoyaltyClient client)
		{
			return client.LoyaltyService.CustomerResource.GetAsync(customer.Uid);
		}
	}
}
