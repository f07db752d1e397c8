/*
 * Drives a Windows Forms test harness around one Net2 OemClient connection and a SQL Server
 * database. Signing in reads the host, port and operator details from text boxes, builds the
 * client, checks the operator's name and password, then starts monitoring one fixed door and fills
 * the access level and department drop-downs that the add and import paths read. Every other
 * button calls the shared client directly, so each one assumes sign-in has already set
 * _net2Client. Results and errors go to the on-screen log through WriteEventLogEntry, and some
 * failures appear in message boxes instead. Badge scans and the staff import look people up in SQL
 * Server and map them to Net2 user IDs.
 */
using DevExpress.XtraEditors;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Paxton;
using Paxton.Net2.OemClientLibrary;

namespace CTestApp
{
    public partial class OriginalTestDoor : Form
    {

        /// <summary>
        /// SetPaxtonCredentials copies these from the sign-in text boxes; the port stays 0 until a
        /// numeric port has been parsed.
        /// </summary>
        int REMOTE_PORT;
        string REMOTE_HOST;
        string PaxtonOperatorUsername;
        string PaxtonOperatorPassword;

        /// <summary>
        /// GetNorletraUsers and the PaxtonUserIDs write inside the staff import both use this
        /// connection string.
        /// </summary>
        static readonly string myConnectionString = System.Configuration.ConfigurationManager.ConnectionStrings["NorletraDatabase"].ConnectionString;

        //Hardcoded door to dBS
        //Staff Door = 2244089
        const int hardcodedDoorId = 2244089;

        /// <summary>
        /// Stays null until CreateClient runs from the sign-in button, and every handler that uses
        /// it depends on that having happened.
        /// </summary>
        OemClient _net2Client = null;

        #region Private Methods

        /// <summary>
        /// The client raises this for the ACU registered with MonitorAcu at sign-in. It shows every
        /// field of the event. When the event carries a user ID of 1 or more and a non-empty user
        /// name, it asks the server to open hardcodedDoorId, whichever door the event names.
        /// </summary>
        private void OemClient_Net2AccessEvent(object sender, IEventView e)
        {
            //Check if access event if a card reader operation (openning a door)
            MessageBox.Show(
                "NET2ACCESSEVENT" + "\n" + "--------------------------------" + "\n\n" +

                "AcuStatus: " + e.AcuStatus.ToString() + "\n" +
                "Card Number: " + e.CardNumber.ToString() + "\n" +
                "Username: " + e.Username + "\n" +
                "UserID: " + e.UserId.ToString() + "\n" +
                "EventType: " + e.EventType.ToString() + "\n" +
                "EventTypeDescription: " + e.EventTypeDescription
                );

            //Check if its a valid user who scanned their card
            if (e.UserId >= 1 && e.Username != "")
            {
                MessageBox.Show("Will open door as a valid user was detected: " + e.UserId.ToString() + " " + e.Username);
                //Open door if we it has to be enabled by a referring system such as Norletra etc.
                if (_net2Client.OpenDoor(hardcodedDoorId))
                {
                    // OpenDoor returning false means the server refused the request, and that is
                    // reported as a denial.
                    MessageBox.Show("Door " + hardcodedDoorId.ToString() + " Opened");
                }
                else
                {
                    MessageBox.Show("Access Denied To " + hardcodedDoorId.ToString());
                }
            }
        }

        /// <summary>
        /// Only reports the name and card number carried by the status change; it opens and closes
        /// nothing.
        /// </summary>
        private void OemClient_Net2DoorStatusChangedEvent(object sender, IEventView e)
        {
            MessageBox.Show("DOOR STATUS CHANGED: " + e.Username + ", " + e.CardNumber.ToString());
        }

        /// <summary>
        /// Must run before AuthenticateOperator, which uses the client built here. Host and port
        /// are re-read from the text boxes first, so each sign-in creates a fresh client against
        /// whatever the boxes hold at that moment. The previous client stops watching the door first.
        /// </summary>
        private void CreateClient()
        {
            SetPaxtonCredentials();
            _net2Client?.StopMonitoringAcu(hardcodedDoorId);
            _net2Client = new OemClient(REMOTE_HOST, REMOTE_PORT);

            // A non-null LastErrorMessage is logged, but sign-in carries on to
            // AuthenticateOperator regardless.
            if (_net2Client.LastErrorMessage != null)
            {
                WriteEventLogEntry(_net2Client.LastErrorMessage + "\n");
            }
        }

