/*
 * Runs the import of user records into the door server against a local TDS (SQL Server protocol)
 * listener, through an instance built once for each test. xUnit creates a new ImportTests for
 * every test, so each test gets its own port, listener and door instance, and Dispose stops the
 * listener. The import returns a log of strings, which is compared in full. The SQL table that
 * links imported users to door ids is read back through Association.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using SelvoNia.DoorAccessControl;
using SqlServer;
using Xunit;

namespace NorleTra.DoorAccessControl.Tests
{
    /// <summary>Norletra users brought into the door server, with their associations written to SQL Server (its stand-in).</summary>
    public class ImportTests : IDisposable
    {
        /// <summary>
        /// The listener is started in the constructor and stopped in Dispose.
        /// </summary>
        readonly TdsServer sql;
        readonly string connectionString;
        /// <summary>
        /// The door server instance is created in the constructor, and the tests use it both to
        /// import users and to read them back.
        /// </summary>
        readonly PaxtonNet2Instance instance = new PaxtonNet2Instance();

        public ImportTests()
        {
            // Binding to port 0 lets the system pick a free port, which is then released for the
            // TDS listener to take.
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            int port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            sql = TdsServer.Start(port);
            // The connection string points at the local listener on that port.
            connectionString = "Data Source=127.0.0.1," + port + ";Initial Catalog=NorletraV4;User id=sa;Password=x;";
            instance.CreateInstance("doorserver.example", 8025, "operator", "<password>");
        }

        public void Dispose() => sql.Stop();

        /// <summary>
        /// Returns the user's association as "DoorAccessId DoorType UserType", adds " and more" if
        /// a second row exists, and returns null if there is none. For example, one row with 12345,
        /// its door type and S gives "12345 &lt;type&gt; S".
        /// </summary>
        string Association(string norletraUserId)
        {
            using (var connection = new SqlConnection(connectionString))
            {
                connection.Open();
                // The value is passed as a parameter, not joined into the SQL text.
                var command = new SqlCommand("select DoorAccessId, DoorType, UserType from DoorAccessUserAssociation where UserId = @id", connection);
                command.Parameters.AddWithValue("@id", norletraUserId);
                using (var reader = command.ExecuteReader())
                    return reader.Read() ? reader[0] + " " + reader[1] + " " + reader[2] + (reader.Read() ? " and more" : "") : null;
            }
        }

        [Fact]
        public void UsersAreUpdatedAddedSkippedOrReportedAndNewOnesAssociated()
        {
            // The four users cover four cases: id 4086 already exists and is updated, the active
            // newcomer with no door id is added, the inactive leaver is skipped, and id 99999 is
            // missing from the door server and so is reported.
            var users = new List<User>
            {
                new User { Id = 4086, FirstName = "Jo", MiddleName = "Ann", Surname = "Bloggs-Smith", ActiveAccount = true },
                new User { NorletraUserId = "norletra-pat", FirstName = "Pat", Surname = "Newcomer", ActiveAccount = true, StartDate = DateTime.Today },
                new User { NorletraUserId = "norletra-lee", FirstName = "Lee", Surname = "Leaver", ActiveAccount = false },
                new User { Id = 99999, FirstName = "Gone", Surname = "Away", ActiveAccount = true },
            };

            // The last two arguments are passed as 1 and 1 as they stand.
            var log = instance.ImportNorletraUsersIntoDoorProviderDatabase(connectionString, users, 1, 1);

            Assert.Equal(new[]
            {
                "99999, Gone Away has previously been added to door provider database but is no longer there. Check via Troubleshooter to confirm user has been deleted manually from the door provider database",
                "Users added: 1, Users updated: 1, Users removed due to sync error: 0, Added to NorleTra Association table: 1",
            }, log);
            Assert.Equal("Bloggs-Smith", instance.GetUser(4086).Surname);
            var pat = instance.GetUsers(true).Single(u => u.Surname == "Newcomer");
            Assert.DoesNotContain(instance.GetUsers(false), u => u.Surname == "Leaver");
            // The newly added user is linked under its new door id with user type S.
            Assert.Equal(pat.Id + " Paxton_Net2 S", Association("norletra-pat"));

            Assert.True(instance.SaveNorletraUserToDoorAccessControlUserTable(12345, "norletra-pat", "Paxton_Net2", NorletraUserType.StaffMember, connectionString));
            // The single row with no " and more" shows that saving again replaced the association
            // instead of adding a second one.
            Assert.Equal("12345 Paxton_Net2 S", Association("norletra-pat"));
            Assert.True(instance.DeleteUserFromDoorAccessDatabase(pat.Id));
            // The update runs with DateTime.MinValue as the date, and nothing is asserted about
            // its result.
            instance.UpdateUserInDoorAccessDatabase(4086, new User { FirstName = "Jo", MiddleName = "Ann", Surname = "Bloggs" }, DateTime.MinValue);
        }

        [Fact]
        public void ANewUserIsRemovedAgainWhenItsAssociationCannotBeWritten()
        {
            var users = new List<User> { new User { NorletraUserId = "norletra-sam", FirstName = "Sam", Surname = "Unsaved", ActiveAccount = true } };

            // Port 1 has no listener and the timeout is 2 seconds, so writing the association
            // fails and the door user just added is removed again.
            var log = instance.ImportNorletraUsersIntoDoorProviderDatabase("Data Source=127.0.0.1,1;Initial Catalog=NorletraV4;User id=sa;Password=x;Connect Timeout=2;", users, 1, 1);

            Assert.Equal(2, log.Count);
            // The door id in the message must be a positive whole number without a leading zero,
            // followed by the user's name in brackets.
            Assert.Matches(@"^Failed to update Norletra DoorAccessControlUser table with Door Solution User Id: [1-9][0-9]* \(Sam Unsaved\)$", log[0]);
            Assert.Equal("Users added: 1, Users updated: 0, Users removed due to sync error: 1, Added to NorleTra Association table: 0", log[1]);
            Assert.DoesNotContain(instance.GetUsers(false), u => u.Surname == "Unsaved");
        }

        [Fact]
        public void NothingIsImportedWithoutUsers()
        {
            // An empty list stops the import with this one message, before anything is added.
            Assert.Equal(new[] { "Cannot proceed with importing norletra users into door provider database as no norletra records were passed in" },
                instance.ImportNorletraUsersIntoDoorProviderDatabase(connectionString, new List<User>(), 1, 1));
        }
    }
}
