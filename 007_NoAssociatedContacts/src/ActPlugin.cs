/*
 * Adds search and delete buttons for companies, groups and opportunities to the command bars of
 * matching views, and runs the actions behind them. OnLoad only subscribes to application events.
 * After logon, and only once the license check has completed, the data service and all six buttons
 * are created. The view load and unload handlers then add or remove buttons on the view's first
 * command bar, chosen by the view's full type name. A search button turns IDs from the data
 * service into a framework list shown as the current list view, and a delete button deletes every
 * record in the current list after a yes/no prompt.
 */
using System;
using System.Collections.Generic;

using Act.UI;
using Act.UI.Core;
using Cryptography.Helpers;
using KWKReg;

using BarButtonID = NoAssociatedContacts.Properties.ButtonConstants;

namespace NoAssociatedContacts
{
    /// <summary>
    /// Plugin entry point for the host application: the host supplies the application object
    /// through OnLoad, and everything else runs from the events subscribed there and from button
    /// clicks.
    /// </summary>
    public class ActPlugin : IPlugin
    {
        /// <summary>
        /// Host application handed to OnLoad, used by every handler to reach the framework, the
        /// explorer's command bars, the application state and the UI managers.
        /// </summary>
        private ActApplication gActApp = null;
        /// <summary>
        /// Stays null until AfterLogon passes the license check; only the three search click
        /// handlers use it.
        /// </summary>
        private ActDataService gDataService = null;

        #region Data Members
        /// <summary>
        /// Delete buttons, added only to the three list views; each stays null until InitButton
        /// runs.
        /// </summary>
        private CommandBarButton btnDeleteCompanies;
        private CommandBarButton btnDeleteGroups;
        private CommandBarButton btnDeleteOpps;
        /// <summary>
        /// Search buttons, added to both the detail view and the list view of their record kind.
        /// </summary>
        private CommandBarButton btnBarCompanies;
        private CommandBarButton btnBarGroups;
        private CommandBarButton btnBarOpps;
        #endregion


        /// <summary>
        /// Empty constructor; all setup waits for OnLoad and then for logon.
        /// </summary>
        public ActPlugin()
        { }


        /// <summary>
        /// Only stores the application object and wires events, because buttons and the data
        /// service need a logged-on session.
        /// </summary>
        public void OnLoad(ActApplication actApp)
        {
            //Add Event Handler
            gActApp = actApp;
            // If a view loads before AfterLogon has built the buttons, the null checks in the view
            // handlers skip the add, so the buttons appear only on views loaded later.
            gActApp.AfterLogon += new EventHandler(gActApp_AfterLogon);
            gActApp.BeforeLogoff += new EventHandler(gActApp_BeforeLogoff);
            gActApp.ViewLoaded += new ViewEventHandler(gActApp_ViewLoaded);
            gActApp.ViewUnloaded += new ViewEventHandler(gActApp_ViewUnloaded);
        }


        /// <summary>
        /// Empty body: the event subscriptions made in OnLoad are left in place here.
        /// </summary>
        public void OnUnLoad()
        {
        }

        
        /// <summary>
        /// Same text that names the opportunity search button and titles every message box.
        /// </summary>
        public string ProductName
        {
            get { return AppInfo.AppName; }
        }


        #region Private Method

        private void gActApp_AfterLogon(Object o, EventArgs s)
        {
            // No buttons are built and no data service is created until the license check has
            // completed. In that case gDataService and every button field stay null, and the view
            // handlers add or remove nothing because of their null checks.
            if (QLicenseManager.GetInstance.IsCompleted == false)
            {
                return;
            }

            // The data service is created here, after logon, because the search handlers call
            // gDataService and need the framework of the logged-on session.
            gDataService = new ActDataService(this.gActApp.ActFramework);
            // Runs after gDataService is set, so a search button can only exist, and be clicked,
            // once the data service is there.
            this.InitButton();
        }


