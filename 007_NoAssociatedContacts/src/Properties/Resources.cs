using System.Drawing;

namespace NoAssociatedContacts.Properties
{
    /// <summary>The buttons' icons: their art is missing, so each is a blank placeholder.</summary>
    internal static class Resources
    {
        internal static Icon PrimaryButtonIcon
        {
            get { return Stubs.BlankArt.Icon(); }
        }

        internal static Icon SecondaryButtonIcon
        {
            get { return Stubs.BlankArt.Icon(); }
        }
    }
}
