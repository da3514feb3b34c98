/*
 * Adds menu commands and a contact toolbar button to the host CRM application, once its license
 * check passes. OnLoad stores the application in a static field that every other method reads, so
 * it must succeed before any other handler can work. Each logon builds five menu commands under
 * one menu bar and subscribes to ViewLoaded. Each logoff removes the root command and
 * unsubscribes. On a matching view, a toolbar button is added that opens a link built from the
 * current contact's ID. All text, command names, bar names and links come from GetResourceString
 * by numeric id, and each small static helper wraps one host or framework call behind object-typed
 * parameters and casts.
 */
using System;
using System.Collections.Generic;
using ActEG = Act.Framework.Entities;
using Act.Framework.Entities;
using Act.UI;
using Act.UI.Core;
using Act.Framework;
using Act.Framework.Contacts;
using System.Runtime.InteropServices;
using KWKReg;
using System.Windows.Forms;
using System.Drawing;
namespace IxreFen.ActPlugin
{
    public partial class EvlaVikActPlugin : IPlugin
    {
        /// <summary>
        /// Static, so it is shared by every instance. It stays null until OnLoad passes licensing,
        /// and every menu, toolbar and view helper reads it.
        /// </summary>
        private static ActApplication _ActApp;
        /// <summary>
        /// Reset to false at each logon; OnViewLoaded adds the contact button only while this is
        /// false.
        /// </summary>
        private bool _mContactToolbarLoaded = false;
        /// <summary>
        /// Reset to false at each logon and written only through the private setter.
        /// </summary>
        private bool _mIsOpportunityViewIconsLoaded = false;
        public EvlaVikActPlugin()
        {
            // Library startup runs before the new instance is passed on in the next line.
            InitializeLibrary();
            nTbTjQEEtWpHRElLclR(this);
        }
        static EvlaVikActPlugin()
        {
            // The static constructor runs before the first instance is made or any static member
            // is used, so this runs before any GetResourceString call.
            InitializeStatics();
        }
        public void OnLoad(ActApplication actApp)
        {
            try
            {
                // The license manager is a single shared instance.
                QLicenseManager licenseManager = (QLicenseManager)GetLicenseManager();
                if (!IsLicenseCompleted(licenseManager))
                {
                    // An incomplete license gets one trial check, and the state is read again; if
                    // it is still incomplete, OnLoad returns before storing the application or
                    // subscribing, so the plugin adds nothing.
                    CheckTrialStatus2(licenseManager);
                    if (!IsLicenseCompleted(licenseManager))
                    {
                        return;
                    }
                }
                _ActApp = actApp;
                // actApp and _ActApp are the same object here; both handlers go on the application
                // just stored.
                AddAfterLogonHandler(actApp, new EventHandler(OnAfterLogon));
                AddBeforeLogoffHandler(_ActApp, new EventHandler(OnBeforeLogoff));
            }
            catch (System.Exception ex)
            {
                // Any failure during load is shown as the full exception text, including the stack
                // trace.
                ShowMessage(ex.ToString());
            }
        }
        private void OpenFourthLink(string command)
        {
            // The command argument is ignored; the string for id 114 is passed to Process.Start.
            StartProcess(GetResourceString(114));
        }
        private void OpenThirdLink(string command)
        {
            StartProcess(GetResourceString(180));
        }
        private void OpenFirstLink(string command)
        {
            StartProcess(GetResourceString(240));
        }
        /// <summary>
        /// Registered for the root menu entry (id 0) so that command has a handler; choosing it
        /// does nothing.
        /// </summary>
        private void OnRootMenuCommand(string command)
        {
        }
        public bool ContactToolbarLoaded
        {
            get
            {
                return _mContactToolbarLoaded;
            }
            set
            {
                _mContactToolbarLoaded = value;
            }
        }
        public bool IsOpportunityViewIconsLoaded
        {
            get
            {
                return _mIsOpportunityViewIconsLoaded;
            }
            private set
            {
                _mIsOpportunityViewIconsLoaded = value;
            }
        }
        /// <summary>
        /// Only the root command (id 0) is removed here; the other four are replaced at the next
        /// logon, because AddMenuCommand removes an existing command before adding it again.
        /// </summary>
        private void OnBeforeLogoff(object sender, EventArgs e)
        {
            RemoveMenuCommand((string)GetResourceString(0));
            // The view handler is added again at the next logon.
            _ActApp.ViewLoaded -= new ViewEventHandler(OnViewLoaded);
        }
        private void OnAfterLogon(object sender, EventArgs e)
        {
            ContactToolbarLoaded = false;
            IsOpportunityViewIconsLoaded = false;
            // The root is added first. Each command is attached under the control named by its own
            // text up to the last separator, so a parent must exist before its children. The root
            // and the third link get separators.
            AddMenuCommand((string)GetResourceString(0), (string)GetResourceString(314), (Icon)GetInfoIcon(), true,
                    new CommandHandler(OnRootMenuCommand), false);
            AddMenuCommand((string)GetResourceString(352), (string)GetResourceString(498), (Icon)GetDefaultIcon(), false,
                    new CommandHandler(OpenFirstLink), false);
            AddMenuCommand((string)GetResourceString(532), (string)GetResourceString(686), null, false, new CommandHandler(OpenSecondLink), false);
            AddMenuCommand((string)GetResourceString(708), (string)GetResourceString(832), null, true, new CommandHandler(OpenThirdLink), false);
            AddMenuCommand((string)GetResourceString(870), (string)GetResourceString(992), null, false, new CommandHandler(OpenFourthLink), false);
            // This subscription is balanced by the removal in OnBeforeLogoff.
            AddViewLoadedHandler(_ActApp, new ViewEventHandler(OnViewLoaded));
        }
        private void OnViewLoaded(object sender, ViewEventArgs e)
        {
            // The current view name is uppercased with the current culture, then compared
            // case-sensitively with the string for id 1034, so that string matches only in
            // uppercase form.
            if (StringEquals(ToUpperString(GetCurrentViewName(_ActApp)), GetResourceString(1034)))
            {
                if (!ContactToolbarLoaded)
                {
                    // Passes text, tooltip, command and target bar name from ids 1088 to 1210,
                    // with no icon.
                    AddToolbarButton(new EventHandler(OnContactButtonClick), (string)GetResourceString(1088), (string)GetResourceString(1116), (string)GetResourceString(1172),
                            (string)GetResourceString(1210), null);
                }
            }
        }
        private void OnContactButtonClick(object sender, EventArgs e)
        {
            // The contact comes from the application state; null means no contact is selected.
            Contact contact = (Contact)GetCurrentContact(GetApplicationState(_ActApp));
            if ((contact == null))
            {
                // Without a selected contact, a message is shown and no process starts.
                ShowMessageBox(GetResourceString(1258), "", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                return;
            }
            // The contact's Guid fills the {0} placeholder of the format for id 1366 in its
            // default hyphenated 36-character form, and the result is passed to Process.Start.
            StartProcess(FormatString(GetResourceString(1366), GetEntityId(contact)));
        }
        private void AddButtonToContactBars(CommandHandler handler, string text, string toolTip, string command, string barName, Icon icon)
        {
            try
            {
                // Builds a text-only button with no click handler; clicks reach the handler only
                // through the RegisterCommand call that follows.
                var button = new CommandBarButton(text, text, null, command, null, null);
                SetDisplayStyle(button, CommandBarControl.ItemDisplayStyle.ShowText);
                SetText(button, text);
                RegisterCommand(_ActApp, command, handler, RegisterType.Static);
                try
                {
                    // i <= Count - 1 covers the same range as i < Count; with zero bars the loop
                    // body never runs.
                    for (int i = 0; (i <= (GetCount(GetCommandBars(GetExplorer(_ActApp))) - 1)); i++)
                    {
                        var bar = (CommandBar)GetCommandBarAt(GetCommandBars(GetExplorer(_ActApp)), i);
                        // && binds tighter than ||, so a bar named by id 1584 matches whatever its
                        // type or custom flag. A bar named by id 1494 must also be a non-custom
                        // Contact bar.
                        if ((GetBarType(bar) == CommandBarType.Contact && !IsCustomBar(bar) && NameEquals(GetBarName(bar), GetResourceString(1494))) ||
                                NameEquals(GetBarName(bar), GetResourceString(1584)))
                        {
                            // The check by command string means calling this again does not add a
                            // second copy to a bar that already holds the command.
                            if ((ControlsContain(GetControls(GetCommandBarAt(GetCommandBars(GetExplorer(_ActApp)), i)), GetCommand(button)) != true))
                            {
                                AddControl(GetControls(GetCommandBarAt(GetCommandBars(GetExplorer(_ActApp)), i)), button);
                            }
                        }
                    }
                }
                catch (System.Exception ex)
                {
                }
            }
            catch (System.Exception ex)
            {
            }
        }
        private void AddToolbarButton(EventHandler handler, string text, string toolTip, string command, string barName, Icon icon)
        {
            // Unlike the menu commands, this button takes its click handler directly in the
            // constructor, and no command is registered.
            var button = new CommandBarButton(text, toolTip, handler, command, null, null);
            SetIcon(button, icon);
            SetDisplayStyle(button, CommandBarControl.ItemDisplayStyle.ShowAll);
            CommandBar bar = null;
            int i = 0;
            try
            {
                for (int j = 0; (j < GetCount(GetCommandBars(GetExplorer(_ActApp)))); j++)
                {
                    bar = (CommandBar)GetCommandBarAt(GetCommandBars(GetExplorer(_ActApp)), j);
                    // A bar matches when its uppercased name equals the uppercased barName, or
                    // equals the string for id 1640 exactly.
                    if (StringEquals(ToUpperString(GetBarName(bar)), ToUpperString(barName)) ||
                            StringEquals(ToUpperString(GetBarName(bar)), GetResourceString(1640)))
                    {
                        // Controls in a matching bar that carry the same command are removed
                        // before the new button goes in, so repeated view loads do not stack
                        // buttons.
                        for (i = 0; (i < GetCount(GetControls(bar))); i++)
                        {
                            if ((StringEquals(GetCommand(GetControlAt(GetControls(bar), i)), command)))
                            {
                                RemoveControlAt(GetControls(bar), i);
                            }
                        }
                        AddControl(GetControls(bar), button);
                        SetVisible(button, true);
                        // Application.DoEvents processes pending window messages, so the toolbar
                        // can redraw before the view handler returns.
                        ProcessEvents();
                    }
                }
            }
            catch (System.Exception ex)
            {
                // Only the exception message is shown here, unlike OnLoad, which shows the full
                // text.
                ShowMessage(GetExceptionMessage(ex));
            }
        }
        private void OpenSecondLink(string command)
        {
            StartProcess(GetResourceString(1710));
        }
        /// <summary>
        /// Nothing is released on unload; menu cleanup happens in OnBeforeLogoff.
        /// </summary>
        public void OnUnLoad()
        {
        }
        private void RemoveMenuControl(string command)
        {
            try
            {
                // Every menu helper in this class works on the single command bar named by id
                // 1764.
                var control = (CommandBarControl)FindControl(GetControls(GetCommandBarByName(GetCommandBars(GetExplorer(_ActApp)), GetResourceString(1764))), command);
                // Any failure in lookup or removal is caught, and nothing is reported.
                RemoveControl(GetControls(GetCommandBarByName(GetCommandBars(GetExplorer(_ActApp)), GetResourceString(1764))), control);
            }
            catch
            {
            }
        }
        private void AddMenuButton(string text, string toolTip, string command, Image image, Image largeImage)
        {
            CommandBarButton button = null;
            // Unlike AddMenuCommand, this button carries images and is added to the bar's
            // top-level controls, not as a sub-item.
            button = new CommandBarButton(text, toolTip, null, command, image, largeImage);
            SetDisplayStyle(button, CommandBarControl.ItemDisplayStyle.ShowAll);
            SetParent(button, GetControls(GetCommandBarByName(GetCommandBars(GetExplorer(_ActApp)), GetResourceString(1764))));
            // It is added only when no control with this command is already there, so repeated
            // calls keep one copy.
            if ((ControlsContain(GetControls(GetCommandBarByName(GetCommandBars(GetExplorer(_ActApp)), GetResourceString(1764))), command) != true))
            {
                AddControl(GetControls(GetCommandBarByName(GetCommandBars(GetExplorer(_ActApp)), GetResourceString(1764))), button);
            }
        }
        private void AddMenuCommand(string command, string text, Icon icon, bool hasSeparator, CommandHandler handler, bool reserved = false, bool addToMenu = true)
        {
            CommandBarControl parent = null;
            CommandBarButton button = null;
            try
            {
                // An existing command is removed rather than skipped, so the handler passed now is
                // the one that gets registered.
                if ((CommandExists(command) == true))
                {
                    RemoveMenuCommand(command);
                }
                // If the command text has no separator, GetParentCommand throws, the catch below
                // ends the call, and the command is neither registered nor shown.
                parent = (CommandBarControl)GetControlByName(GetControls(GetCommandBarByName(GetCommandBars(GetExplorer(_ActApp)), GetResourceString(1764))), GetParentCommand(command));
                button = new CommandBarButton(text, text, null, command, null, null);
                SetDisplayStyle(button, CommandBarControl.ItemDisplayStyle.ShowAll);
                if ((icon != null))
                {
                    SetIcon(button, icon);
                }
                SetSeparator(button, hasSeparator);
                // Registration happens even when addToMenu is false, so a command can have a
                // handler without a visible menu item.
                RegisterCommand(_ActApp, command, handler, RegisterType.Static);
                if ((addToMenu == true))
                {
                    AddSubItem(parent, button);
                }
            }
            catch
            {
            }
        }
        private bool CommandExists(string command)
        {
            // True when the menu bar's control lookup by this command returns a control; null
            // means absent.
            if ((GetControlByName(GetControls(GetCommandBarByName(GetCommandBars(GetExplorer(_ActApp)), GetResourceString(1764))), command) == null))
            {
                return false;
            }
            return true;
        }
        private string GetParentCommand(string command)
        {
            // Returns the text before the last occurrence of the separator for id 1798; for
            // example, a 12-character command whose last separator sits at index 7 yields its
            // first 7 characters. If there is no separator, LastIndexOf gives -1 and Substring
            // throws ArgumentOutOfRangeException.
            return (string)Substring(command, 0, LastIndexOf(command, GetResourceString(1798)));
        }
        private void RemoveMenuCommand(string command)
        {
            CommandBarControl control = default(CommandBarControl);
            try
            {
                // The command is revoked first, so its handler is unbound even when no visible
                // control is found next.
                RevokeCommand(_ActApp, command);
                control = (CommandBarControl)GetControlByName(GetControls(GetCommandBarByName(GetCommandBars(GetExplorer(_ActApp)), GetResourceString(1764))), command);
                if ((control == null))
                {
                    return;
                }
                // The control is detached from its parent before anything is disposed.
                RemoveSubItem(GetControlByName(GetControls(GetCommandBarByName(GetCommandBars(GetExplorer(_ActApp)), GetResourceString(1764))), GetParentCommand(command)), control);
                object icon = GetIcon(control);
                if ((icon != null))
                {
                    // The icon is disposed because an Icon wraps an unmanaged handle.
                    DisposeIcon(icon);
                }
                DisposeControl(control);
            }
            catch
            {
            }
        }
        internal static object GetLicenseManager()
        {
            return QLicenseManager.GetInstance;
        }
        internal static bool IsLicenseCompleted(object licenseManager)
        {
            return ((QLicenseManager)licenseManager).IsCompleted;
        }
        internal static void CheckTrialStatus2(object licenseManager)
        {
            ((QLicenseManager)licenseManager).CheckTrialStatus();
        }
        internal static void AddAfterLogonHandler(object app, object handler)
        {
            ((ActApplication)app).AfterLogon += (EventHandler)handler;
        }
        internal static void AddBeforeLogoffHandler(object app, object handler)
        {
            ((ActApplication)app).BeforeLogoff += (EventHandler)handler;
        }
        /// <summary>
        /// Shows plain text in a default message box; used to report errors from OnLoad and
        /// AddToolbarButton.
        /// </summary>
        internal static DialogResult ShowMessage(object text)
        {
            return MessageBox.Show((string)text);
        }
        /// <summary>
        /// Every visible string, command name, bar name and link in this class is fetched here by
        /// id.
        /// </summary>
        internal static object GetResourceString(int id)
        {
            return global::Digests.Crypto.AssemblyCryptoHelper.LoadEncryptedString(id);
        }
        internal static object StartProcess(object fileName)
        {
            // Process.Start returns the started Process, or null if no new process was started;
            // callers ignore the result.
            return System.Diagnostics.Process.Start((string)fileName);
        }
        internal static object GetInfoIcon()
        {
            return global::bZulD6nCDxBOP0qCnT.mvy9cQ6ksIOeM9yMYZ.YsShUZymG();
        }
        internal static object GetDefaultIcon()
        {
            return global::bZulD6nCDxBOP0qCnT.mvy9cQ6ksIOeM9yMYZ.omJpvGc5Y();
        }
        internal static void AddViewLoadedHandler(object app, object handler)
        {
            ((ActApplication)app).ViewLoaded += (ViewEventHandler)handler;
        }
        internal static object GetCurrentViewName(object app)
        {
            return ((ActApplication)app).CurrentViewName;
        }
        internal static object ToUpperString(object text)
        {
            // ToUpper uses the current culture, so the view and bar name checks depend on it.
            return ((string)text).ToUpper();
        }
        internal static bool StringEquals(object first, object second)
        {
            // A case-sensitive, ordinal comparison; a null first argument throws
            // NullReferenceException.
            return ((string)first).Equals((string)second);
        }
        internal static object GetApplicationState(object app)
        {
            return ((ActApplication)app).ApplicationState;
        }
        internal static object GetCurrentContact(object state)
        {
            return ((ActApplicationState)state).CurrentContact;
        }
        internal static DialogResult ShowMessageBox(object text, object caption, MessageBoxButtons buttons, MessageBoxIcon icon)
        {
            return MessageBox.Show((string)text, (string)caption, buttons, icon);
        }
        internal static Guid GetEntityId(object entity)
        {
            return ((Entity)entity).ID;
        }
        internal static object FormatString(object format, object arg)
        {
            return string.Format((string)format, arg);
        }
        internal static void SetDisplayStyle(object control, CommandBarControl.ItemDisplayStyle style)
        {
            ((CommandBarControl)control).DisplayStyle = style;
        }
        internal static void SetText(object control, object text)
        {
            ((CommandBarControl)control).Text = (string)text;
        }
        internal static bool RegisterCommand(object app, object command, object handler, RegisterType registerType)
        {
            return ((ActApplication)app).RegisterCommand((string)command, (CommandHandler)handler, registerType);
        }
        internal static object GetExplorer(object app)
        {
            return ((ActApplication)app).Explorer;
        }
        internal static object GetCommandBars(object explorer)
        {
            return ((Act.UI.Core.Explorer)explorer).CommandBarCollection;
        }
        internal static object GetCommandBarAt(object bars, int index)
        {
            return ((CommandBars)bars)[index];
        }
        internal static CommandBarType GetBarType(object bar)
        {
            return ((CommandBar)bar).Type;
        }
        internal static bool IsCustomBar(object bar)
        {
            return ((CommandBar)bar).CustomBar;
        }
        internal static object GetBarName(object bar)
        {
            return ((CommandBar)bar).Name;
        }
        internal static bool NameEquals(object first, object second)
        {
            // The == operator tolerates nulls on either side, unlike StringEquals.
            return (string)first == (string)second;
        }
        internal static object GetControls(object bar)
        {
            return ((CommandBar)bar).ControlCollection;
        }
        internal static object GetCommand(object control)
        {
            return ((CommandBarControl)control).Command;
        }
        internal static bool ControlsContain(object controls, object command)
        {
            return ((CommandBarControls)controls).Contains((string)command);
        }
        internal static int AddControl(object controls, object control)
        {
            return ((CommandBarControls)controls).Add((CommandBarControl)control);
        }
        internal static int GetCount(object collection)
        {
            // Works only for collections deriving from CollectionBase; any other type throws
            // InvalidCastException.
            return ((System.Collections.CollectionBase)collection).Count;
        }
        internal static void SetIcon(object control, object icon)
        {
            ((CommandBarControl)control).Icon = (Icon)icon;
        }
        internal static object GetControlAt(object controls, int index)
        {
            return ((CommandBarControls)controls)[index];
        }
        internal static void RemoveControlAt(object controls, int index)
        {
            ((CommandBarControls)controls).RemoveAt(index);
        }
        internal static void SetVisible(object control, bool visible)
        {
            ((CommandBarControl)control).IsVisible = visible;
        }
        internal static void ProcessEvents()
        {
            // Pumps the UI thread's message queue; used after adding a toolbar button.
            Application.DoEvents();
        }
        internal static object GetExceptionMessage(object exception)
        {
            return ((System.Exception)exception).Message;
        }
        internal static object GetCommandBarByName(object bars, object name)
        {
            // Looks up a command bar by its name through the collection's string indexer.
            return ((CommandBars)bars)[(string)name];
        }
        internal static object FindControl(object controls, object command)
        {
            return ((CommandBarControls)controls).Find((string)command);
        }
        internal static void RemoveControl(object controls, object control)
        {
            ((CommandBarControls)controls).Remove((CommandBarControl)control);
        }
        internal static void SetParent(object control, object parent)
        {
            ((CommandBarControl)control).Parent = (CommandBarControls)parent;
        }
        internal static object GetControlByName(object controls, object command)
        {
            // Looks up a control by its command string; CommandExists and RemoveMenuCommand treat
            // a null result as absent.
            return ((CommandBarControls)controls)[(string)command];
        }
        internal static void SetSeparator(object control, bool hasSeparator)
        {
            ((CommandBarControl)control).HasSeparator = hasSeparator;
        }
        internal static void AddSubItem(object parent, object item)
        {
            ((CommandBarControl)parent).AddSubItem((CommandBarControl)item);
        }
        internal static int LastIndexOf(object text, object value)
        {
            return ((string)text).LastIndexOf((string)value);
        }
        internal static object Substring(object text, int start, int length)
        {
            // Throws ArgumentOutOfRangeException when length is negative, which covers the
            // missing-separator case in GetParentCommand.
            return ((string)text).Substring(start, length);
        }
        internal static void RevokeCommand(object app, object command)
        {
            ((ActApplication)app).RevokeCommand((string)command);
        }
        internal static void RemoveSubItem(object parent, object item)
        {
            ((CommandBarControl)parent).RemoveSubItem((CommandBarControl)item);
        }
        internal static object GetIcon(object control)
        {
            return ((CommandBarControl)control).Icon;
        }
        internal static void DisposeIcon(object icon)
        {
            ((Icon)icon).Dispose();
        }
        internal static void DisposeControl(object control)
        {
            ((CommandBarControl)control).Dispose();
        }
        internal static void InitializeLibrary()
        {
            global::App.Startup.Bootstrap2.b2edugNzY87a2();
        }
        internal static void InitializeStatics()
        {
            global::Resources.ResourceBootstrap.EnsureInitialized();
        }
    }
}
