// Stand-in for the obfuscator's hidden art (icons and images behind obfuscated getters) and for
// the parts' missing resource art: every picture is a blank placeholder.
using System.Drawing;

namespace Stubs
{
    public static class BlankArt
    {
        public static Image Image()
        {
            return new Bitmap(16, 16);
        }

        public static Icon Icon()
        {
            return System.Drawing.Icon.FromHandle(new Bitmap(16, 16).GetHicon());
        }
    }
}

namespace bZulD6nCDxBOP0qCnT
{
    public static class mvy9cQ6ksIOeM9yMYZ
    {
        public static Icon YsShUZymG() { return Stubs.BlankArt.Icon(); }

        public static Icon omJpvGc5Y() { return Stubs.BlankArt.Icon(); }
    }
}
