/*
 * These xUnit tests drive a Paxton Net2 door-control instance against a door server and check what
 * each public operation returns and logs. Every test first builds a signed-in instance through
 * Connect, then checks sign-in messages, door and reader lists, door opening with its log entries,
 * the access-event listener, user, token, visitor and department management, and the relaying of
 * disconnect and reconnect. Several tests read event logs for a time window and expect exact
 * lists, and others change shared server records, so the tests depend on running one at a time.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using NorleTra.DoorAccessControl;
using NorleTra.DoorAccessControl.EventArguments;
using Paxton.Net2.OemClientLibrary;
using SelvoNia.DoorAccessControl;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace NorleTra.DoorAccessControl.Tests
{
    public class PaxtonNet2InstanceTests
    {
        /// <summary>
        /// Device ids of the two doors the server is expected to hold. DoorsAndReadersAreListed
        /// checks them as the door list, in this order.
        /// </summary>
        const int SilverCaseDoor = 4704259;
        const int StaffDoor = 2244089;

        /// <summary>
        /// The defaults give the sign-in that succeeds. The failure cases override a single
        /// argument each.
        /// </summary>
        static (PaxtonNet2Instance instance, InstanceCreatedEventArgs created) Connect(string host = "doorserver.example", int port = 8025,
            string user = "operator", string password = "<password>")
        {
            // The factory's result is cast to the concrete type so the Paxton-specific members are
            // reachable. A different type returned by the factory would throw here.
            var instance = (PaxtonNet2Instance)new DoorAccessControlFactory(DoorControlType.Paxton_Net2).Create();
            InstanceCreatedEventArgs created = null;
            // The handler stores the event arguments in a local that is read right after
            // CreateInstance. The returned value is therefore only filled in if the event is
            // raised before CreateInstance returns, and it stays null if the event comes later or
            // never comes.
            instance.DoorControlCreated += e => created = e;
            instance.CreateInstance(host, port, user, password);
            return (instance, created);
        }

        static PaxtonNet2Instance Connected() => Connect().instance;

        [Fact]
        public void CreateInstanceSignsInTheOperator()
        {
            var (instance, created) = Connect();

            Assert.True(created.Success);
            // Even on success the outcome text is carried in the Exception property, so callers
            // read that one field for both results.
            Assert.Equal("Successfully obtained Paxton operator account", created.Exception);
            Assert.Equal("operator", instance.GetDoorAccessControlInstance().UserName);
        }

        [Theory]
        [InlineData("unreachable.example", 8025, "operator", "<password>", "Failed to get list of Paxton operators - check Paxton Host & Port entered correctly")]
        [InlineData("doorserver.example", 8026, "operator", "<password>", "Failed to get list of Paxton operators - check Paxton Host & Port entered correctly")]
        [InlineData("doorserver.example", 8025, "nobody", "<password>", "Could not find user 'nobody' in Paxton list of accounts")]
        [InlineData("doorserver.example", 8025, "OPERATOR", "wrong", "Could not connect to Paxton account - password may be incorrect")]
        public void CreateInstanceReportsWhyItFailed(string host, int port, string user, string password, string message)
        {
            var (_, created) = Connect(host, port, user, password);

            Assert.False(created.Success);
            Assert.Equal(message, created.Exception);
        }

        [Fact]
        public void DoorsAndReadersAreListed()
        {
            var instance = Connected();

            var doors = instance.GetListOfDoors();
            Assert.Equal(new[] { SilverCaseDoor, StaffDoor }, doors.Select(d => d.DeviceId));
            Assert.Equal("Silver case door", doors[0].Name);

            var readers = instance.GetListOfReaders();
            Assert.Equal(new[] { "Staff door reader", "Silver case reader in", "Silver case reader out" }, readers.Select(r => r.ReaderName));
            // Readers are identified as door id plus sub-address. The silver case door has two
            // readers, sub-addresses 1 and 2, for in and out.
            Assert.Equal(new[] { "2244089:1", "4704259:1", "4704259:2" }, readers.Select(r => r.DoorId + ":" + r.SubAddressId));
        }

        [Fact]
        public void OpenDoorOpensAKnownDoorAndLogsIt()
        {
            var instance = Connected();
            var start = DateTime.Now;

            Assert.True(instance.OpenDoor(SilverCaseDoor, "Test Staff Member"));
            // An unknown door id gives false rather than throwing.
            Assert.False(instance.OpenDoor(12345, "Test Staff Member"));

            var details = instance.GetEventLogs(start, DateTime.Now, false).Select(e => e.Details).ToList();
            // Both calls leave a log entry in call order, the failed one included, and each entry
            // ends with the "(via NorleTra)" tag.
            Assert.Equal(new[] { "Door 4704259 opened for Test Staff Member (via NorleTra)", "Door 12345 could not be opened for Test Staff Member (via NorleTra)" }, details);
        }

        [Fact]
        public void OpenDoorForAUserOpensOnlyWhenPermittedAndLogsARefusal()
        {
            var instance = Connected();
            var start = DateTime.Now;

            Assert.True(instance.OpenDoor(4086, SilverCaseDoor, "Jo Bloggs"));
            Assert.False(instance.OpenDoor(6477, SilverCaseDoor, "Chris Sample"));   // working hours: staff door only
            Assert.False(instance.OpenDoor(5120, StaffDoor, "Lee Former"));          // expired
            // Every refusal, whether from the time schedule, an expired account or an unknown
            // door, is expected to be logged as the same aborted event type.
            Assert.False(instance.OpenDoor(4086, 12345, "Jo Bloggs"));              // no such door

            var events = instance.GetEventLogs(start, DateTime.Now, false);
            Assert.Equal(new[] { (int)EventViewEnums.Net2EventTypes.PermissionGranted_15, (int)EventViewEnums.Net2EventTypes.DoorOpenAborted_16,
                (int)EventViewEnums.Net2EventTypes.DoorOpenAborted_16, (int)EventViewEnums.Net2EventTypes.DoorOpenAborted_16 }, events.Select(e => e.EventType));
            Assert.Equal(new int?[] { 4086, 6477, 5120, 4086 }, events.Select(e => e.UserId));
            // The second entry is the working-hours refusal for user 6477, and it carries the
            // permission text.
            Assert.Equal("User not permitted through this door at this time (via NorleTra)", events[1].Details);
        }

        [Fact]
        public void DoorListenerRelaysOnlyDoorOpeningsByAUser()
        {
            var instance = Connected();
            var relayed = new List<IEventView>();
            var arrived = new ManualResetEventSlim();
            // The listener is limited to the silver case door and is set up before any door is
            // opened, so every opening below can be seen.
            instance.CreateDoorListener(new List<int> { SilverCaseDoor });
            // The lock allows for events being raised on another thread. The reset event lets the
            // test wait for the first relayed event instead of sleeping a fixed time.
            instance.AccessEvent += (sender, e) => { lock (relayed) relayed.Add(e.myEvent); arrived.Set(); };

            instance.OpenDoor(SilverCaseDoor, "Test Staff Member");          // no user
            instance.OpenDoor(6477, SilverCaseDoor, "Chris Sample");          // refused
            instance.OpenDoor(4023, StaffDoor, "Sam Tester");                 // another door
            instance.OpenDoor(4086, SilverCaseDoor, "Jo Bloggs");             // granted

            Assert.True(arrived.Wait(5000));
            // The extra pause after the first arrival gives any event that should have been
            // filtered out time to arrive, so that Assert.Single can catch it.
            Thread.Sleep(300);
            var e1 = Assert.Single(relayed);
            Assert.Equal(4086, e1.UserId);
            Assert.Equal("Jo Bloggs", e1.Username);
            Assert.Equal(SilverCaseDoor, e1.Address);
            Assert.Equal((int)EventViewEnums.Net2EventTypes.PermissionGranted_15, e1.EventType);
        }

        [Fact]
        public void UsersAreCreatedReadUpdatedDisabledEnabledAndDeleted()
        {
            var instance = Connected();

            var sam = instance.GetUser(4023);
            Assert.Equal("Sam Tester Staff sam.tester@mail.example", sam.FirstName + " " + sam.Surname + " " + sam.Department + " " + sam.Email);
            Assert.True(sam.ActiveAccount);
            Assert.False(instance.GetUser(5120).ActiveAccount);
            Assert.Null(instance.GetUser(999999));

            var user = new User { FirstName = "Pat", MiddleName = "Lee", Surname = "Example", PinCode = "1239", StartDate = DateTime.Now.AddDays(-1),
                EndDate = DateTime.MinValue, TokenId = 12345679, TokenTypeId = 6, ActiveAccount = false };
            // Passing 99 as the third argument is expected to return the error code -101 instead
            // of a new id, and it creates no user.
            Assert.Equal(-101, instance.CreateUserInDoorAccessDatabase(user, 1, 99));
            int id = instance.CreateUserInDoorAccessDatabase(user, 1, 1);
            Assert.True(id > 0);
            Assert.Contains(instance.GetUsers(false), u => u.Id == id);
            // The account was created inactive, so it shows up only when GetUsers is called with
            // false.
            Assert.DoesNotContain(instance.GetUsers(true), u => u.Id == id);
            Assert.Contains(instance.GetListOfTokens(id.ToString()), t => t.CardNumber == "12345679");

            user.FirstName = "Patricia";
            Assert.True(instance.UpdateUserInDoorAccessDatabase(id, user, DateTime.MinValue));
            Assert.False(instance.UpdateUserInDoorAccessDatabase(999999, user, DateTime.MinValue));
            Assert.Equal("Patricia", instance.GetUser(id).FirstName);
            // The user object still has ActiveAccount false, yet after the update the account is
            // expected in the active list.
            Assert.Contains(instance.GetUsers(true), u => u.Id == id);

            Assert.True(instance.DisableUserFromDoorAccessDatabase(id));
            Assert.False(instance.GetUser(id).ActiveAccount);
            Assert.True(instance.EnableUserInDoorAccessDatabase(id));
            Assert.True(instance.GetUser(id).ActiveAccount);
            // The unknown id 999999 gives false from enable, update and delete alike, not an
            // exception.
            Assert.False(instance.EnableUserInDoorAccessDatabase(999999));

            Assert.True(instance.DeleteUserFromDoorAccessDatabase(id));
            Assert.Null(instance.GetUser(id));
            // A second delete of the same id fails, because the first delete already removed it.
            Assert.False(instance.DeleteUserFromDoorAccessDatabase(id));
        }

        [Fact]
        public void TokensAreListedAddedMarkedLostAndDeleted()
        {
            var instance = Connected();

            var all = instance.GetListOfTokens();
            Assert.Contains(all, t => t.UserId == "4023" && t.CardNumber == "11110001");
            Assert.DoesNotContain(all, t => t.CardNumber == "123456789");
            Assert.Equal(new[] { "11110002" }, instance.GetListOfTokens("4086").Select(t => t.CardNumber));
            // A user id that cannot be parsed gives an empty list rather than an error.
            Assert.Empty(instance.GetListOfTokens("not a number"));

            Assert.True(instance.AddTokenToUser(4023, 12345678, 0));
            // The card number is already held by user 4023, so adding it to 4086 is refused.
            Assert.False(instance.AddTokenToUser(4086, 12345678, 0));
            Assert.True(instance.UpdateCard(4023, "12345678", true));
            // This reads the lost-card flag straight from the underlying client's card data set
            // instead of through the instance's own API.
            Assert.True((bool)instance.GetDoorAccessControlInstance().ViewCardsSet(4023).CardsDataSource.Card.Select("CardNo = 12345678")[0]["LostCard"]);
            Assert.False(instance.UpdateCard(4086, "12345678", true));
            Assert.True(instance.DeleteTokenFromUser(12345678));
            Assert.False(instance.DeleteTokenFromUser(12345678));

            Assert.Equal(94521950, instance.ConvertScancodeToToken("1A2B3C4D5E"));
            // Input that is not hexadecimal converts to 0.
            Assert.Equal(0, instance.ConvertScancodeToToken("not hex"));
        }

        [Fact]
        public void EventLogsAreOrderedAndDoorScanEventsKeepValidOpenings()
        {
            var instance = Connected();
            var from = new DateTime(2026, 12, 1);
            var to = new DateTime(2026, 12, 3);

            // The boolean chooses the order: true lists the events 4, 3, 1, 2, and false lists
            // exactly the reverse.
            Assert.Equal(new[] { 4, 3, 1, 2 }, instance.GetEventLogs(from, to, true).Select(e => e.EventId));
            Assert.Equal(new[] { 2, 1, 3, 4 }, instance.GetEventLogs(from, to, false).Select(e => e.EventId));
            // In the false ordering, event 2 comes first. It has no user and is tied to the staff
            // door by its address string.
            var unattended = instance.GetEventLogs(from, to, false)[0];
            Assert.Null(unattended.UserId);
            Assert.Equal("2244089", unattended.DoorAddressId);

            // Door scan events keep only 4 and 1 from the four events. Event 2, which has no user,
            // and event 3 are dropped.
            Assert.Equal(new[] { 4, 1 }, instance.GetDoorScanEvents(from, to, true).Select(e => e.EventId));
        }

        [Fact]
        public void VisitorAccountsAreListedEnabledAndDisabled()
        {
            var instance = Connected();

            // Visitors come back newest id first: 7002, then 7001.
            Assert.Equal(new[] { 7002, 7001 }, instance.GetVisitorAccounts().Select(u => u.Id));

            Assert.True(instance.DisableVisitorAccount("7001"));
            Assert.False(instance.GetUser(7001).ActiveAccount);
            Assert.True(instance.EnableVisitorAccount("7001", new DateTime(2099, 12, 31, 23, 59, 59)));
            Assert.True(instance.GetUser(7001).ActiveAccount);
            Assert.Equal(new DateTime(2099, 12, 31, 23, 59, 59), instance.GetUser(7001).EndDate);

            // Ids that are not numeric and ids that are unknown both give false from enable and
            // disable.
            Assert.False(instance.EnableVisitorAccount("seven", DateTime.Now));
            Assert.False(instance.DisableVisitorAccount("seven"));
            Assert.False(instance.EnableVisitorAccount("99999", DateTime.Now));
            Assert.False(instance.DisableVisitorAccount("99999"));
        }

        [Fact]
        public void DepartmentsAndAccessLevels()
        {
            var instance = Connected();
            // A fresh GUID in the name keeps the first create from clashing with departments left
            // on the server by earlier runs. The second create then tests duplicate rejection.
            string name = "Department " + Guid.NewGuid().ToString("N");

            Assert.True(instance.CreateDepartment(name));
            Assert.False(instance.CreateDepartment(name));
            Assert.Contains(instance.GetDepartments(), d => d.Name == name && d.ID > 3);
            Assert.Equal(new[] { "0: No access", "1: All hours, all doors", "2: Working hours" }, instance.GetAccessLevels().Select(a => a.ID + ": " + a.Name));
            Assert.Equal("Paxton Net2", instance.DoorAccessDescription().Name);
        }

        [Fact]
        public void ServerDisconnectAndReconnectAreRelayed()
        {
            var instance = Connected();
            Net2OemDisconnectedEventArgs disconnected = null;
            Net2OemReconnectedEventArgs reconnected = null;
            instance.DisconnectedEvent += (sender, e) => disconnected = e;
            instance.ReconnectedEvent += (sender, e) => reconnected = e;

            // The finally block reconnects even when an assertion fails, so the tests that run
            // afterwards are not left with a disconnected server.
            try
            {
                Net2Server.Disconnect();
                Assert.Equal("doorserver.example", disconnected.ServerHostName);
                // While disconnected, the door list comes back empty instead of throwing.
                Assert.Empty(instance.GetListOfDoors());
            }
            finally
            {
                Net2Server.Reconnect();
            }
            Assert.Equal("doorserver.example", reconnected.ServerHostName);
            Assert.NotEmpty(instance.GetListOfDoors());
        }

        [Fact]
        public void FactoryCreatesThePaxtonInstanceAndTheRedistributableIsLookedFor()
        {
            var factory = new DoorAccessControlFactory(DoorControlType.Paxton_Net2);

            Assert.IsType<PaxtonNet2Instance>(factory.Create());
            Assert.Equal(DoorControlType.Paxton_Net2, factory.GetDoorControlType);
            // The test environment is expected to have no OEM redistributable installation found.
            Assert.False(PaxtonNet2Instance.CheckForRedistOEMInstallation());
        }
    }
}
