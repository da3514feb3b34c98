using System;
using System.Collections.Generic;

using Act.UI;
using Act.UI.Core;
using Cryptography.Helpers;
using KWKReg;

using BarButtonID = NoAssociatedContacts.Properties.ButtonConstants;

namespace NoAssociatedContacts
{
    public class ActPlugin : IPlugin
    {
        private ActApplication gActApp = null;
        private ActDataService gSProc = null;

        #region Data Members
        private CommandBarButton btnBar1;
        private CommandBarButton btnBar2;
        private CommandBarButton btnBar3;
        private CommandBarButton btnBarContacts;
        private CommandBarButton btnBarGroups;
        private CommandBarButton btnBarOpps;
        #endregion


        public ActPlugin()
        { }


        public void OnLoad(ActApplication actApp)
        {
            //Add Event Handler
            gActApp = actApp;
            gActApp.AfterLogon += new EventHandler(gActApp_AfterLogon);
            gActApp.BeforeLogoff += new EventHandler(gActApp_BeforeLogoff);
            gActApp.ViewLoaded += new ViewEventHandler(gActApp_ViewLoaded);
            gActApp.ViewUnloaded += new ViewEventHandler(gActApp_ViewUnloaded);
        }


        public void OnUnLoad()
        {
        }

        
        public string ProductName
        {
            get { return AppInfo.AppName; }
        }


        #region Private Method

        /// <summary>
        /// Runs on every logon; the buttons are only built here, after the license check passes.
        /// </summary>
        private void gActApp_AfterLogon(Object o, EventArgs s)
        {
            // No buttons are built and no data service is created until the license check has
            // completed. In that case gSProc and every button field stay null, and the view
            // handlers add or remove nothing because of their null checks.
            if (QLicenseManager.GetInstance.IsCompleted == false)
            {
                return;
            }

            // The data service is created here, after logon, because the search handlers call
            // gSProc and need the framework of the logged-on session.
            gSProc = new ActDataService(this.gActApp.ActFramework);
            this.InitButton();
        }


        private void InitButton()
        {
            //Contacts 按鈕
            btnBar1 = new CommandBarButton(BarButtonID.GetBarButtonContact.Name,
                                                 BarButtonID.GetBarButtonContact.TooltipText,
                                                 null,
                                                 AppInfo.ButtonURIDomain + BarButtonID.CommandBarToolbar + AppInfo.ButtonToolname + BarButtonID.GetBarButtonContact.Tool,
                                                 string.Empty);

            btnBar1.Icon = Properties.Resources.SecondaryButtonIcon;
            btnBar1.Click += new CommandBarControl.ItemClicked(btnBar1_Click);

            //Delete GQ 按鈕
            btnBar2 = new CommandBarButton(BarButtonID.GetBarButtonGroup.Name,
                                                 BarButtonID.GetBarButtonGroup.TooltipText,
                                                 null,
                                                 AppInfo.ButtonURIDomain + BarButtonID.CommandBarToolbar + AppInfo.ButtonToolname + BarButtonID.GetBarButtonGroup.Tool,
                                                 string.Empty);

            btnBar2.Icon = Properties.Resources.SecondaryButtonIcon;
            btnBar2.Click += new CommandBarControl.ItemClicked(btnBar2_Click);


            //Delete Opp 按鈕
            btnBar3 = new CommandBarButton(BarButtonID.GetBarButtonOpp.Name,
                                                 BarButtonID.GetBarButtonOpp.TooltipText,
                                                 null,
                                                 AppInfo.ButtonURIDomain + BarButtonID.CommandBarToolbar + AppInfo.ButtonToolname + BarButtonID.GetBarButtonOpp.Tool,
                                                 string.Empty);
            btnBar3.Icon = Properties.Resources.SecondaryButtonIcon;
            btnBar3.Click += new CommandBarControl.ItemClicked(btnBar3_Click);

            //Search Contacts
            btnBarContacts = new CommandBarButton(AppInfo.Efilec,
                                                  AppInfo.Efiletips,
                                                  null,
                                                  AppInfo.ButtonURIDomain + BarButtonID.CommandBarToolbar + AppInfo.ButtonToolname + "CmdBtnBar1",
                                                  string.Empty);

            btnBarContacts.Icon = Properties.Resources.PrimaryButtonIcon;
            btnBarContacts.Click += new CommandBarControl.ItemClicked(btnBarContacts_Click);


            //Search Groups
            btnBarGroups = new CommandBarButton(AppInfo.OppButtonName,
                                                AppInfo.OppButtonTips,
                                                null,
                                                AppInfo.ButtonURIDomain + BarButtonID.CommandBarToolbar + AppInfo.ButtonToolname + "btnError",
                                                string.Empty);
            btnBarGroups.Icon = Properties.Resources.PrimaryButtonIcon;
            btnBarGroups.Click += new CommandBarControl.ItemClicked(btnBarGroups_Click);


            //Search Opps
            btnBarOpps = new CommandBarButton(AppInfo.AppName,
                                                     AppInfo.GQButtonName,
                                                     null,
                                                     AppInfo.ButtonURIDomain + BarButtonID.CommandBarToolbar + AppInfo.ButtonToolname + "BtnHelp",
                                                     string.Empty);

            btnBarOpps.Icon = Properties.Resources.PrimaryButtonIcon;
            btnBarOpps.Click += new CommandBarControl.ItemClicked(btnBarOpps_Click);
        }
        #endregion

