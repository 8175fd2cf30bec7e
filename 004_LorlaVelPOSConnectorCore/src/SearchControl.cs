/*
 * Models search definitions as a tree that XmlSerializer can write as XML. SearchDefinitions holds
 * a list of SearchDefinition objects, and each of those holds a list of SearchPart objects. Two
 * static methods turn the whole tree into one string and read it back. Both classes need a public
 * parameterless constructor, which XmlSerializer calls when reading. Those constructors start each
 * list empty, so a new object can be filled at once without null checks.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;
using System.IO;

namespace LorlaVel.POSConnector.Core
{
    [Serializable()]
    [System.Xml.Serialization.XmlRoot()]
    [System.Xml.Serialization.XmlType()]
    public class SearchDefinitions
    {
        List<SearchDefinition> _definitions;

        public static SearchDefinitions DeserializeDefinitions(string serializedString)
        {
            SearchDefinitions definitions;

            // The using block disposes the reader even when Deserialize throws.
            using (StringReader sr = new StringReader(serializedString))
            {
                System.Xml.Serialization.XmlSerializer xml = new System.Xml.Serialization.XmlSerializer(typeof(SearchDefinitions));

                // Malformed XML or an unexpected root element throws InvalidOperationException,
                // and the exception reaches the caller.
                definitions = (SearchDefinitions)xml.Deserialize(sr);
            }

            return definitions;
        }

        public static string SerializeDefinitions(SearchDefinitions definitions)
        {
            StringBuilder sb = new StringBuilder();

            using (StringWriter sw = new StringWriter(sb))
            {
                System.Xml.Serialization.XmlSerializer xml = new System.Xml.Serialization.XmlSerializer(typeof(SearchDefinitions));

                // The XmlArrayItem attributes make each definition, and each part inside it, an
                // array item under its list element.
                xml.Serialize(sw, definitions);
            }

            return sb.ToString();
        }

        /// <summary>
        /// Returns all the SearchDefinition objects.
        /// </summary>
        [System.Xml.Serialization.XmlArray()]
        [System.Xml.Serialization.XmlArrayItem(typeof(SearchDefinition))]
        public List<SearchDefinition> Definitions
        {
            get { return _definitions; }
            set { _definitions = value; }
        }

        public SearchDefinitions()
        {
            // Starting with an empty list lets callers Add without a null check. A setter call can
            // still replace the list with null.
            _definitions = new List<SearchDefinition>();
        }
    }

    [Serializable()]
    [System.Xml.Serialization.XmlType()]
    public class SearchDefinition
    {
        List<SearchPart> _parts;

        /// <summary>
        /// Returns all the SearchPart objects in this definition.
        /// </summary>
        [System.Xml.Serialization.XmlArray()]
        [System.Xml.Serialization.XmlArrayItem(typeof(SearchPart))]
        public List<SearchPart> Parts
        {
            get { return _parts; }
            set { _parts = value; }
        }

        public SearchDefinition()
        {
            // An empty parts list is written as an empty Parts element, not left out.
            _parts = new List<SearchPart>();
        }
    }
}
