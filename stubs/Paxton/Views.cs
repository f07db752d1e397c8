// Stand-in for the Paxton Net2 OEM client library: the views of the Net2 state that OemClient
// hands out, each a snapshot taken when it was asked for.
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;

namespace Paxton.Net2.OemClientLibrary
{
    public interface IOperators { Dictionary<int, string> UsersDictionary(); }
    public interface IAccessLevels { Dictionary<int, string> AccessLevelsDictionary(); }
    public interface IDepartments { Dictionary<int, string> DepartmentsDictionary(); }
    public interface ICardTypes { Dictionary<int, string> CardTypesDictionary(); }
    public interface IUsers { Dictionary<int, IUserView> UsersList(); }
    public interface IDoors { List<IDoorView> DoorsList(); }
    public interface IEvents { EventsSet EventsDataSource { get; } }
    public interface ICards { CardsSet CardsDataSource { get; } }

    public interface IDoorView
    {
        int Id { get; }
        int Address { get; }
        string Name { get; }
        int DoorOpenTime { get; }
    }

    public interface IUserView
    {
        int UserId { get; }
        Guid UserGuid { get; }
        string FirstName { get; }
        string MiddleName { get; }
        string Surname { get; }
        string DisplayName { get; }
        string Telephone { get; }
        string Extension { get; }
        string PIN { get; }
        string Fax { get; }
        string Picture { get; }
        int AccessLevelId { get; }
        int DepartmentId { get; }
        string Department { get; }
        bool AntiPassbackUser { get; }
        bool AlarmUser { get; }
        bool Active { get; }
        DateTime ActivationDate { get; }
        DateTime ExpiryDate { get; }
        string Field1_100 { get; }
        string Field2_100 { get; }
        string Field3_50 { get; }
        string Field4_50 { get; }
        string Field5_50 { get; }
        string Field8_50 { get; }
        string Field9_50 { get; }
        string Field10_50 { get; }
        string Field12_50 { get; }
    }

    public interface IEventView
    {
        int EventId { get; }
        DateTime EventDateTime { get; }
        int EventType { get; }
        string EventDescription { get; }
        string EventSubDescription { get; }
        string EventTypeDescription { get; }
        int UserId { get; }
        string Username { get; }
        int CardNumber { get; }
        int Address { get; }
        int SubAddress { get; }
        int AcuStatus { get; }
        string Details { get; }
    }

    /// <summary>A Net2 list of ids and names (operators, access levels, departments, card types).</summary>
    internal class NameList : IOperators, IAccessLevels, IDepartments, ICardTypes
    {
        readonly Dictionary<int, string> names;

        internal NameList(string table, string id)
        {
            lock (Net2Server.Data)
                names = Net2Server.Data.Tables[table].Rows.Cast<DataRow>().ToDictionary(r => (int)r[id], r => (string)r["Name"]);
        }

        public Dictionary<int, string> UsersDictionary() => new Dictionary<int, string>(names);
        public Dictionary<int, string> AccessLevelsDictionary() => new Dictionary<int, string>(names);
        public Dictionary<int, string> DepartmentsDictionary() => new Dictionary<int, string>(names);
        public Dictionary<int, string> CardTypesDictionary() => new Dictionary<int, string>(names);
    }

    internal class UsersView : IUsers
    {
        readonly Dictionary<int, IUserView> users;
        internal UsersView(IEnumerable<DataRow> rows) { users = rows.Select(r => (IUserView)new UserView(r)).ToDictionary(u => u.UserId); }
        public Dictionary<int, IUserView> UsersList() => new Dictionary<int, IUserView>(users);
    }

    internal class UserView : IUserView
    {
        readonly Dictionary<string, object> values = new Dictionary<string, object>();

        internal UserView(DataRow row)
        {
            foreach (DataColumn column in row.Table.Columns) values[column.ColumnName] = row[column];
            var department = Net2Server.Select("Departments", "DepartmentId = " + DepartmentId);
            Department = department.Length == 1 ? (string)department[0]["Name"] : "";
        }

        T Get<T>(string name) => values[name] == DBNull.Value ? default(T) : (T)values[name];
        string Text(string name) => Net2Server.Text(values[name]);