        /// <summary>
        /// Finds the operator by name among all operators, comparing lower-cased strings so "Admin"
        /// matches "admin", and then authenticates that operator's ID with the password. Only the
        /// first matching name is tried, so a wrong password there returns false without checking
        /// any later operator with the same name. Also returns false when no name matches or when
        /// the client throws.
        /// </summary>
        private bool AuthenticateOperator(string userName, string password)
        {
            SetPaxtonCredentials();

            try
            {
                //First get a list of operators
                IOperators operators = _net2Client.GetListOfOperators();
                //Turn the operator data into a dictionary
                Dictionary<int, string> operatorDictionary = operators.UsersDictionary();
                //Iterate through our collection
                foreach (int operatorId in operatorDictionary.Keys)
                {
                    //Check if this is our user
                    if (operatorDictionary[operatorId].ToLower() == userName.ToLower())
                    {
                        //It is, attempt to authenicate with the given password
                        Dictionary<string, int> authenticatedUserDetails = _net2Client.AuthenticateUser(operatorId, password);

                        //If we are authenicated then the dictionary will not be null
                        return (authenticatedUserDetails != null);
                    }
                }
            }
            catch (Exception ex)
            {
                //If the server is not present or there is a timeout, we can catch and handle the exception here  
                MessageBox.Show(ex.Message);
                return false;
            }

            //If we get here then the user wasn't found
            return false;
        }


        /// <summary>
        /// Prefixes each entry with the local date and time and ends it with a newline, so callers
        /// whose text already ends in "\n" leave a blank line after it.
        /// </summary>
        private void WriteEventLogEntry(string myText)
        {
            txtEventLog.AppendText(DateTime.Now.ToString() + ": " + myText + "\n");
        }

        #endregion


