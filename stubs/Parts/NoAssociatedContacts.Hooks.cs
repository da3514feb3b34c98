// Stand-in for the obfuscator's per-instance start-up hook of part 007's AppInfo: does nothing.
namespace NoAssociatedContacts
{
    public partial class AppInfo
    {
        internal static void InitializeComponent(AppInfo instance)
        {
        }
    }
}
