// Stand-in for the Paxton Net2 OEM client library's OemClient: one operator's connection to the
// in-memory Net2 state of Net2Server. A host or port other than the seed's behaves as an
// unreachable server: LastErrorMessage is set and every call answers null, false or an error code.
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Text.RegularExpressions;
using System.Threading;

namespace Paxton.Net2.OemClientLibrary
{
    public class Net2OemDisconnectedEventArgs : EventArgs
    {
        public Net2OemDisconnectedEventArgs(DateTime thisEventTime, string serverHostName)
        {
            ThisEventTime = thisEventTime;
            ServerHostName = serverHostName;
        }

        public DateTime ThisEventTime { get; }
        public string ServerHostName { get; }
    }

    public class Net2OemReconnectedEventArgs : EventArgs
    {
        public Net2OemReconnectedEventArgs(string serverHostName, bool reAuthenticationRequired)
        {
            ServerHostName = serverHostName;
            ReAuthenticationRequired = reAuthenticationRequired;
        }

        public DateTime ThisEventTime { get; } = DateTime.Now;
        public string ServerHostName { get; }
        public bool ReAuthenticationRequired { get; }
    }

    public class OemClient
    {
        public const int ErrorCode = -101;

        public delegate void Net2AcuEventHandler(object sender, IEventView e);
        public delegate void Net2ServerDisconnectedHandler(object sender, Net2OemDisconnectedEventArgs e);
        public delegate void Net2ServerReconnectedHandler(object sender, Net2OemReconnectedEventArgs e);

        public event Net2AcuEventHandler Net2AccessEvent;
        public event Net2AcuEventHandler Net2DoorStatusChangedEvent;
        public event Net2ServerDisconnectedHandler Net2ServerDisconnected;
        public event Net2ServerReconnectedHandler Net2ServerReconnected;

        static readonly Regex Query = new Regex(@"^\s*select\s+(?<cols>.+?)\s+from\s+(?<table>\w+)(\s+where\s+(?<where>.+?))?(\s+order\s+by\s+(?<order>.+?))?\s*$",
            RegexOptions.IgnoreCase | RegexOptions.Singleline);

        readonly HashSet<int> monitored = new HashSet<int>();
        System.Collections.Concurrent.BlockingCollection<(IEventView, bool)> events;
        bool reachable;
        bool authenticated;

        public OemClient(string remoteHost, int remotePort)
        {
            ServerHostName = remoteHost;
            reachable = string.Equals(remoteHost, Net2Server.Host, StringComparison.OrdinalIgnoreCase) && remotePort == Net2Server.Port;
            if (reachable)
                Net2Server.Register(this);
            else
                LastErrorMessage = "Could not connect to the Net2 server at " + remoteHost + ":" + remotePort;
        }

        public string LastErrorMessage { get; private set; }
        public string ServerHostName { get; }
        public int CurrentUserID { get; private set; }
        public string UserName { get; private set; }

        bool Ready()
        {
            if (!reachable) LastErrorMessage = "The Net2 server is not reachable";
            else if (!authenticated) LastErrorMessage = "No operator is signed in";
            else return true;
            return false;
        }

        #region Operators

        public IOperators GetListOfOperators() => reachable ? new NameList("Operators", "OperatorID") : null;

        /// <summary>Signs the operator in; null when the id or password is wrong.</summary>
        public Dictionary<string, int> AuthenticateUser(int operatorId, string password)
        {
            if (!reachable) return null;
            var match = Net2Server.Select("Operators", "OperatorID = " + operatorId);
            if (match.Length != 1 || (string)match[0]["Password"] != password)
            {
                LastErrorMessage = "Operator authentication failed";
                return null;
            }
            authenticated = true;
            CurrentUserID = operatorId;
            UserName = (string)match[0]["Name"];
            LastErrorMessage = null;
            return new Dictionary<string, int> { { "OperatorID", operatorId } };
        }

        #endregion

        #region Users

        public IUsers ViewUserRecords() => ViewUserRecords("");

        /// <summary>The users that the DataTable filter expression selects ("" for all).</summary>
        public IUsers ViewUserRecords(string filter) => Ready() ? new UsersView(Net2Server.Select("Users", filter, "UserId")) : null;

        /// <summary>As <see cref="ViewUserRecords(string)"/>; the flag asks the real server for fuller records, which this one always gives.</summary>
        public IUsers ViewUserRecords(string filter, bool fullRecords) => ViewUserRecords(filter);

