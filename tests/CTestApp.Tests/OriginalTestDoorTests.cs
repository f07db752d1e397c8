/*
 * Tests drive the OriginalTestDoor form through FormHarness. One OriginalWindow fixture builds a
 * single harness and form, shows the form and signs it in, and every test in the class shares that
 * signed-in form. Tests fill text boxes and press buttons by field name, or call private handlers
 * directly. They then compare the event log's lines, with their times stripped, or the message box
 * texts the harness recorded. Because the form is shared, each action clears the log first, and
 * tests remove the users they create.
 */
using System;
using System.Linq;
using DevExpress.XtraEditors;
using Paxton.Net2.OemClientLibrary;
using Xunit;

namespace CTestApp.Tests
{
    /// <summary>The original test window, shown and signed in to the door server as a user would.</summary>
    public sealed class OriginalWindow : IDisposable
    {
        /// <summary>
        /// The field initializer runs before the constructor body, so App.config is rewritten and
        /// the UI thread exists before the form is built.
        /// </summary>
        public FormHarness Harness { get; } = new FormHarness();
        public OriginalTestDoor Form { get; }

        public OriginalWindow()
        {
            // Building and showing the form through Run gives its window handles to the harness's
            // UI thread, which is the thread later calls are marshalled to.
            Form = Harness.Run(() => new OriginalTestDoor());
            Harness.Run(() => Form.Show());
            // These details must succeed: the other tests rely on the form already being
            // authorised.
            SignIn("doorserver.example", "8025", "operator", "<password>");
        }

        /// <summary>
        /// Each field is typed on the UI thread before the click. Click waits for message boxes to
        /// settle, so a box left open by an earlier step does not swallow the sign-in click.
        /// </summary>
        public void SignIn(string server, string port, string user, string password)
        {
            Harness.Type(Form, "txtServerName", server);
            Harness.Type(Form, "txtPort", port);
            Harness.Type(Form, "txtUsername", user);
            Harness.Type(Form, "txtPassword", password);
            Harness.Click(Form, "btnSignIntoPaxtonAsOperator");
            // The form shows message boxes from the door server's event thread. Mono runs Windows Forms on one
            // thread and hangs now and then when a second one shows windows, so the form's own client stops
            // watching the staff door; its event handlers are called on the UI thread with real events instead.
            Harness.Field<OemClient>(Form, "_net2Client")?.StopMonitoringAcu(2244089);
        }

        /// <summary>
        /// The form is closed before the harness posts ExitThread to the UI thread and stops the
        /// API, so Close still has a running message loop.
        /// </summary>
        public void Dispose()
        {
            Harness.Run(() => Form.Close());
            Harness.Dispose();
        }
    }

    /// <summary>
    /// xUnit creates one OriginalWindow for the whole class and disposes it after the last test. It
    /// promises no test order, so each test depends only on the signed-in state.
    /// </summary>
    public class OriginalTestDoorTests : IClassFixture<OriginalWindow>
    {
        readonly OriginalWindow window;
        readonly FormHarness harness;
        readonly OriginalTestDoor form;

        public OriginalTestDoorTests(OriginalWindow window)
        {
            this.window = window;
            harness = window.Harness;
            form = window.Form;
        }

        /// <summary>Clears the log, clicks the button and gives the log's lines without their times.</summary>
        string[] Click(string button)
        {
            // Clearing first makes Log return only the lines written by this click.
            harness.Click(form, "btnClear");
            harness.Click(form, button);
            return Log();
        }

        /// <summary>
        /// Each line keeps only what follows its first ": ", so "10:15:30: Door opened" becomes
        /// "Door opened". A line without ": " gives IndexOf -1, which drops just its first
        /// character.
        /// </summary>
        string[] Log() => harness.Text(form, "txtEventLog").Split(new[] { '\n' }, StringSplitOptions.RemoveEmptyEntries)
            .Select(line => line.Substring(line.IndexOf(": ", StringComparison.Ordinal) + 2)).ToArray();

