// Stand-in for the host's SDK: the record views (detail and list views of contacts, companies,
// groups and opportunities) and the pick-list controls (Act.UI.PickList) that the detail views
// hold, bound to the current record's fields. Each view has one command bar of its own name; the
// explorer holds a bar of the same name.
using System.Windows.Forms;
using Act.Framework.ComponentModel;
using Act.Framework.MutableEntities;
using Act.UI.Core;
using Act.UI.PickList;

namespace Act.UI
{
    public abstract class BaseView : UserControl
    {
        private readonly string displayName;

        protected BaseView(string displayName, CommandBarType barType)
        {
            this.displayName = displayName;
            Name = GetType().Name;
            Dock = DockStyle.Fill;
            Bar = new CommandBar(displayName, barType);
        }

        public CommandBar Bar { get; }

        public string InterfaceDisplayName()
        {
            return displayName;
        }

        public CommandBar[] GetCommandBarCollection()
        {
            return new[] { Bar };
        }

        /// <summary>Shows the application's current record or list.</summary>
        public abstract void Fill(ActApplication app);

        protected void ShowTitle(string title)
        {
            Controls.Clear();
            Controls.Add(new Label { Text = displayName + ": " + title, Location = new System.Drawing.Point(8, 8), AutoSize = true });
        }

        protected void ShowList(System.Collections.IEnumerable records)
        {
            ShowTitle(string.Empty);
            ListBox list = new ListBox { Location = new System.Drawing.Point(8, 32), Size = new System.Drawing.Size(400, 300) };
            if (records != null)
                foreach (object record in records)
                    list.Items.Add(record);
            Controls.Add(list);
        }

        protected void ShowFields<T>(MutableEntity record, System.Collections.Generic.IEnumerable<FieldDescriptor> fields) where T : BasePickListControl, new()
        {
            ShowTitle(record == null ? "(none)" : record.Name);
            int y = 32;
            foreach (FieldDescriptor field in fields)
            {
                Controls.Add(new Label { Text = field.DisplayName, Location = new System.Drawing.Point(8, y + 3), AutoSize = true });
                T control = new T { FieldDescriptor = field, Location = new System.Drawing.Point(120, y), Width = 240 };
                control.Text = System.Convert.ToString(field.GetValue(record));
                Controls.Add(control);
                y += 28;
            }
        }

    }
}

namespace Act.UI.PickList
{
    public interface IExtendedMutableEntityFieldBoundControl
    {
        FieldDescriptor FieldDescriptor { get; }
    }

    /// <summary>A field of the current record, shown as its text.</summary>
    public class BasePickListControl : TextBox
    {
        public FieldDescriptor FieldDescriptor { get; set; }
    }

    public class NuPicklistControl : BasePickListControl, IExtendedMutableEntityFieldBoundControl
    {
    }

    public class CompanyPickListControl : BasePickListControl, IExtendedMutableEntityFieldBoundControl
    {
    }
}

namespace Act.UI.Contacts
{
    public class ContactDetailView : BaseView
    {
        public ContactDetailView() : base("Contact Detail", CommandBarType.Contact) { }

        public override void Fill(ActApplication app)
        {
            ShowFields<NuPicklistControl>(app.ApplicationState.CurrentContact, app.ActFramework.Contacts.GetContactFieldDescriptors());
        }
    }

    public class ContactListView : BaseView
    {
        public ContactListView() : base("Contact List", CommandBarType.Contact) { }

        public override void Fill(ActApplication app)
        {
            ShowList(app.ActFramework.Contacts.GetContacts());
        }
    }
}

namespace Act.UI.Companies
{
    public class CompanyDetailView : BaseView
    {
        public CompanyDetailView() : base("Company Detail", CommandBarType.Company) { }

        public override void Fill(ActApplication app)
        {
            ShowFields<CompanyPickListControl>(app.ApplicationState.CurrentCompany, app.ActFramework.Companies.Fields);
        }
    }

    public class CompanyListView : BaseView
    {
        public CompanyListView() : base("Company List", CommandBarType.Company) { }

        public override void Fill(ActApplication app)
        {
            ShowList(app.ApplicationState.CurrentCompanyList);
        }
    }
}

namespace Act.UI.Groups
{
    public class GroupDetailView : BaseView
    {
        public GroupDetailView() : base("Group Detail", CommandBarType.Group) { }

        public override void Fill(ActApplication app)
        {
            ShowTitle(app.ApplicationState.CurrentGroup == null ? "(none)" : app.ApplicationState.CurrentGroup.Name);
        }
    }

    public class GroupListView : BaseView
    {
        public GroupListView() : base("Group List", CommandBarType.Group) { }

        public override void Fill(ActApplication app)
        {
            ShowList(app.ApplicationState.CurrentGroupList);
        }
    }
}

namespace Act.UI.Opportunities
{
    public class OpportunityDetailView : BaseView
    {
        public OpportunityDetailView() : base("Opportunity Detail", CommandBarType.Opportunity) { }

        public override void Fill(ActApplication app)
        {
            ShowTitle(app.ApplicationState.CurrentOpportunity == null ? "(none)" : app.ApplicationState.CurrentOpportunity.Name);
        }
    }

    public class OpportunityListView : BaseView
    {
        public OpportunityListView() : base("Opportunity List", CommandBarType.Opportunity) { }

        public override void Fill(ActApplication app)
        {
            ShowList(app.ApplicationState.CurrentOpportunities);
        }
    }
}