        public int AddNewUser(int accessLevelId, int departmentId, bool antiPassbackInd, bool alarmUserInd, string firstName, string middleName,
            string surname, string telephoneNo, string telephoneExtension, string pinCode, string pictureFileName, DateTime activationDate,
            int cardNumber, int cardTypeId, bool active, string faxNo, DateTime expiryDate, string[] customFields)
        {
            return AddNewUser(accessLevelId, departmentId, antiPassbackInd, alarmUserInd, firstName, middleName, surname, telephoneNo,
                telephoneExtension, pinCode, pictureFileName, activationDate, cardNumber, cardTypeId, active, faxNo, expiryDate, customFields, null);
        }

        /// <summary>Adds a user, and the card when one is given. Answers the new user's id, or
        /// <see cref="ErrorCode"/> for an unknown access level or department or a card already in use.
        /// Custom fields and the picture are not kept.</summary>
        public int AddNewUser(int accessLevelId, int departmentId, bool antiPassbackInd, bool alarmUserInd, string firstName, string middleName,
            string surname, string telephoneNo, string telephoneExtension, string pinCode, string pictureFileName, DateTime activationDate,
            int cardNumber, int cardTypeId, bool active, string faxNo, DateTime expiryDate, string[] customFields, Image userPicture)
        {
            if (!Ready()) return ErrorCode;
            lock (Net2Server.Data)
            {
                var tables = Net2Server.Data.Tables;
                if (tables["AccessLevels"].Select("AccessLevelId = " + accessLevelId).Length == 0
                    || (departmentId != 0 && tables["Departments"].Select("DepartmentId = " + departmentId).Length == 0)
                    || (cardNumber > 0 && tables["Cards"].Select("CardNumber = " + cardNumber).Length > 0))
                {
                    LastErrorMessage = "The user could not be added";
                    return ErrorCode;
                }
                int userId = Net2Server.NextId("Users", "UserId");
                var row = tables["Users"].NewRow();
                row["UserId"] = userId;
                row["UserGuid"] = Guid.NewGuid();
                SetUser(row, accessLevelId, departmentId, antiPassbackInd, alarmUserInd, firstName, middleName, surname, telephoneNo,
                    telephoneExtension, pinCode, pictureFileName, activationDate, active, faxNo, expiryDate);
                tables["Users"].Rows.Add(row);
                if (cardNumber > 0) tables["Cards"].Rows.Add(cardNumber, cardTypeId, userId, false);
                return userId;
            }
        }

        /// <summary>Replaces the user's record; false when there is no such user. Custom fields are not kept.</summary>
        public bool UpdateUserRecord(int userId, int accessLevelId, int departmentId, bool antiPassbackInd, bool alarmUserInd,
            string firstName, string middleName, string surname, string telephoneNo, string telephoneExtension, string pinCode,
            string pictureFileName, DateTime activationDate, bool active, string faxNo, DateTime expiryDate, string[] customFields)
        {
            if (!Ready()) return false;
            lock (Net2Server.Data)
            {
                var rows = Net2Server.Data.Tables["Users"].Select("UserId = " + userId);
                if (rows.Length != 1) return false;
                SetUser(rows[0], accessLevelId, departmentId, antiPassbackInd, alarmUserInd, firstName, middleName, surname, telephoneNo,
                    telephoneExtension, pinCode, pictureFileName, activationDate, active, faxNo, expiryDate);
                return true;
            }
        }

        static void SetUser(DataRow row, int accessLevelId, int departmentId, bool antiPassbackInd, bool alarmUserInd, string firstName,
            string middleName, string surname, string telephoneNo, string telephoneExtension, string pinCode, string pictureFileName,
            DateTime activationDate, bool active, string faxNo, DateTime expiryDate)
        {
            row["AccessLevelId"] = accessLevelId;
            row["DepartmentId"] = departmentId;
            row["AntiPassbackUser"] = antiPassbackInd;
            row["AlarmUser"] = alarmUserInd;
            row["FirstName"] = firstName ?? "";
            row["MiddleName"] = middleName ?? "";
            row["Surname"] = surname ?? "";
            row["Telephone"] = telephoneNo ?? "";
            row["Extension"] = telephoneExtension ?? "";
            row["PIN"] = pinCode ?? "";
            row["Picture"] = pictureFileName ?? "";
            row["ActivationDate"] = activationDate;
            row["Active"] = active;
            row["Fax"] = faxNo ?? "";
            row["ExpiryDate"] = expiryDate;
        }