        /// <summary>
        /// Adds or updates Net2 users from database rows and records each new Net2 ID against the
        /// person. The whole Net2 user list is fetched once up front and searched in memory for
        /// every row, so people added during this run are not in that list. The rows come from
        /// the query it is handed.
        /// </summary>
        private void ImportNorletraStaffIntoPaxtonViaPaxtonTableMethod(string query)
        {
            //Get all of the entire PaxtonUsers list -- this operation is very slow --
            IUsers allPaxtonUsersList = _net2Client.ViewUserRecords();
            // UsersList is a dictionary; its values are copied into a list so that Exists and Find
            // can search it.
            List<IUserView> userExistsList = allPaxtonUsersList.UsersList().Values.ToList();

            //Find all of the people in the Norletra Database who are on certain criteria

            //Get the persons full record from the conventional DBS table method

            DataTable dtUserRecords = new DataTable(); //Create datatable to hold data

            new SqlDataAdapter(query, myConnectionString).Fill(dtUserRecords);

            foreach (DataRow norletraUser in dtUserRecords.Rows)
            {
                // DateTime.MinValue is the value kept for enabled
                // records. It is passed in AddNewUser's expiryDate slot and in the matching slot
                // of UpdateUserRecord.
                DateTime norletraUserExpiryDate = DateTime.MinValue; //Blank DateTime value
                //Determine if the end activation date for the user
                if (norletraUser["EnableRecord"].ToString() != "1")
                {
                    // Any EnableRecord other than "1", including an empty or DBNull column, sets
                    // the expiry to this time yesterday, so the record is already expired when it
                    // is written. For example, a run at 10:00 gives an expiry of 10:00 the day
                    // before.
                    norletraUserExpiryDate = DateTime.Now.AddDays(-1);
                }


                //Determine if the record exists -- if it exists then we want to update the user or nothing at all

                if (userExistsList.Exists(x => x.UserId.ToString() == norletraUser["PaxtonUserId"].ToString()))
                {
                    //User exists in the database

                    WriteEventLogEntry(norletraUser["FirstName"].ToString() + " " + norletraUser["Surname"].ToString() + " already exists");



                    // Repeats the Exists match to fetch the record. The update keeps the access
                    // level, department, flags, extension, PIN, picture and activation date from
                    // Net2 and replaces only the names and the expiry value.
                    IUserView existingStaffRecord = userExistsList.Find(x => x.UserId.ToString() == norletraUser["PaxtonUserId"].ToString());

                    //Update the user




                    _net2Client.UpdateUserRecord(

                        existingStaffRecord.UserId,

                        existingStaffRecord.AccessLevelId,
                        existingStaffRecord.DepartmentId,
                        existingStaffRecord.AntiPassbackUser,
                        existingStaffRecord.AlarmUser,
                        norletraUser["FirstName"].ToString(),
                        norletraUser["MiddleName"].ToString(),
                        norletraUser["Surname"].ToString(),
                        "",
                        existingStaffRecord.Extension,
                        existingStaffRecord.PIN,
                        existingStaffRecord.Picture,
                        existingStaffRecord.ActivationDate,
                        true,
                        "",
                        norletraUserExpiryDate,
                        null);


                }
                else
                {



                    // Rows reach here when their PaxtonUserId matches no Net2 user ID as a string.
                    // That includes every row with no mapped ID, because a DBNull column turns
                    // into an empty string.
                    WriteEventLogEntry(norletraUser["FirstName"].ToString() + " " + norletraUser["Surname"].ToString() + " does not exist so now adding to Paxton");

                    // EditValue is the dictionary Key chosen in each drop-down at sign-in; both
                    // drop-downs need a selection, or parsing fails and the exception ends the
                    // whole import.
                    int accessLevel = int.Parse(lookUpEditAccessLevels.EditValue.ToString());
                    int department = int.Parse(lookUpEditDepartments.EditValue.ToString());

                    //Add the user
                    int newUserId = AddNewUser(

                        accessLevel,
                        department,
                        false,
                        false,
                        norletraUser["FirstName"].ToString(),
                        norletraUser["MiddleName"].ToString(),
                        norletraUser["Surname"].ToString(),
                        dtUserRecords.Columns.Contains("MobileNumber") ? norletraUser["MobileNumber"].ToString() : "",
                        "",
                        "",
                        "",
                        DateTime.Now,
                        0,
                        3,
                        true,
                        "",
                        norletraUserExpiryDate,
                        null,
                        null);





                    // A positive result is the new Net2 user ID; zero or below is treated as an
                    // error code and only logged.
                    if (newUserId > 0)
                    {
                        WriteEventLogEntry("Paxton ID=" + newUserId + " --- " + norletraUser["FirstName"].ToString() + " " + norletraUser["Surname"].ToString() + "  added successfully");
                        //We need to update ScanInfo with the Paxton ID so we map the Norletra ScanID with the Paxton UserID

                        SqlConnection conn = new SqlConnection(myConnectionString);
                        SqlCommand sqlCommand = new SqlCommand();
                        sqlCommand.CommandType = System.Data.CommandType.Text;

                        //Only do this if the person has been added

                        if (norletraUser["ID"].ToString() == norletraUser["NorletraUserId"].ToString())   //Concurrency check
                        {

                            // A row whose LEFT JOIN found a mapping has NorletraUserId equal to ID,
                            // so the existing mapping row is updated. For example, ID 17 with
                            // NorletraUserId 17 takes the UPDATE, while ID 17 with an empty
                            // NorletraUserId takes the INSERT.
                            sqlCommand.CommandText = "UPDATE PaxtonUserIDs set PaxtonUserId=@PaxtonUserId where NorletraUserId=@NorletraUserId";
                            // This log line is written before the command runs; if the command
                            // fails, that shows afterwards as an SQL Error entry.
                            WriteEventLogEntry("Updated " + norletraUser["FirstName"].ToString() + " " + norletraUser["Surname"].ToString() + " into PaxtonUserIds table");

                        }
                        else
                        {

                            sqlCommand.CommandText = "INSERT PaxtonUserIDs (NorletraUserId, PaxtonUserId) VALUES (@NorletraUserId, @PaxtonUserId)";
                            WriteEventLogEntry("Inserted " + norletraUser["FirstName"].ToString() + " " + norletraUser["Surname"].ToString() + " into PaxtonUserIds table");
                        }

                        // The parameters are added after the command text is chosen, so the same
                        // two names serve both the UPDATE and the INSERT.
                        sqlCommand.Parameters.AddWithValue("@PaxtonUserId", newUserId.ToString());
                        sqlCommand.Parameters.AddWithValue("@NorletraUserId", norletraUser["ID"].ToString());

                        sqlCommand.Connection = conn;
                        try
                        {

                            // A failure to open or execute is caught and logged, and the loop
                            // moves on to the next person.
                            conn.Open();
                            sqlCommand.ExecuteNonQuery();
                            conn.Close();
                        }
                        catch (Exception ex)
                        {
                            WriteEventLogEntry("SQL Error: " + ex.Message);
                        }
                        finally
                        {
                            conn.Dispose();
                        }


                    }
                    else
                    {
                        WriteEventLogEntry("Could not add " + norletraUser["FirstName"].ToString() + " " + norletraUser["Surname"].ToString() + " -- ERROR CODE " + newUserId.ToString());

                    }
                }




            }
        }

