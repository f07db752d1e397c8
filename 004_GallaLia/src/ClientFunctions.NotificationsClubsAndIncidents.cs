/*
 * Wraps calls to a remote JSON-over-HTTP service for notifications and their history, recurring
 * clubs and their members and actions, incidents and their lookup lists, visitor quick-pick lists,
 * translations and languages, and group members. Most methods build an HttpWebRequest by hand.
 * They set the static certificate validation callback, join networkInfo.baseUrl with an endpoint
 * name and any path segments, add four credential headers and a proxy from Helpers.ConfigureProxy,
 * and may write a JSON body. They then read the whole reply and deserialize it with Json.NET. The
 * remaining methods hand these steps to Helpers.CreateWebRequest, Helpers.WriteToWebRequest and
 * Helpers.RunWebRequest. No method keeps state of its own or catches exceptions, so transport,
 * HTTP status and JSON errors all reach the caller.
 */
using SelvoNia;
using static SelvoNia.Structures;
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.DirectoryServices.AccountManagement;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Security;

namespace GallaLia
{
    public sealed partial class ClientFunctions
    {
        /// <summary>
        /// Post a notification
        /// </summary>
        /// <param name="networkInfo"></param>
        /// <param name="Notification"></param>
        /// <returns></returns>
        public static Dictionary<string, string> AddNotification(NetworkInfo networkInfo, Notification Notification)
        {
            // ServerCertificateValidationCallback is a static ServicePointManager property shared
            // by the whole AppDomain. This assignment replaces any callback that other code
            // installed, and it stays in force after the method returns. Each hand-built request
            // in this class repeats it before creating its request.
            ServicePointManager.ServerCertificateValidationCallback = AcceptAllCertifications;
            // The URL is plain string concatenation with no separator added, so
            // networkInfo.baseUrl must already end with a slash. A base ending in "/api/" gives
            // ".../api/AddNotification", while one ending in "/api" gives
            // ".../apiAddNotification". The cast to HttpWebRequest fails for a non-HTTP scheme.
            HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "AddNotification");
            httpWebRequest.ContentType = "application/json";
            httpWebRequest.Method = "POST";
            // Credentials travel as custom request headers on every call, copied straight from
            // networkInfo. No local check is made that they are present or well formed.
            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            // The proxy is worked out again for each request from the same networkInfo, so a
            // change to its proxy settings applies from the next call on.
            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            // The method and headers must all be set before this point, because HttpWebRequest
            // rejects header changes once the request stream has been requested.
            using (StreamWriter streamWriter = new StreamWriter(httpWebRequest.GetRequestStream()))
            {
                // Serialization uses Json.NET default settings, so the server receives the
                // object's public members under their own names. A null argument is sent as the
                // literal null.
                string json = JsonConvert.SerializeObject(Notification);

                streamWriter.Write(json);
                streamWriter.Flush();
                // Close ends the request stream and so completes the body. This has to happen
                // before GetResponse below, which sends the request and waits for the reply. The
                // using block disposing the writer again afterwards has no further effect.
                streamWriter.Close();

                // GetResponse is synchronous and blocks until headers arrive. For a 4xx or 5xx
                // status it throws WebException instead of returning, so a refusal by the server
                // reaches the caller as an exception, not as a dictionary entry.
                var httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();
                using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
                {
                    var result = streamReader.ReadToEnd();
                    // The reply must be a flat JSON object. Primitive values such as numbers are
                    // converted to strings, a body of null yields a null dictionary, and a nested
                    // object or array as a value makes deserialization throw.
                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(result);
                }
            }
        }