        [Fact]
        public void SignInWithWrongAndRightDetails()
        {
            // SignIn does not clear the log itself, so each attempt is cleared here.
            harness.Click(form, "btnClear");
            window.SignIn("doorserver.example", "8025", "operator", "wrong");
            Assert.Equal(new[] { "Authorisation failed" }, Log());

            harness.Click(form, "btnClear");
            window.SignIn("unreachable.example", "8025", "operator", "<password>");
            // An unreachable host logs the connection failure and then the same authorisation
            // failure as a wrong password.
            Assert.Equal(new[] { "Could not connect to the Net2 server at unreachable.example:8025", "Authorisation failed" }, Log());

            harness.Click(form, "btnClear");
            // Ending on the correct details restores the authorised state that later tests expect.
            window.SignIn("doorserver.example", "8025", "operator", "<password>");
            Assert.Equal(new[] { "User operator now authorised" }, Log());
            // A successful sign-in loads three access levels and leaves no department chosen.
            Assert.Equal(3, harness.Run(() => harness.Field<LookUpEdit>(form, "lookUpEditAccessLevels").Items.Count));
            Assert.Null(harness.Run(() => harness.Field<LookUpEdit>(form, "lookUpEditDepartments").EditValue));
        }

        [Fact]
        public void DoorsUsersAccessLevelsDepartmentsAndCardTypesAreListed()
        {
            Assert.Equal(new[]
            {
                "ID: 1, Name: Silver case door, Address: 4704259, Door Open Time (milliseconds): 5000",
                "ID: 2, Name: Staff door, Address: 2244089, Door Open Time (milliseconds): 7000",
            }, Click("btnGetDoors"));
            // Contains checks just this user, so users left by other tests do not fail it.
            Assert.Contains("ID: 4023, Name: Sam Tester, Guid: 0b9d6a52-6f1e-4c56-9c43-4e5f0a3c4023, Active: True", Click("btnGetUsers"));
            Assert.Equal(new[] { "0: No access", "1: All hours, all doors", "2: Working hours" }, Click("btnGetAccessLevelPermissions"));
            // Only the first three departments are compared; any later ones are ignored.
            Assert.Equal(new[] { "1: Staff", "2: Contractors", "3: NorleTra Visitor Accounts" }, Click("btnGetAllDepartments").Take(3));
            Assert.Equal(new[] { "0: Proximity card", "3: Barcode", "6: Key fob" }, Click("btnCardTypes"));

            harness.Type(form, "txtPaxtonID", "4023");
            Assert.Equal(new[] { "4023 : Sam Tester" }, Click("btnGetUserByPaxtonID"));
            Assert.Equal(new[] { "This code has not been written" }, Click("btnAdvancedPermissionsForUserID"));
        }

        [Fact]
        public void OpenDoorOpensWhenPermittedAndRefusesOtherwise()
        {
            // The door is addressed by its address, not its ID; the open also raises a message box
            // whose text the harness records.
            harness.Type(form, "txtDoorNumber", "4704259");
            Assert.Equal(new[] { "Door 4704259 opened", "Event Written= True" }, Click("btnOpenDoor"));
            Assert.Contains("Testing with hard coded details for Sam Tester & Reader IN code (1)", harness.Messages);

            harness.Type(form, "txtDoorNumber", "12345");
            // An address the form may not open is refused, yet an event is still written.
            Assert.Equal(new[] { "Not permitted through Door 12345 at this time", "Event Written= True" }, Click("btnOpenDoor"));

            harness.Type(form, "txtDoorNumber", "2244089");
            Assert.Equal(new[] { "Door 2244089 closed" }, Click("btnCloseDoor"));
        }