        /// <summary>
        /// Passes every argument straight to the client's AddNewUser and returns its result
        /// unchanged; callers treat a positive value as the new user ID.
        /// </summary>
        private int AddNewUser(int accessLevelId, int departmentId, bool antiPassbackInd, bool alarmUserInd, string firstName, string middleName,
                                             string surname, string telephoneNo, string telephoneExtension, string pinCode, string pictureFileName,
                                             DateTime activationDate, int cardNumber, int cardTypeId, bool active, string faxNo, DateTime expiryDate, string[] customFields, Image userPicture)
        {

            return _net2Client.AddNewUser(accessLevelId, departmentId, antiPassbackInd, alarmUserInd, firstName, middleName,
                                             surname, telephoneNo, telephoneExtension, pinCode, pictureFileName,
                                             activationDate, cardNumber, cardTypeId, active, faxNo, expiryDate, customFields, userPicture);
        }

        /// <summary>
        /// Purges the user whose ID is in txtUserId, which btnAddUser can fill; the logged value is
        /// the library's true/false result. int.Parse throws on empty or non-numeric text, and
        /// nothing here catches it.
        /// </summary>
        private void btnRemoveUser_Click(object sender, EventArgs e)
        {
            bool removeUser = _net2Client.PurgeUser(int.Parse(txtUserId.Text));
            WriteEventLogEntry("Deleting user " + removeUser.ToString());
        }

        /// <summary>
        /// Looks up the person for the scan ID typed into txtNorletraID2 by joining the person, scan
        /// and door-user tables. It returns an empty table when nothing matches or the query fails,
        /// after logging "No rows found." or showing the error, so callers only need to check the
        /// row count.
        /// </summary>
        private DataTable GetNorletraUsers()
        {
            string query = "select DBS.ID, DBS.FirstName, DBS.Surname, ScanInfo.ScanID, DoorSolutionUser.DoorSolutionUserId from DBS INNER JOIN ScanInfo on DBS.ID = ScanInfo.SystemID INNER JOIN DoorSolutionUser on DBS.ID = DoorSolutionUser.NorletraUserId and ScanID=@ScanID";

            DataTable dtBindData = new DataTable();

            try // allows us to capture errors happen during an operation
            {
                SqlConnection myConnection = new SqlConnection();
                myConnection.ConnectionString = myConnectionString;

                using (myConnection)
                {
                    SqlCommand myCommand = new SqlCommand(query, myConnection);
                    // The scanned text is sent as a parameter rather than spliced into the SQL
                    // string.
                    myCommand.Parameters.AddWithValue("@ScanID", txtNorletraID2.Text);
                    myConnection.Open();
                    SqlDataReader myReader = myCommand.ExecuteReader();

                    // Load only runs when the reader has rows, so an empty result leaves the table
                    // with no columns as well as no rows.
                    if (myReader.HasRows == true)
                    {
                        dtBindData.Load(myReader);
                    }
                    else
                    {
                        WriteEventLogEntry("No rows found.");
                    }

                    myReader.Close();
                }
            }
            catch (Exception e1)
            {
                MessageBox.Show(e1.Message); // the error message as text
            }

            // This return is also reached after a caught exception, so callers always get a table,
            // never null.
            return dtBindData;
        }

