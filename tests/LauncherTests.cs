using System.IO;
using System.Linq;
using System.ServiceProcess;
using System.Windows.Forms;
using StartStopSQLService;
using Xunit;

namespace Tests
{
    public class LauncherTests
    {
        private static string State(params string[] services)
        {
            string path = Path.Combine(Path.GetTempPath(), "launcher-tests-services.txt");
            File.WriteAllLines(path, services);
            System.Environment.SetEnvironmentVariable("SERVICES_STATE", path);
            return path;
        }

        [Fact]
        public void OnlySqlServicesAreListedAndTheChosenOneIsStartedAndStopped()
        {
            string state = State("Spooler|Print Spooler|Running", "MSSQL$SALES|SQL Server (SALES)|Stopped");
            using (Form1 form = new Form1())
            {
                form.Show();
                ComboBox services = (ComboBox)form.Controls["comboServices"];
                Control status = form.Controls["labelStatus"];
                Assert.Equal("MSSQL$SALES", ((ServiceController)Assert.Single(services.Items.Cast<object>())).ServiceName);
                Assert.Equal("Status: Stopped", status.Text);

                ((Button)form.Controls["buttonStart"]).PerformClick();
                Assert.Equal("Status: Running", status.Text);
                Assert.Contains("MSSQL$SALES|SQL Server (SALES)|Running", File.ReadAllLines(state));
                Seen refused = Assert.Single(Host.Dialogs(((Button)form.Controls["buttonStart"]).PerformClick));
                Assert.Equal("Cannot start service MSSQL$SALES on computer '.'.", refused.Message);

                ((Button)form.Controls["buttonStop"]).PerformClick();
                Assert.Equal("Status: Stopped", status.Text);
                Assert.Contains("MSSQL$SALES|SQL Server (SALES)|Stopped", File.ReadAllLines(state));
            }
        }

        [Fact]
        public void AServiceThatIsGoneFailsWithTheMessage()
        {
            State("MSSQLSERVER|SQL Server (MSSQLSERVER)|Stopped");
            using (Form1 form = new Form1())
            {
                form.Show();
                State("Spooler|Print Spooler|Running");
                Seen seen = Assert.Single(Host.Dialogs(() => ((Button)form.Controls["buttonStart"]).PerformClick()));
                Assert.Equal("Service MSSQLSERVER was not found on computer '.'.", seen.Message);
            }
        }
    }
}
