/*
 * Bundles a result DataTable with an error flag and message for callers to check.
 */
using System.Windows.Forms;
using KWKReg;
using System.Data;
using Act.Shared.Collections;

namespace NoAssociatedContacts
{
	public class DataReturn
	{
		public DataTable DataTable { get; set; }
		public bool IsError { get; set; }
		public string ErrorMessage { get; set; }
		/// <summary>
		/// Starts as no error, with a null table and an empty message.
		/// </summary>
		public DataReturn() { DataTable = null; IsError = false; ErrorMessage = string.Empty; }
	}
}
