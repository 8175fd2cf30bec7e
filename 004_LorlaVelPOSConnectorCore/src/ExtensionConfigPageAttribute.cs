using System;

namespace LorlaVel.POSConnector
{
	/// <summary>
	/// Marks a settings page for an extension configuration host: its title, whether it needs an
	/// administrator, whether other extensions may ask for it, and its place in the page order.
	/// </summary>
	[AttributeUsage(AttributeTargets.Class, AllowMultiple = false)]
	public class ExtensionConfigPageAttribute : Attribute
	{
		public ExtensionConfigPageAttribute(string title)
		{
			Title = title;
		}

		public string Title { get; }
		public bool RequireAdmin { get; set; }
		public bool ExposeToOtherExtensions { get; set; }
		public int PageNumber { get; set; }
	}
}
