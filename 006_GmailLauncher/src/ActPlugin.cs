/*
 * Adds a small launch button beside each email field on the host's contact and company views, and
 * starts the mail client with that field's address when the button is clicked. When a view loads
 * or unloads, its exact runtime type name is matched against four looked-up strings. The match is
 * passed to OnActViewLoaded, which searches the application's control tree with GetAll. There it
 * either adds buttons or removes those whose Tag points at a found pick-list. GetFieldDescriptors
 * separately fills the alias and name lists from the contact field descriptors.
 */
using Act.Framework;
using Act.Framework.ComponentModel;
using Act.UI;
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using GmailLauncher.Enums;
using System.Linq;
using System.Diagnostics;
using Act.Framework.Database;
using Act.Framework.MutableEntities;
using Act.UI.PickList;
using Act.UI.Core;

namespace GmailLauncher
{
    public class ActPlugin : IPlugin
    {
        /// <summary>
        /// Set in OnLoad; also passed as the root control whose whole tree OnActViewLoaded
        /// searches.
        /// </summary>
        internal ActApplication Application;
        internal ActFramework ActFramework;

        /// <summary>
        /// Maps display name to alias; Add throws if two usable fields share a display name.
        /// </summary>
        internal Dictionary<string, string> FieldAliases;
        internal List<string> FieldNames;
        internal string PrimaryFieldName;

        /// <summary>
        /// Replaced with a new list on every load that finds at least one email field.
        /// </summary>
        List<Button> LaunchButtons;
        /// <summary>
        /// Rebuilt at the start of each OnActViewLoaded call for Contact or Company.
        /// </summary>
        List<IExtendedMutableEntityFieldBoundControl> EmailFields;
        private ToolTip toolTip;
        private Control BaseControl;
        private ActView CurrentView;

        public ActPlugin()
        {
            // A single ToolTip instance serves every button this plugin creates.
            toolTip = new ToolTip();
        }


        // IPlugin Implementations
        public void OnLoad(ActApplication actApp)
        {
            this.Application = actApp;
            // Only the view handlers do work; the logon and logoff handlers are empty.
            this.Application.AfterLogon += new EventHandler(OnAfterLogon);
            this.Application.BeforeLogoff += new EventHandler(OnBeforeLogoff);
            this.Application.ViewLoaded += new ViewEventHandler(OnViewLoaded);
            this.Application.ViewUnloaded += new ViewEventHandler(OnViewUnloaded);

            // Used for the contact field descriptors and as the message box title.
            this.ActFramework = this.Application.ActFramework;
        }

        public void OnUnLoad()
        {
        }

        void OnBeforeLogoff(object sender, EventArgs e)
        {
        }

        // Get all contact field descriptors available in ACT!
        public void GetFieldDescriptors()
        {
            FieldAliases = new Dictionary<string, string>();
            FieldNames = new List<string>();

            // The cast throws InvalidCastException if Contacts is not a ContactManager.
            var contactControlFields = ((Act.Framework.Contacts.ContactManager)ActFramework.Contacts).GetContactFieldDescriptors();

            foreach (var field in contactControlFields)
            {
                // Read-only fields and fields without an alias are skipped, so both lists hold
                // only editable, aliased fields.
                if (field.IsReadOnly)
                    continue;
                if (field.Alias == null)
                    continue;
                FieldAliases.Add(field.DisplayName, field.Alias);
                FieldNames.Add(field.DisplayName);
                // If several fields match, the last one wins; if none match, PrimaryFieldName
                // keeps its previous value.
                if (field.ColumnName == GetLocalizedString(0))
                {
                    PrimaryFieldName = field.DisplayName;
                }
            }

            // Sorted with the default string comparer after the loop; the dictionary has no order
            // to keep.
            FieldNames.Sort();
        }

        public string ProductName
        {
            get { return "Gmail"; }
        }

        private static string GetLocalizedString(int index)
        {
            // Returns the value stored at the given index by an external lookup; the cast throws
            // if that value is not a string.
            return (string)UkE6HeaprLytxUmQfH.GDrsSwTrUWTmO8A9T7.jZ54ajQEP(index);
        }

