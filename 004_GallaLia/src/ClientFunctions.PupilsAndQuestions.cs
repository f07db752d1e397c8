using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using Newtonsoft.Json;
using System.Net.Security;
using SelvoNia;
using static SelvoNia.Structures;

namespace GallaLia
{
    public sealed partial class ClientFunctions
    {

        /// <summary>
        /// Sends a licence string to ImportLicences and returns the response body as raw text.
        /// Unlike the other methods, it does not deserialize the response, so any JSON quoting or
        /// escaping the server sends comes back to the caller unchanged.
        /// </summary>
        public static string ImportLicences(NetworkInfo networkInfo, string LicString)
        {
            // ServicePointManager is process-wide, so assigning AcceptAllCertifications here
            // affects every later HTTPS request in the process, not just this one. The assignment
            // must come before GetRequestStream or GetResponse opens the connection.
            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(AcceptAllCertifications);
            // WebRequest.Create returns an HttpWebRequest for http and https URLs, which the cast
            // relies on. Any other scheme in baseUrl would make the cast throw.
            var httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "ImportLicences");
            httpWebRequest.ContentType = "application/json";
            httpWebRequest.Method = "POST";

            // The same four credential headers go on every hand-built request in this class, all
            // taken from networkInfo. They must all be set before GetRequestStream, because
            // headers cannot change once the request has started sending.
            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);