        public OriginalTestDoor()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Checks a fixed user ID through reader 1 on the door typed into txtDoorNumber at the
        /// current time. It opens the door only if that check passes. In both outcomes it then
        /// writes a matching event record to Net2 and logs whether the write succeeded.
        /// </summary>
        private void btnOpenDoor_Click(object sender, EventArgs e)
        {
            try
            {
                //Event 35 == Enter via card



                MessageBox.Show("Testing with hard coded details for Sam Tester & Reader IN code (1)");

                //Check permissions of particular user
                if (_net2Client.IsUserPermittedThroughDoor(4023, int.Parse(txtDoorNumber.Text), 1, DateTime.Now) == true)
                {
                    // The "opened" log line follows the permission check, not OpenDoor's return
                    // value.
                    _net2Client.OpenDoor(int.Parse(txtDoorNumber.Text));
                    WriteEventLogEntry("Door " + txtDoorNumber.Text + " opened");

                    // The user ID is passed as text, and the description " (via Norletra system)"
                    // tags these events; the remaining zero arguments are passed as given.
                    bool eventWritten = _net2Client.AddEventRecord(EventViewEnums.Net2EventTypes.InputChanged, EventViewEnums.Net2EventSubTypes.CardIDChanged_Open, int.Parse(txtDoorNumber.Text), 1, "4023", 0, " (via Norletra system)", 0, 0, 0, 0);


                    WriteEventLogEntry("Event Written= " + eventWritten.ToString());
                }
                else
                {
                    WriteEventLogEntry("Not permitted through Door " + txtDoorNumber.Text + " at this time");
                    bool eventWritten = _net2Client.AddEventRecord(EventViewEnums.Net2EventTypes.UnAuthorisedAccess, EventViewEnums.Net2EventSubTypes.NotAvailable, int.Parse(txtDoorNumber.Text), 1, "4023", 0, " (via Norletra system)", 0, 0, 0, 0);
                    WriteEventLogEntry("Event Written= " + eventWritten.ToString());



                }
            }
            catch (Exception ex)
            {
                WriteEventLogEntry(ex.Message);
            }
        }

        /// <summary>
        /// Any parse or client exception, including the one from a null client before sign-in, is
        /// caught and logged rather than shown in a box.
        /// </summary>
        private void btnCloseDoor_Click(object sender, EventArgs e)
        {
            try
            {
                _net2Client.CloseDoor(int.Parse(txtDoorNumber.Text));
                WriteEventLogEntry("Door " + txtDoorNumber.Text + " closed");
            }
            catch (Exception ex)
            {
                WriteEventLogEntry(ex.Message);
            }
        }




        /// <summary>
        /// REMOTE_HOST is assigned before the port is parsed. A non-numeric port such as "80a"
        /// therefore throws after the host has changed, leaving the port, user name and password at
        /// their previous values, and the error is only logged.
        /// </summary>
        private void SetPaxtonCredentials()
        {
            try
            {
                REMOTE_HOST = txtServerName.Text;
                REMOTE_PORT = int.Parse(txtPort.Text);
                PaxtonOperatorUsername = txtUsername.Text;
                PaxtonOperatorPassword = txtPassword.Text;
            }
            catch(Exception ex)
            {
                WriteEventLogEntry("Error with credentials: " + ex.Message);
            }
        }


