/*
 * A GuidList subtype that adds only a parameterless constructor.
 */
namespace lorlaVel.Entities
{
	public class DeliveryMethodList : GuidList
	{
		public DeliveryMethodList() { }
	}
}
