namespace lorlaVel.Entities
{
	/// <summary>
	/// Used by entity types with no custom external references to project the ExternalId and Name of a related entity.
	/// </summary>
	public class ExternalEntitySummary : IbLoyalEntityExternal
	{
		public string ExternalId { get; set; }
		public string Name { get; set; }
	}

	/// <summary>
	/// Used by entity types with one set of large-ish identifiers
	/// </summary>
	public class ExternalReferenceEntitySummary : ExternalEntitySummary
	{
		public string Code { get; set; }
	}
}