        #region " Event Handlers "

        //after we enter or we come currently within the project
        private void OnAfterLogon(object sender, EventArgs e)
        {
        }

        // when a giving view is loaded
        private void OnViewLoaded(object sender, ViewEventArgs e)
        {
            // Views without command bars are ignored before any type check.
            CommandBar[] commandBarCollection = e.View.GetCommandBarCollection();
            if (commandBarCollection == null || commandBarCollection.Length < 1) return;
            //Get the type Name from the loaded view
            string typeName = e.View.GetType().FullName;
            // The full type names must match exactly, so derived view types fall through and
            // nothing happens.
            if (typeName == GetLocalizedString(134))
            {
                OnActViewLoaded(this.Application, ActView.Contact, false);
            }
            else if (typeName == GetLocalizedString(212))
            {
                OnActViewLoaded(this.Application, ActView.Group, false);
            }
            else if (typeName == GetLocalizedString(50))
            {
                OnActViewLoaded(this.Application, ActView.Company, false);
            }
            else if (typeName == GetLocalizedString(286))
            {
                OnActViewLoaded(this.Application, ActView.Opportunity, false);
            }

        }

        // when a giving view is unloaded
        void OnViewUnloaded(object sender, ViewEventArgs e)
        {

            CommandBar[] commandBarCollection = e.View.GetCommandBarCollection();
            if (commandBarCollection == null || commandBarCollection.Length < 1) return;
            //Get the type Name from the loaded view
            string typeName = e.View.GetType().FullName;
            if (typeName == GetLocalizedString(134))
            {
                // Unloading reuses the load routine with isUnloading set, which switches it to
                // removal.
                OnActViewLoaded(this.Application, ActView.Contact, true);
            }
            else if (typeName == GetLocalizedString(212))
            {
                OnActViewLoaded(this.Application, ActView.Group, true);
            }
            else if (typeName == GetLocalizedString(50))
            {
                OnActViewLoaded(this.Application, ActView.Company, true);
            }
            else if (typeName == GetLocalizedString(286))
            {
                OnActViewLoaded(this.Application, ActView.Opportunity, true);
            }
        }
        #endregion

        #region " Controls "
        // adds a launch button beside each email picklist field of the given view, or removes them when it unloads
        private void OnActViewLoaded(Control control, ActView view, bool isUnloading = false)
        {
            // Overwritten on every call, including unloads and Group or Opportunity views.
            BaseControl = control;
            CurrentView = view;

            Type baseView = null;
            // Only Contact and Company have a pick-list type; Group and Opportunity return here,
            // so they never get buttons.
            switch (view)
            {
                case ActView.Contact:
                    baseView = typeof(NuPicklistControl);
                    break;
                case ActView.Company:
                    baseView = typeof(CompanyPickListControl);
                    break;
                case ActView.Group:
                    return;
                case ActView.Opportunity:
                    return;
            }

            EmailFields = new List<IExtendedMutableEntityFieldBoundControl>();
            // Pick All controls that contains the typeof Email pickist control, in or case NuPickList control
            List<Control> pickListControls = GetAll(control, baseView).ToList();

            // With no pick-lists found there is nothing to add or remove.
            if (pickListControls.Count <= 0) return;

            // Unloading removes the launch buttons beside these fields instead of adding them.
            if (isUnloading)
            {
                // Buttons are matched by their Tag referencing a found pick-list, so unrelated
                // buttons stay. GetAll returns a finished list, so removing from the parents does
                // not disturb this loop.
                foreach (Control button in GetAll(control, typeof(Button)).Where(b => pickListControls.Contains(b.Tag as Control)))
                    button.Parent.Controls.Remove(button);
                return;
            }

            foreach (var ctrl in pickListControls)
            {
                IExtendedMutableEntityFieldBoundControl extendedMutableEntityFieldBoundControl = ctrl as IExtendedMutableEntityFieldBoundControl;
                if (extendedMutableEntityFieldBoundControl == null)
                {
                    continue;
                }
                if (extendedMutableEntityFieldBoundControl.FieldDescriptor == null)
                {
                    continue;
                }
                // Only controls whose descriptor is typed Email get a button.
                if (extendedMutableEntityFieldBoundControl.FieldDescriptor.ACTFieldType == FieldDataType.Email)
                {
                    EmailFields.Add(extendedMutableEntityFieldBoundControl);
                }
            }

            if (EmailFields.Count <= 0) return;

            LaunchButtons = new List<Button>();
            foreach (var item in EmailFields)
            {
                // This requires the email control to be a BasePickListControl; otherwise the
                // as-cast yields null and reading Parent throws.
                var parent = (item as BasePickListControl).Parent;
                parent.SuspendLayout();

                Button button = new Button();

                button.Name = "button" + DateTime.Now.Ticks.ToString();
                button.Size = new System.Drawing.Size(24, 24);
                button.Image = GmailLauncher.Properties.Resources.LaunchButtonImage;
                // Places the button flush with the field's right edge and top; a field at (100,
                // 40) that is 200 wide puts the button at (300, 40).
                button.Location = new System.Drawing.Point((item as BasePickListControl).Location.X + (item as BasePickListControl).Size.Width, (item as BasePickListControl).Location.Y);
                // The click handler and the unload removal both find the pick-list through this
                // Tag.
                button.Tag = (item as BasePickListControl);
                button.FlatAppearance.BorderSize = 0;
                button.FlatStyle = FlatStyle.Flat;
                button.Click += new EventHandler(NuEmailLaunch_Click);
                toolTip.SetToolTip(button, "Launch the default mail client");

                parent.Controls.Add(button);
                parent.ResumeLayout();
                LaunchButtons.Add(button);
                parent.ResumeLayout();
            }

            // This runs after every button has been added, so each one draws above overlapping
            // siblings.
            foreach (Button button in LaunchButtons)
            {
                button.BringToFront();
            }
        }

