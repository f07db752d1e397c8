/*
 * Declares the contract for a door access provider built on the Paxton Net2 OEM client library. It
 * covers creating and returning the client instance, listing doors and readers, opening doors,
 * managing users, tokens, visitor accounts and departments, and reading event logs. Connection
 * state is signalled through events: a creation delegate carrying InstanceCreatedEventArgs, plus
 * disconnect, reconnect and access events typed by the Net2 library. Several members take a
 * Norletra user or database connection string, linking provider records to Norletra records.
 */
using Paxton.Net2.OemClientLibrary;
using System;
using System.Collections.Generic;
using System.IO.Ports;
using SelvoNia.DoorAccessControl;

namespace NorleTra.DoorAccessControl
{
    /// <summary>
    /// Unlike the EventHandler&lt;T&gt; events below, this handler receives only the event
    /// arguments and has no sender parameter.
    /// </summary>
    public delegate void DoorControlCreatedEventHandler(NorleTra.DoorAccessControl.EventArguments.InstanceCreatedEventArgs e);

    public interface IDoorAccessControl
    {
        #region Methods

        OemClient GetDoorAccessControlInstance();

        InstanceInfo DoorAccessDescription();

        /// <summary>
        /// Returns nothing, so this call gives back no success value; DoorControlCreated is the
        /// declared event whose arguments carry a success flag and exception text.
        /// </summary>
        void CreateInstance(string RemoteHost, int RemotePort, string Username, string Password);

        event DoorControlCreatedEventHandler DoorControlCreated;

        event EventHandler<Net2OemDisconnectedEventArgs> DisconnectedEvent;

        event EventHandler<Net2OemReconnectedEventArgs> ReconnectedEvent;

        List<Door> GetListOfDoors();

        List<Reader> GetListOfReaders();

        /// <summary>
        /// Controls a door using the DoorController list number related to the door that 
        /// the user has access to. 
        /// </summary>
        /// <param name="DoorId">The DoorController list number of the door</param>
        /// <param name="PersonName">Person's name as a string, required.</param>
        bool OpenDoor(int DoorId, string PersonName);
        /// <summary>
        /// This overload also takes a user id, placed before the door id, so callers must not swap
        /// the two int arguments.
        /// </summary>
        bool OpenDoor(int UserId, int DoorId, string PersonName);
        void CreateDoorListener(List<int> DoorId);

        User GetUser(int userId);
        List<User> GetUsers(bool ActiveUsersOnly);
        int CreateUserInDoorAccessDatabase(User UserAccount, int DepartmentID, int AccessLevel);
        List<string> ImportNorletraUsersIntoDoorProviderDatabase(string sqlConnectionString, List<User> norletraUsers, int departmentId, int accessLevel);
        bool DeleteUserFromDoorAccessDatabase(int UserId);
        bool DisableUserFromDoorAccessDatabase(int userId);
        bool UpdateUserInDoorAccessDatabase(int doorAccessControlId, User norletraUser, DateTime disableAccount);
        bool SaveNorletraUserToDoorAccessControlUserTable(int doorSolutionUserId, String norletraUserGuid, String doorType, NorletraUserType userType, String norletraDBConnectionString);

        List<Token> GetListOfTokens();
        /// <summary>
        /// This overload takes the user id as a string, while the other user methods take an int.
        /// </summary>
        List<Token> GetListOfTokens(string userId);
        bool AddTokenToUser(int userId, int tokenId, int tokenTypeId);
        bool DeleteTokenFromUser(int tokenId);
        int ConvertScancodeToToken(string scancode);

        bool UpdateCard(int userId, string tokenId, bool isCardLost);
        event EventHandler<DoorEventArgs> AccessEvent;
        List<EventEntry> GetEventLogs(DateTime startDate, DateTime endDate, bool orderEventsByNewestFirst);
        List<EventEntry> GetDoorScanEvents(DateTime startDate, DateTime endDate, bool orderEventsByNewestFirst);

        //Visitor Accounts
        List<User> GetVisitorAccounts();
        /// <summary>
        /// Visitor methods identify the account by its door-solution user id as a string, not by
        /// the int user id.
        /// </summary>
        bool EnableVisitorAccount(string DoorSolutionUserId, DateTime ExpiryDateTime);
        bool DisableVisitorAccount(string doorSolutionUserId);

        //Staffing management
        List<Department> GetDepartments();
        bool CreateDepartment(string Description);
        List<AccessLevel> GetAccessLevels();

        #endregion Methods
    }
}
