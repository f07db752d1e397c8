/*
 * Wraps each remote service endpoint in a static method that builds an HttpWebRequest through
 * Helpers from an HTTP verb and a relative path, then returns the reply as the declared type. Path
 * parameters follow the endpoint name, separated by '/'. Some pass through EscapePathSegment and
 * others are added as they are. Methods that send an object first attach it with
 * Helpers.WriteToWebRequest and only then call Helpers.RunWebRequest, so the body is in place
 * before the call that yields the result. One async method skips the helpers, builds its own
 * request and replaces the process-wide certificate callback.
 */
using System;
using System.Collections.Generic;
using System.Net;
using System.IO;
using static SelvoNia.Structures;
using Newtonsoft.Json;
using System.Net.Security;
using System.Security.Cryptography.X509Certificates;
using System.Globalization;
using System.Threading.Tasks;
namespace GallaLia
{
    public sealed partial class ClientFunctions
    {
        /// <summary>
        /// Certificate check for the calls that set their own: accepts a server certificate only when it validates.
        /// </summary>
        public static bool AcceptAllCertifications(object sender, X509Certificate certificate, X509Chain chain, SslPolicyErrors sslPolicyErrors)
        {
            // SslPolicyErrors is a flags value, so a name mismatch, a missing certificate or a
            // chain error each sets a bit and makes this comparison false.
            return sslPolicyErrors == SslPolicyErrors.None;
        }

        /// <summary>
        /// Returns the raw response text from Helpers.WebRequestResult without deserializing it.
        /// The request comes from the NoAuth helper variant rather than CreateWebRequest.
        /// </summary>
        public static string GetCurrentDatabaseName(NetworkInfo networkInfo)
        {
            HttpWebRequest request = Helpers.CreateWebRequestNoAuth(networkInfo, "GET", "GetCurrentDatabaseName", true);
            return Helpers.WebRequestResult(request);
        }

        public static List<string> GetOrganisationalUnits(NetworkInfo networkInfo)
        {
            // The endpoint name is the whole relative path here, and the reply is deserialized
            // into a list of strings.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "GetOrganisationalUnits", true);

            return Helpers.RunWebRequest<List<string>>(request);
        }

        public static string GetUserNameFromToken(NetworkInfo networkInfo)
        {
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "GetUserNameFromToken", true);
            return Helpers.RunWebRequest<string>(request);
        }

        public static Dictionary<string, string> AddUser(NetworkInfo networkInfo, NorleTraUser userObject)
        {
            // The user object is written into the request body before RunWebRequest is called,
            // because that call returns the deserialized reply.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "POST", "AddUser", true);          
            Helpers.WriteToWebRequest(request, userObject);
            return Helpers.RunWebRequest<Dictionary<string, string>>(request);
        }