        [Fact]
        public void AnAccessEventOnTheStaffDoorIsShownAndOpensIt()
        {
            // A second client, signed in on its own, watches the staff door and keeps only the
            // first access and status events (the ?? leaves later ones unused).
            var watcher = new OemClient("doorserver.example", 8025);
            watcher.AuthenticateUser(2, "<password>");
            watcher.MonitorAcu(2244089);
            IEventView access = null, status = null;
            watcher.Net2AccessEvent += (sender, e) => access = access ?? e;
            watcher.Net2DoorStatusChangedEvent += (sender, e) => status = status ?? e;
            var client = harness.Field<OemClient>(form, "_net2Client");
            var handlers = typeof(OemClient).GetField("Net2AccessEvent", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance);
            // The handler is read from the event's backing field, which shows the form still
            // subscribes even though its client stopped monitoring.
            Assert.Contains(((Delegate)handlers.GetValue(client)).GetInvocationList(), h => h.Method.Name == "OemClient_Net2AccessEvent");

            harness.Type(form, "txtDoorNumber", "2244089");
            harness.Click(form, "btnOpenDoor");
            // The condition is polled on the UI thread for up to five seconds while the watcher's
            // thread fills in the locals.
            Assert.True(harness.WaitFor(() => access != null && status != null));
            // The captured events are handed to the form's handlers on the UI thread with the
            // form's own client as sender, as a real event would be.
            harness.Handle(form, "OemClient_Net2AccessEvent", client, access);
            harness.Handle(form, "OemClient_Net2DoorStatusChangedEvent", client, status);

            Assert.Contains(harness.Messages, m => m.StartsWith("NET2ACCESSEVENT") && m.Contains("UserID: 4023") && m.Contains("Username: Sam Tester"));
            Assert.Contains("Will open door as a valid user was detected: 4023 Sam Tester", harness.Messages);
            Assert.Contains("Door 2244089 Opened", harness.Messages);
            Assert.Contains("DOOR STATUS CHANGED: , 0", harness.Messages);
            // Stopping keeps this client from receiving further events for the door.
            watcher.StopMonitoringAcu(2244089);
        }

        [Fact]
        public void UsersAndCardsAreAddedAndRemoved()
        {
            var added = Click("btnAddUser");
            // Single also asserts that adding writes exactly one line.
            Assert.StartsWith("NorleTra UtilityTest created: User ID: ", added.Single());
            string id = harness.Text(form, "txtUserId");
            Assert.Equal("NorleTra UtilityTest created: User ID: " + id, added[0]);
            // The form fills both boxes with the new user's ID, and the card steps below use it.
            Assert.Equal(id, harness.Text(form, "txtUserIdForAddingToken"));

            harness.Type(form, "txtCardNo", "75244404");
            Assert.Equal(new[] { "Card Added To User " + id }, Click("btnAddCardToUser"));
            // The same card number cannot be added twice.
            Assert.Equal(new[] { "Card Failed To Be Added For " + id }, Click("btnAddCardToUser"));
            harness.Type(form, "txtRemoveCardNo", "75244404");
            Assert.Equal(new[] { "Removing card: True" }, Click("btnRemoveCardFromUser"));
            Assert.Equal(new[] { "Deleting user True" }, Click("btnRemoveUser"));
            // A second delete reports False because the user is already gone.
            Assert.Equal(new[] { "Deleting user False" }, Click("btnRemoveUser"));
        }

        [Fact]
        public void AVisitorIsAddedWithTheChosenAccessLevelAndDepartment()
        {
            // Index 2 selects the third item of each lookup, giving access level 2 in the
            // assertion below.
            harness.Run(() => harness.Field<LookUpEdit>(form, "lookUpEditAccessLevels").SelectedIndex = 2);
            harness.Run(() => harness.Field<LookUpEdit>(form, "lookUpEditDepartments").SelectedIndex = 2);

            // The designer leaves this button disabled, so its wired handler is called as the click would.
            harness.Click(form, "btnClear");
            // The handler receives a null sender and empty arguments, as the designer wires a
            // click.
            harness.Handle(form, "btnAddVisitor_Click", null, EventArgs.Empty);
            string result = Log().Single();
            // The log line is "Result: " followed by the new user's ID.
            int id = int.Parse(result.Substring("Result: ".Length));
            var client = harness.Field<OemClient>(form, "_net2Client");
            var visitor = client.ViewUserRecords("UserId = " + id).UsersList()[id];
            Assert.Equal("Pat Example 2 NorleTra Visitor Accounts", visitor.DisplayName + " " + visitor.AccessLevelId + " " + visitor.Department);
            // Purging restores the door server's user list for the tests that follow.
            Assert.True(client.PurgeUser(id));
        }