        /// <summary>
        /// Each button gets name, tooltip, a null argument, a tool path made by joining
        /// ButtonURIDomain, CommandBarToolbar, ButtonToolname and a per-button suffix, and an empty
        /// string. Delete buttons use the secondary icon and search buttons the primary icon. A
        /// later call replaces the field values with new instances.
        /// </summary>
        private void InitButton()
        {
            //Delete Companies 按鈕
            btnDeleteCompanies = new CommandBarButton(BarButtonID.DeleteCompaniesButton.Name,
                                                 BarButtonID.DeleteCompaniesButton.TooltipText,
                                                 null,
                                                 AppInfo.ButtonURIDomain + BarButtonID.CommandBarToolbar + AppInfo.ButtonToolname + BarButtonID.DeleteCompaniesButton.Tool,
                                                 string.Empty);

            btnDeleteCompanies.Icon = Properties.Resources.SecondaryButtonIcon;
            btnDeleteCompanies.Click += new CommandBarControl.ItemClicked(btnDeleteCompanies_Click);

            //Delete GQ 按鈕
            btnDeleteGroups = new CommandBarButton(BarButtonID.DeleteGroupsButton.Name,
                                                 BarButtonID.DeleteGroupsButton.TooltipText,
                                                 null,
                                                 AppInfo.ButtonURIDomain + BarButtonID.CommandBarToolbar + AppInfo.ButtonToolname + BarButtonID.DeleteGroupsButton.Tool,
                                                 string.Empty);

            btnDeleteGroups.Icon = Properties.Resources.SecondaryButtonIcon;
            btnDeleteGroups.Click += new CommandBarControl.ItemClicked(btnDeleteGroups_Click);


            //Delete Opp 按鈕
            btnDeleteOpps = new CommandBarButton(BarButtonID.DeleteOppsButton.Name,
                                                 BarButtonID.DeleteOppsButton.TooltipText,
                                                 null,
                                                 AppInfo.ButtonURIDomain + BarButtonID.CommandBarToolbar + AppInfo.ButtonToolname + BarButtonID.DeleteOppsButton.Tool,
                                                 string.Empty);
            btnDeleteOpps.Icon = Properties.Resources.SecondaryButtonIcon;
            btnDeleteOpps.Click += new CommandBarControl.ItemClicked(btnDeleteOpps_Click);

            //Search Companies
            btnBarCompanies = new CommandBarButton(AppInfo.CompanyButtonName,
                                                  AppInfo.CompanyButtonTips,
                                                  null,
                                                  AppInfo.ButtonURIDomain + BarButtonID.CommandBarToolbar + AppInfo.ButtonToolname + "CmdBtnBar1",
                                                  string.Empty);

            btnBarCompanies.Icon = Properties.Resources.PrimaryButtonIcon;
            btnBarCompanies.Click += new CommandBarControl.ItemClicked(btnBarCompanies_Click);


            //Search Groups
            btnBarGroups = new CommandBarButton(AppInfo.GroupButtonName,
                                                AppInfo.GroupButtonTips,
                                                null,
                                                AppInfo.ButtonURIDomain + BarButtonID.CommandBarToolbar + AppInfo.ButtonToolname + "btnError",
                                                string.Empty);
            btnBarGroups.Icon = Properties.Resources.PrimaryButtonIcon;
            btnBarGroups.Click += new CommandBarControl.ItemClicked(btnBarGroups_Click);


            //Search Opps
            btnBarOpps = new CommandBarButton(AppInfo.AppName,
                                                     AppInfo.OppButtonTips,
                                                     null,
                                                     AppInfo.ButtonURIDomain + BarButtonID.CommandBarToolbar + AppInfo.ButtonToolname + "BtnHelp",
                                                     string.Empty);

            btnBarOpps.Icon = Properties.Resources.PrimaryButtonIcon;
            btnBarOpps.Click += new CommandBarControl.ItemClicked(btnBarOpps_Click);
        }
        #endregion

