using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Act.Framework.Activities;
using Act.Framework.Users;
using Act.UI;
using Act.UI.Core;
using ColourCoordinator;
using Xunit;

namespace Tests
{
    public class ColourCoordinatorTests
    {
        public ColourCoordinatorTests()
        {
            // Made-up texts: menu "Menu" on BarTop, button command, view fragment, messages, type names.
            Host.Strings(typeof(ActPlugin).Assembly, new Dictionary<int, string>
            {
                [0] = "CC", [40] = "Menu/Colours", [186] = "BarTop", [220] = "Menu", [302] = "Contact",
                [784] = "none recoloured", [852] = "one recoloured", [984] = "none", [1060] = "one", [1130] = "{0} organizers",
                [2918] = "DATE_A", [2834] = "TEXT_A", [2878] = "MONEY_A", [3064] = "FLAG_A"
            });
        }

        [Fact]
        public void MenuEntryAtSixViewButtonsAndTheButtonOpensFormMain()
        {
            ActPlugin plugin = new ActPlugin();
            ActApplication app = Host.Load(plugin, "Menu");
            app.ActFramework.Users.Add(new User("Ann"));
            CommandBarControl menu = app.Explorer.CommandBarCollection["BarTop"].ControlCollection["Menu"];
            for (int i = 0; i < 8; i++)
                menu.AddSubItem(new CommandBarButton("i" + i, "", null, "Menu/" + i, null, null));
            app.Logon();
            Assert.False(menu.ContainsSubItem("Menu/Colours"));

            Host.Call(plugin, "AddMenuButton");
            Host.Call(plugin, "AddMenuButton");
            Assert.Equal(9, menu.SubItems.Length);
            Assert.Equal("Menu/Colours", menu.SubItems[6].Command);

            CommandBar contactBar = app.Explorer.CommandBarCollection["Contact Detail"];
            app.ShowView(app.Views[0]);
            CommandBarControl button = Assert.Single(contactBar.ControlCollection.Cast<CommandBarControl>());
            app.ShowView(app.Views[4]);
            Assert.Empty(contactBar.ControlCollection);
            Assert.Empty(app.Explorer.CommandBarCollection["Group Detail"].ControlCollection);

            Assert.Equal(typeof(FormMain), Assert.Single(Host.Dialogs(button.PerformClick)).Type);
        }

        [Fact]
        public void GetTasksAddRuleAndApplyRecolourAndCount()
        {
            Activity ben = Act("Ben", Color.Black), benCleared = Act("Ben", Color.Black, true), cy = Act("Cy", Color.Black);
            using (FormMain form = Open(ben, benCleared, cy, Act("Cy", Color.Black)))
            {
                F<DateTimePicker>(form, "dtpDateFrom").Value = new DateTime(2000, 1, 1);
                F<DateTimePicker>(form, "dtpDateTo").Value = new DateTime(2000, 1, 2);
                Click(form, "btnApplyDateRange");
                Assert.False(F<Panel>(form, "pnlViewArea").Enabled);
                F<DateTimePicker>(form, "dtpDateFrom").Value = DateTime.Today.AddDays(-1);
                F<DateTimePicker>(form, "dtpDateTo").Value = DateTime.Today.AddDays(1);
                Click(form, "btnApplyDateRange");
                Assert.True(F<Panel>(form, "pnlViewArea").Enabled);
                Assert.Equal("4", F<Label>(form, "lblNoOfActivities").Text);

                Seen warning = Assert.Single(Click(form, "btnAdd"));
                Assert.Equal(("Please select a colour before attempting to add.", "CC"), (warning.Message, warning.Caption));

                Rule(form, "Ann", Color.Red);
                Assert.DoesNotContain("Ann", F<ComboBox>(form, "cboUsers").Items.Cast<string>());
                Assert.Equal("none recoloured", Click(form, "btnApply")[0].Message);
                Rule(form, "Ben", Color.Blue);
                Assert.Equal("one recoloured", Click(form, "btnApply")[0].Message);
                Assert.Equal((Color.Blue.ToArgb(), 1, Color.Black.ToArgb(), 0), (ben.BannerColor.ToArgb(), ben.Updates, benCleared.BannerColor.ToArgb(), benCleared.Updates));

                Rule(form, "Cy", Color.Green);
                F<System.Data.DataTable>(form, "oDataTable").Rows.Add("Cy", Color.Gold.ToArgb().ToString(), "");
                Assert.Equal("Update complete! 3 items changed.", Click(form, "btnApply")[0].Message);
                Assert.Equal(Color.Green.ToArgb(), cy.BannerColor.ToArgb());
            }
        }

