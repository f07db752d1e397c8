/*
 * Drives a door access server through one operator connection opened in the constructor; most
 * buttons make a single call on that connection and write the result to the debug output. A second
 * connection, to a settings API, is checked once at startup and later used to store the
 * door-server connection settings. Door events for the one watched door are appended to the event
 * log box through Invoke, so the box is always updated on the thread that owns it. Staff rows come
 * from a SQL query bound straight to a grid. The visitor card overview turns the server's visitor
 * accounts into assignment rows for a second grid.
 */
using Paxton.Net2.OemClientLibrary;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Windows.Forms;
using GallaLia;
using System.Linq;
using SelvoNia.DoorAccessControl;
using NorleTra.DoorAccessControl;

namespace CTestApp
{
    public class TestDoorNewForm : Form
    {
        /// <summary>
        /// Shared by every door, user, token, department and access-level handler. It is assigned
        /// in the constructor and read by those handlers without a null check, so it must have been
        /// created before any of them runs.
        /// </summary>
        private PaxtonNet2Instance paxtonNet2OperatorAccount;
        /// <summary>
        /// Door id given to the event listener and to every open-door call, so events and door
        /// openings both concern this one door.
        /// </summary>
        private int SilverCaseDoorId = 4704259;
        /// <summary>
        /// Name sent with each open-door request.
        /// </summary>
        string TestPersonName = "Test Staff Member";

        /// <summary>
        /// Wraps, and does not copy, the list the overview grid shows. It is replaced each time the
        /// overview is loaded.
        /// </summary>
        private BindingList<DAC_VisitorCardAssignment> visitorBoundList;       
        /// <summary>
        /// Read-only reference whose fields are filled in NetworkInfoSetup. Both the startup
        /// connection check and the settings save depend on those fields.
        /// </summary>
        private readonly NetworkInfo networkInfo = new NetworkInfo();

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Button btnOpenDoor;
        private System.Windows.Forms.Button btnCloseDoor;
        private System.Windows.Forms.Button btnDeleteUser;
        private System.Windows.Forms.Button btnSwap;
        private System.Windows.Forms.Button btnGetListOfDoors;
        private System.Windows.Forms.Button btnGetListOfUsers;
        private System.Windows.Forms.Button btnAddTokenToUser;
        private System.Windows.Forms.Button btnDeleteToken;
        private System.Windows.Forms.Button btnAddUser;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.TextBox txtScanCard;
        private System.Windows.Forms.Button btnImportInventryUsers;
        private System.Windows.Forms.Button btnOpenDoorAdmin;
        private System.Windows.Forms.Button btnReadEventLog;
        private System.Windows.Forms.TextBox txtEventLog;
        private System.Windows.Forms.Button btnClearLog;
        private System.Windows.Forms.Button btnPaxtonVisitorAccounts;
        private System.Windows.Forms.Button btnLoadVisitorCardOverview;
        private System.Windows.Forms.BindingSource bindingSource1;
        private System.Windows.Forms.DataGridView dgvVisitorCardOverview;
        private System.Windows.Forms.Button btnRemoveCardFromUser;
        private System.Windows.Forms.Button btnAssignVisitorCardToVisitor;
        private System.Windows.Forms.ComboBox drpVisitorList;
        private System.Windows.Forms.Button btnGetAccessLevels;
        private System.Windows.Forms.DateTimePicker dtpDate;
        private System.Windows.Forms.DateTimePicker dtpTime;
        private System.Windows.Forms.ComboBox drpAccessLevels;
        private System.Windows.Forms.TabControl tabControl1;
        private System.Windows.Forms.TabPage tabPage1;
        private System.Windows.Forms.TabPage tabPage2;
        private System.Windows.Forms.Button btnCreateDepartment;
        private System.Windows.Forms.Button btnCreateVisitorAccounts;
        private System.Windows.Forms.TextBox txtDepartmentName;
        private System.Windows.Forms.Button btnGetDepartments;
        private System.Windows.Forms.NumericUpDown numDepartmentID;
        private System.Windows.Forms.TextBox txtVisitorName;
        private System.Windows.Forms.NumericUpDown numVisitorAccountAmount;
        private System.Windows.Forms.NumericUpDown numAccessLevelID;
        private System.Windows.Forms.DataGridView dgvInventryUsers;
        private System.Windows.Forms.Button btnGetInventryStaff;
        private System.Windows.Forms.Button btnPushToPaxton;
        private System.Windows.Forms.Button btnGetDoorAccessUserList;
        private System.Windows.Forms.Button btnSavePaxtonSettings;
        private System.Windows.Forms.Button btnEnableUser;
        private System.Windows.Forms.Button btnDisableUser;

        public TestDoorNewForm()
        {
            InitializeComponent();

            // Runs before the try below, so the settings API check and its message box finish
            // before any attempt to reach the door server.
            NetworkInfoSetup(); 

            // If the connection fails, the failure is only written to debug output and the form
            // still opens. The door buttons then depend on how far the setup below got before the
            // exception.
            try
            {
                paxtonNet2OperatorAccount = new PaxtonNet2Instance();
                paxtonNet2OperatorAccount.CreateInstance("doorserver.example", 8025, System.Configuration.ConfigurationManager.AppSettings["DoorServerOperator"], System.Configuration.ConfigurationManager.AppSettings["DoorServerPassword"]);

                // The listener watches just the one door. The AccessEvent handler is attached
                // after the listener exists, so no event is delivered to OnDoorEvent before this
                // line.
                paxtonNet2OperatorAccount.CreateDoorListener(new List<int>{SilverCaseDoorId});
                paxtonNet2OperatorAccount.AccessEvent += OnDoorEvent;
            }
            catch (Exception ex)
            {
                Debug.WriteLine("Couldn't connect to Paxton Server: " + ex.Message);                
            }


            // Fills the visitor dropdown with fixed sample names. The SelectedIndex of 0 below
            // needs at least one item, or setting it throws.
            drpVisitorList.Items.Add("JOE BLOGGS");
            drpVisitorList.Items.Add("SAM TESTER");
            drpVisitorList.Items.Add("PAT EXAMPLE");
            drpVisitorList.Items.Add("CHRIS SAMPLE");
            drpVisitorList.SelectedIndex = 0;

            // Each entry's text starts with an access level number and a colon, for example "2:
            // Working hours".
            drpAccessLevels.Items.Add("0: No access");
            drpAccessLevels.Items.Add("1: All hours, all doors");
            drpAccessLevels.Items.Add("2: Working hours");
            drpAccessLevels.SelectedIndex = 0;

            // Sets the time picker to 23:59:59 on today's date, taking the year, month and day
            // from the current clock.
            dtpTime.Value = new DateTime(DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day, 23, 59, 59);
        }

