namespace NavbarCustomizer.Config
{
    /// <summary>
    /// Names shared by the plugin's menu code.
    /// </summary>
    public static class AppStr
    {
        /// <summary>
        /// The host's menu bar that holds the parent item.
        /// </summary>
        public const string MENU = "BarTop";

        /// <summary>
        /// Separates the parent item's name from the rest of a menu name: "Navbar Customizer" has
        /// the parent "Navbar".
        /// </summary>
        public const string NORMALMENUSEPARATOR = " ";
    }
}
