namespace LorlaVel.POSConnector.Core
{
	/// <summary>
	/// None is 0 and so is the default value; anything not yet resolved reads as None rather than
	/// NotFound.
	/// </summary>
	public enum ResolveCustomerStatus
	{
		/// <summary> None - Initial State</summary>
		None = 0,
		/// <summary> Found the Customer.</summary>
		Found = 1,
		/// <summary> The Customer could not be found.</summary>
		NotFound = 2,
		/// <summary> Multiple Customers were returned.</summary>
		FoundMultiple = 3,
		/// <summary> Resolution was Cancelled.</summary>
		Cancelled = 4,
		/// <summary> An Error Occurred</summary>
		Error = 5
	}
}
