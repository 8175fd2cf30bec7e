namespace lorlaVel.Entities.Customers
{
	/// <summary>
	/// A postal address of a party.
	/// </summary>
	public class Address
	{
		public string Address1 { get; set; }
		public string Address2 { get; set; }
		public string City { get; set; }
		public string State { get; set; }
		public string PostalCode { get; set; }
		public string Country { get; set; }
	}
}
