using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Net;
using System.Net.Sockets;
using static SelvoNia.Structures;
using Newtonsoft.Json;

namespace GallaLia
{

    /// <summary>
    ///     Holds all the client logic for interfacing with the NorletraDataCoreAPI service
    ///     This is typically used by auxiliary Services that do not directly interact with the running Appliance service /
    ///     database
    ///     It handles builds the connection strings, families all the responses from the service
    /// </summary>
    public sealed partial class ClientFunctions
    {

        ///<summary>
        ///Gets a system code guide, used only internally
        ///This information is not normally needed and therefore not included in the NorletraModelPlugin model
        ///</summary>
        ///<returns></returns>
        public static List<Guide> GetGuideList(NetworkInfo networkInfo)
        {
            ServicePointManager.ServerCertificateValidationCallback =
                AcceptAllCertifications;

            // Create a request using a URL that can receive a post.
            HttpWebRequest request = (HttpWebRequest) WebRequest.Create(networkInfo.baseUrl + "GetGuideList");
            request.Method = "GET";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);

            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            // Get the response.
            HttpWebResponse response = (HttpWebResponse) request.GetResponse();

            //Get the response and read it into a string.
            using (StreamReader sr = new StreamReader(response.GetResponseStream()))
            {
                string responseContent = sr.ReadToEnd();

                return JsonConvert.DeserializeObject<List<Guide>>(responseContent);
            }
        }


