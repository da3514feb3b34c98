// Stand-in for the obfuscator's hidden-string run-time. It decodes nothing and the project ships
// no text for any id: the text for an id comes from a plain "id=text" file named after the calling
// assembly and lying beside it (<AssemblyName>.strings), when a test or a try has put one there;
// otherwise the id itself comes back as "#<id>". Each obfuscated name below is a one-line forwarder.
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Runtime.CompilerServices;

namespace Stubs
{
    public static class HiddenStrings
    {
        public static string Get(Assembly caller, int id)
        {
            string path = Path.Combine(Path.GetDirectoryName(caller.Location), caller.GetName().Name + ".strings");
            if (File.Exists(path))
            {
                foreach (string line in File.ReadAllLines(path))
                {
                    int eq = line.IndexOf('=');
                    if (eq > 0 && line.Substring(0, eq).Trim() == id.ToString())
                        return line.Substring(eq + 1).Replace("\\n", "\n");
                }
            }
            return "#" + id;
        }
    }
}

namespace QKFe5fo6OkTAaQCUav
{
    public static class WcMNxJFDYfjm9be7bq
    {
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static string WvdIMd0Arj(int id) { return Stubs.HiddenStrings.Get(Assembly.GetCallingAssembly(), id); }
    }
}

namespace Digests.Crypto
{
    public static class AssemblyCryptoHelper
    {
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static string LoadEncryptedString(int id) { return Stubs.HiddenStrings.Get(Assembly.GetCallingAssembly(), id); }
    }
}

namespace Q5i75LOUktdvwJ8tFm
{
    public static class CryptoHelper
    {
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static string DecryptText(int id) { return Stubs.HiddenStrings.Get(Assembly.GetCallingAssembly(), id); }
    }
}

namespace UkE6HeaprLytxUmQfH
{
    public static class GDrsSwTrUWTmO8A9T7
    {
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static string jZ54ajQEP(int id) { return Stubs.HiddenStrings.Get(Assembly.GetCallingAssembly(), id); }
    }
}

namespace Cryptography.Helpers
{
    public static class CryptoHelper
    {
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static string LoadEncryptedString(int id) { return Stubs.HiddenStrings.Get(Assembly.GetCallingAssembly(), id); }
    }
}

namespace Core.Hashing
{
    public static class CryptoHelpers
    {
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static string DecodeStringById(int id) { return Stubs.HiddenStrings.Get(Assembly.GetCallingAssembly(), id); }
    }
}
