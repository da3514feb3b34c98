using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Act.Framework.Companies;
using Act.Framework.Contacts;
using Act.Framework.Groups;
using Act.Framework.Opportunities;
using Act.UI;
using Act.UI.Contacts;
using Act.UI.Core;
using Act.UI.Groups;
using Act.UI.Opportunities;
using NoAssociatedContacts;
using Xunit;

namespace Tests
{
    public class NoAssociatedContactsTests
    {
        private readonly ActPlugin plugin = new ActPlugin();
        private readonly ActApplication app;

        public NoAssociatedContactsTests()
        {
            // Made-up texts: confirmations, the logoff bar and control, the Parser's type names,
            // bool words, date format and culture.
            Host.Strings(typeof(ActPlugin).Assembly, new Dictionary<int, string>
            {
                [3654] = "Drop {0} companies?", [3978] = "Drop {0} groups?", [4278] = "Drop {0} opps?",
                [2898] = "Qbar", [2932] = "Qctl", [4912] = "Dqzx", [5014] = "Nqzxwv", [5030] = "Yqzxwv",
                [4800] = "Cqzxwvuts", [5086] = "QX", [5106] = "QXZ", [5094] = "QXZW", [5072] = "QXZWV",
                [5116] = "dd~MM~yyyy", [5136] = "de-DE"
            });
            app = Host.Load(plugin);
            // Behind the licence check: what gActApp_AfterLogon does once it passes.
            Field("gDataService").SetValue(plugin, new ActDataService(app.ActFramework));
            Host.Call(plugin, "InitButton");
        }

        private static FieldInfo Field(string name) => typeof(ActPlugin).GetField(name, BindingFlags.Instance | BindingFlags.NonPublic);

        private CommandBarButton Button(string name) => (CommandBarButton)Field(name).GetValue(plugin);

        /// <summary>Shows the view, finds the button on its bar, clicks it; returns the message boxes.</summary>
        private List<Seen> Click<TView>(string button, DialogResult answer = DialogResult.OK)
        {
            BaseView view = app.Views.First(v => v is TView);
            app.ShowView(view);
            CommandBarButton b = Button(button);
            Assert.Contains(b, app.Explorer.CommandBarCollection[view.Bar.Name].ControlCollection.Cast<CommandBarControl>());
            return Host.Dialogs(b.PerformClick, answer);
        }

        [Fact]
        public void RefusedLicenceAddsNoButton()
        {
            ActApplication refused = Host.Load(new ActPlugin());
            refused.Logon();
            refused.ShowView(refused.Views.First(v => v is Act.UI.Companies.CompanyListView));
            Assert.Empty(refused.Explorer.CommandBarCollection["Company List"].ControlCollection);
        }

        [Fact]
        public void SearchButtonsListTheRecordsWithoutContacts()
        {
            Company alone = new Company(), held = new Company();
            Group lonelyGroup = new Group(), heldGroup = new Group();
            Opportunity lonelyOpp = new Opportunity(), heldOpp = new Opportunity();
            held.Contacts.Add(new Contact());
            heldGroup.Contacts.Add(new Contact());
            heldOpp.Contacts.Add(new Contact());
            app.ActFramework.Companies.Add(held);
            app.ActFramework.Companies.Add(alone);
            app.ActFramework.Groups.Add(lonelyGroup);
            app.ActFramework.Groups.Add(heldGroup);
            app.ActFramework.Opportunities.Add(heldOpp);
            app.ActFramework.Opportunities.Add(lonelyOpp);

            Assert.Empty(Click<ContactDetailView>("btnBarCompanies"));
            Assert.IsType<Act.UI.Companies.CompanyListView>(app.CurrentView);
            Assert.Same(alone, Assert.Single(app.ApplicationState.CurrentCompanyList));
            Assert.Empty(app.Explorer.CommandBarCollection["Contact Detail"].ControlCollection);

            Assert.Empty(Click<GroupDetailView>("btnBarGroups"));
            Assert.IsType<GroupListView>(app.CurrentView);
            Assert.Same(lonelyGroup, Assert.Single(app.ApplicationState.CurrentGroupList));

            Assert.Empty(Click<OpportunityDetailView>("btnBarOpps"));
            Assert.IsType<OpportunityListView>(app.CurrentView);
            Assert.Same(lonelyOpp, Assert.Single(app.ApplicationState.CurrentOpportunities));
        }