        public static Dictionary<string, string> UpdateReleaseNotes(NetworkInfo networkInfo, string DBSID, string Url)
        {
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "POST", "UpdateReleaseNotes/" + DBSID + "/" + EscapePathSegment(Url), true);
            return Helpers.RunWebRequest<Dictionary<string, string>>(request);
        }

        public static string getStatus(NetworkInfo networkInfo)
        {
            // Like GetCurrentDatabaseName, this uses the NoAuth helper variant and returns the
            // body as plain text.
            HttpWebRequest request = Helpers.CreateWebRequestNoAuth(networkInfo, "GET", "status", true);

            return Helpers.WebRequestResult(request);
        }

        public static List<ExtendedVisitorDetails> getVisitorDetailsByDate(NetworkInfo networkInfo, DateTime startDate, DateTime finishDate, bool returnEvents, bool returnAnswers, bool reverseDate, string siteId)
        {
            // InvariantCulture fixes the Gregorian calendar and the ':' and '.' separators
            // whatever the thread culture is. HH gives 24-hour time and fff keeps milliseconds, so
            // 9:05:03.007 in the afternoon formats as 21:05:03.007.
            string sDateStart = System.Net.WebUtility.HtmlEncode(startDate.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture));
            // HtmlEncode changes only characters such as <, >, & and quotes. The digits, dashes,
            // space, colons and dot of this format pass through unchanged.
            string sDateEnd = System.Net.WebUtility.HtmlEncode(finishDate.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture));

            // Segment order is start, end, returnEvents, returnAnswers, reverseDate, siteId. Each
            // bool renders as True or False, and reverseDate gets the same text through implicit
            // string conversion. A null siteId concatenates as an empty string and leaves a
            // trailing slash.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "getVisitorDetailsByDate/" + sDateStart + "/" + sDateEnd 
                + "/" + returnEvents.ToString() + "/" + returnAnswers.ToString() + "/" + reverseDate + "/" + siteId, true);
            return Helpers.RunWebRequest<List<ExtendedVisitorDetails>>(request);
        }

        public static List<ExtendedVisitorDetails> getVisitorDetailsByDateImg(NetworkInfo networkInfo, DateTime startDate, DateTime finishDate, bool returnEvents, bool returnAnswers, bool reverseDate, string siteId)
        {
            string sDateStart = System.Net.WebUtility.HtmlEncode(startDate.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture));
            string sDateEnd = System.Net.WebUtility.HtmlEncode(finishDate.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture));

            // Same path layout and parameter order as getVisitorDetailsByDate, sent to the Img
            // endpoint and deserialized into the same list type.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "getVisitorDetailsByDateImg/" + sDateStart + "/" + sDateEnd
                + "/" + returnEvents.ToString() + "/" + returnAnswers.ToString() + "/" + reverseDate + "/"+siteId, true);
            return Helpers.RunWebRequest<List<ExtendedVisitorDetails>>(request);
        }

        public static List<ExtendedVisitorDetails> getCurrentlySignedInVisitors(NetworkInfo networkInfo, bool returnEvents, bool returnAnswers, string siteId)
        {
            // The two flags render as True or False, and siteId is appended unescaped as the last
            // segment.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "getCurrentlySignedInVisitors/" + returnEvents.ToString() + "/" + returnAnswers.ToString() + "/" + siteId, true);
            return Helpers.RunWebRequest<List<ExtendedVisitorDetails>>(request);
        }

        public static async Task<DateTime?> GetLatestVisitorSignInTimeByDBSIDAsync(NetworkInfo networkInfo, Guid dbsID)
        {
            // Assigning ServicePointManager.ServerCertificateValidationCallback replaces the
            // callback for the whole process, so later HttpWebRequest connections made anywhere
            // also go through ValidateServerCertificate.
            System.Net.ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(ValidateServerCertificate);
            // string.Format puts no separator between baseUrl and the endpoint name, so baseUrl
            // must already end with '/'. The Guid is written in its default hyphenated 32-digit
            // form.
            HttpWebRequest webRequest = WebRequest.CreateHttp(string.Format("{0}{1}/{2}", networkInfo.baseUrl, "GetLatestVisitorSignInTimeByDBSID", dbsID));
            webRequest.Method = "GET";
            // The request is built directly, so only the proxy settings from
            // Helpers.ConfigureProxy are taken from the shared helpers.
            webRequest.Proxy = Helpers.ConfigureProxy(networkInfo);
            // For HttpWebRequest, GetResponseAsync throws WebException on an error status, and the
            // using blocks dispose the response and reader whether the read succeeds or throws.
            using (WebResponse resp = await webRequest.GetResponseAsync())
                using(StreamReader reader = new StreamReader(resp.GetResponseStream()))
                {
                    var retVal = await reader.ReadToEndAsync();
                    // A JSON null in the body deserializes to a null DateTime?, so a missing
                    // sign-in time is returned as null rather than raising an error.
                    return JsonConvert.DeserializeObject<DateTime?>(retVal);
                }
        }

        /// <summary>
        /// Makes a value safe as a single path segment. Null becomes an empty string, and otherwise
        /// Uri.EscapeDataString percent-encodes reserved characters, so "a/b c" becomes "a%2Fb%20c"
        /// instead of splitting into two segments.
        /// </summary>
        private static string EscapePathSegment(string value)
        {
            return value == null ? string.Empty : Uri.EscapeDataString(value);
        }

        /// <summary>
        /// Serves as the process-wide callback set in GetLatestVisitorSignInTimeByDBSIDAsync and
        /// keeps the same rule: the connection is accepted only when no policy error bit is set.
        /// </summary>
        private static bool ValidateServerCertificate(object sender, X509Certificate certification, X509Chain chain, 
            SslPolicyErrors sslPolicyErrors)
        {
            return sslPolicyErrors == SslPolicyErrors.None;
        }

        public static List<BasicVisitorDetails> VisitorsNamed(NetworkInfo networkInfo, String match)
        {
            // The search text is escaped, so a match such as "Smith/Jones" reaches the server as
            // one segment, "Smith%2FJones".
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "VisitorsNamed/" + EscapePathSegment(match), true);
            return Helpers.RunWebRequest<List<BasicVisitorDetails>>(request);
        }

        public static Dictionary<string, string> addVisitorPhoto(NetworkInfo networkInfo, VisitorImage imageObject)
        {

            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "POST", "addVisitorPhoto", true);
            // The image object travels in the POST body, and the request returned by
            // WriteToWebRequest is the one that is run.
            request = Helpers.WriteToWebRequest(request, imageObject);
            return Helpers.RunWebRequest<Dictionary<string, string>>(request);
        }

        public static Dictionary<string, string> GetVisitorPhoto(NetworkInfo networkInfo, string visitorId, bool Thumbnail)
        {
            
            // visitorId is appended unescaped, and Thumbnail renders as True or False in the last
            // segment.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "GetVisitorPhoto/" + visitorId + "/" + Thumbnail, true);
            return Helpers.RunWebRequest<Dictionary<string, string>>(request);
        }

        public static List<VisitorImage> GetVisitorPhotos(NetworkInfo networkInfo, getVisitorPhotosRequest request)
        {

            // The filter object goes in a POST body rather than the path, which is why the local
            // is named httpWebRequest and the parameter keeps the name request.
            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "POST", "GetVisitorPhotos", true);
            httpWebRequest = Helpers.WriteToWebRequest(httpWebRequest, request);
            return Helpers.RunWebRequest<List<VisitorImage>>(httpWebRequest);
        }

        public static Dictionary<string, string> GetSetting(NetworkInfo networkInfo, string settingName)
        {

            // settingName is not escaped, so it must contain no '/', '?' or '#' if it is to stay
            // one segment.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "GetSetting/" + settingName, true);
            return Helpers.RunWebRequest<Dictionary<string, string>>(request);
        }

        public static Dictionary<string, string> DelSetting(NetworkInfo networkInfo, string settingName)
        {

            // The deletion is sent as a GET, with the setting name appended unescaped in the same
            // way as GetSetting.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "DelSetting/" + settingName, true);
            return Helpers.RunWebRequest<Dictionary<string, string>>(request);
        }

        public static NorleTraUser SetUserPermission(NetworkInfo networkInfo, NorleTraUser user, string permission, string pvalue)
        {

            // permission and pvalue go unescaped into the path, while the user object goes in the
            // body. The reply is deserialized back into a NorleTraUser.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "POST", "SetUserPermission/" + permission + "/" + pvalue, true);
            request = Helpers.WriteToWebRequest(request, user);
            return Helpers.RunWebRequest<NorleTraUser>(request);
        }

        public static Dictionary<string, string> SetUserPassword(NetworkInfo networkInfo, string currentPassword, string newPassword)
        {

            // Both passwords are escaped separately, so characters such as '/', '?', '#' or '%'
            // stay inside their own segment; "p/ss" is sent as "p%2Fss".
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "POST", "SetUserPassword/" + EscapePathSegment(currentPassword) + "/" + EscapePathSegment(newPassword), true);
            return Helpers.RunWebRequest<Dictionary<string, string>>(request);
        }

        public static bool StartSync(NetworkInfo networkInfo)
        {
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "StartSync", true);
            // The reply is deserialized straight into a bool.
            return Helpers.RunWebRequest<bool>(request);
        }

        public static bool MasterEventFromSlave(NetworkInfo networkInfo, DBSEvent DBSEvent)
        {

            // The same DBSEvent shape is posted here and in SlaveEventFromMaster, so the endpoint
            // name alone tells the server which direction the event is going.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "POST", "MasterEventFromSlave", true);
            request = Helpers.WriteToWebRequest(request, DBSEvent);
            return Helpers.RunWebRequest<bool>(request);
        }

        public static bool SlaveEventFromMaster(NetworkInfo networkInfo, DBSEvent DBSEvent)
        {

            // Mirrors MasterEventFromSlave, with a different endpoint name and the same body and
            // bool reply.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "POST", "SlaveEventFromMaster", true);
            request = Helpers.WriteToWebRequest(request, DBSEvent);
            return Helpers.RunWebRequest<bool>(request);
        }

        public static Dictionary<string, string> setUserDetails(NetworkInfo networkInfo, NorleTraUser user)
        {
            // Sends the whole user object as the POST body and returns the server's key/value
            // reply.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "POST", "setUserDetails", true);
            request = Helpers.WriteToWebRequest(request, user);
            return Helpers.RunWebRequest<Dictionary<string, string>>(request);
        }

        public static Dictionary<string, string> DeleteUser(NetworkInfo networkInfo, string UserId)
        {
            // A POST with no body; the user id alone, unescaped, identifies the target.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "POST", "DeleteUser/" + UserId, true);
            return Helpers.RunWebRequest<Dictionary<string, string>>(request);
        }

        public static Dictionary<string, string> SuspendUser(NetworkInfo networkInfo, NorleTraUser user, bool suspend)
        {
            // The suspend flag renders as True or False in the path, and the affected user is sent
            // in the body.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "POST", "SuspendUser/" + suspend.ToString(), true);
            request = Helpers.WriteToWebRequest(request, user);
            return Helpers.RunWebRequest<Dictionary<string, string>>(request);
        }

        public static string GetSecurityToken(NetworkInfo networkInfo)
        {
            // The token is deserialized as a JSON string value from the authenticated request.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "GetSecurityToken", true);
            return Helpers.RunWebRequest<string>(request);
        }

        public static bool BackupDatabase(NetworkInfo networkInfo)
        {
            // Starts a backup with an authenticated GET and returns the server's bool reply.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "BackupDatabase", true);
            return Helpers.RunWebRequest<bool>(request);
        }

        public static bool IsDatabaseBackupRunning(NetworkInfo networkInfo)
        {
            // Uses the NoAuth helper variant, unlike BackupDatabase, and deserializes the reply
            // into a bool.
            HttpWebRequest request = Helpers.CreateWebRequestNoAuth(networkInfo, "GET", "IsDatabaseBackupRunning", true);
            return Helpers.RunWebRequest<bool>(request);
        }

        public static bool CheckAuthentication(CRNetworkInfo networkInfo, string PartnerID, string DeviceID)
        {
            // Calls the helper overload that takes only baseUrl, then serializes the whole
            // CRNetworkInfo object as the POST body.
            HttpWebRequest request = Helpers.CreateWebRequestNoAuth(networkInfo.baseUrl, "POST", "CheckAuthentication", true);
            request = Helpers.WriteToWebRequest(request, networkInfo);
            return Helpers.RunWebRequest<bool>(request);
        }

        public static bool isUp(NetworkInfo networkInfo)
        {
            // Authenticated GET whose bool reply reports the server state.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "isUp", true);
            return Helpers.RunWebRequest<bool>(request);
        }

        public static Dictionary<string, string> SendEmailRequest(NetworkInfo networkInfo, MailRequest emreq)
        {
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "POST", "SendEmailRequest", true);
            // The mail request object is written as the POST body before the call runs.
            request = Helpers.WriteToWebRequest(request, emreq);
            return Helpers.RunWebRequest<Dictionary<string, string>>(request);
        }

        public static Dictionary<string, string> SignInVisitor(NetworkInfo networkInfo, ExtendedVisitorDetails user)
        {
            // Posts the full visitor details as the body; SignVisitorOut below uses the same body
            // type on its own endpoint.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "POST", "SignInVisitor", true);
            request = Helpers.WriteToWebRequest(request, user);
            return Helpers.RunWebRequest<Dictionary<string, string>>(request);
        }

        public static Dictionary<string, string> SignVisitorOut(NetworkInfo networkInfo, ExtendedVisitorDetails user)
        {
            // Same request shape as SignInVisitor, with only the endpoint name changed.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "POST", "SignVisitorOut", true);
            request = Helpers.WriteToWebRequest(request, user);
            return Helpers.RunWebRequest<Dictionary<string, string>>(request);
        }

        public static ExtendedVisitorDetails GetVisitorDetailsById(NetworkInfo networkInfo,
            string visitorId, bool returnEvents, bool returnAnswers)
        {
            // Both flags are concatenated directly and so render as True or False after the
            // unescaped visitorId.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "GetVisitorDetailsById/" +
                                                                                  visitorId + "/" + returnEvents +
                                                                                  "/" + returnAnswers, true);
            return Helpers.RunWebRequest<ExtendedVisitorDetails>(request);
        }

        public static NorleTraUser GetUser(NetworkInfo networkInfo)
        {
            // No path parameters; the reply is deserialized into a NorleTraUser.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "GetUser", true);

            return Helpers.RunWebRequest<NorleTraUser>(request);
        }

        public static NorleTraUser GetUserByID(NetworkInfo networkInfo, String DBSID)
        {
            // DBSID is appended unescaped as the single path parameter.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "GetUserByID/" + DBSID, true);

            return Helpers.RunWebRequest<NorleTraUser>(request);
        }

        public static NorleTraUser GetUserByEmail(NetworkInfo networkInfo, String Email)
        {
            // Email is appended unescaped, so a character such as '/' or '#' in it would change
            // the path.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "GetUserByEmail/" + Email, true);

            return Helpers.RunWebRequest<NorleTraUser>(request);
        }

        public static Boolean ResetPassword(NetworkInfo networkInfo, string username, string password, string code)
        {
            // All three values are escaped one by one, and a null among them becomes an empty
            // segment between slashes.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "POST", "ResetPassword/" + EscapePathSegment(username) + "/" + EscapePathSegment(password) + "/" + EscapePathSegment(code), true);

            return Helpers.RunWebRequest<Boolean>(request);
        }

        public static Boolean SendPasswordReset(NetworkInfo networkInfo, string username, string key)
        {
            // username and key are escaped separately, and the reply is a bool.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "POST", "SendPasswordReset/"+ EscapePathSegment(username) + "/" + EscapePathSegment(key), true);
            return Helpers.RunWebRequest<Boolean>(request);
        }

        public static Boolean CheckPasswordReset(NetworkInfo networkInfo, string username, string code)
        {
            // Checks a reset code with a GET whose two escaped segments carry username and code.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "CheckPasswordReset/"+ EscapePathSegment(username) + "/" + EscapePathSegment(code), true);
            return Helpers.RunWebRequest<Boolean>(request);
        }

        public static string GetNewEngineersAccessCode(NetworkInfo networkInfo)
        {
            // Returns the deserialized string reply of an authenticated GET.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "GetNewEngineersAccessCode", true);
            return Helpers.RunWebRequest<string>(request);
        }

        public static Boolean CheckCore(NetworkInfo networkInfo, string CoreID)
        {
            // CoreID is appended unescaped, and the reply is deserialized into a Boolean.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "CheckCore/" + CoreID, true);

            return Helpers.RunWebRequest<Boolean>(request);
        }

        public static List<string> GetEvacReports(NetworkInfo networkInfo)
        {
            // The reply is deserialized into a list of strings.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "GetEvacReports", true);
            return Helpers.RunWebRequest<List<string>>(request);
        }

        public static string CreateEvacID(NetworkInfo networkInfo)
        {
            // Returns a new identifier as a deserialized string.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "CreateEvacID", true);
            return Helpers.RunWebRequest<string>(request);
        }

        public static List<CustomQuestions> GetQuestions(NetworkInfo networkInfo, bool IncludeActiveForVisitors, bool IncludeRetired)
        {
            // Flags appear in the order IncludeActiveForVisitors, then IncludeRetired, each as
            // True or False.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "GetQuestions/" + IncludeActiveForVisitors.ToString() + "/" + IncludeRetired.ToString(), true);

            return Helpers.RunWebRequest<List<CustomQuestions>>(request);
        }

        public static Dictionary<string, string> AddAnswer(NetworkInfo networkInfo, CustomAnswers bodycontent)
        {
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "POST", "AddAnswer", true);
            // The answer object is sent as the POST body.
            request = Helpers.WriteToWebRequest(request, bodycontent);
            return Helpers.RunWebRequest<Dictionary<string, string>>(request);
        }

        public static string SignVisitorBackIn(NetworkInfo networkInfo, string visitorId, string partnerId, string deviceId)
        {
            // Only visitorId is placed in the path, and the reply is read as a string.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "SignVisitorBackIn/"+visitorId, true);
            return Helpers.RunWebRequest<string>(request);
        }

        public static string CreateNewClub(NetworkInfo networkInfo, CRClubInfo club, string partnerId, string deviceId)
        {
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "CreateNewClub/"+ club, true);
            return Helpers.RunWebRequest<string>(request);
        }

        public static Dictionary<string, string> SignVisitorInAgain(NetworkInfo networkInfo, string visitorId, string Location, string siteId)
        {
            // visitorId, Location and siteId go unescaped into a POST path with no body, so none
            // of them may contain '/'.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "POST", "SignVisitorInAgain/"+visitorId+ "/"+Location+"/"+siteId, true);
            return Helpers.RunWebRequest<Dictionary<string, string>>(request);
        }

        public static Dictionary<string, string> UpdateComments(NetworkInfo networkInfo, string Guid, string Comments)
        {
            // The string parameter named Guid goes in as it is, while the free-text Comments is
            // escaped so spaces or slashes in it stay within the last segment.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "POST", "UpdateComments/" + Guid +"/"+ EscapePathSegment(Comments), true);
            return Helpers.RunWebRequest<Dictionary<string, string>>(request);
        }

        public static Dictionary<string, string> ChangeScanCode(NetworkInfo networkInfo, string UserID, string ScanCode)
        {
            // Both UserID and ScanCode are appended unescaped.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "POST", "ChangeScanCode/" + UserID + "/" + ScanCode, true);
            return Helpers.RunWebRequest<Dictionary<string, string>>(request);
        }

        public static Dictionary<string, string> DeleteVisitor(NetworkInfo networkInfo, string visitorId)
        {
            // POST with no body; the visitor id in the path identifies the record.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "POST", "DeleteVisitor/"+ visitorId, true);
            return Helpers.RunWebRequest<Dictionary<string, string>>(request);
        }

        public static Dictionary<string, string> DeleteVisitorActivity(NetworkInfo networkInfo, string visitorId)
        {
            // Same shape as DeleteVisitor, sent to the activity endpoint.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "POST", "DeleteVisitorActivity/" + visitorId, true);
            return Helpers.RunWebRequest<Dictionary<string, string>>(request);
        }

        public static ScanInfo IdentifyScanCode(NetworkInfo networkInfo, string ScanCode)
        {
            // ScanCode is appended unescaped, and the reply is deserialized into a ScanInfo.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "IdentifyScanCode/"+ ScanCode, true);
            return Helpers.RunWebRequest<ScanInfo>(request);
        }

        public static Dictionary<string, string> DeleteScanCode(NetworkInfo networkInfo, string ScanCode)
        {
            // Uses the HTTP DELETE verb, with the code as the last path segment.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "DELETE", "DeleteScanCode/"+ ScanCode, true);
            return Helpers.RunWebRequest<Dictionary<string, string>>(request);
        }

        public static async Task<Boolean> DeleteScancodesAsync(NetworkInfo networkInfo, IEnumerable<string> scanIds)
        {
            // A DELETE that carries a body: the ids are written asynchronously, and that write is
            // awaited before GetResultAsync runs the request.
            var request = Helpers.CreateWebRequest(networkInfo, "DELETE", "DeleteScancodes", true);
            request = await Helpers.WriteToWebRequestAsync(request, scanIds);
            return await Helpers.GetResultAsync<bool>(request);
        }

        public static List<ScanInfo> GetScanCodesByUserID(NetworkInfo networkInfo, string UserId)
        {
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "GetScanCodesByUserID/"+ UserId, true);
            return Helpers.RunWebRequest<List<ScanInfo>>(request);
        }

        public static List<ScanInfo> ListAllScanCodes(NetworkInfo networkInfo)
        {
            // Synchronous form; ListAllScanCodesAsync calls the same endpoint.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "ListAllScanCodes", true);
            return Helpers.RunWebRequest<List<ScanInfo>>(request);
        }

        public static async Task<List<ScanInfo>> ListAllScanCodesAsync(NetworkInfo networkInfo)
        {
            var request = Helpers.CreateWebRequest(networkInfo, "GET", "ListAllScanCodes", true);
            // Same endpoint as ListAllScanCodes, awaited through RunWebRequestAsync instead of
            // blocking.
            return await Helpers.RunWebRequestAsync<List<ScanInfo>>(request);
        }

        public static Dictionary<string, string> GetAllSettings(NetworkInfo networkInfo)
        {
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "GetAllSettings", true);
            // All settings come back as one string-to-string dictionary.
            return Helpers.RunWebRequest<Dictionary<string, string>>(request);
        }

        public static Dictionary<string, string> WriteLog(NetworkInfo networkInfo, LogEntry logEntry)
        {
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "POST", "WriteLog", true);
            // The log entry is sent as the POST body.
            request = Helpers.WriteToWebRequest(request, logEntry);
            return Helpers.RunWebRequest<Dictionary<string, string>>(request);
        }

        public static List<DBSRecord> GetBasicDBSDetails(NetworkInfo networkInfo, bool IncludeStaff, bool IncludeNonStaff, bool IncludeDisabled, bool IncludeImages)
        {
            // Four flags in the order IncludeStaff, IncludeNonStaff, IncludeDisabled,
            // IncludeImages, each rendered as True or False.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "GetBasicDBSDetails/" + IncludeStaff.ToString() + "/" + IncludeNonStaff.ToString() + "/" + IncludeDisabled.ToString() + "/"+ IncludeImages.ToString(), true);
            return Helpers.RunWebRequest<List<DBSRecord>>(request);
        }

        public static List<DBSRecord> GetDBSCurrentlySignedIn(NetworkInfo networkInfo)
        {
            // Synchronous counterpart of GetDBSCurrentlySignedInAsync, on the same endpoint.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "GetDBSCurrentlySignedIn", true);
            return Helpers.RunWebRequest<List<DBSRecord>>(request);
        }

        public static async Task<List<DBSRecord>> GetDBSCurrentlySignedInAsync(NetworkInfo networkInfo)
        {
            var request = Helpers.CreateWebRequest(networkInfo, "GET", "GetDBSCurrentlySignedIn", true);
            // Awaits the same endpoint as GetDBSCurrentlySignedIn.
            return await Helpers.RunWebRequestAsync<List<DBSRecord>>(request);
        }

        public static DBSRecord GetBasicDBSRecord(NetworkInfo networkInfo, string DBSID)
        {
            // DBSID is appended unescaped, and the reply is one DBSRecord.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "GetBasicDBSRecord/" + DBSID, true);
            return Helpers.RunWebRequest<DBSRecord>(request);
        }

        public static List<DBSExtendedRecord> ObtainExtendedDBSRecordsByDateLastModified(NetworkInfo networkInfo, bool IncludeStaff, bool IncludeNonStaff, DateTime DateLastModified)
        {
            // Only the date part is formatted, so any time of day on DateLastModified is dropped
            // from the request.
            string sDateLastModified = System.Net.WebUtility.HtmlEncode(DateLastModified.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture));

            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "ObtainExtendedDBSRecordsByDateLastModified/" + IncludeStaff.ToString() + "/" + IncludeNonStaff.ToString() + "/" + sDateLastModified, true);
            return Helpers.RunWebRequest<List<DBSExtendedRecord>>(request);
        }

        public static List<DBSExtendedRecord> GetExtendedDBSRecords(NetworkInfo networkInfo, bool IncludeStaff, bool IncludeNonStaff, bool IncludeDisabled)
        {
            // Three flags in the order IncludeStaff, IncludeNonStaff, IncludeDisabled.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "GetExtendedDBSRecords/" + IncludeStaff.ToString() + "/" + IncludeNonStaff.ToString() + "/" + IncludeDisabled.ToString(), true);
            return Helpers.RunWebRequest<List<DBSExtendedRecord>>(request);
        }

        public static List<DBSExtendedRecord> GetExtendedDBSRecordsImg(NetworkInfo networkInfo, bool IncludeStaff, bool IncludeNonStaff, bool IncludeDisabled)
        {
            // Same flags and order as GetExtendedDBSRecords, sent to the Img endpoint.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "GetExtendedDBSRecordsImg/" + IncludeStaff.ToString() + "/" + IncludeNonStaff.ToString() + "/" + IncludeDisabled.ToString(), true);
            return Helpers.RunWebRequest<List<DBSExtendedRecord>>(request);
        }

        public static Dictionary<string, string> AddFingerPrint(NetworkInfo networkInfo, FingerPrintInfo FP)
        {
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "POST", "AddFingerPrint", true);
            // The fingerprint object is written as the POST body.
            request = Helpers.WriteToWebRequest(request, FP);
            return Helpers.RunWebRequest<Dictionary<string, string>>(request);
        }

        public static Dictionary<string, string> DeleteFingerPrint(NetworkInfo networkInfo, string UserID)
        {
            // Uses DELETE with the unescaped user id as the path parameter.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "DELETE", "DeleteFingerPrint/" + UserID, true);
            return Helpers.RunWebRequest<Dictionary<string, string>>(request);
        }

        public static List<FingerPrintInfo> ListFingerprints(NetworkInfo networkInfo, string UserID)
        {
            // Lists fingerprints for the unescaped user id given in the path.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "ListFingerprints/" + UserID, true);
            return Helpers.RunWebRequest<List<FingerPrintInfo>>(request);
        }

        public static FingerPrintResponse IdentifyUserBasedOnFingerPrint(NetworkInfo networkInfo, string FPData)
        {
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "POST", "IdentifyUserBasedOnFingerPrint", true);
            // The fingerprint data string itself is passed to WriteToWebRequest as the body
            // object, and the reply is deserialized into a FingerPrintResponse.
            request = Helpers.WriteToWebRequest(request, FPData);
            return Helpers.RunWebRequest<FingerPrintResponse>(request);
        }
    }
}
