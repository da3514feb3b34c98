using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Act.Framework.Companies;
using Act.Framework.ComponentModel;
using Act.Framework.Contacts;
using Act.Framework.Database;
using Act.UI;
using Act.UI.PickList;
using NoAssociatedContacts;
using Xunit;
using Parser = GmailLauncher.Parser;

namespace Tests
{
    public class GmailLauncherTests : IDisposable
    {
        private static readonly string Folder = Path.Combine(Path.GetTempPath(), "gmail-launches");
        private static readonly Dictionary<int, string> Texts = new Dictionary<int, string>
        {
            { 0, "email" }, { 134, typeof(Act.UI.Contacts.ContactDetailView).FullName },
            { 50, typeof(Act.UI.Companies.CompanyDetailView).FullName }, { 212, typeof(Act.UI.Groups.GroupDetailView).FullName },
            { 472, typeof(NuPicklistControl).FullName }, { 542, typeof(CompanyPickListControl).FullName },
            { 786, Folder + "/mail-" }
        };
        private readonly GmailLauncher.ActPlugin plugin = new GmailLauncher.ActPlugin();
        private readonly ActApplication app;

        public GmailLauncherTests()
        {
            Host.Strings(typeof(GmailLauncher.ActPlugin).Assembly, Texts);
            Directory.CreateDirectory(Folder);
            File.Delete(Path.Combine(Folder, "started.log"));
            app = Host.Load(plugin);
            app.ActFramework.Contacts.Fields.Add(new ContactFieldDescriptor("Phone", "phone", FieldDataType.Phone) { Alias = "Phone" });
            app.ActFramework.Contacts.Fields.Add(new ContactFieldDescriptor("E-mail", "email", FieldDataType.Email) { Alias = "Email" });
            app.ActFramework.Contacts.Fields.Add(new ContactFieldDescriptor("Manager", "manager", FieldDataType.Character) { Alias = "Manager", IsReadOnly = true });
            app.ActFramework.Contacts.Fields.Add(new ContactFieldDescriptor("Notes", "notes", FieldDataType.Character));
            app.ActFramework.Companies.Fields.Add(new FieldDescriptor("E-mail", "email", FieldDataType.Email));
        }

        public void Dispose()
        {
            app.Dispose();
        }

        private List<Button> ShowView<T>() where T : BaseView
        {
            BaseView view = app.Views.First(v => v is T);
            app.Show();
            app.ShowView(view);
            return view.Controls.OfType<Button>().ToList();
        }

        [Fact]
        public void ContactViewGetsAButtonBesideEachEmailFieldThatLaunchesMail()
        {
            app.ApplicationState.CurrentContact = new Contact { Name = "Carol" };
            app.ApplicationState.CurrentContact.Fields["email"] = "carol@example.com";
            Host.Program(Path.Combine(Folder, "mail-carol@example.com"));

            Button button = Assert.Single(ShowView<Act.UI.Contacts.ContactDetailView>());
            BasePickListControl field = (BasePickListControl)button.Tag;
            Assert.Equal("E-mail", field.FieldDescriptor.DisplayName);
            Assert.Equal(field.Parent, button.Parent);
            Assert.Equal(new System.Drawing.Point(field.Right, field.Top), button.Location);

            Assert.Empty(Host.Dialogs(button.PerformClick));
            Assert.Equal(new[] { "mail-carol@example.com" }, Host.Started(Folder, 1));

            BaseView contacts = (BaseView)button.Parent;
            ShowView<Act.UI.Companies.CompanyDetailView>();
            Assert.Empty(contacts.Controls.OfType<Button>());
        }

        [Fact]
        public void CompanyViewLaunchesTheCompanysAddressAndAnEmptyOneWarns()
        {
            app.ApplicationState.CurrentCompany = new Company { Name = "Acme" };
            app.ApplicationState.CurrentCompany.Fields["email"] = "info@acme.example";
            Host.Program(Path.Combine(Folder, "mail-info@acme.example"));
            Button button = Assert.Single(ShowView<Act.UI.Companies.CompanyDetailView>());
            Assert.Empty(Host.Dialogs(button.PerformClick));
            Assert.Equal(new[] { "mail-info@acme.example" }, Host.Started(Folder, 1));

            app.ApplicationState.CurrentCompany.Fields["email"] = "";
            Seen warning = Assert.Single(Host.Dialogs(button.PerformClick));
            Assert.Equal("Invalid Url, or empty ?!E-mail", warning.Message);
            Assert.Single(Host.Started(Folder, 0));
        }

        [Fact]
        public void AViewNamedAsTheGroupViewGetsNoButtons()
        {
            // The company view, with its e-mail field, is named as the group view and not as the company view.
            Host.Strings(typeof(GmailLauncher.ActPlugin).Assembly, new Dictionary<int, string>(Texts)
            {
                [212] = typeof(Act.UI.Companies.CompanyDetailView).FullName, [50] = typeof(Act.UI.Groups.GroupDetailView).FullName
            });
            app.ApplicationState.CurrentCompany = new Company { Name = "Acme" };
            Assert.Empty(ShowView<Act.UI.Companies.CompanyDetailView>());
        }

        [Fact]
        public void FieldDescriptorsAreTheWritableAliasedFieldsSorted()
        {
            plugin.GetFieldDescriptors();
            Func<string, object> field = name => typeof(GmailLauncher.ActPlugin).GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(plugin);
            Assert.Equal(new[] { "E-mail", "Phone" }, field("FieldNames"));
            Assert.Equal(new Dictionary<string, string> { { "Phone", "Phone" }, { "E-mail", "Email" } }, field("FieldAliases"));
            Assert.Equal("E-mail", field("PrimaryFieldName"));
        }

        [Fact]
        public void ParserRules()
        {
            Assert.Equal("12", Parser.SetRecordValue(12, "ABCDEFGHIJK", 0));
            DateTimeReturn date = (DateTimeReturn)Parser.SetRecordValue("5/3/2024 2:05:09 PM", "ABCDEFGHIJKL", 0);
            Assert.True(date.IsValidDateTime);
            Assert.Equal(new DateTime(2024, 3, 5, 14, 5, 9), date.DateTimeValue);
            Assert.Equal("ab", Parser.SetRecordValue(" abc", "CHARACTER", 3));
            Assert.Equal(1234.5m, Parser.SetRecordValue("1,234.50", "CURRENCY", 0));
            Assert.Equal(7, Parser.SetRecordValue("7", "NUMBER", 0));
            Assert.Equal(true, Parser.SetRecordValue("t", "YES/NO", 0));
            Assert.Equal("7", Parser.SetRecordValue("7", "NUMBERS", 0));

            foreach (string yes in new[] { "Y", "t", "1", "true" })
                Assert.True(Parser.GetBoolValue(yes), yes);
            foreach (string no in new[] { "YES", "NO", "0", " Y" })
                Assert.False(Parser.GetBoolValue(no), no);

            Assert.False(Parser.GetDateValueExact("5/3/2024 14:05:09").IsValidDateTime);

            Assert.Equal("a  b", Parser.CleanInput("\ta\r\nb\n"));
        }
    }
}
