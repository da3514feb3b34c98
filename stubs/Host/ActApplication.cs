// Stand-in for the host's SDK (Act.UI): the host's window, its state, its views and its command
// registry. The window is a Form; its events are raised by the host's part (the example, a test)
// through the Raise/Logon/Logoff/ShowView calls. It shows its command bars, a ToolStrip per bar,
// an item per control (a separator after one that has it) and sub-items as drop-downs, so a person
// can click what a plugin added.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Act.Framework;
using Act.Framework.Companies;
using Act.Framework.Contacts;
using Act.Framework.Groups;
using Act.Framework.Opportunities;
using Act.UI.Core;

namespace Act.UI
{
    public interface IPlugin
    {
        void OnLoad(ActApplication actApp);
        void OnUnLoad();
    }

    public delegate void CommandHandler(string command);

    public delegate void ViewEventHandler(object sender, ViewEventArgs e);

    public enum RegisterType
    {
        none,
        Global,
        Static,
        otNormal
    }

    public class ViewEventArgs : EventArgs
    {
        public ViewEventArgs(BaseView view)
        {
            View = view;
        }

        public BaseView View { get; }
    }

    public class ActApplicationState
    {
        public Contact CurrentContact { get; set; }
        public Company CurrentCompany { get; set; }
        public Group CurrentGroup { get; set; }
        public Opportunity CurrentOpportunity { get; set; }
        public CompanyList CurrentCompanyList { get; set; }
        public GroupList CurrentGroupList { get; set; }
        public OpportunityList CurrentOpportunities { get; private set; }

        public void SetCurrentOpportunityList(OpportunityList list, IOpportunitySource source)
        {
            CurrentOpportunities = list;
        }
    }

    /// <summary>Shows the list view of one kind of record.</summary>
    public class UIEntityManager
    {
        private readonly ActApplication app;
        private readonly Type listView;

        public UIEntityManager(ActApplication app, Type listView)
        {
            this.app = app;
            this.listView = listView;
        }

        public void ShowListView()
        {
            app.ShowView(app.Views.First(v => v.GetType() == listView));
        }
    }

    /// <summary>Makes every record of a kind the current list; a shown list view of that kind shows it.</summary>
    public class UILookupManager
    {
        private readonly ActApplication app;

        public UILookupManager(ActApplication app)
        {
            this.app = app;
        }

        public void LookupAllCompanies()
        {
            app.ApplicationState.CurrentCompanyList = app.ActFramework.Companies.GetCompanies();
            Refill(typeof(Act.UI.Companies.CompanyListView));
        }

        public void LookupAllGroups()
        {
            app.ApplicationState.CurrentGroupList = app.ActFramework.Groups.GetGroups();
            Refill(typeof(Act.UI.Groups.GroupListView));
        }

        public void LookupAllOpportunities()
        {
            OpportunityList all = app.ActFramework.Opportunities.GetOpportunities();
            app.ApplicationState.SetCurrentOpportunityList(all, app.ActFramework.Lookups.LookupOpportunities(all));
            Refill(typeof(Act.UI.Opportunities.OpportunityListView));
        }

        private void Refill(Type listView)
        {
            if (app.CurrentView != null && app.CurrentView.GetType() == listView)
                app.CurrentView.Fill(app);
        }
    }

    public class ActApplication : Form
    {
        private readonly Dictionary<string, CommandHandler> commands = new Dictionary<string, CommandHandler>();
        private readonly Panel barPanel = new Panel { Dock = DockStyle.Top, AutoSize = true };
        private readonly Panel viewPanel = new Panel { Dock = DockStyle.Fill };
        private readonly Timer redraw = new Timer { Interval = 300 };
        private int drawnVersion = -1;

        public event EventHandler AfterLogon;
        public event EventHandler BeforeLogoff;
        public event EventHandler UIClosing;
        public event ViewEventHandler ViewLoaded;
        public event ViewEventHandler ViewUnloaded;

        public ActApplication()
        {
            Text = "CRM host (stand-in)";
            Size = new Size(900, 600);
            Explorer.CommandBarCollection.Add(new CommandBar("BarTop", CommandBarType.Menu));
            Views = new BaseView[]
            {
                new Act.UI.Contacts.ContactDetailView(), new Act.UI.Contacts.ContactListView(),
                new Act.UI.Companies.CompanyDetailView(), new Act.UI.Companies.CompanyListView(),
                new Act.UI.Groups.GroupDetailView(), new Act.UI.Groups.GroupListView(),
                new Act.UI.Opportunities.OpportunityDetailView(), new Act.UI.Opportunities.OpportunityListView()
            };
            foreach (BaseView view in Views)
                Explorer.CommandBarCollection.Add(new CommandBar(view.Bar.Name, view.Bar.Type));
            UICompanyManager = new UIEntityManager(this, typeof(Act.UI.Companies.CompanyListView));
            UIGroupManager = new UIEntityManager(this, typeof(Act.UI.Groups.GroupListView));
            UIOpportunityManager = new UIEntityManager(this, typeof(Act.UI.Opportunities.OpportunityListView));
            UILookupManager = new UILookupManager(this);
            Controls.Add(viewPanel);
            Controls.Add(barPanel);
            redraw.Tick += (s, e) => DrawBars();
            redraw.Start();
        }

