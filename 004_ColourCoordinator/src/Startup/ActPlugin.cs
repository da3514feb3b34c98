/*
 * Adds a colour button to the Act! host once the user logs on, and shows or removes it as matching
 * views load and unload. OnLoad stores the host application and framework and subscribes the event
 * handlers. Those handlers share the colourButton field: OnAfterLogon creates it only if the
 * license manager reports completion, and the view handlers add or remove it only when it exists.
 * Clicking the button opens FormMain as a modal dialog. Every caption, menu path and view name is
 * read through GetText by numeric id.
 */
using System;
using System.Collections;
using System.CodeDom.Compiler;
using System.Windows.Forms;
using KWKReg;

namespace Startup
{
    static class StartupInitializer
    {
        /// <summary>
        /// Runs the bootstrapper once, before the class is first used.
        /// </summary>
        static StartupInitializer()
        {
            Initialize();
        }

        internal static void Initialize()
        {
            AppBootstrap.Bootstrapper.kLjw4iIsCLsZtxc4lksN0j();
        }
    }
}
namespace ColourCoordinator
{
    public partial class ActPlugin : Act.UI.IPlugin
    {
        internal Act.UI.ActApplication Application;
        internal Act.Framework.ActFramework Framework;
        private Act.UI.Core.CommandBarButton colourButton;

        static ActPlugin()
        {
            // Runs the bootstrapper before the first ActPlugin instance exists.
            InitializeLibraries();
        }

        public ActPlugin()
        {
            PrepareRuntime();
            P1GwcNsobJJQmE84Ou(this);
        }

        public void OnLoad(Act.UI.ActApplication actApp)
        {
            // The other handlers read Application and Framework, so they must be set before any
            // subscribed event fires.
            Application = actApp;
            Framework = Application.ActFramework;
            Application.AfterLogon += new EventHandler(OnAfterLogon);
            Application.BeforeLogoff += new EventHandler(OnBeforeLogoff);
            Application.ViewLoaded += new Act.UI.ViewEventHandler(OnViewLoaded);
            Application.ViewUnloaded += new Act.UI.ViewEventHandler(OnViewUnloaded);
        }

        public void OnUnLoad()
        {
        }

        private void OnAfterLogon(Object o, EventArgs s)
        {
            try
            {
                // When IsCompleted is false, colourButton stays null and the view handlers skip
                // adding or removing it.
                if (QLicenseManager.GetInstance.IsCompleted)
                {
                    AddMenuButton();
                }
            }
            catch (Exception e)
            {
                // Any exception from the license check or menu setup is shown in a message box and
                // is not passed back to the host.
                MessageBox.Show(e.Message, GetText(0), MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }

        /// <summary>
        /// Builds a new button each time it is called, then swaps out any earlier button with the
        /// same Command, so repeated logons leave only one entry.
        /// </summary>
        private void AddMenuButton()
        {
            Act.UI.Core.CommandBarControl menu;
            IEnumerator items;
            colourButton = new Act.UI.Core.CommandBarButton(GetText(0), GetText(0), null, GetText(40), string.Empty);
            colourButton.Click += new Act.UI.Core.CommandBarControl.ItemClicked(OnButtonClick);
            try
            {
                colourButton.Icon = ColourCoordinator.Properties.Resources.ColourButtonIcon();
            }
            catch (Exception e)
            {
                // A failure to load the icon is only reported, and the button is still added
                // without it.
                MessageBox.Show(Application, GetText(146) + e.Message, GetText(172));
            }
            menu = Application.Explorer.CommandBarCollection[GetText(186)].ControlCollection[GetText(220)];
            if (menu.ContainsSubItem(colourButton.Command))
            {
                items = menu.SubItems.GetEnumerator();
                items.Reset();
                // Stops at the first sub-item whose Command matches, so at most one item is
                // removed.
                while (items.MoveNext())
                {
                    if (((Act.UI.Core.CommandBarButton)items.Current).Command == colourButton.Command)
                    {
                        menu.RemoveSubItem((Act.UI.Core.CommandBarButton)items.Current);
                        break;
                    }
                }
            }
            // Places the button at index 6 of the chosen menu's sub-items.
            menu.AddSubItem(colourButton, 6);
        }

        private void OnButtonClick(Object o, EventArgs s)
        {
            FormMain form = new FormMain(this);
            // ShowDialog blocks until the form closes, so Dispose runs only afterwards.
            form.ShowDialog();
            form.Dispose();
        }

        public String ProductName
        {
            get { return GetText(0); }
        }

        private void OnBeforeLogoff(Object o, EventArgs s)
        {
        }

        private void OnViewLoaded(Object o, Act.UI.ViewEventArgs s)
        {
            Act.UI.Core.CommandBar viewBar;
            Act.UI.Core.CommandBar explorerBar;
            // A view counts if its display name contains any one of the four texts.
            if (s.View.InterfaceDisplayName().IndexOf(GetText(302)) > -1
                || s.View.InterfaceDisplayName().IndexOf(GetText(320)) > -1
                || s.View.InterfaceDisplayName().IndexOf(GetText(338)) > -1
                || s.View.InterfaceDisplayName().IndexOf(GetText(352)) > -1)
            {
                // Uses the view's first command bar only to find the explorer bar with the same
                // name.
                viewBar = s.View.GetCommandBarCollection()[0];
                explorerBar = Application.Explorer.CommandBarCollection[viewBar.Name];
                if (colourButton != null)
                {
                    explorerBar.ControlCollection.Add(colourButton);
                }
                // Hides and then shows the bar again after the button is added.
                explorerBar.IsVisible = false;
                explorerBar.IsVisible = true;
            }
        }

        private void OnViewUnloaded(Object o, Act.UI.ViewEventArgs s)
        {
            Act.UI.Core.CommandBar viewBar;
            Act.UI.Core.CommandBar explorerBar;
            // Uses the same four-text test as OnViewLoaded, so the button is removed from the bars
            // it was added to.
            if (s.View.InterfaceDisplayName().IndexOf(GetText(302)) > -1
                || s.View.InterfaceDisplayName().IndexOf(GetText(320)) > -1
                || s.View.InterfaceDisplayName().IndexOf(GetText(338)) > -1
                || s.View.InterfaceDisplayName().IndexOf(GetText(352)) > -1)
            {
                viewBar = s.View.GetCommandBarCollection()[0];
                explorerBar = Application.Explorer.CommandBarCollection[viewBar.Name];
                if (colourButton != null)
                {
                    explorerBar.ControlCollection.Remove(colourButton);
                }
            }
        }

        private static string GetText(int id)
        {
            // Uses the same id-based lookup as ResourceStrings.GetStringResource, cast to string.
            return (string)Q5i75LOUktdvwJ8tFm.CryptoHelper.DecryptText(id);
        }

        internal static void PrepareRuntime()
        {
            Initialization.InitializationBridge.NoOperation();
        }

        internal static void InitializeLibraries()
        {
            AppBootstrap.Bootstrapper.kLjw4iIsCLsZtxc4lksN0j();
        }
    }
}
