/*
 * Lets a user give each calendar user a colour, then applies those rules to the activities in a
 * chosen date range. The constructor fills the user list and an empty rule table. "Get Tasks"
 * loads the activity list and unlocks the rule panel. Each added rule puts a user name and an ARGB
 * colour into oDataTable. Apply sets the banner colour of each uncleared activity from the user it
 * is scheduled for. Update Organizer goes the other way: it matches an activity's banner colour to
 * a rule row and sets the organizer to that row's user. Both actions need "Get Tasks" to have run
 * first, because they iterate oActivityList.
 */
using Act.Framework;
using Act.Framework.Activities;
using Act.Framework.CalendarDelegates;
using Act.Framework.Users;
using Act.UI;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

namespace ColourCoordinator
{
    public class FormMain : Form
    {
        private ActPlugin oActPlugin;
        private ActApplication oApp;
        private ActFramework oActFramework;
        /// <summary>
        /// Set only by the date-range button; the two apply handlers iterate whatever list it last
        /// returned.
        /// </summary>
        private ActivityList oActivityList;
        private List<string> oUserNames;
        /// <summary>
        /// Maps display name to user, keeping the first user met for each name; updateOrganizer
        /// resolves rule rows to users through it.
        /// </summary>
        private Dictionary<string, Act.Framework.Users.User> oUserLookUp;
        private DataTable oDataTable;
        /// <summary>
        /// Rebuilt from the rule table at the start of each apply action, keyed by user name with
        /// the ARGB value as int.
        /// </summary>
        private Dictionary<string, int> oUserColours;
        /// <summary>
        /// Reset to zero by each apply action and raised once per activity changed; it picks which
        /// result message is shown.
        /// </summary>
        private int UpdatedCount;

        public FormMain(ActPlugin actPlugin)
        {
            // Must run first, because every control used below is created here.
            this.InitializeComponent();
            this.oApp = actPlugin.Application;
            this.oActPlugin = actPlugin;
            this.oActFramework = actPlugin.Framework;
            // The range starts at midnight on 1 January of the current year and ends at the last
            // second of today, which is tomorrow's midnight minus one second.
            this.dtpDateFrom.Value = new DateTime(DateTime.Today.Year, 1, 1);
            this.dtpDateTo.Value = DateTime.Today.AddDays(1).AddSeconds(-1);
            fillCboUsers();
            setupDataTable();
        }

        /// <summary>
        /// Returns the helper's result for the numeric id, cast to string; id-based labels,
        /// messages and the third column name all come through here.
        /// </summary>
        private static string GetLocalizedString(int id)
        {
            return (string)Q5i75LOUktdvwJ8tFm.CryptoHelper.DecryptText(id);
        }

        private void fillCboUsers()
        {
            oUserNames = new List<string>();
            oUserLookUp = new Dictionary<string, Act.Framework.Users.User>();
            foreach (Act.Framework.Users.User user in this.oActFramework.Users.Users)
            {
                // Users sharing a display name collapse to the first one, so the combo never lists
                // a name twice.
                if (oUserLookUp.ContainsKey(user.DisplayName))
                    continue;
                oUserNames.Add(user.DisplayName);
                oUserLookUp.Add(user.DisplayName, user);
            }
            // Setting index 0 needs at least one user; with an empty list the assignment throws.
            oUserNames.Sort();
            this.cboUsers.Items.AddRange(oUserNames.ToArray());
            this.cboUsers.SelectedIndex = 0;
        }

        private void setupDataTable()
        {
            this.oDataTable = new DataTable();
            // "colname" holds the user's display name and "count" holds the colour as ARGB integer
            // text; columns are added untyped, so both store strings.
            this.oDataTable.Columns.Add("colname");
            this.oDataTable.Columns.Add("count");
            // The third column gets the colour name shown in txtColourName; btnAddClick must use
            // the same id to address it.
            this.oDataTable.Columns.Add(GetLocalizedString(760));
            this.oDataTable.AcceptChanges();
            this.oDataGridConfig.DataSource = this.oDataTable;
        }

