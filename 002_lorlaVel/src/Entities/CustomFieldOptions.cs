/*
 * A list of CustomFieldOption that can be read or replaced as a single JSON string through
 * Serialized.
 */
using System.Collections.Generic;
using Newtonsoft.Json;

namespace lorlaVel.Entities
{
	public class CustomFieldOptions : List<CustomFieldOption>
	{
		public string Serialized
		{
			get => JsonConvert.SerializeObject(this);
			// A null or empty string leaves the list unchanged. JSON null empties it, and any
			// other JSON replaces all entries.
			set
			{
				if (string.IsNullOrEmpty(value))
				{
					return;
				}

				var obj = JsonConvert.DeserializeObject<List<CustomFieldOption>>(value);
				Clear();

				if (obj != null)
				{
					AddRange(obj);
				}
			}
		}
	}
}
