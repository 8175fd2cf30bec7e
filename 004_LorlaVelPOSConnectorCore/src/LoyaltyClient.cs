/*
 * Implements the shared client. RegisterAsync builds the loyalty services for the remote and the
 * local engine and reads the device profile before it changes any field. Only at the end does it
 * mark the client registered and online. Any exception is logged, reported through status and
 * leaves the client offline. Registered services throw NotRegisteredException until then and again
 * after Unregister. FailOver, CancelBypass and ClearCustomer move each sale between the primary
 * engine, the local engine and a bypass. UpdateSettings and DisableProcessing take the client
 * offline until the next registration.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using lorlaVel.Connectors;
using lorlaVel.Connectors.Grid;
using lorlaVel.Connectors.LoyaltyEngine;
using lorlaVel.Connectors.Payments;
using lorlaVel.Utilities;
using LorlaVel.VSFramework.Logging;
using POSConnector.Core.Services;
using BLEntity = LorlaVel.VSFramework.OrderProcessing;

namespace LorlaVel.POSConnector.Core
{
	/// <summary>
	/// The connector's client. Registration reads the service addresses for the login domain (or
	/// the override addresses in the settings), registers the device with the loyalty engine and
	/// keeps its profile as <see cref="DeviceSettings"/>. With a local engine configured, the
	/// client can fail over to it; without one, a failover bypasses loyalty for the current sale.
	/// </summary>
	public class LoyaltyClient : ILoyaltyClient
	{
		private const string DefaultDomainUrl = "https://domain.rewards.example";

		private ConnectorSettings _settings;
		private ServiceFailover<LoyaltyService> _loyaltyFailover;
		private GridService _gridService;
		private PaymentService _paymentService;
		private IOrderProcessingService _legacyService;
		private bool _online;
		private event EventHandler<ConnectorRegisteredEventArgs> Registered;

		public LoyaltyClient(ConnectorSettings settings)
		{
			_settings = settings;
			// Null settings count as enabled; RegisterAsync then falls back to
			// ConnectorSettings.Current.
			Enabled = settings == null || !settings.OverrideDisable;
			CurrentCartUid = Guid.NewGuid();
		}

		public bool Enabled { get; private set; }
		public bool Online => _online && Enabled;
		public bool EnabledAndOnline => Enabled && Online;
		public bool IsRegistered { get; private set; }
		/// <summary>
		/// Before registration there is no failover pair, which counts as using the primary engine.
		/// </summary>
		public bool PrimaryEngine => _loyaltyFailover == null || _loyaltyFailover.Primary;
		public bool SupportFailover => !string.IsNullOrWhiteSpace(_settings?.LocalEngineUrl);
		public bool BypassCurrentTransaction { get; private set; }

		public Guid CurrentCartUid { get; private set; }
		public Customer CurrentCustomer { get; private set; }
		public Channel DefaultChannel { get; private set; }
		public Country DefaultCountry { get; private set; }
		public IDeviceSettings DeviceSettings { get; private set; }
		public IDeviceSettings Settings => DeviceSettings;
		public ServiceUrls ServiceUrls { get; private set; }
		public string AccessKey { get; private set; }

		/// <summary>
		/// Reading these before a successful registration, or after Unregister, throws
		/// NotRegisteredException; the legacy service below is created on first read and does not
		/// check registration.
		/// </summary>
		public LoyaltyService LoyaltyService => RequireRegistration(_loyaltyFailover)?.Service;
		public LoyaltyService Service => LoyaltyService;
		public GridService GridService => RequireRegistration(_gridService);
		public PaymentService PaymentService => RequireRegistration(_paymentService);
		public IOrderProcessingService LegacyService => _legacyService ?? (_legacyService = new OrderProcessingService());

		static T RequireRegistration<T>(T service) where T : class
		{
			if (service == null)
				throw new NotRegisteredException();
			return service;
		}

		/// <summary>
		/// Registers the device. Failures are logged and shown through the status callback; the
		/// client then stays offline.
		/// </summary>
		public async Task RegisterAsync(IWin32Window window = null, CancellationToken cancellationToken = default(CancellationToken), Action<string> status = null)
		{
			status = status ?? (s => { });
			if (!Enabled)
				return;

			// Going offline first means that a failure anywhere below leaves the client offline.
			_online = false;
			try
			{
				var settings = _settings ?? ConnectorSettings.Current;
				// Login domain, device key and access key are all needed; a missing one ends
				// registration through status only, with no exception and no log entry.
				if (string.IsNullOrWhiteSpace(settings.LoginDomain) || string.IsNullOrWhiteSpace(settings.DeviceKey) || string.IsNullOrWhiteSpace(settings.AccessKey))
				{
					status("The device is not locked.");
					return;
				}

				status("Reading service addresses...");
				var accessKey = new EncryptDecrypt().DecryptData(settings.AccessKey);
				var urls = await GetServiceUrlsAsync(settings).ConfigureAwait(true);

				var loyaltyUrl = urls.LoyaltyEngineApiUrl;
				var localUrl = settings.LocalEngineUrl;
				// The pair gets factories for the remote engine address and the local engine
				// address, and TestEngineAsync as its engine test.
				var failover = new ServiceFailover<LoyaltyService>(
					() => new LoyaltyService(loyaltyUrl, accessKey),
					() => new LoyaltyService(localUrl, accessKey),
					TestEngineAsync);

				status("Registering device...");
				// The profile is read before any field is assigned, so a failure here keeps the
				// earlier services and profile.
				var profile = await failover.Service.SystemResource.GetDeviceProfileAsync(cancellationToken).ConfigureAwait(true);
				var deviceSettings = Core.DeviceSettings.FromProfile(profile);

				AccessKey = accessKey;
				ServiceUrls = urls;
				_loyaltyFailover = failover;
				_gridService = new GridService(urls.GridApiUrl, accessKey);
				_paymentService = new PaymentService(urls.PaymentApiUrl, accessKey);
				DeviceSettings = deviceSettings;
				DefaultChannel = profile.DefaultChannel;
				// Countries are read after the services and profile are stored, so a failure here
				// leaves those in place, but the client stays offline and IsRegistered stays
				// unchanged.
				var countries = await failover.Service.SystemResource.GetCountriesAsync(cancellationToken).ConfigureAwait(true);
				// The profile's DefaultCountry may match either a country's Name or its Code; no
				// match, or a null list, leaves DefaultCountry null.
				DefaultCountry = countries?.FirstOrDefault(c => c.Name == deviceSettings.DefaultCountry || c.Code == deviceSettings.DefaultCountry);
				// Writes the legacy address into the settings object; a non-blank override address
				// in the settings wins over the profile's address.
				settings.StandardUrl = string.IsNullOrWhiteSpace(settings.OverrideLegacyUrl) ? deviceSettings.LegacyUrl : settings.OverrideLegacyUrl;

				IsRegistered = true;
				_online = true;
				status("Device registered.");
			}
			catch (Exception ex)
			{
				Logger.LogException(LogCategory.Application, ex, "LoyaltyClient.RegisterAsync");
				status("Registration failed: " + ex.Message);
				return;
			}

			// Only a successful registration reaches this point, and RegisterAsync finishes only
			// after the args' WaitForDeferralAsync completes.
			var args = new ConnectorRegisteredEventArgs(this, window);
			Registered?.Invoke(this, args);
			await args.WaitForDeferralAsync().ConfigureAwait(true);
		}

		async Task<ServiceUrls> GetServiceUrlsAsync(ConnectorSettings settings)
		{
			var domainUrl = string.IsNullOrWhiteSpace(settings.OverrideDomainUrl) ? DefaultDomainUrl : settings.OverrideDomainUrl;
			var response = await lorlaVelService.GetServiceUrlsAsync(settings.LoginDomain, domainUrl).ConfigureAwait(true);
			// The settings can override the loyalty, grid, order and snippet addresses one by one;
			// the payment and logging addresses always come from the response.
			return new ServiceUrls
			{
				LoginDomain = settings.LoginDomain,
				LoyaltyEngineApiUrl = Override(settings.OverrideLoyaltyUrl, response.LoyaltyEngineApiUrl),
				GridApiUrl = Override(settings.OverrideGridUrl, response.GridApiUrl),
				OrderEngineApiUrl = Override(settings.OverrideOrderUrl, response.OrderEngineApiUrl),
				POSSnippetsUrl = Override(settings.OverridePOSSnippetUrl, response.POSSnippetsUrl),
				PaymentApiUrl = response.PaymentApiUrl,
				LoggingApiUrl = response.LoggingApiUrl
			};
		}

		/// <summary>
		/// For example, Override(" ", "b") returns "b" because whitespace counts as no override,
		/// and Override("a", "b") returns "a".
		/// </summary>
		static string Override(string overrideUrl, string url) => string.IsNullOrWhiteSpace(overrideUrl) ? url : overrideUrl;

		static async Task<bool> TestEngineAsync(LoyaltyService service)
		{
			try
			{
				await service.SystemResource.GetSessionAsync().ConfigureAwait(false);
				return true;
			}
			catch (Exception)
			{
				return false;
			}
		}

		/// <summary>
		/// Drops the registered services so that their properties throw again; the legacy service,
		/// profile, addresses, access key and current customer are kept.
		/// </summary>
		public void Unregister()
		{
			_online = false;
			IsRegistered = false;
			_loyaltyFailover?.Disable();
			_loyaltyFailover = null;
			_gridService = null;
			_paymentService = null;
		}

		/// <summary>
		/// New settings take effect at the next registration, so the client goes offline here.
		/// </summary>
		public void UpdateSettings(ConnectorSettings settings)
		{
			_settings = settings;
			// Enabled follows the new settings at once, but IsRegistered and the current services
			// stay until the next RegisterAsync or Unregister.
			Enabled = !settings.OverrideDisable;
			_online = false;
		}

		public void EnableProcessing()
		{
			// After DisableProcessing or a disabling UpdateSettings, this alone does not bring the
			// client online; only a successful RegisterAsync sets _online again.
			Enabled = true;
		}

		public void DisableProcessing()
		{
			Enabled = false;
			_online = false;
		}

		/// <summary>
		/// Switches to the local engine where one is configured; otherwise the rest of the current
		/// sale goes without loyalty processing.
		/// </summary>
		public void FailOver()
		{
			// Only a registered client still on the primary engine, with a local engine
			// configured, switches over. When the client is unregistered, already on the local
			// engine or has no local engine, the current sale is bypassed instead.
			if (SupportFailover && _loyaltyFailover != null && _loyaltyFailover.Primary)
				_loyaltyFailover.FailOver();
			else
				BypassCurrentTransaction = true;
		}

		public void CancelBypass()
		{
			BypassCurrentTransaction = false;
		}

		/// <summary>
		/// True when the caller must stop: the client is disabled, or offline and a registration
		/// did not bring it online.
		/// </summary>
		public bool CheckEnabledAndOnline(IWin32Window owner)
		{
			if (EnabledAndOnline)
				return false;
			// A disabled client is never registered here; a true result from
			// Core.Registration.Register lets the caller go on.
			if (Enabled && Core.Registration.Register(this, owner))
				return false;
			return true;
		}

		public void SubscribeToRegisterNotifications(EventHandler<ConnectorRegisteredEventArgs> handler)
		{
			Registered += handler;
		}

		public void SetCurrentCustomer(Customer customer)
		{
			CurrentCustomer = customer;
		}

		/// <summary>
		/// A cleared customer starts the next sale: a new cart, the bypass ended and a primary
		/// engine that has come back taken into use again.
		/// </summary>
		public void ClearCustomer()
		{
			CurrentCustomer = null;
			CurrentCartUid = Guid.NewGuid();
			BypassCurrentTransaction = false;
			_loyaltyFailover?.EnableReadyPrimary();
		}

		public async Task<IList<State>> GetStateListAsync(Guid countryUid, CancellationToken cancellationToken = default(CancellationToken))
		{
			// Inside these async methods, a NotRegisteredException from LoyaltyService comes back
			// as a faulted task.
			return await LoyaltyService.SystemResource.GetStatesAsync(countryUid, cancellationToken).ConfigureAwait(false);
		}

		public async Task<IList<Country>> GetCountryListAsync(CancellationToken cancellationToken = default(CancellationToken))
		{
			return await LoyaltyService.SystemResource.GetCountriesAsync(cancellationToken).ConfigureAwait(false);
		}

		public async Task<Channel> GetWebChannelAsync(CancellationToken cancellationToken = default(CancellationToken))
		{
			var channels = await LoyaltyService.SystemResource.GetChannelsAsync(cancellationToken).ConfigureAwait(false);
			return channels?.FirstOrDefault(c => c.IsWeb);
		}

		public async Task<IEnumerable<Channel>> GetChannelsAsync(CancellationToken cancellationToken = default(CancellationToken))
		{
			return await LoyaltyService.SystemResource.GetChannelsAsync(cancellationToken).ConfigureAwait(false);
		}

		public Task<CartApproval> ApproveCartAsync(ApproveCartCommand command, CancellationToken cancellationToken = default(CancellationToken))
		{
			// This method is not async, so before registration NotRegisteredException is thrown by
			// the call itself rather than through the returned task.
			return LoyaltyService.CartResource.ApproveAsync(command, cancellationToken);
		}

		public Task<BLEntity.Client> GetLegacyClientAsync(CancellationToken cancellationToken = default(CancellationToken))
		{
			return LegacyService.GetClientAsync(BLEntity.Client.Entities.None, cancellationToken);
		}

		public async Task<BLEntity.Store> GetLegacyStoreAsync(CancellationToken cancellationToken = default(CancellationToken))
		{
			var device = await LegacyService.GetCurrentDeviceAsync(cancellationToken).ConfigureAwait(false);
			return device?.Store;
		}

		public Task<List<BLEntity.SubscriberGroup>> GetGroupListAsync(CancellationToken cancellationToken = default(CancellationToken))
		{
			return LegacyService.GetAvailableStoreSubscriberGroupsAsync(BLEntity.CustomerSignupPoints.POS, BLEntity.SubscriberGroup.Entities.None, cancellationToken);
		}
	}
}
