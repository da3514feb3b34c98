/*
 * Holds a mutable text and label, and its string form is the text alone. The static constructor
 * runs InitializeStatics once before the type is first used. Each new instance runs
 * InitializeDependencies and then passes itself to RegisterInstance.
 */
namespace TextPairs
{
    partial class TextPair
    {
        #region -- Object --
        string text;

        public string GetText()
        {
            return text;
        }

        public void SetText(string value)
        {
            text = value;
        }

        string label;

        public string GetLabel()
        {
            return label;
        }

        public void SetLabel(string value)
        {
            label = value;
        }

        /// <summary>
        /// Leaves the label out, so a pair shown or formatted as a string displays only its text.
        /// </summary>
        public override string ToString()
        {
            return GetText();
        }

        /// <summary>
        /// Both checks return fixed constants and read no state.
        /// </summary>
        internal static bool IsAvailable()
        {
            return true;
        }
        internal static bool IsUnavailable()
        {
            return false;
        }
        #endregion
        public TextPair()
        {
            InitializeDependencies();
            RegisterInstance(this);
        }

        static TextPair()
        {
            InitializeStatics();
        }

        internal static void InitializeDependencies()
        {
            Startup.Bootstrapper.DoNothing();
        }

        internal static void InitializeStatics()
        {
            ApplicationHost.Bootstrapper.Initialize();
        }
    }
}