        /// <summary>
        ///     Gets a specific code guide or, in the case of an ApplianceID not present, returns the next missing value
        ///     This is used during ApplianceID assignment as it defines the lowest non-used applianceID
        ///     With this information, a new applianceID can be created to be sent across to the board
        /// </summary>
        /// <param name="GuideID">The GuideID you want to get, i.e. ApplianceID</param>
        /// <returns></returns>
        public static string GetGuide(NetworkInfo networkInfo, string GuideID)
        {
            ServicePointManager.ServerCertificateValidationCallback =
                AcceptAllCertifications;

            // Create a request using a URL that can receive a post.
            HttpWebRequest request = (HttpWebRequest) WebRequest.Create(networkInfo.baseUrl + "GetGuide/" + GuideID);
            request.ContentType = "application/json";
            request.Method = "POST";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);
            // Set the Method property to 'POST' to post data to the URI.

            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            using (StreamWriter streamWriter = new StreamWriter(request.GetRequestStream()))
            {
               
                streamWriter.Close();
                HttpWebResponse response = (HttpWebResponse) request.GetResponse();
                using (StreamReader streamReader = new StreamReader(response.GetResponseStream()))
                {
                    string responseContent = streamReader.ReadToEnd();

                    return JsonConvert.DeserializeObject<string>(responseContent);
                }
            }
        }


        /// <summary>
        ///     On some APIClient example applications, it is necessary to build a dynamic USER USER->PHRASE language translation
        ///     infrastructure.
        ///     This function returns a list of unique phrase values that must be translated.
        ///     The list is typically then presented to the UI at application startup, and any unmatched phrase values are then
        ///     handled
        ///     For example, using the CM1 code, you don't see strings, you see phrases (string identifiers)
        ///     The strings are meant to be locally translated depending upon the operators' language of choice.
        ///     The function returns all known phrases in all guides across all languages.
        ///     This function will be extremely data intensive, but only once on application start
        /// </summary>
        /// <returns></returns>
        public static List<string> GetUniquePhrases(NetworkInfo networkInfo)
        {
            ServicePointManager.ServerCertificateValidationCallback =
                AcceptAllCertifications;

            // Create a request using a URL that can receive a post.
            HttpWebRequest request = (HttpWebRequest) WebRequest.Create(networkInfo.baseUrl + "GetUniquePhrases");
            request.Method = "GET";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);

            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            // Get the response.
            HttpWebResponse response = (HttpWebResponse) request.GetResponse();

            //Get the response and read it into a string.
            using (StreamReader sr = new StreamReader(response.GetResponseStream()))
            {
                string responseContent = sr.ReadToEnd();

                return JsonConvert.DeserializeObject<List<string>>(responseContent);
            }
        }


        /// <summary>
        ///     Returns a full list of translated strings for a particular language, including guideID, id and phrase
        /// </summary>
        /// <param name="LangID"></param>
        /// <returns></returns>
        public static List<TranslatedPhrase> GetFullTranslation(NetworkInfo networkInfo, string LangID)
        {
            ServicePointManager.ServerCertificateValidationCallback =
                AcceptAllCertifications;

            // Create a request using a URL that can receive a post.
            HttpWebRequest request =
                (HttpWebRequest) WebRequest.Create(networkInfo.baseUrl + "GetFullTranslation/" + LangID);
            request.ContentType = "application/json";
            request.Method = "POST";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);

            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            using (StreamWriter streamWriter = new StreamWriter(request.GetRequestStream()))
            {
                streamWriter.Close();
                HttpWebResponse response = (HttpWebResponse) request.GetResponse();
                using (StreamReader streamReader = new StreamReader(response.GetResponseStream()))
                {
                    string responseContent = streamReader.ReadToEnd();

                    return JsonConvert.DeserializeObject<List<TranslatedPhrase>>(responseContent);
                }
            }
        }

        ///<summary>
        ///Updates/Inserts a translation into the database guide system
        /// You must write the applianceID to the TranslatedPhrase PostedBy variable.
        /// NOTE-WONTFIX - PostedBy should be historical and should be written server-side, not client.
        ///</summary>
        ///<returns>
        ///Dictionary with "Result":"Success"/"Fail"
        ///Dictionary with "RowId": Success/Fail explanation message.
        ///</returns>
        public static Dictionary<string, string> UpdateTranslation(NetworkInfo networkInfo, TranslatedPhrase Trans)
        {
            ServicePointManager.ServerCertificateValidationCallback =
                AcceptAllCertifications;

            // Create a request using a URL that can receive a post.
            HttpWebRequest request = (HttpWebRequest) WebRequest.Create(networkInfo.baseUrl + "UpdateTranslation");
            request.ContentType = "application/json";
            request.Method = "POST";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);
            // Set the Method property to 'POST' to post data to the URI.
            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            using (StreamWriter streamWriter = new StreamWriter(request.GetRequestStream()))
            {
                // Convert the complex structure into a JSON string
                string Payload = JsonConvert.SerializeObject(Trans);

                //Post in the JSON string
                streamWriter.Write(Payload);
                streamWriter.Flush();
                streamWriter.Close();

                HttpWebResponse response = (HttpWebResponse) request.GetResponse();
                using (StreamReader streamReader = new StreamReader(response.GetResponseStream()))
                {
                    string responseContent = streamReader.ReadToEnd();

                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(responseContent);
                }
            }
        }


        ///<summary>
        ///Add a new HUD message in the system (queues for NFS polling and eventual transmission)
        ///</summary>
        ///<returns>
        ///Dictionary with "Result":"Success"/"Fail"
        ///Dictionary with "new RowID": The "InternalHUDMessageId" of the entered row. This can be used to confirm when the text has been sent.
        ///</returns>
        public static Dictionary<string, string> AddHUDMessage(NetworkInfo networkInfo, HUDMessage Msg)
        {
            ServicePointManager.ServerCertificateValidationCallback =
                AcceptAllCertifications;

            // Create a request using a URL that can receive a post.
            HttpWebRequest request = (HttpWebRequest) WebRequest.Create(networkInfo.baseUrl + "AddHUDMessage");
            request.ContentType = "application/json";
            request.Method = "POST";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);
            // Set the Method property to 'POST' to post data to the URI.
            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            using (StreamWriter streamWriter = new StreamWriter(request.GetRequestStream()))
            {
                // Convert the complex structure into a JSON string
                string Payload = JsonConvert.SerializeObject(Msg);

                //Post in the JSON string
                streamWriter.Write(Payload);
                streamWriter.Flush();
                streamWriter.Close();

                HttpWebResponse response = (HttpWebResponse) request.GetResponse();
                using (StreamReader streamReader = new StreamReader(response.GetResponseStream()))
                {
                    string responseContent = streamReader.ReadToEnd();

                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(responseContent);
                }
            }
        }


        ///<summary>
        ///Gets all unconfirmed status messages on the server
        ///This list is polled by the NFS service, and these messages are transmitted to those Appliances
        /// The confirmed flag is then set to confirmed
        /// Use this to repeat messages until the user has acknowledged, for example
        ///</summary>
        ///<returns></returns>
        public static List<HUDMessage> CheckNewHUDMessages(NetworkInfo networkInfo)
        {

            ServicePointManager.ServerCertificateValidationCallback =
                AcceptAllCertifications;
            HttpWebRequest request =
                (HttpWebRequest) WebRequest.Create(networkInfo.baseUrl + "CheckNewHUDMessages");
            request.Method = "GET";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);

            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            // Get the response.
            HttpWebResponse response = (HttpWebResponse) request.GetResponse();

            //Get the response and read it into a string.
            using (StreamReader sr = new StreamReader(response.GetResponseStream()))
            {
                string responseContent = sr.ReadToEnd();

                return JsonConvert.DeserializeObject<List<HUDMessage>>(responseContent);
            }
        }


        ///<summary>
        ///Gets all the HUD messages written or updated since a new system was last connected
        ///to the server.
        ///Always returns ALL messages, not just the last x records
        ///For initial system startup from a new install, use this function, rather than CheckNewHUDMessages
        ///</summary>
        ///<returns></returns>
        public static List<HUDMessage> GetRecentHUDMessages(NetworkInfo networkInfo)
        {
            ServicePointManager.ServerCertificateValidationCallback =
                AcceptAllCertifications;

            // Create a request using a URL that can receive a post.
            HttpWebRequest request =
                (HttpWebRequest) WebRequest.Create(networkInfo.baseUrl + "GetRecentHUDMessages");
            request.Method = "GET";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);

            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            // Get the response.
            HttpWebResponse response = (HttpWebResponse) request.GetResponse();

            //Get the response and read it into a string.
            using (StreamReader sr = new StreamReader(response.GetResponseStream()))
            {
                string responseContent = sr.ReadToEnd();

                return JsonConvert.DeserializeObject<List<HUDMessage>>(responseContent);
            }
        }


        ///<summary>
        ///Adds or Updates a user setting to the server
        ///</summary>
        ///<returns>
        ///Dictionary with "Result":"Success"/"Fail"
        ///Dictionary with "new RowID": The "InternalHUDMessageId" of the entered row. This can be used to confirm when the text has been sent.
        ///</returns>
        public static Dictionary<string, string> SetUserSetting(NetworkInfo networkInfo, UserSettings userSetting)
        {
            ServicePointManager.ServerCertificateValidationCallback =
                AcceptAllCertifications;

            // Create a request using a URL that can receive a post.
            HttpWebRequest request = (HttpWebRequest) WebRequest.Create(networkInfo.baseUrl + "SetUserSetting");
            request.ContentType = "application/json";
            request.Method = "POST";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);
            // Set the Method property to 'POST' to post data to the URI.
            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            using (StreamWriter streamWriter = new StreamWriter(request.GetRequestStream()))
            {
                // Convert the complex structure into a JSON string
                string Payload = JsonConvert.SerializeObject(userSetting);

                //Post in the JSON string
                streamWriter.Write(Payload);
                streamWriter.Flush();

                streamWriter.Close();
                HttpWebResponse response = (HttpWebResponse) request.GetResponse();
                using (StreamReader streamReader = new StreamReader(response.GetResponseStream()))
                {
                    string responseContent = streamReader.ReadToEnd();

                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(responseContent);
                }
            }
        }

        ///<summary>
        ///Gets all user settings. To get a specific user setting, go through the returned settings and search
        ///for the one you want.
        ///See addUserSetting for reflector to get a list of available settings
        ///</summary>
        ///<returns>
        ///List of Settings
        ///</returns>
        public static List<UserSettings> GetUserSettings(NetworkInfo networkInfo, Guid userID)
        {
            ServicePointManager.ServerCertificateValidationCallback =
                AcceptAllCertifications;

            // Create a request using a URL that can receive a post.
            HttpWebRequest request =
                (HttpWebRequest) WebRequest.Create(networkInfo.baseUrl + "GetUserSettings/" + userID);
            request.ContentType = "application/json";
            request.Method = "GET";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);

            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            // Get the response.
            HttpWebResponse response = (HttpWebResponse) request.GetResponse();

            //Get the response and read it into a string.
            using (StreamReader sr = new StreamReader(response.GetResponseStream()))
            {
                string responseContent = sr.ReadToEnd();

                return JsonConvert.DeserializeObject<List<UserSettings>>(responseContent);
            }
        }


        ///<summary>
        ///Adds a new in-app function notification message
        ///Used instead of OS-level notifications
        ///</summary>
        ///<returns>
        ///Dictionary with "Result":"Success"/"Fail"
        ///Dictionary with "new RowID": The "InternalHUDMessageId" of the entered row. This can be used to confirm when the text has been sent.
        ///</returns>
        public static Dictionary<string, string> AddInViewMessage(NetworkInfo networkInfo, InViewMessage Msg)
        {
            ServicePointManager.ServerCertificateValidationCallback =
                AcceptAllCertifications;

            // Create a request using a URL that can receive a post.
            HttpWebRequest request = (HttpWebRequest) WebRequest.Create(networkInfo.baseUrl + "AddInViewMessage");
            request.ContentType = "application/json";
            request.Method = "POST";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);
            // Set the Method property to 'POST' to post data to the URI.
            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            using (StreamWriter streamWriter = new StreamWriter(request.GetRequestStream()))
            {
                // Convert the complex structure into a JSON string
                string Payload = JsonConvert.SerializeObject(Msg);

                //Post in the JSON string
                streamWriter.Write(Payload);
                streamWriter.Flush();
                streamWriter.Close();

                HttpWebResponse response = (HttpWebResponse) request.GetResponse();
                using (StreamReader streamReader = new StreamReader(response.GetResponseStream()))
                {
                    string responseContent = streamReader.ReadToEnd();

                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(responseContent);
                }
            }
        }


        ///<summary>
        ///Gets a list of InViewMessages between two given dates
        ///This is expected to be a VERY large dataset
        ///Used for Server->Client Active - settings do not need to be pushed out
        ///</summary>
        ///<returns></returns>
        public static List<InViewMessage> GetInViewMessages(NetworkInfo networkInfo, DateTime startdate,
            DateTime enddate)
        {
            ServicePointManager.ServerCertificateValidationCallback =
                AcceptAllCertifications;

            string start = WebUtility.HtmlEncode(startdate.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture));
            string end = WebUtility.HtmlEncode(enddate.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture));

            // Create a request using a URL that can receive a post.
            HttpWebRequest request =
                (HttpWebRequest) WebRequest.Create(networkInfo.baseUrl + "GetInViewMessages/" + start + "/" + end);
            request.ContentType = "application/json";
            request.Method = "GET";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);

            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            // Get the response.
            HttpWebResponse response = (HttpWebResponse) request.GetResponse();

            //Get the response and read it into a string.
            using (StreamReader sr = new StreamReader(response.GetResponseStream()))
            {
                string responseContent = sr.ReadToEnd();

                return JsonConvert.DeserializeObject<List<InViewMessage>>(responseContent);
            }
        }


        ///<summary>
        ///Gets all classmark survey marks for all subjects on all courses for a given formid
        ///</summary>
        ///<returns></returns>
        public static List<ClassMarkSessionMark> GetClassMarkSessionMarks(NetworkInfo networkInfo, string FormId)
        {
            ServicePointManager.ServerCertificateValidationCallback =
                AcceptAllCertifications;

            // Create a request using a URL that can receive a post.
            HttpWebRequest request =
                (HttpWebRequest) WebRequest.Create(networkInfo.baseUrl + "GetClassMarkSessionMarks/" + FormId);
            request.ContentType = "application/json";
            request.Method = "GET";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);

            request.Proxy = Helpers.ConfigureProxy(networkInfo);


            // Get the response.
            HttpWebResponse response = (HttpWebResponse) request.GetResponse();

            //Get the response and read it into a string.
            using (StreamReader sr = new StreamReader(response.GetResponseStream()))
            {
                string responseContent = sr.ReadToEnd();

                return JsonConvert.DeserializeObject<List<ClassMarkSessionMark>>(responseContent);
            }
        }


        ///<summary>
        ///Writes a list of ClassMarkSessionmark records to the appropriate table
        ///This is the ONLY communication between InviewManagementConsole and the DB for this information
        ///</summary>
        ///<returns>Boolean of success</returns>
        public static bool WriteClassMarkSessionMarks(NetworkInfo networkInfo,
            List<ClassMarkSessionMark> sessionMarks)
        {
            ServicePointManager.ServerCertificateValidationCallback =
                AcceptAllCertifications;

            // Create a request using a URL that can receive a post.
            HttpWebRequest request =
                (HttpWebRequest) WebRequest.Create(networkInfo.baseUrl + "WriteClassMarkSessionMarks");
            request.ContentType = "application/json";
            request.Method = "POST";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);
            // Set the Method property to 'POST' to post data to the URI.
            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            using (StreamWriter streamWriter = new StreamWriter(request.GetRequestStream()))
            {
                // Convert the complex structure into a JSON string
                string Payload = JsonConvert.SerializeObject(sessionMarks);

                //Post in the JSON string
                streamWriter.Write(Payload);
                streamWriter.Flush();
                streamWriter.Close();

                HttpWebResponse response = (HttpWebResponse) request.GetResponse();
                using (StreamReader streamReader = new StreamReader(response.GetResponseStream()))
                {
                    string responseContent = streamReader.ReadToEnd();

                    return JsonConvert.DeserializeObject<bool>(responseContent);
                }
            }
        }

        ///<summary>
        ///Gets an entire readout of the records for the two statistics tables; FormAttendanceTable and FormPunctualityTable.
        ///(See class model)
        ///Used primarily for external statistics storage
        ///Statistics are by formid (session), therefore do not directly apply to submitted time in the server-module database
        ///</summary>
        ///<returns></returns>
        public static List<FormAttendance> GetEntireAttendance(NetworkInfo networkInfo)
        {
            ServicePointManager.ServerCertificateValidationCallback =
                AcceptAllCertifications;

            // Create a request using a URL that can receive a post.
            HttpWebRequest request = (HttpWebRequest) WebRequest.Create(networkInfo.baseUrl + "GetEntireAttendance");
            request.ContentType = "application/json";
            request.Method = "GET";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);

            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            // Get the response.
            HttpWebResponse response = (HttpWebResponse) request.GetResponse();

            //Get the response and read it into a string.
            using (StreamReader sr = new StreamReader(response.GetResponseStream()))
            {
                string responseContent = sr.ReadToEnd();

                return JsonConvert.DeserializeObject<List<FormAttendance>>(responseContent);
            }
        }


        ///<summary>
        /// Adds a Department to the list of departments  
        ///</summary>
        ///<returns>
        /// Dictionary with "Result":"Success"/"Fail"
        /// Dictionary with "new RowID": The "InternalHUDMessageId" of the entered row. This can be used to confirm when the text has been sent.
        ///</returns>
        public static Dictionary<string, string> AddDepartment(NetworkInfo networkInfo, Department Dest)
        {
            ServicePointManager.ServerCertificateValidationCallback =
                AcceptAllCertifications;

            // Create a request using a URL that can receive a post.
            HttpWebRequest request = (HttpWebRequest) WebRequest.Create(networkInfo.baseUrl + "AddDepartment");
            request.ContentType = "application/json";
            request.Method = "POST";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);
            // Set the Method property to 'POST' to post data to the URI.
            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            using (StreamWriter streamWriter = new StreamWriter(request.GetRequestStream()))
            {
                // Convert the complex structure into a JSON string
                string Payload = JsonConvert.SerializeObject(Dest);

                //Post in the JSON string
                streamWriter.Write(Payload);
                streamWriter.Flush();
                streamWriter.Close();

                HttpWebResponse response = (HttpWebResponse) request.GetResponse();
                using (StreamReader streamReader = new StreamReader(response.GetResponseStream()))
                {
                    string responseContent = streamReader.ReadToEnd();

                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(responseContent);
                }
            }
        }


        ///<summary> 
        /// Deletes a single department by departmentid  
        ///</summary>
        ///<returns>
        /// Dictionary with "Result":"Success"/"Fail"
        /// Dictionary with "new RowID": The "InternalHUDMessageId" of the entered row. This can be used to confirm when the text has been sent.
        ///</returns>
        public static Dictionary<string, string> DeleteDepartment(NetworkInfo networkInfo, string DeptId)
        {
            ServicePointManager.ServerCertificateValidationCallback =
                AcceptAllCertifications;

            // Create a request using a URL that can receive a post.
            HttpWebRequest request =
                (HttpWebRequest) WebRequest.Create(networkInfo.baseUrl + "DeleteDepartment/" + DeptId);
            request.ContentType = "application/json";
            request.Method = "DELETE";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);

            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            // Get the response.
            HttpWebResponse response = (HttpWebResponse) request.GetResponse();

            //Get the response and read it into a string.
            using (StreamReader sr = new StreamReader(response.GetResponseStream()))
            {
                string responseContent = sr.ReadToEnd();

                return JsonConvert.DeserializeObject<Dictionary<string, string>>(responseContent);
            }
        }


        ///<summary>
        /// Returns a list of all departments   
        ///</summary>
        ///<returns>
        /// Gets all known departments as a list, allowing you to build a drop list or use a location tree.
        /// The NestingLevel variable (set only in the client, never transmitted), can be used to indent or 
        /// otherwise indicate how deep the department should show in the UI.
        /// However, since that is a UI issue, this function only sets a value in that field, and does not actually auto-indent anything
        /// The user is expected to use that value to build a list if they wish.
        ///</returns>
        public static List<Department> ListDepartments(NetworkInfo networkInfo)
        {
            ServicePointManager.ServerCertificateValidationCallback =
                AcceptAllCertifications;

            // Create a request using a URL that can receive a post.
            HttpWebRequest request = (HttpWebRequest) WebRequest.Create(networkInfo.baseUrl + "ListDepartments");
            request.Method = "GET";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);

            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            // Get the response.
            HttpWebResponse response = (HttpWebResponse) request.GetResponse();

            //Get the response and read it into a string.
            using (StreamReader sr = new StreamReader(response.GetResponseStream()))
            {
                string responseContent = sr.ReadToEnd();

                return JsonConvert.DeserializeObject<List<Department>>(responseContent);
            }
        }


        /// <summary>
        /// Adds a list of WorkingHours records to the database.
        /// It is necessary to send the entire Workign Hours List (so, multiple days) in one go
        /// This also allows multiple Records to be added without multiple webservice accesses
        /// This also ensures that the weeks - sunday->saturday - are written as one structure
        /// (We assume individual Appliance DBs are responsible for weeks from sunday to saturday, similar to MSSQL Server)
        /// </summary>
        /// <returns>
        /// Dictionary with "Result":"Success"/"Fail"
        /// Dictionary with "new RowID": The "InternalHUDMessageId" of the entered row. This can be used to confirm when the text has been sent.
        /// </returns>
        public static Dictionary<string, string> AddWorkingHours(NetworkInfo networkInfo, List<WorkingHours> WH)
        {
            ServicePointManager.ServerCertificateValidationCallback =
                AcceptAllCertifications;

            // Create a request using a URL that can receive a post.
            HttpWebRequest request = (HttpWebRequest) WebRequest.Create(networkInfo.baseUrl + "AddWorkingHours");
            request.ContentType = "application/json";
            request.Method = "POST";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);
            // Set the Method property to 'POST' to post data to the URI.
            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            using (StreamWriter streamWriter = new StreamWriter(request.GetRequestStream()))
            {
                // Convert the complex structure into a JSON string
                string Payload = JsonConvert.SerializeObject(WH);

                //Post in the JSON string
                streamWriter.Write(Payload);
                streamWriter.Flush();
                streamWriter.Close();

                HttpWebResponse response = (HttpWebResponse) request.GetResponse();
                using (StreamReader streamReader = new StreamReader(response.GetResponseStream()))
                {
                    string responseContent = streamReader.ReadToEnd();

                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(responseContent);
                }
            }
        }

        /// <summary>
        /// Deletes a united Working Hour
        /// </summary>
        /// <param name="Id">Unique ID (web) of the Working Hours to delete</param>
        /// <returns>
        /// Dictionary with "Result":"Success"/"Fail"
        /// Dictionary with "new RowID": The "InternalHUDMessageId" of the entered row. This can be used to confirm when the text has been sent.
        /// </returns>
        public static Dictionary<string, string> DeleteWorkingHours(NetworkInfo networkInfo,
            string Id)
        {
            ServicePointManager.ServerCertificateValidationCallback =
                AcceptAllCertifications;

            HttpWebRequest request =
                (HttpWebRequest) WebRequest.Create(networkInfo.baseUrl + "DeleteWorkingHours/" + Id);
            request.ContentType = "application/json";
            request.Method = "DELETE";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);

            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            // Get the response.
            HttpWebResponse response = (HttpWebResponse) request.GetResponse();

            //Get the response and read it into a string.
            using (StreamReader sr = new StreamReader(response.GetResponseStream()))
            {
                string responseContent = sr.ReadToEnd();

                return JsonConvert.DeserializeObject<Dictionary<string, string>>(responseContent);
            }
        }


        /// <summary>
        /// Lists all working hours for a particular DBSID
        /// </summary>
        /// <param name="DBSID">The 12 character ApplianceID of the time database data to list</param>
        /// <returns>List of Working Hours data, including DBSID, location, and days and times that were worked</returns>
        public static List<WorkingHours> ListWorkingHours(NetworkInfo networkInfo,
            string DBSID)
        {
            ServicePointManager.ServerCertificateValidationCallback =
                AcceptAllCertifications;

            // Create a request using a URL that can receive a post.
            HttpWebRequest request =
                (HttpWebRequest) WebRequest.Create(networkInfo.baseUrl + "ListWorkingHours/" + DBSID);
            request.Method = "GET";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);

            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            // Get the response.
            HttpWebResponse response = (HttpWebResponse) request.GetResponse();

            //Get the response and read it into a string.
            using (StreamReader sr = new StreamReader(response.GetResponseStream()))
            {
                string responseContent = sr.ReadToEnd();

                return JsonConvert.DeserializeObject<List<WorkingHours>>(responseContent);
            }
        }

        /// <summary>
            /// Adds an absence event to the server database
            /// For example, during a weekend where an operator/badge is not intended to be working, this
            /// is used to prevent further punctuality badges from invalidating the badge in an attempt to
            /// prevent the badge from being worn outside of the schedule timeframe
            /// </summary>
            /// <param name="Abs">Absence, mostly contains DBSID, as all other information is filled out by the database</param>
            /// <returns>Appliance writes new rowId</returns>
        public static Dictionary<string, string> AddAbsence(NetworkInfo networkInfo, Absence Abs)
        {
            ServicePointManager.ServerCertificateValidationCallback =
                AcceptAllCertifications;

            // Create a request using a URL that can receive a post.
            HttpWebRequest request = (HttpWebRequest) WebRequest.Create(networkInfo.baseUrl + "AddAbsence");
            request.ContentType = "application/json";
            request.Method = "POST";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);
            // Set the Method property to 'POST' to post data to the URI.
            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            using (StreamWriter streamWriter = new StreamWriter(request.GetRequestStream()))
            {
                // Convert the complex structure into a JSON string
                string Payload = JsonConvert.SerializeObject(Abs);

                //Post in the JSON string
                streamWriter.Write(Payload);
                streamWriter.Flush();
                streamWriter.Close();

                HttpWebResponse response = (HttpWebResponse) request.GetResponse();
                using (StreamReader streamReader = new StreamReader(response.GetResponseStream()))
                {
                    string responseContent = streamReader.ReadToEnd();

                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(responseContent);
                }
            }
        }
    }
}
