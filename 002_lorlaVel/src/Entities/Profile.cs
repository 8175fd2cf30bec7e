using System.Collections.Generic;

namespace lorlaVel.Entities
{
	/// <summary>
	/// An expandable entity with the ids other systems know it by.
	/// </summary>
	public class Profile : ExpandableEntity, ISystemExternalIds
	{
		public ICollection<SystemExternalId> ExternalIds { get; set; }
	}
}
