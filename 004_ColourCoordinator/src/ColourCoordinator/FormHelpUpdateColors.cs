using System.Windows.Forms;

namespace ColourCoordinator
{
    /// <summary>
    /// Help for FormMain's Apply button: what it does, and a button to close. The help of the
    /// other button shows its own title and text the same way.
    /// </summary>
    public class FormHelpUpdateColors : Form
    {
        public FormHelpUpdateColors()
            : this("Apply", "Apply recolours each activity found that is not cleared and is scheduled for a user with a rule: its banner takes that rule's colour.")
        {
        }

        protected FormHelpUpdateColors(string title, string help)
        {
            this.InitializeComponent();
            this.Name = this.GetType().Name;
            this.Text = title;
            this.lblHelp.Text = help;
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
            // 
            // btnClose
            // 
            this.btnClose.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnClose.Location = new System.Drawing.Point(257, 80);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(75, 23);
            this.btnClose.Text = "Close";
            // 
            // form
            // 
            this.AcceptButton = this.btnClose;
            this.ClientSize = new System.Drawing.Size(344, 115);
            this.Controls.Add(this.lblHelp);
            this.Controls.Add(this.btnClose);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.ResumeLayout(false);
        }

        private System.Windows.Forms.Label lblHelp;
        private System.Windows.Forms.Button btnClose;
    }
}
