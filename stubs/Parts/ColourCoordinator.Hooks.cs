// Stand-in for the obfuscator's per-instance start-up hooks of part 004's ActPlugin and
// ResourceStrings: they do nothing.
namespace ColourCoordinator
{
    public partial class ActPlugin
    {
        internal static void P1GwcNsobJJQmE84Ou(ActPlugin instance)
        {
        }
    }
}

namespace Localization
{
    partial class ResourceStrings
    {
        internal static void ydW37IyBdhyb3adK4Y(ResourceStrings instance)
        {
        }
    }
}