        /// <summary>
        /// Fills networkInfo with a base address, user and password, then asks ClientFunctions.isUp
        /// whether that service answers. The result is shown in a message box that blocks the
        /// constructor until it is closed.
        /// </summary>
        private void NetworkInfoSetup()
        {
            networkInfo.baseUrl = System.Configuration.ConfigurationManager.AppSettings["NorletraDataCoreApiUrl"];
            networkInfo.userName = "operator@mail.example";
            networkInfo.userPassword = "<password>";

            bool connected = ClientFunctions.isUp(networkInfo);

            MessageBox.Show(string.Format("Connected = {0}", connected));
        }


        /// <summary>
        /// Builds one log line from eight separate Invoke calls: time, user id, username, door
        /// address, sub address, event type, description, then a newline. Each Invoke waits for the
        /// UI thread, so the fragments arrive in that order. The debug line below also records
        /// AcuStatus and the card number, which the text box leaves out.
        /// </summary>
        private void OnDoorEvent(object sender, DoorEventArgs e)
        {
            txtEventLog.Invoke(new Action(delegate { txtEventLog.Text += "ONDOOREVENT--- Event: " + e.myEvent.EventDateTime.ToString(); }));
            txtEventLog.Invoke(new Action(delegate { txtEventLog.Text += ", User ID: " + e.myEvent.UserId.ToString(); }));
            txtEventLog.Invoke(new Action(delegate { txtEventLog.Text += ", Username: " + e.myEvent.Username; }));
            txtEventLog.Invoke(new Action(delegate { txtEventLog.Text += ", Door Address: " + e.myEvent.Address.ToString(); }));
            txtEventLog.Invoke(new Action(delegate { txtEventLog.Text += ", Sub Address: " + e.myEvent.SubAddress.ToString(); }));
            txtEventLog.Invoke(new Action(delegate { txtEventLog.Text += ", Event Type: " + e.myEvent.EventType.ToString(); }));
            txtEventLog.Invoke(new Action(delegate { txtEventLog.Text += ", Event Desc: " + e.myEvent.EventDescription; }));
            txtEventLog.Invoke(new Action(() => txtEventLog.Text += Environment.NewLine));

            Debug.WriteLine("ONDOOREVENT--- AcuStatus: " + e.myEvent.AcuStatus.ToString() + ", Event Type: " + e.myEvent.EventType.ToString() + ", Card No: " + e.myEvent.CardNumber.ToString() + ", User ID: " + e.myEvent.UserId.ToString() + ", Username: " + e.myEvent.Username + ", Door Address: " + e.myEvent.Address.ToString() + ", Sub Address: " + e.myEvent.SubAddress.ToString() + ", Event DateTime: " + e.myEvent.EventDateTime.ToString());
        }

        /// <summary>
        /// Opens OriginalTestDoor as a separate, non-modal window, so this form stays usable.
        /// </summary>
        private void btnSwap_Click(object sender, EventArgs e)
        {
            OriginalTestDoor frm = new OriginalTestDoor();
            frm.Show();
        }

        private void btnOpenDoor_Click(object sender, EventArgs e)
        {
            // Uses the three-argument OpenDoor overload for user 4086. The scan box and the admin
            // button pass only the door and the name.
            if (paxtonNet2OperatorAccount.OpenDoor(4086, SilverCaseDoorId, TestPersonName))
            {
                Debug.WriteLine("Door opened");
            }
            else
            {
                Debug.WriteLine("Door could not be opened");
            }
        }

        private void btnCloseDoor_Click(object sender, EventArgs e)
        {

        }

        private void btnDeleteUser_Click(object sender, EventArgs e)
        {

        }

        private void btnGetListOfDoors_Click(object sender, EventArgs e)
        {
            // An empty list prints one message that covers both a failed request and a server with
            // no doors.
            List<Door> doors = paxtonNet2OperatorAccount.GetListOfDoors();
            if (doors.Count > 0)
            {
                foreach (Door door in doors)
                {
                    Debug.WriteLine("DOOR FOUND --- Paxton Internal ID: " + door.DatabaseId.ToString() + ", Door Address: " + door.DeviceId.ToString() + ", Door Name: " + door.Name);
                }
            }
            else
            {
                Debug.WriteLine("Could not get a list of doors / no doors exist in Paxton");
            }


        }

        private void btnGetListOfUsers_Click(object sender, EventArgs e)
        {
            // Prints each user's internal id, names and active flag, or a single message when the
            // list is empty.
            List<User> users = paxtonNet2OperatorAccount.GetUsers(true);
            if (users.Count > 0)
            {
                foreach(User user in users)
                {
                    Debug.WriteLine("USER FOUND --- Paxton Internal ID: " + user.Id.ToString() + ", FirstName: " + user.FirstName + ", Surname: " + user.Surname + ", Active: " + user.ActiveAccount.ToString());
                }
            }
            else
            {
                Debug.WriteLine("Could not get a list of users / no users exist in Paxton");
            }
            
        }

        private void btnAddTokenToUser_Click(object sender, EventArgs e)
        {
            // User id, card number and token type are fixed values, so every click sends the same
            // request.
            int userId = 4023;
            int cardNo = 12345678;
            int tokenType = 0;

            if (paxtonNet2OperatorAccount.AddTokenToUser(userId, cardNo, tokenType))
            {
                Debug.WriteLine("Token ID " + cardNo.ToString() + " with Token Type " + tokenType.ToString() + " added to User " + userId.ToString() + " successfully");
            }
            else
            {
                Debug.WriteLine("Token ID " + cardNo.ToString() + " with Token Type " + tokenType.ToString() + " failed to be added to User " + userId.ToString());
            }
        }

        private void btnDeleteToken_Click(object sender, EventArgs e)
        {
            // Removal is by token number alone; no user id is passed, unlike the add handler
            // above.
            int TOKEN_ID_TO_REMOVE = 12345678;

            if (paxtonNet2OperatorAccount.DeleteTokenFromUser(TOKEN_ID_TO_REMOVE))
            {
                Debug.WriteLine("Token " + TOKEN_ID_TO_REMOVE.ToString() + " was successfully removed");
            }
            else
            {
                Debug.WriteLine("Token " + TOKEN_ID_TO_REMOVE.ToString() + " could not be removed / does not exist");
            }
        }

        private void btnAddUser_Click(object sender, EventArgs e)
        {
            // Builds a sample User with a fixed token number and type. EndDate is
            // DateTime.MinValue, the earliest DateTime value.
            User u = new User()
            {
                FirstName = "Pat123",
                MiddleName = "Lee",
                Surname = "Example",
                PinCode = "1239",
                StartDate = DateTime.Now,
                EndDate = DateTime.MinValue,
                TokenId = 12345679,
                TokenTypeId = 6,
                ActiveAccount = true,
            };
        }

