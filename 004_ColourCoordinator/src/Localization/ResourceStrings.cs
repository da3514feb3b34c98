/*
 * Sets up a process-wide startup step, then loads the static Strings field with the text stored
 * under id 0. The bootstrapper runs before that lookup, and the instance constructor repeats the
 * runtime initialization call.
 */
using System;
using System.Windows.Forms;

namespace Localization
{
    partial class ResourceStrings
    {
        public static string Strings;

        public ResourceStrings()
        {
            InitializeRuntime();
            ydW37IyBdhyb3adK4Y(this);
        }

        static ResourceStrings()
        {
            StartRuntime();
            InitializeRuntime();
            // Filled once per process, on first use of the class, after StartRuntime and
            // InitializeRuntime have run.
            Strings = (string)GetStringResource(0);
        }

        internal static void InitializeRuntime()
        {
            Initialization.InitializationBridge.NoOperation();
        }

        internal static void StartRuntime()
        {
            AppBootstrap.Bootstrapper.kLjw4iIsCLsZtxc4lksN0j();
        }

        internal static object GetStringResource(int id)
        {
            return Q5i75LOUktdvwJ8tFm.CryptoHelper.DecryptText(id);
        }
    }
}
