using System;
using System.Windows.Forms;

namespace Append2Field
{
	/// <summary>
	/// The dialog that the Append2Field command opens. Nothing in the add-in says what it edits, so
	/// it holds only what its caller uses: it opens modally and closes.
	/// </summary>
	public class AppendFieldForm : Form
	{
		private Button btnClose;

		public AppendFieldForm()
		{
			this.btnClose = new Button();
			this.btnClose.Text = "Close";
			this.btnClose.DialogResult = DialogResult.Cancel;
			this.btnClose.Location = new System.Drawing.Point(100, 60);
			this.Controls.Add(this.btnClose);
			this.CancelButton = this.btnClose;
			this.Text = "Append2Field";
			this.ClientSize = new System.Drawing.Size(280, 100);
			this.FormBorderStyle = FormBorderStyle.FixedDialog;
			this.StartPosition = FormStartPosition.CenterParent;
		}
	}
}
