namespace NoAssociatedContacts
{
    /// <summary>
    /// The add-in's plain texts: the search buttons' captions and tooltips, the "not found" message
    /// and the format of the deleted count.
    /// </summary>
    public partial class AppInfo
    {
        public static string Efilec = "Companies without contacts";
        public static string Efiletips = "Find the companies that have no associated contact";
        public static string OppButtonName = "Groups without contacts";
        public static string OppButtonTips = "Find the groups that have no associated contact";
        public static string GQButtonName = "Find the opportunities that have no associated contact";
        public static string NoOpportunitiesFound = "No records without an associated contact were found.";
        public static string DeletedCounts = "{0} record(s) deleted.";
    }
}