        [Fact]
        public void ScannedIdsAreLookedUpAndOpenTheStaffDoorWhenPermitted()
        {
            // The designer leaves the scan box disabled, so its wired key handler is called as Enter would.
            string[] Scan(string id)
            {
                harness.Click(form, "btnClear");
                harness.Type(form, "txtNorletraID2", id);
                // '\r' is the KeyChar that Enter produces, which starts the lookup.
                harness.Handle(form, "txtNorletraID2_KeyPress", null, new System.Windows.Forms.KeyPressEventArgs('\r'));
                return Log();
            }

            Assert.Equal(new[] { "4023", "Door opened", "Event Written= True" }, Scan("base111122"));
            Assert.Equal(new[] { "5120", "Not allowed to open door at this time", "Event Written= True" }, Scan("base111144"));
            // An ID with no row logs the lookup failure and then refuses to validate.
            Assert.Equal(new[] { "No rows found.", "Either no records returned from Norletra Database (or more than 1), therefore can't validate this card" }, Scan("unknown"));

            harness.Type(form, "txtNorletraID2", "unknown");
            // btnTest only looks the ID up, so it logs just the first line.
            Assert.Equal(new[] { "No rows found." }, Click("btnTest"));
        }

        [Fact]
        public void NorletraStaffAreImportedAndNewOnesMapped()
        {
            harness.Run(() => harness.Field<LookUpEdit>(form, "lookUpEditAccessLevels").SelectedIndex = 1);
            harness.Run(() => harness.Field<LookUpEdit>(form, "lookUpEditDepartments").SelectedIndex = 0);

            var log = Click("btnImportNorletraStaff");
            Assert.Equal("Sam Tester already exists", log[0]);
            Assert.Equal("Pat Newcomer does not exist so now adding to Paxton", log[1]);
            // The ID is the text between the prefix and the next space, so "Paxton ID=57 --- ..."
            // gives 57.
            int id = int.Parse(log[2].Substring("Paxton ID=".Length).Split(' ')[0]);
            Assert.Equal("Paxton ID=" + id + " --- Pat Newcomer  added successfully", log[2]);
            // The remaining lines are checked as one sequence: only the mapping insert may follow.
            Assert.Equal(new[] { "Inserted Pat Newcomer into PaxtonUserIds table" }, log.Skip(3));

            var client = harness.Field<OemClient>(form, "_net2Client");
            var pat = client.ViewUserRecords("UserId = " + id).UsersList()[id];
            Assert.Equal("Pat Lee Newcomer 1 1", pat.FirstName + " " + pat.MiddleName + " " + pat.Surname + " " + pat.AccessLevelId + " " + pat.DepartmentId);
            // A separate connection to the same SQL server checks that the mapping row was
            // written.
            using (var connection = new System.Data.SqlClient.SqlConnection("Data Source=127.0.0.1," + FormHarness.Sql.Port + ";Initial Catalog=NorletraV4;User id=sa;Password=x;"))
            {
                connection.Open();
                var command = new System.Data.SqlClient.SqlCommand("select PaxtonUserId from PaxtonUserIDs where NorletraUserId = @id", connection);
                command.Parameters.AddWithValue("@id", "6f1e2d3c-0002-4a5b-8c9d-000000000002");
                // ExecuteScalar is compared with a string, so the stored value must be text equal
                // to the new ID.
                Assert.Equal(id.ToString(), command.ExecuteScalar());
            }
            Assert.True(client.PurgeUser(id));
        }

        [Fact]
        public void ClearEmptiesTheLog()
        {
            // Filling the log first makes the assertion show that Clear really empties it.
            harness.Click(form, "btnGetDoors");
            Assert.Empty(Click("btnClear"));
        }
    }
}
