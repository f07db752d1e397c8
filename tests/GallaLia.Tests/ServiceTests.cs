/*
 * Checks the service-level client calls: whether the service is up, sign-in and tokens, users,
 * settings, licences, backup and sync, evacuation ids and directory mappings. Failures surface in
 * three ways: as exceptions (an authentication or internal exception from the company calls, and a
 * web exception from isUp), as a dictionary whose "Result" is "Fail", or as false from a
 * bool-returning call. Each test uses Net for the good connection and builds its own connection
 * info when it needs a bad password or a token-only login.
 */
using System;
using System.Linq;
using System.Threading.Tasks;
using GallaLia.Company;
using Xunit;
using static SelvoNia.Structures;
using NetworkInfo = GallaLia.NetworkInfo;

namespace GallaLia.Tests
{
    /// <summary>Status, sign-in, users, settings, licences and the service's housekeeping calls.</summary>
    public class ServiceTests : ApiTest
    {
        [Fact]
        public void StatusAndSignIn()
        {
            Assert.True(ClientFunctions.isUp(Net));
            Assert.Contains("Running", ClientFunctions.getStatus(Net));
            // The same base URL and user are tried twice, and only the password differs between
            // the passing call and the failing one.
            Assert.True(ClientFunctions.CheckAuthentication(new CRNetworkInfo { baseUrl = Net.baseUrl, userName = Net.userName, userPassword = Net.userPassword }, "p1", "d1"));
            Assert.False(ClientFunctions.CheckAuthentication(new CRNetworkInfo { baseUrl = Net.baseUrl, userName = Net.userName, userPassword = "wrong" }, "p1", "d1"));

            string token = ClientFunctions.GetSecurityToken(Net);
            Assert.True(ClientFunctions.IsTokenValid(Net, token));
            // A freshly generated GUID is never issued as a token, so it must be rejected.
            Assert.False(ClientFunctions.IsTokenValid(Net, Guid.NewGuid().ToString()));
            // This connection carries only the base URL and the token, with no user name or
            // password. The user name must therefore come from the token itself.
            var byToken = new NetworkInfo { baseUrl = Net.baseUrl, securityToken = token };
            Assert.Equal("operator@mail.example", ClientFunctions.GetUserNameFromToken(byToken));
        }

        [Fact]
        public void AWrongPasswordGivesAnAuthException()
        {
            var wrong = new NetworkInfo { baseUrl = Net.baseUrl, userName = Net.userName, userPassword = "wrong" };

            // With a bad password the company call throws DatastoreAuthException carrying
            // "Unauthorized", while isUp lets a plain WebException through, so the two sets of
            // calls report the same failure differently.
            var ex = Assert.Throws<DatastoreAuthException>(() => CompanyFunctions.GetCompanyList(wrong, true));
            Assert.Equal("Unauthorized", ex.Message);
            Assert.Throws<System.Net.WebException>(() => ClientFunctions.isUp(wrong));
        }

        [Fact]
        public void AServerErrorGivesAnInternalExceptionWithItsMessage()
        {
            var company = new SelvoNia.Company { Name = "Acme", Enabled = true };
            // The id returned by the first add is written back onto the object, so the second add
            // sends a company that already has a stored id.
            company.ID = Guid.Parse(Ok(CompanyFunctions.AddCompany(Net, company)));

            var ex = Assert.Throws<DatastoreInternalException>(() => CompanyFunctions.AddCompany(Net, company));
            // The message is the backend's own text, with the duplicate GUID in its standard
            // format.
            Assert.Equal("A Company with id " + company.ID + " already exists", ex.Message);
        }

        [Fact]
        public void UsersAndPermissions()
        {
            // DBSID is a new GUID each run, so the user never clashes with one left by an earlier
            // run.
            var user = new NorleTraUser { DBSID = Guid.NewGuid().ToString(), Password = "pw", ReadVisitors = true };
            Ok(ClientFunctions.AddUser(Net, user));

            Assert.True(ClientFunctions.GetUserByID(Net, user.DBSID).ReadVisitors);
            user.WriteVisitors = true;
            // The returned user already carries the flag, and the read after setUserDetails then
            // checks the stored record.
            Assert.True(ClientFunctions.SetUserPermission(Net, user, "WriteVisitors", "true").WriteVisitors);
            Ok(ClientFunctions.setUserDetails(Net, user));
            Assert.True(ClientFunctions.GetUserByID(Net, user.DBSID).WriteVisitors);
            Ok(ClientFunctions.DeleteUser(Net, user.DBSID));
            // A deleted user reads back as null.
            Assert.Null(ClientFunctions.GetUserByID(Net, user.DBSID));
        }

