// The host's part: plays the CRM host for the add-ins. It opens the stand-in host window, fills the
// framework from the data file named on its command line, loads the plugin assemblies named on its
// command line (every public IPlugin type: construct, OnLoad), raises Load and AfterLogon, raises
// ViewLoaded/ViewUnloaded for the view chosen on its command line or in its window, and on closing
// raises BeforeLogoff and UIClosing.
//   Host.exe [--data file] [--view ViewName] plugin.dll ...
// Besides the records, the data file's "menu|Bar|Command" lines put a menu item on a bar.
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Act.UI;
using Act.UI.Core;
using Infragistics.Win.UltraWinExplorerBar;

namespace Host
{
    internal static class Program
    {
        [STAThread]
        private static void Main(string[] args)
        {
            Application.EnableVisualStyles();
            ActApplication app = new ActApplication();
            string view = null;
            for (int i = 0; i < args.Length; i++)
            {
                if (args[i] == "--data")
                    Fill(app, args[++i]);
                else if (args[i] == "--view")
                    view = args[++i];
                else
                    Load(app, args[i]);
            }
            app.Controls.Add(new UltraExplorerBar { Name = "ultraExplorerBar1", Dock = DockStyle.Left, Width = 120 });
            ToolStripComboBox views = new ToolStripComboBox { DropDownStyle = ComboBoxStyle.DropDownList };
            views.Items.AddRange(app.Views.Select(v => v.Name).ToArray());
            views.SelectedIndexChanged += (s, e) => app.ShowView(app.Views[views.SelectedIndex]);
            ToolStrip chooser = new ToolStrip { Dock = DockStyle.Bottom };
            chooser.Items.Add(new ToolStripLabel("View:"));
            chooser.Items.Add(views);
            app.Controls.Add(chooser);
            app.Shown += (s, e) =>
            {
                app.Logon();
                if (view != null)
                    views.SelectedIndex = Array.FindIndex(app.Views, v => v.Name == view);
            };
            app.FormClosing += (s, e) =>
            {
                Raise(app.Logoff);
                Raise(app.CloseUI);
            };
            Application.Run(app);
        }

        /// <summary>An add-in's failure is printed; the window still closes.</summary>
        private static void Raise(Action raise)
        {
            try
            {
                raise();
            }
            catch (Exception e)
            {
                Console.Error.WriteLine(e);
            }
        }

        private static void Fill(ActApplication app, string path)
        {
            Act.Data.DataFile.Fill(app.ActFramework, path);
            foreach (string[] f in File.ReadAllLines(path).Select(l => l.Split('|')).Where(f => f[0] == "menu"))
            {
                if (app.Explorer.CommandBarCollection[f[1]] == null)
                    app.Explorer.CommandBarCollection.Add(new CommandBar(f[1], CommandBarType.Menu));
                app.Explorer.CommandBarCollection[f[1]].ControlCollection.Add(new CommandBarButton(f[2], f[2], null, f[2], null, null));
            }
            ActApplicationState state = app.ApplicationState;
            state.CurrentContact = app.ActFramework.Contacts.GetContacts().FirstOrDefault();
            state.CurrentCompany = app.ActFramework.Companies.GetCompanies().FirstOrDefault();
            state.CurrentGroup = app.ActFramework.Groups.GetGroups().FirstOrDefault();
            state.CurrentOpportunity = app.ActFramework.Opportunities.GetOpportunities().FirstOrDefault();
            app.UILookupManager.LookupAllCompanies();
            app.UILookupManager.LookupAllGroups();
            app.UILookupManager.LookupAllOpportunities();
        }

        private static void Load(ActApplication app, string path)
        {
            foreach (Type type in Assembly.LoadFrom(Path.GetFullPath(path)).GetExportedTypes())
            {
                if (typeof(IPlugin).IsAssignableFrom(type) && !type.IsAbstract)
                    ((IPlugin)Activator.CreateInstance(type)).OnLoad(app);
            }
        }
    }
}