        private void btnCancelOperation_Click(object sender, System.EventArgs e)
        {
            this.DialogResult = System.Windows.Forms.DialogResult.Cancel;
        }

        private void btnApplyDateRange_Click(object sender, System.EventArgs e)
        {
            this.btnApplyDateRange.Enabled = false;
            // Lets the disabled button repaint before the activity query, which may take a while.
            System.Windows.Forms.Application.DoEvents();
            this.oActivityList = this.oActFramework.Activities.GetActivityList(null, null, null, this.dtpDateFrom.Value, this.dtpDateTo.Value);
            // The rule panel is enabled, and the count shown, only when something was found. An
            // empty result shows 0 and disables the panel.
            if (this.oActivityList != null && this.oActivityList.Count > 0)
            {
                this.lblNoOfActivities.Text = this.oActivityList.Count.ToString();
                this.pnlViewArea.Enabled = true;
            }
            else
            {
                this.lblNoOfActivities.Text = "0";
                this.pnlViewArea.Enabled = false;
            }
            this.btnApplyDateRange.Enabled = true;
        }

        private void btnApply_Click(object sender, EventArgs e)
        {
            // Only the first row per name is kept, though btnAddClick removes a user from the
            // combo once used, so the UI adds each name once.
            this.oUserColours = new Dictionary<string, int>();
            foreach (DataRow dataRow in this.oDataTable.Rows)
            {
                string userName = (string)dataRow["colname"];
                int colour = Parser.GetIntValue(dataRow["count"]);
                if (!this.oUserColours.ContainsKey(userName))
                    this.oUserColours.Add(userName, colour);
            }
            this.UpdatedCount = 0;
            foreach (Activity activity in this.oActivityList)
            {
                // Cleared activities are left unchanged.
                if (!activity.IsCleared)
                    this.updateBannerColour(activity);
            }
            // No change, one change and several changes each get their own message; only the
            // plural one shows the count.
            if (this.UpdatedCount == 0)
                System.Windows.Forms.MessageBox.Show(GetLocalizedString(784), Localization.ResourceStrings.Strings, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            else if (this.UpdatedCount == 1)
                System.Windows.Forms.MessageBox.Show(GetLocalizedString(852), Localization.ResourceStrings.Strings, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            else
                System.Windows.Forms.MessageBox.Show(string.Format("Update complete! {0} items changed.", this.UpdatedCount), Localization.ResourceStrings.Strings, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
        }

        /// <summary>
        /// Matches the activity's ScheduledFor text exactly against rule user names. A stored
        /// -65536 becomes 0xFFFF0000, opaque red. The counter rises before Update is called.
        /// </summary>
        private void updateBannerColour(Activity activity)
        {
            string scheduledFor = activity.ScheduledFor;
            if (this.oUserColours.ContainsKey(scheduledFor))
            {
                ++this.UpdatedCount;
                activity.BannerColor = Color.FromArgb(this.oUserColours[scheduledFor]);
                activity.Update();
            }
        }

        private void btnUpdateOrganizer_Click(object sender, EventArgs e)
        {
            // The map is rebuilt here as in btnApply_Click, but updateOrganizer reads the rule
            // rows directly.
            this.oUserColours = new Dictionary<string, int>();
            foreach (DataRow dataRow in this.oDataTable.Rows)
            {
                string userName = (string)dataRow["colname"];
                int colour = Parser.GetIntValue(dataRow["count"]);
                if (!this.oUserColours.ContainsKey(userName))
                    this.oUserColours.Add(userName, colour);
            }
            this.UpdatedCount = 0;
            foreach (Activity activity in this.oActivityList)
            {
                if (!activity.IsCleared)
                    this.updateOrganizer(activity);
            }
            if (this.UpdatedCount == 0)
                System.Windows.Forms.MessageBox.Show(GetLocalizedString(984), Localization.ResourceStrings.Strings, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            else if (this.UpdatedCount == 1)
                System.Windows.Forms.MessageBox.Show(GetLocalizedString(1060), Localization.ResourceStrings.Strings, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            else
                System.Windows.Forms.MessageBox.Show(string.Format(GetLocalizedString(1130), this.UpdatedCount), Localization.ResourceStrings.Strings, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
        }

        /// <summary>
        /// Scans rule rows in order and uses the first whose ARGB equals the banner's. If two users
        /// share a colour, the earlier row wins. Alpha is part of the comparison, so the colours
        /// must match exactly.
        /// </summary>
        private void updateOrganizer(Activity activity)
        {
            try
            {
                int lastIndex = this.oDataTable.Rows.Count - 1;
                for (int index = 0; index <= lastIndex; ++index)
                {
                    if (Parser.GetIntValue(this.oDataTable.Rows[index][1]) != activity.BannerColor.ToArgb())
                        continue;
                    string userName = this.oDataTable.Rows[index][0].ToString();
                    Act.Framework.Users.User user = this.oUserLookUp[userName];
                    // The organizer is the delegate grantor found by the matched user's ID.
                    CalendarDelegateGrantor grantor = this.oActFramework.CalendarDelegates.GetCalendarDelegateGrantorByAccessorId(user.ID);
                    activity.Organizer = grantor;
                    activity.Update();
                    ++this.UpdatedCount;
                    return;
                }
            }
            catch (Exception)
            {
            }
        }

        private void btnControlColourChange(object sender, EventArgs e)
        {
            ColorDialog colorDialog = new ColorDialog();
            if (colorDialog.ShowDialog() == DialogResult.OK)
            {
                // Setting this text raises txtBoxChange, which enables the Add button.
                this.txtControlColour.Text = colorDialog.Color.ToArgb().ToString();
                Color color = colorDialog.Color;
                // Named colours show their name. Any other colour gets the fixed text from
                // GetLocalizedString(1208).
                if (color.IsNamedColor)
                    this.txtColourName.Text = color.Name;
                else
                    this.txtColourName.Text = GetLocalizedString(1208);
            }
            colorDialog.Dispose();
        }

        private void btnAddClick(object sender, EventArgs e)
        {
            if (string.IsNullOrEmpty(this.cboUsers.Text))
            {
                System.Windows.Forms.MessageBox.Show("Please select a user.", Localization.ResourceStrings.Strings, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
            else if (string.IsNullOrEmpty(this.txtControlColour.Text))
            {
                System.Windows.Forms.MessageBox.Show("Please select a colour before attempting to add.", Localization.ResourceStrings.Strings, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
            else
            {
                this.btnApply.Enabled = true;
                this.btnUpdateOrganizer.Enabled = true;
                // A rule is a user name plus the colour's ARGB text and name. Adding one enables
                // both apply buttons.
                DataRow row = this.oDataTable.NewRow();
                row["colname"] = this.cboUsers.Text;
                row["count"] = this.txtControlColour.Text;
                row[GetLocalizedString(760)] = this.txtColourName.Text;
                this.oDataTable.Rows.Add(row);
                // Removing the chosen user means each user can get only one rule.
                this.cboUsers.Items.RemoveAt(this.cboUsers.SelectedIndex);
                // Clearing the text also fires txtBoxChange, which disables Add until a new colour
                // is picked.
                this.txtControlColour.Text = "";
                this.btnAdd.Enabled = false;
                if (this.cboUsers.Items.Count >= 1)
                {
                    this.cboUsers.SelectedIndex = 0;
                }
                else
                {
                    // Once every user has a rule, the user, colour and Add controls are all
                    // locked.
                    this.cboUsers.Enabled = false;
                    this.btnAdd.Enabled = false;
                    this.btnControlColour.Enabled = false;
                }
                this.oDataGridConfig.Refresh();
                // The autosize modes are set after each add; the first two columns fit their cells
                // and the colour-name column takes the remaining width.
                this.oDataGridConfig.Columns[0].AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;
                this.oDataGridConfig.Columns[1].AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;
                this.oDataGridConfig.Columns[2].AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            }
        }

        private void txtBoxChange(object sender, EventArgs e)
        {
            // Add stays disabled until the colour box holds text.
            this.btnAdd.Enabled = this.txtControlColour.Text.Length > 0;
        }

        private void btnHelpClick(object sender, EventArgs e)
        {
            FormHelpUpdateColors helpUpdateColors = new FormHelpUpdateColors();
            // Shown modally, then disposed once it closes.
            helpUpdateColors.ShowDialog();
            helpUpdateColors.Dispose();
        }

        private void btnHelpFilterClick(object sender, EventArgs e)
        {
            FormHelpUpdateSchedFor updateSchedFor = new FormHelpUpdateSchedFor();
            updateSchedFor.ShowDialog();
            updateSchedFor.Dispose();
        }

        protected override void Dispose(bool disposing)
        {
            // Only managed components are released, and only when called from Dispose rather than
            // a finalizer.
            if (disposing && this.components != null)
                this.components.Dispose();
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the layout. The rule panel, Apply and Update Organizer all start disabled, and
        /// txtColourName starts hidden.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager componentResourceManager = new ComponentResourceManager(typeof(FormMain));
            this.pnlHeader = new System.Windows.Forms.Panel();
            this.pnlInputArea = new System.Windows.Forms.Panel();
            this.btnApply = new System.Windows.Forms.Button();
            this.btnCancelOperation = new System.Windows.Forms.Button();
            this.dtpDateFrom = new System.Windows.Forms.DateTimePicker();
            this.dtpDateTo = new System.Windows.Forms.DateTimePicker();
            this.labelFromDate = new System.Windows.Forms.Label();
            this.labelToDate = new System.Windows.Forms.Label();
            this.btnApplyDateRange = new System.Windows.Forms.Button();
            this.labelNoOfActivities = new System.Windows.Forms.Label();
            this.lblNoOfActivities = new System.Windows.Forms.Label();
            this.labelUsers = new System.Windows.Forms.Label();
            this.cboUsers = new System.Windows.Forms.ComboBox();
            this.lblInstructions = new System.Windows.Forms.Label();
            this.lblViewInstructions = new System.Windows.Forms.Label();
            this.lblResultColour = new System.Windows.Forms.Label();
            this.txtControlColour = new System.Windows.Forms.TextBox();
            this.btnControlColour = new System.Windows.Forms.Button();
            this.btnAdd = new System.Windows.Forms.Button();
            this.oDataGridConfig = new System.Windows.Forms.DataGridView();
            this.lblRules = new System.Windows.Forms.Label();
            this.pnlViewArea = new System.Windows.Forms.Panel();
            this.pbIcon = new System.Windows.Forms.PictureBox();
            this.lblHeader = new System.Windows.Forms.Label();
            this.btnUpdateOrganizer = new System.Windows.Forms.Button();
            this.btnHelp = new System.Windows.Forms.Button();
            this.btnHelpFilter = new System.Windows.Forms.Button();
            this.txtColourName = new System.Windows.Forms.TextBox();
            this.pnlHeader.SuspendLayout();
            this.pnlInputArea.SuspendLayout();
            ((ISupportInitialize)this.oDataGridConfig).BeginInit();
            this.pnlViewArea.SuspendLayout();
            ((ISupportInitialize)this.pbIcon).BeginInit();
            this.SuspendLayout();
            // 
            // pnlHeader
            // 
            this.pnlHeader.BackColor = System.Drawing.Color.White;
            this.pnlHeader.Controls.Add(this.lblHeader);
            this.pnlHeader.Controls.Add(this.pbIcon);
            this.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlHeader.Location = new System.Drawing.Point(0, 0);
            this.pnlHeader.Name = GetLocalizedString(1354);
            this.pnlHeader.Size = new System.Drawing.Size(548, 47);
            this.pnlHeader.TabIndex = 0;
            // 
            // pnlInputArea
            // 
            this.pnlInputArea.BackColor = System.Drawing.SystemColors.Control;
            this.pnlInputArea.Controls.Add(this.btnHelpFilter);
            this.pnlInputArea.Controls.Add(this.btnHelp);
            this.pnlInputArea.Controls.Add(this.btnUpdateOrganizer);
            this.pnlInputArea.Controls.Add(this.btnApply);
            this.pnlInputArea.Controls.Add(this.btnCancelOperation);
            this.pnlInputArea.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.pnlInputArea.Location = new System.Drawing.Point(0, 526);
            this.pnlInputArea.Name = "pnlInputArea";
            this.pnlInputArea.Size = new System.Drawing.Size(548, 67);
            this.pnlInputArea.TabIndex = 1;
            // 
            // btnApply
            // 
            this.btnApply.Anchor = ((AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right));
            this.btnApply.Enabled = false;
            this.btnApply.Location = new System.Drawing.Point(12, 6);
            this.btnApply.Name = "btnApply";
            this.btnApply.Size = new System.Drawing.Size(174, 23);
            this.btnApply.TabIndex = 1;
            this.btnApply.Text = "Apply";
            this.btnApply.UseVisualStyleBackColor = true;
            this.btnApply.Click += new System.EventHandler(this.btnApply_Click);
            // 
            // btnCancelOperation
            // 
            this.btnCancelOperation.Anchor = ((AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right));
            this.btnCancelOperation.Location = new System.Drawing.Point(461, 36);
            this.btnCancelOperation.Name = "btnCancelOperation";
            this.btnCancelOperation.Size = new System.Drawing.Size(75, 23);
            this.btnCancelOperation.TabIndex = 0;
            this.btnCancelOperation.Text = "Back";
            this.btnCancelOperation.UseVisualStyleBackColor = true;
            this.btnCancelOperation.Click += new System.EventHandler(this.btnCancelOperation_Click);
            // 
            // dtpDateFrom
            // 
            this.dtpDateFrom.CustomFormat = "dd/MM/yyyy HH:mm";
            this.dtpDateFrom.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.dtpDateFrom.Location = new System.Drawing.Point(159, 88);
            this.dtpDateFrom.Name = "dtpDateFrom";
            this.dtpDateFrom.Size = new System.Drawing.Size(107, 20);
            this.dtpDateFrom.TabIndex = 2;
            // 
            // dtpDateTo
            // 
            this.dtpDateTo.CustomFormat = "dd/MM/yyyy HH:mm";
            this.dtpDateTo.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.dtpDateTo.Location = new System.Drawing.Point(159, 114);
            this.dtpDateTo.Name = "dtpDateTo";
            this.dtpDateTo.Size = new System.Drawing.Size(107, 20);
            this.dtpDateTo.TabIndex = 3;
            // 
            // labelFromDate
            // 
            this.labelFromDate.AutoSize = true;
            this.labelFromDate.Location = new System.Drawing.Point(69, 91);
            this.labelFromDate.Name = "labelFromDate";
            this.labelFromDate.Size = new System.Drawing.Size(58, 13);
            this.labelFromDate.TabIndex = 4;
            this.labelFromDate.Text = "From Date";
            // 
            // labelToDate
            // 
            this.labelToDate.AutoSize = true;
            this.labelToDate.Location = new System.Drawing.Point(69, 117);
            this.labelToDate.Name = "labelToDate";
            this.labelToDate.Size = new System.Drawing.Size(55, 13);
            this.labelToDate.TabIndex = 5;
            this.labelToDate.Text = "To Date";
            // 
            // btnApplyDateRange
            // 
            this.btnApplyDateRange.Location = new System.Drawing.Point(159, 140);
            this.btnApplyDateRange.Name = "btnApplyDateRange";
            this.btnApplyDateRange.Size = new System.Drawing.Size(107, 23);
            this.btnApplyDateRange.TabIndex = 6;
            this.btnApplyDateRange.Text = "Get Tasks";
            this.btnApplyDateRange.UseVisualStyleBackColor = true;
            this.btnApplyDateRange.Click += new System.EventHandler(this.btnApplyDateRange_Click);
            // 
            // labelNoOfActivities
            // 
            this.labelNoOfActivities.AutoSize = true;
            this.labelNoOfActivities.Location = new System.Drawing.Point(69, 170);
            this.labelNoOfActivities.Name = "labelNoOfActivities";
            this.labelNoOfActivities.Size = new System.Drawing.Size(83, 13);
            this.labelNoOfActivities.TabIndex = 7;
            this.labelNoOfActivities.Text = "Number of Activities Found";
            // 
            // lblNoOfActivities
            // 
            this.lblNoOfActivities.AutoSize = true;
            this.lblNoOfActivities.Location = new System.Drawing.Point(158, 170);
            this.lblNoOfActivities.Name = "lblNoOfActivities";
            this.lblNoOfActivities.Size = new System.Drawing.Size(103, 13);
            this.lblNoOfActivities.TabIndex = 8;
            this.lblNoOfActivities.Text = GetLocalizedString(1764);
            // 
            // labelUsers
            // 
            this.labelUsers.AutoSize = true;
            this.labelUsers.Location = new System.Drawing.Point(69, 39);
            this.labelUsers.Name = "labelUsers";
            this.labelUsers.Size = new System.Drawing.Size(37, 13);
            this.labelUsers.TabIndex = 9;
            this.labelUsers.Text = "Select User";
            // 
            // cboUsers
            // 
            this.cboUsers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboUsers.FormattingEnabled = true;
            this.cboUsers.Location = new System.Drawing.Point(159, 36);
            this.cboUsers.Name = "cboUsers";
            this.cboUsers.Size = new System.Drawing.Size(197, 21);
            this.cboUsers.TabIndex = 10;
            // 
            // lblInstructions
            // 
            this.lblInstructions.AutoSize = true;
            this.lblInstructions.Location = new System.Drawing.Point(34, 59);
            this.lblInstructions.Name = GetLocalizedString(1866);
            this.lblInstructions.Size = new System.Drawing.Size(231, 13);
            this.lblInstructions.TabIndex = 11;
            this.lblInstructions.Text = GetLocalizedString(1882);
            // 
            // lblViewInstructions
            // 
            this.lblViewInstructions.AutoSize = true;
            this.lblViewInstructions.Location = new System.Drawing.Point(34, 9);
            this.lblViewInstructions.Name = GetLocalizedString(1984);
            this.lblViewInstructions.Size = new System.Drawing.Size(252, 13);
            this.lblViewInstructions.TabIndex = 12;
            this.lblViewInstructions.Text = GetLocalizedString(2000);
            // 
            // lblResultColour
            // 
            this.lblResultColour.AutoSize = true;
            this.lblResultColour.Location = new System.Drawing.Point(69, 74);
            this.lblResultColour.Name = "lblResultColour";
            this.lblResultColour.Size = new System.Drawing.Size(62, 13);
            this.lblResultColour.TabIndex = 13;
            this.lblResultColour.Text = "Result Rule";
            // 
            // txtControlColour
            // 
            this.txtControlColour.Location = new System.Drawing.Point(159, 71);
            this.txtControlColour.Name = "txtControlColour";
            this.txtControlColour.ReadOnly = true;
            this.txtControlColour.Size = new System.Drawing.Size(100, 20);
            this.txtControlColour.TabIndex = 14;
            this.txtControlColour.TextChanged += new System.EventHandler(this.txtBoxChange);
            // 
            // btnControlColour
            // 
            this.btnControlColour.BackColor = System.Drawing.Color.White;
            this.btnControlColour.Image = ColourCoordinator.Properties.Resources.ColourPickerImage();
            this.btnControlColour.Location = new System.Drawing.Point(262, 64);
            this.btnControlColour.Name = "btnControlColour";
            this.btnControlColour.Size = new System.Drawing.Size(34, 34);
            this.btnControlColour.TabIndex = 15;
            this.btnControlColour.UseVisualStyleBackColor = false;
            this.btnControlColour.Click += new System.EventHandler(this.btnControlColourChange);
            // 
            // btnAdd
            // 
            this.btnAdd.Location = new System.Drawing.Point(159, 104);
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.Size = new System.Drawing.Size(107, 23);
            this.btnAdd.TabIndex = 16;
            this.btnAdd.Text = "Add Rule";
            this.btnAdd.UseVisualStyleBackColor = true;
            this.btnAdd.Click += new System.EventHandler(this.btnAddClick);
            // 
            // oDataGridConfig
            // 
            this.oDataGridConfig.BackgroundColor = System.Drawing.Color.White;
            this.oDataGridConfig.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.oDataGridConfig.GridColor = System.Drawing.Color.White;
            this.oDataGridConfig.Location = new System.Drawing.Point(37, 167);
            this.oDataGridConfig.Name = "oDataGridConfig";
            this.oDataGridConfig.ReadOnly = true;
            this.oDataGridConfig.Size = new System.Drawing.Size(477, 150);
            this.oDataGridConfig.TabIndex = 17;
            // 
            // lblRules
            // 
            this.lblRules.AutoSize = true;
            this.lblRules.Location = new System.Drawing.Point(34, 151);
            this.lblRules.Name = GetLocalizedString(2324);
            this.lblRules.Size = new System.Drawing.Size(124, 13);
            this.lblRules.TabIndex = 18;
            this.lblRules.Text = GetLocalizedString(2340);
            // 
            // pnlViewArea
            // 
            this.pnlViewArea.Controls.Add(this.txtColourName);
            this.pnlViewArea.Controls.Add(this.oDataGridConfig);
            this.pnlViewArea.Controls.Add(this.lblRules);
            this.pnlViewArea.Controls.Add(this.btnAdd);
            this.pnlViewArea.Controls.Add(this.labelUsers);
            this.pnlViewArea.Controls.Add(this.btnControlColour);
            this.pnlViewArea.Controls.Add(this.cboUsers);
            this.pnlViewArea.Controls.Add(this.txtControlColour);
            this.pnlViewArea.Controls.Add(this.lblViewInstructions);
            this.pnlViewArea.Controls.Add(this.lblResultColour);
            this.pnlViewArea.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.pnlViewArea.Enabled = false;
            this.pnlViewArea.Location = new System.Drawing.Point(0, 198);
            this.pnlViewArea.Name = "pnlViewArea";
            this.pnlViewArea.Size = new System.Drawing.Size(548, 328);
            this.pnlViewArea.TabIndex = 19;
            // 
            // pbIcon
            // 
            this.pbIcon.Image = ColourCoordinator.Properties.Resources.HeaderImage();
            this.pbIcon.Location = new System.Drawing.Point(149, 4);
            this.pbIcon.Name = "pbIcon";
            this.pbIcon.Size = new System.Drawing.Size(35, 40);
            this.pbIcon.TabIndex = 0;
            this.pbIcon.TabStop = false;
            // 
            // lblHeader
            // 
            this.lblHeader.AutoSize = true;
            this.lblHeader.Font = new System.Drawing.Font(GetLocalizedString(418), 15.75f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (byte)0);
            this.lblHeader.Location = new System.Drawing.Point(190, 10);
            this.lblHeader.Name = "lblHeader";
            this.lblHeader.Size = new System.Drawing.Size(175, 26);
            this.lblHeader.TabIndex = 1;
            this.lblHeader.Text = "Colour Coordinator";
            // 
            // btnUpdateOrganizer
            // 
            this.btnUpdateOrganizer.Anchor = ((AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right));
            this.btnUpdateOrganizer.Enabled = false;
            this.btnUpdateOrganizer.Location = new System.Drawing.Point(12, 36);
            this.btnUpdateOrganizer.Name = GetLocalizedString(2466);
            this.btnUpdateOrganizer.Size = new System.Drawing.Size(174, 23);
            this.btnUpdateOrganizer.TabIndex = 2;
            this.btnUpdateOrganizer.Text = GetLocalizedString(2532);
            this.btnUpdateOrganizer.UseVisualStyleBackColor = true;
            this.btnUpdateOrganizer.Click += new System.EventHandler(this.btnUpdateOrganizer_Click);
            // 
            // btnHelp
            // 
            this.btnHelp.Anchor = ((AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right));
            this.btnHelp.Location = new System.Drawing.Point(187, 6);
            this.btnHelp.Name = "btnHelp";
            this.btnHelp.Size = new System.Drawing.Size(27, 23);
            this.btnHelp.TabIndex = 3;
            this.btnHelp.Text = "?";
            this.btnHelp.UseVisualStyleBackColor = true;
            this.btnHelp.Click += new System.EventHandler(this.btnHelpClick);
            // 
            // btnHelpFilter
            // 
            this.btnHelpFilter.Anchor = ((AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right));
            this.btnHelpFilter.Location = new System.Drawing.Point(187, 36);
            this.btnHelpFilter.Name = "btnHelpFilter";
            this.btnHelpFilter.Size = new System.Drawing.Size(27, 23);
            this.btnHelpFilter.TabIndex = 4;
            this.btnHelpFilter.Text = "?";
            this.btnHelpFilter.UseVisualStyleBackColor = true;
            this.btnHelpFilter.Click += new System.EventHandler(this.btnHelpFilterClick);
            // 
            // txtColourName
            // 
            this.txtColourName.Location = new System.Drawing.Point(302, 72);
            this.txtColourName.Name = GetLocalizedString(2726);
            this.txtColourName.ReadOnly = true;
            this.txtColourName.Size = new System.Drawing.Size(100, 20);
            this.txtColourName.TabIndex = 19;
            this.txtColourName.Visible = false;
            // 
            // FormMain
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(548, 593);
            this.Controls.Add(this.pnlViewArea);
            this.Controls.Add(this.lblInstructions);
            this.Controls.Add(this.lblNoOfActivities);
            this.Controls.Add(this.labelNoOfActivities);
            this.Controls.Add(this.btnApplyDateRange);
            this.Controls.Add(this.labelToDate);
            this.Controls.Add(this.labelFromDate);
            this.Controls.Add(this.dtpDateTo);
            this.Controls.Add(this.dtpDateFrom);
            this.Controls.Add(this.pnlInputArea);
            this.Controls.Add(this.pnlHeader);
            this.Icon = ((System.Drawing.Icon)(componentResourceManager.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.Name = "FormMain";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Colour Coordinator";
            this.pnlHeader.ResumeLayout(false);
            this.pnlHeader.PerformLayout();
            this.pnlInputArea.ResumeLayout(false);
            ((ISupportInitialize)this.oDataGridConfig).EndInit();
            this.pnlViewArea.ResumeLayout(false);
            this.pnlViewArea.PerformLayout();
            ((ISupportInitialize)this.pbIcon).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private IContainer components;
        private System.Windows.Forms.Panel pnlHeader;
        private System.Windows.Forms.Panel pnlInputArea;
        private System.Windows.Forms.Button btnCancelOperation;
        private System.Windows.Forms.DateTimePicker dtpDateFrom;
        private System.Windows.Forms.DateTimePicker dtpDateTo;
        private System.Windows.Forms.Label labelFromDate;
        private System.Windows.Forms.Label labelToDate;
        private System.Windows.Forms.Button btnApplyDateRange;
        private System.Windows.Forms.Label labelNoOfActivities;
        private System.Windows.Forms.Label lblNoOfActivities;
        private System.Windows.Forms.Label labelUsers;
        private System.Windows.Forms.ComboBox cboUsers;
        private System.Windows.Forms.Label lblInstructions;
        private System.Windows.Forms.Label lblViewInstructions;
        private System.Windows.Forms.Label lblResultColour;
        /// <summary>
        /// Read-only, so it changes only through the colour dialog or btnAddClick's reset.
        /// </summary>
        private System.Windows.Forms.TextBox txtControlColour;
        private System.Windows.Forms.Button btnControlColour;
        private System.Windows.Forms.Button btnAdd;
        private System.Windows.Forms.DataGridView oDataGridConfig;
        private System.Windows.Forms.Label lblRules;
        private System.Windows.Forms.Button btnApply;
        /// <summary>
        /// Enabled only while the last date-range query returned activities.
        /// </summary>
        private System.Windows.Forms.Panel pnlViewArea;
        private System.Windows.Forms.Label lblHeader;
        private System.Windows.Forms.PictureBox pbIcon;
        private System.Windows.Forms.Button btnUpdateOrganizer;
        private System.Windows.Forms.Button btnHelpFilter;
        private System.Windows.Forms.Button btnHelp;
        /// <summary>
        /// Hidden, but its text is still copied into each new rule row.
        /// </summary>
        private System.Windows.Forms.TextBox txtColourName;
    }
}
