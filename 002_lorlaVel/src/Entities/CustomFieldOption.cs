/*
 * Pairs a custom field code with a StringList of its values.
 */
namespace lorlaVel.Entities
{
	public class CustomFieldOption
	{
		public CustomFieldOption()
		{

		}

		public string CustomFieldCode { get; set; }
		public StringList CustomFieldValues { get; set; }
	}
}
