using System.Drawing;

// Blank placeholder images: the artwork of these resources is not part of the repository.
namespace LorlaVel.POSConnector.Core.Properties
{
	internal static class Resources
	{
		internal static Bitmap Splash => Blank.Image(400, 250);
	}
}

namespace LorlaVel.POSConnector.Properties
{
	internal static class Resources
	{
		internal static Bitmap cancel_btn => Blank.Image(16, 16);
		internal static Bitmap magnify_btn => Blank.Image(16, 16);
	}
}

namespace LorlaVel.POSConnector
{
	internal static class Blank
	{
		internal static Bitmap Image(int width, int height) => new Bitmap(width, height);
	}
}
