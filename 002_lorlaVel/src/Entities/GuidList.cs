/*
 * A List<Guid> subclass with only a parameterless constructor.
 */
using System;
using System.Collections.Generic;

namespace lorlaVel.Entities
{
	public class GuidList : List<Guid>
	{
		public GuidList() { }
	}
}
