/*
 * Wraps a remote JSON-over-HTTP API as synchronous static calls: each method targets
 * networkInfo.baseUrl plus an action name (and sometimes path segments), sends four credential
 * headers and a proxy taken from the same NetworkInfo, optionally writes one serialized object as
 * the body, then deserializes the reply text into the return type. Write operations (add, delete,
 * set) return a string-to-string dictionary, and reads return a typed list, a single object or a
 * bool. SetSetting and GetTableUpdates hand request building and sending to Helpers; every other
 * method repeats the same steps inline. The calls share no state beyond the process-wide
 * certificate callback each inline method resets, so they can be called in any order.
 */
using System.Collections.Generic;
using Newtonsoft.Json;
using System.Net;
using System.IO;
using Newtonsoft.Json.Converters;
using System;
using System.Linq;
using System.Net.Security;
using System.Globalization;
using static SelvoNia.Structures;

namespace GallaLia
{
    public sealed partial class ClientFunctions
    {

        #region Pupils
        /// <summary>
        /// Fetches extended pupil records for a date window. Every filter is packed into the URL
        /// path in a fixed order (from, to, pupIld, activityType, lower school flag, sixth form
        /// flag), so the server matches segments by position and reordering them here changes their
        /// meaning.
        /// </summary>
        public static List<ExtendedPupil> GetPupilExtended(NetworkInfo networkInfo, DateTime fromDate, DateTime toDate, string pupIld, String activityType, bool IncludeLowerSchool, bool IncludeSixthForm)
        {
            //Use the platform's default certificate validation for the HttpWebRequest
            System.Net.ServicePointManager.ServerCertificateValidationCallback = null;

            // Formats with InvariantCulture so the thread's culture cannot change digits or
            // separators: year-month-day, a space, then 24-hour time with exactly three
            // millisecond digits, for example 09:05:03.500. HtmlEncode only rewrites HTML-special
            // characters, and this pattern produces none, so the encoded text equals the formatted
            // text, space and colons included.
            string frDate = System.Net.WebUtility.HtmlEncode(fromDate.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture));
            // The upper bound uses the same pattern, so both segments sort and compare the same
            // way as text.
            string tDate = System.Net.WebUtility.HtmlEncode(toDate.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture));

            // bool.ToString() yields "True" or "False" with a capital first letter, so a call with
            // both flags set ends the path in "/True/True". pupIld and activityType are appended
            // as given, so each must already be a single path segment with no slash in it.
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetPupilExtended/" + frDate + "/" + tDate + "/" + pupIld + "/" + activityType + "/" + IncludeLowerSchool.ToString() + "/" + IncludeSixthForm.ToString());
            request.Method = "GET";

