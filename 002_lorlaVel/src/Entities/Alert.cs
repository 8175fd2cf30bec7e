/*
 * Data holder for an alert: category, source, type and own Uids, cart and line ids, an optional
 * hook id, message and detail text, and snippet URL, code and arguments. Custom fields come from
 * ExpandableEntity.
 */
using System;
using System.Collections.Generic;

namespace lorlaVel.Entities
{
	public class Alert : ExpandableEntity
	{
		public AlertCategory Category { get; set; }
		public ServiceType Source { get; set; }
		public Guid TypeUid { get; set; }
		public Guid Uid { get; set; }
		public List<string> Message { get; set; }
		public List<string> Detail { get; set; }
		public Guid CartUid { get; set; }
		public Guid LineUid { get; set; }
		public Guid? HookUid { get; set; }
		public string SnippetUrl { get; set; }
		public IList<string> AdditionalData { get; set; }
		public string SnippetCode { get; set; }
		public IDictionary<string,string> SnippetArgs { get; set; }

		/// <summary>
		/// Message and Detail start as empty lists, so lines can be added straight away.
		/// AdditionalData and SnippetArgs stay null until they are assigned.
		/// </summary>
		public Alert()
		{
			this.Message = new List<string>();
			this.Detail = new List<string>();
		}
	}
}
