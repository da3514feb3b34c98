/*
 * Enumerates four view kinds that an ActView value can select.
 */
namespace GmailLauncher.Enums
{
    public enum ActView
    {
        /// <summary>
        /// Implicit values 0 to 3 follow declaration order, so reordering renumbers them.
        /// </summary>
        Contact, Company, Group, Opportunity
    }
}
