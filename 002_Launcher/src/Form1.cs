using System;
using System.Drawing;
using System.Linq;
using System.ServiceProcess;
using System.Windows.Forms;

namespace StartStopSQLService
{
    /// <summary>Starts and stops this machine's SQL Server services.</summary>
    public class Form1 : Form
    {
        private readonly ComboBox comboServices = new ComboBox { Name = "comboServices", DropDownStyle = ComboBoxStyle.DropDownList, DisplayMember = "DisplayName", Location = new Point(12, 12), Width = 300 };
        private readonly Label labelStatus = new Label { Name = "labelStatus", Location = new Point(12, 44), Width = 300 };
        private readonly Button buttonStart = new Button { Name = "buttonStart", Text = "Start", Location = new Point(12, 72) };
        private readonly Button buttonStop = new Button { Name = "buttonStop", Text = "Stop", Location = new Point(100, 72) };

        public Form1()
        {
            Text = "SQL Server services";
            ClientSize = new Size(324, 108);
            Controls.AddRange(new Control[] { comboServices, labelStatus, buttonStart, buttonStop });

            // SQL Server's services are named MSSQL... (MSSQLSERVER, MSSQL$<instance>) or SQL...
            // (SQLSERVERAGENT, SQLAgent$<instance>, SQLBrowser, SQLWriter).
            comboServices.Items.AddRange(ServiceController.GetServices()
                .Where(s => s.ServiceName.StartsWith("MSSQL", StringComparison.OrdinalIgnoreCase) || s.ServiceName.StartsWith("SQL", StringComparison.OrdinalIgnoreCase))
                .ToArray());
            comboServices.SelectedIndexChanged += (s, e) => ShowStatus();
            buttonStart.Click += (s, e) => Act(service => { service.Start(); service.WaitForStatus(ServiceControllerStatus.Running, TimeSpan.FromSeconds(30)); });
            buttonStop.Click += (s, e) => Act(service => { service.Stop(); service.WaitForStatus(ServiceControllerStatus.Stopped, TimeSpan.FromSeconds(30)); });
            if (comboServices.Items.Count > 0)
                comboServices.SelectedIndex = 0;
        }

        private ServiceController Selected
        {
            get { return (ServiceController)comboServices.SelectedItem; }
        }

        /// <summary>Runs the action on the chosen service; a failure is shown to the user.</summary>
        private void Act(Action<ServiceController> action)
        {
            if (Selected == null)
                return;
            try
            {
                action(Selected);
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            ShowStatus();
        }

        private void ShowStatus()
        {
            try
            {
                Selected.Refresh();
                labelStatus.Text = "Status: " + Selected.Status;
            }
            catch (Exception ex)
            {
                labelStatus.Text = "Status: " + ex.Message;
            }
        }
    }
}
