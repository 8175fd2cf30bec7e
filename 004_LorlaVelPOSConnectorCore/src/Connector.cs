/*
 * Process-wide setup plus host-replaceable hooks. Initialize sends every Newtonsoft.Json load
 * request to the copy already loaded and sets TLS 1.2 as the only protocol for ServicePointManager
 * connections. The three delegates do nothing or return zero until the host assigns them.
 */
using System;
using System.Net;
using System.Reflection;
using System.Windows.Forms;
using Newtonsoft.Json;

namespace LorlaVel.POSConnector.Core
{
	public static class Connector
	{
		public static void Initialize()
		{
			AppDomain.CurrentDomain.AssemblyResolve += CurrentDomainOnAssemblyResolve;
			ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
		}

		static Assembly CurrentDomainOnAssemblyResolve(object sender, ResolveEventArgs args)
		{
			if (args.Name.StartsWith("Newtonsoft.Json"))
				return typeof(JsonSerializer).Assembly;
			return null;
		}

		public static Action<IWin32Window, ILoyaltyClient, string, Exception> ShowBypassMessageBox { get; set; } =
			(f, c, s, e) => { };

		public static Action<string> SetOfflineLoyaltyReferenceNumber { get; set; } = n => { };
		public static Func<string, decimal> QueuedGiftTransForNumber { get; set; } = s => decimal.Zero;
	}
}
