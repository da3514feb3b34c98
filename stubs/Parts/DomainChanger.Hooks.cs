// Stand-in for the obfuscator's per-instance start-up hook of part 005's TextPair: does nothing.
namespace TextPairs
{
    partial class TextPair
    {
        internal static void RegisterInstance(TextPair instance)
        {
        }
    }
}