        #region View
        /// <summary>
        /// Adds the plugin's buttons to the first command bar of contact, group and opportunity
        /// views.
        /// </summary>
        private void gActApp_ViewLoaded(object o, ViewEventArgs s)
        {
            if (s != null)
            {
                string strType = s.View.GetType().FullName;

                //contact or container view do
                if (strType == BarButtonID.ContactView ||
                    strType == BarButtonID.ContactListView)
                {
                    CommandBar QOtherGroupCommandBar;
                    // The first command bar of the view only supplies a name; the button is added
                    // to the Explorer's bar of that name.
                    var Bar = ((Object[])s.View.GetCommandBarCollection())[0] as CommandBar;

                    QOtherGroupCommandBar = this.gActApp.Explorer.CommandBarCollection[Bar.Name];
                    if (btnBarContacts != null)
                        QOtherGroupCommandBar.ControlCollection.Add(btnBarContacts);
                    // Hiding and then showing the bar again makes it redraw with the newly added
                    // button.
                    QOtherGroupCommandBar.IsVisible = false;
                    QOtherGroupCommandBar.IsVisible = true;
                }
                //Group or container
                else if (strType == BarButtonID.GroupView ||
                    strType == BarButtonID.GroupListView)
                {
                    CommandBar QContactCommandBar;
                    var Bar = ((Object[])s.View.GetCommandBarCollection())[0] as CommandBar;
                    QContactCommandBar = this.gActApp.Explorer.CommandBarCollection[Bar.Name];
                    if (btnBarGroups != null)
                        QContactCommandBar.ControlCollection.Add(btnBarGroups);
                    QContactCommandBar.IsVisible = false;
                    QContactCommandBar.IsVisible = true;
                }
                //opp or container
                else if (strType == BarButtonID.OppView ||
                    strType == BarButtonID.OppListView)
                {
                    CommandBar QOtherContactCommandBar;
                    var Bar = ((Object[])s.View.GetCommandBarCollection())[0] as CommandBar;
                    QOtherContactCommandBar = this.gActApp.Explorer.CommandBarCollection[Bar.Name];
                    if (btnBarOpps != null)
                        QOtherContactCommandBar.ControlCollection.Add(btnBarOpps);
                    QOtherContactCommandBar.IsVisible = false;
                    QOtherContactCommandBar.IsVisible = true;
                }

                //delete buttons on list views
                if (strType == BarButtonID.ContactListView)
                {
                    CommandBar QCommandBar;
                    var Bar = ((Object[])s.View.GetCommandBarCollection())[0] as CommandBar;
                    QCommandBar = this.gActApp.Explorer.CommandBarCollection[Bar.Name];
                    if (btnBar1 != null)
                        QCommandBar.ControlCollection.Add(btnBar1);
                    QCommandBar.IsVisible = false;
                    QCommandBar.IsVisible = true;
                }
                else if (strType == BarButtonID.GroupListView)
                {
                    CommandBar QCommandBar;
                    var Bar = ((Object[])s.View.GetCommandBarCollection())[0] as CommandBar;
                    QCommandBar = this.gActApp.Explorer.CommandBarCollection[Bar.Name];
                    if (btnBar2 != null)
                        QCommandBar.ControlCollection.Add(btnBar2);
                    QCommandBar.IsVisible = false;
                    QCommandBar.IsVisible = true;
                }
                else if (strType == BarButtonID.OppListView)
                {
                    CommandBar QCommandBar;
                    var Bar = ((Object[])s.View.GetCommandBarCollection())[0] as CommandBar;
                    QCommandBar = this.gActApp.Explorer.CommandBarCollection[Bar.Name];
                    if (btnBar3 != null)
                        QCommandBar.ControlCollection.Add(btnBar3);
                    QCommandBar.IsVisible = false;
                    QCommandBar.IsVisible = true;
                }
            }
        }