        #region View
        /// <summary>
        /// Two independent checks on the view's full type name. The first picks one search button,
        /// and the second adds a delete button only for list views. For example, the company list
        /// view gets btnBarCompanies and btnDeleteCompanies, while the contact view gets only
        /// btnBarCompanies.
        /// </summary>
        private void gActApp_ViewLoaded(object o, ViewEventArgs s)
        {
            // A null argument makes the handler do nothing.
            if (s != null)
            {
                string strType = s.View.GetType().FullName;

                //contact or container view do
                if (strType == BarButtonID.ContactView ||
                    strType == BarButtonID.CompanyListView)
                {
                    CommandBar QCommandBar;
                    // The view must expose at least one command bar, or indexing [0] throws. Only
                    // its name is used, to fetch the explorer's bar of that name, which is the bar
                    // that receives the button.
                    var Bar = s.View.GetCommandBarCollection()[0];

                    QCommandBar = this.gActApp.Explorer.CommandBarCollection[Bar.Name];
                    if (btnBarCompanies != null)
                        QCommandBar.ControlCollection.Add(btnBarCompanies);
                    // The bar is hidden and shown again after every matching branch, even when the
                    // button field is null and nothing was added.
                    QCommandBar.IsVisible = false;
                    QCommandBar.IsVisible = true;
                }
                //Group or container
                else if (strType == BarButtonID.GroupView ||
                    strType == BarButtonID.GroupListView)
                {
                    CommandBar QCommandBar;
                    var Bar = s.View.GetCommandBarCollection()[0];
                    QCommandBar = this.gActApp.Explorer.CommandBarCollection[Bar.Name];
                    if (btnBarGroups != null)
                        QCommandBar.ControlCollection.Add(btnBarGroups);
                    QCommandBar.IsVisible = false;
                    QCommandBar.IsVisible = true;
                }
                //opp or container
                else if (strType == BarButtonID.OppView ||
                    strType == BarButtonID.OppListView)
                {
                    CommandBar QCommandBar;
                    var Bar = s.View.GetCommandBarCollection()[0];
                    QCommandBar = this.gActApp.Explorer.CommandBarCollection[Bar.Name];
                    if (btnBarOpps != null)
                        QCommandBar.ControlCollection.Add(btnBarOpps);
                    QCommandBar.IsVisible = false;
                    QCommandBar.IsVisible = true;
                }

                //delete buttons on list views
                if (strType == BarButtonID.CompanyListView)
                {
                    CommandBar QCommandBar;
                    var Bar = s.View.GetCommandBarCollection()[0];
                    QCommandBar = this.gActApp.Explorer.CommandBarCollection[Bar.Name];
                    if (btnDeleteCompanies != null)
                        QCommandBar.ControlCollection.Add(btnDeleteCompanies);
                    QCommandBar.IsVisible = false;
                    QCommandBar.IsVisible = true;
                }
                else if (strType == BarButtonID.GroupListView)
                {
                    CommandBar QCommandBar;
                    var Bar = s.View.GetCommandBarCollection()[0];
                    QCommandBar = this.gActApp.Explorer.CommandBarCollection[Bar.Name];
                    if (btnDeleteGroups != null)
                        QCommandBar.ControlCollection.Add(btnDeleteGroups);
                    QCommandBar.IsVisible = false;
                    QCommandBar.IsVisible = true;
                }
                else if (strType == BarButtonID.OppListView)
                {
                    CommandBar QCommandBar;
                    var Bar = s.View.GetCommandBarCollection()[0];
                    QCommandBar = this.gActApp.Explorer.CommandBarCollection[Bar.Name];
                    if (btnDeleteOpps != null)
                        QCommandBar.ControlCollection.Add(btnDeleteOpps);
                    QCommandBar.IsVisible = false;
                    QCommandBar.IsVisible = true;
                }
            }
        }

