using System.Windows.Forms;

namespace ColourCoordinator
{
    /// <summary>
    /// Help for FormMain's Update Organizer button: what it does, and a button to close.
    /// </summary>
    public class FormHelpUpdateSchedFor : Form
    {
        public FormHelpUpdateSchedFor()
        {
            this.InitializeComponent();
        }

        private void InitializeComponent()
        {
            this.lblHelp = new System.Windows.Forms.Label();
            this.btnClose = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // lblHelp
            // 
            this.lblHelp.Location = new System.Drawing.Point(12, 12);
            this.lblHelp.Name = "lblHelp";
            this.lblHelp.Size = new System.Drawing.Size(320, 60);
            this.lblHelp.Text = "Update Organizer sets the organizer of each activity found that is not cleared and whose banner colour matches a rule: the organizer becomes that rule's user.";
            // 
            // btnClose
            // 
            this.btnClose.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnClose.Location = new System.Drawing.Point(257, 80);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(75, 23);
            this.btnClose.Text = "Close";
            // 
            // FormHelpUpdateSchedFor
            // 
            this.AcceptButton = this.btnClose;
            this.ClientSize = new System.Drawing.Size(344, 115);
            this.Controls.Add(this.lblHelp);
            this.Controls.Add(this.btnClose);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormHelpUpdateSchedFor";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Update Organizer";
            this.ResumeLayout(false);
        }

        private System.Windows.Forms.Label lblHelp;
        private System.Windows.Forms.Button btnClose;
    }
}
