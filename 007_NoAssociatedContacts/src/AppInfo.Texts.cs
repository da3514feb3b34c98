namespace NoAssociatedContacts
{
    /// <summary>
    /// The add-in's plain texts: the search buttons' captions and tooltips, the "not found" message
    /// and the format of the deleted count.
    /// </summary>
    public partial class AppInfo
    {
        public static string CompanyButtonName = "Companies without contacts";
        public static string CompanyButtonTips = "Find the companies that have no associated contact";
        public static string GroupButtonName = "Groups without contacts";
        public static string GroupButtonTips = "Find the groups that have no associated contact";
        public static string OppButtonTips = "Find the opportunities that have no associated contact";
        public static string NoRecordsFound = "No records without an associated contact were found.";
        public static string DeletedCount = "{0} record(s) deleted.";
    }
}
