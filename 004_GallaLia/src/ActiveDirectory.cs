/*
 * Calls a remote service for Active Directory work through Helpers, which builds, writes and runs
 * each request. Two calls sign in without prior credentials by posting a body: one from the
 * signed-in Windows user's identity and one from a given username and password. Both return the
 * server's reply as a string. A third call, made with NetworkInfo, fetches users matching a
 * distinguished-name filter.
 */
using System.Collections.Generic;

using System.Net;
using SelvoNia;
using static SelvoNia.Structures;
using Microsoft.Win32;
using System.DirectoryServices;
using Newtonsoft.Json;
using Newtonsoft.Json.Converters;
using System.Net.Http;
using System.Net.Http.Headers;
using static GallaLia.ActiveDirectory;
using System.DirectoryServices.AccountManagement;

namespace GallaLia
{
    public sealed class ActiveDirectory
    {
        public static string PerformADSSOAuth(string baseUrl, string ADgroupName)
        {
            // With no domain name given, the context binds to the domain of the computer running
            // this code.
            using (PrincipalContext context = new PrincipalContext(ContextType.Domain))
            {
                // Get the group by its name
                GroupPrincipal group = GroupPrincipal.FindByIdentity(context, ADgroupName);

                // Get the current user
                UserPrincipal currentUser = UserPrincipal.Current;

                ADSSOData adssoData = new ADSSOData();
                // If no group matches the name, FindByIdentity returns null, so the group SID is
                // sent as null instead of throwing.
                adssoData.ADGroupSID = group?.Sid.ToString();
                adssoData.ADSID = currentUser.Sid.ToString();
                adssoData.ADUsername = currentUser.SamAccountName;

                HttpWebRequest webRequest = Helpers.CreateWebRequestNoAuth(baseUrl, "POST", "/PerformADSSOAuth", true);
                webRequest = Helpers.WriteToWebRequest(webRequest, adssoData);

                return Helpers.RunWebRequest<string>(webRequest);
            }
        }

        public static string PerformADAuth(string baseUrl, string username, string password)
        {
            ADData adData = new ADData();
            adData.ADUsername = username;
            adData.ADPassword = password;

            HttpWebRequest webRequest = Helpers.CreateWebRequestNoAuth(baseUrl, "POST", "/PerformADAuth", true);
            webRequest = Helpers.WriteToWebRequest(webRequest, adData);

            return Helpers.RunWebRequest<string>(webRequest);
        }

        public static List<ADUserResponse> GetADUsers(NetworkInfo networkInfo, string distinguishedNameFilter)
        {
            // URL-encoding keeps commas and equals signs in a distinguished name intact within the
            // query string.
            HttpWebRequest webRequest = Helpers.CreateWebRequest(networkInfo, "GET", "/GetADUsers?distinguishedNameFilterString=" + WebUtility.UrlEncode(distinguishedNameFilter), true);

            return Helpers.RunWebRequest<List<ADUserResponse>>(webRequest);
        }
    }
}
