using lorlaVel.Connectors.LoyaltyEngine;
using LorlaVel.POSConnector.Core;
using LorlaVel.POSConnector.RMS.RMSWrappers;
using LorlaVel.VSFramework.Entities;
using LorlaVel.VSFramework.Mapper;

namespace LorlaVel.POSConnector.RMS
{
  /// <summary>
  /// Puts a loyalty customer on the client and the RMS transaction: the RMS customer with the loyalty
  /// customer's code as account number is found, or created, and kept up to date, then set on the
  /// transaction. No customer clears the client's and the transaction's customer.
  /// </summary>
  public static class CustomerMapping
  {
    public static void SetCustomerToTransaction(POSSession session, ILoyaltyClient client, Customer customer)
    {
      client.SetCurrentCustomer(customer);
      if (customer == null)
      {
        session.Transaction.ClearCustomer();
        POSTransInfo.Current.RMSCustomerId = 0;
        return;
      }

      var rmsCustomer = SaveRMSCustomer(customer);
      session.Transaction.SetCustomer(rmsCustomer.LocalId);
      POSTransInfo.Current.RMSCustomerId = rmsCustomer.LocalId;
    }

    private static RMSCustomer SaveRMSCustomer(Customer customer)
    {
      var mapper = DBEntityMapper.GetMapper<RMSCustomer>();
      var rmsCustomer = (RMSCustomer)mapper.LoadByBusinessKey(customer.Code) ?? new RMSCustomer();
      rmsCustomer.AccountNumber = customer.Code;
      rmsCustomer.LorlaVelId = customer.Id;
      rmsCustomer.FirstName = customer.FirstName;
      rmsCustomer.LastName = customer.LastName;
      rmsCustomer.Company = customer.CompanyName;
      rmsCustomer.EmailAddress = customer.EmailAddress;
      rmsCustomer.PhoneNumber = customer.Phone1;
      mapper.Save(rmsCustomer);
      return rmsCustomer;
    }
  }
}
