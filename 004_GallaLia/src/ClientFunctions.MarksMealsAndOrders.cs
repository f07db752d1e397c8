using SelvoNia;
using static SelvoNia.Structures;
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;

namespace GallaLia
{
    public sealed partial class ClientFunctions
    {
        #region external marks

        /// <summary>
        /// Get the external marks from NorletraOne through the API
        /// </summary>
        /// <param name="networkInfo">network and auth. info</param>
        /// <returns></returns>
        public static List<ExternalMark> GetExternalMarks(NetworkInfo networkInfo)
        {
            //! call the new endpoint and pass the parameters to the header
            HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetExternalMarks");
            httpWebRequest.Method = "GET";
            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            //! configure proxy if needed
            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();

            using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
            {
                string result = streamReader.ReadToEnd();
                // no overwrite here as this needs to be returned.
                return JsonConvert.DeserializeObject<List<ExternalMark>>(result);
            }
        }
        /// <summary>
        /// Get the external marks for a given individual from NorletraOne through the API based on their local ID
        /// </summary>
        /// <param name="networkInfo">network and auth. info</param>
        /// <param name="PupilID">pupil local ID</param>
        /// <returns></returns>
        public static List<ExternalMark> GetTodaysMarksForPupil(NetworkInfo networkInfo, string PupilID)
        {
            //! call the new endpoint and pass the parameters to the header
            HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetTodaysMarksForPupil/" + PupilID);
            httpWebRequest.Method = "GET";
            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            //! configure proxy if needed
            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();

            using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
            {
                string result = streamReader.ReadToEnd();
                // no overwrite here as this needs to be returned.
                return JsonConvert.DeserializeObject<List<ExternalMark>>(result);
            }
        }
        /// <summary>
        /// Get the external marks based on a given dinner type e.g. Main from NorletraOne through the API
        /// </summary>
        /// <param name="networkInfo">network and auth. info</param>
        /// <param name="MarkType">dinner type</param>
        /// <returns></returns>
        public static List<ExternalMark> GetExternalMarksByType(NetworkInfo networkInfo, string MarkType)
        {
            //! call the new endpoint and pass the parameters to the header
            HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetExternalMarksByType/" + MarkType);
            httpWebRequest.Method = "GET";
            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            //! configure proxy if needed
            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();

            using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
            {
                string result = streamReader.ReadToEnd();
                // no overwrite here as this needs to be returned.
                return JsonConvert.DeserializeObject<List<ExternalMark>>(result);
            }
        }
        /// <summary>
        /// Get the external marks based on whether or not to return marks with exceptions from NorletraOne through the API
        /// </summary>
        /// <param name="networkInfo">network and auth. info</param>
        /// <param name="ExState">whether or not to return marks with exceptions (=true)</param>
        /// <returns></returns>
        public static List<ExternalMark> GetExternalMarksByExceptionState(NetworkInfo networkInfo, bool ExState)
        {
            //! call the new endpoint and pass the parameters to the header
            HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetExternalMarksByExceptionState/" + ExState.ToString());
            httpWebRequest.Method = "GET";
            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            //! configure proxy if needed
            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();

            using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
            {
                string result = streamReader.ReadToEnd();
                // no overwrite here as this needs to be returned.
                return JsonConvert.DeserializeObject<List<ExternalMark>>(result);
            }
        }
        /// <summary>
        /// Get the external marks for a given date from NorletraOne through the API
        /// </summary>
        /// <param name="networkInfo">network and auth. info</param>
        /// <param name="MarkDate">MarkDate</param>
        /// <returns></returns>
        public static List<ExternalMark> GetExternalMarksByDate(NetworkInfo networkInfo, DateTime MarkDate)
        {
            //! format the date and HTML-encode it with the WebUtility function.

            string FDate = System.Net.WebUtility.HtmlEncode(MarkDate.ToString("yyyy-MM-dd HH:mm:ss.fff", System.Globalization.CultureInfo.InvariantCulture));

            //! call the new endpoint and pass the parameters to the header
            HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetExternalMarksByDate/" + FDate);
            httpWebRequest.Method = "GET";
            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            //! configure proxy if needed
            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();

            using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
            {
                string result = streamReader.ReadToEnd();
                // no overwrite here as this needs to be returned.
                return JsonConvert.DeserializeObject<List<ExternalMark>>(result);
            }
        }
        #endregion // external marks