        // The called context from above
        public System.Collections.Generic.List<Control> GetAll(Control control, Type type)
        {
            //recursively look for type controls from the given control
            var controls = control.Controls.Cast<Control>();

            // Searches depth-first: descendants are collected first, then direct children, and
            // only exact type matches are kept. Subclasses do not match, and a null type matches
            // nothing.
            return controls.SelectMany<Control, Control>(ctrl => GetAll(ctrl, type)).Concat(controls).Where(c => c.GetType() == type).ToList();
        }

        private void NuEmailLaunch_Click(object sender, EventArgs e)
        {
            // Launched control
            BasePickListControl pickList = (BasePickListControl)((Button)sender).Tag;

            string address = null;
            // Create Mutable Entity
            MutableEntity entity = null;
            string typeName = pickList.GetType().FullName;
            // The control's exact runtime type decides which current record the value is read
            // from. When no branch matches, address stays null and the warning is shown.
            if (typeName == GetLocalizedString(472))
            {
                entity = this.Application.ApplicationState.CurrentContact;
                // Parser.GetString turns the stored field value into the address text.
                address = Parser.GetString(pickList.FieldDescriptor.GetValue(entity));
            }
            else if (typeName == GetLocalizedString(542))
            {
                entity = this.Application.ApplicationState.CurrentCompany;
                address = Parser.GetString(pickList.FieldDescriptor.GetValue(entity));
            }
            else if (typeName == GetLocalizedString(622))
            {
                entity = this.Application.ApplicationState.CurrentGroup;
                address = Parser.GetString(pickList.FieldDescriptor.GetValue(entity));
            }
            else if (typeName == GetLocalizedString(698))
            {
                entity = this.Application.ApplicationState.CurrentOpportunity;
                address = Parser.GetString(pickList.FieldDescriptor.GetValue(entity));
            }

            // A non-empty address is appended to a looked-up prefix and started as a process.
            // Otherwise a message naming the field appears under the product's name.
            if (!String.IsNullOrEmpty(address))
                Process.Start(GetLocalizedString(786) + address);
            else
                MessageBox.Show("Invalid Url, or empty ?!" + pickList.FieldDescriptor.DisplayName, ActFramework.Product.Name, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
        }
        #endregion
    }
}