        [Fact]
        public void SearchSaysNotFoundOrTheError()
        {
            Company held = new Company();
            held.Contacts.Add(new Contact());
            app.ActFramework.Companies.Add(held);
            Assert.Equal(AppInfo.NoRecordsFound, Assert.Single(Click<Act.UI.Companies.CompanyListView>("btnBarCompanies")).Message);
            Assert.IsType<Act.UI.Companies.CompanyListView>(app.CurrentView);

            DataReturn unknown = new ActDataService(app.ActFramework).DlcdSearchNonerelated("Account");
            Assert.True(unknown.IsError);
            Assert.Contains("Account", unknown.ErrorMessage);

            Field("gDataService").SetValue(plugin, new ActDataService(null));
            Assert.StartsWith("Errormessage: ", Assert.Single(Click<GroupListView>("btnBarGroups")).Message);
        }

        [Fact]
        public void DeleteButtonsDeleteTheCurrentListOnceConfirmed()
        {
            Company a = new Company(), b = new Company(), kept = new Company();
            foreach (Company c in new[] { a, kept, b })
                app.ActFramework.Companies.Add(c);
            // The one not in the framework fails to delete and is not counted.
            app.ApplicationState.CurrentCompanyList = new CompanyList(new[] { a, new Company(), b });
            List<Seen> seen = Click<Act.UI.Companies.CompanyListView>("btnDeleteCompanies", DialogResult.Yes);
            Assert.Equal(new[] { "Drop 3 companies?", string.Format(AppInfo.DeletedCount, 2) }, seen.Select(s => s.Message));
            Assert.Same(kept, Assert.Single(app.ActFramework.Companies.GetCompanies()));
            Assert.Same(kept, Assert.Single(app.ApplicationState.CurrentCompanyList));

            app.ActFramework.Groups.Add(new Group());
            app.ApplicationState.CurrentGroupList = app.ActFramework.Groups.GetGroups();
            Assert.Equal("Drop 1 groups?", Assert.Single(Click<GroupListView>("btnDeleteGroups", DialogResult.No)).Message);
            Assert.Equal(1, app.ActFramework.Groups.GetGroups().Count);
            Assert.Equal(2, Click<GroupListView>("btnDeleteGroups", DialogResult.Yes).Count);
            Assert.Equal(0, app.ActFramework.Groups.GetGroups().Count);

            app.ActFramework.Opportunities.Add(new Opportunity());
            app.UILookupManager.LookupAllOpportunities();
            Assert.Equal(string.Format(AppInfo.DeletedCount, 1), Click<OpportunityListView>("btnDeleteOpps", DialogResult.Yes)[1].Message);
            Assert.Empty(app.ApplicationState.CurrentOpportunities);
        }

        [Fact]
        public void LogoffTakesTheContactsSearchButtonOffItsMenu()
        {
            CommandBarButton under = new CommandBarButton("Qctl", "Qctl", null, "Qctl", null, null);
            app.Explorer.CommandBarCollection.Add(new CommandBar("Qbar", CommandBarType.Menu));
            app.Explorer.CommandBarCollection["Qbar"].ControlCollection.Add(under);
            under.AddSubItem(Button("btnBarCompanies"));
            app.Logoff();
            Assert.Empty(under.SubItems);
        }

        [Fact]
        public void ParserDispatchesByNameLengthAndFirstLetter()
        {
            Assert.Equal(42, Parser.SetRecordValue("42", "Nqzxwv", 0));
            Assert.Equal(true, Parser.SetRecordValue("qxz", "Yqzxwv", 0));
            Assert.Equal("abc", Parser.SetRecordValue("abcdef", "Cqzxwvuts", 3));
            Assert.True(((DateTimeReturn)Parser.SetRecordValue("31~12~2020", "Dqzx", 0)).IsValidDateTime);
            Assert.Equal("42", Parser.SetRecordValue(42, "Nqzxwq", 0));
            Assert.Equal("42", Parser.SetRecordValue(42, "Xqzxwv", 0));
            Assert.Null(Parser.SetRecordValue(DBNull.Value, "Nqzxwv", 0));
        }

        [Fact]
        public void ParserReadsBoolsAndExactDates()
        {
            Assert.All(new object[] { "y", "T", 1, "qxz", "QXZW" }, v => Assert.True(Parser.GetBoolValue(v)));
            Assert.All(new object[] { " Y", "n", "QX", "qxzwv", "QXZ ", "", null }, v => Assert.False(Parser.GetBoolValue(v)));
            DateTimeReturn ok = Parser.GetDateValueExact("31~12~2020"), bad = Parser.GetDateValueExact("2020-12-31");
            Assert.True(ok.IsValidDateTime);
            Assert.Equal(new DateTime(2020, 12, 31), ok.DateTimeValue);
            Assert.False(bad.IsValidDateTime);
            Assert.Equal(new DateTime(1980, 1, 1), bad.DateTimeValue);
        }
    }
}
