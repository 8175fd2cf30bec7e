/*
 * Declares what hooks and forms use of the connector client: state flags, the current cart and
 * customer, the device profile and service addresses, the service objects, and calls that
 * register, switch state, fail over and fetch lookup data. In LoyaltyClient the loyalty, grid and
 * payment services throw NotRegisteredException until a registration succeeds, while the legacy
 * service can be read at any time.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using lorlaVel.Connectors;
using lorlaVel.Connectors.Grid;
using lorlaVel.Connectors.LoyaltyEngine;
using lorlaVel.Connectors.Payments;
using POSConnector.Core.Services;
using BLEntity = LorlaVel.VSFramework.OrderProcessing;

namespace LorlaVel.POSConnector.Core
{
	/// <summary>
	/// The one client of the connector: its state (enabled, online, bypass, failover), the current
	/// customer and cart, and the service clients the hooks and screens call.
	/// </summary>
	public interface ILoyaltyClient
	{
		bool Enabled { get; }
		bool Online { get; }
		bool EnabledAndOnline { get; }
		bool IsRegistered { get; }
		bool PrimaryEngine { get; }
		bool SupportFailover { get; }
		/// <summary>
		/// Set by FailOver when no local engine takes over; in LoyaltyClient it is cleared by
		/// CancelBypass or ClearCustomer.
		/// </summary>
		bool BypassCurrentTransaction { get; }

		/// <summary>
		/// Identifies the cart that cart calls such as adding coupons refer to; LoyaltyClient
		/// replaces it with a new Guid on each ClearCustomer.
		/// </summary>
		Guid CurrentCartUid { get; }
		Customer CurrentCustomer { get; }
		Channel DefaultChannel { get; }
		Country DefaultCountry { get; }
		IDeviceSettings DeviceSettings { get; }
		/// <summary>Older name of <see cref="DeviceSettings"/>.</summary>
		IDeviceSettings Settings { get; }
		ServiceUrls ServiceUrls { get; }
		string AccessKey { get; }

		LoyaltyService LoyaltyService { get; }
		/// <summary>Older name of <see cref="LoyaltyService"/>.</summary>
		LoyaltyService Service { get; }
		GridService GridService { get; }
		PaymentService PaymentService { get; }
		IOrderProcessingService LegacyService { get; }

		Task RegisterAsync(IWin32Window window = null, CancellationToken cancellationToken = default(CancellationToken), Action<string> status = null);
		void Unregister();
		void UpdateSettings(ConnectorSettings settings);
		void EnableProcessing();
		void DisableProcessing();
		void FailOver();
		void CancelBypass();
		/// <summary>
		/// Returns true when the caller should stop, and may start a registration with owner as the
		/// parent window.
		/// </summary>
		bool CheckEnabledAndOnline(IWin32Window owner);
		/// <summary>
		/// Handlers run after each successful registration, and RegisterAsync waits for them before
		/// it completes.
		/// </summary>
		void SubscribeToRegisterNotifications(EventHandler<ConnectorRegisteredEventArgs> handler);
		void SetCurrentCustomer(Customer customer);
		void ClearCustomer();

		Task<IList<State>> GetStateListAsync(Guid countryUid, CancellationToken cancellationToken = default(CancellationToken));
		Task<IList<Country>> GetCountryListAsync(CancellationToken cancellationToken = default(CancellationToken));
		Task<Channel> GetWebChannelAsync(CancellationToken cancellationToken = default(CancellationToken));
		Task<IEnumerable<Channel>> GetChannelsAsync(CancellationToken cancellationToken = default(CancellationToken));
		Task<CartApproval> ApproveCartAsync(ApproveCartCommand command, CancellationToken cancellationToken = default(CancellationToken));
		Task<BLEntity.Client> GetLegacyClientAsync(CancellationToken cancellationToken = default(CancellationToken));
		Task<BLEntity.Store> GetLegacyStoreAsync(CancellationToken cancellationToken = default(CancellationToken));
		Task<List<BLEntity.SubscriberGroup>> GetGroupListAsync(CancellationToken cancellationToken = default(CancellationToken));
	}
}
