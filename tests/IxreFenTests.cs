using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using Act.Framework.Contacts;
using Act.UI;
using Act.UI.Core;
using IxreFen.ActPlugin;
using Xunit;

namespace Tests
{
    public class IxreFenTests
    {
        // The made-up pages are little programs in this folder; each writes its own name to Log.
        private static readonly string Dir = Path.Combine(Path.GetTempPath(), "ixrefen-pages");
        private static readonly string Log = Path.Combine(Dir, "started.log");

        private readonly EvlaVikActPlugin plugin = new EvlaVikActPlugin();
        private readonly ActApplication app;

        public IxreFenTests()
        {
            Directory.CreateDirectory(Dir);
            File.Delete(Log);
            Host.Strings(typeof(EvlaVikActPlugin).Assembly, new Dictionary<int, string>
            {
                [1764] = "BarTop", [1798] = "/", [0] = "Tools/Links", [314] = "Links",
                [352] = "Tools/Links/1", [498] = "One", [532] = "Tools/Links/2", [686] = "Two",
                [708] = "Tools/Links/3", [832] = "Three", [870] = "Tools/Links/4", [992] = "Four",
                [240] = Page("one"), [1710] = Page("two"), [180] = Page("three"), [114] = Page("four"),
                [1034] = "CONTACTDETAILVIEW", [1088] = "Page", [1116] = "Opens the page", [1172] = "OpenPage",
                [1210] = "contact detail", [1640] = "CONTACT LIST", [1258] = "No contact.", [1366] = Dir + "/{0}"
            });
            app = Host.Load(plugin, "Tools");
        }

        private CommandBarControl Tools => app.Explorer.CommandBarCollection["BarTop"].ControlCollection["Tools"];

        /// <summary>What OnLoad does once the licence check passes (the stand-in always refuses).</summary>
        private void BehindLicenceCheck()
        {
            typeof(EvlaVikActPlugin).GetField("_ActApp", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, app);
            Host.Call(plugin, "AddAfterLogonHandler", app, Host.Handler<EventHandler>(plugin, "OnAfterLogon"));
            Host.Call(plugin, "AddBeforeLogoffHandler", app, Host.Handler<EventHandler>(plugin, "OnBeforeLogoff"));
        }

        private static string Page(string name)
        {
            return Host.Program(Path.Combine(Dir, name));
        }

        [Fact]
        public void LogonAddsTheLinksMenuWhoseCommandsOpenTheirPagesAndLogoffRemovesIt()
        {
            app.Logon();
            Assert.Empty(Tools.SubItems);

            BehindLicenceCheck();
            app.Logon();
            CommandBarControl root = Assert.Single(Tools.SubItems);
            Assert.Equal("Links", root.Text);
            Assert.Equal(new[] { "One", "Two", "Three", "Four" }, root.SubItems.Select(c => c.Text));
            Assert.Equal(new[] { false, false, true, false }, root.SubItems.Select(c => c.HasSeparator));
            string[] pages = { "one", "two", "three", "four" };
            for (int i = 0; i < pages.Length; i++)
            {
                File.Delete(Log);
                app.ClickControl(root.SubItems[i]);
                Assert.Equal(new[] { pages[i] }, Host.Started(Dir, 1));
            }

            app.Logoff();
            Assert.Empty(Tools.SubItems);
            app.ShowView(app.Views.First(v => v.Name == "ContactDetailView"));
            Assert.Empty(app.Explorer.CommandBarCollection["Contact Detail"].ControlCollection);
        }

        [Fact]
        public void SecondLogonRebuildsTheMenuInsteadOfDuplicatingIt()
        {
            BehindLicenceCheck();
            app.Logon();
            app.Logon();
            Assert.Equal(4, Assert.Single(Tools.SubItems).SubItems.Length);
        }

        [Fact]
        public void ContactViewGetsTheButtonThatOpensTheCurrentContactsPage()
        {
            CommandBars bars = app.Explorer.CommandBarCollection;
            bars["Contact Detail"].ControlCollection.Add(new CommandBarButton("Old", "Old", null, "OpenPage", null, null));
            Contact contact = new Contact { Name = "Carol" };
            app.ApplicationState.CurrentContact = contact;
            Page(contact.ID.ToString());
            BehindLicenceCheck();
            app.Logon();

            app.ShowView(app.Views.First(v => v.Name == "ContactDetailView"));

            CommandBarControl button = Assert.Single(bars["Contact Detail"].ControlCollection.Cast<CommandBarControl>());
            Assert.Same(button, Assert.Single(bars["Contact List"].ControlCollection.Cast<CommandBarControl>()));
            Assert.Equal("Page", button.Text);
            Assert.All(bars.Cast<CommandBar>().Where(b => b.Type != CommandBarType.Menu && b.Type != CommandBarType.Contact),
                b => Assert.Empty(b.ControlCollection));
            button.PerformClick();
            Assert.Equal(new[] { contact.ID.ToString() }, Host.Started(Dir, 1));
        }

        [Fact]
        public void WithNoCurrentContactTheButtonGivesTheNoticeAndOpensNothing()
        {
            BehindLicenceCheck();
            app.Logon();
            app.ShowView(app.Views.First(v => v.Name == "ContactDetailView"));
            CommandBarControl button = app.Explorer.CommandBarCollection["Contact Detail"].ControlCollection["OpenPage"];

            Assert.Equal("No contact.", Assert.Single(Host.Dialogs(button.PerformClick)).Message);
            Thread.Sleep(1000);
            Assert.False(File.Exists(Log));
        }
    }
}