        public Explorer Explorer { get; } = new Explorer();
        public ActFramework ActFramework { get; } = new ActFramework();
        public ActApplicationState ApplicationState { get; } = new ActApplicationState();
        public UIEntityManager UICompanyManager { get; }
        public UIEntityManager UIGroupManager { get; }
        public UIEntityManager UIOpportunityManager { get; }
        public UILookupManager UILookupManager { get; }
        public BaseView[] Views { get; }
        public BaseView CurrentView { get; private set; }

        public string CurrentViewName
        {
            get { return CurrentView == null ? string.Empty : CurrentView.Name; }
        }

        /// <summary>Keeps the handler so the command can be run; a taken name is refused.</summary>
        public bool RegisterCommand(string command, CommandHandler handler, RegisterType registerType)
        {
            if (commands.ContainsKey(command))
                return false;
            commands.Add(command, handler);
            return true;
        }

        public void RevokeCommand(string command)
        {
            commands.Remove(command);
        }

        /// <summary>Runs the registered command; false when none is registered under the name.</summary>
        public bool RunCommand(string command)
        {
            CommandHandler handler;
            if (command == null || !commands.TryGetValue(command, out handler))
                return false;
            handler(command);
            return true;
        }

        // The host's part raises the events through these.
        public void RaiseLoad() { OnLoad(EventArgs.Empty); }
        public void Logon() { AfterLogon?.Invoke(this, EventArgs.Empty); }
        public void Logoff() { BeforeLogoff?.Invoke(this, EventArgs.Empty); }
        public void CloseUI() { UIClosing?.Invoke(this, EventArgs.Empty); }

        /// <summary>Unloads the current view, then shows and loads the given one.</summary>
        public void ShowView(BaseView view)
        {
            if (CurrentView != null)
            {
                ViewUnloaded?.Invoke(this, new ViewEventArgs(CurrentView));
                viewPanel.Controls.Remove(CurrentView);
            }
            CurrentView = view;
            view.Fill(this);
            viewPanel.Controls.Add(view);
            ViewLoaded?.Invoke(this, new ViewEventArgs(view));
        }

        /// <summary>A click on a control: its own handlers, then the command registered under its key.</summary>
        public void ClickControl(CommandBarControl control)
        {
            control.PerformClick();
            RunCommand(control.Command);
        }

        private void DrawBars()
        {
            if (drawnVersion == CommandBars.Version)
                return;
            drawnVersion = CommandBars.Version;
            barPanel.SuspendLayout();
            barPanel.Controls.Clear();
            foreach (CommandBar bar in Explorer.CommandBarCollection)
            {
                if (!bar.IsVisible || bar.ControlCollection.Count == 0)
                    continue;
                ToolStrip strip = new ToolStrip { Dock = DockStyle.Top };
                strip.Items.Add(new ToolStripLabel(bar.Name + ":"));
                foreach (CommandBarControl control in bar.ControlCollection)
                    AddItem(strip.Items, control, false);
                barPanel.Controls.Add(strip);
            }
            barPanel.ResumeLayout();
        }

        private void AddItem(ToolStripItemCollection items, CommandBarControl control, bool inMenu)
        {
            if (!control.IsVisible)
                return;
            ToolStripItem item;
            if (inMenu || control.SubItems.Length > 0)
            {
                ToolStripDropDownItem menu = inMenu ? (ToolStripDropDownItem)new ToolStripMenuItem(control.Text) : new ToolStripDropDownButton(control.Text);
                foreach (CommandBarControl sub in control.SubItems)
                    AddItem(menu.DropDownItems, sub, true);
                item = menu;
            }
            else
            {
                item = new ToolStripButton(control.Text);
            }
            if (control.SubItems.Length == 0)
                item.Click += (s, e) => ClickControl(control);
            item.ToolTipText = control.ToolTipText;
            items.Add(item);
            if (control.HasSeparator)
                items.Add(new ToolStripSeparator());
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
                redraw.Dispose();
            base.Dispose(disposing);
        }
    }
}
