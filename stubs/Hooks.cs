// Stand-ins for the obfuscator's start-up hooks: one plain stand-in each, doing nothing.
// The hooks that are members of a part's own partial classes lie in stubs/Parts/ and are compiled
// into that part.
namespace AppBootstrap
{
    public static class Bootstrapper
    {
        public static void kLjw4iIsCLsZtxc4lksN0j() { }
    }
}

namespace Initialization
{
    public static class InitializationBridge
    {
        public static void NoOperation() { }
    }
}

namespace App.Startup
{
    public static class Bootstrap2
    {
        public static void b2edugNzY87a2() { }
    }
}

namespace Resources
{
    public static class ResourceBootstrap
    {
        public static void EnsureInitialized() { }
    }
}

namespace Startup
{
    public static class Bootstrapper
    {
        public static void DoNothing() { }
    }
}

namespace ApplicationHost
{
    public static class Bootstrapper
    {
        public static void Initialize() { }
    }
}

public static class ComponentInitializer
{
    public static void InitializeGuard() { }
}
