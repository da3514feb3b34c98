/*
 * Adds a Settings entry to the application's menu bar after each logon and styles the explorer bar
 * with loaded settings. OnLoad subscribes to the logon and logoff events. Logon adds the menu
 * entry and runs InitPopup, and logoff removes the entry again. The Settings entry opens a dialog,
 * and a confirmed dialog re-runs InitPopup. The menu helpers look up controls in the command bar
 * keyed by AppStr.MENU and find a control's container by cutting its name at the last separator.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Act.UI;
using Act.UI.Core;
using Infragistics.Win.UltraWinExplorerBar;
using Infragistics.Win;
using NavbarCustomizer.Config;
using NavbarCustomizer.Forms;

namespace NavbarCustomizer
{
    public class NavbarCustomizerPlugin : IPlugin
    {
        /// <summary>
        /// Used both as the menu path passed to the lookups and as the command name registered and
        /// revoked for the handler.
        /// </summary>
        private string _parentMenuName = "Navbar Customizer";
        private ActApplication _actapplication;
        /// <summary>
        /// Set by InitPopup each time it runs, then used to apply the configured settings.
        /// </summary>
        private UltraExplorerBar _explorerBar;

        /// <summary>
        /// 加载插件菜单
        /// </summary>
        /// <param name="actApp"></param>
        public void OnLoad(ActApplication actApp)
        {
            this._actapplication = actApp;
            // The handler is registered on every logon and revoked on logoff, so menu state
            // follows the session.
            this._actapplication.AfterLogon += new EventHandler(this.OnAfterLogon);
            this._actapplication.BeforeLogoff += new EventHandler(this.OnBeforeLogoff);
        }

        /// <summary>
        /// 登录后的回调事件
        /// </summary>
        private void OnAfterLogon(object o, EventArgs s)
        {
            try
            {
                //添加插件菜单
                this.AddMenu(_parentMenuName, "Settings", null, false, delegate(string t) { this.OnSettingsClick(t); });
                // Runs after the menu is added, so a failure here is logged without undoing the
                // new entry.
                this.InitPopup();
            }
            catch (Exception e)
            {
                Logger.GetInstance.Log(e.Message, LogLevel.ERROR);
            }
        }

        private void OnBeforeLogoff(object o, EventArgs s)
        {
            this.RemoveMenu(_parentMenuName);
        }

        /// <summary>
        /// 增加菜单
        /// </summary>
        /// <param name="parent">父菜单名</param>
        /// <param name="menuName">菜单名</param>
        /// <param name="image">菜单图标</param>
        /// <param name="isGroup">是否分组</param>
        /// <param name="handler">菜单响应委托</param>
        private void AddMenu(string parent, string menuName, Icon image, bool isGroup, CommandHandler handler)
        {
            try
            {
                Act.UI.Core.CommandBarButton _menuItem;

                // Removing an existing entry first keeps repeated logons from adding duplicate
                // entries or registrations.
                if (this.MenuExists(parent))
                {
                    this.RemoveMenu(parent);
                }
                // The container is found from the part of the path before the last separator, so
                // the path must contain one.
                object _parentMenu = this._actapplication.Explorer.CommandBarCollection[AppStr.MENU]
                    .ControlCollection[GetParentMenuName(parent)];

                _menuItem = new CommandBarButton(menuName, menuName, null, parent, null, null);
                _menuItem.DisplayStyle = CommandBarControl.ItemDisplayStyle.Text;
                if (image != null)
                {
                    _menuItem.Icon = image;
                }
                _menuItem.HasSeparator = isGroup;
                // The handler is keyed by the parent name, and RemoveMenu revokes it under that
                // same name.
                this._actapplication.RegisterCommand(parent, handler, RegisterType.otNormal);
                (_parentMenu as CommandBarControl).AddSubItem(_menuItem);
            }
            catch
            {
            }
        }

        /// <summary>
        /// 判断菜单是否存在
        /// </summary>
        private bool MenuExists(string name)
        {
            return this._actapplication.Explorer.CommandBarCollection[AppStr.MENU]
                       .ControlCollection[name] != null;
        }

        /// <summary>
        /// 截取菜单名前面部分
        /// </summary>
        private string GetParentMenuName(string nameStr)
        {
            // Returns everything before the last separator. If the separator is absent,
            // LastIndexOf gives -1 and Substring throws ArgumentOutOfRangeException.
            return nameStr.Substring(0, nameStr.LastIndexOf(AppStr.NORMALMENUSEPARATOR));
        }

        /// <summary>
        /// 删除菜单
        /// </summary>
        /// <param name="parentName">父菜单名</param>
        private void RemoveMenu(string parentName)
        {
            CommandBarControl _removeMenu;

            // Revokes the command before detaching the control, mirroring the registration order
            // in AddMenu.
            _actapplication.RevokeCommand(parentName);
            _removeMenu = this._actapplication.Explorer.CommandBarCollection[AppStr.MENU]
                .ControlCollection[parentName] as CommandBarControl;
            (this._actapplication.Explorer.CommandBarCollection[AppStr.MENU]
                .ControlCollection[GetParentMenuName(parentName)] as CommandBarControl)
                .RemoveSubItem(_removeMenu);
        }

        public void OnUnLoad()
        {
        }

        #region 初始化

        /// <summary>
        /// 菜单响应事件
        /// </summary>
        private void OnSettingsClick(string s)
        {
            SettingsForm _settingsForm = new SettingsForm();
            try
            {
                // Settings are reapplied only when the dialog returns OK, and a cancelled dialog
                // leaves the bar unchanged.
                if (_settingsForm.ShowDialog() == DialogResult.OK)
                {
                    InitPopup();
                }
            }
            finally
            {
                if (_settingsForm != null)
                {
                    // Disposal sits in finally, so the form is released even if InitPopup throws.
                    _settingsForm.Dispose();
                }
            }
        }

        private void InitPopup()
        {
            try
            {
                NavbarCustomizerConfig _config;
                // Searches child controls recursively by name. If nothing matches, controls[0]
                // throws and the catch below reports it.
                Control[] controls = this._actapplication.Controls.Find("ultraExplorerBar1", true);
                _explorerBar = (UltraExplorerBar) controls[0];
                Logger.GetInstance.Log("NavbarCustomizer is not enabled. Set EnableNavbarCustomizer=True in XMLCommands.xml to activate.");
                object loaded = new ConfigManager().LoadConfig();
                // A null load falls back to a new config object with default values, so the cast
                // below does not receive null.
                if (loaded == null)
                {
                    loaded = new NavbarCustomizerConfig();
                }
                _config = (NavbarCustomizerConfig) loaded;
                if (_config.EnableNavbarCustomizer)
                {
                    // Large and small image sizes get the same value, so a configured width of 24
                    // and height of 24 gives 24×24 icons in both views.
                    this._explorerBar.ImageSizeLarge = new Size(_config.ImageWidth, _config.ImageHeight);
                    this._explorerBar.ImageSizeSmall = new Size(_config.ImageWidth, _config.ImageHeight);
                    this._explorerBar.Appearance.FontData.Underline = DefaultableBoolean.False;
                    this._explorerBar.Appearance.FontData.Strikeout = DefaultableBoolean.False;
                }
            }
            catch (Exception e)
            {
                // Unlike the logon handler, this path also prompts the user, which matters when it
                // runs after the Settings dialog.
                Logger.GetInstance.LogAndPrompt(e.Message, LogLevel.ERROR);
            }
        }

        #endregion
    }
}
