/*
 * One condition of a search, pairing a property definition with an operator value and an input
 * value. All three have public setters, so XmlSerializer can rebuild the object.
 */
using System.Xml.Serialization;


namespace LorlaVel.POSConnector
{
    [XmlType]
    public class SearchPart
    {
        private EntityPropertyDef _propertyDef;
        private SearchOpValue _opValue;
        private SearchInputValue _inputValue;

        /// <summary>
        /// XmlSerializer needs this parameterless constructor. It leaves all three parts null until
        /// they are set.
        /// </summary>
        public SearchPart()
        {
        }

        public SearchPart(EntityPropertyDef propDef, SearchOpValue opValue, SearchInputValue inputValue)
        {
            _propertyDef = propDef;
            _opValue = opValue;
            _inputValue = inputValue;
        }

        public EntityPropertyDef PropertyDefinition
        {
            get { return _propertyDef; }
            set { _propertyDef = value; }
        }

        public SearchOpValue OpValue
        {
            get { return _opValue; }
            set { _opValue = value; }
        }

        public SearchInputValue InputValue
        {
            get { return _inputValue; }
            set { _inputValue = value; }
        }
    }
}
