// Stand-in for the Paxton Net2 server: not a rebuild of it, but one in-memory Net2 state shared by
// every OemClient in the process, loaded once from net2seed.xml beside this assembly. The tables
// are typed here; the seed file holds only their rows.
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Threading;

namespace Paxton.Net2.OemClientLibrary
{
    public static class Net2Server
    {
        static readonly List<OemClient> clients = new List<OemClient>();

        /// <summary>The whole server state. Lock on it around every read and write.</summary>
        internal static readonly DataSet Data = Load();

        public static string Host => (string)Data.Tables["Server"].Rows[0]["Host"];
        public static int Port => (int)Data.Tables["Server"].Rows[0]["Port"];

        static DataSet Load()
        {
            var data = new DataSet("Net2");
            Table(data, "Server", "Host", typeof(string), "Port", typeof(int));
            Table(data, "Operators", "OperatorID", typeof(int), "Name", typeof(string), "Password", typeof(string));
            var users = Table(data, "Users", "UserId", typeof(int), "UserGuid", typeof(Guid), "FirstName", typeof(string),
                "MiddleName", typeof(string), "Surname", typeof(string), "Telephone", typeof(string), "Extension", typeof(string),
                "PIN", typeof(string), "Fax", typeof(string), "Picture", typeof(string), "AccessLevelId", typeof(int),
                "DepartmentId", typeof(int), "AntiPassbackUser", typeof(bool), "AlarmUser", typeof(bool), "Active", typeof(bool),
                "ActivationDate", typeof(DateTime), "ExpiryDate", typeof(DateTime), "Field1_100", typeof(string),
                "Field2_100", typeof(string), "Field3_50", typeof(string), "Field4_50", typeof(string), "Field5_50", typeof(string),
                "Field8_50", typeof(string), "Field9_50", typeof(string), "Field10_50", typeof(string), "Field12_50", typeof(string));
            users.Columns["UserGuid"].DefaultValue = Guid.Empty;
            Table(data, "Cards", "CardNumber", typeof(int), "CardTypeId", typeof(int), "UserID", typeof(int), "LostCard", typeof(bool));
            Table(data, "CardTypes", "CardTypeId", typeof(int), "Name", typeof(string));
            Table(data, "Doors", "Id", typeof(int), "Address", typeof(int), "Name", typeof(string), "DoorOpenTime", typeof(int));
            Table(data, "PeripheralNames", "SerialNumber", typeof(int), "SubAddress", typeof(int), "PeripheralName", typeof(string));
            Table(data, "Departments", "DepartmentId", typeof(int), "Name", typeof(string));
            Table(data, "AccessLevels", "AccessLevelId", typeof(int), "Name", typeof(string));
            Table(data, "AccessLevelDoors", "AccessLevelId", typeof(int), "Address", typeof(int));
            var events = Table(data, "Events", "EventID", typeof(int), "EventDateTime", typeof(DateTime), "UserID", typeof(int),
                "UserName", typeof(string), "CardNo", typeof(int), "EventType", typeof(int), "EventSubType", typeof(int),
                "EventDescription", typeof(string), "EventSubDescription", typeof(string), "Address", typeof(int),
                "SubAddr", typeof(int), "Details", typeof(string));
            foreach (var nullable in new[] { "UserID", "Address", "SubAddr", "Details" })
                events.Columns[nullable].DefaultValue = DBNull.Value;

            string seed = Path.Combine(Path.GetDirectoryName(new Uri(typeof(Net2Server).Assembly.CodeBase).LocalPath), "net2seed.xml");
            data.ReadXml(seed, XmlReadMode.IgnoreSchema);
            foreach (DataTable table in data.Tables)
                foreach (DataRow row in table.Rows)
                    foreach (DataColumn column in table.Columns)
                        if (row.IsNull(column)) row[column] = column.DefaultValue;
            data.AcceptChanges();
            return data;
        }

        static DataTable Table(DataSet data, string name, params object[] columns)
        {
            var table = data.Tables.Add(name);
            for (int i = 0; i < columns.Length; i += 2)
            {
                var type = (Type)columns[i + 1];
                var column = table.Columns.Add((string)columns[i], type);
                column.DefaultValue = type == typeof(string) ? "" : type == typeof(DateTime) ? (object)DateTime.MinValue : Activator.CreateInstance(type);
            }
            return table;
        }

        internal static void Register(OemClient client)
        {
            lock (clients) clients.Add(client);
        }

        static List<OemClient> Clients()
        {
            lock (clients) return new List<OemClient>(clients);
        }

        /// <summary>Hands an event on to every client that monitors its door. Each client is told on an event
        /// thread of its own, one event after another, as a server's events arrive.</summary>
        internal static void Publish(int address, IEventView view, bool statusChange)
        {
            foreach (var client in Clients())
                if (client.Monitors(address))
                    client.Queue(view, statusChange);
        }

        /// <summary>Drops the connection between the server and every client (for tests and tries).</summary>
        public static void Disconnect()
        {
            foreach (var client in Clients()) client.Disconnected();
        }

        /// <summary>Restores the connection dropped by <see cref="Disconnect"/>.</summary>
        public static void Reconnect()
        {
            foreach (var client in Clients()) client.Reconnected();
        }

        internal static DataRow[] Select(string table, string filter, string sort = "")
        {
            lock (Data) return Data.Tables[table].Select(filter, sort);
        }

        internal static int NextId(string table, string column)
        {
            object max = Data.Tables[table].Compute("max(" + column + ")", "");
            return max == DBNull.Value ? 1 : (int)max + 1;
        }

        internal static string Text(object value) => value == DBNull.Value ? "" : (string)value;
    }
}