        /// <summary>
        /// Order matters here: CreateClient must run before AuthenticateOperator uses the client.
        /// The door monitor, event handlers and drop-downs are set up only once authentication
        /// succeeds.
        /// </summary>
        private void btnSignIntoPaxtonAsOperator_Click(object sender, EventArgs e)
        {

            //Check if our selected user is an operator

            SetPaxtonCredentials();

            CreateClient();


            // The user name and password fields were refreshed by the SetPaxtonCredentials call
            // inside CreateClient just above.
            if (AuthenticateOperator(PaxtonOperatorUsername, PaxtonOperatorPassword))
            {
                try
                {

                    WriteEventLogEntry("User " + _net2Client.UserName + " now authorised");



                    //Create a listener on the hardcoded door

                    //Basically Door = 2244089, 0 -- this is a staff door
                    _net2Client.MonitorAcu(hardcodedDoorId);

                    //Register the events with the listener
                    _net2Client.Net2AccessEvent += OemClient_Net2AccessEvent;
                    // Each sign-in builds a new client, so these handlers are attached to that new
                    // client only.
                    _net2Client.Net2DoorStatusChangedEvent += OemClient_Net2DoorStatusChangedEvent;

                    IAccessLevels viewAccessLevels = _net2Client.ViewAccessLevels();
                    Dictionary<int, string> viewAccessLevelsDictionary = viewAccessLevels.AccessLevelsDictionary();
               

                    // ValueMember "Key" makes EditValue the integer ID from the dictionary, which
                    // the import and Add Visitor paths parse back with int.Parse; DisplayMember
                    // "Value" shows the name.
                    lookUpEditAccessLevels.Properties.DataSource = viewAccessLevelsDictionary;
                    lookUpEditAccessLevels.Properties.ValueMember = "Key";
                    lookUpEditAccessLevels.Properties.DisplayMember = "Value";


                    //View departments
                    IDepartments viewDepartments = _net2Client.ViewDepartments();
                    Dictionary<int, string> viewDepartmentsDictionary = viewDepartments.DepartmentsDictionary();
                    
                    lookUpEditDepartments.Properties.DataSource = viewDepartmentsDictionary;
                    lookUpEditDepartments.Properties.ValueMember = "Key";           
                    lookUpEditDepartments.Properties.DisplayMember = "Value";
                }
                catch (Exception ex)
                {
                    WriteEventLogEntry("Unhandled error: " + ex.Message);
                }


            }
            else
            {
                WriteEventLogEntry("Authorisation failed");
            }
        }

        /// <summary>
        /// Writes one log line per door, giving its ID, name, address and open time in
        /// milliseconds.
        /// </summary>
        private void btnGetDoors_Click(object sender, EventArgs e)
        {
            //This method will return doors

            IDoors viewDoors = _net2Client.ViewDoors();

            foreach (IDoorView doorView in viewDoors.DoorsList())
            {
                WriteEventLogEntry("ID: " + doorView.Id.ToString() + ", Name: " + doorView.Name + ", Address: " + doorView.Address.ToString() + ", Door Open Time (milliseconds): " + doorView.DoorOpenTime.ToString());


            }
        }

        /// <summary>
        /// Fetches every Net2 user and logs the ID, display name, GUID and active flag of each.
        /// </summary>
        private void btnGetUsers_Click(object sender, EventArgs e)
        {
            //Note: if you call this a serious delay (standard error messagebox) will appear -- it is best to search for a person, if he doesnt exist only then exit

            IUsers viewUsers = _net2Client.ViewUserRecords();

            foreach (KeyValuePair<int, IUserView> userDetail in viewUsers.UsersList())
            {
                WriteEventLogEntry("ID: " + userDetail.Value.UserId.ToString() + ", Name: " + userDetail.Value.DisplayName + ", Guid: " + userDetail.Value.UserGuid.ToString() + ", Active: " + userDetail.Value.Active.ToString());

            }
        }

        /// <summary>
        /// Creates a fixed test user with a set card number and PIN. It then offers to copy the
        /// returned value into the remove-user and add-card boxes so those buttons act on it, even
        /// when that value is a non-positive error code.
        /// </summary>
        private void btnAddUser_Click(object sender, EventArgs e)
        {
            int newUserId = AddNewUser(1, 0, false, false, "NorleTra", "", "UtilityTest", "07700 900111", "", "2222", "", DateTime.Now, 75244403, 0, true, "", DateTime.MinValue, null, null);
            WriteEventLogEntry("NorleTra UtilityTest created: User ID: " + newUserId.ToString());

            var res = MessageBox.Show("User Added Successfully with ID " + newUserId.ToString() + "\n\n\nAdd new user ID to other user text boxes", "Add", MessageBoxButtons.YesNo);

            if (res == DialogResult.Yes)
            {
                txtUserId.Text = newUserId.ToString();
                txtUserIdForAddingToken.Text = newUserId.ToString();
            }


        }

