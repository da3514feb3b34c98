using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using System.Threading;
using Act.UI;
using Act.UI.Core;
using Append2Field;
using Xunit;

namespace Tests
{
    public class SQLServiceManagerPluginTests
    {
        private static readonly string Folder = Path.GetDirectoryName(typeof(SQLServiceManagerPlugin).Assembly.Location);

        /// <summary>The host with a "Tools" item on the menu bar and on a toolbar, and made-up texts naming them and the program.</summary>
        private static ActApplication Load(SQLServiceManagerPlugin plugin, string program)
        {
            Host.Strings(typeof(SQLServiceManagerPlugin).Assembly, new Dictionary<int, string>
            {
                { 0, "Tools>Manager" }, { 166, "Tools>Services" }, { 118, "Services" }, { 286, program },
                { 356, "Toolbar" }, { 396, "BarTop" }, { 430, ">" }
            });
            ActApplication app = Host.Load(plugin, "Tools");
            app.Explorer.CommandBarCollection.Add(new CommandBar("Toolbar", CommandBarType.Toolbar));
            app.Explorer.CommandBarCollection["Toolbar"].ControlCollection.Add(new CommandBarButton("Tools", "Tools", null, "Tools", null, null));
            return app;
        }

        [Fact]
        public void MenuButtonAtLogonStartsTheProgramBesideTheAddIn()
        {
            string marker = Path.Combine(Folder, "started.marker");
            string program = Path.Combine(Folder, "fake-launcher.sh");
            File.Delete(marker);
            File.WriteAllText(program, "#!/bin/sh\ntouch \"$(dirname \"$0\")/started.marker\"\n");
            Process.Start("chmod", "+x " + program).WaitForExit();
            ActApplication app = Load(new SQLServiceManagerPlugin(), "fake-launcher.sh");

            app.RaiseLoad();
            Assert.Null(app.Explorer.CommandBarCollection["Toolbar"].ControlCollection["Tools>Manager"]);

            app.Logon();
            CommandBarControl button = Assert.Single(app.Explorer.CommandBarCollection["BarTop"].ControlCollection["Tools"].SubItems);
            Assert.Equal("Tools>Services", button.Command);
            Assert.Equal("Services", button.Text);

            Assert.Empty(Host.Dialogs(() => Assert.True(app.RunCommand("Tools>Services"))));
            for (int i = 0; i < 50 && !File.Exists(marker); i++)
                Thread.Sleep(100);
            Assert.True(File.Exists(marker));
        }

        [Fact]
        public void AMissingProgramIsReportedWithItsPath()
        {
            ActApplication app = Load(new SQLServiceManagerPlugin(), "missing.exe");
            app.Logon();
            Seen seen = Assert.Single(Host.Dialogs(() => app.RunCommand("Tools>Services")));
            Assert.EndsWith(Path.Combine(Folder, "missing.exe"), seen.Message);
        }

        [Fact]
        public void UIClosingRemovesTheButtons()
        {
            SQLServiceManagerPlugin plugin = new SQLServiceManagerPlugin();
            ActApplication app = Load(plugin, "Launcher.exe");
            Host.Call(plugin, "AddToolbarButton", "Tools>Manager", "Services", null, false, Host.Handler<CommandHandler>(plugin, "LaunchServiceManager"));
            app.Logon();
            Assert.NotNull(app.Explorer.CommandBarCollection["Toolbar"].ControlCollection["Tools>Manager"]);
            Assert.NotNull(app.Explorer.CommandBarCollection["BarTop"].ControlCollection["Tools>Services"]);

            app.CloseUI();
            Assert.Null(app.Explorer.CommandBarCollection["Toolbar"].ControlCollection["Tools>Manager"]);
            Assert.Null(app.Explorer.CommandBarCollection["BarTop"].ControlCollection["Tools>Services"]);
            Assert.False(app.RunCommand("Tools>Services") || app.RunCommand("Tools>Manager"));
        }
    }
}