        /// <summary>
        /// Takes the buttons back off when a view closes.
        /// </summary>
        private void gActApp_ViewUnloaded(object o, ViewEventArgs s)
        {
            if (s != null)
            {
                string strType = s.View.GetType().FullName;

                // Removal mirrors gActApp_ViewLoaded: the same view types lose the same buttons,
                // so a button added on load is taken away on unload.
                if (strType == BarButtonID.ContactView ||
                    strType == BarButtonID.ContactListView)
                {
                    CommandBar QCommandBar;
                    Object[] QMainWindow = (s.View.GetCommandBarCollection() as Object[]);
                    CommandBar QFirstCommandBar = QMainWindow[0] as CommandBar;

                    QCommandBar = this.gActApp.Explorer.CommandBarCollection[QFirstCommandBar.Name];
                    if (btnBarContacts != null)
                        QCommandBar.ControlCollection.Remove(btnBarContacts);
                }
                else if (strType == BarButtonID.GroupView ||
                    strType == BarButtonID.GroupListView)
                {
                    CommandBar QCommandBar;
                    Object[] QMainWindow = (s.View.GetCommandBarCollection() as Object[]);
                    CommandBar QFirstCommandBar = QMainWindow[0] as CommandBar;

                    QCommandBar = this.gActApp.Explorer.CommandBarCollection[QFirstCommandBar.Name];
                    if (btnBarGroups != null)
                        QCommandBar.ControlCollection.Remove(btnBarGroups);
                }
                else if (strType == BarButtonID.OppView ||
                    strType == BarButtonID.OppListView)
                {
                    CommandBar QCommandBar;
                    Object[] QMainWindow = (s.View.GetCommandBarCollection() as Object[]);
                    CommandBar QFirstCommandBar = QMainWindow[0] as CommandBar;

                    QCommandBar = this.gActApp.Explorer.CommandBarCollection[QFirstCommandBar.Name];
                    if (btnBarOpps != null)
                        QCommandBar.ControlCollection.Remove(btnBarOpps);
                }

                // This block runs separately from the chain above, so a list view's delete button
                // is removed as well as its search button.
                if (strType == BarButtonID.ContactListView)
                {
                    CommandBar QCommandBar;
                    Object[] QMainWindow = (s.View.GetCommandBarCollection() as Object[]);
                    CommandBar QFirstCommandBar = QMainWindow[0] as CommandBar;

                    QCommandBar = this.gActApp.Explorer.CommandBarCollection[QFirstCommandBar.Name];
                    if (btnBar1 != null)
                        QCommandBar.ControlCollection.Remove(btnBar1);
                }
                else if (strType == BarButtonID.GroupListView)
                {
                    CommandBar QCommandBar;
                    Object[] QMainWindow = (s.View.GetCommandBarCollection() as Object[]);
                    CommandBar QFirstCommandBar = QMainWindow[0] as CommandBar;

                    QCommandBar = this.gActApp.Explorer.CommandBarCollection[QFirstCommandBar.Name];
                    if (btnBar2 != null)
                        QCommandBar.ControlCollection.Remove(btnBar2);
                }
                else if (strType == BarButtonID.OppListView)
                {
                    CommandBar QCommandBar;
                    Object[] QMainWindow = (s.View.GetCommandBarCollection() as Object[]);
                    CommandBar QFirstCommandBar = QMainWindow[0] as CommandBar;

                    QCommandBar = this.gActApp.Explorer.CommandBarCollection[QFirstCommandBar.Name];
                    if (btnBar3 != null)
                        QCommandBar.ControlCollection.Remove(btnBar3);
                }
            }
            else
                return;
        }
        #endregion

