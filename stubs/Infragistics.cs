// Stand-in for Infragistics' navigation bar (UltraExplorerBar, DefaultableBoolean), the control
// that the host's window holds as its navigation bar: a plain control with the members called.
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win
{
    public enum DefaultableBoolean
    {
        Default,
        True,
        False
    }

    public class FontData
    {
        public DefaultableBoolean Underline { get; set; }
        public DefaultableBoolean Strikeout { get; set; }
    }

    public class Appearance
    {
        public FontData FontData { get; } = new FontData();
    }
}

namespace Infragistics.Win.UltraWinExplorerBar
{
    public class UltraExplorerBar : Control
    {
        public Size ImageSizeLarge { get; set; } = new Size(32, 32);
        public Size ImageSizeSmall { get; set; } = new Size(16, 16);
        public Infragistics.Win.Appearance Appearance { get; } = new Infragistics.Win.Appearance();
    }
}