        /// <summary>
        /// Links the card number in txtCardNo to the user ID in txtUserIdForAddingToken, passing 0
        /// as the second argument.
        /// </summary>
        private void btnAddCardToUser_Click(object sender, EventArgs e)
        {
            //Add card to user
            bool result = _net2Client.AddCard(int.Parse(txtCardNo.Text), 0, int.Parse(txtUserIdForAddingToken.Text));

            if (result)
            {
                WriteEventLogEntry("Card Added To User " + txtUserIdForAddingToken.Text);
            }
            else
            {
                WriteEventLogEntry("Card Failed To Be Added For " + txtUserIdForAddingToken.Text);
            }

        }

        private void btnGetAccessLevelPermissions_Click(object sender, EventArgs e)
        {
            IAccessLevels viewAccessLevels = _net2Client.ViewAccessLevels();
            Dictionary<int, string> viewAccessLevelDictionary = viewAccessLevels.AccessLevelsDictionary();

            foreach (KeyValuePair<int, string> accessLevelPair in viewAccessLevelDictionary)
            {
                WriteEventLogEntry(accessLevelPair.Key.ToString() + ": " + accessLevelPair.Value.ToString());
            }
        }

        private void btnGetAllDepartments_Click(object sender, EventArgs e)
        {
            IDepartments viewDepartments = _net2Client.ViewDepartments();
            Dictionary<int, string> viewDepartmentsDictionary = viewDepartments.DepartmentsDictionary();

            foreach (KeyValuePair<int, string> departmentPair in viewDepartmentsDictionary)
            {
                WriteEventLogEntry(departmentPair.Key.ToString() + ": " + departmentPair.Value.ToString());
            }
        }

        private void btnCardTypes_Click(object sender, EventArgs e)
        {
            ICardTypes cardTypes = _net2Client.ViewCardTypes();

            // When ViewCardTypes returns null, a message is logged instead of a list.
            if (cardTypes != null)
            {
                Dictionary<int, string> viewCardTypesDictionary = cardTypes.CardTypesDictionary();

                foreach (KeyValuePair<int, string> cardTypesPair in viewCardTypesDictionary)
                {
                    WriteEventLogEntry(cardTypesPair.Key.ToString() + ": " + cardTypesPair.Value.ToString());
                }
            }
            else
            {
                WriteEventLogEntry("Could not obtained a list of card types");
            }
        }

        /// <summary>
        /// Deletes by card number alone; the logged value is the library's success flag.
        /// </summary>
        private void btnRemoveCardFromUser_Click(object sender, EventArgs e)
        {
            bool deleteCard = _net2Client.DeleteCard(int.Parse(txtRemoveCardNo.Text));
            WriteEventLogEntry("Removing card: " + deleteCard.ToString());
        }

        /// <summary>
        /// Builds a filter expression for ViewUserRecords from the typed ID and logs every match.
        /// </summary>
        private void btnGetUserByPaxtonID_Click(object sender, EventArgs e)
        {
            int paxtonId;
            // TryParse leaves paxtonId at 0 when the text is not a number, so the filter becomes
            // "UserId = 0" instead of raising an error.
            int.TryParse(txtPaxtonID.Text, out paxtonId);
            IUsers usersByUserId = _net2Client.ViewUserRecords("UserId = " + paxtonId.ToString(), true);

            foreach (KeyValuePair<int, IUserView> userDetail in usersByUserId.UsersList())
            {
                WriteEventLogEntry(userDetail.Value.UserId.ToString() + " : " + userDetail.Value.DisplayName);
            }
        }

        private void btnAdvancedPermissionsForUserID_Click(object sender, EventArgs e)
        {
            

            WriteEventLogEntry("This code has not been written");

            
        }




