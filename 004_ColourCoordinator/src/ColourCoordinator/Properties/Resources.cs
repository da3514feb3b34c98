using System.Drawing;

namespace ColourCoordinator.Properties
{
    /// <summary>The menu button's icon and the dialog's images: hidden art, so each is a blank placeholder.</summary>
    internal static class Resources
    {
        internal static Icon y8ohfaeJbq()
        {
            return Stubs.BlankArt.Icon();
        }

        internal static Image YlNh5Ln0C6()
        {
            return Stubs.BlankArt.Image();
        }

        internal static Image ilWhyLoQIR()
        {
            return Stubs.BlankArt.Image();
        }
    }
}
