/*
 * Holds per-user connector settings in one shared, lazily created instance, whose typed properties
 * read and write named values through the base class's GetValue and SetValue. Each getter casts
 * the stored value and passes a built-in default alongside the name.
 */
using System;
using System.Collections.Generic;
using LorlaVel.VSFramework.Base.Configuration;

namespace LorlaVel.POSConnector.Core
{
    public class ConnectorUserSettings : Settings
    {
        private static ConnectorUserSettings _instance;

        /// <summary>
        /// Passes Level.CurrentUser so the base class scopes these values to the current user.
        /// </summary>
        public ConnectorUserSettings() : base(Level.CurrentUser)
        {
        }

        public static ConnectorUserSettings Current
        {
            get
            {
                // If Load throws, the instance is replaced by a fresh one that is never loaded,
                // and later calls return it without retrying.
                if (_instance == null)
                {
                    _instance = new ConnectorUserSettings();
                    try
                    {
                        _instance.Load();
                    }
                    catch (Exception)
                    {
                        _instance = new ConnectorUserSettings();
                    }
                }
                return _instance;
            }
        }

        public List<string> SearchColumnsDisplayed
        {
            // The default shows five columns, the first five of the nine in SearchColumnOrder's
            // default.
            get { return (List<string>)GetValue(nameof(SearchColumnsDisplayed), new List<string> { "AccountNumber", "FirstName", "LastName", "CompanyName", "PhoneNumber" }); }
            set { SetValue(nameof(SearchColumnsDisplayed), value); }
        }

        public List<string> SearchColumnOrder
        {
            get { return (List<string>)GetValue(nameof(SearchColumnOrder), new List<string> { "AccountNumber", "FirstName", "LastName", "CompanyName", "PhoneNumber", "EmailAddress", "City", "State", "Zip" }); }
            set { SetValue(nameof(SearchColumnOrder), value); }
        }

        public int SearchMaximumRows
        {
            get { return (int)GetValue(nameof(SearchMaximumRows), 500); }
            set { SetValue(nameof(SearchMaximumRows), value); }
        }

        public string SearchDefinitions
        {
            get { return (string)GetValue(nameof(SearchDefinitions), ""); }
            set { SetValue(nameof(SearchDefinitions), value); }
        }

        public List<string> PurchaseHistoryColumns
        {
            // Unlike the other defaults, this one is null, so callers must handle a missing list.
            get { return (List<string>)GetValue(nameof(PurchaseHistoryColumns), null); }
            set { SetValue(nameof(PurchaseHistoryColumns), value); }
        }
    }
}
