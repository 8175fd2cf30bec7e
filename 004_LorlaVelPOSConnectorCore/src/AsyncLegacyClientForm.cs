/*
 * Base form with helpers that fill and select country and state combo boxes from the loyalty
 * client's lists. The country box holds a blank entry followed by the countries sorted by name.
 * Loading stores the one named as the device default in DefaultCountry, which SelectCountryAsync
 * falls back to, so load before selecting. The state box has two modes keyed on DropDownStyle: a
 * pick list when the selected country has states, or a free-text box preset to the device default
 * state when it has none; SelectStateAsync and GetStateFromCombo branch on that mode. Awaits
 * resume on the UI context, so controls are touched there.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using lorlaVel.Connectors.LoyaltyEngine;
using lorlaVel.Utilities;

namespace LorlaVel.POSConnector.Core
{
	public class AsyncLegacyClientForm : Form
	{
		protected ILoyaltyClient Client;
		protected Country DefaultCountry;
		readonly CancellationTokenSource _cancelSource = new CancellationTokenSource();

		/// <summary>
		/// Leaves Client unset, so the helpers that call Client cannot be used on a form built this
		/// way.
		/// </summary>
		[Obsolete("Do not use - only provided for designer")]
		protected AsyncLegacyClientForm()
		{
		}

		protected AsyncLegacyClientForm(ILoyaltyClient client)
		{
			Guard.NotNull(client, nameof(client));
			Client = client;
		}

		async Task<string> GetDefaultCountryNameAsync()
		{
			var legacyClient = await Client.GetLegacyClientAsync().ConfigureAwait(true);
			return legacyClient.DefaultCountry;
		}

		#region Support method

		protected async Task LoadCountryInfoAsync(ComboBox countryComboBox)
		{
			var countries = await Client.GetCountryListAsync().ConfigureAwait(true);
			// The form may have been closed during the await; its controls are then left alone.
			if(IsDisposed || Disposing)
				return;

			// Index 0 is always this blank entry with an empty Uid, so choosing it reads back as
			// no country.
			var blank = new Country { Uid = Guid.Empty, Code = "", Name = "<Unknown>" };
			var defaultCountryName = Client.DeviceSettings.DefaultCountry;

			countryComboBox.BeginUpdate();
			countryComboBox.Items.Clear();
			countryComboBox.Items.Add(blank);
			countryComboBox.DisplayMember = nameof(Country.Name);
			if (countries != null)
			{
				foreach (var c in countries.OrderBy(c => c.Name))
				{
					countryComboBox.Items.Add(c);
					// Exact, case-sensitive match on the device's default country name; if several
					// match, the last one wins, and if none does, DefaultCountry keeps its earlier
					// value.
					if (c.Name == defaultCountryName)
					{
						DefaultCountry = c;
						countryComboBox.SelectedItem = c;
					}
				}
			}
			countryComboBox.EndUpdate();
		}

		protected async Task SelectCountryAsync(ComboBox countryComboBox, string country)
		{
			var cData = await FindCountryAsync(country).ConfigureAwait(true);

			// Falls back to the country recorded by LoadCountryInfoAsync; with neither, the blank
			// entry at index 0 is chosen, but only when nothing is selected yet.
			var selectCountry = cData ?? DefaultCountry;

			if (selectCountry == null)
			{
				if (countryComboBox.Items.Count > 0 && countryComboBox.SelectedIndex == -1)
				{
					countryComboBox.SelectedIndex = 0;
				}
				return;
			}

			countryComboBox.SelectedItem = selectCountry;
		}

		void PopulateStateInfo(Guid countryUid, ComboBox stateComboBox, IEnumerable<State> states)
		{
			var blank = new State { Uid = Guid.Empty, Name = "<Unknown>", CountryUid = countryUid };

			stateComboBox.BeginUpdate();
			// List mode limits the choice to the loaded states; the blank entry, carrying the
			// country's Uid, starts selected.
			stateComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
			stateComboBox.Items.Clear();
			stateComboBox.Items.Add(blank);
			stateComboBox.DisplayMember = nameof(State.Name);
			stateComboBox.Items.AddRange(states.OrderBy(s => s.Name).ToArray());
			stateComboBox.SelectedItem = blank;
			stateComboBox.EndUpdate();
		}

		/// <summary>
		/// Gets the country UID of the selected country in the country combo box
		/// </summary>
		/// <param name="countryComboBox"></param>
		/// <returns>The selected country's UID</returns>
		static Guid GetSelectedCountryUid(ComboBox countryComboBox)
		{
			if (!(countryComboBox.SelectedItem is Country c))
				return Guid.Empty;
			return c.Uid;
		}

		protected async Task SelectStateAsync(ComboBox countryComboBox, ComboBox stateComboBox, string stateAbbreviation)
		{
			// Free-text mode, set when the country has no states, takes the abbreviation as typed;
			// list mode looks it up by code within the selected country and falls back to the
			// blank entry.
			if (stateComboBox.DropDownStyle == ComboBoxStyle.DropDown)
			{
				stateComboBox.Text = stateAbbreviation;
			}
			else
			{
				var countryUid = GetSelectedCountryUid(countryComboBox);
				var sData = await FindStateByAbbreviationAsync(countryUid, stateAbbreviation).ConfigureAwait(true);
				if (sData == null)
				{
					if (stateComboBox.Items.Count > 0)
					{
						stateComboBox.SelectedIndex = 0;
					}
					else
					{
						stateComboBox.SelectedIndex = -1;
					}
					return;
				}

				stateComboBox.SelectedItem = sData;
			}
		}

		async Task<State> FindStateByAbbreviationAsync(Guid countryUid, string findState)
		{
			if (countryUid == Guid.Empty) return null;
			if (findState == null) return null;
			var states = await Client.GetStateListAsync(countryUid, _cancelSource.Token).ConfigureAwait(true);
			// Matches Code only, ignoring case, so "tx" finds a state coded "TX"; FindStateAsync
			// also accepts the full name.
			return states.FirstOrDefault(state => string.Equals(state.Code, findState, StringComparison.InvariantCultureIgnoreCase));
		}

		protected async Task<State> FindStateAsync(Guid countryUid, string findRegion)
		{
			if (countryUid == Guid.Empty) return null;
			if (findRegion == null) return null;
			var states = await Client.GetStateListAsync(countryUid, _cancelSource.Token).ConfigureAwait(true);
			return states.FirstOrDefault(r =>
				String.Equals(r.Code, findRegion, StringComparison.InvariantCultureIgnoreCase) ||
				String.Equals(r.Name, findRegion, StringComparison.InvariantCultureIgnoreCase));
		}

		protected async Task<Country> FindCountryAsync(string findCountry)
		{
			if (findCountry == null) return null;
			var countries = await Client.GetCountryListAsync(_cancelSource.Token).ConfigureAwait(true);
			return countries.FirstOrDefault(c =>
				findCountry.Equals(c.Code, StringComparison.InvariantCultureIgnoreCase) ||  
				findCountry.Equals(c.Name, StringComparison.InvariantCultureIgnoreCase));
		}

		/// <summary>
		/// Loads the state combo.
		/// </summary>
		/// <param name="countryCombo">The country combo.</param>
		/// <param name="stateCombo">The state combo.</param>
		protected async Task LoadStateComboForCountryAsync(ComboBox countryCombo, ComboBox stateCombo)
		{
			var countryUid = GetSelectedCountryUid(countryCombo);
			await LoadStateComboForCountryUidAsync(countryUid, stateCombo).ConfigureAwait(true);
		}

		/// <summary>
		/// Loads the state combo.
		/// </summary>
		/// <param name="countryUid">The country UID.</param>
		/// <param name="stateCombo">The state combo.</param>
		async Task LoadStateComboForCountryUidAsync(Guid countryUid, ComboBox stateCombo)
		{
			var states = await Client.GetStateListAsync(countryUid).ConfigureAwait(true);
			// A country with states gets a pick list; one without gets a free-text box.
			if (states.Count > 0)
			{
				PopulateStateInfo(countryUid, stateCombo, states);
			}
			else
			{
				ClearStateInfo(stateCombo);
			}
		}

		/// <summary>
		/// Clear state info for give country.
		/// </summary>
		/// <param name="stateComboBox">State list controller.</param>
		void ClearStateInfo(ComboBox stateComboBox)
		{
			stateComboBox.BeginUpdate();
			// DropDown style marks free-text mode for SelectStateAsync and GetStateFromCombo, and
			// the text starts at the device's default state.
			stateComboBox.DropDownStyle = ComboBoxStyle.DropDown;
			stateComboBox.Items.Clear();
			stateComboBox.Text = Client.DeviceSettings.DefaultState;
			stateComboBox.EndUpdate();
		}

		/// <summary>
		/// Get state from state combo.
		/// </summary>
		/// <param name="stateCombo">combo of state</param>
		/// <returns>State code</returns>
		protected string GetStateFromCombo(ComboBox stateCombo)
		{
			if (stateCombo.DropDownStyle == ComboBoxStyle.DropDown)
			{
				return stateCombo.Text;
			}

			// In list mode index 0 is the blank entry, which maps to an empty code.
			if (stateCombo.SelectedIndex == 0)
			{
				return "";
			}
			return ((State)(stateCombo.SelectedItem)).Code;
		}
		#endregion
	}
}
