/*
 * Checks Active Directory sign-in and user listing against the API that ApiTest starts for each
 * test. A sign-in call returns a token string, with an empty string meaning refusal, and each
 * token it issues is then checked with ClientFunctions.IsTokenValid.
 */
using System;
using System.Linq;
using Xunit;

namespace GallaLia.Tests
{
    /// <summary>Active Directory sign-in and users, through the AccountManagement stand-in and the API stand-in.</summary>
    public class ActiveDirectoryTests : ApiTest
    {
        [Fact]
        public void SingleSignOnSendsTheGroupAndTheCurrentUser()
        {
            // The group decides the outcome: the staff group yields a token carrying the current
            // Windows user name, while the other group gives an empty string.
            string token = ActiveDirectory.PerformADSSOAuth(Net.baseUrl, "NorleTra Staff");

            Assert.True(ClientFunctions.IsTokenValid(Net, token));
            Assert.Equal(Environment.UserName, ClientFunctions.GetUserNameFromToken(new NetworkInfo { baseUrl = Net.baseUrl, securityToken = token }));
            Assert.Equal("", ActiveDirectory.PerformADSSOAuth(Net.baseUrl, "NorleTra Office"));
        }

        [Fact]
        public void SignInWithADirectoryAccount()
        {
            string token = ActiveDirectory.PerformADAuth(Net.baseUrl, "jbloggs", "jo-secret");

            Assert.True(ClientFunctions.IsTokenValid(Net, token));
            Assert.Equal("", ActiveDirectory.PerformADAuth(Net.baseUrl, "jbloggs", "wrong"));
            Assert.Equal("", ActiveDirectory.PerformADAuth(Net.baseUrl, "nobody", "jo-secret"));
        }

        [Fact]
        public void DirectoryUsersAreNarrowedByTheFilter()
        {
            // The filter acts as a distinguished-name scope: the domain root gives three users,
            // the Staff unit two, the Admin unit one.
            Assert.Equal(new[] { "jbloggs", "stester" }, ActiveDirectory.GetADUsers(Net, "OU=Staff,DC=school,DC=example").Select(u => u.ADUsername));
            Assert.Equal(3, ActiveDirectory.GetADUsers(Net, "DC=school,DC=example").Count);
            Assert.Equal("CN=Office,OU=Admin,DC=school,DC=example", Assert.Single(ActiveDirectory.GetADUsers(Net, "OU=Admin,DC=school,DC=example")).DistinguishedName);
        }
    }
}
