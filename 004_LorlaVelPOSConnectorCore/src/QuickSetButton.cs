/*
 * Pairs a button label with an account number, shows the pair as one line of text, and turns a
 * button into an XML string and back with XmlSerializer. Deserialize reads the text that Serialize
 * produces.
 */
using System.Text;
using System.Windows.Forms;
using System.IO;

namespace LorlaVel.POSConnector.Core
{
    /// <summary>
    /// Represents a quick set button.
    /// </summary>
    public class QuickSetButton
    {
        private string _buttonText;
        private string _accountNumber;

        public string ButtonText
        {
            get { return _buttonText; }
            set { _buttonText = value; }
        }

        /// <summary>
        /// Account Number or Login ID or whatnot associated with QuickSet Button.
        /// </summary>
        public string AccountNumber
        {
            get { return _accountNumber; }
            set { _accountNumber = value; }
        }

        public override string ToString()
        {
            // For example, ButtonText "Main" and AccountNumber "1001" give "Main (1001)". A null
            // field formats as empty text, giving "Main ()".
            return string.Format("{0} ({1})", _buttonText, _accountNumber);
        }

        public static string Serialize(QuickSetButton button)
        {
            // XmlSerializer writes public read/write properties, so the private fields reach the
            // XML only through ButtonText and AccountNumber.
            System.Xml.Serialization.XmlSerializer s = new System.Xml.Serialization.XmlSerializer(typeof(QuickSetButton));
            System.Text.StringBuilder sb = new System.Text.StringBuilder();
            StringWriter sw = new StringWriter(sb);
            s.Serialize(sw, button);

            // The StringWriter writes directly into sb, so sb already holds the whole XML
            // document.
            return sb.ToString();
        }

        public static QuickSetButton Deserialize(string serializedButton)
        {
            System.Xml.Serialization.XmlSerializer s = new System.Xml.Serialization.XmlSerializer(typeof(QuickSetButton));
            StringReader sr = new StringReader(serializedButton);

            // If the root element does not match QuickSetButton, Deserialize throws
            // InvalidOperationException instead of returning null.
            return (QuickSetButton)s.Deserialize(sr);
        }
    }
}