        /// <summary>
        /// Retreive all notifications that have not yet been handed out
        /// </summary>
        /// <param name="networkInfo"></param>
        /// <returns></returns>
        public static List<Notification> GetNotifications(NetworkInfo networkInfo)
        {
            ServicePointManager.ServerCertificateValidationCallback = AcceptAllCertifications;
            // Being a GET with no body, this request sets no ContentType and opens no request
            // stream; the response is requested straight after the headers.
            HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetNotifications");
            httpWebRequest.Method = "GET";
            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            var httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();
            using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
            {
                var result = streamReader.ReadToEnd();
                // A JSON array becomes the list. An empty array gives an empty list, while a body
                // of null gives null, so callers that iterate the result need to handle both.
                return JsonConvert.DeserializeObject<List<Notification>>(result);
            }
        }

        /// <summary>
        /// Delete a notification
        /// </summary>
        /// <param name="networkInfo"></param>
        /// <param name="NotificationId"></param>
        /// <returns></returns>
        public static Dictionary<string, string> DeleteNotification(NetworkInfo networkInfo, string NotificationId)
        {
            ServicePointManager.ServerCertificateValidationCallback = AcceptAllCertifications;
            // NotificationId is appended raw as the last path segment. A null id gives
            // "DeleteNotification/" with nothing after it, and an id containing '/' or '?' changes
            // the path or starts a query string, so ids are expected to be plain tokens.
            HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "DeleteNotification/" + NotificationId);
            httpWebRequest.ContentType = "application/json";
            httpWebRequest.Method = "DELETE";
            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            var httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();
            using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
            {
                var result = streamReader.ReadToEnd();
                // The same rules as the other dictionary replies apply: flat object, values
                // readable as strings, and a null body yields null.
                return JsonConvert.DeserializeObject<Dictionary<string, string>>(result);
            }
        }

        /// <summary>
        /// Add a notification history
        /// </summary>
        /// <param name="networkInfo"></param>
        /// <param name="NotHist"></param>
        /// <returns></returns>
        public static Dictionary<string, string> AddNotificationHistory(NetworkInfo networkInfo, NotificationHistory NotHist)
        {
            ServicePointManager.ServerCertificateValidationCallback = AcceptAllCertifications;
            // This follows the same POST sequence as AddNotification: headers first, then the JSON
            // body, then the blocking read of the reply.
            HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "AddNotificationHistory");
            httpWebRequest.ContentType = "application/json";
            httpWebRequest.Method = "POST";
            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            using (StreamWriter streamWriter = new StreamWriter(httpWebRequest.GetRequestStream()))
            {
                // The history record is serialized whole with default settings, so any identifier
                // linking it to its notification has to be set on NotHist by the caller.
                string json = JsonConvert.SerializeObject(NotHist);

                streamWriter.Write(json);
                streamWriter.Flush();
                streamWriter.Close();

                var httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();
                using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
                {
                    var result = streamReader.ReadToEnd();
                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(result);
                }
            }
        }

        /// <summary>
        /// Get a list of notification histories from a notification ID
        /// </summary>
        /// <param name="networkInfo"></param>
        /// <param name="NotificationID"></param>
        /// <returns></returns>
        public static List<NotificationHistory> GetHistoryByNotificationId(NetworkInfo networkInfo, string NotificationID)
        {
            ServicePointManager.ServerCertificateValidationCallback = AcceptAllCertifications;
            // NotificationID goes into the path unescaped, so the same plain-token rule as
            // DeleteNotification applies here.
            HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetHistoryByNotificationId/" + NotificationID);
            httpWebRequest.Method = "GET";
            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            var httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();
            using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
            {
                var result = streamReader.ReadToEnd();
                // Each array element is mapped onto NotificationHistory by member name. JSON
                // members with no matching member are ignored under Json.NET defaults.
                return JsonConvert.DeserializeObject<List<NotificationHistory>>(result);
            }
        }

        /// <summary>
        /// Add a recurring club to Norletra
        /// </summary>
        /// <param name="networkInfo"></param>
        /// <param name="RecurringClub"></param>
        /// <returns></returns>
        public static Dictionary<string, string> AddRecurringClub(NetworkInfo networkInfo, SelvoNia.Structures.RecurringClub RecurringClub)
        {
            // The endpoint takes the serialized club as the request body.
            ServicePointManager.ServerCertificateValidationCallback = AcceptAllCertifications;
            HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "AddRecurringClub");
            httpWebRequest.ContentType = "application/json";
            httpWebRequest.Method = "POST";
            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            using (StreamWriter streamWriter = new StreamWriter(httpWebRequest.GetRequestStream()))
            {
                // The parameter shares its type's name. Inside this method the name RecurringClub
                // refers to the parameter, which is why the type elsewhere is written fully
                // qualified.
                string json = JsonConvert.SerializeObject(RecurringClub);

                streamWriter.Write(json);
                streamWriter.Flush();
                streamWriter.Close();

                var httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();
                using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
                {
                    var result = streamReader.ReadToEnd();
                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(result);
                }
            }
        }

        /// <summary>
        /// Retrieve a list of recurring clubs from Norletra
        /// </summary>
        /// <param name="networkInfo"></param>
        /// <returns></returns>
        public static List<SelvoNia.Structures.RecurringClub> ListRecurringClubs(NetworkInfo networkInfo)
        {
            ServicePointManager.ServerCertificateValidationCallback = AcceptAllCertifications;
            // The endpoint takes no arguments, so the result depends only on the credentials and
            // base URL in networkInfo.
            HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "ListRecurringClubs");
            httpWebRequest.Method = "GET";
            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            var httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();
            using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
            {
                var result = streamReader.ReadToEnd();
                // The element type is written fully qualified to match the parameter type of
                // AddRecurringClub. Objects read here can therefore be passed back to
                // AddRecurringClub unchanged.
                return JsonConvert.DeserializeObject<List<SelvoNia.Structures.RecurringClub>>(result);
            }
        }

        /// <summary>
        /// Delete a club
        /// </summary>
        /// <param name="networkInfo"></param>
        /// <param name="ClubId"></param>
        /// <returns></returns>
        public static Dictionary<string, string> DeleteRecurringClub(NetworkInfo networkInfo, string ClubId)
        {
            ServicePointManager.ServerCertificateValidationCallback = AcceptAllCertifications;
            // ClubId is concatenated as-is; a null id gives "DeleteRecurringClub/" with an empty
            // final segment.
            HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "DeleteRecurringClub/" + ClubId);
            httpWebRequest.ContentType = "application/json";
            httpWebRequest.Method = "DELETE";
            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            var httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();
            using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
            {
                var result = streamReader.ReadToEnd();
                return JsonConvert.DeserializeObject<Dictionary<string, string>>(result);
            }
        }

        /// <summary>
        /// Add a member of a club
        /// </summary>
        /// <param name="networkInfo"></param>
        /// <param name="ClubMember"></param>
        /// <returns></returns>
        public static Dictionary<string, string> AddClubMember(NetworkInfo networkInfo, ClubMember ClubMember)
        {
            ServicePointManager.ServerCertificateValidationCallback = AcceptAllCertifications;
            HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "AddClubMember");
            httpWebRequest.ContentType = "application/json";
            httpWebRequest.Method = "POST";
            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            using (StreamWriter streamWriter = new StreamWriter(httpWebRequest.GetRequestStream()))
            {
                // The member object is the whole body. Which club it joins is carried inside
                // ClubMember, not in the URL.
                string json = JsonConvert.SerializeObject(ClubMember);

                streamWriter.Write(json);
                streamWriter.Flush();
                streamWriter.Close();

                var httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();
                using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
                {
                    var result = streamReader.ReadToEnd();
                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(result);
                }
            }
        }

        /// <summary>
        /// Retreive a list of members by a Club ID
        /// </summary>
        /// <param name="networkInfo"></param>
        /// <param name="ClubId"></param>
        /// <returns></returns>
        public static List<ClubMember> ListClubMembers(NetworkInfo networkInfo, string ClubId)
        {
            // Here the work is delegated to Helpers. CreateWebRequest receives networkInfo, the
            // HTTP method, the relative path and a flag, and RunWebRequest is asked for a
            // List<ClubMember>. This method does not assign the certificate callback, headers or
            // proxy itself, so those come from the Helpers code.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "ListClubMembers/" + ClubId, true);
            return Helpers.RunWebRequest<List<ClubMember>>(request);
        }

        /// <summary>
        /// Retreive a list of members by a List of Club IDs
        /// </summary>
        /// <param name="networkInfo"></param>
        /// <param name="ReturnActions"></param>
        /// <param name="ReturnPupilInfo"></param>
        /// <param name="clubs"></param>
        /// <returns></returns>
        public static List<ClubMember> ListClubMembersByClubs(NetworkInfo networkInfo, bool ReturnActions, bool ReturnPupilInfo, List<string> clubs)
        {
            ServicePointManager.ServerCertificateValidationCallback = AcceptAllCertifications;
            // The two flags are sent through bool.ToString, which gives "True" or "False". For
            // example, ReturnActions true and ReturnPupilInfo false produce
            // "ListClubMembersByClubs/True/False".
            HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "ListClubMembersByClubs/" + ReturnActions.ToString() + "/" + ReturnPupilInfo.ToString());
            httpWebRequest.ContentType = "application/json";
            // POST is used so that the list of club ids travels in the body, leaving the path to
            // carry only the two flags.
            httpWebRequest.Method = "POST";
            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);


            using (StreamWriter streamWriter = new StreamWriter(httpWebRequest.GetRequestStream()))
            {
                // The club ids serialize as a JSON array of strings: ids "7" and "9" produce
                // ["7","9"]. An empty list sends [] and a null list sends null.
                string json = JsonConvert.SerializeObject(clubs);

                streamWriter.Write(json);
                streamWriter.Flush();
                streamWriter.Close();

                var httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();
                using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
                {
                    var result = streamReader.ReadToEnd();
                    // Members for all requested clubs come back in one flat list. Grouping them by
                    // club is left to the caller, using whatever club field each ClubMember
                    // carries.
                    return JsonConvert.DeserializeObject<List<ClubMember>>(result);
                }
            }
        }



        /// <summary>
        /// Delete a club member
        /// </summary>
        /// <param name="networkInfo"></param>
        /// <param name="ClubId"></param>
        /// <param name="PupilId"></param>
        /// <returns></returns>
        public static Dictionary<string, string> DeleteClubMember(NetworkInfo networkInfo, string ClubId, string PupilId)
        {
            ServicePointManager.ServerCertificateValidationCallback = AcceptAllCertifications;
            // The segment order is fixed as club then pupil. ClubId "12" with PupilId "40"
            // produces "DeleteClubMember/12/40", and swapping the arguments targets a different
            // pair.
            HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "DeleteClubMember/" + ClubId + "/" + PupilId);
            httpWebRequest.ContentType = "application/json";
            httpWebRequest.Method = "DELETE";
            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            var httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();
            using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
            {
                var result = streamReader.ReadToEnd();
                return JsonConvert.DeserializeObject<Dictionary<string, string>>(result);
            }
        }

        /// <summary>
        /// Retrieve all actions for a club
        /// </summary>
        /// <param name="networkInfo"></param>
        /// <param name="ClubId"></param>
        /// <returns></returns>
        public static List<ClubActions> GetClubActions(NetworkInfo networkInfo, string ClubId)
        {
            ServicePointManager.ServerCertificateValidationCallback = AcceptAllCertifications;
            // ClubId becomes the only path segment; a null id leaves the segment empty.
            HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetClubActions/" + ClubId);
            httpWebRequest.Method = "GET";
            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            var httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();
            using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
            {
                var result = streamReader.ReadToEnd();
                // The reply is read as a list, so even a single action must arrive inside a JSON
                // array.
                return JsonConvert.DeserializeObject<List<ClubActions>>(result);
            }
        }

        /// <summary>
        /// Add an incident to the system
        /// </summary>
        /// <param name="networkInfo"></param>
        /// <param name="Incident"></param>
        /// <returns></returns>
        public static Dictionary<string, string> AddIncident(NetworkInfo networkInfo, Incident Incident)
        {
            ServicePointManager.ServerCertificateValidationCallback = AcceptAllCertifications;
            // The incident is created from the serialized body alone; no id or type goes in the
            // URL.
            HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "AddIncident");
            httpWebRequest.ContentType = "application/json";
            httpWebRequest.Method = "POST";
            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            using (StreamWriter streamWriter = new StreamWriter(httpWebRequest.GetRequestStream()))
            {
                // Default Json.NET settings serialize any DateTime members of Incident in ISO 8601
                // form, which differs from the custom path format used by GetIncidentsByDateRange.
                string json = JsonConvert.SerializeObject(Incident);

                streamWriter.Write(json);
                streamWriter.Flush();
                streamWriter.Close();

                var httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();
                using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
                {
                    var result = streamReader.ReadToEnd();
                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(result);
                }
            }
        }

        /// <summary>
        /// Delete an incident
        /// </summary>
        /// <param name="networkInfo"></param>
        /// <param name="IncidentID"></param>
        /// <returns></returns>
        public static Dictionary<string, string> DeleteIncident(NetworkInfo networkInfo, string IncidentID)
        {
            ServicePointManager.ServerCertificateValidationCallback = AcceptAllCertifications;
            // IncidentID is appended raw as the final segment, under the same plain-token rule as
            // the other delete calls.
            HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "DeleteIncident/" + IncidentID);
            httpWebRequest.ContentType = "application/json";
            httpWebRequest.Method = "DELETE";
            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            var httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();
            using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
            {
                var result = streamReader.ReadToEnd();
                return JsonConvert.DeserializeObject<Dictionary<string, string>>(result);
            }
        }

        /// <summary>
        /// Retrieve a list of incidents within a certain date range
        /// </summary>
        /// <param name="networkInfo"></param>
        /// <param name="DateFrom"></param>
        /// <param name="DateTo"></param>
        /// <returns></returns>
        public static List<Incident> GetIncidentsByDateRange(NetworkInfo networkInfo, DateTime DateFrom, DateTime DateTo)
        {
            ServicePointManager.ServerCertificateValidationCallback = AcceptAllCertifications;
            // Both dates use the invariant culture, so separators do not depend on the thread's
            // culture. The pattern gives a four-digit year, 24-hour time and milliseconds with no
            // time-zone marker, so DateTime.Kind is dropped and local and UTC values look the same
            // to the server. The space and colons in the time part travel inside path segments,
            // and DateFrom is always placed before DateTo.
            HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetIncidentsByDateRange/" + DateFrom.ToString("yyyy-MM-dd HH:mm:ss.fff", System.Globalization.CultureInfo.InvariantCulture) + "/" + DateTo.ToString("yyyy-MM-dd HH:mm:ss.fff", System.Globalization.CultureInfo.InvariantCulture));
            httpWebRequest.Method = "GET";
            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            var httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();
            using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
            {
                var result = streamReader.ReadToEnd();
                // An array of incidents is expected; an empty array means no incident matched the
                // range.
                return JsonConvert.DeserializeObject<List<Incident>>(result);
            }
        }

        /// <summary>
        /// Retrieve an incident from an incident ID
        /// </summary>
        /// <param name="networkInfo"></param>
        /// <param name="IncidentID"></param>
        /// <returns></returns>
        public static Incident GetIncidentById(NetworkInfo networkInfo, string IncidentID)
        {
            // Unlike most lookups here, a single Incident is requested, not a list. What happens
            // when the id matches nothing depends on what the server returns and how RunWebRequest
            // handles it.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "GetIncidentById/" + IncidentID, true);
            return Helpers.RunWebRequest<Incident>(request);
        }


        /// <summary>
        /// Retrieve a list of incidents for a person by their ID
        /// </summary>
        /// <param name="networkInfo"></param>
        /// <param name="PersonID"></param>
        /// <returns></returns>
        public static List<Incident> GetIncidentByPersonId(NetworkInfo networkInfo, string PersonID)
        {
            // A person may have several incidents, hence a list result built from the path
            // "GetIncidentByPersonId/" plus the raw id.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "GetIncidentByPersonId/" + PersonID, true);
            return Helpers.RunWebRequest<List<Incident>>(request);
        }

        /// <summary>
        /// Retrieve a list of incidents by type
        /// </summary>
        /// <param name="networkInfo"></param>
        /// <param name="PType"></param>
        /// <returns></returns>
        public static List<Incident> GetIncidentByType(NetworkInfo networkInfo, string PType)
        {
            ServicePointManager.ServerCertificateValidationCallback = AcceptAllCertifications;
            // PType is placed in the path unescaped, so a type name containing a space, '/' or '?'
            // changes the URL that is sent. Values taken from IncidentTypes are passed as they
            // were returned.
            HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetIncidentByType/" + PType);
            httpWebRequest.Method = "GET";
            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            var httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();
            using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
            {
                var result = streamReader.ReadToEnd();
                return JsonConvert.DeserializeObject<List<Incident>>(result);
            }
        }

        /// <summary>
        /// Retrieve all incident types for this Norletra instace
        /// </summary>
        /// <param name="networkInfo"></param>
        /// <returns></returns>
        public static List<string> IncidentTypes(NetworkInfo networkInfo)
        {
            ServicePointManager.ServerCertificateValidationCallback = AcceptAllCertifications;
            // This endpoint takes no arguments and returns a plain array of strings, which can be
            // fed back into GetIncidentByType.
            HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "IncidentTypes");
            httpWebRequest.Method = "GET";
            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            var httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();
            using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
            {
                var result = streamReader.ReadToEnd();
                return JsonConvert.DeserializeObject<List<string>>(result);
            }
        }

        /// <summary>
        /// Retrieve a list of incident locations
        /// </summary>
        /// <param name="networkInfo"></param>
        /// <returns></returns>
        public static List<string> IncidentLocations(NetworkInfo networkInfo)
        {
            ServicePointManager.ServerCertificateValidationCallback = AcceptAllCertifications;
            // Like IncidentTypes, this is a parameterless GET whose reply is a bare JSON array of
            // strings.
            HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "IncidentLocations");
            httpWebRequest.Method = "GET";
            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            var httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();
            using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
            {
                var result = streamReader.ReadToEnd();
                return JsonConvert.DeserializeObject<List<string>>(result);
            }
        }

        /// <summary>
        /// Get a list of company names for use in visitor quick pick
        /// </summary>
        /// <param name="networkInfo"></param>
        /// <param name="fromDate"></param>
        /// <param name="toDate"></param>
        /// <returns></returns>
        public static List<string> GetVisitorCompanyList(NetworkInfo networkInfo, DateTime fromDate, DateTime toDate)
        {
            // Both dates are formatted with the same invariant pattern as GetIncidentsByDateRange
            // and then passed through WebUtility.HtmlEncode before they go into the path.
            string from = WebUtility.HtmlEncode(fromDate.ToString("yyyy-MM-dd HH:mm:ss.fff", System.Globalization.CultureInfo.InvariantCulture));
            string to = WebUtility.HtmlEncode(toDate.ToString("yyyy-MM-dd HH:mm:ss.fff", System.Globalization.CultureInfo.InvariantCulture));
            // The relative path has no leading slash and is not joined with baseUrl here.
            // CreateWebRequest receives it as given.
            string relativeUrl = $"GetVisitorCompanyList/{from}/{to}";
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", relativeUrl, true);
            return Helpers.RunWebRequest<List<string>>(request);
        }

        /// <summary>
        /// Get a list of name and signing in dates for use in a visitor quickpick
        /// </summary>
        /// <param name="networkInfo"></param>
        /// <param name="fromDate"></param>
        /// <param name="toDate"></param>
        /// <returns></returns>
        public static List<VisitorQuickPick> GetVisitorNameList(NetworkInfo networkInfo, DateTime fromDate, DateTime toDate)
        {
            // This uses the same date handling as GetVisitorCompanyList, so the two quick-pick
            // lists can be requested for one identical range.
            string from = WebUtility.HtmlEncode(fromDate.ToString("yyyy-MM-dd HH:mm:ss.fff", System.Globalization.CultureInfo.InvariantCulture));
            string to = WebUtility.HtmlEncode(toDate.ToString("yyyy-MM-dd HH:mm:ss.fff", System.Globalization.CultureInfo.InvariantCulture));
            string relativeUrl = $"GetVisitorNameList/{from}/{to}";
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", relativeUrl, true);
            // Each array element is mapped onto a VisitorQuickPick by member name.
            return Helpers.RunWebRequest<List<VisitorQuickPick>>(request);
        }


        /// <summary>
        /// Returns the translation of any API string
        /// </summary>
        /// <param name="networkInfo"></param>
        /// <param name="translationData"></param>
        /// <returns></returns>
        public static string getTranslation(NetworkInfo networkInfo, Translation translationData)
        {
            // The order is create, write, run. The request returned by WriteToWebRequest replaces
            // the local variable, so whatever object it returns is the one that gets run.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "POST", "getTranslation", true);
            request = Helpers.WriteToWebRequest(request, translationData);
            // The string type argument asks RunWebRequest for one string result, not a list or
            // dictionary.
            return Helpers.RunWebRequest<string>(request);
        }

        /// <summary>
        /// Returns a list of all the languages available and to be used for this API
        /// </summary>
        /// <param name="networkInfo"></param>
        /// <param name="IncludeDisabled"></param>
        /// <returns></returns>
        public static List<Language> getLanguages(NetworkInfo networkInfo, bool IncludeDisabled)
        {
            // The flag becomes "True" or "False" in the path, so passing false requests
            // "GetLanguages/False".
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "GetLanguages/" + IncludeDisabled.ToString(), true);
            return Helpers.RunWebRequest<List<Language>>(request);
        }

        /// <summary>
        /// Set whether a language is in use
        /// </summary>
        /// <param name="networkInfo"></param>
        /// <param name="IsoCode"></param>
        /// <param name="InUse"></param>
        /// <returns></returns>
        public static Dictionary<string, string> SetLanguageInUse(NetworkInfo networkInfo, string IsoCode, bool InUse)
        {
            ServicePointManager.ServerCertificateValidationCallback = AcceptAllCertifications;
            // Both values go into the path. IsoCode "fr" with InUse true produces
            // "SetLanguageInUse/fr/True". The request is a GET with no body, so everything the
            // server needs must fit in those two segments.
            HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "SetLanguageInUse/" + IsoCode + "/" + InUse.ToString());
            httpWebRequest.Method = "GET";
            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            var httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();
            using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
            {
                var result = streamReader.ReadToEnd();
                // The outcome comes back as a string-to-string dictionary, the same shape as the
                // add and delete calls.
                return JsonConvert.DeserializeObject<Dictionary<string, string>>(result);
            }
        }

        /// <summary>
        /// Deletes a group member
        /// </summary>
        /// <param name="networkInfo"></param>
        /// <param name="MemberId"></param>
        /// <returns></returns>
        public static Dictionary<string, string> DeleteGroupMember(NetworkInfo networkInfo, string MemberId)
        {
            ServicePointManager.ServerCertificateValidationCallback = AcceptAllCertifications;
            // Despite removing a record, this request is sent as a GET with no body or
            // ContentType. MemberId is appended raw as the only segment.
            HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "DeleteGroupMember/" + MemberId);
            httpWebRequest.Method = "GET";
            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            var httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();
            using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
            {
                var result = streamReader.ReadToEnd();
                // A null body gives a null dictionary, and a non-success status has already
                // surfaced as a WebException from GetResponse above.
                return JsonConvert.DeserializeObject<Dictionary<string, string>>(result);
            }
        }
    }
}