        private void txtScanCard_KeyPress(object sender, KeyPressEventArgs e)
        {
            // Keys.Enter is the carriage return that Enter sends. The typed card text is
            // never read: any Enter opens the door with the two-argument overload.
            if (e.KeyChar == (char)Keys.Enter)
            {
                if (paxtonNet2OperatorAccount.OpenDoor(SilverCaseDoorId, TestPersonName))
                {
                    Debug.WriteLine("Door opened");
                }
                else
                {
                    Debug.WriteLine("Door could not be opened");
                }

            }
        }

        private void btnImportInventryUsers_Click(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Makes the same two-argument OpenDoor call as the scan box.
        /// </summary>
        private void btnOpenDoorAdmin_Click(object sender, EventArgs e)
        {
            if (paxtonNet2OperatorAccount.OpenDoor(SilverCaseDoorId, TestPersonName))
            {
                Debug.WriteLine("Door opened");
            }
            else
            {
                Debug.WriteLine("Door could not be opened");
            }
        }

        private void btnReadEventLog_Click(object sender, EventArgs e)
        {
        }

        private void btnClearLog_Click(object sender, EventArgs e)
        {
            // Only clears the box; door events keep appending to it afterwards.
            txtEventLog.Text = "";
        }

        private void btnPaxtonVisitorAccounts_Click(object sender, EventArgs e)
        {
            // Prints each visitor account with its expiry as a short date in the current culture.
            var visitorAccountList = paxtonNet2OperatorAccount.GetVisitorAccounts();

            foreach (User user in visitorAccountList)
            {
                Debug.WriteLine("VISITOR ACCOUNT FOUND --- Paxton Internal ID: " + user.Id.ToString() + ", FirstName: " + user.FirstName + ", Surname: " + user.Surname + ", Expiry Date: " + user.EndDate.ToShortDateString());
            }
        }

        /// <summary>
        /// Value type holding a visitor's id, name, provider id and visitor account id. Because it
        /// is a struct, List.Find returns default(fakeUser) when nothing matches: both strings are
        /// null and both ints are 0.
        /// </summary>
        struct fakeUser
        {
            public string ID;
            public string Name;
            public int DAC_ProviderID;
            public int DAC_VisitorID;
        }



        private void btnLoadVisitorCardOverview_Click(object sender, EventArgs e)
        {
            // Rows are collected in this plain list, and the grid below is bound to this list
            // directly.
            var localVisitorBoundList = new List<DAC_VisitorCardAssignment>();

            //All visitor accounts in Paxton
            var visitorAccountList = paxtonNet2OperatorAccount.GetVisitorAccounts();

            // Starts empty and nothing in this handler adds to it, so every lookup below returns
            // default(fakeUser).
            var fakeDbUsers = new List<fakeUser>();

            // The BindingList is built around the same list before the loop, so rows added below
            // are visible through it, although adding to the inner list raises no change events.
            visitorBoundList = new BindingList<DAC_VisitorCardAssignment>(localVisitorBoundList);

            foreach (var userAccount in visitorAccountList)
            {
                // Matches a row to the account by comparing DAC_VisitorID with the account's Id.
                // With no match, p keeps the default values described on fakeUser.
                var p = fakeDbUsers.Find(x => x.DAC_VisitorID == userAccount.Id);

                // The ?? operator turns null strings into "". For example,
                // account Id 12 with a null Surname and no match gives DAC_DoorProviderID 0,
                // DAC_AccountID 12, and "" for AccountName, VisitorID and VisitorName.
                localVisitorBoundList.Add(new DAC_VisitorCardAssignment
                {
                    DAC_DoorProviderID = p.DAC_ProviderID,
                    DAC_AccountID = userAccount.Id,
                    DAC_AccountName = userAccount.Surname ?? "",
                    VisitorID = p.ID ?? "",
                    VisitorName = p.Name ?? ""
                });
            }

            // Generates one column per public property of DAC_VisitorCardAssignment. Since the
            // source is a plain List, the grid does not see rows added to it later.
            dgvVisitorCardOverview.AutoGenerateColumns = true;
            dgvVisitorCardOverview.DataSource = localVisitorBoundList;

            MessageBox.Show("You would then look at DoorAccessControlUser table and match entries with pulled Door Provider data (displayed now)");
        }

        private void btnRemoveCardFromUser_Click(object sender, EventArgs e)
        {

        }

        private void btnAssignVisitorCardToVisitor_Click(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// One row of the visitor card overview grid. Property names become the generated column
        /// headers.
        /// </summary>
        private class DAC_VisitorCardAssignment
        {
            
            public int DAC_DoorProviderID { get; set; }

            public int DAC_AccountID { get; set; }
            public string DAC_AccountName { get; set; }

            public string VisitorID { get; set; }
            public string VisitorName { get; set; }
        }

        /// <summary>
        /// Environment.Exit ends the whole process, including any window opened through btnSwap. If
        /// Exit throws, for example when the caller lacks permission, Application.Exit closes the
        /// application's forms instead.
        /// </summary>
        private void TestDoorNewForm_FormClosed(object sender, FormClosedEventArgs e)
        {
            try
            {
                Environment.Exit(0);
            }
            catch (Exception)
            {
                Application.Exit();
            }
        }

        /// <summary>
        /// Prints each access level as "id: name".
        /// </summary>
        private void btnGetAccessLevels_Click(object sender, EventArgs e)
        {
            var accessLevels = paxtonNet2OperatorAccount.GetAccessLevels();

            foreach(var accessLevel in accessLevels)
            {
                Debug.WriteLine(accessLevel.ID.ToString() + ": " + accessLevel.Name);
            }
        }

        private void btnCreateDepartment_Click(object sender, EventArgs e)
        {
            // The department is named from the text box as typed, with no trimming or empty check.
            // The returned status is printed through ToString.
            var depStatus = paxtonNet2OperatorAccount.CreateDepartment(txtDepartmentName.Text);

            Debug.WriteLine("Department created: " + depStatus.ToString());
        }

        private void btnGetDepartments_Click(object sender, EventArgs e)
        {
            // Prints each department as "id: name".
            var departments = paxtonNet2OperatorAccount.GetDepartments();

            foreach (var department in departments)
            {
                Debug.WriteLine(department.ID.ToString() + ": " + department.Name);
            }
        }

        private void btnCreateVisitorAccounts_Click(object sender, EventArgs e)
        {
        }

        private void TestDoorNewForm_Load(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// The query returns each staff row that has at least one ScanInfo row, because of the
        /// inner join. The left join adds the matching DoorAccessControlUserId, or DBNull when
        /// there is none. DISTINCT merges duplicates caused by several scans, but a staff member
        /// linked to two door users still gives two rows. Any exception is shown in a message box.
        /// </summary>
        private void GetListOfInventryUsersWithActionForPaxton()
        {
            try
            {
                SqlConnection thisConnection = new SqlConnection();
                thisConnection.ConnectionString = System.Configuration.ConfigurationManager.ConnectionStrings["InventryDatabase"].ConnectionString;
                // The using block disposes the connection when the block ends, including when the
                // query throws.
                using (thisConnection)
                {
                    string thisCommText = "select distinct DBS.ID, DBS.FirstName, DBS.MiddleName, DBS.Surname, DBS.EnableRecord, DoorAccessControlUser.DoorAccessControlUserId from DBS INNER JOIN ScanInfo on DBS.ID = ScanInfo.SystemID LEFT JOIN DoorAccessControlUser on DBS.ID = DoorAccessControlUser.InventryUserId order by firstname, surname";
                    SqlCommand thisCommand = new SqlCommand(thisCommText, thisConnection);

                    thisConnection.Open();

                    SqlDataReader thisDataReader = thisCommand.ExecuteReader();

                    // The grid is replaced only when rows come back. An empty result leaves
                    // whatever the grid showed before and just writes a debug message.
                    if (thisDataReader.HasRows)
                    {
                        DataTable dt = new DataTable();
                        // DataTable.Load reads the whole result, so the reader has no rows left by
                        // the time it is closed below.
                        dt.Load(thisDataReader);

                        dgvInventryUsers.DataSource = dt;
                    }
                    else
                    {
                        Debug.WriteLine("No rows found.");
                    }
                    thisDataReader.Close();
                }
            }
            catch (Exception ex)
            {
                System.Windows.Forms.MessageBox.Show(ex.Message);
            }

        }

        private void btnGetInventryStaff_Click(object sender, EventArgs e)
        {
            // Same query as above; it can be run again at any time to refresh the staff grid.
            GetListOfInventryUsersWithActionForPaxton();
        }

        private void btnPushToPaxton_Click(object sender, EventArgs e)
        {
        }

        private void btnGetDoorAccessUserList_Click(object sender, EventArgs e)
        {
            
        }

        private void btnSavePaxtonSettings_Click(object sender, EventArgs e)
        {
            // Writes four named settings through the settings API, using the same host, port and
            // user name the constructor connects with. All values are passed as strings, so the
            // port is sent as the text "8025". These calls need networkInfo to have been filled by
            // NetworkInfoSetup.
            ClientFunctions.SetSetting(networkInfo, "<DAC_PaxtonNet2RemoteHost>", "doorserver.example");
            ClientFunctions.SetSetting(networkInfo, "<DAC_PaxtonNet2Port>", "8025");
            ClientFunctions.SetSetting(networkInfo, "<DAC_PaxtonNet2Username>", "operator");
            ClientFunctions.SetSetting(networkInfo, "<DAC_PaxtonNet2Password>", "<password>");
        }

        private void btnEnableUser_Click(object sender, EventArgs e)
        {
            // Enables the door-server user with fixed id 6477. The call's result is not checked.
            paxtonNet2OperatorAccount.EnableUserInDoorAccessDatabase(6477);
        }

        private void btnDisableUser_Click(object sender, EventArgs e)
        {
            // Disables the same fixed user id that the enable button uses.
            paxtonNet2OperatorAccount.DisableUserFromDoorAccessDatabase(6477);
        }

        /// <summary>
        /// Disposes the components container, which holds bindingSource1. The base call then
        /// disposes the form and its child controls.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Creates every control, lays them out and attaches each Click, KeyPress, FormClosed and
        /// Load handler. BeginInit and SuspendLayout at the start are paired with EndInit and
        /// ResumeLayout at the end. The constructor calls this first because everything after it
        /// uses these controls.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.btnOpenDoor = new System.Windows.Forms.Button();
            this.btnCloseDoor = new System.Windows.Forms.Button();
            this.btnDeleteUser = new System.Windows.Forms.Button();
            this.btnSwap = new System.Windows.Forms.Button();
            this.btnGetListOfDoors = new System.Windows.Forms.Button();
            this.btnGetListOfUsers = new System.Windows.Forms.Button();
            this.btnAddTokenToUser = new System.Windows.Forms.Button();
            this.btnDeleteToken = new System.Windows.Forms.Button();
            this.btnAddUser = new System.Windows.Forms.Button();
            this.label2 = new System.Windows.Forms.Label();
            this.txtScanCard = new System.Windows.Forms.TextBox();
            this.btnImportInventryUsers = new System.Windows.Forms.Button();
            this.btnOpenDoorAdmin = new System.Windows.Forms.Button();
            this.btnReadEventLog = new System.Windows.Forms.Button();
            this.txtEventLog = new System.Windows.Forms.TextBox();
            this.btnClearLog = new System.Windows.Forms.Button();
            this.btnPaxtonVisitorAccounts = new System.Windows.Forms.Button();
            this.btnLoadVisitorCardOverview = new System.Windows.Forms.Button();
            this.bindingSource1 = new System.Windows.Forms.BindingSource(this.components);
            this.dgvVisitorCardOverview = new System.Windows.Forms.DataGridView();
            this.btnRemoveCardFromUser = new System.Windows.Forms.Button();
            this.btnAssignVisitorCardToVisitor = new System.Windows.Forms.Button();
            this.drpVisitorList = new System.Windows.Forms.ComboBox();
            this.btnGetAccessLevels = new System.Windows.Forms.Button();
            this.dtpDate = new System.Windows.Forms.DateTimePicker();
            this.dtpTime = new System.Windows.Forms.DateTimePicker();
            this.drpAccessLevels = new System.Windows.Forms.ComboBox();
            this.tabControl1 = new System.Windows.Forms.TabControl();
            this.tabPage1 = new System.Windows.Forms.TabPage();
            this.tabPage2 = new System.Windows.Forms.TabPage();
            this.numAccessLevelID = new System.Windows.Forms.NumericUpDown();
            this.numDepartmentID = new System.Windows.Forms.NumericUpDown();
            this.btnGetDepartments = new System.Windows.Forms.Button();
            this.txtVisitorName = new System.Windows.Forms.TextBox();
            this.numVisitorAccountAmount = new System.Windows.Forms.NumericUpDown();
            this.txtDepartmentName = new System.Windows.Forms.TextBox();
            this.btnCreateVisitorAccounts = new System.Windows.Forms.Button();
            this.btnCreateDepartment = new System.Windows.Forms.Button();
            this.dgvInventryUsers = new System.Windows.Forms.DataGridView();
            this.btnGetInventryStaff = new System.Windows.Forms.Button();
            this.btnPushToPaxton = new System.Windows.Forms.Button();
            this.btnGetDoorAccessUserList = new System.Windows.Forms.Button();
            this.btnSavePaxtonSettings = new System.Windows.Forms.Button();
            this.btnEnableUser = new System.Windows.Forms.Button();
            this.btnDisableUser = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.bindingSource1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dgvVisitorCardOverview)).BeginInit();
            this.tabControl1.SuspendLayout();
            this.tabPage1.SuspendLayout();
            this.tabPage2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numAccessLevelID)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numDepartmentID)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numVisitorAccountAmount)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dgvInventryUsers)).BeginInit();
            this.SuspendLayout();
            // 
            // btnOpenDoor
            // 
            this.btnOpenDoor.Location = new System.Drawing.Point(813, 207);
            this.btnOpenDoor.Name = "btnOpenDoor";
            this.btnOpenDoor.Size = new System.Drawing.Size(150, 59);
            this.btnOpenDoor.TabIndex = 0;
            this.btnOpenDoor.Text = "Open Door";
            this.btnOpenDoor.UseVisualStyleBackColor = true;
            this.btnOpenDoor.Click += new System.EventHandler(this.btnOpenDoor_Click);
            // 
            // btnCloseDoor
            // 
            this.btnCloseDoor.Location = new System.Drawing.Point(813, 272);
            this.btnCloseDoor.Name = "btnCloseDoor";
            this.btnCloseDoor.Size = new System.Drawing.Size(150, 59);
            this.btnCloseDoor.TabIndex = 1;
            this.btnCloseDoor.Text = "Close Door";
            this.btnCloseDoor.UseVisualStyleBackColor = true;
            this.btnCloseDoor.Click += new System.EventHandler(this.btnCloseDoor_Click);
            // 
            // btnDeleteUser
            // 
            this.btnDeleteUser.Location = new System.Drawing.Point(969, 272);
            this.btnDeleteUser.Name = "btnDeleteUser";
            this.btnDeleteUser.Size = new System.Drawing.Size(150, 59);
            this.btnDeleteUser.TabIndex = 2;
            this.btnDeleteUser.Text = "Delete User";
            this.btnDeleteUser.UseVisualStyleBackColor = true;
            this.btnDeleteUser.Click += new System.EventHandler(this.btnDeleteUser_Click);
            // 
            // btnSwap
            // 
            this.btnSwap.Location = new System.Drawing.Point(1437, 142);
            this.btnSwap.Name = "btnSwap";
            this.btnSwap.Size = new System.Drawing.Size(150, 59);
            this.btnSwap.TabIndex = 38;
            this.btnSwap.Text = "Open Other Form";
            this.btnSwap.UseVisualStyleBackColor = true;
            this.btnSwap.Click += new System.EventHandler(this.btnSwap_Click);
            // 
            // btnGetListOfDoors
            // 
            this.btnGetListOfDoors.Location = new System.Drawing.Point(813, 142);
            this.btnGetListOfDoors.Name = "btnGetListOfDoors";
            this.btnGetListOfDoors.Size = new System.Drawing.Size(150, 59);
            this.btnGetListOfDoors.TabIndex = 39;
            this.btnGetListOfDoors.Text = "Get List Of Doors";
            this.btnGetListOfDoors.UseVisualStyleBackColor = true;
            this.btnGetListOfDoors.Click += new System.EventHandler(this.btnGetListOfDoors_Click);
            // 
            // btnGetListOfUsers
            // 
            this.btnGetListOfUsers.Location = new System.Drawing.Point(969, 142);
            this.btnGetListOfUsers.Name = "btnGetListOfUsers";
            this.btnGetListOfUsers.Size = new System.Drawing.Size(150, 59);
            this.btnGetListOfUsers.TabIndex = 40;
            this.btnGetListOfUsers.Text = "Get List Of Users";
            this.btnGetListOfUsers.UseVisualStyleBackColor = true;
            this.btnGetListOfUsers.Click += new System.EventHandler(this.btnGetListOfUsers_Click);
            // 
            // btnAddTokenToUser
            // 
            this.btnAddTokenToUser.Location = new System.Drawing.Point(1125, 142);
            this.btnAddTokenToUser.Name = "btnAddTokenToUser";
            this.btnAddTokenToUser.Size = new System.Drawing.Size(150, 59);
            this.btnAddTokenToUser.TabIndex = 41;
            this.btnAddTokenToUser.Text = "Add Token To User";
            this.btnAddTokenToUser.UseVisualStyleBackColor = true;
            this.btnAddTokenToUser.Click += new System.EventHandler(this.btnAddTokenToUser_Click);
            // 
            // btnDeleteToken
            // 
            this.btnDeleteToken.Location = new System.Drawing.Point(1125, 207);
            this.btnDeleteToken.Name = "btnDeleteToken";
            this.btnDeleteToken.Size = new System.Drawing.Size(150, 59);
            this.btnDeleteToken.TabIndex = 42;
            this.btnDeleteToken.Text = "Delete Token";
            this.btnDeleteToken.UseVisualStyleBackColor = true;
            this.btnDeleteToken.Click += new System.EventHandler(this.btnDeleteToken_Click);
            // 
            // btnAddUser
            // 
            this.btnAddUser.Location = new System.Drawing.Point(969, 207);
            this.btnAddUser.Name = "btnAddUser";
            this.btnAddUser.Size = new System.Drawing.Size(150, 59);
            this.btnAddUser.TabIndex = 43;
            this.btnAddUser.Text = "Add User";
            this.btnAddUser.UseVisualStyleBackColor = true;
            this.btnAddUser.Click += new System.EventHandler(this.btnAddUser_Click);
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Enabled = false;
            this.label2.Location = new System.Drawing.Point(1308, 410);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(98, 13);
            this.label2.TabIndex = 45;
            this.label2.Text = "Scan Inventry Card";
            // 
            // txtScanCard
            // 
            this.txtScanCard.Font = new System.Drawing.Font("Microsoft Sans Serif", 32F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtScanCard.Location = new System.Drawing.Point(1311, 426);
            this.txtScanCard.Name = "txtScanCard";
            this.txtScanCard.Size = new System.Drawing.Size(262, 56);
            this.txtScanCard.TabIndex = 44;
            this.txtScanCard.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtScanCard_KeyPress);
            // 
            // btnImportInventryUsers
            // 
            this.btnImportInventryUsers.Location = new System.Drawing.Point(1281, 207);
            this.btnImportInventryUsers.Name = "btnImportInventryUsers";
            this.btnImportInventryUsers.Size = new System.Drawing.Size(150, 59);
            this.btnImportInventryUsers.TabIndex = 46;
            this.btnImportInventryUsers.Text = "Import Inventry Users";
            this.btnImportInventryUsers.UseVisualStyleBackColor = true;
            this.btnImportInventryUsers.Click += new System.EventHandler(this.btnImportInventryUsers_Click);
            // 
            // btnOpenDoorAdmin
            // 
            this.btnOpenDoorAdmin.Location = new System.Drawing.Point(1281, 142);
            this.btnOpenDoorAdmin.Name = "btnOpenDoorAdmin";
            this.btnOpenDoorAdmin.Size = new System.Drawing.Size(150, 59);
            this.btnOpenDoorAdmin.TabIndex = 47;
            this.btnOpenDoorAdmin.Text = "Open Door With System Account Only";
            this.btnOpenDoorAdmin.UseVisualStyleBackColor = true;
            this.btnOpenDoorAdmin.Click += new System.EventHandler(this.btnOpenDoorAdmin_Click);
            // 
            // btnReadEventLog
            // 
            this.btnReadEventLog.Location = new System.Drawing.Point(324, 142);
            this.btnReadEventLog.Name = "btnReadEventLog";
            this.btnReadEventLog.Size = new System.Drawing.Size(150, 59);
            this.btnReadEventLog.TabIndex = 49;
            this.btnReadEventLog.Text = "Read Event Log";
            this.btnReadEventLog.UseVisualStyleBackColor = true;
            this.btnReadEventLog.Click += new System.EventHandler(this.btnReadEventLog_Click);
            // 
            // txtEventLog
            // 
            this.txtEventLog.Location = new System.Drawing.Point(324, 12);
            this.txtEventLog.Multiline = true;
            this.txtEventLog.Name = "txtEventLog";
            this.txtEventLog.ScrollBars = System.Windows.Forms.ScrollBars.Both;
            this.txtEventLog.Size = new System.Drawing.Size(1270, 124);
            this.txtEventLog.TabIndex = 50;
            // 
            // btnClearLog
            // 
            this.btnClearLog.Location = new System.Drawing.Point(480, 142);
            this.btnClearLog.Name = "btnClearLog";
            this.btnClearLog.Size = new System.Drawing.Size(150, 59);
            this.btnClearLog.TabIndex = 51;
            this.btnClearLog.Text = "Clear Log";
            this.btnClearLog.UseVisualStyleBackColor = true;
            this.btnClearLog.Click += new System.EventHandler(this.btnClearLog_Click);
            // 
            // btnPaxtonVisitorAccounts
            // 
            this.btnPaxtonVisitorAccounts.Location = new System.Drawing.Point(6, 6);
            this.btnPaxtonVisitorAccounts.Name = "btnPaxtonVisitorAccounts";
            this.btnPaxtonVisitorAccounts.Size = new System.Drawing.Size(150, 59);
            this.btnPaxtonVisitorAccounts.TabIndex = 52;
            this.btnPaxtonVisitorAccounts.Text = "Get List Of Visitor Accounts";
            this.btnPaxtonVisitorAccounts.UseVisualStyleBackColor = true;
            this.btnPaxtonVisitorAccounts.Click += new System.EventHandler(this.btnPaxtonVisitorAccounts_Click);
            // 
            // btnLoadVisitorCardOverview
            // 
            this.btnLoadVisitorCardOverview.Location = new System.Drawing.Point(6, 71);
            this.btnLoadVisitorCardOverview.Name = "btnLoadVisitorCardOverview";
            this.btnLoadVisitorCardOverview.Size = new System.Drawing.Size(150, 59);
            this.btnLoadVisitorCardOverview.TabIndex = 54;
            this.btnLoadVisitorCardOverview.Text = "Load Visitor Card Overview";
            this.btnLoadVisitorCardOverview.UseVisualStyleBackColor = true;
            this.btnLoadVisitorCardOverview.Click += new System.EventHandler(this.btnLoadVisitorCardOverview_Click);
            // 
            // dgvVisitorCardOverview
            // 
            this.dgvVisitorCardOverview.AllowUserToAddRows = false;
            this.dgvVisitorCardOverview.AllowUserToDeleteRows = false;
            this.dgvVisitorCardOverview.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
            this.dgvVisitorCardOverview.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvVisitorCardOverview.Location = new System.Drawing.Point(162, 6);
            this.dgvVisitorCardOverview.Name = "dgvVisitorCardOverview";
            this.dgvVisitorCardOverview.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvVisitorCardOverview.Size = new System.Drawing.Size(912, 224);
            this.dgvVisitorCardOverview.TabIndex = 55;
            // 
            // btnRemoveCardFromUser
            // 
            this.btnRemoveCardFromUser.Location = new System.Drawing.Point(924, 245);
            this.btnRemoveCardFromUser.Name = "btnRemoveCardFromUser";
            this.btnRemoveCardFromUser.Size = new System.Drawing.Size(150, 59);
            this.btnRemoveCardFromUser.TabIndex = 56;
            this.btnRemoveCardFromUser.Text = "Remove Card From User";
            this.btnRemoveCardFromUser.UseVisualStyleBackColor = true;
            this.btnRemoveCardFromUser.Click += new System.EventHandler(this.btnRemoveCardFromUser_Click);
            // 
            // btnAssignVisitorCardToVisitor
            // 
            this.btnAssignVisitorCardToVisitor.Location = new System.Drawing.Point(162, 246);
            this.btnAssignVisitorCardToVisitor.Name = "btnAssignVisitorCardToVisitor";
            this.btnAssignVisitorCardToVisitor.Size = new System.Drawing.Size(150, 59);
            this.btnAssignVisitorCardToVisitor.TabIndex = 57;
            this.btnAssignVisitorCardToVisitor.Text = "Assign Card To User";
            this.btnAssignVisitorCardToVisitor.UseVisualStyleBackColor = true;
            this.btnAssignVisitorCardToVisitor.Click += new System.EventHandler(this.btnAssignVisitorCardToVisitor_Click);
            // 
            // drpVisitorList
            // 
            this.drpVisitorList.FormattingEnabled = true;
            this.drpVisitorList.Location = new System.Drawing.Point(318, 266);
            this.drpVisitorList.Name = "drpVisitorList";
            this.drpVisitorList.Size = new System.Drawing.Size(177, 21);
            this.drpVisitorList.TabIndex = 58;
            // 
            // btnGetAccessLevels
            // 
            this.btnGetAccessLevels.Location = new System.Drawing.Point(6, 90);
            this.btnGetAccessLevels.Name = "btnGetAccessLevels";
            this.btnGetAccessLevels.Size = new System.Drawing.Size(368, 36);
            this.btnGetAccessLevels.TabIndex = 59;
            this.btnGetAccessLevels.Text = "Get List Of Access Levels (false step)";
            this.btnGetAccessLevels.UseVisualStyleBackColor = true;
            this.btnGetAccessLevels.Click += new System.EventHandler(this.btnGetAccessLevels_Click);
            // 
            // dtpDate
            // 
            this.dtpDate.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.dtpDate.Location = new System.Drawing.Point(501, 266);
            this.dtpDate.Name = "dtpDate";
            this.dtpDate.Size = new System.Drawing.Size(94, 20);
            this.dtpDate.TabIndex = 60;
            // 
            // dtpTime
            // 
            this.dtpTime.Format = System.Windows.Forms.DateTimePickerFormat.Time;
            this.dtpTime.Location = new System.Drawing.Point(601, 266);
            this.dtpTime.Name = "dtpTime";
            this.dtpTime.ShowUpDown = true;
            this.dtpTime.Size = new System.Drawing.Size(94, 20);
            this.dtpTime.TabIndex = 61;
            // 
            // drpAccessLevels
            // 
            this.drpAccessLevels.FormattingEnabled = true;
            this.drpAccessLevels.Location = new System.Drawing.Point(701, 265);
            this.drpAccessLevels.Name = "drpAccessLevels";
            this.drpAccessLevels.Size = new System.Drawing.Size(171, 21);
            this.drpAccessLevels.TabIndex = 62;
            // 
            // tabControl1
            // 
            this.tabControl1.Controls.Add(this.tabPage1);
            this.tabControl1.Controls.Add(this.tabPage2);
            this.tabControl1.Location = new System.Drawing.Point(178, 395);
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndex = 0;
            this.tabControl1.Size = new System.Drawing.Size(1088, 404);
            this.tabControl1.TabIndex = 63;
            // 
            // tabPage1
            // 
            this.tabPage1.BackColor = System.Drawing.Color.AliceBlue;
            this.tabPage1.Controls.Add(this.btnPaxtonVisitorAccounts);
            this.tabPage1.Controls.Add(this.drpAccessLevels);
            this.tabPage1.Controls.Add(this.btnLoadVisitorCardOverview);
            this.tabPage1.Controls.Add(this.dtpTime);
            this.tabPage1.Controls.Add(this.dgvVisitorCardOverview);
            this.tabPage1.Controls.Add(this.dtpDate);
            this.tabPage1.Controls.Add(this.btnRemoveCardFromUser);
            this.tabPage1.Controls.Add(this.btnAssignVisitorCardToVisitor);
            this.tabPage1.Controls.Add(this.drpVisitorList);
            this.tabPage1.Location = new System.Drawing.Point(4, 22);
            this.tabPage1.Name = "tabPage1";
            this.tabPage1.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage1.Size = new System.Drawing.Size(1080, 378);
            this.tabPage1.TabIndex = 0;
            this.tabPage1.Text = "VISITOR EXAMPLE";
            // 
            // tabPage2
            // 
            this.tabPage2.BackColor = System.Drawing.Color.Beige;
            this.tabPage2.Controls.Add(this.numAccessLevelID);
            this.tabPage2.Controls.Add(this.btnGetAccessLevels);
            this.tabPage2.Controls.Add(this.numDepartmentID);
            this.tabPage2.Controls.Add(this.btnGetDepartments);
            this.tabPage2.Controls.Add(this.txtVisitorName);
            this.tabPage2.Controls.Add(this.numVisitorAccountAmount);
            this.tabPage2.Controls.Add(this.txtDepartmentName);
            this.tabPage2.Controls.Add(this.btnCreateVisitorAccounts);
            this.tabPage2.Controls.Add(this.btnCreateDepartment);
            this.tabPage2.Location = new System.Drawing.Point(4, 22);
            this.tabPage2.Name = "tabPage2";
            this.tabPage2.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage2.Size = new System.Drawing.Size(1080, 378);
            this.tabPage2.TabIndex = 1;
            this.tabPage2.Text = "ENGINEER SETUP TOOLS";
            // 
            // numAccessLevelID
            // 
            this.numAccessLevelID.Location = new System.Drawing.Point(380, 100);
            this.numAccessLevelID.Name = "numAccessLevelID";
            this.numAccessLevelID.Size = new System.Drawing.Size(45, 20);
            this.numAccessLevelID.TabIndex = 66;
            this.numAccessLevelID.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // numDepartmentID
            // 
            this.numDepartmentID.Location = new System.Drawing.Point(380, 58);
            this.numDepartmentID.Name = "numDepartmentID";
            this.numDepartmentID.Size = new System.Drawing.Size(45, 20);
            this.numDepartmentID.TabIndex = 65;
            this.numDepartmentID.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // btnGetDepartments
            // 
            this.btnGetDepartments.Location = new System.Drawing.Point(6, 48);
            this.btnGetDepartments.Name = "btnGetDepartments";
            this.btnGetDepartments.Size = new System.Drawing.Size(368, 36);
            this.btnGetDepartments.TabIndex = 64;
            this.btnGetDepartments.Text = "Get List Of Departments (false step)";
            this.btnGetDepartments.UseVisualStyleBackColor = true;
            this.btnGetDepartments.Click += new System.EventHandler(this.btnGetDepartments_Click);
            // 
            // txtVisitorName
            // 
            this.txtVisitorName.Location = new System.Drawing.Point(380, 141);
            this.txtVisitorName.MaxLength = 30;
            this.txtVisitorName.Name = "txtVisitorName";
            this.txtVisitorName.Size = new System.Drawing.Size(154, 20);
            this.txtVisitorName.TabIndex = 58;
            this.txtVisitorName.Text = "Visitor";
            // 
            // numVisitorAccountAmount
            // 
            this.numVisitorAccountAmount.Location = new System.Drawing.Point(540, 141);
            this.numVisitorAccountAmount.Name = "numVisitorAccountAmount";
            this.numVisitorAccountAmount.Size = new System.Drawing.Size(45, 20);
            this.numVisitorAccountAmount.TabIndex = 57;
            this.numVisitorAccountAmount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.numVisitorAccountAmount.Value = new decimal(new int[] {
            1,
            0,
            0,
            0});
            // 
            // txtDepartmentName
            // 
            this.txtDepartmentName.Location = new System.Drawing.Point(380, 15);
            this.txtDepartmentName.Name = "txtDepartmentName";
            this.txtDepartmentName.Size = new System.Drawing.Size(205, 20);
            this.txtDepartmentName.TabIndex = 56;
            this.txtDepartmentName.Text = "InVentry Visitor Accounts";
            // 
            // btnCreateVisitorAccounts
            // 
            this.btnCreateVisitorAccounts.Location = new System.Drawing.Point(6, 132);
            this.btnCreateVisitorAccounts.Name = "btnCreateVisitorAccounts";
            this.btnCreateVisitorAccounts.Size = new System.Drawing.Size(368, 36);
            this.btnCreateVisitorAccounts.TabIndex = 55;
            this.btnCreateVisitorAccounts.Text = "Bulk Create Visitor Accounts";
            this.btnCreateVisitorAccounts.UseVisualStyleBackColor = true;
            this.btnCreateVisitorAccounts.Click += new System.EventHandler(this.btnCreateVisitorAccounts_Click);
            // 
            // btnCreateDepartment
            // 
            this.btnCreateDepartment.Location = new System.Drawing.Point(6, 6);
            this.btnCreateDepartment.Name = "btnCreateDepartment";
            this.btnCreateDepartment.Size = new System.Drawing.Size(368, 36);
            this.btnCreateDepartment.TabIndex = 53;
            this.btnCreateDepartment.Text = "Create \"InVentry Visitor Accounts\" Department in Paxton";
            this.btnCreateDepartment.UseVisualStyleBackColor = true;
            this.btnCreateDepartment.Click += new System.EventHandler(this.btnCreateDepartment_Click);
            // 
            // dgvInventryUsers
            // 
            this.dgvInventryUsers.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvInventryUsers.Location = new System.Drawing.Point(168, 207);
            this.dgvInventryUsers.Name = "dgvInventryUsers";
            this.dgvInventryUsers.Size = new System.Drawing.Size(618, 158);
            this.dgvInventryUsers.TabIndex = 64;
            // 
            // btnGetInventryStaff
            // 
            this.btnGetInventryStaff.Location = new System.Drawing.Point(12, 207);
            this.btnGetInventryStaff.Name = "btnGetInventryStaff";
            this.btnGetInventryStaff.Size = new System.Drawing.Size(150, 59);
            this.btnGetInventryStaff.TabIndex = 65;
            this.btnGetInventryStaff.Text = "Get List Of InVentry Staff";
            this.btnGetInventryStaff.UseVisualStyleBackColor = true;
            this.btnGetInventryStaff.Click += new System.EventHandler(this.btnGetInventryStaff_Click);
            // 
            // btnPushToPaxton
            // 
            this.btnPushToPaxton.Location = new System.Drawing.Point(12, 272);
            this.btnPushToPaxton.Name = "btnPushToPaxton";
            this.btnPushToPaxton.Size = new System.Drawing.Size(150, 59);
            this.btnPushToPaxton.TabIndex = 66;
            this.btnPushToPaxton.Text = "Push To Paxton";
            this.btnPushToPaxton.UseVisualStyleBackColor = true;
            this.btnPushToPaxton.Click += new System.EventHandler(this.btnPushToPaxton_Click);
            // 
            // btnGetDoorAccessUserList
            // 
            this.btnGetDoorAccessUserList.Location = new System.Drawing.Point(636, 142);
            this.btnGetDoorAccessUserList.Name = "btnGetDoorAccessUserList";
            this.btnGetDoorAccessUserList.Size = new System.Drawing.Size(150, 59);
            this.btnGetDoorAccessUserList.TabIndex = 67;
            this.btnGetDoorAccessUserList.Text = "Get Door Access User List";
            this.btnGetDoorAccessUserList.UseVisualStyleBackColor = true;
            this.btnGetDoorAccessUserList.Click += new System.EventHandler(this.btnGetDoorAccessUserList_Click);
            // 
            // btnSavePaxtonSettings
            // 
            this.btnSavePaxtonSettings.Location = new System.Drawing.Point(12, 12);
            this.btnSavePaxtonSettings.Name = "btnSavePaxtonSettings";
            this.btnSavePaxtonSettings.Size = new System.Drawing.Size(150, 59);
            this.btnSavePaxtonSettings.TabIndex = 68;
            this.btnSavePaxtonSettings.Text = "Save Paxton Settings To DB";
            this.btnSavePaxtonSettings.UseVisualStyleBackColor = true;
            this.btnSavePaxtonSettings.Click += new System.EventHandler(this.btnSavePaxtonSettings_Click);
            // 
            // btnEnableUser
            // 
            this.btnEnableUser.Location = new System.Drawing.Point(1125, 272);
            this.btnEnableUser.Name = "btnEnableUser";
            this.btnEnableUser.Size = new System.Drawing.Size(150, 59);
            this.btnEnableUser.TabIndex = 69;
            this.btnEnableUser.Text = "Enable User";
            this.btnEnableUser.UseVisualStyleBackColor = true;
            this.btnEnableUser.Click += new System.EventHandler(this.btnEnableUser_Click);
            // 
            // btnDisableUser
            // 
            this.btnDisableUser.Location = new System.Drawing.Point(1281, 272);
            this.btnDisableUser.Name = "btnDisableUser";
            this.btnDisableUser.Size = new System.Drawing.Size(150, 59);
            this.btnDisableUser.TabIndex = 70;
            this.btnDisableUser.Text = "Disable User";
            this.btnDisableUser.UseVisualStyleBackColor = true;
            this.btnDisableUser.Click += new System.EventHandler(this.btnDisableUser_Click);
            // 
            // TestDoorNewForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1610, 814);
            this.Controls.Add(this.btnDisableUser);
            this.Controls.Add(this.btnEnableUser);
            this.Controls.Add(this.btnSavePaxtonSettings);
            this.Controls.Add(this.btnGetDoorAccessUserList);
            this.Controls.Add(this.btnPushToPaxton);
            this.Controls.Add(this.btnGetInventryStaff);
            this.Controls.Add(this.dgvInventryUsers);
            this.Controls.Add(this.tabControl1);
            this.Controls.Add(this.btnClearLog);
            this.Controls.Add(this.txtEventLog);
            this.Controls.Add(this.btnReadEventLog);
            this.Controls.Add(this.btnOpenDoorAdmin);
            this.Controls.Add(this.btnImportInventryUsers);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.txtScanCard);
            this.Controls.Add(this.btnAddUser);
            this.Controls.Add(this.btnDeleteToken);
            this.Controls.Add(this.btnAddTokenToUser);
            this.Controls.Add(this.btnGetListOfUsers);
            this.Controls.Add(this.btnGetListOfDoors);
            this.Controls.Add(this.btnSwap);
            this.Controls.Add(this.btnDeleteUser);
            this.Controls.Add(this.btnCloseDoor);
            this.Controls.Add(this.btnOpenDoor);
            this.Name = "TestDoorNewForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "PaxtonNew";
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.TestDoorNewForm_FormClosed);
            this.Load += new System.EventHandler(this.TestDoorNewForm_Load);
            ((System.ComponentModel.ISupportInitialize)(this.bindingSource1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dgvVisitorCardOverview)).EndInit();
            this.tabControl1.ResumeLayout(false);
            this.tabPage1.ResumeLayout(false);
            this.tabPage2.ResumeLayout(false);
            this.tabPage2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numAccessLevelID)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numDepartmentID)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numVisitorAccountAmount)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dgvInventryUsers)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
    }
}
