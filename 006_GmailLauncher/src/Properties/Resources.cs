using System.Drawing;

namespace GmailLauncher.Properties
{
    /// <summary>The launch button's image: its art is hidden, so it is a blank placeholder.</summary>
    internal static class Resources
    {
        internal static Image LaunchButtonImage
        {
            get { return Stubs.BlankArt.Image(); }
        }
    }
}
