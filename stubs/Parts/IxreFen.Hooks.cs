// Stand-in for the obfuscator's per-instance start-up hook of part 003's add-in (a member of its
// partial class): a plain stand-in, doing nothing.
namespace IxreFen.ActPlugin
{
    public partial class EvlaVikActPlugin
    {
        private static void nTbTjQEEtWpHRElLclR(object instance) { }
    }
}