        [Fact]
        public void UpdateOrganizerSetsTheRuledUserOfTheBannerColour()
        {
            Activity blue = Act("Ann", Color.Blue), red = Act("Ben", Color.Red), gold = Act("Ann", Color.Gold), cleared = Act("Ann", Color.Blue, true);
            using (FormMain form = Open(blue, red, gold, cleared))
            {
                Click(form, "btnApplyDateRange");
                Rule(form, "Ann", Color.Red);
                Rule(form, "Ben", Color.Blue);
                Rule(form, "Cy", Color.Blue);
                Assert.Equal("2 organizers", Click(form, "btnUpdateOrganizer")[0].Message);
                Assert.Equal(new[] { "Ben", "Ann" }, new[] { blue, red }.Select(a => a.Organizer.User.DisplayName));
                Assert.Null(gold.Organizer);
                Assert.Null(cleared.Organizer);
            }
        }

        [Fact]
        public void HelpButtonsOpenTheHelpDialogs()
        {
            using (FormMain form = Open())
            {
                Assert.Equal(typeof(FormHelpUpdateColors), Assert.Single(Click(form, "btnHelp")).Type);
                Assert.Equal(typeof(FormHelpUpdateSchedFor), Assert.Single(Click(form, "btnHelpFilter")).Type);
            }
        }

        [Fact]
        public void ParserRules()
        {
            var date = (NoAssociatedContacts.DateTimeReturn)Parser.SetRecordValue("05/03/2024 14:30", "DATE_A", 0);
            Assert.Equal((true, new DateTime(2024, 3, 5, 14, 30, 0)), (date.IsValidDateTime, date.DateTimeValue));
            date = Parser.GetDateValueExact("2024-03-05");
            Assert.Equal((false, new DateTime(1980, 1, 1)), (date.IsValidDateTime, date.DateTimeValue));
            Assert.Equal("a", Parser.SetRecordValue("  abc", "TEXT_A", 3));
            Assert.Equal(12m, Parser.SetRecordValue("£12", "MONEY_A", 0));
            Assert.Equal(0m, Parser.GetDecimal("$12"));
            Assert.Equal(true, Parser.SetRecordValue("y", "FLAG_A", 0));
            Assert.False(Parser.GetBoolValue(" yes"));
            Assert.Equal((short)300, Parser.SetRecordValue("300", "TINYINT", 0));
            Assert.Equal("7", Parser.SetRecordValue(7, "OTHER", 0));
        }

        private static Activity Act(string user, Color colour, bool cleared = false)
        {
            return new Activity { ScheduledFor = user, StartTime = DateTime.Today, BannerColor = colour, IsCleared = cleared };
        }

        private static FormMain Open(params Activity[] activities)
        {
            ActPlugin plugin = new ActPlugin();
            ActApplication app = Host.Load(plugin);
            foreach (string name in new[] { "Cy", "Ann", "Ben" })
                app.ActFramework.Users.Add(new User(name));
            foreach (Activity activity in activities)
                app.ActFramework.Activities.Add(activity);
            FormMain form = new FormMain(plugin);
            form.Show();
            return form;
        }

        private static T F<T>(FormMain form, string field)
        {
            return (T)typeof(FormMain).GetField(field, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(form);
        }

        private static List<Seen> Click(FormMain form, string button)
        {
            return Host.Dialogs(F<Button>(form, button).PerformClick);
        }

        /// <summary>Picks the user and sets the colour box as the colour button's handler does, then adds.</summary>
        private static void Rule(FormMain form, string user, Color colour)
        {
            ComboBox users = F<ComboBox>(form, "cboUsers");
            users.SelectedIndex = users.Items.IndexOf(user);
            F<TextBox>(form, "txtControlColour").Text = colour.ToArgb().ToString();
            Click(form, "btnAdd");
        }
    }
}
