// Stand-in for the host's SDK (Act.Framework and its sub-namespaces, Act.Shared.Collections):
// the framework keeps users, contacts, companies, groups, opportunities and activities in memory,
// filled by whoever plays the host (the example, a test).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using Act.Framework.Activities;
using Act.Framework.CalendarDelegates;
using Act.Framework.Companies;
using Act.Framework.Contacts;
using Act.Framework.Groups;
using Act.Framework.Opportunities;
using Act.Framework.Users;

namespace Act.Shared.Collections
{
    public class EntityList<T> : IEnumerable<T>
    {
        protected readonly List<T> items;

        public EntityList(IEnumerable<T> items = null)
        {
            this.items = items == null ? new List<T>() : new List<T>(items);
        }

        public int Count
        {
            get { return items.Count; }
        }

        public T this[int index]
        {
            get { return items[index]; }
        }

        public void Add(T item)
        {
            items.Add(item);
        }

        public bool Remove(T item)
        {
            return items.Remove(item);
        }

        public IEnumerator<T> GetEnumerator()
        {
            return items.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return items.GetEnumerator();
        }
    }
}

namespace Act.Framework.Entities
{
    public class Entity
    {
        public Guid ID { get; } = Guid.NewGuid();
    }
}

namespace Act.Framework.MutableEntities
{
    /// <summary>A record whose field values are kept by column name.</summary>
    public class MutableEntity : Act.Framework.Entities.Entity
    {
        public string Name { get; set; }
        public Dictionary<string, object> Fields { get; } = new Dictionary<string, object>();

        public override string ToString()
        {
            return Name;
        }
    }
}

namespace Act.Framework.Database
{
    public enum FieldDataType
    {
        Character,
        Email,
        Phone,
        Date,
        Number
    }
}

namespace Act.Framework.ComponentModel
{
    public class FieldDescriptor
    {
        public FieldDescriptor(string displayName, string columnName, Act.Framework.Database.FieldDataType type)
        {
            DisplayName = displayName;
            ColumnName = columnName;
            ACTFieldType = type;
        }

        public string DisplayName { get; }
        public string ColumnName { get; }
        public Act.Framework.Database.FieldDataType ACTFieldType { get; }
        public string Alias { get; set; }
        public bool IsReadOnly { get; set; }

        public object GetValue(Act.Framework.MutableEntities.MutableEntity entity)
        {
            object value;
            return entity != null && entity.Fields.TryGetValue(ColumnName, out value) ? value : null;
        }
    }
}

namespace Act.Framework
{
    public class Product
    {
        public string Name { get; set; } = "CRM";
    }

    public class ActFramework
    {
        public ActFramework()
        {
            CalendarDelegates = new CalendarDelegateManager(Users);
        }

        public Product Product { get; } = new Product();
        public UserManager Users { get; } = new UserManager();
        public ActivityManager Activities { get; } = new ActivityManager();
        public CalendarDelegateManager CalendarDelegates { get; }
        public ContactManager Contacts { get; } = new ContactManager();
        public CompanyManager Companies { get; } = new CompanyManager();
        public GroupManager Groups { get; } = new GroupManager();
        public OpportunityManager Opportunities { get; } = new OpportunityManager();
        public LookupManager Lookups { get; } = new LookupManager();
    }

    public class LookupManager
    {
        public IOpportunitySource LookupOpportunities(OpportunityList list)
        {
            return new OpportunitySource();
        }
    }

    /// <summary>Keeps a kind of record in memory; deleting one that is not kept fails.</summary>
    public class RecordManager<T>
    {
        protected readonly List<T> records = new List<T>();

        public void Add(T record)
        {
            records.Add(record);
        }

        protected T[] ByID(Guid[] ids)
        {
            return records.Where(r => ids.Contains(((Entities.Entity)(object)r).ID)).ToArray();
        }

        protected void Delete(T record)
        {
            if (!records.Remove(record))
                throw new InvalidOperationException("The record does not exist.");
        }
    }
}

namespace Act.Framework.Users
{
    public class User
    {
        public User(string displayName)
        {
            DisplayName = displayName;
        }

        public Guid ID { get; } = Guid.NewGuid();
        public string DisplayName { get; }
    }

    public class UserManager
    {
        private readonly List<User> users = new List<User>();

        public User[] Users
        {
            get { return users.ToArray(); }
        }

        public void Add(User user)
        {
            users.Add(user);
        }
    }
}

namespace Act.Framework.CalendarDelegates
{
    public class CalendarDelegateGrantor
    {
        public CalendarDelegateGrantor(User user)
        {
            User = user;
        }

        public User User { get; }
    }

    public class CalendarDelegateManager
    {
        private readonly UserManager users;

        public CalendarDelegateManager(UserManager users)
        {
            this.users = users;
        }