        /// <summary>Removes the user and the user's cards.</summary>
        public bool PurgeUser(int userId)
        {
            if (!Ready()) return false;
            lock (Net2Server.Data)
            {
                var rows = Net2Server.Data.Tables["Users"].Select("UserId = " + userId);
                if (rows.Length != 1) return false;
                foreach (var card in Net2Server.Data.Tables["Cards"].Select("UserID = " + userId)) card.Delete();
                rows[0].Delete();
                Net2Server.Data.AcceptChanges();
                return true;
            }
        }

        #endregion

        #region Cards

        public bool AddCard(int cardNumber, int cardTypeId, int userId)
        {
            if (!Ready()) return false;
            lock (Net2Server.Data)
            {
                var tables = Net2Server.Data.Tables;
                if (tables["Users"].Select("UserId = " + userId).Length != 1 || tables["Cards"].Select("CardNumber = " + cardNumber).Length > 0)
                    return false;
                tables["Cards"].Rows.Add(cardNumber, cardTypeId, userId, false);
                return true;
            }
        }

        public bool DeleteCard(int cardNumber)
        {
            if (!Ready()) return false;
            lock (Net2Server.Data)
            {
                var rows = Net2Server.Data.Tables["Cards"].Select("CardNumber = " + cardNumber);
                if (rows.Length == 0) return false;
                rows[0].Delete();
                Net2Server.Data.AcceptChanges();
                return true;
            }
        }

        /// <summary>The user's cards, in a set whose rows can be changed and handed to <see cref="UpdateCard"/>.</summary>
        public ICards ViewCardsSet(int userId)
        {
            if (!Ready()) return null;
            var cards = new CardsSet();
            foreach (var row in Net2Server.Select("Cards", "UserID = " + userId, "CardNumber"))
                cards.Card.Rows.Add(row["CardNumber"], row["CardTypeId"], row["UserID"], row["LostCard"]);
            cards.AcceptChanges();
            return new CardsView(cards);
        }

        public bool UpdateCard(CardsSet.CardRow card)
        {
            if (!Ready()) return false;
            lock (Net2Server.Data)
            {
                var rows = Net2Server.Data.Tables["Cards"].Select("CardNumber = " + card.CardNo);
                if (rows.Length == 0) return false;
                rows[0]["LostCard"] = card.LostCard;
                return true;
            }
        }

        public ICardTypes ViewCardTypes() => Ready() ? new NameList("CardTypes", "CardTypeId") : null;

        #endregion

        #region Doors, access levels and departments

        public IDoors ViewDoors() => Ready() ? new DoorsView(Net2Server.Select("Doors", "", "Id")) : null;

        public bool OpenDoor(int address) => SetDoor(address, true);

        public bool CloseDoor(int address) => SetDoor(address, false);

        bool SetDoor(int address, bool open)
        {
            if (!Ready() || Net2Server.Select("Doors", "Address = " + address).Length == 0) return false;
            Net2Server.Publish(address, new EventView(address, open), true);
            return true;
        }

        /// <summary>Whether the user exists, is within its activation and expiry dates at that time
        /// (the year-1 date stands for none) and has an access level that opens the door.</summary>
        public bool IsUserPermittedThroughDoor(int userId, int address, short reader, DateTime when)
        {
            if (!Ready()) return false;
            var users = Net2Server.Select("Users", "UserId = " + userId);
            if (users.Length != 1) return false;
            var activation = (DateTime)users[0]["ActivationDate"];
            var expiry = (DateTime)users[0]["ExpiryDate"];
            if ((activation != DateTime.MinValue && activation > when) || (expiry != DateTime.MinValue && expiry < when)) return false;
            return Net2Server.Select("AccessLevelDoors", "AccessLevelId = " + users[0]["AccessLevelId"] + " and Address = " + address).Length > 0;
        }

        public IAccessLevels ViewAccessLevels() => Ready() ? new NameList("AccessLevels", "AccessLevelId") : null;

        public IDepartments ViewDepartments() => Ready() ? new NameList("Departments", "DepartmentId") : null;

        /// <summary>Adds a department; false when one of that name is there already.</summary>
        public bool AddDepartment(string name)
        {
            if (!Ready()) return false;
            lock (Net2Server.Data)
            {
                var departments = Net2Server.Data.Tables["Departments"];
                if (departments.Rows.Cast<DataRow>().Any(r => string.Equals((string)r["Name"], name, StringComparison.OrdinalIgnoreCase)))
                    return false;
                departments.Rows.Add(Net2Server.NextId("Departments", "DepartmentId"), name);
                return true;
            }
        }

        #endregion

        #region Events

