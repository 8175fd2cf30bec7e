/*
 * Wraps a Club so ToString yields its name, or an "<Unknown Club: Id>" placeholder when the name
 * is null or empty.
 */
using LorlaVel.VSFramework.OrderProcessing;

namespace LorlaVel.POSConnector
{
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
