/*
 * Drives the door-access test form through its own event handlers and checks what it writes to
 * Debug output, message boxes, text boxes and grids. MainWindow is an xUnit class fixture, so one
 * form and one FormHarness are created before the first test and shared by every test in
 * TestDoorNewFormTests. All access to the form goes through the harness, which reaches private
 * controls and handlers by name. Because the form is shared, state left by one test is still there
 * for the tests that follow.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using GallaLia;
using NorleTra.DoorAccessControl;
using Xunit;

namespace CTestApp.Tests
{
    /// <summary>The main window, started once as the program starts it, with its buttons clicked.</summary>
    public sealed class MainWindow : IDisposable
    {
        /// <summary>
        /// The one harness for the whole fixture; the form and every test's calls use it, so it is
        /// disposed last.
        /// </summary>
        public FormHarness Harness { get; } = new FormHarness();
        public TestDoorNewForm Form { get; }

        /// <summary>
        /// Construction and Show both run inside Harness.Run, which returns the lambda's value, the
        /// same way every later access to the form is made.
        /// </summary>
        public MainWindow()
        {
            Form = Harness.Run(() => new TestDoorNewForm());
            Harness.Run(() => Form.Show());
        }

        /// <summary>
        /// Reads the form's private door-server field by name on each call, so a renamed field
        /// breaks this lookup only at run time.
        /// </summary>
        public PaxtonNet2Instance DoorServer => Harness.Field<PaxtonNet2Instance>(Form, "paxtonNet2OperatorAccount");

        /// <summary>
        /// Hide is itself run through the harness, so the harness can only be disposed after it.
        /// </summary>
        public void Dispose()
        {
            Harness.Run(() => Form.Hide());
            Harness.Dispose();
        }
    }

    /// <summary>
    /// xUnit builds a new instance of this class per test but passes the same MainWindow each time,
    /// so no test may assume a fresh form.
    /// </summary>
    public class TestDoorNewFormTests : IClassFixture<MainWindow>
    {
        readonly MainWindow window;
        readonly FormHarness harness;
        readonly TestDoorNewForm form;

        public TestDoorNewFormTests(MainWindow window)
        {
            this.window = window;
            harness = window.Harness;
            form = window.Form;
        }

        /// <summary>
        /// Selects a tab on tabControl1 inside the harness; the visitor and department tests call
        /// this before clicking buttons on that tab.
        /// </summary>
        void ShowTab(int index) => harness.Run(() => harness.Field<TabControl>(form, "tabControl1").SelectedIndex = index);

        /// <summary>Clicks the button and gives the Debug lines it wrote.</summary>
        string[] Click(string button)
        {
            // Keeps the Debug line count from before the click and returns only the lines added
            // since, so a click that writes nothing gives an empty array.
            int before = harness.DebugCount;
            harness.Click(form, button);
            return harness.DebugSince(before).ToArray();
        }

        [Fact]
        public void StartChecksTheApiAndConnectsToTheDoorServer()
        {
            // No click happens here, so the connection message must already have been shown while
            // the fixture created and showed the form.
            Assert.Contains("Connected = True", harness.Messages);
            Assert.Equal("operator", window.DoorServer.GetDoorAccessControlInstance().UserName);
        }

        [Fact]
        public void OpenDoorOpensTheSilverCaseDoorForUser4086AndTheEventReachesTheLog()
        {
            // Clearing first leaves the log empty, so the StartsWith check below sees the event
            // from this click.
            harness.Click(form, "btnClearLog");
            Assert.Equal("", harness.Text(form, "txtEventLog"));

            // The click itself writes only "Door opened"; the door event comes afterwards, which
            // is why the next two checks poll with WaitFor.
            Assert.Equal(new[] { "Door opened" }, Click("btnOpenDoor"));
            // Waits for the log to end with a newline, meaning a whole event line has been
            // appended.
            Assert.True(harness.WaitFor(() => harness.Field<TextBox>(form, "txtEventLog").Text.EndsWith(Environment.NewLine)));
            // DebugSince(0) searches every Debug line written since the harness began, not just
            // those from this click.
            Assert.True(harness.WaitFor(() => harness.DebugSince(0).Any(l => l.StartsWith("ONDOOREVENT--- AcuStatus: 0, Event Type: 15, Card No: 0, User ID: 4086"))));
            string log = harness.Text(form, "txtEventLog");
            Assert.StartsWith("ONDOOREVENT--- Event: ", log);
            // The log line pairs event type 15 with the description PermissionGranted and gives
            // the door address 4704259.
            Assert.Contains(", User ID: 4086, Username: Jo Bloggs, Door Address: 4704259, Sub Address: 0, Event Type: 15, Event Desc: PermissionGranted", log);
        }

        [Fact]
        public void OpenDoorAdminAndTheScanBoxOpenTheDoor()
        {
            Assert.Equal(new[] { "Door opened" }, Click("btnOpenDoorAdmin"));

            int before = harness.DebugCount;
            // Both key presses are measured from one baseline: the 'x' press writes nothing, and
            // only Enter (char 13) opens the door.
            harness.Handle(form, "txtScanCard_KeyPress", null, new KeyPressEventArgs('x'));
            Assert.Empty(harness.DebugSince(before));
            harness.Handle(form, "txtScanCard_KeyPress", null, new KeyPressEventArgs((char)13));
            Assert.Equal(new[] { "Door opened" }, harness.DebugSince(before));
        }

        [Fact]
        public void DoorsAndActiveUsersAreListed()
        {
            // Exact equality fixes the count and order: two doors, internal ID 1 before 2.
            Assert.Equal(new[]
            {
                "DOOR FOUND --- Paxton Internal ID: 1, Door Address: 4704259, Door Name: Silver case door",
                "DOOR FOUND --- Paxton Internal ID: 2, Door Address: 2244089, Door Name: Staff door",
            }, Click("btnGetListOfDoors"));

            // Users are matched with Contains, so other users may be listed too; inactive users
            // appear as well, shown with Active: False.
            var users = Click("btnGetListOfUsers");
            Assert.Contains("USER FOUND --- Paxton Internal ID: 4023, FirstName: Sam, Surname: Tester, Active: True", users);
            Assert.Contains("USER FOUND --- Paxton Internal ID: 5120, FirstName: Lee, Surname: Former, Active: False", users);
        }

        [Fact]
        public void TokensAreAddedAndDeleted()
        {
            // The four clicks must run in this order: the second add of the same token to user
            // 4023 fails, and the second delete fails because the token is already gone.
            Assert.Equal(new[] { "Token ID 12345678 with Token Type 0 added to User 4023 successfully" }, Click("btnAddTokenToUser"));
            Assert.Equal(new[] { "Token ID 12345678 with Token Type 0 failed to be added to User 4023" }, Click("btnAddTokenToUser"));
            Assert.Equal(new[] { "Token 12345678 was successfully removed" }, Click("btnDeleteToken"));
            Assert.Equal(new[] { "Token 12345678 could not be removed / does not exist" }, Click("btnDeleteToken"));
        }

        [Fact]
        public void VisitorAccountsAndTheCardOverview()
        {
            ShowTab(0);
            // ToShortDateString makes the expected text follow the current culture's short date
            // format, as the form's lines must.
            var expiry = new DateTime(2099, 12, 31).ToShortDateString();
            // Order matters: account 7002 is listed before 7001.
            Assert.Equal(new[]
            {
                "VISITOR ACCOUNT FOUND --- Paxton Internal ID: 7002, FirstName: Visitor, Surname: Card 1, Expiry Date: " + expiry,
                "VISITOR ACCOUNT FOUND --- Paxton Internal ID: 7001, FirstName: Visitor, Surname: Card 2, Expiry Date: " + expiry,
            }, Click("btnPaxtonVisitorAccounts"));

            harness.Click(form, "btnLoadVisitorCardOverview");
            Assert.Contains("You would then look at DoorAccessControlUser table and match entries with pulled Door Provider data (displayed now)", harness.Messages);
            // Each row joins account ID, account name and provider ID with spaces, as in "7002
            // Card 1 0"; there is no IsNewRow filter here, so the two-row match counts every row
            // the grid holds.
            var rows = harness.Run(() => harness.Field<DataGridView>(form, "dgvVisitorCardOverview").Rows.Cast<DataGridViewRow>()
                .Select(r => r.Cells["DAC_AccountID"].Value + " " + r.Cells["DAC_AccountName"].Value + " " + r.Cells["DAC_DoorProviderID"].Value).ToList());
            Assert.Equal(new[] { "7002 Card 1 0", "7001 Card 2 0" }, rows);
        }

        [Fact]
        public void AccessLevelsAndDepartments()
        {
            ShowTab(1);
            Assert.Equal(new[] { "0: No access", "1: All hours, all doors", "2: Working hours" }, Click("btnGetAccessLevels"));

            // The typed name stays in the box, so both clicks send the same name: the first create
            // gives True, the second False.
            harness.Type(form, "txtDepartmentName", "Contract cleaners");
            Assert.Equal(new[] { "Department created: True" }, Click("btnCreateDepartment"));
            Assert.Equal(new[] { "Department created: False" }, Click("btnCreateDepartment"));
            var departments = Click("btnGetDepartments");
            // Index 2 is fixed by the existing data, while the new department is only matched by
            // its suffix because its number is not set by the test.
            Assert.Equal("3: NorleTra Visitor Accounts", departments[2]);
            Assert.Contains(departments, d => d.EndsWith(": Contract cleaners"));
        }

        [Fact]
        public void User6477IsDisabledAndEnabled()
        {
            // Read back from the door server rather than from Debug lines; enabling again leaves
            // user 6477 active for later tests.
            harness.Click(form, "btnDisableUser");
            Assert.False(window.DoorServer.GetUser(6477).ActiveAccount);
            harness.Click(form, "btnEnableUser");
            Assert.True(window.DoorServer.GetUser(6477).ActiveAccount);
        }

        [Fact]
        public void PaxtonSettingsAreSavedThroughTheApi()
        {
            harness.Click(form, "btnSavePaxtonSettings");

            // Built on harness.ApiUrl so the check reads from the same API the form saved to; each
            // GetSetting returns a dictionary keyed by the requested setting name.
            var network = new NetworkInfo { baseUrl = harness.ApiUrl, userName = "operator@mail.example", userPassword = "<password>" };
            Assert.Equal("doorserver.example", ClientFunctions.GetSetting(network, "<DAC_PaxtonNet2RemoteHost>")["<DAC_PaxtonNet2RemoteHost>"]);
            Assert.Equal("8025", ClientFunctions.GetSetting(network, "<DAC_PaxtonNet2Port>")["<DAC_PaxtonNet2Port>"]);
        }

        [Fact]
        public void InventryStaffFillTheGrid()
        {
            harness.Click(form, "btnGetInventryStaff");

            // Drops the grid's new-row placeholder and joins first name, surname, EnableRecord and
            // DoorAccessControlUserId; a person with no linked user ID ends in a trailing space.
            var rows = harness.Run(() => harness.Field<DataGridView>(form, "dgvInventryUsers").Rows.Cast<DataGridViewRow>().Where(r => !r.IsNewRow)
                .Select(r => r.Cells["FirstName"].Value + " " + r.Cells["Surname"].Value + " " + r.Cells["EnableRecord"].Value + " " + r.Cells["DoorAccessControlUserId"].Value).ToList());
            // Only the last row carries a user ID, 4023, the user that the user-list test reports
            // as active.
            Assert.Equal(new[] { "Jo Bloggs 1 ", "Lee Former 0 ", "Pat Newcomer 1 ", "Sam Tester 1 4023" }, rows);
        }

        [Fact]
        public void SwapOpensTheOriginalWindow()
        {
            harness.Click(form, "btnSwap");

            // Single requires exactly one OriginalTestDoor among the open forms, so the test
            // closes it again before finishing.
            var original = harness.Run(() => Application.OpenForms.OfType<OriginalTestDoor>().Single());
            Assert.True(harness.Run(() => original.Visible));
            harness.Run(() => original.Close());
        }
    }
}
