/*
 * Holds application-wide strings that the static constructor fills once, by numeric id, through
 * LookupValue; the instance constructor only runs InitializeComponent.
 */
using Act.Data;
using Act.Framework;
using Act.UI;
using Act.UI.Core;
using KWKReg;
using System.Windows.Forms;
using System.CodeDom.Compiler;
using System.Runtime.CompilerServices;

namespace NoAssociatedContacts
{
    public partial class AppInfo
    {
        public static string AppName;
        public static string ButtonURIDomain;
        public static string ButtonToolname;
        [MethodImpl(MethodImplOptions.NoInlining)]
		public AppInfo()
		{
			InitializeComponent(this);

		}

        [MethodImpl(MethodImplOptions.NoInlining)]
        static AppInfo()
        {
            // The static constructor runs before the first use of the class, so these fields are
            // set before any caller reads them.
            AppName = (string)LookupValue(4634);
            ButtonURIDomain = (string)LookupValue(4682);
            ButtonToolname = (string)LookupValue(4698);
        }

		[MethodImpl(MethodImplOptions.NoInlining)]
	internal static object LookupValue(int id)
{
// The int id alone selects which stored string comes back.
return Cryptography.Helpers.CryptoHelper.LoadEncryptedString(id);
}
    }
}
