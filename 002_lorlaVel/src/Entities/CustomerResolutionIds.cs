/*
 * Plain holder for optional identifiers: a nullable Uid, external id, code, loyalty card number,
 * email, mobile phone, RegisterdCard and mobile device id. It has no behaviour.
 */
using System;

namespace lorlaVel.Entities
{
	public class CustomerResolutionIds
	{
		public Guid? Uid { get; set; }
		public string ExternalId { get; set; }
		public string Code { get; set; }
		public string LoyaltyCardNumber { get; set; }
		public string EmailAddress { get; set; }
		public string MobilePhone { get; set; }
		public string RegisterdCard { get; set; }
		public string MobileDeviceId { get; set; }
	}
}
