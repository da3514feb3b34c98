using System.Linq;
using Act.UI;
using Act.UI.Core;
using Xunit;

namespace Tests
{
    public class Append2FieldTests
    {
        [Fact]
        public void RefusedLicenceAddsNoButtonAtLogon()
        {
            ActApplication app = Host.Load(new Append2Field.ActPlugin(), "Tools");
            app.Logon();
            Assert.Null(app.Explorer.CommandBarCollection["BarTop"].ControlCollection["Tools/Append2Field"]);
        }

        [Fact]
        public void ButtonLandsUnderItsParentAndItsCommandOpensTheForm()
        {
            Append2Field.ActPlugin plugin = new Append2Field.ActPlugin();
            ActApplication app = Host.Load(plugin, "Tools");
            CommandHandler execute = Host.Handler<CommandHandler>(plugin, "OnExecute");

            Host.Call(plugin, "AddCommandBarControl", "Tools/Append2Field", "Append2Field", null, false, execute);
            Host.Call(plugin, "AddCommandBarControl", "Tools/Append2Field", "Append2Field", null, false, execute);

            CommandBarControl tools = app.Explorer.CommandBarCollection["BarTop"].ControlCollection["Tools"];
            CommandBarControl button = Assert.Single(tools.SubItems);
            Assert.Equal("Append2Field", button.Text);
            var seen = Host.Dialogs(() => app.ClickControl(button));
            Assert.Equal(typeof(Append2Field.AppendFieldForm), Assert.Single(seen).Type);
        }
    }
}
