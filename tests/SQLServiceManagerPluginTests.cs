using System.Collections.Generic;
using System.IO;
using System.Reflection;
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
            File.Delete(Path.Combine(Folder, "started.log"));
            Host.Program(Path.Combine(Folder, "fake-launcher.sh"));
            ActApplication app = Load(new SQLServiceManagerPlugin(), "fake-launcher.sh");

            app.RaiseLoad();
            Assert.Null(app.Explorer.CommandBarCollection["Toolbar"].ControlCollection["Tools>Manager"]);

            app.Logon();
            CommandBarControl button = Assert.Single(app.Explorer.CommandBarCollection["BarTop"].ControlCollection["Tools"].SubItems);
            Assert.Equal("Tools>Services", button.Command);
            Assert.Equal("Services", button.Text);

            Assert.Empty(Host.Dialogs(() => Assert.True(app.RunCommand("Tools>Services"))));
            Assert.Equal(new[] { "fake-launcher.sh" }, Host.Started(Folder, 1));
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
