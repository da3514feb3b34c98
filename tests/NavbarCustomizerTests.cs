using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Act.UI;
using Infragistics.Win;
using Infragistics.Win.UltraWinExplorerBar;
using NavbarCustomizer;
using NavbarCustomizer.Config;
using NavbarCustomizer.Forms;
using Xunit;

namespace Tests
{
    public class NavbarCustomizerTests
    {
        private static readonly string ConfigFile = Path.Combine(Path.GetDirectoryName(typeof(ConfigManager).Assembly.Location), "XMLCommands.xml");

        /// <summary>The Logger's folder is fixed once, by its static constructor: point it under the test's folder.</summary>
        static NavbarCustomizerTests()
        {
            string home = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME");
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "navbar-logs"));
            Logger.GetInstance.GetLogsFolder();
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", home);
        }

        public NavbarCustomizerTests()
        {
            File.Delete(ConfigFile);
        }

        private static ActApplication Logon(UltraExplorerBar navbar)
        {
            ActApplication app = Host.Load(new NavbarCustomizerPlugin(), "Navbar");
            if (navbar != null)
                app.Controls.Add(navbar);
            app.Logon();
            return app;
        }

        private static T Get<T>(object form, string field)
        {
            return (T)form.GetType().GetField(field, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(form);
        }

        /// <summary>Runs the Settings item's command; once the dialog shows, sets its controls and clicks OK (or Cancel).</summary>
        private static decimal[] Settings(ActApplication app, bool enable, int width, int height, string button)
        {
            decimal[] shown = null;
            Timer timer = new Timer { Interval = 50 };
            timer.Tick += (s, e) =>
            {
                SettingsForm form = Application.OpenForms.OfType<SettingsForm>().FirstOrDefault(f => f.Visible);
                if (form == null)
                    return;
                timer.Stop();
                shown = new[] { Get<CheckBox>(form, "cbEnable").Checked ? 1m : 0m, Get<NumericUpDown>(form, "nudImageWidth").Value, Get<NumericUpDown>(form, "nudImageHeight").Value };
                Get<CheckBox>(form, "cbEnable").Checked = enable;
                Get<NumericUpDown>(form, "nudImageWidth").Value = width;
                Get<NumericUpDown>(form, "nudImageHeight").Value = height;
                Get<Button>(form, button).PerformClick();
            };
            timer.Start();
            Assert.True(app.RunCommand("Navbar Customizer"));
            timer.Dispose();
            return shown;
        }

        private static void AssertUntouched(UltraExplorerBar navbar)
        {
            Assert.Equal(new Size(32, 32), navbar.ImageSizeLarge);
            Assert.Equal(DefaultableBoolean.Default, navbar.Appearance.FontData.Underline);
        }

        [Fact]
        public void SettingsItemSavesThroughOkAndRestylesTheNavbarLogoffRemovesIt()
        {
            UltraExplorerBar navbar = new UltraExplorerBar { Name = "ultraExplorerBar1" };
            ActApplication app = Logon(navbar);
            app.Logon();
            var parent = app.Explorer.CommandBarCollection["BarTop"].ControlCollection["Navbar"];
            Assert.Equal("Settings", Assert.Single(parent.SubItems).Text);

            Settings(app, true, 24, 20, "btnOK");

            Assert.Equal(new Size(24, 20), navbar.ImageSizeLarge);
            Assert.Equal(new Size(24, 20), navbar.ImageSizeSmall);
            Assert.Equal(DefaultableBoolean.False, navbar.Appearance.FontData.Underline);
            Assert.Equal(DefaultableBoolean.False, navbar.Appearance.FontData.Strikeout);
            Assert.Equal(new[] { 1m, 24m, 20m }, Settings(app, true, 24, 20, "btnCancel"));
            UltraExplorerBar next = new UltraExplorerBar { Name = "ultraExplorerBar1" };
            Logon(next);
            Assert.Equal(new Size(24, 20), next.ImageSizeSmall);

            app.Logoff();
            Assert.Empty(parent.SubItems);
            Assert.False(app.RunCommand("Navbar Customizer"));
        }

        [Fact]
        public void NoSavedSettingsGiveTheDefaultsCancelSavesNothingNotEnabledLeavesTheNavbar()
        {
            UltraExplorerBar navbar = new UltraExplorerBar { Name = "ultraExplorerBar1" };
            ActApplication app = Logon(navbar);
            AssertUntouched(navbar);

            Assert.Equal(new[] { 0m, 16m, 16m }, Settings(app, true, 50, 50, "btnCancel"));
            Assert.False(File.Exists(ConfigFile));
            AssertUntouched(navbar);

            Settings(app, false, 50, 50, "btnOK");
            NavbarCustomizerConfig saved = (NavbarCustomizerConfig)new ConfigManager().LoadConfig();
            Assert.Equal(new object[] { false, 50, 50 }, new object[] { saved.EnableNavbarCustomizer, saved.ImageWidth, saved.ImageHeight });
            AssertUntouched(navbar);
        }

        [Fact]
        public void HostWithoutNavbarLogsAndPrompts()
        {
            ActApplication app = null;
            Seen seen = Assert.Single(Host.Dialogs(() => app = Logon(null)));
            Assert.Equal(new IndexOutOfRangeException().Message, seen.Message);
            Assert.NotNull(app.Explorer.CommandBarCollection["BarTop"].ControlCollection["Navbar Customizer"]);
            string log = Directory.GetFiles(Logger.GetInstance.GetLogsFolder()).Single(f => f.Contains("Log_" + DateTime.Now.ToString("M.d.yyyy")));
            Assert.Contains("[ERROR]" + seen.Message, File.ReadAllText(log));
        }

        [Fact]
        public void NewDailyFilePrunesOnlyItsOwnFilesOlderThan48Days()
        {
            string folder = Logger.GetInstance.GetLogsFolder();
            string today = Directory.GetFiles(folder).Single(f => f.Contains("Log_" + DateTime.Now.ToString("M.d.yyyy")));
            File.Delete(today);
            string[] files = { "#280log_1.1.2000.txt", "#280Log_2.2.2000.txt", "other.txt" };
            int[] ages = { 49, 47, 60 };
            for (int i = 0; i < files.Length; i++)
            {
                files[i] = Path.Combine(folder, files[i]);
                File.WriteAllText(files[i], "");
                File.SetCreationTime(files[i], DateTime.Now.AddDays(-ages[i]));
                File.SetLastWriteTime(files[i], DateTime.Now.AddDays(-ages[i]));
            }

            Activator.CreateInstance(typeof(Logger), true);

            Assert.Equal(new[] { false, true, true }, files.Select(File.Exists));
            Assert.Contains("[INFO]", File.ReadAllText(today));
            File.Delete(files[1]);
            File.Delete(files[2]);
        }
    }
}