            // The proxy must also be chosen before the request stream or response is requested,
            // since either call opens the connection.
            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);


            // Opening the request stream commits the method, headers and proxy. Everything the
            // request needs has to be configured above this line.
            using (var streamWriter = new StreamWriter(httpWebRequest.GetRequestStream()))
            {
                // Serializing a plain string yields a JSON string literal, so the body is quoted
                // and escaped: abc is sent as "abc", and a string containing a quote gets a
                // backslash before it. A null LicString is sent as null.
                string json = JsonConvert.SerializeObject(LicString);
                streamWriter.Write(json);
                streamWriter.Flush();
                // Closing the writer also closes the request stream. The request body is complete
                // only after that, and GetResponse waits for it.
                streamWriter.Close();

                // GetResponse throws WebException when the server replies with an error status, so
                // callers see a failed call as an exception rather than a returned value.
                var httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();

                using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
                {
                    // The entire body is read into memory before returning. For a large response
                    // the whole payload is held as one string.
                    return streamReader.ReadToEnd();
                }
            }
        }

        /// <summary>
        /// Posts one PupilRecord as JSON to AddPupilRecord. The reply is read as a JSON object and
        /// returned as a string-to-string dictionary.
        /// </summary>
        public static Dictionary<string, string> AddPupilRecord(NetworkInfo networkInfo, PupilRecord pupil)
        {
            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(AcceptAllCertifications);
            var httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "AddPupilRecord");
            httpWebRequest.ContentType = "application/json";
            httpWebRequest.Method = "POST";

            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);

            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);


            using (var streamWriter = new StreamWriter(httpWebRequest.GetRequestStream()))
            {
                // A null pupil serializes to the literal null, so the server receives a body
                // rather than an empty request.
                string json = JsonConvert.SerializeObject(pupil);
                streamWriter.Write(json);
                streamWriter.Flush();
                streamWriter.Close();

                var httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();

                using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
                {
                    string JSONString = streamReader.ReadToEnd();
                    // The response must be a JSON object whose values can be read as strings. A
                    // body of null deserializes to a null dictionary instead of throwing.
                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(JSONString);
                }
            }
        }

        /// <summary>
        /// Fetches one pupil by appending PupilID as the last path segment, for example
        /// "GetPupil/123". Request setup and deserialization to PupilRecord go through Helpers.
        /// </summary>
        public static PupilRecord GetPupil(NetworkInfo networkInfo, string PupilID)
        {
            var httpWebRequest = Helpers.CreateWebRequest(networkInfo, "GET", "GetPupil/" + PupilID, true);
            return Helpers.RunWebRequest<PupilRecord>(httpWebRequest);
        }

        /// <summary>
        /// Asks for every pupil record in one call. The flag chooses whether disabled pupils are
        /// included.
        /// </summary>
        public static List<PupilRecord> GetPupilList(NetworkInfo networkInfo, bool IncludeDisabled)
        {
            // bool.ToString gives "True" or "False" with a capital letter, so the URL ends in
            // "GetPupilList/True" or "GetPupilList/False".
            var httpWebRequest = Helpers.CreateWebRequest(networkInfo, "GET", "GetPupilList/" + IncludeDisabled.ToString(), true);
            return Helpers.RunWebRequest<List<PupilRecord>>(httpWebRequest);

        }

        /// <summary>
        /// Posts an edited PupilRecord to ChangePupil, using the same write-then-read sequence as
        /// AddPupilRecord, and returns the server's reply as a dictionary.
        /// </summary>
        public static Dictionary<string, string> ChangePupil(NetworkInfo networkInfo, PupilRecord pupil)
        {

            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(AcceptAllCertifications);
            var httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "ChangePupil");
            httpWebRequest.ContentType = "application/json";
            httpWebRequest.Method = "POST";

            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);

            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            using (var streamWriter = new StreamWriter(httpWebRequest.GetRequestStream()))
            {
                string json = JsonConvert.SerializeObject(pupil);
                streamWriter.Write(json);
                streamWriter.Flush();
                streamWriter.Close();

                var httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();

                using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
                {
                    string JSONString = streamReader.ReadToEnd();
                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(JSONString);
                }
            }
        }

        /// <summary>
        /// Posts a list of pupil records to UpdatePupilsByAdmissionsNumber as one JSON array. The
        /// body is the same as for the PersonID and PupilID variants; only the endpoint name
        /// differs.
        /// </summary>
        public static Dictionary<string, string> UpdatePupilsByAdmissionsNumber(NetworkInfo networkInfo, List<PupilRecord> pupils)
        {
            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(AcceptAllCertifications);
            var httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "UpdatePupilsByAdmissionsNumber");
            httpWebRequest.ContentType = "application/json";
            httpWebRequest.Method = "POST";

            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);

            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            using (var streamWriter = new StreamWriter(httpWebRequest.GetRequestStream()))
            {
                // The whole list goes out as a single array, so an empty list is sent as [] and a
                // null list as null. There is no batching.
                string json = JsonConvert.SerializeObject(pupils);
                streamWriter.Write(json);
                streamWriter.Flush();
                streamWriter.Close();

                var httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();

                using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
                {
                    string JSONString = streamReader.ReadToEnd();
                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(JSONString);
                }
            }


        }

        /// <summary>
        /// Posts the same JSON array shape to UpdatePupilsByPersonID. Apart from the endpoint name,
        /// it matches UpdatePupilsByAdmissionsNumber line for line.
        /// </summary>
        public static Dictionary<string, string> UpdatePupilsByPersonID(NetworkInfo networkInfo, List<PupilRecord> pupils)
        {
            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(AcceptAllCertifications);
            var httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "UpdatePupilsByPersonID");
            httpWebRequest.ContentType = "application/json";
            httpWebRequest.Method = "POST";

            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);

            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            using (var streamWriter = new StreamWriter(httpWebRequest.GetRequestStream()))
            {
                string json = JsonConvert.SerializeObject(pupils);
                streamWriter.Write(json);
                streamWriter.Flush();
                streamWriter.Close();

                var httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();

                using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
                {
                    string JSONString = streamReader.ReadToEnd();
                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(JSONString);
                }
            }

        }

        /// <summary>
        /// Posts a pupil list to UpdatePupilsByPupilID, using the Helpers path instead of building
        /// the request by hand.
        /// </summary>
        public static Dictionary<string, string> UpdatePupilsByPupilID(NetworkInfo networkInfo, List<PupilRecord> pupils)
        {
            var httpWebRequest = Helpers.CreateWebRequest(networkInfo, "POST", "UpdatePupilsByPupilID", true);
            // The request returned by WriteToWebRequest replaces the local variable, and
            // RunWebRequest then runs that returned object.
            httpWebRequest = Helpers.WriteToWebRequest(httpWebRequest, pupils);
            return Helpers.RunWebRequest<Dictionary<string, string>>(httpWebRequest);
        }

        /// <summary>
        /// Sends a POST to DisablePupil with the pupil id in the path and no body, then returns the
        /// server's reply as a dictionary.
        /// </summary>
        public static Dictionary<string, string> DisablePupil(NetworkInfo networkInfo, string PupilID)
        {

            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(AcceptAllCertifications);
            // PupilID is appended as-is, with no encoding, to form the final path segment.
            var httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "DisablePupil/" + PupilID);
            httpWebRequest.ContentType = "application/json";
            httpWebRequest.Method = "POST";

            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);

            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            using (var streamWriter = new StreamWriter(httpWebRequest.GetRequestStream()))
            {
                // Closing the just-opened stream without writing anything sends a POST whose body
                // is zero bytes long. It must still finish before GetResponse.
                streamWriter.Close();
                var httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();

                using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
                {
                    string JSONString = streamReader.ReadToEnd();
                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(JSONString);
                }
            }
        }

        /// <summary>
        /// Fetches a pupil image by id and returns it as a string taken from a JSON string
        /// response.
        /// </summary>
        public static string GetPupilImage(NetworkInfo networkInfo, string Id)
        {
            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(AcceptAllCertifications);
            var httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetPupilImage/" + Id);
            // No ContentType is set because this GET sends no body. For the same reason no request
            // stream is opened, since GetRequestStream on a GET throws ProtocolViolationException.
            httpWebRequest.Method = "GET";

            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);

            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            // With no body to write, GetResponse is the call that actually connects and sends the
            // request.
            var httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();

            using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
            {
                string JSONString = streamReader.ReadToEnd();
                // The response must be a JSON string literal. Deserializing removes the
                // surrounding quotes and decodes escapes, and a body of null returns null.
                return JsonConvert.DeserializeObject<string>(JSONString);
            }

        }

        /// <summary>
        /// Fetches a string for the given EventId from GetPupilCovert. It uses the same GET and
        /// JSON-string decoding as GetPupilImage.
        /// </summary>
        public static string GetPupilCovert(NetworkInfo networkInfo, string EventId)
        {
            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(AcceptAllCertifications);
            var httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetPupilCovert/" + EventId);
            httpWebRequest.Method = "GET";

            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);

            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            var httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();

            using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
            {
                string JSONString = streamReader.ReadToEnd();
                // The event id reaches the server only through the URL path. The decoded string
                // result is returned to the caller unchanged.
                return JsonConvert.DeserializeObject<string>(JSONString);
            }


        }

        /// <summary>
        /// Same GET pattern as GetPupilCovert, against the GetDBSCovert endpoint, with EventId as
        /// the final path segment.
        /// </summary>
        public static string GetDBSCovert(NetworkInfo networkInfo, string EventId)
        {
            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(AcceptAllCertifications);
            var httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetDBSCovert/" + EventId);
            httpWebRequest.Method = "GET";

            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);

            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            var httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();

            using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
            {
                string JSONString = streamReader.ReadToEnd();
                return JsonConvert.DeserializeObject<string>(JSONString);
            }


        }

        /// <summary>
        /// Fetches a list of strings from GetUniqueChecks. The request carries no parameters beyond
        /// the credential headers.
        /// </summary>
        public static List<string> GetUniqueChecks(NetworkInfo networkInfo)
        {
            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(AcceptAllCertifications);
            var httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetUniqueChecks");
            httpWebRequest.Method = "GET";

            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);

            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            var httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();

            using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
            {
                string JSONString = streamReader.ReadToEnd();
                // The body must be a JSON array of strings, which becomes a List<string>. The
                // array [] gives an empty list, and null gives null.
                return JsonConvert.DeserializeObject<List<string>>(JSONString);
            }


        }

        /// <summary>
        /// Fetches a list of strings from GetUniqueCustomFields, using the same GET and array
        /// decoding as GetUniqueChecks.
        /// </summary>
        public static List<string> GetUniqueCustomFields(NetworkInfo networkInfo)
        {
            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(AcceptAllCertifications);
            var httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "GetUniqueCustomFields");
            httpWebRequest.Method = "GET";

            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);

            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            var httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();

            using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
            {
                string JSONString = streamReader.ReadToEnd();
                return JsonConvert.DeserializeObject<List<string>>(JSONString);
            }


        }

        /// <summary>
        /// Replaces a pupil's image. The pupil id goes in the URL path and the image string goes in
        /// the body.
        /// </summary>
        public static Dictionary<string, string> ReplacePupilImage(NetworkInfo networkInfo, string PupilID, string PupilImage)
        {

            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(AcceptAllCertifications);
            var httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "ReplacePupilImage/" + PupilID);
            httpWebRequest.ContentType = "application/json";
            httpWebRequest.Method = "POST";

            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);

            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            using (var streamWriter = new StreamWriter(httpWebRequest.GetRequestStream()))
            {
                // The image string is sent as a JSON string literal, so any quotes or backslashes
                // inside it are escaped in the body.
                string json = JsonConvert.SerializeObject(PupilImage);
                streamWriter.Write(json);
                streamWriter.Flush();
                streamWriter.Close();

                var httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();

                using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
                {
                    string JSONString = streamReader.ReadToEnd();
                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(JSONString);
                }
            }
        }

        /// <summary>
        /// Posts a single PupilEvent through the Helpers path, serialized as one JSON object.
        /// </summary>
        public static Dictionary<string, string> AddPupilEvent(NetworkInfo networkInfo, PupilEvent PupilEvent)
        {

            var httpWebRequest = Helpers.CreateWebRequest(networkInfo, "POST", "AddPupilEvent", true);
            httpWebRequest = Helpers.WriteToWebRequest(httpWebRequest, PupilEvent);
            return Helpers.RunWebRequest<Dictionary<string, string>>(httpWebRequest);
        }

        /// <summary>
        /// Posts a list of events in one request to AddPupilEvents. The list is sent as a JSON
        /// array, not one request per event.
        /// </summary>
        public static Dictionary<string, string> AddPupilEvents(NetworkInfo networkInfo, List<PupilEvent> PupilEvent)
        {

            var httpWebRequest = Helpers.CreateWebRequest(networkInfo, "POST", "AddPupilEvents", true);
            httpWebRequest = Helpers.WriteToWebRequest(httpWebRequest, PupilEvent);
            return Helpers.RunWebRequest<Dictionary<string, string>>(httpWebRequest);
        }

        /// <summary>
        /// Posts a list of events to UpdatePupilEvents by hand as one JSON array, and returns the
        /// server's reply as a dictionary.
        /// </summary>
        public static Dictionary<string, string> UpdatePupilEvents(NetworkInfo networkInfo, List<PupilEvent> PupilEvent)
        {
            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(AcceptAllCertifications);
            var httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "UpdatePupilEvents");
            httpWebRequest.ContentType = "application/json";
            httpWebRequest.Method = "POST";

            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);

            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            using (var streamWriter = new StreamWriter(httpWebRequest.GetRequestStream()))
            {
                string json = JsonConvert.SerializeObject(PupilEvent);
                streamWriter.Write(json);
                streamWriter.Flush();
                streamWriter.Close();

                var httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();

                using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
                {
                    string JSONString = streamReader.ReadToEnd();
                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(JSONString);
                }
            }
        }

        /// <summary>
        /// Sends a DELETE to DeletePupil with the pupil id in the path. The reply is decoded the
        /// same way as the other write calls.
        /// </summary>
        public static Dictionary<string, string> DeletePupil(NetworkInfo networkInfo, string PupilId)
        {
            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(AcceptAllCertifications);
            var httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "DeletePupil/" + PupilId);
            httpWebRequest.ContentType = "application/json";
            // Unlike GET, a DELETE can open a request stream, so the code below can open and close
            // one without writing anything.
            httpWebRequest.Method = "DELETE";

            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);

            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            using (var streamWriter = new StreamWriter(httpWebRequest.GetRequestStream()))
            {

                // Closing the request stream straight away means the DELETE carries a zero-length
                // body.
                streamWriter.Close();
                var httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();

                using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
                {
                    string JSONString = streamReader.ReadToEnd();
                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(JSONString);
                }
            }
        }

        /// <summary>
        /// Sends a DELETE to DeleteAllPupils. It takes no identifier, so the URL carries only the
        /// endpoint name and nothing limits the call to particular records.
        /// </summary>
        public static Dictionary<string, string> DeleteAllPupils(NetworkInfo networkInfo)
        {
            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(AcceptAllCertifications);
            var httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "DeleteAllPupils");
            httpWebRequest.ContentType = "application/json";
            httpWebRequest.Method = "DELETE";

            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);

            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            using (var streamWriter = new StreamWriter(httpWebRequest.GetRequestStream()))
            {

                // As in DeletePupil, the stream is closed empty so that the DELETE goes out with
                // no body before the response is read.
                streamWriter.Close();
                var httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();

                using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
                {
                    string JSONString = streamReader.ReadToEnd();
                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(JSONString);
                }
            }
        }

        /// <summary>
        /// Uses the POST method through Helpers but never calls WriteToWebRequest, so no body is
        /// written here. The pupil id travels only in the path.
        /// </summary>
        public static Dictionary<string, string> CheckPupilEventStatus(NetworkInfo networkInfo, string PupilId)
        {
            var httpWebRequest = Helpers.CreateWebRequest(networkInfo, "POST", "CheckPupilEventStatus/" + PupilId, true);
            return Helpers.RunWebRequest<Dictionary<string, string>>(httpWebRequest);
        }

        /// <summary>
        /// Posts a CustomQuestions object as JSON to AddCustomQuestion and returns the server's
        /// reply as a dictionary.
        /// </summary>
        public static Dictionary<string, string> AddCustomQuestion(NetworkInfo networkInfo, CustomQuestions Question)
        {
            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(AcceptAllCertifications);
            var httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "AddCustomQuestion");
            httpWebRequest.ContentType = "application/json";
            httpWebRequest.Method = "POST";

            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);

            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);


            using (var streamWriter = new StreamWriter(httpWebRequest.GetRequestStream()))
            {
                string json = JsonConvert.SerializeObject(Question);
                streamWriter.Write(json);
                streamWriter.Flush();
                streamWriter.Close();

                var httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();

                using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
                {
                    string JSONString = streamReader.ReadToEnd();
                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(JSONString);
                }
            }
        }

        /// <summary>
        /// Sends a DELETE for one custom question. The id is an int, so the path segment is its
        /// decimal text: 42 gives "DeleteCustomQuestion/42".
        /// </summary>
        public static Dictionary<string, string> DeleteCustomQuestion(NetworkInfo networkInfo, int QuestionId)
        {
            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(AcceptAllCertifications);
            var httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "DeleteCustomQuestion/" + QuestionId);
            httpWebRequest.ContentType = "application/json";
            httpWebRequest.Method = "DELETE";

            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);

            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            using (var streamWriter = new StreamWriter(httpWebRequest.GetRequestStream()))
            {
                // The request stream is closed empty, as in the other DELETE methods, before the
                // response is read.
                streamWriter.Close();
                var httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();

                using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
                {
                    string JSONString = streamReader.ReadToEnd();
                    return JsonConvert.DeserializeObject<Dictionary<string, string>>(JSONString);
                }
            }
        }

        /// <summary>
        /// Fetches one custom question by its int id and deserializes it to CustomQuestions through
        /// Helpers.
        /// </summary>
        public static CustomQuestions GetCustomQuestion(NetworkInfo networkInfo, int QuestionId)
        {
            var httpWebRequest = Helpers.CreateWebRequest(networkInfo, "GET", "GetCustomQuestion/" + QuestionId, true);
            return Helpers.RunWebRequest<CustomQuestions>(httpWebRequest);
        }

        /// <summary>
        /// Asks the server whether the question id is used in events. The answer is a bare JSON
        /// true or false body.
        /// </summary>
        public static bool IsCustomQuestionUsedInEvents(NetworkInfo networkInfo, int QuestionId)
        {
            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(AcceptAllCertifications);
            var httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "IsCustomQuestionUsedInEvents/" + QuestionId);
            httpWebRequest.Method = "GET";

            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);

            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            var httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();

            using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
            {
                string JSONString = streamReader.ReadToEnd();
                // Deserializing to bool expects the body to be exactly true or false. Any other
                // JSON makes JsonConvert throw instead of returning a value.
                return JsonConvert.DeserializeObject<bool>(JSONString);
            }
        }

        /// <summary>
        /// Same GET-and-bool pattern as IsCustomQuestionUsedInEvents, against the
        /// HasQuestionBeenUsed endpoint.
        /// </summary>
        public static bool HasQuestionBeenUsed(NetworkInfo networkInfo, int QuestionId)
        {
            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(AcceptAllCertifications);
            var httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "HasQuestionBeenUsed/" + QuestionId);
            httpWebRequest.Method = "GET";

            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);

            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            var httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();

            using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
            {
                string JSONString = streamReader.ReadToEnd();
                return JsonConvert.DeserializeObject<bool>(JSONString);
            }
        }

        /// <summary>
        /// Fetches a server-side timestamp from LastPupilTableUpdate and deserializes it to
        /// DateTime through Helpers.
        /// </summary>
        public static DateTime LastPupilTableUpdate(NetworkInfo networkInfo)
        {
            var httpWebRequest = Helpers.CreateWebRequest(networkInfo, "GET", "LastPupilTableUpdate", true);
            return Helpers.RunWebRequest<DateTime>(httpWebRequest);
        }

        /// <summary>
        /// Fetches the server's current date and time, so callers can compare it with the
        /// table-update timestamps using the server's clock rather than the local one.
        /// </summary>
        public static DateTime CurrentDateTime(NetworkInfo networkInfo)
        {
            var httpWebRequest = Helpers.CreateWebRequest(networkInfo, "GET", "CurrentDateTime", true);
            return Helpers.RunWebRequest<DateTime>(httpWebRequest);
        
        }

        /// <summary>
        /// Fetches the LastDBSTableUpdate timestamp. It builds the request by hand instead of
        /// through Helpers, but the endpoint pattern is the same as LastPupilTableUpdate.
        /// </summary>
        public static DateTime LastDBSTableUpdate(NetworkInfo networkInfo)
        {
            ServicePointManager.ServerCertificateValidationCallback = new RemoteCertificateValidationCallback(AcceptAllCertifications);
            var httpWebRequest = (HttpWebRequest)WebRequest.Create(networkInfo.baseUrl + "LastDBSTableUpdate");
            httpWebRequest.Method = "GET";

            httpWebRequest.Headers.Add("Username", networkInfo.userName);
            httpWebRequest.Headers.Add("Password", networkInfo.userPassword);
            httpWebRequest.Headers.Add("PartnerId", networkInfo.partnerId);
            httpWebRequest.Headers.Add("SecurityToken", networkInfo.securityToken);

            httpWebRequest.Proxy = Helpers.ConfigureProxy(networkInfo);

            var httpResponse = (HttpWebResponse)httpWebRequest.GetResponse();

            using (var streamReader = new StreamReader(httpResponse.GetResponseStream()))
            {
                string JSONString = streamReader.ReadToEnd();
                // Json.NET reads a quoted ISO 8601 date string into DateTime. Whether the result's
                // Kind is Utc, Local or Unspecified depends on whether the text ends in Z, has an
                // offset, or has neither.
                return JsonConvert.DeserializeObject<DateTime>(JSONString);
            }
        }

    }
}