        #region Dinner Management functions
        /// <summary>
        /// Add a Dinner Management Meal Type to Norletra over the API
        /// </summary>
        /// <param name="networkInfo">network and auth. info</param>
        /// <param name="DMMT">DMMealtype structure</param>
        /// <returns></returns>
        public static Dictionary<string, string> AddDMMealType(NetworkInfo networkInfo, DMMealType DMMT)
        {
            //! call the new endpoint and pass the parameters to the header
            HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "AddDMMealType");
            httpWebRequest.ContentType = "application/json";
            httpWebRequest.Method = "POST";
            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            //! configure proxy if needed
            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            using (var streamWriter = new StreamWriter(httpWebRequest.GetRequestStream()))
            {
                string jsonDMMT = JsonConvert.SerializeObject(DMMT);
                streamWriter.Write(jsonDMMT);
                streamWriter.Flush();
                streamWriter.Close();
                HttpWebResponse httpWebResponse = (HttpWebResponse)httpWebRequest.GetResponse();
                using (var streamReader = new StreamReader(httpWebResponse.GetResponseStream()))
                {
                    string result = streamReader.ReadToEnd();
                    // no overwrite here as this needs to be returned.
                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(result);
                }
            }
        }
        /// <summary>
        /// Delete a given DM meal type from Norletra based on its DMCode
        /// </summary>
        /// <param name="networkInfo">network and auth. info</param>
        /// <param name="DMCode">DMCode</param>
        /// <returns></returns>
        public static Dictionary<string, string> DeleteDMMealType(NetworkInfo networkInfo, string DMCode)
        {
            //! call the new endpoint and pass the parameters to the header
            HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "DeleteDMMealType/" + DMCode);
            httpWebRequest.ContentType = "application/json";
            httpWebRequest.Method = "DELETE";
            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            //! configure proxy if needed
            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse httpWebResponse = (HttpWebResponse)httpWebRequest.GetResponse();