        public CalendarDelegateGrantor GetCalendarDelegateGrantorByAccessorId(Guid accessorId)
        {
            User user = users.Users.FirstOrDefault(u => u.ID == accessorId);
            if (user == null)
                throw new ArgumentException("No user has this ID.", nameof(accessorId));
            return new CalendarDelegateGrantor(user);
        }
    }
}

namespace Act.Framework.Activities
{
    public class ActivitySortCriteria
    {
    }

    public interface IActivityFilterCriteria
    {
    }

    public class Activity : Entities.Entity
    {
        public DateTime StartTime { get; set; }
        public bool IsCleared { get; set; }
        public string ScheduledFor { get; set; }
        public Color BannerColor { get; set; }
        public CalendarDelegateGrantor Organizer { get; set; }
        public int Updates { get; private set; }

        /// <summary>The record is the kept one already; Update counts the saves.</summary>
        public void Update()
        {
            Updates++;
        }
    }

    public class ActivityList : Act.Shared.Collections.EntityList<Activity>
    {
        public ActivityList(IEnumerable<Activity> items) : base(items)
        {
        }
    }

    public class ActivityManager : RecordManager<Activity>
    {
        /// <summary>The activities that start within the range, both ends included.</summary>
        public ActivityList GetActivityList(ActivitySortCriteria sort, IActivityFilterCriteria[] include, IActivityFilterCriteria[] exclude, DateTime from, DateTime to)
        {
            return new ActivityList(records.Where(a => a.StartTime >= from && a.StartTime <= to));
        }
    }
}

namespace Act.Framework.Contacts
{
    public class Contact : Act.Framework.MutableEntities.MutableEntity
    {
    }

    public class ContactList : Act.Shared.Collections.EntityList<Contact>
    {
    }

    public class ContactFieldDescriptor : Act.Framework.ComponentModel.FieldDescriptor
    {
        public ContactFieldDescriptor(string displayName, string columnName, Act.Framework.Database.FieldDataType type)
            : base(displayName, columnName, type)
        {
        }
    }

    public class ContactManager : RecordManager<Contact>
    {
        public List<ContactFieldDescriptor> Fields { get; } = new List<ContactFieldDescriptor>();

        public ContactFieldDescriptor[] GetContactFieldDescriptors()
        {
            return Fields.ToArray();
        }

        public Contact[] GetContacts()
        {
            return records.ToArray();
        }
    }
}

namespace Act.Framework.Companies
{
    public class Company : Act.Framework.MutableEntities.MutableEntity
    {
        public ContactList Contacts { get; } = new ContactList();
    }

    public class CompanyList : Act.Shared.Collections.EntityList<Company>
    {
        public CompanyList(IEnumerable<Company> items) : base(items)
        {
        }
    }

    public class CompanyManager : RecordManager<Company>
    {
        public List<Act.Framework.ComponentModel.FieldDescriptor> Fields { get; } = new List<Act.Framework.ComponentModel.FieldDescriptor>();

        public CompanyList GetCompanies()
        {
            return new CompanyList(records);
        }

        public CompanyList GetCompaniesByID(object sort, Guid[] ids)
        {
            return new CompanyList(ByID(ids));
        }

        public void DeleteCompany(Company company)
        {
            Delete(company);
        }
    }
}

namespace Act.Framework.Groups
{
    public class Group : Act.Framework.MutableEntities.MutableEntity
    {
        public ContactList Contacts { get; } = new ContactList();
    }

    public class GroupList : Act.Shared.Collections.EntityList<Group>
    {
        public GroupList(IEnumerable<Group> items) : base(items)
        {
        }
    }

    public class GroupManager : RecordManager<Group>
    {
        public GroupList GetGroups()
        {
            return new GroupList(records);
        }

        public GroupList GetGroupsByID(object sort, Guid[] ids)
        {
            return new GroupList(ByID(ids));
        }

        public void DeleteGroup(Group group)
        {
            Delete(group);
        }
    }
}

namespace Act.Framework.Opportunities
{
    public class Opportunity : Act.Framework.MutableEntities.MutableEntity
    {
        public ContactList Contacts { get; } = new ContactList();
    }

    public class OpportunityList : Act.Shared.Collections.EntityList<Opportunity>
    {
        public OpportunityList(IEnumerable<Opportunity> items) : base(items)
        {
        }
    }

    public interface IOpportunitySource
    {
    }

    public class OpportunitySource : IOpportunitySource
    {
    }

    public class OpportunityManager : RecordManager<Opportunity>
    {
        public OpportunityList GetOpportunities()
        {
            return new OpportunityList(records);
        }

        public OpportunityList GetOpportunitiesByID(object sort, Guid[] ids)
        {
            return new OpportunityList(ByID(ids));
        }

        public void DeleteOpportunity(Opportunity opportunity)
        {
            Delete(opportunity);
        }
    }
}
