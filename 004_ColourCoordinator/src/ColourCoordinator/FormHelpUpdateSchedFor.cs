namespace ColourCoordinator
{
    /// <summary>
    /// Help for FormMain's Update Organizer button: what it does, and a button to close.
    /// </summary>
    public class FormHelpUpdateSchedFor : FormHelpUpdateColors
    {
        public FormHelpUpdateSchedFor()
            : base("Update Organizer", "Update Organizer sets the organizer of each activity found that is not cleared and whose banner colour matches a rule: the organizer becomes that rule's user.")
        {
        }
    }
}
