using System;
using System.Net;
using System.IO;
using Newtonsoft.Json;
using static SelvoNia.Structures;
using System.Collections.Generic;
using System.Security.Cryptography.X509Certificates;
using System.Net.Security;
using System.Linq;
using SelvoNia;
using System.Threading.Tasks;

namespace GallaLia
{
    /// <summary>
    /// Client functions to communicate with central servers
    /// </summary>
    public sealed partial class ClientFunctions
    {
        /// <summary>
        /// Deletes a absence from the database
        /// </summary>
        /// <param name="networkInfo">Contains all information with regards to creating a connection</param>
        /// <param name="Id">Id of the absence</param>
        /// <returns>A response containing the database id of that absence</returns>
        public static Dictionary<string, string> DeleteAbsence(NetworkInfo networkInfo, string Id)
        {
            // catering for HTTPS
            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(AcceptAllCertifications);

            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "DeleteAbsence/" + Id);

            request.ContentType = "application/json";
            request.Method = "DELETE";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);
            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse response = (HttpWebResponse)request.GetResponse();

            using (Stream stream = response.GetResponseStream())
            {
                using (StreamReader sr = new StreamReader(stream))
                {
                    string result = sr.ReadToEnd();
                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(result);
                }
            }
        }

        /// <summary>
        /// Gets all Absence's from the database
        /// </summary>
        /// <param name="networkInfo">Contains all information with regards to creating a connection</param>
        /// <returns>A list of Absence objects</returns>
        public static List<Absence> ListAbsence(NetworkInfo networkInfo)
        {
            // catering for HTTPS
            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(AcceptAllCertifications);

            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "ListAbsence");

            request.Method = "GET";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);
            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse response = (HttpWebResponse)request.GetResponse();

            using (Stream stream = response.GetResponseStream())
            {
                using (StreamReader sr = new StreamReader(stream))
                {
                    string results = sr.ReadToEnd();
                    return JsonConvert.DeserializeObject<List<Absence>>(results);
                }
            }
        }

        /// <summary>
        /// Adds a new absence type to the database
        /// </summary>
        /// <param name="networkInfo">Contains all information with regards to creating a connection</param>
        /// <param name="AT">Absence type data</param>
        /// <returns>A response containing the database id of that absence type</returns>
        public static Dictionary<string, string> AddAbsenceType(NetworkInfo networkInfo, AbsenceType AT)
        {
            // catering for HTTPS
            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(AcceptAllCertifications);

            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "AddAbsenceType");

            request.ContentType = "application/json";
            request.Method = "POST";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);
            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            using (var streamWriter = new StreamWriter(request.GetRequestStream()))
            {
                var json = JsonConvert.SerializeObject(AT);

                streamWriter.Write(json);
                streamWriter.Flush();
                streamWriter.Close();

                var response = (HttpWebResponse)request.GetResponse();

                using (var streamReader = new StreamReader(response.GetResponseStream()))
                {
                    var result = streamReader.ReadToEnd();
                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(result);
                }
            }
        }

        /// <summary>
        /// Deletes an absence type from the database
        /// </summary>
        /// <param name="networkInfo">Contains all information with regards to creating a connection</param>
        /// <param name="Id">Id of the absence type</param>
        /// <returns>A response containing the database id of that absence type</returns>
        public static Dictionary<string, string> DeleteAbsenceType(NetworkInfo networkInfo, string Id)
        {
            // catering for HTTPS
            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(AcceptAllCertifications);

            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "DeleteAbsenceType/" + Id);

            request.ContentType = "application/json";
            request.Method = "DELETE";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);
            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse response = (HttpWebResponse)request.GetResponse();

            using (Stream stream = response.GetResponseStream())
            {
                using (StreamReader sr = new StreamReader(stream))
                {
                    string result = sr.ReadToEnd();
                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(result);
                }
            }
        }

        /// <summary>
        /// Gets all AbsenceType's from the database
        /// </summary>
        /// <param name="networkInfo">Contains all information with regards to creating a connection</param>
        /// <returns>A list of AbsenceType objects</returns>
        public static List<AbsenceType> ListAbsenceType(NetworkInfo networkInfo)
        {
            // catering for HTTPS
            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(AcceptAllCertifications);

            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "ListAbsenceType");

            request.Method = "GET";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);
            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse response = (HttpWebResponse)request.GetResponse();

            using (Stream stream = response.GetResponseStream())
            {
                using (StreamReader sr = new StreamReader(stream))
                {
                    string results = sr.ReadToEnd();
                    return JsonConvert.DeserializeObject<List<AbsenceType>>(results);
                }
            }
        }

        /// <summary>
        /// Adds a new holiday allowance to the database
        /// </summary>
        /// <param name="networkInfo">Contains all information with regards to creating a connection</param>
        /// <param name="Allow">Holiday allowance data</param>
        /// <returns>A response containing the database id of that holiday allowance</returns>
        public static Dictionary<string, string> AddHolidayAllowance(NetworkInfo networkInfo, HolidayAllowance Allow)
        {
            var httpWebRequest = Helpers.CreateWebRequest(networkInfo, "POST", "AddHolidayAllowance", true);
            httpWebRequest = Helpers.WriteToWebRequest(httpWebRequest, Allow);
            return Helpers.RunWebRequest<Dictionary<string, string>>(httpWebRequest);
        }

        /// <summary>
        /// Deletes a holiday allowance from the database
        /// </summary>
        /// <param name="networkInfo">Contains all information with regards to creating a connection</param>
        /// <param name="Id">Id of the holiday allowance</param>
        /// <returns>A response containing the database id of that holiday allowance</returns>
        public static Dictionary<string, string> DeleteHolidayAllowance(NetworkInfo networkInfo, string Id)
        {
            var httpWebRequest = Helpers.CreateWebRequest(networkInfo, "DELETE", "DeleteHolidayAllowance/" + Id, true);
            return Helpers.RunWebRequest<Dictionary<string, string>>(httpWebRequest);
        }

        /// <summary>
        /// Gets a list of the holiday allowance
        /// </summary>
        /// <param name="networkInfo">Contains all information with regards to creating a connection</param>
        /// <returns>A list of the holiday allowance</returns>
        public static List<HolidayAllowance> ListHolidayAllowance(NetworkInfo networkInfo, string DBSID)
        {
            var httpWebRequest = Helpers.CreateWebRequest(networkInfo, "GET", "ListHolidayAllowance/" + DBSID, true);
            return Helpers.RunWebRequest<List<HolidayAllowance>>(httpWebRequest);
        }

        /// <summary>
        /// Retrieves a list of DBS Event containing an image and details of the staff/user.
        /// </summary>
        /// <param name="networkInfo"></param>
        /// <returns>Returns the list of DBS Events found.</returns>
        /// <exception cref="Exception"></exception>
        /// <exception cref="WebException"></exception>
        /// <exception cref="DatastoreAuthException"></exception>
        /// <exception cref="DatastoreInternalException"></exception>
        public static List<DBSEvent> GetAllDbsEvents(NetworkInfo networkInfo, DateTime startDate, DateTime endDate, bool includeStaff, bool includeNonStaff, bool includeImage, bool central)
        {
            var startDateString = WebUtility.HtmlEncode(startDate.ToString("yyyy-MM-dd HH:mm:ss.fff"));
            var endDateString = WebUtility.HtmlEncode(endDate.ToString("yyyy-MM-dd HH:mm:ss.fff"));
            var url = $"GetAllDbsEvents/{startDateString}/{endDateString}/{includeStaff}/{includeNonStaff}/{includeImage}/{central}";

            var httpWebRequest = Helpers.CreateWebRequest(networkInfo, "GET", url, acceptAllCerts: true);

            return Helpers.GetResult<List<DBSEvent>>(httpWebRequest);
        }

        /// <summary>
        /// Retrieves a list of DBS Events containing an image and details of the staff/user.
        /// </summary>
        /// <param name="networkInfo"></param>
        /// <param name="startDate"></param>
        /// <param name="endDate"></param>
        /// <param name="includeStaff"></param>
        /// <param name="includeNonStaff"></param>
        /// <param name="includeImage"></param>
        /// <param name="central"></param>
        /// <returns></returns>
        /// <exception cref="DatastoreAuthException"></exception>
        /// <exception cref="DatastoreInternalException"></exception>
        /// <exception cref="Exception"></exception>
        /// <exception cref="WebException"></exception>
        public static async Task<List<DBSEvent>> GetAllDbsEventsAsync(NetworkInfo networkInfo, DateTime startDate, DateTime endDate, bool includeStaff, bool includeNonStaff, bool includeImage, bool central)
        {
            var formattedStartDate = WebUtility.HtmlEncode(startDate.ToString("yyyy-MM-dd HH:mm:ss.fff"));
            var formattedEndDate = WebUtility.HtmlEncode(endDate.ToString("yyyy-MM-dd HH:mm:ss.fff"));
            var url = $"GetAllDbsEvents/{formattedStartDate}/{formattedEndDate}/{includeStaff}/{includeNonStaff}/{includeImage}/{central}";

            var httpWebRequest = Helpers.CreateWebRequest(networkInfo, "GET", url, acceptAllCerts: true);

            return await Helpers.GetResultAsync<List<DBSEvent>>(httpWebRequest);
        }
    }
}