        /// <summary>
        /// Mirrors gActApp_ViewLoaded with the same type-name conditions and the same bar lookup,
        /// so each button added on load is removed from that explorer bar on unload. No visibility
        /// toggle follows a removal.
        /// </summary>
        private void gActApp_ViewUnloaded(object o, ViewEventArgs s)
        {
            if (s != null)
            {
                string strType = s.View.GetType().FullName;

                if (strType == BarButtonID.ContactView ||
                    strType == BarButtonID.CompanyListView)
                {
                    CommandBar QCommandBar;
                    CommandBar[] QViewBars = s.View.GetCommandBarCollection();
                    CommandBar QFirstCommandBar = QViewBars[0];

                    QCommandBar = this.gActApp.Explorer.CommandBarCollection[QFirstCommandBar.Name];
                    if (btnBarCompanies != null)
                        QCommandBar.ControlCollection.Remove(btnBarCompanies);
                }
                else if (strType == BarButtonID.GroupView ||
                    strType == BarButtonID.GroupListView)
                {
                    CommandBar QCommandBar;
                    CommandBar[] QViewBars = s.View.GetCommandBarCollection();
                    CommandBar QFirstCommandBar = QViewBars[0];

                    QCommandBar = this.gActApp.Explorer.CommandBarCollection[QFirstCommandBar.Name];
                    if (btnBarGroups != null)
                        QCommandBar.ControlCollection.Remove(btnBarGroups);
                }
                else if (strType == BarButtonID.OppView ||
                    strType == BarButtonID.OppListView)
                {
                    CommandBar QCommandBar;
                    CommandBar[] QViewBars = s.View.GetCommandBarCollection();
                    CommandBar QFirstCommandBar = QViewBars[0];

                    QCommandBar = this.gActApp.Explorer.CommandBarCollection[QFirstCommandBar.Name];
                    if (btnBarOpps != null)
                        QCommandBar.ControlCollection.Remove(btnBarOpps);
                }

                // As on load, list views also drop their delete button in this second, independent
                // chain.
                if (strType == BarButtonID.CompanyListView)
                {
                    CommandBar QCommandBar;
                    CommandBar[] QViewBars = s.View.GetCommandBarCollection();
                    CommandBar QFirstCommandBar = QViewBars[0];

                    QCommandBar = this.gActApp.Explorer.CommandBarCollection[QFirstCommandBar.Name];
                    if (btnDeleteCompanies != null)
                        QCommandBar.ControlCollection.Remove(btnDeleteCompanies);
                }
                else if (strType == BarButtonID.GroupListView)
                {
                    CommandBar QCommandBar;
                    CommandBar[] QViewBars = s.View.GetCommandBarCollection();
                    CommandBar QFirstCommandBar = QViewBars[0];

                    QCommandBar = this.gActApp.Explorer.CommandBarCollection[QFirstCommandBar.Name];
                    if (btnDeleteGroups != null)
                        QCommandBar.ControlCollection.Remove(btnDeleteGroups);
                }
                else if (strType == BarButtonID.OppListView)
                {
                    CommandBar QCommandBar;
                    CommandBar[] QViewBars = s.View.GetCommandBarCollection();
                    CommandBar QFirstCommandBar = QViewBars[0];

                    QCommandBar = this.gActApp.Explorer.CommandBarCollection[QFirstCommandBar.Name];
                    if (btnDeleteOpps != null)
                        QCommandBar.ControlCollection.Remove(btnDeleteOpps);
                }
            }
            else
                return;
        }
        #endregion

        #region CommandBarBtn

