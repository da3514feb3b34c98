using System.IO;
using System.Xml.Linq;

namespace NavbarCustomizer.Config
{
    /// <summary>
    /// Loads and saves the settings in XMLCommands.xml, in the plugin's own folder: one element per
    /// setting under a NavbarCustomizerConfig root.
    /// </summary>
    public class ConfigManager
    {
        private static readonly string ConfigPath = Path.Combine(
            Path.GetDirectoryName(typeof(ConfigManager).Assembly.Location), "XMLCommands.xml");

        /// <summary>
        /// The saved settings, or null where none are saved.
        /// </summary>
        public object LoadConfig()
        {
            if (!File.Exists(ConfigPath))
            {
                return null;
            }

            XElement _root = XElement.Load(ConfigPath);
            return new NavbarCustomizerConfig
            {
                EnableNavbarCustomizer = bool.Parse(_root.Element("EnableNavbarCustomizer").Value),
                ImageWidth = int.Parse(_root.Element("ImageWidth").Value),
                ImageHeight = int.Parse(_root.Element("ImageHeight").Value),
                FontSize = int.Parse(_root.Element("FontSize").Value)
            };
        }

        public void SaveConfig(NavbarCustomizerConfig config)
        {
            new XElement("NavbarCustomizerConfig",
                new XElement("EnableNavbarCustomizer", config.EnableNavbarCustomizer.ToString()),
                new XElement("ImageWidth", config.ImageWidth),
                new XElement("ImageHeight", config.ImageHeight),
                new XElement("FontSize", config.FontSize)).Save(ConfigPath);
        }
    }
}
