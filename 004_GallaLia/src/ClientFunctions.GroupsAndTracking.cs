using System;
using System.Collections.Generic;
using System.Linq;
using System.Globalization;
using System.IO;
using System.Net;
using Newtonsoft.Json;
using static SelvoNia.Structures;
using System.Net.Security;

namespace GallaLia
{
    /// <summary>
    /// ClientFunctions class - used for calling the Norletra-Core API's controller functions .
    /// </summary>
    public sealed partial class ClientFunctions
    {
        #region "Group creation"
        /// <summary>
        /// This function is to delete a group in Norletra cloud. This function is only called by institution-admin and Norletra-admin.
        /// </summary>
        /// <param name="networkInfo">Provides API connection related details. Details of this structure are mentioned in the Norletra Documentation</param>
        /// <param name="GroupId">[ string] ID of the group to be deleted</param>
        /// <returns>On success, resulting confirm message is given as part of the dictionary under key 'message'</returns>
        public static Dictionary<string, string> DeleteGroup(NetworkInfo networkInfo, string GroupId)
        {
            //Send DELETE request
            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(AcceptAllCertifications);
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "DeleteGroup/" + GroupId);
            request.ContentType = "application/json";
            request.Method = "DELETE";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);

            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse response = (HttpWebResponse)request.GetResponse();
            using (var sr = new StreamReader(response.GetResponseStream()))
            {
                var stringResult = sr.ReadToEnd();
                return JsonConvert.DeserializeObject<Dictionary<string, string>>(stringResult);

            }
        }

        #endregion

        #region "Cloud report"
        /// <summary>
        /// This function is to upload a report from LMS to Norletra cloud. This function is only called by LMS.
        /// </summary>
        /// <param name="networkInfo">Provides API connection related details. Details of this structure are mentioned in the Norletra Documentation</param>
        /// <param name="reportData">[UploadReportToCloudObject] This structure contain details about report for uploading to cloud</param>
        /// <returns>On success, returns 'true' boolean value</returns>
        public static bool UploadReportToCloud(NetworkInfo networkInfo, UploadReportToCloudObject reportData)
        {
            //Send POST request
            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(AcceptAllCertifications);
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "UploadReportToCloud");
            request.ContentType = "application/json";
            request.Method = "POST";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);

            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            using (var streamWriter = new StreamWriter(request.GetRequestStream()))
            {
                //ReportText has ',' comma items, need to convert in to JSON in order to trasfer to string
                string json = JsonConvert.SerializeObject(reportData);

                streamWriter.Write(json);
                streamWriter.Flush();
                streamWriter.Close();

                HttpWebResponse response = (HttpWebResponse)request.GetResponse();
                using (var sr = new StreamReader(response.GetResponseStream()))
                {
                    var stringResult = sr.ReadToEnd();
                    return JsonConvert.DeserializeObject<bool>(stringResult);
                }
            }
        }

        /// <summary>
        /// This function is to download a report from Norletra cloud to LMS. This function is only called by LMS.
        /// </summary>
        /// <param name="networkInfo">Provides API connection related details. Details of this structure are mentioned in the Norletra Documentation</param>
        /// <param name="Eid">[string] EID of the kid under which the required report is stored</param>
        /// <param name="ReportId">[string] ID of the Report to be downloaded</param>
        public static string GenerateReport(NetworkInfo networkInfo, string Eid, string ReportId)
        {
            //Sent GET request
            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(AcceptAllCertifications);
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GenerateReport/" + Eid+"/"+ReportId);

            request.Method = "GET";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);

            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse response = (HttpWebResponse)request.GetResponse();
            using (var sr = new StreamReader(response.GetResponseStream()))
            {
                var stringResult = sr.ReadToEnd();
                return JsonConvert.DeserializeObject<string>(stringResult);
            }
        }

        /// <summary>
        /// This function is to remove a report from Norletra cloud. This function is only called by LMS.
        /// </summary>
        /// <param name="networkInfo">Provides API connection related details. Details of this structure are mentioned in the Norletra Documentation</param>
        /// <param name="Eid">[string] EID of the kid under which the required report is stored</param>
        /// <param name="ReportId">[string] ID of the Report to be removed</param>
        /// <returns>On success, returns 'true' boolean value</returns>
        public static bool RemoveReportFromCloud(NetworkInfo networkInfo, string Eid, string ReportId)
        {
            //Sent GET request
            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(AcceptAllCertifications);
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "RemoveReportFromCloud/" + Eid + "/" + ReportId);

            request.Method = "GET";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);

            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse response = (HttpWebResponse)request.GetResponse();
            using (var sr = new StreamReader(response.GetResponseStream()))
            {
                var stringResult = sr.ReadToEnd();
                return JsonConvert.DeserializeObject<bool>(stringResult);
            }
        }
        #endregion

        #region "Recurring events"
        /// <summary>
        /// This function is to get the district details of the caller. This function is useful to get the NorletraId of the HQ. This function is only called by LMS.
        /// </summary>
        /// <param name="networkInfo">Provides API connection related details. Details of this structure are mentioned in the Norletra Documentation</param>
        public static Dictionary<string, string> GetAddress(NetworkInfo networkInfo)
        {
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET",
                                                              "GetAddress", true);

            return Helpers.RunWebRequest<Dictionary<string, string>>(request);
        }
        /// <summary>
        /// This function is to add a recurring event in the cloud. This function is only called by LMS.
        /// </summary>
        /// <param name="networkInfo">Provides API connection related details. Details of this structure are mentioned in the Norletra Documentation</param>
        /// <param name="PBEvent">[RecurringEventDetails] This structure contain details about event for uploading to cloud</param>
        public static Dictionary<string,string> AddRecurringEvent(NetworkInfo networkInfo, RecurringEventDetails PBEvent)
        {
            //Send POST request
            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(AcceptAllCertifications);

            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "AddRecurringEvent");
            request.ContentType = "application/json";
            request.Method = "POST";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);

            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            using (var streamWriter = new StreamWriter(request.GetRequestStream()))
            {
                string json = JsonConvert.SerializeObject(PBEvent);

                streamWriter.Write(json);
                streamWriter.Flush();
                streamWriter.Close();

                HttpWebResponse response = (HttpWebResponse)request.GetResponse();
                using (var sr = new StreamReader(response.GetResponseStream()))
                {
                    var stringResult = sr.ReadToEnd();
                    return JsonConvert.DeserializeObject<Dictionary<string,string>>(stringResult);
                }
            }
        }
        /// <summary>
        /// This function is to delete a recurring event in the cloud.. This function is only called by LMS.
        /// </summary>
        /// <param name="networkInfo">Provides API connection related details. Details of this structure are mentioned in the Norletra Documentation</param>
        /// <param name="EventID">[string] ID of the event to be deleted</param>
        /// <returns>On success, resulting confirm message is given as part of the dictionary under key 'message'</returns>
        public static Dictionary<string,string> DeleteRecurringEvent(NetworkInfo networkInfo, string EventID)
        {
            //Send DELETE request
            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(AcceptAllCertifications);
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "DeleteRecurringEvent/" + EventID);
            request.ContentType = "application/json";
            request.Method = "DELETE";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);

            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            using (var streamWriter = new StreamWriter(request.GetRequestStream())) 
            {


                streamWriter.Close();
                HttpWebResponse response = (HttpWebResponse)request.GetResponse();
                using (var sr = new StreamReader(response.GetResponseStream()))
                {
                    var stringResult = sr.ReadToEnd();
                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(stringResult);

                }
            }
        }
       /// <summary>
       /// This function is to get the details of a recurring event. This function is only called by LMS.
       /// </summary>
       /// <param name="networkInfo">Provides API connection related details. Details of this structure are mentioned in the Norletra Documentation</param>
       /// <param name="EventId">[string] ID of the event</param>
        public static RecurringEventDetails GetRecurringEvent(NetworkInfo networkInfo, string EventId)
        {
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET",
                                                              "GetRecurringEvent/" + EventId, true);

            return Helpers.RunWebRequest<RecurringEventDetails>(request);
        }
        /// <summary>
        /// This function is to get the list of recurring events. This function is only called by LMS.
        /// </summary>
        /// <param name="networkInfo">Provides API connection related details. Details of this structure are mentioned in the Norletra Documentation</param>
        public static List<RecurringEventDetails> GetRecurringEvents(NetworkInfo networkInfo)
        {
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET",
                                                              "GetRecurringEvents", true);

            return Helpers.RunWebRequest<List<RecurringEventDetails>>(request);
        }
        #endregion

        #region "Pupil group"
        /// <summary>
        /// This function is to add a pupil group in the cloud. This function is only called by LMS.
        /// </summary>
        /// <param name="networkInfo">Provides API connection related details. Details of this structure are mentioned in the Norletra Documentation</param>
        /// <param name="PupilGroup">[PupilGroup] This structure contain details about group for uploading to cloud</param>
        /// <returns>On success, resulting confirm message is given as part of the dictionary under key 'GroupID'.</returns>
        public static Dictionary<string, string> AddPupilGroup(NetworkInfo networkInfo, PupilGroup PupilGroup)
        {
            //Send POST request
            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(AcceptAllCertifications);

            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "AddPupilGroup");
            request.ContentType = "application/json";
            request.Method = "POST";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);

            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            using (var streamWriter = new StreamWriter(request.GetRequestStream()))
            {
                string json = JsonConvert.SerializeObject(PupilGroup);

                streamWriter.Write(json);
                streamWriter.Flush();
                streamWriter.Close();

                HttpWebResponse response = (HttpWebResponse)request.GetResponse();
                using (var sr = new StreamReader(response.GetResponseStream()))
                {
                    var stringResult = sr.ReadToEnd();
                    return JsonConvert.DeserializeObject<Dictionary<string,string>>(stringResult);
                }
            }
        }
        /// <summary>
        /// This function is to add a pupil into a given pupil group in the cloud. This function is only called by LMS.
        /// </summary>
        /// <param name="networkInfo">Provides API connection related details. Details of this structure are mentioned in the Norletra Documentation</param>
        /// <param name="PupilID">[string] Pupil ID of the pupil to be added in the group</param>
        /// <param name="GroupID">[string] ID of the group </param>
        /// <returns>On success, resulting confirm message is given as part of the dictionary under key 'Message'.</returns>
        public static Dictionary<string,string> AddPupilToGroup(NetworkInfo networkInfo, string PupilID, string GroupID)
        {
            //Send POST request
            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(AcceptAllCertifications);
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "AddPupilToGroup/"+PupilID+"/"+GroupID);
            request.ContentType = "application/json";
            request.Method = "POST";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);

            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            using (var streamWriter = new StreamWriter(request.GetRequestStream()))
            {



                streamWriter.Close();
                HttpWebResponse response = (HttpWebResponse)request.GetResponse();
                using (var sr = new StreamReader(response.GetResponseStream()))
                {
                    var stringResult = sr.ReadToEnd();
                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(stringResult);
                }
            }
        }

        /// <summary>
        /// This function is to show a list of pupil group. This function is only called by LMS.
        /// </summary>
        /// <param name="networkInfo">Provides API connection related details. Details of this structure are mentioned in the Norletra Documentation</param>
        /// <param name="ShowDisabled">[bool] True to get disabled groups as well. False otherwise</param>
        /// <returns>Returns a list of pupil groups</returns>
        public static List<PupilGroup> ListPupilGroups(NetworkInfo networkInfo, bool ShowDisabled)
        {
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET",
                                                              "ListPupilGroups/" + ShowDisabled.ToString(), true);

            return Helpers.RunWebRequest<List<PupilGroup>>(request);
        }
        /// <summary>
        /// This function is to delete a pupil group in cloud. This function is only called by LMS.
        /// </summary>
        /// <param name="networkInfo">Provides API connection related details. Details of this structure are mentioned in the Norletra Documentation</param>
        /// <param name="GroupId">[string] ID of the pupil group</param>
        /// <returns>On success, resulting confirm message is given as part of the dictionary under key 'message'.</returns>
        public static Dictionary<string, string> DeletePupilGroup(NetworkInfo networkInfo, string GroupId)
        {
            //Send DELETE request
            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(AcceptAllCertifications);
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "DeletePupilGroup/" + GroupId);
            request.ContentType = "application/json";
            request.Method = "DELETE";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);

            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse response = (HttpWebResponse)request.GetResponse();
            using (var sr = new StreamReader(response.GetResponseStream()))
            {
                var stringResult = sr.ReadToEnd();
                return JsonConvert.DeserializeObject<Dictionary<string,string>>(stringResult);

            }
        }

        /// <summary>
        /// This function is to list the members a pupil group contains. This function is only called by LMS.
        /// </summary>
        /// <param name="networkInfo">Provides API connection related details. Details of this structure are mentioned in the Norletra Documentation</param>
        /// <param name="GroupId">[string] ID of the pupil group</param>
        /// <returns>Returns a list of the members in the group</returns>
        public static List<PupilGroupMember> ListPupilGroupMembers(NetworkInfo networkInfo, string GroupId)
        {
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET",
                                                              "ListPupilGroupMembers/" + GroupId,true);

            return Helpers.RunWebRequest<List<PupilGroupMember>>(request);
        }
        /// <summary>
        /// This function is to list the groups a re-loggin kid belongs. This function is only called by LMS.
        /// </summary>
        /// <param name="networkInfo">Provides API connection related details. Details of this structure are mentioned in the Norletra Documentation</param>
        /// <param name="PupilId">[string] ID of the pupil</param>
        /// <returns>Returns a list of structures which contain details of the groups the re-logging kid belongs</returns>
        public static List<PupilGroup> ListPupilGroupsBelongedTo(NetworkInfo networkInfo, string PupilId)
        {
            //Sent GET request
            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(AcceptAllCertifications);

            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "ListPupilGroupsBelongedTo/"+PupilId);
            request.Method = "GET";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);

            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse response = (HttpWebResponse)request.GetResponse();
            using (var sr = new StreamReader(response.GetResponseStream()))
            {
                var stringResult = sr.ReadToEnd();
                return JsonConvert.DeserializeObject<List<PupilGroup>>(stringResult);
            }
        }
       
        /// <summary>
        /// This function is to delete a pupil from pupil group in the cloud. This function is only called by LMS.
        /// </summary>
        /// <param name="networkInfo">Provides API connection related details. Details of this structure are mentioned in the Norletra Documentation</param>
        /// <param name="PupilId">[string] Pupil ID of the pupil</param>
        /// <param name="GroupId">[string] ID of the pupil group</param>
        /// <returns>On success, resulting confirm message is given as part of the dictionary under key 'message'</returns>
        public static Dictionary<string, string> DeletePupilFromGroup(NetworkInfo networkInfo, string PupilId, string GroupId)
        {
            //Send DELETE request
            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(AcceptAllCertifications);
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "DeletePupilFromGroup/" + PupilId+"/"+GroupId);
            request.ContentType = "application/json";
            request.Method = "DELETE";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);

            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse response = (HttpWebResponse)request.GetResponse();
            using (var sr = new StreamReader(response.GetResponseStream()))
            {
                var stringResult = sr.ReadToEnd();
                return JsonConvert.DeserializeObject<Dictionary<string, string>>(stringResult);

            }
        }
        #endregion

        #region "Pupil group tracking"
        /// <summary>
        /// This function is to create a destination. This function is only called by LMS.
        /// Arguments: 1. networkInfo - Provides API connection related details. Details of this structure are mentioned in the Norletra Documentation
        ///            2. Dest        - Destination data
        /// ResultObject: Returns a dictionary containing the destination ID
        /// </summary>
        public static Dictionary<string, string> AddDestination(NetworkInfo networkInfo, Destination Dest)
        {
            //Send POST request
            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(AcceptAllCertifications);

            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "AddDestination");
            request.ContentType = "application/json";
            request.Method = "POST";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);

            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            using (var streamWriter = new StreamWriter(request.GetRequestStream()))
            {

                string json = JsonConvert.SerializeObject(Dest);

                streamWriter.Write(json);
                streamWriter.Flush();
                streamWriter.Close();

                HttpWebResponse response = (HttpWebResponse)request.GetResponse();
                using (var sr = new StreamReader(response.GetResponseStream()))
                {
                    var stringResult = sr.ReadToEnd();
                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(stringResult);
                }
            }
        }

        /// <summary>
        /// This function is to delete a destination in the cloud. This function is only called by LMS.
        /// </summary>
        /// <param name="networkInfo">Provides API connection related details. Details of this structure are mentioned in the Norletra Documentation</param>
        /// <param name="DestId">[string] ID of the destination</param>
        /// <returns>On success, resulting confirm message is given as part of the dictionary under key 'message'</returns>
        public static Dictionary<string, string> DeleteDestination(NetworkInfo networkInfo, string DestId)
        {
            //Send DELETE request
            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(AcceptAllCertifications);
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "DeleteDestination/" + DestId);
            request.ContentType = "application/json";
            request.Method = "DELETE";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);

            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse response = (HttpWebResponse)request.GetResponse();
            using (var sr = new StreamReader(response.GetResponseStream()))
            {
                var stringResult = sr.ReadToEnd();
                return JsonConvert.DeserializeObject<Dictionary<string,string>>(stringResult);

            }
        }
        /// <summary>
        /// This function is to show a list of destinations. This function is only called by LMS.
        /// </summary>
        /// <param name="networkInfo">Provides API connection related details. Details of this structure are mentioned in the Norletra Documentation</param>
        /// <param name="ShowDisabled">[bool] True to get disabled destinations as well. False otherwise</param>
        /// <returns>Returns a list of destinations</returns>
        public static List<Destination> ListDestinations(NetworkInfo networkInfo, bool ShowDisabled)
        {
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET",
                                                              "ListDestinations/" + ShowDisabled.ToString(), true);

            return Helpers.RunWebRequest<List<Destination>>(request);
        }
        /// <summary>
        /// This function is to show a list of activities. This function is only called by LMS.
        /// </summary>
        /// <param name="networkInfo">Provides API connection related details. Details of this structure are mentioned in the Norletra Documentation</param>
        /// <param name="FromDate">[DateTime] From date</param>
        /// <param name="ToDate">[DateTime] To date</param>
        /// <param name="ShowCompleted">[bool] True to get completed activities as well. False otherwise</param>
        /// <returns>Returns a list of activities</returns>
        public static List<GroupTrackingActivity> ListGroupTrackingActivity(NetworkInfo networkInfo,
            DateTime FromDate, DateTime ToDate, bool ShowCompleted)
        {
            var fromStr = WebUtility.HtmlEncode(FromDate.ToString("yyyy-MM-dd HH:mm:ss.fff", System.Globalization.CultureInfo.InvariantCulture));
            var toStr = WebUtility.HtmlEncode(ToDate.ToString("yyyy-MM-dd HH:mm:ss.fff", System.Globalization.CultureInfo.InvariantCulture));

            var uriParameters = string.Format("ListGroupTrackingActivity/{0}/{1}/{2}",
                                                fromStr, toStr, ShowCompleted);

            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET", uriParameters, true);

            return Helpers.RunWebRequest<List<GroupTrackingActivity>>(request);
        }

        /// <summary>
        /// This function is to get statuses of members of a group activity. This function is only called by LMS.
        /// </summary>
        /// <param name="networkInfo">Provides API connection related details. Details of this structure are mentioned in the Norletra Documentation</param>
        /// <param name="ActId">[string] Pupil group activity ID</param>
        /// <returns>Returns a dictionary containing statuis of members in the activity group</returns>
        public static Dictionary<string, DateTime> PupilGroupActivityStatusSummary(NetworkInfo networkInfo, string ActId)
        {
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET",
                                                  "PupilGroupActivityStatusSummary/" + ActId, true);
            return Helpers.RunWebRequest<Dictionary<string, DateTime>>(request);
        }
        /// <summary>
        /// This function is to get status summary of every group activities today. This function is only called by LMS.
        /// </summary>
        /// <param name="networkInfo">Provides API connection related details. Details of this structure are mentioned in the Norletra Documentation</param>
        /// <returns>Returns a list of structures which contain details the activity - which destination, to which group, completed to how many members etc</returns>
        public static List<TrackingSummary> TodaysGroupTrackingSummaryController(NetworkInfo networkInfo)
        {

            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "GET",
                                                  "TodaysGroupTrackingSummary", true);
            return Helpers.RunWebRequest<List<TrackingSummary>>(request);
        }
        /// <summary>
        /// This function is to create a new activity. This function is only called by LMS.
        /// </summary>
        /// <param name="networkInfo">Provides API connection related details. Details of this structure are mentioned in the Norletra Documentation</param>
        /// <param name="Activity">[GroupTrackingActivity] This structure contain details about activity to be uploaded to cloud</param>
        /// <returns>On success, returns created activity ID</returns>
        public static Dictionary<string, string> AddGroupTrackingActivity(NetworkInfo networkInfo, GroupTrackingActivity Activity)
        {
            HttpWebRequest request = Helpers.CreateWebRequest(networkInfo, "POST",
                                              "AddGroupTrackingActivity", true);
            request = Helpers.WriteToWebRequest(request, Activity);
            return Helpers.RunWebRequest<Dictionary<string, string>>(request);

        }
        /// <summary>
        /// This function is to check the status of the selected huge request. Huge request is divided into serveral pieces and uploaded to cloud with RequestID
        /// This function is only called by LMS.
        /// </summary>
        /// <param name="networkInfo">Provides API connection related details. Details of this structure are mentioned in the Norletra Documentation</param>
        /// <param name="RequestId">[string] The unique request ID</param>
        public static Dictionary<string, object> CheckRequest(NetworkInfo networkInfo, string RequestId)
        {
            //Sent GET request
            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(AcceptAllCertifications);
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "CheckRequest/" + RequestId);
            request.Method = "GET";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);

            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse response = (HttpWebResponse)request.GetResponse();
            using (var sr = new StreamReader(response.GetResponseStream()))
            {
                var stringResult = sr.ReadToEnd();
                return JsonConvert.DeserializeObject<Dictionary<string,object>>(stringResult);
            }
        }
        #endregion

        #region "Testing of connection"
        /// <summary>
        /// This function is to test the connection to MIS. This function is only called by LMS.
        /// </summary>
        /// <param name="networkInfo">Provides API connection related details. Details of this structure are mentioned in the Norletra Documentation</param>
        /// <returns>Returns a dictionary which contains error codes - '0' if no error occurs. '1' for authentication error. '-1' if other error occurs
        /// Message can be fetched from 'message' keyword</returns>
        public static Dictionary<string, string> MISTest(NetworkInfo networkInfo)
        {
            //Sent GET request
            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(AcceptAllCertifications);
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "MISTest");
            request.Method = "GET";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);

            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse response = (HttpWebResponse)request.GetResponse();
            using (var sr = new StreamReader(response.GetResponseStream()))
            {
                var stringResult = sr.ReadToEnd();
                return JsonConvert.DeserializeObject<Dictionary<string, string>>(stringResult);
            }
        }
        /// <summary>
        /// This function is to test the API connection. This function is only called by LMS.
        /// </summary>
        /// <param name="networkInfo">Provides API connection related details. Details of this structure are mentioned in the Norletra Documentation</param>
        /// <returns>Returns a dictionary containing error codes - '0' if no error occurs. '1' for authentication error. '-1' if other error occurs
        /// Message can be fetched from 'message' keyword</returns>
        public static Dictionary<string, string> TestAnywhere(NetworkInfo networkInfo)
        {
            //Sent GET request
            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(AcceptAllCertifications);
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "TestAnywhere");
            request.Method = "GET";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);

            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse response = (HttpWebResponse)request.GetResponse();
            using (var sr = new StreamReader(response.GetResponseStream()))
            {
                var stringResult = sr.ReadToEnd();
                return JsonConvert.DeserializeObject<Dictionary<string, string>>(stringResult);
            }
        }

        #endregion

        #region "User/Teacher/Recurring events"
        /// <summary>
        /// This function is to update the kids present in the database from the MIS. This function is only called by LMS.
        /// </summary>
        /// <param name="networkInfo">Provides API connection related details. Details of this structure are mentioned in the Norletra Documentation</param>
        /// <returns>Returns a dictionary containing error codes - '0' if no error occurs. '1' for authentication error. '-1' if other error occurs
        /// UpdatedCount can be fetched from 'UpdatedCount' keyword</returns>
        public static Dictionary<string, string> UpdatePupilsFromMIS(NetworkInfo networkInfo)
        {
            //Sent GET request
            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(AcceptAllCertifications);
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "UpdatePupilsFromMIS");
            request.Method = "GET";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);

            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse response = (HttpWebResponse)request.GetResponse();
            using (var sr = new StreamReader(response.GetResponseStream()))
            {
                var stringResult = sr.ReadToEnd();
                return JsonConvert.DeserializeObject<Dictionary<string, string>>(stringResult);
            }
        }
        /// <summary>
        /// This function is to update staff/teacher related details from MIS. This function is only called by LMS.
        /// </summary>
        /// <param name="networkInfo">Provides API connection related details. Details of this structure are mentioned in the Norletra Documentation</param>
        /// <returns>Returns a dictionary containing error codes - '0' if no error occurs. '1' for authentication error. '-1' if other error occurs
        /// UpdatedCount can be fetched from 'UpdatedCount' keyword</returns>
        public static Dictionary<string, string> UpdateStaffFromMIS(NetworkInfo networkInfo)
        {
            //Sent GET request
            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(AcceptAllCertifications);
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "UpdateStaffFromMIS");
            request.Method = "GET";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);

            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            HttpWebResponse response = (HttpWebResponse)request.GetResponse();
            using (var sr = new StreamReader(response.GetResponseStream()))
            {
                var stringResult = sr.ReadToEnd();
                return JsonConvert.DeserializeObject<Dictionary<string, string>>(stringResult);
            }
        }
        
        #endregion

        #region "External feed from LMS"
        /// <summary>
        /// This function is to add external marks onto a parent or kid's dashboard. This is useful to showcase summary.
        /// This function is only called by LMS.
        /// </summary>
        /// <param name="networkInfo">Provides API connection related details. Details of this structure are mentioned in the Norletra Documentation</param>
        /// <param name="Mark">[ExternalMark] This structure contain details of mark (a height and topic argument with the dashboard URL) to be pushed to the parent's or kid's dashboard in Norletra core</param>
        /// <returns>On success, resulting confirm message is given as part of the dictionary under key 'Recid'. The unique ID returned is used for further actions as needed
        /// </returns>
        public static Dictionary<string, string> AddExternalMark(NetworkInfo networkInfo, ExternalMark Mark)
        {
            //Send POST request
            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(AcceptAllCertifications);

            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "AddExternalMark");
            request.ContentType = "application/json";
            request.Method = "POST";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);

            request.Proxy = Helpers.ConfigureProxy(networkInfo);

            using (var streamWriter = new StreamWriter(request.GetRequestStream()))
            {

                string json = JsonConvert.SerializeObject(Mark);

                streamWriter.Write(json);
                streamWriter.Flush();
                streamWriter.Close();

                HttpWebResponse response = (HttpWebResponse)request.GetResponse();
                using (var sr = new StreamReader(response.GetResponseStream()))
                {
                    var stringResult = sr.ReadToEnd();
                    return JsonConvert.DeserializeObject<Dictionary<string,string>>(stringResult);
                }
            }
        }
        /// <summary>
        /// This function is to remove a external mark from the parent or kid's dashboard. This function is only called by LMS.
        /// </summary>
        /// <param name="networkInfo">Provides API connection related details. Details of this structure are mentioned in the Norletra Documentation</param>
        /// <param name="ID">[int] Unique ID returned upon adding external mark</param>
        /// <returns>On success, resulting confirm message is given as part of the dictionary under key 'message'</returns>
        public static Dictionary<string, string> DeleteExternalMark(NetworkInfo networkInfo, int ID)
        {
            //Send DELETE request
            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(AcceptAllCertifications);
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "DeleteExternalMark/" + ID.ToString());
            request.ContentType = "application/json";
            request.Method = "DELETE";
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);


            request.Proxy = Helpers.ConfigureProxy(networkInfo);
            HttpWebResponse response = (HttpWebResponse)request.GetResponse();
            using (var sr = new StreamReader(response.GetResponseStream()))
            {
                var stringResult = sr.ReadToEnd();
                return JsonConvert.DeserializeObject<Dictionary<string,string>>(stringResult);

            }
        }
        #endregion

    }
}
