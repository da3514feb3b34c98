using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using Act.Framework;

namespace NoAssociatedContacts
{
	/// <summary>
	/// Finds the records of the logged-on framework that have no associated contact.
	/// </summary>
	public class ActDataService
	{
		private readonly ActFramework framework;

		public ActDataService(ActFramework framework)
		{
			this.framework = framework;
		}

		/// <summary>
		/// "Company" gives the companies, "Group" the groups and "Opportunity" the opportunities
		/// with no associated contact, as a table whose column 0 holds each record's Guid ID. Any
		/// failure, an unknown kind included, comes back as IsError with its message.
		/// </summary>
		public DataReturn DlcdSearchNonerelated(string kind)
		{
			DataReturn result = new DataReturn();
			try
			{
				IEnumerable<Guid> ids;
				switch (kind)
				{
					case "Company":
						ids = framework.Companies.GetCompanies().Where(c => c.Contacts.Count == 0).Select(c => c.ID);
						break;
					case "Group":
						ids = framework.Groups.GetGroups().Where(g => g.Contacts.Count == 0).Select(g => g.ID);
						break;
					case "Opportunity":
						ids = framework.Opportunities.GetOpportunities().Where(o => o.Contacts.Count == 0).Select(o => o.ID);
						break;
					default:
						throw new ArgumentException("Unknown record kind: " + kind);
				}
				DataTable table = new DataTable();
				table.Columns.Add("ID", typeof(Guid));
				foreach (Guid id in ids)
					table.Rows.Add(id);
				result.DataTable = table;
			}
			catch (Exception e)
			{
				result.IsError = true;
				result.ErrorMessage = e.Message;
			}
			return result;
		}
	}
}