        public int UserId => Get<int>("UserId");
        public Guid UserGuid => Get<Guid>("UserGuid");
        public string FirstName => Text("FirstName");
        public string MiddleName => Text("MiddleName");
        public string Surname => Text("Surname");
        public string DisplayName => (FirstName + " " + Surname).Trim();
        public string Telephone => Text("Telephone");
        public string Extension => Text("Extension");
        public string PIN => Text("PIN");
        public string Fax => Text("Fax");
        public string Picture => Text("Picture");
        public int AccessLevelId => Get<int>("AccessLevelId");
        public int DepartmentId => Get<int>("DepartmentId");
        public string Department { get; }
        public bool AntiPassbackUser => Get<bool>("AntiPassbackUser");
        public bool AlarmUser => Get<bool>("AlarmUser");
        public bool Active => Get<bool>("Active");
        public DateTime ActivationDate => Get<DateTime>("ActivationDate");
        public DateTime ExpiryDate => Get<DateTime>("ExpiryDate");
        public string Field1_100 => Text("Field1_100");
        public string Field2_100 => Text("Field2_100");
        public string Field3_50 => Text("Field3_50");
        public string Field4_50 => Text("Field4_50");
        public string Field5_50 => Text("Field5_50");
        public string Field8_50 => Text("Field8_50");
        public string Field9_50 => Text("Field9_50");
        public string Field10_50 => Text("Field10_50");
        public string Field12_50 => Text("Field12_50");
    }

    internal class DoorsView : IDoors
    {
        readonly List<IDoorView> doors;
        internal DoorsView(IEnumerable<DataRow> rows) { doors = rows.Select(r => (IDoorView)new DoorView(r)).ToList(); }
        public List<IDoorView> DoorsList() => new List<IDoorView>(doors);
    }

    internal class DoorView : IDoorView
    {
        internal DoorView(DataRow row)
        {
            Id = (int)row["Id"];
            Address = (int)row["Address"];
            Name = (string)row["Name"];
            DoorOpenTime = (int)row["DoorOpenTime"];
        }

        public int Id { get; }
        public int Address { get; }
        public string Name { get; }
        public int DoorOpenTime { get; }
    }

    internal class EventView : IEventView
    {
        /// <summary>The view of one stored event row.</summary>
        internal EventView(DataRow row)
        {
            EventId = (int)row["EventID"];
            EventDateTime = (DateTime)row["EventDateTime"];
            EventType = (int)row["EventType"];
            EventDescription = (string)row["EventDescription"];
            EventSubDescription = (string)row["EventSubDescription"];
            UserId = row["UserID"] == DBNull.Value ? 0 : (int)row["UserID"];
            Username = (string)row["UserName"];
            CardNumber = (int)row["CardNo"];
            Address = row["Address"] == DBNull.Value ? 0 : (int)row["Address"];
            SubAddress = row["SubAddr"] == DBNull.Value ? 0 : (int)row["SubAddr"];
            Details = Net2Server.Text(row["Details"]);
        }

        /// <summary>The view of a door's status change.</summary>
        internal EventView(int address, bool open)
        {
            EventDateTime = DateTime.Now;
            Address = address;
            AcuStatus = open ? 1 : 0;
            EventDescription = open ? "Door open" : "Door closed";
            EventSubDescription = Username = Details = "";
        }

        public int EventId { get; }
        public DateTime EventDateTime { get; }
        public int EventType { get; }
        public string EventDescription { get; }
        public string EventSubDescription { get; }
        public string EventTypeDescription => EventDescription;
        public int UserId { get; }
        public string Username { get; }
        public int CardNumber { get; }
        public int Address { get; }
        public int SubAddress { get; }
        public int AcuStatus { get; }
        public string Details { get; }
    }

    internal class EventsView : IEvents
    {
        internal EventsView(EventsSet events) { EventsDataSource = events; }
        public EventsSet EventsDataSource { get; }
    }

    internal class CardsView : ICards
    {
        internal CardsView(CardsSet cards) { CardsDataSource = cards; }
        public CardsSet CardsDataSource { get; }
    }
}
