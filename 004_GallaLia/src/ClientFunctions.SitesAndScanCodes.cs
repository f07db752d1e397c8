/*
 * Wraps server endpoints for reasons, pupil and DBS events, sites, scan codes, visitor lists and
 * report queries as static methods that each send one HTTP request and return the deserialized
 * JSON reply. Many methods build the HttpWebRequest by hand: they set the process-wide certificate
 * callback, append the endpoint path to networkInfo.baseUrl, add the four credential headers, set
 * the proxy, optionally write a JSON body, then read and deserialize the reply. The others hand
 * the same steps to Helpers.CreateWebRequest, WriteToWebRequest, and RunWebRequest or GetResult.
 * No state is kept between calls apart from that global callback, and only the two Async methods
 * avoid blocking the caller.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.IO;
using System.Web;
using Newtonsoft.Json;
using static SelvoNia.Structures;
using System.Net.Http;
using System.Threading.Tasks;
using System.Collections.Concurrent;

namespace GallaLia {
    public sealed partial class ClientFunctions {
        /// <summary>
        /// Add Access Violation Reason
        /// </summary>
        /// <param name="networkInfo">Network setting for connection</param>
        /// <param name="Reason">Reason Information</param>
        /// <returns>[0] Result: OK / Fail
        /// <para>[1] Value: Error message if fail</para></returns>
        public static Dictionary<string, string> AddReason(NetworkInfo networkInfo, SelvoNia.Structures.Reason Reason) {
            // ServerCertificateValidationCallback is a static setting, so this assignment covers
            // every later HTTPS connection in the process, not just this request. Each hand-built
            // method in this class reassigns it before creating its request; the Helpers-based
            // methods do not assign it here.
            ServicePointManager.ServerCertificateValidationCallback = new System.Net.Security.RemoteCertificateValidationCallback(AcceptAllCertifications);
            // The base URL is joined by plain concatenation, so it must end with a slash. A base
            // ending in api/ gives .../api/AddReason, while one ending in api would give
            // .../apiAddReason.
            HttpWebRequest httpRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "AddReason");
            httpRequest.ContentType = "application/json";
            httpRequest.Method = "POST";
            // Credentials go out as four custom headers on every request rather than through HTTP
            // authentication. Each hand-built method adds the same four in the same way.
            httpRequest.Headers.Add("Username", networkInfo.userName);
            httpRequest.Headers.Add("Password", networkInfo.userPassword);
            httpRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            httpRequest.Proxy = Helpers.ConfigureProxy(networkInfo); ;

            // GetRequestStream starts the request, so Method, ContentType, headers and proxy must
            // all be set above this point; HttpWebRequest rejects header changes once writing has
            // begun.
            using (StreamWriter writer = new StreamWriter(httpRequest.GetRequestStream())) {
                string json = JsonConvert.SerializeObject(Reason);

                writer.Write(json);
                writer.Flush();
                // Closing the writer also closes the request stream, which completes the body
                // before GetResponse asks for the reply. The enclosing using then disposes a
                // writer that is already closed, which does nothing further.
                writer.Close();

                // GetResponse throws WebException for 4xx and 5xx statuses and for network
                // failures, so callers see those as exceptions rather than as a result dictionary.
                HttpWebResponse response = (HttpWebResponse)httpRequest.GetResponse();

                using (StreamReader streamReader = new StreamReader(response.GetResponseStream())) {
                    var result = streamReader.ReadToEnd();
                    // If the reply body is the JSON literal null, the method returns a null
                    // dictionary rather than an empty one.
                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(result);
                }
            }
        }

        /// <summary>
        /// All arguments travel as path segments rather than a query string: start date, end date,
        /// then the two flags, in that fixed order.
        /// </summary>
        public static List<SelvoNia.Structures.PupilWithEvents> GetPupilsWithEvents(NetworkInfo networkInfo, DateTime StartDate, DateTime EndDate, bool IncludeDisabledPupils, bool IncludeImages) {
            ServicePointManager.ServerCertificateValidationCallback = new System.Net.Security.RemoteCertificateValidationCallback(AcceptAllCertifications);

            // For the yyyy-MM-dd pattern, HtmlEncode returns the text unchanged, since digits and
            // hyphens have no HTML meaning. The custom format uses the current culture's calendar
            // for the year.
            string cleanStartDateString = WebUtility.HtmlEncode(StartDate.ToString("yyyy-MM-dd"));
            string cleanEndDateString = WebUtility.HtmlEncode(EndDate.ToString("yyyy-MM-dd"));

            // bool.ToString() yields capitalised True or False. With IncludeDisabledPupils true
            // and IncludeImages false, the path ends in
            // GetPupilsWithEvents/<start>/<end>/True/False.
            HttpWebRequest httpRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetPupilsWithEvents/" + cleanStartDateString + "/" + cleanEndDateString + "/" + IncludeDisabledPupils.ToString() + "/" + IncludeImages.ToString());

            httpRequest.Method = "GET";
            httpRequest.Headers.Add("Username", networkInfo.userName);
            httpRequest.Headers.Add("Password", networkInfo.userPassword);
            httpRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpRequest.Headers.Add("SecurityToken", networkInfo.securityToken);

            httpRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            // The reply is read only after the headers and proxy are in place; a GET needs no
            // request body, so GetResponse is called directly.
            HttpWebResponse response = (HttpWebResponse)httpRequest.GetResponse();

            using (StreamReader streamReader = new StreamReader(response.GetResponseStream())) {
                var result = streamReader.ReadToEnd();
                // The reply is expected to be a JSON array of PupilWithEvents objects; a JSON null
                // body gives a null list.
                return JsonConvert.DeserializeObject<List<PupilWithEvents>>(result);
            }
        }

        /// <summary>
        /// Builds the same kind of date path as GetPupilsWithEvents, but through Helpers. PupilId
        /// is inserted as it stands, so it must not contain a slash, or it would split into extra
        /// segments.
        /// </summary>
        public static List<PupilEvent> GetPupilEvents(NetworkInfo networkInfo, DateTime StartDate, DateTime EndDate, string PupilId, bool IncludeImages) {
            string stringStartDate = WebUtility.HtmlEncode(StartDate.ToString("yyyy-MM-dd"));
            string stringEndDate = WebUtility.HtmlEncode(EndDate.ToString("yyyy-MM-dd"));

            // string.Format renders the bool through ToString, so IncludeImages appears as True or
            // False, matching the flag text of the hand-built methods.
            string url = string.Format("GetPupilEvents/{0}/{1}/{2}/{3}", stringStartDate, stringEndDate, PupilId, IncludeImages);
            // Unlike the other Helpers-based calls in this class, this one uses the three-argument
            // form of CreateWebRequest.
            var httpWebRequest = Helpers.CreateWebRequest(networkInfo, "GET", url);
            return Helpers.RunWebRequest<List<PupilEvent>>(httpWebRequest);
        }

        /// <summary>
        /// Issues a GET to LastPupilGroupEvent with the pupil id as the only path segment and
        /// deserializes the reply into a single PupilEvent.
        /// </summary>
        public static PupilEvent LastPupilGroupEvent(NetworkInfo networkInfo, string PupilId) {
            var httpWebRequest = Helpers.CreateWebRequest(networkInfo, "GET", "LastPupilGroupEvent/" + PupilId, true);

            return Helpers.RunWebRequest<PupilEvent>(httpWebRequest);
        }

        /// <summary>
        /// Retrieve list of columns for a table
        /// </summary>
        /// <param name="networkInfo">Network setting for connection</param>
        /// <param name="Table">Table Name</param>
        /// <returns>
        /// [0] Fieldname
        /// <para>[1] Type</para>
        /// </returns>
        public static Dictionary<string, string> GetColumns(NetworkInfo networkInfo, string Table) {
            ServicePointManager.ServerCertificateValidationCallback = new System.Net.Security.RemoteCertificateValidationCallback(AcceptAllCertifications);
            HttpWebRequest httpRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "getColumns/" + Table);
            httpRequest.Method = "GET";
            httpRequest.Headers.Add("Username", networkInfo.userName);
            httpRequest.Headers.Add("Password", networkInfo.userPassword);
            httpRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            httpRequest.Proxy = Helpers.ConfigureProxy(networkInfo);
            HttpWebResponse response = (HttpWebResponse)httpRequest.GetResponse();

            using (StreamReader streamReader = new StreamReader(response.GetResponseStream())) {
                var result = streamReader.ReadToEnd();
                return JsonConvert.DeserializeObject<Dictionary<string, string>>(result);
            }
        }

        /// <summary>
        /// Customized Reports
        /// </summary>
        /// <param name="networkInfo">Network setting for connection</param>
        /// <param name="GetXMLDataObject">GetXMLDataObject Information</param>
        /// <returns>XML Data as JSON</returns>
        public static string GetXMLData(NetworkInfo networkInfo, SelvoNia.Structures.GetXMLDataObject GetXMLDataObject) {
            ServicePointManager.ServerCertificateValidationCallback = new System.Net.Security.RemoteCertificateValidationCallback(AcceptAllCertifications);
            HttpWebRequest httpRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetXMLData");
            httpRequest.ContentType = "application/json";
            httpRequest.Method = "POST";
            httpRequest.Headers.Add("Username", networkInfo.userName);
            httpRequest.Headers.Add("Password", networkInfo.userPassword);
            httpRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            httpRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            // The body is written, flushed and closed before the response is requested, in the
            // same order AddReason uses.
            using (StreamWriter writer = new StreamWriter(httpRequest.GetRequestStream())) {
                string json = JsonConvert.SerializeObject(GetXMLDataObject);

                writer.Write(json);
                writer.Flush();
                writer.Close();

                HttpWebResponse response = (HttpWebResponse)httpRequest.GetResponse();

                using (StreamReader streamReader = new StreamReader(response.GetResponseStream())) {
                    var result = streamReader.ReadToEnd();
                    return JsonConvert.DeserializeObject<string>(result);
                }
            }
        }

        /// <summary>
        /// Customized Reports
        /// </summary>
        /// <param name="networkInfo">Network setting for connection</param>
        /// <param name="GetXMLJoinObject">GetXMLJoinObject Information</param>
        /// <returns>XML Join Data as JSON</returns>
        public static string GetXMLJoin(NetworkInfo networkInfo, SelvoNia.Structures.GetXMLJoinObject GetXMLJoinObject) {
            ServicePointManager.ServerCertificateValidationCallback = new System.Net.Security.RemoteCertificateValidationCallback(AcceptAllCertifications);
            HttpWebRequest httpRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetXMLJoin");
            httpRequest.ContentType = "application/json";
            httpRequest.Method = "POST";
            httpRequest.Headers.Add("Username", networkInfo.userName);
            httpRequest.Headers.Add("Password", networkInfo.userPassword);
            httpRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            httpRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            using (StreamWriter writer = new StreamWriter(httpRequest.GetRequestStream())) {
                string json = JsonConvert.SerializeObject(GetXMLJoinObject);

                writer.Write(json);
                writer.Flush();
                writer.Close();

                // A WebException raised here passes straight to the caller; nothing in this method
                // catches it.
                HttpWebResponse response = (HttpWebResponse)httpRequest.GetResponse();

                using (StreamReader streamReader = new StreamReader(response.GetResponseStream())) {
                    var result = streamReader.ReadToEnd();
                    return JsonConvert.DeserializeObject<string>(result);
                }
            }
        }

        /// <summary>
        /// Get Extended DBS Signin Record
        /// </summary>
        /// <param name="networkInfo">Network setting for connection</param>
        /// <param name="DBSID">DBSID Information</param>
        /// <returns>Extended DBS Record</returns>
        public static SelvoNia.Structures.DBSExtendedRecord GetExtendedDBSRecord(NetworkInfo networkInfo, string DBSID) {
            var httpWebRequest = Helpers.CreateWebRequest(networkInfo, "GET", "GetExtendedDBSRecord/" + DBSID, true);
            return Helpers.RunWebRequest<SelvoNia.Structures.DBSExtendedRecord>(httpWebRequest);
        }

        /// <summary>
        /// Unlike the date-only endpoints, these bounds include a time of day, and dbsId comes
        /// before the dates, the reverse of GetPupilEvents, which puts the id after them.
        /// </summary>
        public static List<DBSEvent> GetDBSEvents(NetworkInfo networkInfo, string dbsId, DateTime StartDate, DateTime EndDate) {
            // HtmlEncode keeps the space and colons. In a custom format, ':' is replaced by the
            // current culture's time separator. When the Uri is built, the space is
            // percent-encoded, so the segment arrives as the date, then %20, then the time.
            string stringStartDate = WebUtility.HtmlEncode(StartDate.ToString("yyyy-MM-dd HH:mm:ss"));
            string stringEndDate = WebUtility.HtmlEncode(EndDate.ToString("yyyy-MM-dd HH:mm:ss"));

            string url = string.Format("GetDBSEvents/{0}/{1}/{2}", dbsId, stringStartDate, stringEndDate);
            var httpWebRequest = Helpers.CreateWebRequest(networkInfo, "GET", url, true);
            return Helpers.RunWebRequest<List<DBSEvent>>(httpWebRequest);
        }

        /// <summary>
        /// Async counterpart of GetDBSEvents with an identical URL. Creating the request still runs
        /// synchronously, and only the Helpers run step is awaited.
        /// </summary>
        public static async Task<List<DBSEvent>> GetDBSEventsAsync(NetworkInfo networkInfo, string dbsId, DateTime startDate, DateTime endDate) {
            string cleanStartDate = WebUtility.HtmlEncode(startDate.ToString("yyyy-MM-dd HH:mm:ss"));
            string cleanEndDate = WebUtility.HtmlEncode(endDate.ToString("yyyy-MM-dd HH:mm:ss"));

            string url = string.Format("GetDBSEvents/{0}/{1}/{2}", dbsId, cleanStartDate, cleanEndDate);

            var httpWebRequest = Helpers.CreateWebRequest(networkInfo, "GET", url, true);

            return await Helpers.RunWebRequestAsync<List<DBSEvent>>(httpWebRequest);
        }

        /// <summary>
        /// Returns the same DBSEvent element type as GetDBSEvents but takes date-only bounds. It is
        /// built by hand, so it sets the certificate callback and headers itself.
        /// </summary>
        public static List<DBSEvent> GetDBSEventsImg(NetworkInfo networkInfo, string dbsId, DateTime StartDate, DateTime EndDate) {
            ServicePointManager.ServerCertificateValidationCallback = new System.Net.Security.RemoteCertificateValidationCallback(AcceptAllCertifications);

            string stringStartDate = WebUtility.HtmlEncode(StartDate.ToString("yyyy-MM-dd"));
            string stringEndDate = WebUtility.HtmlEncode(EndDate.ToString("yyyy-MM-dd"));

            // Segment order is dbsId, start, end, matching GetDBSEvents, so a path reads
            // GetDBSEventsImg/<id>/<start>/<end>.
            HttpWebRequest httpRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetDBSEventsImg/" + dbsId + "/" + stringStartDate + "/" + stringEndDate);
            httpRequest.Method = "GET";
            httpRequest.Headers.Add("Username", networkInfo.userName);
            httpRequest.Headers.Add("Password", networkInfo.userPassword);
            httpRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpRequest.Headers.Add("SecurityToken", networkInfo.securityToken);

            httpRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse response = (HttpWebResponse)httpRequest.GetResponse();

            using (StreamReader streamReader = new StreamReader(response.GetResponseStream())) {
                var result = streamReader.ReadToEnd();
                return JsonConvert.DeserializeObject<List<DBSEvent>>(result);
            }
        }

        /// <summary>
        /// Check if email is already assigned to current dbsid or another dbsid
        /// </summary>
        /// <param name="networkInfo">Network setting for connection</param>
        /// <param name="Email">Email Information</param>
        /// <param name="DBSID">DBSID Information</param>
        /// <returns>[0] Status: OK / EMailInUse
        /// <para>[1] Value: blank if OK, DBSID that uses the email if EMailInUse</para></returns>
        public static Dictionary<string, string> IsEmailInUse(NetworkInfo networkInfo, string Email, string DBSID) {
            ServicePointManager.ServerCertificateValidationCallback = new System.Net.Security.RemoteCertificateValidationCallback(AcceptAllCertifications);
            HttpWebRequest httpRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "IsEmailInUse/" + EscapePathSegment(Email) + "/" + DBSID);
            httpRequest.Method = "GET";
            httpRequest.Headers.Add("Username", networkInfo.userName);
            httpRequest.Headers.Add("Password", networkInfo.userPassword);
            httpRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpRequest.Headers.Add("SecurityToken", networkInfo.securityToken);

            httpRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse response = (HttpWebResponse)httpRequest.GetResponse();

            using (StreamReader streamReader = new StreamReader(response.GetResponseStream())) {
                var result = streamReader.ReadToEnd();
                return JsonConvert.DeserializeObject<Dictionary<string, string>>(result);
            }
        }

        /// <summary>
        /// Get List of Evacuation Groups
        /// </summary>
        /// <param name="networkInfo">Network setting for connection</param>
        /// <returns>List of Evacuation Groups</returns>
        public static List<string> GetAllUniqueEvacGroups(NetworkInfo networkInfo) {
            ServicePointManager.ServerCertificateValidationCallback = new System.Net.Security.RemoteCertificateValidationCallback(AcceptAllCertifications);
            HttpWebRequest httpRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetAllUniqueEvacGroups");
            httpRequest.Method = "GET";
            httpRequest.Headers.Add("Username", networkInfo.userName);
            httpRequest.Headers.Add("Password", networkInfo.userPassword);
            httpRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            httpRequest.Proxy = Helpers.ConfigureProxy(networkInfo);
            HttpWebResponse response = (HttpWebResponse)httpRequest.GetResponse();


            using (StreamReader streamReader = new StreamReader(response.GetResponseStream())) {
                var result = streamReader.ReadToEnd();
                return JsonConvert.DeserializeObject<List<string>>(result);
            }
        }

        /// <summary>
        /// Get List of Custom Fields
        /// </summary>
        /// <param name="networkInfo">Network setting for connection</param>
        /// <returns>List of Custom Fields</returns>
        public static List<string> GetAllUniqueCustomFields(NetworkInfo networkInfo) {
            ServicePointManager.ServerCertificateValidationCallback = new System.Net.Security.RemoteCertificateValidationCallback(AcceptAllCertifications);
            HttpWebRequest httpRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetAllUniqueCustomFields");
            httpRequest.Method = "GET";
            httpRequest.Headers.Add("Username", networkInfo.userName);
            httpRequest.Headers.Add("Password", networkInfo.userPassword);
            httpRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            httpRequest.Proxy = Helpers.ConfigureProxy(networkInfo); ;
            HttpWebResponse response = (HttpWebResponse)httpRequest.GetResponse();

            using (StreamReader streamReader = new StreamReader(response.GetResponseStream())) {
                var result = streamReader.ReadToEnd();
                return JsonConvert.DeserializeObject<List<string>>(result);
            }
        }

        /// <summary>
        /// Add Site to the system
        /// </summary>
        /// <param name="networkInfo">Network setting for connection</param>
        /// <param name="site">Site Information</param>
        /// <returns>Result (OK / Fail), Message (Empty or Failure Reason)</returns>
        public static Dictionary<string, string> AddSite(NetworkInfo networkInfo, SelvoNia.Structures.SiteInfo site) {
            ServicePointManager.ServerCertificateValidationCallback = new System.Net.Security.RemoteCertificateValidationCallback(AcceptAllCertifications);
            HttpWebRequest httpRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "AddSite");
            httpRequest.ContentType = "application/json";
            httpRequest.Method = "POST";
            httpRequest.Headers.Add("Username", networkInfo.userName);
            httpRequest.Headers.Add("Password", networkInfo.userPassword);
            httpRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            httpRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            using (StreamWriter writer = new StreamWriter(httpRequest.GetRequestStream())) {
                string json = JsonConvert.SerializeObject(site);

                writer.Write(json);
                writer.Flush();
                writer.Close();

                HttpWebResponse response = (HttpWebResponse)httpRequest.GetResponse();

                using (StreamReader streamReader = new StreamReader(response.GetResponseStream())) {
                    var result = streamReader.ReadToEnd();
                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(result);
                }
            }
        }

        /// <summary>
        /// Uses the DELETE verb with siteId in the path. ContentType is set even though no body is
        /// written, and the reply is read as the same string map AddSite returns.
        /// </summary>
        public static Dictionary<string, string> DeleteSite(NetworkInfo networkInfo, string siteId) {
            ServicePointManager.ServerCertificateValidationCallback = new System.Net.Security.RemoteCertificateValidationCallback(AcceptAllCertifications);
            HttpWebRequest httpRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "DeleteSite/" + siteId);
            httpRequest.ContentType = "application/json";
            httpRequest.Method = "DELETE";
            httpRequest.Headers.Add("Username", networkInfo.userName);
            httpRequest.Headers.Add("Password", networkInfo.userPassword);
            httpRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            httpRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            // No request stream is opened, so GetResponse sends the DELETE with an empty body.
            HttpWebResponse response = (HttpWebResponse)httpRequest.GetResponse();

            using (StreamReader streamReader = new StreamReader(response.GetResponseStream())) {
                var result = streamReader.ReadToEnd();
                return JsonConvert.DeserializeObject<Dictionary<string, string>>(result);
            }
        }

        /// <summary>
        /// Fetches one site by id through Helpers and deserializes it into SiteInfo.
        /// </summary>
        public static SiteInfo GetSite(NetworkInfo networkInfo, string siteId) {
            var httpWebRequest = Helpers.CreateWebRequest(networkInfo, "GET", "GetSite/" + siteId, true);
            return Helpers.RunWebRequest<SiteInfo>(httpWebRequest);
        }

        /// <summary>
        /// Get Sites Name from System
        /// </summary>
        /// <param name="networkInfo">Network setting for connection</param>
        /// <param name="AuthKey">Authentication Key</param>
        /// <returns>Site Name</returns>
        public static string GetSiteName(NetworkInfo networkInfo, string AuthKey) {
            var httpWebRequest = Helpers.CreateWebRequest(networkInfo, "GET", "GetSiteName/" + AuthKey, true);
            return Helpers.RunWebRequest<string>(httpWebRequest);
        }

        /// <summary>
        /// Get Sites from System
        /// </summary>
        /// <param name="networkInfo">Network setting for connection</param>
        /// <returns>Site List</returns>
        public static List<SiteInfo> GetSites(NetworkInfo networkInfo) {
            ServicePointManager.ServerCertificateValidationCallback = new System.Net.Security.RemoteCertificateValidationCallback(AcceptAllCertifications);
            HttpWebRequest httpRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetSites");
            httpRequest.Method = "GET";
            httpRequest.Headers.Add("Username", networkInfo.userName);
            httpRequest.Headers.Add("Password", networkInfo.userPassword);
            httpRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            httpRequest.Proxy = Helpers.ConfigureProxy(networkInfo);
            HttpWebResponse response = (HttpWebResponse)httpRequest.GetResponse();

            using (StreamReader streamReader = new StreamReader(response.GetResponseStream())) {
                var result = streamReader.ReadToEnd();
                return JsonConvert.DeserializeObject<List<SiteInfo>>(result);
            }
        }

        /// <summary>
        /// Add Scan Code
        /// </summary>
        /// <param name="networkInfo">Network setting for connection</param>
        /// <param name="ScanInfo">Scan Code Object</param>
        /// <returns>
        /// [0] Result: OK / Fail
        /// <para>[1] Value: Error message if fail</para></returns>
        public static Dictionary<string, string> AddScanCode(NetworkInfo networkInfo, SelvoNia.Structures.ScanInfo ScanInfo) {
            var wr = Helpers.CreateWebRequest(networkInfo, "POST", "AddScanCode", true);
            wr = Helpers.WriteToWebRequest(wr, ScanInfo);
            return Helpers.RunWebRequest<Dictionary<string, string>>(wr);
        }

        /// <summary>
        /// Sends the whole sequence in one PUT rather than one request per item. The reply is read
        /// as a bool through GetResult, not through RunWebRequest as the single-item AddScanCode
        /// does.
        /// </summary>
        public static bool AddScancodes(NetworkInfo networkInfo, IEnumerable<SelvoNia.Structures.ScanInfo> scaninfo) {
            var httpWebRequest = Helpers.CreateWebRequest(networkInfo, "PUT", "AddScancodes", true);
            httpWebRequest = Helpers.WriteToWebRequest(httpWebRequest, scaninfo);

            return Helpers.GetResult<bool>(httpWebRequest);
        }

        /// <summary>
        /// Async counterpart of AddScancodes: the body write and the result read are both awaited,
        /// in that order, because the reply can only be read after the body is written.
        /// </summary>
        public static async Task<bool> AddScancodesAsync(NetworkInfo networkInfo, IEnumerable<SelvoNia.Structures.ScanInfo> scaninfo) {
            var httpWebRequest = Helpers.CreateWebRequest(networkInfo, "PUT", "AddScancodes", true);
            httpWebRequest = await Helpers.WriteToWebRequestAsync(httpWebRequest, scaninfo);

            return await Helpers.GetResultAsync<bool>(httpWebRequest);
        }

        /// <summary>
        /// UpdateOnSI goes into the path as True or False, so a call with true targets
        /// AddScancodeCore/True. The ScanInfo travels in the POST body.
        /// </summary>
        public static Dictionary<string, string> AddScancodeCore(NetworkInfo networkInfo, ScanInfo SI, bool UpdateOnSI) {
            var wr = Helpers.CreateWebRequest(networkInfo, "POST", "AddScancodeCore/" + UpdateOnSI.ToString(), true);
            wr = Helpers.WriteToWebRequest(wr, SI);
            return Helpers.GetResult<Dictionary<string, string>>(wr);
        }

        /// <summary>
        /// Date-only bounds as path segments; the reply is read as a string-to-int map, so {"x":3}
        /// yields one entry whose value is 3.
        /// </summary>
        public static Dictionary<string, int> GetDBSReasonFrequencies(NetworkInfo networkInfo, DateTime startDate, DateTime endDate) {
            ServicePointManager.ServerCertificateValidationCallback = new System.Net.Security.RemoteCertificateValidationCallback(AcceptAllCertifications);

            string cleanStartDateString = WebUtility.HtmlEncode(startDate.ToString("yyyy-MM-dd"));
            string cleanEndDateString = WebUtility.HtmlEncode(endDate.ToString("yyyy-MM-dd"));

            // Segment order is start then end. Nothing here checks that the start date is not
            // after the end date; the server receives whatever is passed.
            HttpWebRequest httpRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetDBSReasonFrequencies/" + cleanStartDateString + "/" + cleanEndDateString);
            httpRequest.Method = "GET";
            httpRequest.Headers.Add("Username", networkInfo.userName);
            httpRequest.Headers.Add("Password", networkInfo.userPassword);
            httpRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpRequest.Headers.Add("SecurityToken", networkInfo.securityToken);

            httpRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse response = (HttpWebResponse)httpRequest.GetResponse();

            using (StreamReader streamReader = new StreamReader(response.GetResponseStream())) {
                var result = streamReader.ReadToEnd();
                return JsonConvert.DeserializeObject<Dictionary<string, int>>(result);
            }
        }

        /// <summary>
        /// Takes a single date rather than a range, sent as one yyyy-MM-dd segment after
        /// GetDBSAbsences/.
        /// </summary>
        public static List<DBSRecord> GetDBSAbsences(NetworkInfo networkInfo, DateTime absenceDate) {
            ServicePointManager.ServerCertificateValidationCallback = new System.Net.Security.RemoteCertificateValidationCallback(AcceptAllCertifications);

            string cleanAbsenceDateString = WebUtility.HtmlEncode(absenceDate.ToString("yyyy-MM-dd"));

            HttpWebRequest httpRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetDBSAbsences/" + cleanAbsenceDateString);
            httpRequest.Method = "GET";
            httpRequest.Headers.Add("Username", networkInfo.userName);
            httpRequest.Headers.Add("Password", networkInfo.userPassword);
            httpRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpRequest.Headers.Add("SecurityToken", networkInfo.securityToken);

            httpRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse response = (HttpWebResponse)httpRequest.GetResponse();

            using (StreamReader streamReader = new StreamReader(response.GetResponseStream())) {
                var result = streamReader.ReadToEnd();
                return JsonConvert.DeserializeObject<List<DBSRecord>>(result);
            }
        }

        /// <summary>
        /// Same request shape as GetDBSAbsences, aimed at GetStayedSignedInDBS. The local name
        /// cleanAbsenceDateString holds forDate here.
        /// </summary>
        public static List<DBSRecord> GetStayedSignedInDBS(NetworkInfo networkInfo, DateTime forDate) {
            ServicePointManager.ServerCertificateValidationCallback = new System.Net.Security.RemoteCertificateValidationCallback(AcceptAllCertifications);

            string cleanAbsenceDateString = WebUtility.HtmlEncode(forDate.ToString("yyyy-MM-dd"));

            HttpWebRequest httpRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetStayedSignedInDBS/" + cleanAbsenceDateString);
            httpRequest.Method = "GET";
            httpRequest.Headers.Add("Username", networkInfo.userName);
            httpRequest.Headers.Add("Password", networkInfo.userPassword);
            httpRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpRequest.Headers.Add("SecurityToken", networkInfo.securityToken);

            httpRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse response = (HttpWebResponse)httpRequest.GetResponse();

            using (StreamReader streamReader = new StreamReader(response.GetResponseStream())) {
                var result = streamReader.ReadToEnd();
                return JsonConvert.DeserializeObject<List<DBSRecord>>(result);
            }
        }

        /// <summary>
        /// The reply is a JSON date that Json.NET parses into a DateTime value; a body that does
        /// not parse as a date makes DeserializeObject throw rather than return a default.
        /// </summary>
        public static DateTime FirstVisitorDate(NetworkInfo networkInfo) {
            ServicePointManager.ServerCertificateValidationCallback = new System.Net.Security.RemoteCertificateValidationCallback(AcceptAllCertifications);

            HttpWebRequest httpRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "FirstVisitorDate");
            httpRequest.Method = "GET";
            httpRequest.Headers.Add("Username", networkInfo.userName);
            httpRequest.Headers.Add("Password", networkInfo.userPassword);
            httpRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            httpRequest.Proxy = Helpers.ConfigureProxy(networkInfo); ;
            HttpWebResponse response = (HttpWebResponse)httpRequest.GetResponse();

            using (StreamReader streamReader = new StreamReader(response.GetResponseStream())) {
                var result = streamReader.ReadToEnd();
                return JsonConvert.DeserializeObject<DateTime>(result);
            }
        }

        /// <summary>
        /// withPictures is sent as True or False after the two date segments, so a request with
        /// pictures ends in /&lt;from&gt;/&lt;to&gt;/True.
        /// </summary>
        public static List<FullVisitorDetails> GetFullVisitorList(NetworkInfo networkInfo, DateTime fromDate, DateTime toDate, bool withPictures) {
            ServicePointManager.ServerCertificateValidationCallback = new System.Net.Security.RemoteCertificateValidationCallback(AcceptAllCertifications);

            string cleanFromDateString = WebUtility.HtmlEncode(fromDate.ToString("yyyy-MM-dd"));
            string cleanToDateString = WebUtility.HtmlEncode(toDate.ToString("yyyy-MM-dd"));

            HttpWebRequest httpRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetFullVisitorList/" + cleanFromDateString + "/" + cleanToDateString + "/" + withPictures.ToString());
            httpRequest.Method = "GET";
            httpRequest.Headers.Add("Username", networkInfo.userName);
            httpRequest.Headers.Add("Password", networkInfo.userPassword);
            httpRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpRequest.Headers.Add("SecurityToken", networkInfo.securityToken);

            httpRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse response = (HttpWebResponse)httpRequest.GetResponse();

            using (StreamReader streamReader = new StreamReader(response.GetResponseStream())) {
                var result = streamReader.ReadToEnd();
                return JsonConvert.DeserializeObject<List<FullVisitorDetails>>(result);
            }
        }

        /// <summary>
        /// Posts the comment object as JSON and returns the reply map, using the same
        /// write-close-then-read order as AddReason.
        /// </summary>
        public static Dictionary<string, string> UpdateVisitorComment(NetworkInfo networkInfo, VisitorComment vComment) {
            ServicePointManager.ServerCertificateValidationCallback = new System.Net.Security.RemoteCertificateValidationCallback(AcceptAllCertifications);

            HttpWebRequest httpRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "UpdateVisitorComment");
            httpRequest.ContentType = "application/json";
            httpRequest.Method = "POST";
            httpRequest.Headers.Add("Username", networkInfo.userName);
            httpRequest.Headers.Add("Password", networkInfo.userPassword);
            httpRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            httpRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            using (StreamWriter writer = new StreamWriter(httpRequest.GetRequestStream())) {
                string json = JsonConvert.SerializeObject(vComment);

                writer.Write(json);
                writer.Flush();
                writer.Close();

                // The request stream has been closed just above, so the full comment body has been
                // sent before this call waits for the reply.
                HttpWebResponse response = (HttpWebResponse)httpRequest.GetResponse();

                using (StreamReader streamReader = new StreamReader(response.GetResponseStream())) {
                    var result = streamReader.ReadToEnd();
                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(result);
                }
            }
        }
    }
}
