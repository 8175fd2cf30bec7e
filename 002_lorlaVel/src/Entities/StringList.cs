/*
 * A List<string> subclass with only a parameterless constructor.
 */
using System.Collections.Generic;

namespace lorlaVel.Entities
{
	public class StringList : List<string>
	{
		public StringList() { }
	}
}
