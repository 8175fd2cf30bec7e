/*
 * Plain holder for a nullable Uid, a code, an email address, a loyalty card number, an external id
 * and a password. It has no logic.
 */
using System;

namespace lorlaVel.Entities
{
	public class CustomerCredential
	{
		public Guid? Uid { get; set; }
		public string Code { get; set; }
		public string EmailAddress { get; set; }
		public string LoyaltyCardNumber { get; set; }
		public string ExternalId { get; set; }
		public string Password { get; set; }
	}
}