        [Fact]
        public void SettingsAndUserSettings()
        {
            // The angle brackets are part of the key and must survive the round trip unchanged.
            Ok(ClientFunctions.SetSetting(Net, "<DAC_PaxtonNet2Port>", "8025"));
            Ok(ClientFunctions.SetSetting(Net, "SchoolName", "Northfield"));

            Assert.Equal("8025", ClientFunctions.GetSetting(Net, "<DAC_PaxtonNet2Port>")["<DAC_PaxtonNet2Port>"]);
            // Ordinal sorting puts '<' (code 60) before 'S' (code 83), so the expected order is
            // fixed whatever the culture.
            Assert.Equal(new[] { "<DAC_PaxtonNet2Port>", "SchoolName" }, ClientFunctions.GetAllSettings(Net).Keys.OrderBy(k => k, StringComparer.Ordinal));
            Ok(ClientFunctions.DelSetting(Net, "SchoolName"));
            // A missing setting gives a dictionary whose "Result" is "Fail", not an exception.
            Assert.Equal("Fail", ClientFunctions.GetSetting(Net, "SchoolName")["Result"]);

            var userId = Guid.NewGuid();
            Ok(ClientFunctions.SetUserSetting(Net, new UserSettings { UserID = userId, SettingName = "Theme", SettingValue = "Dark" }));
            // A second user gets the same setting name, so the lookup below proves it filters by
            // UserID.
            Ok(ClientFunctions.SetUserSetting(Net, new UserSettings { UserID = Guid.NewGuid(), SettingName = "Theme", SettingValue = "Light" }));
            Assert.Equal("Dark", Assert.Single(ClientFunctions.GetUserSettings(Net, userId)).SettingValue);
        }

        [Fact]
        public async Task LicencesAreRefused()
        {
            Assert.Contains("Fail", ClientFunctions.ImportLicences(Net, "LICENCE-KEY"));
            Assert.Empty(ClientFunctions.GetLicences(Net));
            // The expiry date is earlier than today, which agrees with the licence import being
            // refused above.
            Assert.True(await Central.ServerFunctions.LicenceExpirationAsync(Net) < DateTime.Today);
        }

        [Fact]
        public async Task EmailBackupSyncAndEngineersCalls()
        {
            Ok(ClientFunctions.SendEmailRequest(Net, new MailRequest { MailTo = "office@mail.example", MailSubject = "Test", Message = "Hello" }));
            Assert.True(ClientFunctions.BackupDatabase(Net));
            // The backup is reported as still running right after it is started.
            Assert.True(ClientFunctions.IsDatabaseBackupRunning(Net));
            Assert.True(ClientFunctions.StartSync(Net));
            Assert.True(await Central.ServerFunctions.StatusAsync(Net));

            // The access code is compared with one fixed value.
            Assert.Equal("ENG-4816", ClientFunctions.GetNewEngineersAccessCode(Net));
        }

        [Fact]
        public void Evacuation()
        {
            string first = ClientFunctions.CreateEvacID(Net);
            Assert.True(Guid.TryParse(first, out _));
            // Two calls give different GUIDs, so each evacuation gets a new id.
            Assert.NotEqual(first, ClientFunctions.CreateEvacID(Net));
            Assert.Equal(new[] { "Fire drill" }, ClientFunctions.GetEvacReports(Net));
        }

        [Fact]
        public void ActiveDirectoryMappings()
        {
            Ok(ClientFunctions.AddADMapping(Net, "mail", "Email"));
            Ok(ClientFunctions.AddADMapping(Net, "sn", "Surname"));

            // Mappings come back as a dictionary from the first argument (the directory attribute)
            // to the second (the field name).
            Assert.Equal("Surname", ClientFunctions.ListADMappings(Net)["sn"]);
            Ok(ClientFunctions.DeleteADMapping(Net, "sn"));
            Assert.Equal(new[] { "mail" }, ClientFunctions.ListADMappings(Net).Keys);
            // Deleting a mapping that has already gone fails through "Result" instead of throwing.
            Assert.Equal("Fail", ClientFunctions.DeleteADMapping(Net, "sn")["Result"]);
        }
    }
}
