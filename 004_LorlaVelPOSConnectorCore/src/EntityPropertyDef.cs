namespace LorlaVel.POSConnector.Core
{
	/// <summary>
	/// The entity property a search part applies to.
	/// </summary>
	public class EntityPropertyDef
	{
	}
}