        /// <summary>
        /// Runs on Enter in txtNorletraID2 and looks up the scanned ID. Only when exactly one row
        /// comes back does it check that user's permission on hardcodedDoorId through reader 1 at
        /// the current time, opening the door if allowed and writing either an access event or a
        /// refusal event. Zero rows and several rows are both refused with the same log message.
        /// </summary>
        private void txtNorletraID2_KeyPress(object sender, KeyPressEventArgs e)
        {
            //txtNorletraID2 is the txtBox for the Norletra Barcode scan base111122
            if (e.KeyChar == (char)Keys.Enter)
            {
                DataTable dtUserRecords = GetNorletraUsers();

                if (dtUserRecords.Rows.Count == 1)
                {
                    DataRow myRow = dtUserRecords.Rows[0];

                    WriteEventLogEntry(myRow["DoorSolutionUserId"].ToString());

                    // The same reader value feeds both the permission check and the event record,
                    // so both refer to one reader.
                    short readerIn = 1;

                    //Check if the current user has permission to open the door at this time.
                    bool allowed = _net2Client.IsUserPermittedThroughDoor(int.Parse(myRow["DoorSolutionUserId"].ToString()), hardcodedDoorId, readerIn, DateTime.Now);
                    //If allowed SIGN OUT

                    if (allowed == true)
                    {
                        _net2Client.OpenDoor(hardcodedDoorId);//Open the door
                        WriteEventLogEntry("Door opened");

                        //Add event
                        //NOTES: LAST 5 FIELDS NOT BEING USED - PUT 0 THEN USED -- REG EVENTS TO DOOR 1 (INITIAL PAXTON DOOR) -- I THINK THIS IS A SUITABLE METHD TO ADD EVENTS
                        bool eventWritten = _net2Client.AddEventRecord(EventViewEnums.Net2EventTypes.InputChanged, EventViewEnums.Net2EventSubTypes.CardIDChanged_Open, hardcodedDoorId, readerIn, myRow["DoorSolutionUserId"].ToString(), 0, " (via Norletra system)", 0, 0, 0, 0);
                        WriteEventLogEntry("Event Written= " + eventWritten.ToString());
                    }
                    else
                    {
                        WriteEventLogEntry("Not allowed to open door at this time");
                        bool eventWritten = _net2Client.AddEventRecord(EventViewEnums.Net2EventTypes.UnAuthorisedAccess, EventViewEnums.Net2EventSubTypes.NotAvailable, hardcodedDoorId, readerIn, myRow["DoorSolutionUserId"].ToString(), 0, " (via Norletra system)", 0, 0, 0, 0);
                        WriteEventLogEntry("Event Written= " + eventWritten.ToString());
                    }
                }
                else
                {
                    WriteEventLogEntry("Either no records returned from Norletra Database (or more than 1), therefore can't validate this card");
                }

                //Selects the whole textbox so the next scan replaces it



                txtNorletraID2.SelectAll();
            }



        }
        /// <summary>
        /// Starts the staff import, passing a query that selects up to two distinct people together
        /// with any existing Net2 mapping.
        /// </summary>
        private void btnImportNorletraStaff_Click(object sender, EventArgs e)
        {



            //Get all DBS staff import into Paxton

            //Uses the PaxtonUserIDs table to save us time converting the persons Name and Image information into Paxton.
            ImportNorletraStaffIntoPaxtonViaPaxtonTableMethod("select distinct top 2 DBS.ID, DBS.FirstName, DBS.MiddleName, DBS.Surname, DBS.EnableRecord, DBS.DBSImage, PaxtonUserIds.NorletraUserId, PaxtonUserIDs.PaxtonUserId  from DBS INNER JOIN ScanInfo on DBS.ID = ScanInfo.SystemID LEFT JOIN PaxtonUserIDs on DBS.ID = PaxtonUserIDs.NorletraUserId");

        }


        /// <summary>
        /// Adds a fixed example user with the access level and department chosen in the drop-downs
        /// filled at sign-in, then logs the raw result: a new ID, or an error code when zero or
        /// below.
        /// </summary>
        private void btnAddVisitor_Click(object sender, EventArgs e)
        {

            int accessLevel = int.Parse(lookUpEditAccessLevels.EditValue.ToString());
            int department = int.Parse(lookUpEditDepartments.EditValue.ToString());
            int result = AddNewUser(accessLevel, department, false, false, "Pat", "Morgan", "Example", "07700 900123", "", "2222", "", DateTime.Now, 75244403, 0, true, "", DateTime.MinValue, null, null);
            WriteEventLogEntry("Result: " + result.ToString());
        }

        private void btnClear_Click(object sender, EventArgs e)
        {
            txtEventLog.Text = ""; // clears the log off the screen
        }

        /// <summary>
        /// Runs only the database lookup for txtNorletraID2 and discards the table, so its only
        /// visible effect is a log entry or an error box.
        /// </summary>
        private void btnTest_Click(object sender, EventArgs e)
        {

            GetNorletraUsers();

        }

    }
}
