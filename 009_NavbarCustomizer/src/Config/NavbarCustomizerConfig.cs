namespace NavbarCustomizer.Config
{
    /// <summary>
    /// The saved settings. A fresh instance holds the defaults: not enabled, 16 x 16 pixel images,
    /// a 9 point font.
    /// </summary>
    public class NavbarCustomizerConfig
    {
        public bool EnableNavbarCustomizer { get; set; }
        public int ImageWidth { get; set; } = 16;
        public int ImageHeight { get; set; } = 16;
        public int FontSize { get; set; } = 9;
    }
}