        //Company
        void btnBarCompanies_Click(object o, EventArgs s)
        {
            // The string names the record kind to search. Column 0 of each returned row must hold
            // a Guid; a DBNull or other type makes the unboxing cast below throw
            // InvalidCastException.
            DataReturn loRt = gDataService.DlcdSearchNonerelated("Company");
            List<Guid> loDlcdIDs = new List<Guid>();
            // The using block disposes the result table when the block ends, including the early
            // returns. The IDs are copied into loDlcdIDs first, so the framework lookup after the
            // block no longer needs the table. A null table is allowed by using, so the IsError
            // check is reached even then.
            using (System.Data.DataTable d = loRt.DataTable)
            {
                if (loRt.IsError)
                {
                    System.Windows.Forms.MessageBox.Show("Errormessage: " + loRt.ErrorMessage, AppInfo.AppName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                    return;
                }

                // An empty result ends here, before any framework lookup, with the same message
                // used when the IDs resolve to nothing.
                if (loRt.DataTable.Rows.Count < 1)
                {
                    System.Windows.Forms.MessageBox.Show(AppInfo.NoRecordsFound, AppInfo.AppName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
                    return;
                }

                foreach (System.Data.DataRow loRow in loRt.DataTable.Rows)
                {
                    loDlcdIDs.Add((Guid)loRow[0]);
                }
            }

            // The as-cast yields null when the returned object is not a CompanyList, which leads
            // to the no-records message. For example, three IDs that all resolve give a list of
            // Count 3 and a list view, while IDs that resolve to no companies give Count 0 and the
            // message.
            Act.Framework.Companies.CompanyList loList = this.gActApp.ActFramework.Companies.GetCompaniesByID(null, loDlcdIDs.ToArray()) as Act.Framework.Companies.CompanyList;
            if (loList != null && loList.Count > 0)
            {
                // The list must become current before ShowListView so that the view shows these
                // companies. btnDeleteCompanies later reads this same CurrentCompanyList.
                this.gActApp.ApplicationState.CurrentCompanyList = loList;
                this.gActApp.UICompanyManager.ShowListView();
            }
            else
            {
                System.Windows.Forms.MessageBox.Show(AppInfo.NoRecordsFound, AppInfo.AppName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
                return;
            }
        }



        //Group

        void btnBarGroups_Click(object o, EventArgs s)
        {
            // Same flow as the company search: error message, empty-result message, Guid IDs from
            // column 0, then the framework lookup.
            DataReturn loRt = gDataService.DlcdSearchNonerelated("Group");
            List<Guid> loDlcdIDs = new List<Guid>();
            using (System.Data.DataTable d = loRt.DataTable)
            {
                if (loRt.IsError)
                {
                    System.Windows.Forms.MessageBox.Show("Errormessage: " + loRt.ErrorMessage, AppInfo.AppName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                    return;
                }

                if (loRt.DataTable.Rows.Count < 1)
                {
                    System.Windows.Forms.MessageBox.Show(AppInfo.NoRecordsFound, AppInfo.AppName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
                    return;
                }

                foreach (System.Data.DataRow loRow in loRt.DataTable.Rows)
                {
                    loDlcdIDs.Add((Guid)loRow[0]);
                }
            }

            // Only a non-null GroupList with at least one entry becomes the current group list;
            // anything else shows the no-records message.
            Act.Framework.Groups.GroupList loList = this.gActApp.ActFramework.Groups.GetGroupsByID(null, loDlcdIDs.ToArray()) as Act.Framework.Groups.GroupList;
            if (loList != null && loList.Count > 0)
            {
                this.gActApp.ApplicationState.CurrentGroupList = loList;
                this.gActApp.UIGroupManager.ShowListView();
            }
            else
            {
                System.Windows.Forms.MessageBox.Show(AppInfo.NoRecordsFound, AppInfo.AppName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
                return;
            }
        }

        //Opp
        void btnBarOpps_Click(object o, EventArgs s)
        {
            // Same flow as the other two searches, for opportunities.
            DataReturn loRt = gDataService.DlcdSearchNonerelated("Opportunity");
            List<Guid> loDlcdIDs = new List<Guid>();
            using (System.Data.DataTable d = loRt.DataTable)
            {
                if (loRt.IsError)
                {
                    System.Windows.Forms.MessageBox.Show("Errormessage: " + loRt.ErrorMessage, AppInfo.AppName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                    return;
                }

                if (loRt.DataTable.Rows.Count < 1)
                {
                    System.Windows.Forms.MessageBox.Show(AppInfo.NoRecordsFound, AppInfo.AppName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
                    return;
                }

                foreach (System.Data.DataRow loRow in loRt.DataTable.Rows)
                {
                    loDlcdIDs.Add((Guid)loRow[0]);
                }
            }

            Act.Framework.Opportunities.OpportunityList loList = this.gActApp.ActFramework.Opportunities.GetOpportunitiesByID(null, loDlcdIDs.ToArray()) as Act.Framework.Opportunities.OpportunityList;
            if (loList != null && loList.Count > 0)
            {
                // Unlike companies and groups, the current opportunity list is set together with
                // an opportunity source from Lookups, built from the same list.
                Act.Framework.Opportunities.IOpportunitySource OppSource = this.gActApp.ActFramework.Lookups.LookupOpportunities(loList);
                this.gActApp.ApplicationState.SetCurrentOpportunityList(loList, OppSource);
                this.gActApp.UIOpportunityManager.ShowListView();
            }
            else
            {
                System.Windows.Forms.MessageBox.Show(AppInfo.NoRecordsFound, AppInfo.AppName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
                return;
            }
        }



        /// <summary>
        /// Deletes whatever company list is current when clicked, whether or not it came from the
        /// search button. The prompt text comes from CryptoHelper and has the record count
        /// formatted into it. Button2, No, is the default, and any answer other than Yes ends the
        /// handler.
        /// </summary>
        void btnDeleteCompanies_Click(object o, EventArgs s)
        {
            //Confirm Delete
            Int32 lnCount = 0, i;

            Act.Framework.Companies.CompanyList loCompanies;

            // The current list must not be null, because its Count is read for the prompt before
            // any check.
            loCompanies = this.gActApp.ApplicationState.CurrentCompanyList;

            if (System.Windows.Forms.MessageBox.Show(String.Format(CryptoHelper.LoadEncryptedString(3654), loCompanies.Count), AppInfo.AppName, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxDefaultButton.Button2) != System.Windows.Forms.DialogResult.Yes)
            {
                return;
            }

            // Walks from the last index down to 0. If deleting a company also removes it from the
            // list, the indices still to visit stay valid. For Count 5 the loop visits 4, 3, 2, 1,
            // 0.
            for (i = (loCompanies.Count - 1); i > -1; i--)
            {
                try
                {
                    // An exception from one deletion is swallowed and the loop moves on, so
                    // lnCount counts only successes. For example, 5 companies with one failure
                    // report 4.
                    this.gActApp.ActFramework.Companies.DeleteCompany(loCompanies[i]);
                    lnCount += 1;
                }
                catch (Exception)
                {
                }
            }
            System.Windows.Forms.MessageBox.Show(String.Format(AppInfo.DeletedCount, lnCount), AppInfo.AppName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
            // Replaces the current list with a lookup of all companies once the deletions are
            // done.
            this.gActApp.UILookupManager.LookupAllCompanies();
        }


        /// <summary>
        /// Same confirm-and-delete flow as the company handler, applied to the current group list.
        /// </summary>
        void btnDeleteGroups_Click(object o, EventArgs s)
        {
            //Confirm Delete
            Int32 lnCount = 0, i;

            Act.Framework.Groups.GroupList loGroups;

            loGroups = this.gActApp.ApplicationState.CurrentGroupList;

            if (System.Windows.Forms.MessageBox.Show(String.Format(CryptoHelper.LoadEncryptedString(3978), loGroups.Count), AppInfo.AppName, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxDefaultButton.Button2) != System.Windows.Forms.DialogResult.Yes)
            {
                return;
            }

            // Reverse walk with failures skipped, so only groups deleted without an exception are
            // counted.
            for (i = (loGroups.Count - 1); i > -1; i--)
            {
                try
                {
                    this.gActApp.ActFramework.Groups.DeleteGroup(loGroups[i]);
                    lnCount += 1;
                }
                catch (Exception)
                {
                }
            }
            System.Windows.Forms.MessageBox.Show(String.Format(AppInfo.DeletedCount, lnCount), AppInfo.AppName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
            // Shows all groups after the count message.
            this.gActApp.UILookupManager.LookupAllGroups();
        }


        /// <summary>
        /// Same confirm-and-delete flow, reading CurrentOpportunities rather than a Current...List
        /// property.
        /// </summary>
        void btnDeleteOpps_Click(object o, EventArgs s)
        {
            //Confirm Delete
            int lnCount = 0, i;

            Act.Framework.Opportunities.OpportunityList loOpps;

            loOpps = this.gActApp.ApplicationState.CurrentOpportunities;

            if (System.Windows.Forms.MessageBox.Show(String.Format(CryptoHelper.LoadEncryptedString(4278), loOpps.Count), AppInfo.AppName, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxDefaultButton.Button2) != System.Windows.Forms.DialogResult.Yes)
            {
                return;
            }

            // Reverse walk over the opportunities; deletions that throw are not counted.
            for (i = (loOpps.Count - 1); i > -1; i--)
            {
                try
                {
                    this.gActApp.ActFramework.Opportunities.DeleteOpportunity(loOpps[i]);
                    lnCount += 1;
                }
                catch (Exception)
                {
                }
            }
            System.Windows.Forms.MessageBox.Show(String.Format(AppInfo.DeletedCount, lnCount), AppInfo.AppName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
            // Shows all opportunities after the count message.
            this.gActApp.UILookupManager.LookupAllOpportunities();
        }


        #endregion


        /// <summary>
        /// Finds an explorer command bar and a control inside it, both by names loaded through
        /// CryptoHelper, and calls RemoveSubItem on that control with btnBarCompanies. The other
        /// five buttons are not passed here.
        /// </summary>
        void gActApp_BeforeLogoff(object o, EventArgs s)
        {
            this.gActApp.Explorer.CommandBarCollection[CryptoHelper.LoadEncryptedString(2898)].ControlCollection[CryptoHelper.LoadEncryptedString(2932)].RemoveSubItem(btnBarCompanies);
        }
    }
}