        #region CommandBarBtn

        //Contact
        void btnBarContacts_Click(object o, EventArgs s)
        {
            // The argument selects which record type is searched for records with no associated
            // contacts; the same call is used with "Group" and "Opportunity".
            DataReturn loRt = gSProc.DlcdSearchNonerelated("Company");
            List<Guid> loDlcdIDs = new List<Guid>();
            // The using block disposes the returned DataTable when the block ends. The IDs are
            // copied into loDlcdIDs first, so they stay usable after the table is disposed.
            using (System.Data.DataTable d = loRt.DataTable)
            {
                if (loRt.IsError)
                {
                    System.Windows.Forms.MessageBox.Show("Errormessage: " + loRt.ErrorMessage, AppInfo.AppName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                    return;
                }

                // An empty result shows the same "not found" message as an empty lookup below, and
                // the current list is left unchanged.
                if (loRt.DataTable.Rows.Count < 1)
                {
                    System.Windows.Forms.MessageBox.Show(AppInfo.NoOpportunitiesFound, AppInfo.AppName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
                    return;
                }

                foreach (System.Data.DataRow loRow in loRt.DataTable.Rows)
                {
                    // Column 0 of each row is cast straight to Guid, so the query must return a
                    // Guid record ID as its first column.
                    loDlcdIDs.Add((Guid)loRow[0]);
                }
            }

            // The IDs are turned back into framework records. If none resolve, the current list is
            // left unchanged.
            Act.Framework.Companies.CompanyList loList = this.gActApp.ActFramework.Companies.GetCompaniesByID(null, loDlcdIDs.ToArray()) as Act.Framework.Companies.CompanyList;
            if (loList != null && loList.Count > 0)
            {
                // The list has to be set as the current company list before ShowListView, because
                // the list view displays the current list.
                this.gActApp.ApplicationState.CurrentCompanyList = loList;
                this.gActApp.UICompanyManager.ShowListView();
            }
            else
            {
                System.Windows.Forms.MessageBox.Show(AppInfo.NoOpportunitiesFound, AppInfo.AppName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
                return;
            }
        }



        //Group

        void btnBarGroups_Click(object o, EventArgs s)
        {
            DataReturn loRt = gSProc.DlcdSearchNonerelated("Group");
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
                    System.Windows.Forms.MessageBox.Show(AppInfo.NoOpportunitiesFound, AppInfo.AppName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
                    return;
                }

                foreach (System.Data.DataRow loRow in loRt.DataTable.Rows)
                {
                    loDlcdIDs.Add((Guid)loRow[0]);
                }
            }

            Act.Framework.Groups.GroupList loList = this.gActApp.ActFramework.Groups.GetGroupsByID(null, loDlcdIDs.ToArray()) as Act.Framework.Groups.GroupList;
            if (loList != null && loList.Count > 0)
            {
                this.gActApp.ApplicationState.CurrentGroupList = loList;
                this.gActApp.UIGroupManager.ShowListView();
            }
            else
            {
                System.Windows.Forms.MessageBox.Show(AppInfo.NoOpportunitiesFound, AppInfo.AppName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
                return;
            }
        }

        //Opp
        void btnBarOpps_Click(object o, EventArgs s)
        {
            DataReturn loRt = gSProc.DlcdSearchNonerelated("Opportunity");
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
                    System.Windows.Forms.MessageBox.Show(AppInfo.NoOpportunitiesFound, AppInfo.AppName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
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
                // Opportunities need a lookup source as well as the list before they can become
                // the current list.
                Act.Framework.Opportunities.IOpportunitySource OppSource = this.gActApp.ActFramework.Lookups.LookupOpportunities(loList);
                this.gActApp.ApplicationState.SetCurrentOpportunityList(loList, OppSource);
                this.gActApp.UIOpportunityManager.ShowListView();
            }
            else
            {
                System.Windows.Forms.MessageBox.Show(AppInfo.NoOpportunitiesFound, AppInfo.AppName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
                return;
            }
        }



        /// <summary>
        /// Asks for confirmation, then deletes every company in the current list and reports how
        /// many deletes succeeded.
        /// </summary>
        void btnBar1_Click(object o, EventArgs s)
        {
            //Confirm Delete
            Int32 lnCount = 0, i;

            Act.Framework.Companies.CompanyList loCompanies;

            loCompanies = this.gActApp.ApplicationState.CurrentCompanyList;

            // The confirmation defaults to No (Button2), so pressing Enter on the prompt cancels
            // the delete; the list count is passed as the format argument.
            if (System.Windows.Forms.MessageBox.Show(String.Format(CryptoHelper.LoadEncryptedString(3654), loCompanies.Count), AppInfo.AppName, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxDefaultButton.Button2) != System.Windows.Forms.DialogResult.Yes)
            {
                return;
            }

            // Deletes from the last index down to 0 so that, if deleting shrinks the live list,
            // the indexes still to be visited are not shifted. With 5 companies the loop visits 4,
            // 3, 2, 1, 0.
            for (i = (loCompanies.Count - 1); i > -1; i--)
            {
                try
                {
                    this.gActApp.ActFramework.Companies.DeleteCompany(loCompanies[i]);
                    // The count only increases after DeleteCompany returns, so a record whose
                    // delete throws is skipped silently and is not counted; the reported total can
                    // be lower than the confirmed total.
                    lnCount += 1;
                }
                catch (Exception)
                {
                }
            }
            System.Windows.Forms.MessageBox.Show(String.Format(AppInfo.DeletedCounts, lnCount), AppInfo.AppName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
            // Replaces the current list with all companies after deleting, so the list view no
            // longer points at the records just removed.
            this.gActApp.UILookupManager.LookupAllCompanies();
        }


        void btnBar2_Click(object o, EventArgs s)
        {
            //Confirm Delete
            Int32 lnCount = 0, i;

            Act.Framework.Groups.GroupList loGroups;

            loGroups = this.gActApp.ApplicationState.CurrentGroupList;

            if (System.Windows.Forms.MessageBox.Show(String.Format(CryptoHelper.LoadEncryptedString(3978), loGroups.Count), AppInfo.AppName, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxDefaultButton.Button2) != System.Windows.Forms.DialogResult.Yes)
            {
                return;
            }

            // Same reverse walk as the company delete; with 3 groups it visits 2, 1, 0.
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
            System.Windows.Forms.MessageBox.Show(String.Format(AppInfo.DeletedCounts, lnCount), AppInfo.AppName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
            // Resets the current list to all groups after deleting.
            this.gActApp.UILookupManager.LookupAllGroups();
        }


        void btnBar3_Click(object o, EventArgs s)
        {
            //Confirm Delete
            int lnCount = 0, i;

            Act.Framework.Opportunities.OpportunityList loOpps;

            // Reads CurrentOpportunities, while the search button sets the list through
            // SetCurrentOpportunityList.
            loOpps = this.gActApp.ApplicationState.CurrentOpportunities;

            if (System.Windows.Forms.MessageBox.Show(String.Format(CryptoHelper.LoadEncryptedString(4278), loOpps.Count), AppInfo.AppName, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxDefaultButton.Button2) != System.Windows.Forms.DialogResult.Yes)
            {
                return;
            }

            // Same reverse walk as the company delete; a failing delete is swallowed and left out
            // of lnCount.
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
            System.Windows.Forms.MessageBox.Show(String.Format(AppInfo.DeletedCounts, lnCount), AppInfo.AppName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
            // Resets the current list to all opportunities after deleting.
            this.gActApp.UILookupManager.LookupAllOpportunities();
        }


        #endregion


        void gActApp_BeforeLogoff(object o, EventArgs s)
        {
            // Only the contacts search button is removed at logoff.
            this.gActApp.Explorer.CommandBarCollection[CryptoHelper.LoadEncryptedString(2898)].ControlCollection[CryptoHelper.LoadEncryptedString(2932)].RemoveSubItem(btnBarContacts);
        }
    }
}
