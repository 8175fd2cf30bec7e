using System.Windows.Forms;
using LorlaVel.VSFramework.OrderProcessing;

namespace LorlaVel.POSConnector.Core
{
    //Class that wraps a Club so it implements ToString for ComboBoxes and the like
    public class ClubWrapper
    {
        private Club _club;

        public ClubWrapper(Club club)
        {
            _club = club;
        }

        public Club Club
        {
            get { return _club; }
        }

        /// <summary>
        /// Falls back to the club id when the name is null or empty, so list entries never show up
        /// blank; a null club throws here.
        /// </summary>
        public override string ToString()
        {
            if (string.IsNullOrEmpty(_club.Name))
            {
                return string.Format("<Unknown Club: {0}>", _club.Id);
            }
            else
            {
                return _club.Name;
            }
        }
    }
}
