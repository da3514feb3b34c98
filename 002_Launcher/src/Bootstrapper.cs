/*
 * Starts a Windows Forms app: Main calls AppBootstrap.Bootstrapper.kLjw4iIsCLsZtxc4lksN0j, turns
 * on visual styles, sets text rendering when ShouldContinue allows it, calls
 * ComponentInitializer.InitializeGuard, and then shows StartStopSQLService.Form1 as the main
 * window.
 */
using Microsoft.Win32;
using System;
using System.Runtime.CompilerServices;
using System.ServiceProcess;
using System.Windows.Forms;

namespace Launcher
{
    internal static class Bootstrapper
    {
        [MethodImpl(MethodImplOptions.NoInlining)]
        [STAThread]
        static void Main()
        {
            AppBootstrap.Bootstrapper.kLjw4iIsCLsZtxc4lksN0j();
            Application.EnableVisualStyles();

            if (ShouldContinue())
            {
                // This has to run before any window is created, which holds because the form is
                // only built further down.
                Application.SetCompatibleTextRenderingDefault(false);
            }

            ComponentInitializer.InitializeGuard();

            // Blocks in the message loop until Form1 closes, so Main returns only then.
            Application.Run(new StartStopSQLService.Form1());
        }


        /// <summary>
        /// Runs before Main, so AppBootstrap.Bootstrapper.kLjw4iIsCLsZtxc4lksN0j is called here and again at the
        /// top of Main.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        static Bootstrapper()
        {
            InitializeServices();
        }

        [MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        internal static bool ShouldContinue()
        {
        
        // Because this returns true, Main always sets the text rendering default.
        return true;
        
        }


        [MethodImpl(MethodImplOptions.NoInlining)]
        internal static bool IsAlreadyRunning()
        {
        
        return false;
        
        }


        [MethodImpl(MethodImplOptions.NoInlining)]
        internal static void InitializeServices()
        {
            
            AppBootstrap.Bootstrapper.kLjw4iIsCLsZtxc4lksN0j();
        }
    }
}
