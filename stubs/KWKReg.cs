// Stand-in for the licence manager (KWKReg.QLicenseManager), which asks a licence server.
// No licence server can be had here, so this stand-in always refuses: IsCompleted stays false,
// CheckTrialStatus() does not complete it, and there is no key, setter or setting.
namespace KWKReg
{
    public sealed class QLicenseManager
    {
        private static readonly QLicenseManager instance = new QLicenseManager();

        private QLicenseManager()
        {
        }

        public static QLicenseManager GetInstance
        {
            get { return instance; }
        }

        public bool IsCompleted
        {
            get { return false; }
        }

        /// <summary>The licence server cannot be reached, so the licence stays incomplete.</summary>
        public void CheckTrialStatus()
        {
        }
    }
}