            // These four headers carry the caller's identity on every request in this class; empty
            // or null values are passed on as they are, and the server alone decides whether to
            // accept them.
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);
            // The proxy comes from the same NetworkInfo, so one NetworkInfo value sets both the
            // target and the route for a call.
            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            // GetResponse blocks until the server answers and throws WebException for a
            // non-success status, so callers get an exception and not an empty list when the
            // server rejects the call. There is no retry.
            HttpWebResponse response = (HttpWebResponse)request.GetResponse();
            // Disposing the reader closes the response stream, which frees the underlying
            // connection even though the HttpWebResponse itself is never put in a using block.
            using (var reader = new StreamReader(response.GetResponseStream()))
            {
                var responseText = reader.ReadToEnd();

                // Deserializes the whole body as a JSON array; a literal null body yields null,
                // and a body that is not an array of ExtendedPupil-shaped objects throws
                // JsonException.
                return Newtonsoft.Json.JsonConvert.DeserializeObject<List<ExtendedPupil>>(responseText);
            }
        }
        #endregion

        #region MISRules
        /// <summary>
        /// Use this function to add a mis rule to your localmis configuration
        /// </summary>
        /// <param name="rule">MISRule</param>
        /// <returns>http code, error message</returns>
        public static Dictionary<string, string> AddMISRule(NetworkInfo networkInfo, MISRule rule)
        {
            //Use the platform's default certificate validation for the HttpWebRequest
            System.Net.ServicePointManager.ServerCertificateValidationCallback = null;

            // Sends one MISRule as a JSON body to the AddMISRule action. The order of steps
            // (method and headers, then body, then response) is required by HttpWebRequest.
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "AddMISRule");

            // Tells the server to parse the body as JSON; it must match the serializer used below.
            request.ContentType = "application/json";
            request.Method = "POST";
            
            //add security headers to the request
            request.Headers.Add("Username", networkInfo.userName);
            // All headers have to be added before GetRequestStream is called; HttpWebRequest
            // rejects header changes once the request has started.
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);
            // The proxy must also be assigned before the request stream is opened, because opening
            // it starts the connection.
            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            // GetRequestStream opens the connection and begins the request; a connection failure
            // surfaces here as WebException, before any JSON is written.
            using (StreamWriter streamWriter = new StreamWriter(request.GetRequestStream()))
            {
                // Newtonsoft serializes the rule with default settings, so property names and
                // casing in the body are exactly as declared on MISRule, and null members are
                // written as null.
                string json = JsonConvert.SerializeObject(rule);

                streamWriter.Write(json);
                streamWriter.Flush();
                // Closing the writer finishes the request body; GetResponse cannot send the
                // request until the body is complete. The outer using later disposes the already
                // closed writer, which does nothing further.
                streamWriter.Close();

                // The response is read inside the writer's using block; this is only safe because
                // the writer was explicitly closed above.
                HttpWebResponse response = (HttpWebResponse)request.GetResponse();
                using (var streamReader = new StreamReader(response.GetResponseStream()))
                {

                    var responseText = streamReader.ReadToEnd();

                    // The reply is a flat JSON object of string values; the doc comment describes
                    // it as an http code and an error message, and any non-string nesting in the
                    // reply throws during deserialization.
                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(responseText);
                }
            }
        }

        /// <summary>
        /// Use this function to delete a mis rule to remove it from your localmis rules
        /// </summary>
        /// <param name="ruleId">string</param>
        /// <returns>http code, error message</returns>
        public static Dictionary<string, string> DeleteMISRule(NetworkInfo networkInfo, string ruleId)
        {
            //Use the platform's default certificate validation for the HttpWebRequest
            System.Net.ServicePointManager.ServerCertificateValidationCallback = null;
            // The rule is chosen purely by the path segment, so ruleId is appended unescaped and
            // must not contain slashes or query characters, or the server sees a different path.
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "DeleteMISRule/" + ruleId);

            // A JSON content type is declared even though this DELETE writes no body.
            request.ContentType = "application/json";
            // No request stream is opened, so GetResponse below sends the DELETE directly.
            request.Method = "DELETE";
            
            //add security headers to the request
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);
            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            // A non-success status, for example an unknown ruleId if the server reports it that
            // way, arrives as WebException and not as a dictionary.
            HttpWebResponse response = (HttpWebResponse)request.GetResponse();
            using (var streamReader = new StreamReader(response.GetResponseStream()))
            {
                var responseText = streamReader.ReadToEnd();
                return JsonConvert.DeserializeObject<Dictionary<string, string>>(responseText);
            }
        }

        /// <summary>
        /// Use this function to get all current MISRules
        /// </summary>
        /// <returns>List of MISRule, each MISRule will be a MISRule currently in the database</returns>
        public static List<MISRule> GetMISRules(NetworkInfo networkInfo)
        {
            //Use the platform's default certificate validation for the HttpWebRequest
            System.Net.ServicePointManager.ServerCertificateValidationCallback = null;
            // Takes no filter arguments; the server returns the full rule set, so the list size is
            // bounded only by what it stores.
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetMISRules");

            request.Method = "GET";
            
            //add security headers to the request
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);
            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse response = (HttpWebResponse)request.GetResponse();
            using (var reader = new StreamReader(response.GetResponseStream()))
            {
                var responseText = reader.ReadToEnd();

                // An empty JSON array yields an empty list, while a literal null reply yields
                // null, so callers that iterate should handle both.
                return JsonConvert.DeserializeObject<List<MISRule>>(responseText);
            }
        }
        #endregion

        #region Settings

        /// <summary>
        /// checks if a supplied setting already exists and amends it, otherwise add a new setting with a name and value you supply
        /// </summary>
        /// <param name="settingName">name of setting</param>
        /// <param name="settingValue">value of setting</param>
        /// <returns>http code, error message</returns>
        public static Dictionary<string, string> SetSetting(NetworkInfo networkInfo, string settingName, string settingValue)
        {
            // The type is fully qualified because, inside this class, the simple name SetSetting
            // resolves to this method, not to the structure type of the same name.
            SelvoNia.Structures.SetSetting setting = new SelvoNia.Structures.SetSetting();
            setting.settingName = settingName;
            // Name and value are sent together; the doc comment says the server updates an
            // existing setting of that name or adds it, so calling twice with the same name is
            // expected to update it, not add a duplicate.
            setting.settingValue = settingValue;

            // Unlike most methods here, request creation is delegated to Helpers.CreateWebRequest
            // with the POST method and the SetSetting action; the meaning of the final true
            // argument is defined there.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "POST", "SetSetting", true);
            // WriteToWebRequest is given the request and returns the one to send, so the returned
            // value replaces the local request.
            request = Helpers.WriteToWebRequest(request, setting);
            // RunWebRequest sends the request and deserializes the reply into the generic type
            // argument, here the same string dictionary the inline methods return.
            return Helpers.RunWebRequest< Dictionary<string, string>>(request);
        }

        #endregion

        #region Reports
        /// <summary>
        /// stores a report in the configuration account created to allow small amounts of extra data to be stored that is not linked to the normal data tables
        /// </summary>
        /// <param name="rpt">saved as any of the 3 types</param>
        /// <returns>http code, error message</returns>
        public static Dictionary<string, string> AddReport(NetworkInfo networkInfo, NorleTraReport rpt)
        {
            //Use the platform's default certificate validation for the HttpWebRequest
            System.Net.ServicePointManager.ServerCertificateValidationCallback = null;

            // Follows the same POST-with-JSON-body sequence as AddMISRule, with a NorleTraReport
            // as the payload.
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "AddReport");

            request.ContentType = "application/json";
            request.Method = "POST";

            //add security headers to the request
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);
            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            // As in the other add methods, the headers and proxy above must already be set when
            // the request stream is obtained here.
            using (StreamWriter streamWriter = new StreamWriter(request.GetRequestStream()))
            {
                // The report is serialized whole with default settings, so the doc comment's three
                // storage types must be represented inside NorleTraReport itself.
                string json = JsonConvert.SerializeObject(rpt);

                streamWriter.Write(json);
                streamWriter.Flush();
                // The body must be closed before the response is requested; removing this would
                // leave GetResponse waiting on an unfinished request.
                streamWriter.Close();

                HttpWebResponse response = (HttpWebResponse)request.GetResponse();
                using (var streamReader = new StreamReader(response.GetResponseStream()))
                {
                    var responseText = streamReader.ReadToEnd();
                    // The same http code and error message dictionary shape as the other write
                    // operations.
                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(responseText);
                }
            }
        }

        /// <summary>
        /// deletes a report
        /// </summary>
        /// <param name="ReportID">the ReportID char(50)</param>
        /// <returns>http code, error message</returns>
        public static Dictionary<string, string> DeleteReport(NetworkInfo networkInfo, string ReportID)
        {
            //Use the platform's default certificate validation for the HttpWebRequest
            System.Net.ServicePointManager.ServerCertificateValidationCallback = null;
            // The doc comment gives ReportID as char(50); no length check is made here, so longer
            // or padded values reach the server as they are.
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "DeleteReport/" + ReportID);

            request.ContentType = "application/json";
            // DELETE with no body; the identifier in the path is the only input.
            request.Method = "DELETE";

            //add security headers to the request
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);
            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            // Server-side failures for this delete come back as WebException from GetResponse.
            HttpWebResponse response = (HttpWebResponse)request.GetResponse();
            using (var streamReader = new StreamReader(response.GetResponseStream()))
            {
                var responseText = streamReader.ReadToEnd();

                return JsonConvert.DeserializeObject<Dictionary<string, string>>(responseText);
            }
        }

        /// <summary>
        /// gets all saved reports
        /// </summary>
        /// <returns>list of reports</returns>
        public static List<NorleTraReport> GetAllReports(NetworkInfo networkInfo)
        {
            //Use the platform's default certificate validation for the HttpWebRequest
            System.Net.ServicePointManager.ServerCertificateValidationCallback = null;
            // Returns every saved report in one response; there is no paging parameter.
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetAllReports");

            request.Method = "GET";

            //add security headers to the request
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);
            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse response = (HttpWebResponse)request.GetResponse();
            using (var reader = new StreamReader(response.GetResponseStream()))
            {
                var responseText = reader.ReadToEnd();
                // A JSON array becomes a list of NorleTraReport; a null reply gives null.
                return JsonConvert.DeserializeObject<List<NorleTraReport>>(responseText);
            }
        }
        #endregion

        #region Widgets

        /// <summary>
        /// Adds a widget by posting the serialized Widget to AddWidget, using the same header, body
        /// and response sequence as the other add methods.
        /// </summary>
        public static Dictionary<string, string> AddWidget(NetworkInfo networkInfo, Widget Widget)
        {
            //Use the platform's default certificate validation for the HttpWebRequest
            System.Net.ServicePointManager.ServerCertificateValidationCallback = null;
            // Only the action name separates this endpoint from the other add calls; base URL,
            // headers and proxy come from the same NetworkInfo.
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "AddWidget");

            request.ContentType = "application/json";
            request.Method = "POST";

            //add security headers to the request
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);
            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            using (StreamWriter streamWriter = new StreamWriter(request.GetRequestStream()))
            {
                // The parameter shares its type's name, so Widget here is the argument value being
                // serialized, not the type.
                string json = JsonConvert.SerializeObject(Widget);

                streamWriter.Write(json);
                streamWriter.Flush();
                // Ends the body before the response is requested, as the request must be complete
                // first.
                streamWriter.Close();

                HttpWebResponse response = (HttpWebResponse)request.GetResponse();
                using (var streamReader = new StreamReader(response.GetResponseStream()))
                {

                    var responseText = streamReader.ReadToEnd();

                    // Returns the server's status dictionary.
                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(responseText);
                }
            }
        }

        /// <summary>
        /// Deletes a widget by string id; WidgetInUse takes the id as an int, so callers converting
        /// between the two should use plain decimal text.
        /// </summary>
        public static Dictionary<string, string> DeleteWidget(NetworkInfo networkInfo, string WidgetID)
        {
            //Use the platform's default certificate validation for the HttpWebRequest
            System.Net.ServicePointManager.ServerCertificateValidationCallback = null;
            // WidgetID is appended as raw path text with no escaping.
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "DeleteWidget/" + WidgetID);

            request.ContentType = "application/json";
            request.Method = "DELETE";

            //add security headers to the request
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);
            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            // Failures surface as WebException; no status dictionary is returned in that case.
            HttpWebResponse response = (HttpWebResponse)request.GetResponse();
            using (var streamReader = new StreamReader(response.GetResponseStream()))
            {
                var responseText = streamReader.ReadToEnd();
                return JsonConvert.DeserializeObject<Dictionary<string, string>>(responseText);
            }
        }

        /// <summary>
        /// Fetches all widgets; the result can be compared with WidgetInUse before deleting one.
        /// </summary>
        public static List<Widget> GetAllWidgets(NetworkInfo networkInfo)
        {
            //Use the platform's default certificate validation for the HttpWebRequest
            System.Net.ServicePointManager.ServerCertificateValidationCallback = null;
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetAllWidgets");

            request.Method = "GET";

            //add security headers to the request
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);
            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse response = (HttpWebResponse)request.GetResponse();
            using (var reader = new StreamReader(response.GetResponseStream()))
            {
                var responseText = reader.ReadToEnd();
                // Deserializes the reply as an array of Widget objects; null is returned for a
                // literal null body.
                return JsonConvert.DeserializeObject< List<Widget>>(responseText);
            }
        }

        #endregion

        #region SystemRules
        /// <summary>
        /// Posts a SystemRule to AddSystemRule; the parameter is named Layout but holds a
        /// SystemRule, and that is what gets serialized.
        /// </summary>
        public static Dictionary<string, string> AddSystemRule(NetworkInfo networkInfo, SystemRule Layout)
        {
            //Use the platform's default certificate validation for the HttpWebRequest
            System.Net.ServicePointManager.ServerCertificateValidationCallback = null;

            // Same inline request pattern as the other add methods, only the action name differs.
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "AddSystemRule");

            request.ContentType = "application/json";
            request.Method = "POST";

            //add security headers to the request
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);
            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            using (StreamWriter streamWriter = new StreamWriter(request.GetRequestStream()))
            {
                // Serializes the SystemRule argument passed in as Layout.
                string json = JsonConvert.SerializeObject(Layout);

                streamWriter.Write(json);
                streamWriter.Flush();
                // The body is finished here so the following GetResponse can send it.
                streamWriter.Close();

                HttpWebResponse response = (HttpWebResponse)request.GetResponse();
                using (var streamReader = new StreamReader(response.GetResponseStream()))
                {
                    var responseText = streamReader.ReadToEnd();
                    // Returns the same status dictionary shape as the other writes.
                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(responseText);
                }
            }
        }

        /// <summary>
        /// Reads all system rules; there are no filter arguments.
        /// </summary>
        public static List<SystemRule> GetSystemRules(NetworkInfo networkInfo)
        {
            //Use the platform's default certificate validation for the HttpWebRequest
            System.Net.ServicePointManager.ServerCertificateValidationCallback = null;
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetSystemRules");

            request.Method = "GET";

            //add security headers to the request
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);
            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse response = (HttpWebResponse)request.GetResponse();
            using (var reader = new StreamReader(response.GetResponseStream()))
            {
                var responseText = reader.ReadToEnd();
                // A JSON array becomes a list of SystemRule; an empty array gives an empty list.
                return JsonConvert.DeserializeObject< List<SystemRule>>(responseText);
            }
        }

        /// <summary>
        /// Deletes a system rule by the ID path segment.
        /// </summary>
        public static Dictionary<string, string> DeleteSystemRule(NetworkInfo networkInfo, string ID)
        {
            //Use the platform's default certificate validation for the HttpWebRequest
            System.Net.ServicePointManager.ServerCertificateValidationCallback = null;
            // ID is concatenated unescaped, so it must be a single path segment.
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "DeleteSystemRule/" + ID);

            request.ContentType = "application/json";
            request.Method = "DELETE";

            //add security headers to the request
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);
            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            // An error status from the server is thrown as WebException here.
            HttpWebResponse response = (HttpWebResponse)request.GetResponse();
            using (var streamReader = new StreamReader(response.GetResponseStream()))
            {
                var responseText = streamReader.ReadToEnd();

                return JsonConvert.DeserializeObject<Dictionary<string, string>>(responseText);
            }
        }
        #endregion

        #region DashboardLayouts
        /// <summary>
        /// Posts a DashboardLayout to AddDashboardLayout with the same header and body sequence as
        /// the other add methods.
        /// </summary>
        public static Dictionary<string, string> AddDashboardLayout(NetworkInfo networkInfo, DashboardLayout Layout)
        {
            //Use the platform's default certificate validation for the HttpWebRequest
            System.Net.ServicePointManager.ServerCertificateValidationCallback = null;

            // The action name is the only endpoint-specific part of this request.
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "AddDashboardLayout");

            request.ContentType = "application/json";
            request.Method = "POST";

            //add security headers to the request
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);
            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            using (StreamWriter streamWriter = new StreamWriter(request.GetRequestStream()))
            {
                // The layout is serialized with default settings; WidgetInUse's doc comment says
                // widget usage is found inside this layout JSON on the server side.
                string json = JsonConvert.SerializeObject(Layout);

                streamWriter.Write(json);
                streamWriter.Flush();
                // Completes the body before the response is requested.
                streamWriter.Close();

                HttpWebResponse response = (HttpWebResponse)request.GetResponse();
                using (var streamReader = new StreamReader(response.GetResponseStream()))
                {
                    var responseText = streamReader.ReadToEnd();
                    // Returns the server's status dictionary.
                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(responseText);
                }
            }
        }

        /// <summary>
        /// Returns every stored dashboard layout, across all users.
        /// </summary>
        public static List<DashboardLayout> GetDashboardLayouts(NetworkInfo networkInfo)
        {
            //Use the platform's default certificate validation for the HttpWebRequest
            System.Net.ServicePointManager.ServerCertificateValidationCallback = null;
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetDashboardLayouts");

            request.Method = "GET";

            //add security headers to the request
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);
            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse response = (HttpWebResponse)request.GetResponse();
            using (var reader = new StreamReader(response.GetResponseStream()))
            {
                var responseText = reader.ReadToEnd();
                // A JSON array yields a list of DashboardLayout; a null reply yields null.
                return JsonConvert.DeserializeObject<List<DashboardLayout>>(responseText);
            }
        }

        /// <summary>
        /// Deletes a layout by LayID, passed as a path segment.
        /// </summary>
        public static Dictionary<string, string> DeleteDashboardLayout(NetworkInfo networkInfo, string LayID)
        {
            //Use the platform's default certificate validation for the HttpWebRequest
            System.Net.ServicePointManager.ServerCertificateValidationCallback = null;
            // LayID is appended without escaping and must not contain slashes.
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "DeleteDashboardLayout/" + LayID);

            request.ContentType = "application/json";
            request.Method = "DELETE";

            //add security headers to the request
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);
            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            // A non-success status is thrown as WebException.
            HttpWebResponse response = (HttpWebResponse)request.GetResponse();
            using (var streamReader = new StreamReader(response.GetResponseStream()))
            {
                var responseText = streamReader.ReadToEnd();

                return JsonConvert.DeserializeObject<Dictionary<string, string>>(responseText);
            }
        }

        /// <summary>
        /// Gets a dashboard layout by given userid
        /// </summary>
        public static DashboardLayout GetDashboardLayoutByUserID(NetworkInfo networkInfo, string UserId)
        {
            //Use the platform's default certificate validation for the HttpWebRequest
            System.Net.ServicePointManager.ServerCertificateValidationCallback = null;
            // The user id is the last path segment, so an empty UserId ends the URL with a
            // trailing slash and calls a different path.
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetDashboardLayoutByUserID/" + UserId);

            request.Method = "GET";

            //add security headers to the request
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);
            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse response = (HttpWebResponse)request.GetResponse();
            using (var reader = new StreamReader(response.GetResponseStream()))
            {
                var responseText = reader.ReadToEnd();
                // Expects a single JSON object, not an array; a literal null reply, such as when
                // the server has no layout for that user, deserializes to null, so callers should
                // check before using the result.
                return JsonConvert.DeserializeObject< DashboardLayout>(responseText);
            }
        }
        #endregion
        


        #region Helper Functions


        /// <summary>
        /// Returns a map from a string key to a DateTime, read through the Helpers pipeline and not
        /// built inline.
        /// </summary>
        public static Dictionary<string, DateTime> GetTableUpdates(NetworkInfo networkInfo)
        {
            // Helpers.CreateWebRequest builds a GET to GetTableUpdates; this method writes no
            // body.
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", "GetTableUpdates", true);
            // Newtonsoft parses each value as a DateTime, so the server's date strings must be in
            // a format it recognizes, or deserialization throws.
            return Helpers.RunWebRequest<Dictionary<string, DateTime>>(request);
        }

        


        /// <summary>
        /// this function is an admin tool intended for the admin side of the drilldown to see if the widgets are being used in the dashboard layout JSON.
        /// can be used to work out if a widget is not being used and therefore can be safely deleted
        /// </summary>
        /// <param name="WidgetID">the id of the widget in the database</param>
        public static bool WidgetInUse(NetworkInfo networkInfo, int WidgetID)
        {
            // Resets the process-wide certificate callback, as every inline method in this class
            // does, before building the request.
            System.Net.ServicePointManager.ServerCertificateValidationCallback = null;

            //create request
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "WidgetInUse/" + WidgetID);
            // The int id is turned into decimal text by string concatenation, so an id of 42 calls
            // WidgetInUse/42.
            request.Method = "GET";

            //add security headers to the request
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);
            // The proxy is set from NetworkInfo before GetResponse sends the request.
            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse response = (HttpWebResponse)request.GetResponse();
            using (var reader = new StreamReader(response.GetResponseStream()))
            {
                var responseText = reader.ReadToEnd();
                // The body must be a bare JSON boolean, true or false; any other body makes
                // deserialization throw, not return false.
                return JsonConvert.DeserializeObject<bool>(responseText);
            }
        }
        #endregion

        #region Groups
        /// <summary>
        /// Reads all groups with no filters.
        /// </summary>
        public static List<GroupDetails> GetGroups(NetworkInfo networkInfo)
        {
            //Use the platform's default certificate validation for the HttpWebRequest
            System.Net.ServicePointManager.ServerCertificateValidationCallback = null;
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetGroups");

            request.Method = "GET";

            //add security headers to the request
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);
            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse response = (HttpWebResponse)request.GetResponse();
            using (var reader = new StreamReader(response.GetResponseStream()))
            {
                var responseText = reader.ReadToEnd();
                // Deserializes a JSON array into GroupDetails objects; null comes back for a
                // literal null body.
                return JsonConvert.DeserializeObject< List<GroupDetails>>(responseText);
            }
        }
        #endregion

        #region Trusts
        /// <summary>
        /// Posts a Trust to AddTrust with the same header, body and response sequence as the other
        /// add methods.
        /// </summary>
        public static Dictionary<string, string> AddTrust(NetworkInfo networkInfo, Trust Trust)
        {
            //Use the platform's default certificate validation for the HttpWebRequest
            System.Net.ServicePointManager.ServerCertificateValidationCallback = null;

            // Endpoint-specific only in its action name.
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "AddTrust");

            request.ContentType = "application/json";
            request.Method = "POST";
            //add security headers to the request
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);
            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            using (StreamWriter streamWriter = new StreamWriter(request.GetRequestStream()))
            {
                // The parameter shadows its type name, so Trust here is the argument value being
                // serialized.
                string json = JsonConvert.SerializeObject(Trust);

                streamWriter.Write(json);
                streamWriter.Flush();
                // Finishes the body before GetResponse sends the request.
                streamWriter.Close();

                HttpWebResponse response = (HttpWebResponse)request.GetResponse();
                using (var streamReader = new StreamReader(response.GetResponseStream()))
                {

                    var responseText = streamReader.ReadToEnd();

                    // Returns the status dictionary the server sends back.
                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(responseText);
                }
            }
        }

        /// <summary>
        /// Deletes a trust by TrustId in the URL path.
        /// </summary>
        public static Dictionary<string, string> DeleteTrust(NetworkInfo networkInfo, string TrustId)
        {
            //Use the platform's default certificate validation for the HttpWebRequest
            System.Net.ServicePointManager.ServerCertificateValidationCallback = null;
            // TrustId is appended as is; any slash would add path segments.
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "DeleteTrust/" + TrustId);

            request.ContentType = "application/json";
            request.Method = "DELETE";

            //add security headers to the request
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);
            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            // A server-side error status is thrown as WebException.
            HttpWebResponse response = (HttpWebResponse)request.GetResponse();
            using (var streamReader = new StreamReader(response.GetResponseStream()))
            {
                var responseText = streamReader.ReadToEnd();
                return JsonConvert.DeserializeObject<Dictionary<string, string>>(responseText);
            }
        }

        /// <summary>
        /// Reads all trusts in one request.
        /// </summary>
        public static List<Trust> GetTrusts(NetworkInfo networkInfo)
        {
            //Use the platform's default certificate validation for the HttpWebRequest
            System.Net.ServicePointManager.ServerCertificateValidationCallback = null;
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetTrusts");

            request.Method = "GET";

            //add security headers to the request
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);
            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse response = (HttpWebResponse)request.GetResponse();
            using (var reader = new StreamReader(response.GetResponseStream()))
            {
                var responseText = reader.ReadToEnd();
                // A JSON array becomes a list of Trust; an empty array gives an empty list and a
                // literal null gives null.
                return JsonConvert.DeserializeObject<List<Trust>>(responseText);
            }
        }
        #endregion
    }
}
