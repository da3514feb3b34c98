/*
 * Lists four view kinds, with implicit values 0 to 3.
 */
namespace ColourCoordinator.Enums
{
    public enum ActView
    {
        /// <summary>
        /// Contact is 0, so it is the enum's default value.
        /// </summary>
        Contact,
        Company,
        Group,
        Opportunity
    }
}
