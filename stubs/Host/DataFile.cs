// Stand-in for the host's SDK (Act.Data): fills the in-memory framework from a small text file,
// one record a line: kind|name|column=value|...   kinds: user, field (name|column|type|alias|readonly),
// companyfield (name|column|type), contact, company, group, opportunity (a "contacts=A,B" pair
// associates contacts by name), activity (scheduled-for|yyyy-MM-dd|cleared|ARGB colour).
using System;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using Act.Framework;
using Act.Framework.Activities;
using Act.Framework.Companies;
using Act.Framework.Contacts;
using Act.Framework.Database;
using Act.Framework.Groups;
using Act.Framework.MutableEntities;
using Act.Framework.Opportunities;
using Act.Framework.Users;

namespace Act.Data
{
    public static class DataFile
    {
        public static void Fill(ActFramework framework, string path)
        {
            foreach (string line in File.ReadAllLines(path))
            {
                string[] f = line.Split('|');
                if (f.Length < 2 || line.StartsWith("#"))
                    continue;
                switch (f[0])
                {
                    case "user":
                        framework.Users.Add(new User(f[1]));
                        break;
                    case "field":
                        framework.Contacts.Fields.Add(new ContactFieldDescriptor(f[1], f[2], Parse(f[3]))
                        {
                            Alias = f[4].Length == 0 ? null : f[4],
                            IsReadOnly = f[5] == "true"
                        });
                        break;
                    case "companyfield":
                        framework.Companies.Fields.Add(new Act.Framework.ComponentModel.FieldDescriptor(f[1], f[2], Parse(f[3])));
                        break;
                    case "contact":
                        framework.Contacts.Add(Record(new Contact(), f));
                        break;
                    case "company":
                        Company company = new Company();
                        framework.Companies.Add(Record(company, f));
                        Associate(framework, f, company.Contacts);
                        break;
                    case "group":
                        Group group = new Group();
                        framework.Groups.Add(Record(group, f));
                        Associate(framework, f, group.Contacts);
                        break;
                    case "opportunity":
                        Opportunity opportunity = new Opportunity();
                        framework.Opportunities.Add(Record(opportunity, f));
                        Associate(framework, f, opportunity.Contacts);
                        break;
                    case "activity":
                        framework.Activities.Add(new Activity
                        {
                            ScheduledFor = f[1],
                            StartTime = DateTime.ParseExact(f[2], "yyyy-MM-dd", CultureInfo.InvariantCulture),
                            IsCleared = f[3] == "true",
                            BannerColor = Color.FromArgb(int.Parse(f[4]))
                        });
                        break;
                }
            }
        }

        private static FieldDataType Parse(string type)
        {
            return (FieldDataType)Enum.Parse(typeof(FieldDataType), type);
        }

        private static T Record<T>(T record, string[] f) where T : MutableEntity
        {
            record.Name = f[1];
            foreach (string pair in f.Skip(2))
            {
                int eq = pair.IndexOf('=');
                if (eq > 0 && pair.Substring(0, eq) != "contacts")
                    record.Fields[pair.Substring(0, eq)] = pair.Substring(eq + 1);
            }
            return record;
        }

        private static void Associate(ActFramework framework, string[] f, ContactList contacts)
        {
            string pair = f.FirstOrDefault(p => p.StartsWith("contacts="));
            if (pair == null)
                return;
            foreach (string name in pair.Substring(9).Split(','))
                foreach (Contact contact in framework.Contacts.GetContacts().Where(c => c.Name == name))
                    contacts.Add(contact);
        }
    }
}
