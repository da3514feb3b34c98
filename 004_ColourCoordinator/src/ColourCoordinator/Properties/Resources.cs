using System.Drawing;

namespace ColourCoordinator.Properties
{
    /// <summary>The menu button's icon and the dialog's images: hidden art, so each is a blank placeholder.</summary>
    internal static class Resources
    {
        internal static Icon ColourButtonIcon()
        {
            return Stubs.BlankArt.Icon();
        }

        internal static Image ColourPickerImage()
        {
            return Stubs.BlankArt.Image();
        }

        internal static Image HeaderImage()
        {
            return Stubs.BlankArt.Image();
        }
    }
}
