/*
 * Client-side wrappers for a remote HTTP service that exchanges JSON for quick scans, trust scan
 * codes, signed-in personnel, face data, event groups, files, system errors, clubs, scheduled
 * reports, report history and favourite reports. Most methods build an HttpWebRequest inline. They
 * append an endpoint name and any path segments to networkInfo.baseUrl, add the Username,
 * Password, PartnerId and SecurityToken headers, and set the proxy from Helpers.ConfigureProxy.
 * They may write a JSON body, then block on GetResponse and turn the body into the return type
 * with Json.NET. Before building a request, each inline method assigns the process-wide
 * ServicePointManager.ServerCertificateValidationCallback, the only state shared between calls,
 * and it stays in force for later requests anywhere in the process. A few methods instead pass a
 * relative query to Helpers.CreateWebRequest and Helpers.RunWebRequest, and the inline methods
 * catch no exceptions, so failures reach the caller unchanged.
 */
using System;
using System.Net;
using System.IO;
using System.Security.Principal;
using System.Collections.Generic;
using Newtonsoft.Json;
using System.Linq;
using System.Security.Cryptography.X509Certificates;

namespace GallaLia
{
    public sealed partial class ClientFunctions

    {
        //QuickScans
        public static Dictionary<string, string> UpdateQS(NetworkInfo networkInfo, SelvoNia.Structures.QuickScan QS)
        {
            //Bypass Certificate validation
            ServicePointManager.ServerCertificateValidationCallback =
                new System.Net.Security.RemoteCertificateValidationCallback(AcceptAllCertifications);
            //Start a webrequest
            var wr = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "UpdateQS");
            //Content type is JSON
            wr.ContentType = "application/json";
            //POST request
            wr.Method = "POST";
            //Add the security headers
            wr.Headers.Add("Username", networkInfo.userName);
            // These credential headers go out in the same form on every inline request in this
            // class, so a change to the NetworkInfo fields affects all of them at once.
            wr.Headers.Add("Password", networkInfo.userPassword);
            wr.Headers.Add("PartnerId", networkInfo.partnerId);
            wr.Headers.Add("SecurityToken", networkInfo.securityToken);
            //Add the webproxy if required
            wr.Proxy = Helpers.ConfigureProxy(networkInfo);
            // GetRequestStream starts the request and sends the headers, so ContentType, Method,
            // headers and Proxy must all be set before this line; HttpWebRequest throws
            // InvalidOperationException if they are changed after the request has started.
            using (var streamWriter = new StreamWriter(wr.GetRequestStream()))
            {
                //Create the JSON data and write it to the request stream
                string data = JsonConvert.SerializeObject(QS);
                // SerializeObject uses Json.NET's default settings, so property names go out as
                // the QuickScan type declares them; a null QS serializes to the text "null", which
                // is still posted.
                streamWriter.Write(data);
                // Flush pushes the writer's buffered characters into the request stream before it
                // is closed, so the whole JSON text reaches the body.
                streamWriter.Flush();
                // Closing the writer also closes the request stream, which marks the body as
                // complete before GetResponse is called; the later Dispose from the using block on
                // an already-closed writer does nothing further.
                streamWriter.Close();
                // GetResponse blocks until the server replies; for a protocol error status such as
                // 404 or 500 it throws WebException, which propagates out of this method because
                // nothing here catches it.
                var httpResponse = (HttpWebResponse)wr.GetResponse();
                // Disposing this reader at the end of the block closes the response stream it
                // wraps.
                using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
                {
                    //Read the result from the response stream and return it
                    var result = streamReader.ReadToEnd();
                    // The reply must be a flat JSON object whose values convert to strings, for
                    // example {"Result":"OK"}; an empty body gives null, and an array or nested
                    // object makes Json.NET throw.
                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(result);
                }

            }

        }

