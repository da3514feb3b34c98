using System;
using System.Drawing;

using System.Windows.Forms;

using KWKReg;

using Act.UI;
using Act.UI.Core;

namespace Append2Field
{
	public class ActPlugin : IPlugin
	{
		private ActApplication actApp = null;

		public void OnLoad(ActApplication actApp)
		{
			this.actApp = actApp;	
			actApp.AfterLogon += new EventHandler(this.OnAfterLogon);
			actApp.BeforeLogoff += new EventHandler(this.OnBeforeLogoff);
		}

		private void OnAfterLogon(object sender, EventArgs e)
		{
			try
			{
				// The button is added only once the licence check reports completion; otherwise
				// logon goes on with no button.
				if (!KWKReg.QLicenseManager.GetInstance.IsCompleted)
					return;

				this.AddCommandBarControl("Tools/Append2Field", "Append2Field", null, false, new CommandHandler(this.OnExecute));
			}
			catch (Exception ex)
			{
				// Any failure while adding the button is shown to the user and does not stop
				// logon.
				MessageBox.Show(ex.ToString());
			}
		}

		private void OnExecute(string sKey)
		{
			AppendFieldForm form = new AppendFieldForm();

			form.ShowDialog();
		}

		private void OnBeforeLogoff(object sender, EventArgs e)
		{
		}

		private void AddCommandBarControl(string strKey, string strName, Icon icon, bool bSeparator, CommandHandler method)
		{
			try
			{
				// remove the control if it already exists
				if ( FindBarControl(strKey) )
					this.RemoveControl(strKey);

				string parentKey = this.ParseControlKey(strKey);
				
				CommandBarControl parent = this.actApp.Explorer.CommandBarCollection["BarTop"].ControlCollection[parentKey];

				CommandBarButton button = new CommandBarButton(strName, strName, null, strKey, null, null);
				button.DisplayStyle = CommandBarControl.ItemDisplayStyle.hIconOnlyAndText;

				if (icon != null)
					button.Icon = icon;

				button.HasSeparator = bSeparator;
				// The command is registered under the same key as the button, so clicking the
				// button runs this handler.
				this.actApp.RegisterCommand(strKey, method, RegisterType.Global);
				parent.AddSubItem(button);
			}
			catch
			{
			}
		}

		private bool FindBarControl(string strKey)
		{
			return this.actApp.Explorer.CommandBarCollection["BarTop"].ControlCollection[strKey] != null;
		}

		/// <summary>
		/// The key must contain a '/'; the part before the last one is the key of the parent
		/// control on "BarTop", e.g. "a/b" gives "a".
		/// </summary>
		private string ParseControlKey(string strKey)
		{
			return strKey.Substring(0, strKey.LastIndexOf("/"));
		}

		private void RemoveControl(string strKey)
		{
			// The command is revoked along with the button so the key can be registered again.
			this.actApp.RevokeCommand(strKey);
			CommandBarControl control = this.actApp.Explorer.CommandBarCollection["BarTop"].ControlCollection[strKey];
			CommandBarControl parent = this.actApp.Explorer.CommandBarCollection["BarTop"].ControlCollection[this.ParseControlKey(strKey)];
			parent.RemoveSubItem(control);
		}

		public void OnUnLoad()
		{
		}
	}
}