            using (var streamReader = new StreamReader(httpWebResponse.GetResponseStream()))
            {
                string result = streamReader.ReadToEnd();
                // no overwrite here as this needs to be returned.
                return JsonConvert.DeserializeObject<Dictionary<string, string>>(result);
            }

        }
        /// <summary>
        /// Get the defined meal types in Norletra from the API
        /// </summary>
        /// <param name="networkInfo">network and auth. info</param>
        /// <returns></returns>
        public static List<DMMealType> GetDMMealTypes(NetworkInfo networkInfo)
        {
            //! call the new endpoint and pass the parameters to the header
            HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetDMMealTypes");
            httpWebRequest.Method = "GET";
            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            //! configure proxy if needed
            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();

            using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
            {
                string result = streamReader.ReadToEnd();
                // no overwrite here as this needs to be returned.
                return JsonConvert.DeserializeObject<List<DMMealType>>(result);
            }
        }

        /// <summary>
        /// Add an order to the Norletra meal order / prebooking system
        /// </summary>
        /// <param name="networkInfo">network and auth. info</param>
        /// <param name="Ord">Meal order</param>
        /// <returns></returns>
        public static Dictionary<string, string> AddOrder(NetworkInfo networkInfo, Order Ord)
        {
            //! call the new endpoint and pass the parameters to the header
            HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "AddOrder");
            httpWebRequest.ContentType = "application/json";
            httpWebRequest.Method = "POST";
            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            //! configure proxy if needed
            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            using (var streamWriter = new StreamWriter(httpWebRequest.GetRequestStream()))
            {
                string jsonOrd = JsonConvert.SerializeObject(Ord);
                streamWriter.Write(jsonOrd);
                streamWriter.Flush();
                streamWriter.Close();
                HttpWebResponse httpWebResponse = (HttpWebResponse)httpWebRequest.GetResponse();
                using (var streamReader = new StreamReader(httpWebResponse.GetResponseStream()))
                {
                    string result = streamReader.ReadToEnd();
                    // no overwrite here as this needs to be returned.
                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(result);
                }
            }
        }
        /// <summary>
        /// Delete a given dinner managment order from Norletra based on the OrderID
        /// </summary>
        /// <param name="networkInfo">network and auth. info</param>
        /// <param name="OrderID">Order ID (generated by the system)</param>
        /// <returns></returns>
        public static Dictionary<string, string> DeleteOrder(NetworkInfo networkInfo, string OrderID)
        {
            //! call the new endpoint and pass the parameters to the header
            HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "DeleteOrder/" + OrderID);
            httpWebRequest.ContentType = "application/json";
            httpWebRequest.Method = "DELETE";
            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            //! configure proxy if needed
            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse httpWebResponse = (HttpWebResponse)httpWebRequest.GetResponse();

            using (var streamReader = new StreamReader(httpWebResponse.GetResponseStream()))
            {
                string result = streamReader.ReadToEnd();
                // no overwrite here as this needs to be returned.
                return JsonConvert.DeserializeObject<Dictionary<string, string>>(result);
            }

        }

        /// <summary>
        /// Gets the meal orders from NorletraOne over the API
        /// </summary>
        /// <param name="networkInfo">network and auth. info</param>
        /// <returns></returns>
        public static List<Order> GetOrders(NetworkInfo networkInfo)
        {
            //! call the new endpoint and pass the parameters to the header
            HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetOrders");
            httpWebRequest.Method = "GET";
            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            //! configure proxy if needed
            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();

            using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
            {
                string result = streamReader.ReadToEnd();
                // no overwrite here as this needs to be returned.
                return JsonConvert.DeserializeObject<List<Order>>(result);
            }
        }
        #endregion

        #region Chit orders



        /// <summary>
        /// Add a badge order over the API.
        /// </summary>
        /// <param name="networkInfo">network and auth. info</param>
        /// <param name="BO">badgeOrder object</param>
        /// <returns></returns>
        public static Dictionary<string, string> AddBadgeOrder(NetworkInfo networkInfo, BadgeOrder BO)
        {
            //! call the new endpoint and pass the parameters to the header
            HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "AddBadgeOrder");
            httpWebRequest.ContentType = "application/json";
            httpWebRequest.Method = "POST";
            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            //! configure proxy if needed
            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            using (var streamWriter = new StreamWriter(httpWebRequest.GetRequestStream()))
            {
                string jsonOrd = JsonConvert.SerializeObject(BO);
                streamWriter.Write(jsonOrd);
                streamWriter.Flush();
                streamWriter.Close();
                HttpWebResponse httpWebResponse = (HttpWebResponse)httpWebRequest.GetResponse();
                using (var streamReader = new StreamReader(httpWebResponse.GetResponseStream()))
                {
                    string result = streamReader.ReadToEnd();
                    // no overwrite here as this needs to be returned.
                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(result);
                }
            }
        }

        /// <summary>
        /// Delete a badge order over the API.
        /// </summary>
        /// <param name="networkInfo">network and auth. info</param>
        /// <param name="OrderID">ID of the order  to delete</param>
        /// <returns></returns>
        public static Dictionary<string, string> DeleteBadgeOrder(NetworkInfo networkInfo, string OrderID)
        {
            //! call the new endpoint and pass the parameters to the header
            HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "DeleteBadgeOrder/" + OrderID);
            httpWebRequest.ContentType = "application/json";
            httpWebRequest.Method = "DELETE";
            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            //! configure proxy if needed
            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse httpWebResponse = (HttpWebResponse)httpWebRequest.GetResponse();

            using (var streamReader = new StreamReader(httpWebResponse.GetResponseStream()))
            {
                string result = streamReader.ReadToEnd();
                // no overwrite here as this needs to be returned.
                return JsonConvert.DeserializeObject<Dictionary<string, string>>(result);
            }
        }
        /// <summary>
        /// gets badge orders over the API
        /// </summary>
        /// <param name="networkInfo">network and auth. info</param>
        /// <param name="badgetype">the type of badge: DBS, MD, TEACHER etc.., all</param>
        /// <returns></returns>
        public static List<BadgeOrder> GetBadgeOrders(NetworkInfo networkInfo, string badgetype)
        {
            //! call the new endpoint and pass the parameters to the header
            HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetBadgeOrders/" + badgetype);
            httpWebRequest.Method = "GET";
            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            //! configure proxy if needed
            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();

            using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
            {
                string result = streamReader.ReadToEnd();
                // no overwrite here as this needs to be returned.
                return JsonConvert.DeserializeObject<List<BadgeOrder>>(result);
            }

        }

        /// <summary>
        /// Add a saved chit order over the API.
        /// </summary>
        /// <param name="networkInfo">network and auth. info</param>
        /// <param name="Ord">savedOrder object</param>
        /// <returns></returns>
        public static Dictionary<string, string> AddSavedBadgeOrder(NetworkInfo networkInfo, SavedBadgeOrder Ord)
        {
            //! call the new endpoint and pass the parameters to the header
            HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "AddSavedBadgeOrder");
            httpWebRequest.ContentType = "application/json";
            httpWebRequest.Method = "POST";
            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            //! configure proxy if needed
            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            using (var streamWriter = new StreamWriter(httpWebRequest.GetRequestStream()))
            {
                string jsonOrd = JsonConvert.SerializeObject(Ord);
                streamWriter.Write(jsonOrd);
                streamWriter.Flush();
                streamWriter.Close();
                HttpWebResponse httpWebResponse = (HttpWebResponse)httpWebRequest.GetResponse();
                using (var streamReader = new StreamReader(httpWebResponse.GetResponseStream()))
                {
                    string result = streamReader.ReadToEnd();
                    // no overwrite here as this needs to be returned.
                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(result);
                }
            }
        }

        /// <summary>
        /// Delete a saved badge order over the API.
        /// </summary>
        /// <param name="networkInfo">network and auth. info</param>
        /// <param name="OrderID">ID of the order  to delete</param>
        /// <returns></returns>
        public static Dictionary<string, string> DeleteSavedBadgeOrder(NetworkInfo networkInfo, string OrderID)
        {
            //! call the new endpoint and pass the parameters to the header
            HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "DeleteSavedBadgeOrder/" + OrderID);
            httpWebRequest.ContentType = "application/json";
            httpWebRequest.Method = "DELETE";
            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            //! configure proxy if needed
            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse httpWebResponse = (HttpWebResponse)httpWebRequest.GetResponse();

            using (var streamReader = new StreamReader(httpWebResponse.GetResponseStream()))
            {
                string result = streamReader.ReadToEnd();
                // no overwrite here as this needs to be returned.
                return JsonConvert.DeserializeObject<Dictionary<string, string>>(result);
            }
        }

        /// <summary>
        /// Gets the saved order names on NorletraOne
        /// </summary>
        /// <param name="networkInfo">network and auth. info</param>
        /// <returns></returns>
        public static List<SavedBadgeOrder> GetSavedBadgeOrders(NetworkInfo networkInfo)
        {
            //! call the new endpoint and pass the parameters to the header
            HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetSavedBadgeOrders");
            httpWebRequest.Method = "GET";
            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            //! configure proxy if needed
            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();

            using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
            {
                string result = streamReader.ReadToEnd();
                // no overwrite here as this needs to be returned.
                return JsonConvert.DeserializeObject<List<SavedBadgeOrder>>(result);
            }

        }
        /// <summary>
        /// Gets the personnel record with the given ID for the trust
        /// </summary>
        /// <param name="networkInfo">network and auth. info</param>
        /// <param name="ID">ID</param>
        /// <returns></returns>
        public static DBSRecord GetPersonnelRecordForTrust(NetworkInfo networkInfo, string ID)
        {
            //! call the new endpoint and pass the parameters to the header
            HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetPersonnelRecordForTrust/" + ID);
            httpWebRequest.Method = "GET";
            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            //! configure proxy if needed
            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();

            using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
            {
                string result = streamReader.ReadToEnd();
                // no overwrite here as this needs to be returned.
                return JsonConvert.DeserializeObject<DBSRecord>(result);
            }
        }
        /// <summary>
        /// Returns true if this trust / school uses Norletra One
        /// </summary>
        /// <param name="networkInfo">network and auth. info</param>
        /// <returns></returns>
        public static bool IsNorletraOne(NetworkInfo networkInfo)
        {

            HttpWebRequest httpWebRequest = Helpers.CreateWebRequest(networkInfo, "GET", "IsNorletraOne", true);
            return Helpers.RunWebRequest<bool>(httpWebRequest);
        }

        /// <summary>
        /// Updates mis staff details over the API
        /// </summary>
        /// <param name="networkInfo">network and auth. info</param>
        /// <returns></returns>
        public static Dictionary<string, string> ForceMISStaff(NetworkInfo networkInfo)
        {
            //! call the new endpoint and pass the parameters to the header
            HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "ForceMISStaff");
            httpWebRequest.Method = "GET";
            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            //! configure proxy if needed
            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();

            using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
            {
                string result = streamReader.ReadToEnd();
                // no overwrite here as this needs to be returned.
                return JsonConvert.DeserializeObject<Dictionary<string, string>>(result);
            }
        }
        /// <summary>
        /// Updates mis pupil details over the API
        /// </summary>
        /// <param name="networkInfo">network and auth. info</param>
        /// <returns></returns>
        public static Dictionary<string, string> ForceMISPupils(NetworkInfo networkInfo)
        {
            //! call the new endpoint and pass the parameters to the header
            HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "ForceMISPupils");
            httpWebRequest.Method = "GET";
            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            //! configure proxy if needed
            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();

            using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
            {
                string result = streamReader.ReadToEnd();
                // no overwrite here as this needs to be returned.
                return JsonConvert.DeserializeObject<Dictionary<string, string>>(result);
            }
        }
        /// <summary>
        /// Gets last trust update from the service
        /// </summary>
        /// <param name="networkInfo">network and auth. info</param>
        /// <returns></returns>
        public static DateTime GetLastTrustUpdate(NetworkInfo networkInfo)
        {
            //! call the new endpoint and pass the parameters to the header
            HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetLastTrustUpdate");
            httpWebRequest.Method = "GET";
            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            //! configure proxy if needed
            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();

            using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
            {
                string result = streamReader.ReadToEnd();
                // no overwrite here as this needs to be returned.
                return JsonConvert.DeserializeObject<DateTime>(result);
            }
        }

        /// <summary>
        /// Gets badge orders for a trust from a given saved order
        /// </summary>
        /// <param name="networkInfo">network and auth. info</param>
        /// <param name="SavedOrder">Name of the saved order</param>
        /// <returns></returns>
        public static List<BadgeOrder> GetSavedBadgeOrder(NetworkInfo networkInfo, string SavedOrder)
        {
            //! call the new endpoint and pass the parameters to the header
            HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetSavedBadgeOrder/" + EscapePathSegment(SavedOrder));
            httpWebRequest.ContentType = "application/json";
            httpWebRequest.Method = "POST";
            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            //! configure proxy if needed
            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            using (var streamWriter = new StreamWriter(httpWebRequest.GetRequestStream()))
            {
                streamWriter.Close();
                HttpWebResponse httpWebResponse = (HttpWebResponse)httpWebRequest.GetResponse();
                using (var streamReader = new StreamReader(httpWebResponse.GetResponseStream()))
                {
                    string result = streamReader.ReadToEnd();
                    // no overwrite here as this needs to be returned.
                    return JsonConvert.DeserializeObject<List<BadgeOrder>>(result);
                }
            }
        }

        /// <summary>
        /// Creates the badge order records for a dbs chit order
        /// </summary>
        /// <param name="networkInfo">network and auth. info</param>
        /// <returns></returns>
        public static List<BadgeOrder> NewDBSBadgeOrder(NetworkInfo networkInfo)
        {
            //! call the new endpoint and pass the parameters to the header
            HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "NewDBSBadgeOrder");
            httpWebRequest.Method = "GET";
            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);
            //! configure proxy if needed
            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();

            using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
            {
                string result = streamReader.ReadToEnd();
                // no overwrite here as this needs to be returned.
                return JsonConvert.DeserializeObject<List<BadgeOrder>>(result);
            }

        }

        #endregion


    }
}
