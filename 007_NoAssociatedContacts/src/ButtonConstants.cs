namespace NoAssociatedContacts.Properties
{
    /// <summary>
    /// The delete buttons of the list views, the toolbar part of the buttons' commands, and the full
    /// type names of the views that get the buttons.
    /// </summary>
    public static class ButtonConstants
    {
        public class BarButton
        {
            public string Name { get; set; }
            public string TooltipText { get; set; }
            public string Tool { get; set; }
        }

        public static readonly BarButton DeleteCompaniesButton = new BarButton { Name = "Delete Companies", TooltipText = "Delete every company of the current list", Tool = "CmdDeleteCompanies" };
        public static readonly BarButton DeleteGroupsButton = new BarButton { Name = "Delete Groups", TooltipText = "Delete every group of the current list", Tool = "CmdDeleteGroups" };
        public static readonly BarButton DeleteOppsButton = new BarButton { Name = "Delete Opportunities", TooltipText = "Delete every opportunity of the current list", Tool = "CmdDeleteOpportunities" };

        public const string CommandBarToolbar = "/Toolbar/";

        public const string ContactView = "Act.UI.Contacts.ContactDetailView";
        public const string CompanyListView = "Act.UI.Companies.CompanyListView";
        public const string GroupView = "Act.UI.Groups.GroupDetailView";
        public const string GroupListView = "Act.UI.Groups.GroupListView";
        public const string OppView = "Act.UI.Opportunities.OpportunityDetailView";
        public const string OppListView = "Act.UI.Opportunities.OpportunityListView";
    }
}
