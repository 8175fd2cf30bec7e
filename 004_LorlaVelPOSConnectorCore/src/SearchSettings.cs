using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace LorlaVel.POSConnector.Core
{
    /// <summary>
    /// Search Property is a user-defined search behavior on a data entity property.
    /// i.e. In Customers entity 'First Name' search may define to Search 'Contains' and 'any word'
    /// </summary>
    [XmlType]
    public class SearchPart
    {
        //-----------------------
        // Member Variables
        //-----------------------
        private EntityPropertyDef _propertyDef;
        private SearchOpValue _opValue;
        private SearchInputValue _inputValue;

        //--------------
        // Constructors
        //--------------
        /// <summary>
        /// Constructor
        /// </summary>
        public SearchPart() { }

        /// <summary>
        /// Constructor
        /// </summary>
        public SearchPart(EntityPropertyDef propDef, SearchOpValue opValue, SearchInputValue inputValue)
        {
            // The arguments are stored as given; no null or range checks are made here.
            _propertyDef = propDef;
            _opValue = opValue;
            _inputValue = inputValue;
        }

        //------------------
        // Properties
        //------------------
        /// <summary>
        /// Property Definition
        /// </summary>
        public EntityPropertyDef PropertyDefinition
        {
            get { return _propertyDef; }
            set { _propertyDef = value; }
        }

        /// <summary>
        /// Operation Value
        /// </summary>
        public SearchOpValue OpValue
        {
            get { return _opValue; }
            set { _opValue = value; }
        }

        /// <summary>
        /// Input Value
        /// </summary>
        public SearchInputValue InputValue
        {
            get { return _inputValue; }
            set { _inputValue = value; }
        }
    }

    /// <summary>
    /// Search Settings hold the state for a set of search properties for a given Search Property Set.
    /// </summary>
    public class SearchSettings
    {
        /// <summary>
        /// Function to determine if a string was present in a list of strings
        /// </summary>
        internal static bool IsPropertyInList(List<string> stringList, string name)
        {
            foreach (string s in stringList)
            {
                // Uses ordinal, case-sensitive string equality, so "phone" does not match "Phone";
                // a null name matches only a null entry.
                if (s == name)
                    return true;
            }
            return false;
        }

        /// <summary>
        /// Function to determine if a displayed property string was present in a list of strings
        /// </summary>
        internal static bool IsPropertyInDisplayList(List<string> stringList, string name)
        {
            foreach (string s in stringList)
            {
                // Compares only the name part of each stored entry, so "Phone,80" matches a lookup
                // for "Phone" whatever its width.
                if (GetDisplayedColumnName(s) == name)
                    return true;
            }
            return false;
        }

        /// <summary>
        /// Function to get the width from the displayed property.
        /// </summary>
        internal static int GetDisplayedColumnWidth(string displayedProp)
        {
            // check to see if string is built correctly
            string[] strArray = displayedProp.Split(',');
            // Only an entry with exactly one comma counts as well formed; "Name" alone or
            // "A,B,100" both give -1, so a name that contains a comma can never carry a width.
            if (strArray.GetLength(0) != 2)
                return -1;

            int width;
            // A non-numeric width such as "Name,wide" also gives -1, so callers cannot tell a
            // malformed entry from a bad number.
            if (int.TryParse(strArray[1], out width))
                return width;

            return -1;
        }

        /// <summary>
        /// Function to get the column name from the displayed property.
        /// </summary>
        internal static string GetDisplayedColumnName(string displayedProp)
        {
            // Split always yields at least one element, so this never throws on an entry without a
            // comma; "Name" returns "Name" and "Name,120" also returns "Name".
            string[] strArray = displayedProp.Split(',');
            return strArray[0];
        }

        /// <summary>
        /// Function to build a displayed column string from a name and width.
        /// </summary>
        internal static string BuildDisplayedColumn(string name, int width)
        {
            // Produces the "name,width" form read back by GetDisplayedColumnName and
            // GetDisplayedColumnWidth, e.g. ("Phone", 80) gives "Phone,80".
            return string.Format("{0},{1}", name, width);
        }

        /// <summary>
        /// Function to convert Search OpValue to string.
        /// </summary>
        internal static string GetOpDisplayText(SearchOpValue value)
        {
            switch (value)
            {
                case SearchOpValue.None:
                    return "None";
                case SearchOpValue.Contains:
                    return "Contains";
                case SearchOpValue.ExactMatch:
                    return "Exact Match";
                case SearchOpValue.StartsWith:
                    return "Starts With";
                case SearchOpValue.EndsWith:
                    return "EndsWith";
                // Any value outside the named members, such as one cast from an integer, falls
                // through to this label instead of throwing.
                default:
                    return "<Unknown>";
            }
        }

        /// <summary>
        /// Function to convert Search InputValue to string.
        /// </summary>
        internal static string GetInputDisplayText(SearchInputValue value)
        {
            switch (value)
            {
                case SearchInputValue.AnyWord:
                    return "Any Word";
                case SearchInputValue.CompleteLine:
                    return "Complete Line";
                case SearchInputValue.FirstWord:
                    return "First Word";
                case SearchInputValue.SecondWord:
                    return "Second Word";
                case SearchInputValue.ThirdWord:
                    return "Third Word";
                // As with the match rule labels, an undefined value gets a placeholder label
                // rather than an exception.
                default:
                    return "<Unknown>";
            }
        }

    }
}
