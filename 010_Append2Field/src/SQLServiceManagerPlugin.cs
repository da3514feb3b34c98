/*
 * Adds a command that starts a program kept in the same folder as this plug-in's assembly, and
 * shows it as both a toolbar button and a menu item in the host application. OnLoad keeps the host
 * object in the one shared field and subscribes the handlers, so every later step depends on it
 * running first. When the host loads, a toolbar button is added, but only once the license manager
 * reports completion. After each logon a menu item is added, and both are removed when the UI
 * closes. Bar names, captions, the separator and the file name all come from GetResourceString by
 * integer id.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using Act.UI;
using Act.UI.Core;
using KWKReg;

namespace Append2Field
{
    /// <summary>Represents the SQL Server Service Manager Plugin.</summary>
    public class SQLServiceManagerPlugin : IPlugin
    {
        /// <summary>The representation of your running application.</summary>
        /// <remarks>This variable holds the representation of your running
        /// application, and is used thoughout the plug-in.</remarks>
        private ActApplication actApplication;

        /// <summary>
        /// Every handler reads actApplication, so it is stored before any event is subscribed.
        /// AfterLogon gets two handlers, which the event calls in the order they were added.
        /// </summary>
        public void OnLoad(ActApplication actApp)
        {
            // Store the actApp object into variable actApplication
            actApplication = actApp;

            actApplication.AfterLogon += new EventHandler(OnAfterLogon);
            actApplication.BeforeLogoff += new EventHandler(OnBeforeLogoff);
            actApplication.UIClosing += new EventHandler(OnUIClosing);
            actApplication.AfterLogon += new EventHandler(AddMenuButtonOnLogon);
            actApplication.Load += new EventHandler(AddToolbarButtonOnLoad);
        }

        private void AddToolbarButtonOnLoad(object sender, EventArgs e)
        {
            try
            {
                // If licensing has not completed, no toolbar button is added, and nothing here
                // adds it later.
                if (!QLicenseManager.GetInstance.IsCompleted)
                {
                    return;
                }
                // Any exception from adding the button is shown in full in a message box rather
                // than passed back to the host.
                AddToolbarButton(GetResourceString(0), GetResourceString(118), null, false, new CommandHandler(LaunchServiceManager));
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.ToString());
            }
        }

        private void AddMenuButtonOnLogon(object sender, EventArgs e)
        {
            // This runs on every logon; AddMenuButton first removes a control already registered
            // under this command name, so repeated logons replace the item rather than add
            // another.
            AddMenuButton(GetResourceString(166), GetResourceString(118), null, false, new CommandHandler(LaunchServiceManager));
        }

        private void LaunchServiceManager(string command)
        {
            // Declared outside the try so the catch can show the path that was tried next to the
            // error message.
            string filePath = "";
            try
            {
                filePath = Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), GetResourceString(286));

                Process.Start(filePath);
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Concat(ex.Message, Environment.NewLine, filePath));
            }
        }

        private void OnUIClosing(object sender, EventArgs e)
        {
            try
            {
                // Both removals share one try, so if the menu removal throws, the toolbar removal
                // is skipped and the exception is dropped.
                RemoveMenuButton(GetResourceString(166));
                RemoveToolbarButton(GetResourceString(0));
            }
            catch { }
        }

        private void OnAfterLogon(object sender, EventArgs e)
        {
        }

        private void OnBeforeLogoff(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// The command name doubles as a path: the part before its last separator names the parent
        /// control under the toolbar bar. Any existing button is removed first, then the handler is
        /// registered under the same command name and the button is added. Every exception is
        /// silently dropped.
        /// </summary>
        private void AddToolbarButton(string commandName, string caption, Icon icon, bool hasSeparator, CommandHandler handler)
        {
            try
            {
                if (ToolbarButtonExists(commandName))
                {
                    RemoveToolbarButton(commandName);
                }
                CommandBarControl parent = actApplication.Explorer.CommandBarCollection[GetResourceString(356)]
                                   .ControlCollection[GetParentName(commandName)];

                CommandBarButton button = new CommandBarButton(caption, caption, null, commandName, null, null);
                button.DisplayStyle = CommandBarControl.ItemDisplayStyle.IconAndText;

                if (icon != null)
                {
                    button.Icon = icon;
                }

                button.HasSeparator = hasSeparator;

                // The button is built with this same commandName, so registering the handler under
                // it is what links the button to LaunchServiceManager.
                actApplication.RegisterCommand(commandName, handler, RegisterType.none);
                parent.AddSubItem(button);
            }
            catch { }
        }

        /// <summary>
        /// Same steps as AddToolbarButton but on the menu bar, and failures are shown in a message
        /// box instead of being dropped.
        /// </summary>
        private void AddMenuButton(string commandName, string caption, Icon icon, bool hasSeparator, CommandHandler handler)
        {
            try
            {
                if (MenuButtonExists(commandName))
                {
                    RemoveMenuButton(commandName);
                }
                CommandBarControl parent = actApplication.Explorer.CommandBarCollection[GetResourceString(396)]
                                   .ControlCollection[GetParentName(commandName)];

                CommandBarButton button = new CommandBarButton(caption, caption, null, commandName, null, null);
                button.DisplayStyle = CommandBarControl.ItemDisplayStyle.IconAndText;

                if (icon != null)
                {
                    button.Icon = icon;
                }

                button.HasSeparator = hasSeparator;

                actApplication.RegisterCommand(commandName, handler, RegisterType.none);
                parent.AddSubItem(button);
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.ToString());
            }
        }

        /// <summary>
        /// True when a control with this exact name is found directly in the toolbar bar's control
        /// collection.
        /// </summary>
        private bool ToolbarButtonExists(string commandName)
        {
            object control = actApplication.Explorer.CommandBarCollection[GetResourceString(356)]
                               .ControlCollection[commandName];

            return control != null;
        }

        private bool MenuButtonExists(string commandName)
        {
            object control = actApplication.Explorer.CommandBarCollection[GetResourceString(396)]
                               .ControlCollection[commandName];

            return control != null;
        }

        private string GetParentName(string commandName)
        {
            // Keeps everything before the last separator; for example, a separator at index 5
            // returns the first five characters. If there is no separator, LastIndexOf gives -1
            // and Substring throws.
            return commandName.Substring(0, commandName.LastIndexOf(GetResourceString(430)));
        }

        private void RemoveMenuButton(string commandName)
        {
            CommandBarControl control = null;

            // The command is revoked first, then the control is looked up by name and detached
            // from its parent under the menu bar.
            actApplication.RevokeCommand(commandName);
            control = actApplication.Explorer.CommandBarCollection[GetResourceString(396)]
                               .ControlCollection[commandName];
            actApplication.Explorer.CommandBarCollection[GetResourceString(396)]
                          .ControlCollection[GetParentName(commandName)].RemoveSubItem(control);
        }

        private void RemoveToolbarButton(string commandName)
        {
            CommandBarControl control = null;

            actApplication.RevokeCommand(commandName);
            control = actApplication.Explorer.CommandBarCollection[GetResourceString(356)]
                               .ControlCollection[commandName];
            actApplication.Explorer.CommandBarCollection[GetResourceString(356)]
                          .ControlCollection[GetParentName(commandName)].RemoveSubItem(control);
        }

        /// <summary>
        /// Nothing is cleaned up here; button removal is done in OnUIClosing.
        /// </summary>
        public void OnUnLoad()
        {
        }

        internal static string GetResourceString(int id)
        {
            // The result is cast to string, so a value of any other type throws
            // InvalidCastException.
            return (string)QKFe5fo6OkTAaQCUav.WcMNxJFDYfjm9be7bq.WvdIMd0Arj(id);
        }
    }
}