        /// <summary>Stores an event; a client that monitors its door is told of it.</summary>
        public bool AddEventRecord(EventViewEnums.Net2EventTypes eventType, EventViewEnums.Net2EventSubTypes eventSubType, int address,
            short subAddress, string userId, int cardNumber, string details, int value1, int value2, int value3, int value4)
        {
            if (!Ready()) return false;
            DataRow row;
            lock (Net2Server.Data)
            {
                var events = Net2Server.Data.Tables["Events"];
                row = events.NewRow();
                row["EventID"] = Net2Server.NextId("Events", "EventID");
                row["EventDateTime"] = DateTime.Now;
                row["CardNo"] = cardNumber;
                row["EventType"] = (int)eventType;
                row["EventSubType"] = (int)eventSubType;
                row["EventDescription"] = Describe(eventType.ToString());
                row["EventSubDescription"] = Describe(eventSubType.ToString());
                row["SubAddr"] = subAddress;
                row["Details"] = details;
                if (address > 0) row["Address"] = address;
                if (int.TryParse(userId, out int user))
                {
                    row["UserID"] = user;
                    var users = Net2Server.Data.Tables["Users"].Select("UserId = " + user);
                    if (users.Length == 1) row["UserName"] = (users[0]["FirstName"] + " " + users[0]["Surname"]).Trim();
                }
                events.Rows.Add(row);
            }
            if (address > 0) Net2Server.Publish(address, new EventView(row), false);
            return true;
        }

        static string Describe(string member) => Regex.Replace(member, @"_\d+$", "");

        /// <summary>Up to maxRecords events between the two times. The other arguments narrow the search on
        /// the real server; every caller leaves them empty, and the stand-in takes no notice of them.</summary>
        public IEvents ViewEvents(int maxRecords, DateTime startDate, DateTime endDate, string text1, string text2, bool flag1, bool flag2,
            bool flag3, bool flag4, bool flag5, string text3, string text4, string text5, string text6, string text7, int number)
        {
            if (!Ready()) return null;
            var events = new EventsSet();
            var rows = Net2Server.Select("Events", "", "EventID").Where(r => (DateTime)r["EventDateTime"] >= startDate && (DateTime)r["EventDateTime"] <= endDate);
            foreach (var row in rows.Take(maxRecords)) events.Event.Rows.Add(row.ItemArray);
            events.AcceptChanges();
            return new EventsView(events);
        }

        public bool MonitorAcu(int address)
        {
            if (!Ready()) return false;
            lock (monitored) return monitored.Add(address);
        }

        public bool StopMonitoringAcu(int address)
        {
            lock (monitored) return monitored.Remove(address);
        }

        internal bool Monitors(int address)
        {
            lock (monitored) return reachable && monitored.Contains(address);
        }

        internal void Queue(IEventView view, bool statusChange)
        {
            lock (monitored)
            {
                if (events == null)
                {
                    events = new System.Collections.Concurrent.BlockingCollection<(IEventView, bool)>();
                    new Thread(RaiseEvents) { IsBackground = true, Name = "Net2 events" }.Start();
                }
            }
            events.Add((view, statusChange));
        }

        void RaiseEvents()
        {
            foreach (var (view, statusChange) in events.GetConsumingEnumerable())
            {
                if (statusChange) Net2DoorStatusChangedEvent?.Invoke(this, view);
                else Net2AccessEvent?.Invoke(this, view);
            }
        }

        internal void Disconnected()
        {
            reachable = false;
            Net2ServerDisconnected?.Invoke(this, new Net2OemDisconnectedEventArgs(DateTime.Now, ServerHostName));
        }

        internal void Reconnected()
        {
            reachable = true;
            Net2ServerReconnected?.Invoke(this, new Net2OemReconnectedEventArgs(ServerHostName, false));
        }

        #endregion

        #region Queries

        /// <summary>Runs a plain "select cols from Table [where expr] [order by cols]" over the Net2 tables.</summary>
        public DataSet QueryDb(string sql)
        {
            if (!Ready()) return null;
            var match = Query.Match(sql);
            if (!match.Success)
            {
                LastErrorMessage = "Unsupported query: " + sql;
                return null;
            }
            var columns = match.Groups["cols"].Value.Split(',').Select(c => c.Trim()).ToArray();
            DataTable result;
            lock (Net2Server.Data)
            {
                var table = Net2Server.Data.Tables[match.Groups["table"].Value];
                var view = new DataView(table, match.Groups["where"].Value, match.Groups["order"].Value, DataViewRowState.CurrentRows);
                result = view.ToTable(table.TableName, false, columns.Select(c => table.Columns[c].ColumnName).ToArray());
            }
            var data = new DataSet();
            data.Tables.Add(result);
            return data;
        }

        #endregion
    }
}