        /// <summary>
        /// Sends DELETE to DeleteQuickScan/{MacAddress} with no body and returns the server's
        /// key/value reply. MacAddress is appended without escaping, so it must already be a valid
        /// single path segment.
        /// </summary>
        public static Dictionary<string, string> DeleteQuickScan(NetworkInfo networkInfo, string MacAddress)
        {
            //Bypass Certificate validation
            ServicePointManager.ServerCertificateValidationCallback =
                new System.Net.Security.RemoteCertificateValidationCallback(AcceptAllCertifications);
            //Start a webrequest
            var wr = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "DeleteQuickScan/" + MacAddress);
            //Content type is JSON
            wr.ContentType = "application/json";
            //DELETE request
            wr.Method = "DELETE";
            //Add the security headers
            wr.Headers.Add("Username", networkInfo.userName);
            // The password header is added as given, with no hashing or encoding applied in this
            // method.
            wr.Headers.Add("Password", networkInfo.userPassword);
            wr.Headers.Add("PartnerId", networkInfo.partnerId);
            wr.Headers.Add("SecurityToken", networkInfo.securityToken);
            //Add the webproxy if required
            wr.Proxy = Helpers.ConfigureProxy(networkInfo);
            // No request stream is opened in this method, so the DELETE is sent with an empty body
            // even though ContentType is set; GetResponse both sends it and waits for the reply.
            var httpResponse = (HttpWebResponse)wr.GetResponse();
            using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
            {
                var result = streamReader.ReadToEnd();
                // The reply is read as a string-to-string map in the same way as UpdateQS, so an
                // empty body returns null and a non-object body throws.
                return JsonConvert.DeserializeObject<Dictionary<string, string>>(result);
            }


        }


        /// <summary>
        /// Fetches all quick scans with a bodyless GET; unlike the POST and DELETE methods it sets
        /// no ContentType.
        /// </summary>
        public static List<SelvoNia.Structures.QuickScan> GetQuickScans(NetworkInfo networkInfo)
        {
            // The callback is reassigned on every call, replacing any callback that other code in
            // the process may have installed in the meantime.
            ServicePointManager.ServerCertificateValidationCallback =
                new System.Net.Security.RemoteCertificateValidationCallback(AcceptAllCertifications);

            var wr = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetQuickScans");
            wr.Method = "GET";
            wr.Headers.Add("Username", networkInfo.userName);
            wr.Headers.Add("Password", networkInfo.userPassword);
            wr.Headers.Add("PartnerId", networkInfo.partnerId);
            wr.Headers.Add("SecurityToken", networkInfo.securityToken);
            wr.Proxy = Helpers.ConfigureProxy(networkInfo);
            // For a GET, GetResponse sends the request and waits; no request stream is needed.
            var httpResponse = (HttpWebResponse)wr.GetResponse();
            using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
            {
                var result = streamReader.ReadToEnd();
                // A JSON array maps to the list; an empty body or the literal null gives a null
                // list rather than an empty one, so callers must check before iterating.
                return JsonConvert.DeserializeObject<List<SelvoNia.Structures.QuickScan>>(result);


            }
        }

        /// <summary>
        /// Same GET pattern as GetQuickScans, aimed at the GetTrustScanCodes endpoint and
        /// deserializing the reply into ScanInfo elements.
        /// </summary>
        public static List<SelvoNia.Structures.ScanInfo> GetTrustScanCodes(NetworkInfo networkInfo)
        {
            ServicePointManager.ServerCertificateValidationCallback =
                new System.Net.Security.RemoteCertificateValidationCallback(AcceptAllCertifications);

            var wr = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetTrustScanCodes");
            wr.Method = "GET";
            wr.Headers.Add("Username", networkInfo.userName);
            wr.Headers.Add("Password", networkInfo.userPassword);
            wr.Headers.Add("PartnerId", networkInfo.partnerId);
            wr.Headers.Add("SecurityToken", networkInfo.securityToken);
            wr.Proxy = Helpers.ConfigureProxy(networkInfo);
            var httpResponse = (HttpWebResponse)wr.GetResponse();
            using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
            {
                var result = streamReader.ReadToEnd();
                // Element fields are matched to ScanInfo members by Json.NET's default name
                // matching; JSON properties with no matching member are ignored.
                return JsonConvert.DeserializeObject<List<SelvoNia.Structures.ScanInfo>>(result);


            }
        }


        /// <summary>
        /// Same GET pattern again, returning DBSRecord entries from the GetSignedInPersonnel
        /// endpoint, with no parameters beyond the connection details.
        /// </summary>
        public static List<SelvoNia.Structures.DBSRecord> GetSignedInPersonnel(NetworkInfo networkInfo)
        {
            ServicePointManager.ServerCertificateValidationCallback =
                new System.Net.Security.RemoteCertificateValidationCallback(AcceptAllCertifications);
            var wr = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetSignedInPersonnel");
            wr.Method = "GET";
            wr.Headers.Add("Username", networkInfo.userName);
            wr.Headers.Add("Password", networkInfo.userPassword);
            wr.Headers.Add("PartnerId", networkInfo.partnerId);
            wr.Headers.Add("SecurityToken", networkInfo.securityToken);
            wr.Proxy = Helpers.ConfigureProxy(networkInfo);
            var httpResponse = (HttpWebResponse)wr.GetResponse();
            using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
            {
                var result = streamReader.ReadToEnd();
                // As with the other list calls, an empty body yields null rather than an empty
                // list.
                return JsonConvert.DeserializeObject<List<SelvoNia.Structures.DBSRecord>>(result);


            }
        }
        //Face Recognition
        public static List<SelvoNia.Structures.FaceData> GetFaceDataByDate(NetworkInfo networkInfo, DateTime DateNeeded)
        {
            //Pass in a string version of the date in the form yyyy-mm-dd
            var DateValue = System.Net.WebUtility.HtmlEncode(DateNeeded.Date.ToString("yyyy-MM-dd", System.Globalization.CultureInfo.InvariantCulture));
            // DateValue contains only digits and dashes, so HtmlEncode returns it unchanged.
            // Because .Date drops the time, 08:00 and 23:59 on the same day build the same URL.
            ServicePointManager.ServerCertificateValidationCallback =
                new System.Net.Security.RemoteCertificateValidationCallback(AcceptAllCertifications);

            // The formatted day becomes the last path segment, for example
            // ".../GetFaceDataByDate/" followed by a "yyyy-MM-dd" string built with the invariant
            // culture, so the URL does not depend on the machine's regional settings.
            var wr = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetFaceDataByDate/" + DateValue);
            wr.Method = "GET";
            wr.Headers.Add("Username", networkInfo.userName);
            wr.Headers.Add("Password", networkInfo.userPassword);
            wr.Headers.Add("PartnerId", networkInfo.partnerId);
            wr.Headers.Add("SecurityToken", networkInfo.securityToken);
            wr.Proxy = Helpers.ConfigureProxy(networkInfo);
            var httpResponse = (HttpWebResponse)wr.GetResponse();
            using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
            {
                var result = streamReader.ReadToEnd();
                // Returns null on an empty body, like the other list calls.
                return JsonConvert.DeserializeObject<List<SelvoNia.Structures.FaceData>>(result);


            }

        }
        //EVENT GROUPS directory   
        public static Dictionary<string, string> RemoveGroupMembersFromEvent(NetworkInfo networkInfo, int GroupID, string EventID)
        {
            //Bypass Certificate validation
            ServicePointManager.ServerCertificateValidationCallback =
                new System.Net.Security.RemoteCertificateValidationCallback(AcceptAllCertifications);
            //Start a webrequest
            var wr = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "RemoveGroupMembersFromEvent/" + GroupID + "/" + EventID );
            //Content type is JSON
            wr.ContentType = "application/json";
            //DELETE request
            wr.Method = "DELETE";
            //Add the security headers
            wr.Headers.Add("Username", networkInfo.userName);
            wr.Headers.Add("Password", networkInfo.userPassword);
            wr.Headers.Add("PartnerId", networkInfo.partnerId);
            wr.Headers.Add("SecurityToken", networkInfo.securityToken);
            //Add the webproxy if required
            wr.Proxy = Helpers.ConfigureProxy(networkInfo);
            // The URL has the form RemoveGroupMembersFromEvent/{GroupID}/{EventID}; GroupID 7 with
            // EventID "E12" gives ".../RemoveGroupMembersFromEvent/7/E12". The DELETE carries no
            // body, and EventID is appended unescaped.
            var httpResponse = (HttpWebResponse)wr.GetResponse();
            using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
                {
                    var result = streamReader.ReadToEnd();
                    // The reply is read as a flat string-to-string map, as in the other DELETE
                    // calls.
                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(result);
                }
                  

           
        }
       
       
        //Files  

        public static List<SelvoNia.Structures.FileInfo> GetFileByName(NetworkInfo networkInfo, string Filename, string UsedBy)
        {
            // Filename and UsedBy are inserted unescaped. For example, "a.pdf" and "Reports" give
            // the relative query "GetFileByName/a.pdf/Reports", so a Filename containing '/' would
            // add an extra path segment.
            string query = string.Format("GetFileByName/{0}/{1}", Filename, UsedBy);
            // Unlike the inline methods, this one sets no headers, proxy or certificate callback
            // itself; it hands the method, the relative query and networkInfo to
            // Helpers.CreateWebRequest and uses the request that comes back.
            HttpWebRequest wr = Helpers.CreateWebRequest(networkInfo, "GET", query, true);
            // The type argument tells Helpers.RunWebRequest which type to produce from the reply,
            // here a list of FileInfo entries.
            return Helpers.RunWebRequest<List<SelvoNia.Structures.FileInfo>>(wr);
        }
        //SYSTEM ERRORS
        //add a system error
        public static Dictionary<string, string> AddSystemError(NetworkInfo networkInfo, SelvoNia.Structures.SystemError errorObject)
        {
            //Bypass Certificate validation
            ServicePointManager.ServerCertificateValidationCallback =
               new System.Net.Security.RemoteCertificateValidationCallback(AcceptAllCertifications);
            //Start a webrequest
            var wr = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "AddSystemError");
            //Content type is JSON
            wr.ContentType = "application/json";
            //POST request
            wr.Method = "POST";
            //Add the security headers
            wr.Headers.Add("Username", networkInfo.userName);
            // AddSystemError follows the same POST sequence as UpdateQS, serializing the
            // SystemError object as the JSON body.
            wr.Headers.Add("Password", networkInfo.userPassword);
            wr.Headers.Add("PartnerId", networkInfo.partnerId);
            wr.Headers.Add("SecurityToken", networkInfo.securityToken);
            //Add the webproxy if required
            wr.Proxy = Helpers.ConfigureProxy(networkInfo);
            // The steps inside this block keep the required order: write, flush, close the request
            // stream, then read the response.
            using (var streamWriter = new StreamWriter(wr.GetRequestStream()))
            {
                //Create the JSON data and write it to the request stream
                string data = JsonConvert.SerializeObject(errorObject);
                streamWriter.Write(data);
                streamWriter.Flush();
                streamWriter.Close();
                // A WebException from an error status leaves this method through the using blocks,
                // which still dispose the writer.
                var httpResponse = (HttpWebResponse)wr.GetResponse();
                using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
                {
                    //Read the result from the response stream and return it
                    var result = streamReader.ReadToEnd();
                    // An empty body gives null, so callers reading keys from the result must allow
                    // for it.
                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(result);

                }
            }
        }

        //Get unactioned system errors
        
        public static List<SelvoNia.Structures.SystemError> GetUnactionedSystemErrors(NetworkInfo networkInfo, bool ShowImage, int MinError, int MaxError)
        {
            // string.Format writes a bool as "True" or "False". ShowImage true, MinError 1 and
            // MaxError 50 give "GetUnactionedSystemErrors/True/1/50", so the server receives the
            // capitalised words, not 1 or 0.
            string query = string.Format("GetUnactionedSystemErrors/{0}/{1}/{2}", ShowImage, MinError, MaxError);
            HttpWebRequest wr = Helpers.CreateWebRequest(networkInfo, "GET", query, true);
            // Deserialization into SystemError entries happens inside Helpers.RunWebRequest.
            return Helpers.RunWebRequest<List<SelvoNia.Structures.SystemError>>(wr);
        }  
        //Get error image
        public static string GetErrorImage(NetworkInfo networkInfo, int ErrorID)
        {
            // ErrorID is appended as a decimal number; ErrorID 42 gives "GetErrorImage/42".
            string query = "GetErrorImage/" + ErrorID;
            var wr = Helpers.CreateWebRequest(networkInfo, "GET", query, true);
            // RunWebRequest is asked for a string, so the result is whatever that helper produces
            // from the body for type string.
            return Helpers.RunWebRequest<string>(wr);
         
        }
        //Set Error to processed
        public static Dictionary<string, string> SetSystemErrorProcessed(NetworkInfo networkInfo, int Id)
        {
            // Id 15 gives "SetSystemErrorProcessed/15", sent as a PUT through the helpers.
            string query = "SetSystemErrorProcessed/" + Id;
            var wr = Helpers.CreateWebRequest(networkInfo, "PUT", query, true);
            // The key/value reply is returned to the caller as the helper produces it.
            return Helpers.RunWebRequest<Dictionary<string, string>>(wr);

        }

        //Set Purge System errors
        public static Dictionary<string, string> PurgeSystemErrorsBefore(NetworkInfo networkInfo, DateTime DateToPurgeBefore)
        {
            // Unlike GetFaceDataByDate, the time is kept to milliseconds. The format includes a
            // space and colons; HtmlEncode leaves both unchanged, and WebRequest.Create's Uri
            // parsing percent-encodes the space as %20. DateTime.Kind is not written, so the
            // server gets no time zone.
            var DateValue = System.Net.WebUtility.HtmlEncode(DateToPurgeBefore.ToString("yyyy-MM-dd HH:mm:ss.fff", System.Globalization.CultureInfo.InvariantCulture));
            ServicePointManager.ServerCertificateValidationCallback =
               new System.Net.Security.RemoteCertificateValidationCallback(AcceptAllCertifications);
            // The timestamp becomes the final path segment, appended directly after the endpoint
            // name.
            var wr = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "PurgeSystemErrorsBefore/" + DateValue);
            //Content type is JSON
            wr.ContentType = "application/json";
            //PUT request
            wr.Method = "PUT";
            //Add the security headers
            wr.Headers.Add("Username", networkInfo.userName);
            wr.Headers.Add("Password", networkInfo.userPassword);
            wr.Headers.Add("PartnerId", networkInfo.partnerId);
            wr.Headers.Add("SecurityToken", networkInfo.securityToken);
            //Add the webproxy if required
            wr.Proxy = Helpers.ConfigureProxy(networkInfo);
            // Opening the request stream and closing it with nothing written sends the PUT with an
            // empty body; all of the input travels in the URL.
            using (var streamWriter = new StreamWriter(wr.GetRequestStream()))
            {
               
                streamWriter.Close();
                // GetResponse comes after the stream is closed, as in the POST methods, and throws
                // WebException on an error status.
                var httpResponse = (HttpWebResponse)wr.GetResponse();
                using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
                {
                    //Read the result from the response stream and return it
                    var result = streamReader.ReadToEnd();
                    // The reply is read as a flat string-to-string map.
                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(result);

                }
            }
        }


        //CLOCK IN/OUT

        //Add a club
        public static Dictionary<string, string> addClub(NetworkInfo networkInfo, SelvoNia.Structures.Club Club)
        {
            //Bypass Certificate validation
            ServicePointManager.ServerCertificateValidationCallback =
               new System.Net.Security.RemoteCertificateValidationCallback(AcceptAllCertifications);
            //Start a webrequest
            var wr = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "addClub");
            //Content type is JSON
            wr.ContentType = "application/json";
            //POST request
            wr.Method = "POST";
            //Add the security headers
            wr.Headers.Add("Username", networkInfo.userName);
            // addClub posts the Club object as JSON using the same sequence as AddSystemError; the
            // endpoint name is case-sensitive only as far as the server treats it so.
            wr.Headers.Add("Password", networkInfo.userPassword);
            wr.Headers.Add("PartnerId", networkInfo.partnerId);
            wr.Headers.Add("SecurityToken", networkInfo.securityToken);
            //Add the webproxy if required
            wr.Proxy = Helpers.ConfigureProxy(networkInfo);
            // The body is written, flushed and closed before GetResponse, so the server receives
            // the complete serialized Club.
            using (var streamWriter = new StreamWriter(wr.GetRequestStream()))
            {
                //Create the JSON data and write it to the request stream
                string data = JsonConvert.SerializeObject(Club);
                streamWriter.Write(data);
                streamWriter.Flush();
                streamWriter.Close();
                var httpResponse = (HttpWebResponse)wr.GetResponse();
                using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
                {
                    //Read the result from the response stream and return it
                    var result = streamReader.ReadToEnd();
                    // An empty body gives null; a non-object body makes Json.NET throw.
                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(result);

                }
            }
        }

        //List clubs
        public static List<SelvoNia.Structures.Club> ListClubs(NetworkInfo networkInfo, DateTime StartDt, DateTime EndDt, bool ShowOnly)
        {
            // Both bounds use the millisecond timestamp format, with the invariant culture so the
            // digits and separators do not change with regional settings. The embedded spaces
            // survive HtmlEncode and are percent-encoded when the URL is parsed.
            var StartDate = System.Net.WebUtility.HtmlEncode(StartDt.ToString("yyyy-MM-dd HH:mm:ss.fff", System.Globalization.CultureInfo.InvariantCulture));
            var EndDate = System.Net.WebUtility.HtmlEncode(EndDt.ToString("yyyy-MM-dd HH:mm:ss.fff", System.Globalization.CultureInfo.InvariantCulture));
            // The query has the form "ListClubs/{start}/{end}/{ShowOnly}", and ShowOnly false
            // appears as "False".
            string query = string.Format("ListClubs/{0}/{1}/{2}", StartDate, EndDate, ShowOnly);
            HttpWebRequest wr = Helpers.CreateWebRequest(networkInfo, "GET", query, true);
            // The helper returns the clubs deserialized as a list; its handling of an empty body
            // is decided inside Helpers.RunWebRequest.
            return Helpers.RunWebRequest<List<SelvoNia.Structures.Club>>(wr);
        }

        //Delete a club
        public static Dictionary<string, string> DeleteClub(NetworkInfo networkInfo, string ClubId)
        {
            // DeleteClub sends a bodyless DELETE to DeleteClub/{ClubId}, with ClubId appended
            // unescaped.
            ServicePointManager.ServerCertificateValidationCallback =
               new System.Net.Security.RemoteCertificateValidationCallback(AcceptAllCertifications);
            //Start a webrequest
            var wr = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "DeleteClub/" + ClubId);
            //Content type is JSON
            wr.ContentType = "application/json";
            //DELETE request
            wr.Method = "DELETE";
            //Add the security headers
            wr.Headers.Add("Username", networkInfo.userName);
            wr.Headers.Add("Password", networkInfo.userPassword);
            wr.Headers.Add("PartnerId", networkInfo.partnerId);
            wr.Headers.Add("SecurityToken", networkInfo.securityToken);
            //Add the webproxy if required
            wr.Proxy = Helpers.ConfigureProxy(networkInfo);
            // GetResponse sends the DELETE and waits for the reply.
            var httpResponse = (HttpWebResponse)wr.GetResponse();
            using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
            {
                var result = streamReader.ReadToEnd();
                // The reply is read as a flat string-to-string map.
                return JsonConvert.DeserializeObject<Dictionary<string, string>>(result);
            }
        }
        //REPORTS
        //ADD scheduled report
        public static Dictionary<string, string> AddScheduledReport(NetworkInfo networkInfo, SelvoNia.Structures.ScheduledReport Report)
        {
            //Bypass Certificate validation
            ServicePointManager.ServerCertificateValidationCallback =
               new System.Net.Security.RemoteCertificateValidationCallback(AcceptAllCertifications);
            //Start a webrequest
            var wr = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "AddScheduledReport");
            //Content type is JSON
            wr.ContentType = "application/json";
            //POST request
            wr.Method = "POST";
            //Add the security headers
            wr.Headers.Add("Username", networkInfo.userName);
            wr.Headers.Add("Password", networkInfo.userPassword);
            wr.Headers.Add("PartnerId", networkInfo.partnerId);
            wr.Headers.Add("SecurityToken", networkInfo.securityToken);
            //Add the webproxy if required
            wr.Proxy = Helpers.ConfigureProxy(networkInfo);
            // The ScheduledReport is serialized into the body inside this block, then the request
            // stream is flushed and closed before the response is read.
            using (var streamWriter = new StreamWriter(wr.GetRequestStream()))
            {
                //Create the JSON data and write it to the request stream
                string data = JsonConvert.SerializeObject(Report);
                streamWriter.Write(data);
                streamWriter.Flush();
                streamWriter.Close();
                var httpResponse = (HttpWebResponse)wr.GetResponse();
                using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
                {
                    //Read the result from the response stream and return it
                    var result = streamReader.ReadToEnd();
                    // Returns the server's key/value reply, or null if the body is empty.
                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(result);
                }

            }

        }
        /// <summary>
        /// Lists scheduled reports with a bodyless GET; it takes no filter, so the server decides
        /// which reports are returned.
        /// </summary>
        public static List<SelvoNia.Structures.ScheduledReport> GetScheduledReports(NetworkInfo networkInfo)
        {
            ServicePointManager.ServerCertificateValidationCallback =
                new System.Net.Security.RemoteCertificateValidationCallback(AcceptAllCertifications);

            var wr = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetScheduledReports");
            wr.Method = "GET";
            wr.Headers.Add("Username", networkInfo.userName);
            wr.Headers.Add("Password", networkInfo.userPassword);
            wr.Headers.Add("PartnerId", networkInfo.partnerId);
            wr.Headers.Add("SecurityToken", networkInfo.securityToken);
            wr.Proxy = Helpers.ConfigureProxy(networkInfo);
            var httpResponse = (HttpWebResponse)wr.GetResponse();
            using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
            {
                var result = streamReader.ReadToEnd();
                // An empty body gives null rather than an empty list.
                return   JsonConvert.DeserializeObject<List<SelvoNia.Structures.ScheduledReport>>(result);


            }

           
            
        }
        //Delete scheduled reports
            public static Dictionary<string, string> DeleteScheduledReport(NetworkInfo networkInfo, int Id)
            {
            // DeleteScheduledReport writes the integer Id into the path, so Id 3 gives
            // ".../DeleteScheduledReport/3"; the DELETE has no body.
            ServicePointManager.ServerCertificateValidationCallback =
               new System.Net.Security.RemoteCertificateValidationCallback(AcceptAllCertifications);
            //Start a webrequest
            var wr = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "DeleteScheduledReport/" + Id);
            //Content type is JSON
            wr.ContentType = "application/json";
            //DELETE request
            wr.Method = "DELETE";
            //Add the security headers
            wr.Headers.Add("Username", networkInfo.userName);
            wr.Headers.Add("Password", networkInfo.userPassword);
            wr.Headers.Add("PartnerId", networkInfo.partnerId);
            wr.Headers.Add("SecurityToken", networkInfo.securityToken);
            //Add the webproxy if required
            wr.Proxy = Helpers.ConfigureProxy(networkInfo);
            var httpResponse = (HttpWebResponse)wr.GetResponse();
            using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
            {
                var result = streamReader.ReadToEnd();
                // The reply is read as a flat string-to-string map.
                return JsonConvert.DeserializeObject<Dictionary<string, string>>(result);
            }


        }



        //Report History

        //Add Report History Entry
            public static Dictionary<string, string> AddReportHistory(NetworkInfo networkInfo, SelvoNia.Structures.ReportHistory RptHist)
            {
                //Bypass Certificate validation
                ServicePointManager.ServerCertificateValidationCallback =
                   new System.Net.Security.RemoteCertificateValidationCallback(AcceptAllCertifications);
                //Start a webrequest
                var wr = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "AddReportHistory");
                //Content type is JSON
                wr.ContentType = "application/json";
                //POST request
                wr.Method = "POST";
                //Add the security headers
                wr.Headers.Add("Username", networkInfo.userName);
                // AddReportHistory repeats the POST-with-JSON-body sequence, serializing the
                // ReportHistory object.
                wr.Headers.Add("Password", networkInfo.userPassword);
                wr.Headers.Add("PartnerId", networkInfo.partnerId);
                wr.Headers.Add("SecurityToken", networkInfo.securityToken);
                //Add the webproxy if required
                wr.Proxy = Helpers.ConfigureProxy(networkInfo);
                // The write, flush and close inside this block must finish before GetResponse is
                // called.
                using (var streamWriter = new StreamWriter(wr.GetRequestStream()))
                {
                    //Create the JSON data and write it to the request stream
                    string data = JsonConvert.SerializeObject(RptHist);
                    streamWriter.Write(data);
                    streamWriter.Flush();
                    streamWriter.Close();
                    var httpResponse = (HttpWebResponse)wr.GetResponse();
                    using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
                    {
                        //Read the result from the response stream and return it
                        var result = streamReader.ReadToEnd();
                        // Returns the key/value reply, or null on an empty body.
                        return JsonConvert.DeserializeObject<Dictionary<string, string>>(result);

                    }

                }
            }

             //Get report history by report ID
            public static List<SelvoNia.Structures.ReportHistory> GetHistoryByReportId(NetworkInfo networkInfo, string ReportID)
            {
                // Looks up history entries by a string ReportID, which is appended to the path
                // unescaped.
                ServicePointManager.ServerCertificateValidationCallback =
                new System.Net.Security.RemoteCertificateValidationCallback(AcceptAllCertifications);

                var wr = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetHistoryByReportId/" + ReportID);
                wr.Method = "GET";
                wr.Headers.Add("Username", networkInfo.userName);
                wr.Headers.Add("Password", networkInfo.userPassword);
                wr.Headers.Add("PartnerId", networkInfo.partnerId);
                wr.Headers.Add("SecurityToken", networkInfo.securityToken);
                wr.Proxy = Helpers.ConfigureProxy(networkInfo);
                var httpResponse = (HttpWebResponse)wr.GetResponse();
                using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
                {
                    var result = streamReader.ReadToEnd();
                    // A JSON array maps to the list, and an empty body gives null.
                    return JsonConvert.DeserializeObject<List<SelvoNia.Structures.ReportHistory>>(result);


                }

            }
            //Get Report History by ScheduledID
            public static List<SelvoNia.Structures.ReportHistory> GetHistoryByScheduledID(NetworkInfo networkInfo, int ScheduledID)
            {
                // Looks up history entries by an integer ScheduledID; ScheduledID 9 gives
                // ".../GetHistoryByScheduledID/9".
                ServicePointManager.ServerCertificateValidationCallback =
                new System.Net.Security.RemoteCertificateValidationCallback(AcceptAllCertifications);

                var wr = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetHistoryByScheduledID/" + ScheduledID);
                wr.Method = "GET";
                wr.Headers.Add("Username", networkInfo.userName);
                wr.Headers.Add("Password", networkInfo.userPassword);
                wr.Headers.Add("PartnerId", networkInfo.partnerId);
                wr.Headers.Add("SecurityToken", networkInfo.securityToken);
                wr.Proxy = Helpers.ConfigureProxy(networkInfo);
                var httpResponse = (HttpWebResponse)wr.GetResponse();
                using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
                {
                    var result = streamReader.ReadToEnd();
                    // Same null-on-empty behaviour as the other list calls.
                    return JsonConvert.DeserializeObject<List<SelvoNia.Structures.ReportHistory>>(result);


                }


            }


        //Favourite report functions   

    
            //Add Favourite Report
            public static Dictionary<string, string> AddFavouriteReport(NetworkInfo networkInfo, string ReportID, string UserID)
            {
                //Bypass Certificate validation
                ServicePointManager.ServerCertificateValidationCallback =
                   new System.Net.Security.RemoteCertificateValidationCallback(AcceptAllCertifications);
                //Start a webrequest
                var wr = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "AddFavouriteReport/" + ReportID + "/" + UserID);
                //Content type is JSON
                wr.ContentType = "application/json";
                //POST request
                wr.Method = "POST";
                //Add the security headers
                wr.Headers.Add("Username", networkInfo.userName);
                // The path order is ReportID then UserID. AddFavouriteReport("r9", "u1") gives
                // "AddFavouriteReport/r9/u1", the reverse of DeleteFavouriteReport's order, so
                // arguments must not be swapped between the two calls.
                wr.Headers.Add("Password", networkInfo.userPassword);
                wr.Headers.Add("PartnerId", networkInfo.partnerId);
                wr.Headers.Add("SecurityToken", networkInfo.securityToken);
                //Add the webproxy if required
                wr.Proxy = Helpers.ConfigureProxy(networkInfo);
                using (var streamWriter = new StreamWriter(wr.GetRequestStream()))
                {
                    // As in PurgeSystemErrorsBefore, the request stream is closed without writing
                    // anything, so the POST has an empty body and both identifiers travel in the
                    // URL.
                    streamWriter.Close();
                    var httpResponse = (HttpWebResponse)wr.GetResponse();
                    using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
                    {
                        //Read the result from the response stream and return it
                        var result = streamReader.ReadToEnd();
                        // Returns the key/value reply, or null on an empty body.
                        return JsonConvert.DeserializeObject<Dictionary<string, string>>(result);

                    }
                }
            }

            //Delete Favourite Report
            public static Dictionary<string, string> DeleteFavouriteReport(NetworkInfo networkInfo, string UserID, string ReportID)
            {
                // The path order here is UserID then ReportID. DeleteFavouriteReport("u1", "r9")
                // gives "DeleteFavouriteReport/u1/r9", which names the same pair that
                // AddFavouriteReport("r9", "u1") created.
                ServicePointManager.ServerCertificateValidationCallback =
                   new System.Net.Security.RemoteCertificateValidationCallback(AcceptAllCertifications);
                //Start a webrequest
                var wr = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "DeleteFavouriteReport/" + UserID + "/" + ReportID);
                //Content type is JSON
                wr.ContentType = "application/json";
                //DELETE request
                wr.Method = "DELETE";
                //Add the security headers
                wr.Headers.Add("Username", networkInfo.userName);
                wr.Headers.Add("Password", networkInfo.userPassword);
                wr.Headers.Add("PartnerId", networkInfo.partnerId);
                wr.Headers.Add("SecurityToken", networkInfo.securityToken);
                //Add the webproxy if required
                wr.Proxy = Helpers.ConfigureProxy(networkInfo);
                var httpResponse = (HttpWebResponse)wr.GetResponse();
                using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
                {
                    var result = streamReader.ReadToEnd();
                    // The reply is read as a flat string-to-string map.
                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(result);
                }

            }


            //Get favourite report list
            public static List<string> ListFavouriteReports(NetworkInfo networkInfo, string UserID)
            {
                ServicePointManager.ServerCertificateValidationCallback =
                new System.Net.Security.RemoteCertificateValidationCallback(AcceptAllCertifications);

                // UserID is appended unescaped as the only path parameter.
                var wr = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "ListFavouriteReports/" + UserID);
                wr.Method = "GET";
                wr.Headers.Add("Username", networkInfo.userName);
                wr.Headers.Add("Password", networkInfo.userPassword);
                wr.Headers.Add("PartnerId", networkInfo.partnerId);
                wr.Headers.Add("SecurityToken", networkInfo.securityToken);
                wr.Proxy = Helpers.ConfigureProxy(networkInfo);
                var httpResponse = (HttpWebResponse)wr.GetResponse();
                using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
                {
                    var result = streamReader.ReadToEnd();
                    // The reply must be a JSON array of strings; an empty body gives null, and
                    // elements that are objects make Json.NET throw.
                    return JsonConvert.DeserializeObject<List<string>>(result);


                }

            }



    }
}
