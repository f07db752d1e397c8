using SelvoNia;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using Newtonsoft.Json.Serialization;
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Http;
using System.Security.Cryptography.X509Certificates;
using System.Threading.Tasks;

namespace GallaLia
{
    /// <summary>
    /// Provides various methods and properties for handling HTTP requests,
    /// configuring proxies, and managing SSL certificates for secure communication.
    /// </summary>
    public sealed class Helpers
    {
        static private readonly HashSet<string> remoteHosts = new HashSet<string>
        {
            "api-hub.example",
            "203.0.113.10"
        };

        const string _appJson = "application/json";

        #region request preparation

        /// <summary>
        /// Configures a WebProxy using the provided network information.
        /// </summary>
        /// <param name="networkInfo">The network information containing proxy settings.</param>
        /// <returns>A configured WebProxy instance, or null if no proxy address is specified.</returns>
        public static WebProxy ConfigureProxy(NetworkInfo networkInfo)
        {
            if (networkInfo.proxyInfo != null && networkInfo.proxyInfo.address != null)
            {
                var proxy = new WebProxy(networkInfo.proxyInfo.address, networkInfo.proxyInfo.portNumber);

                if (networkInfo.proxyInfo.userName != null)
                {
                    proxy.Credentials = new NetworkCredential(networkInfo.proxyInfo.userName, networkInfo.proxyInfo.userPassword);
                    proxy.UseDefaultCredentials = false;
                }

                return proxy;
            }

            return null;
        }

        /// <summary>
        /// Creates a new HTTP web request using the specified network information
        /// and URL path. This method initializes the request with the appropriate
        /// HTTP method and necessary headers, such as content type. By default,
        /// it sets no certificate check of its own for HTTPS communication.
        /// Use the overload that takes acceptAllCerts to set one
        /// when required.
        /// </summary>
        /// <param name="networkInfo">The network information containing the base URL and request configuration details.</param>
        /// <param name="method">The HTTP method to use for the request, such as "GET" or "POST".</param>
        /// <param name="urlPath">The relative path for the request, which will be appended to the base URL of the network information.</param>
        /// <returns>A configured <see cref="HttpWebRequest"/> instance ready to be used for communication. </returns>
        internal static HttpWebRequest CreateWebRequest(NetworkInfo networkInfo, string method, string urlPath)
        {
            return CreateWebRequest(networkInfo, method, urlPath, acceptAllCerts: false);
        }

        /// <summary>
        /// Creates a new HTTP web request using the specified network information, HTTP method,
        /// and URL path. The request is configured with the necessary headers, including
        /// HTTP method, content type, and optional proxy settings. If the specified host is
        /// not locally registered in the application's logic, it sets a certificate check of its own
        /// if the <paramref name="acceptAllCerts"/> parameter is set to true. That check accepts
        /// only a server certificate that validates.
        /// </summary>
        /// <param name="networkInfo">The network information containing the base URL and request configuration details.</param>
        /// <param name="method">The HTTP method to use for the request, such as "GET" or "POST".</param>
        /// <param name="urlPath">The relative path for the request, which will be appended to the base URL of the network information.</param>
        /// <param name="acceptAllCerts">Indicates whether the request sets its own certificate check,
        /// which accepts only certificates that validate.</param>
        /// <returns>A configured <see cref="HttpWebRequest"/> instance ready to be used for communication.</returns>
        internal static HttpWebRequest CreateWebRequest(NetworkInfo networkInfo, string method, string urlPath, bool acceptAllCerts)
        {
            var request = WebRequest.CreateHttp(networkInfo.baseUrl + urlPath);

            request.Method = method;
            request.ContentType = _appJson;
            request.Headers.Add("Username", networkInfo.userName);
            request.Headers.Add("Password", networkInfo.userPassword);
            request.Headers.Add("PartnerId", networkInfo.partnerId);
            request.Headers.Add("SecurityToken", networkInfo.securityToken);
            request.Proxy = ConfigureProxy(networkInfo);
            request.ContentLength = 0;

            if (acceptAllCerts)
            {
                if (Uri.TryCreate(networkInfo.baseUrl, UriKind.RelativeOrAbsolute, out var uri) && !remoteHosts.Contains(uri.Host))
                {
                    request.ServerCertificateValidationCallback += (sender, certificate, chain, sslPolicyErrors) => sslPolicyErrors == System.Net.Security.SslPolicyErrors.None;
                }
            }

            return request;
        }

        /// <summary>
        /// Creates a new HTTP web request without authentication using the specified network information,
        /// HTTP method, and URL path. The request is configured with headers, including the HTTP method
        /// and content type, along with optional proxy settings.
        /// By default, it sets no certificate check of its own. Use the overload that takes
        /// acceptAllCerts if required.
        /// </summary>
        /// <param name="networkInfo">The network information containing the base URL and settings for the request.</param>
        /// <param name="method">The HTTP method to use for the request, such as "GET" or "POST".</param>
        /// <param name="urlPath">The relative path for the request, which will be appended to the base URL specified in the network information.</param>
        /// <returns>A configured <see cref="HttpWebRequest"/> instance ready to be used for making the request.</returns>
        internal static HttpWebRequest CreateWebRequestNoAuth(NetworkInfo networkInfo, string method, string urlPath)
        {
            return CreateWebRequestNoAuth(networkInfo, method, urlPath, acceptAllCerts: false);
        }

        /// <summary>
        /// Creates a new HTTP web request without authentication using the specified network information, method, URL path,
        /// and an option to set its own certificate check. The request is configured with the specified HTTP method,
        /// optional proxy settings, and content type.
        /// </summary>
        /// <param name="networkInfo">The network information containing the base URL and settings for the request.</param>
        /// <param name="method">The HTTP method to use for the request, such as "GET" or "POST".</param>
        /// <param name="urlPath">The relative path for the request, which will be appended to the base URL specified in the network information.</param>
        /// <param name="acceptAllCerts">Indicates whether the request sets its own certificate check, which accepts only certificates that validate.</param>
        /// <returns>A configured <see cref="HttpWebRequest"/> instance ready to be used for making the request.</returns>
        internal static HttpWebRequest CreateWebRequestNoAuth(NetworkInfo networkInfo, string method, string urlPath, bool acceptAllCerts)
        {
            var request = WebRequest.CreateHttp(networkInfo.baseUrl + urlPath);

            request.Method = method;
            request.ContentType = _appJson;
            request.Proxy = ConfigureProxy(networkInfo);

            if (acceptAllCerts)
            {
                if (Uri.TryCreate(networkInfo.baseUrl, UriKind.RelativeOrAbsolute, out var uri) && !remoteHosts.Contains(uri.Host))
                {
                    request.ServerCertificateValidationCallback += (sender, certificate, chain, sslPolicyErrors) => sslPolicyErrors == System.Net.Security.SslPolicyErrors.None;
                }
            }

            return request;
        }
        /// <summary>
        /// Creates an HTTP web request without authentication using the specified base URL, HTTP method, and URL path.
        /// </summary>
        /// <param name="baseUrl">The base URL for the request, which serves as the root location for the operation.</param>
        /// <param name="method">The HTTP method, such as "GET" or "POST", to use for the request.</param>
        /// <param name="urlPath">The specific path of the URL to append to the base URL, identifying the requested resource.</param>
        /// <returns>A configured <see cref="HttpWebRequest"/> instance ready to be used for making the request.</returns>
        internal static HttpWebRequest CreateWebRequestNoAuth(string baseUrl, string method, string urlPath)
        {
            return CreateWebRequestNoAuth(baseUrl, method, urlPath, acceptAllCerts: false);
        }

        /// <summary>
        /// Creates an HTTP web request with no authentication using the specified base URL, HTTP method,
        /// URL path, and an option to set its own certificate check.
        /// </summary>
        /// <param name="baseUrl">The base URL of the endpoint where the request will be directed.</param>
        /// <param name="method">The HTTP method to use for the request, such as "GET" or "POST".</param>
        /// <param name="urlPath">The relative path for the request, which will be appended to the base URL.</param>
        /// <param name="acceptAllCerts">Specifies whether the request sets its own certificate check, which accepts only certificates that validate.</param>
        /// <returns>An instance of <see cref="HttpWebRequest"/> configured according to the specified parameters.</returns>
        internal static HttpWebRequest CreateWebRequestNoAuth(string baseUrl, string method, string urlPath, bool acceptAllCerts)
        {
            var request = WebRequest.CreateHttp(baseUrl + urlPath);

            request.Method = method;
            request.ContentType = _appJson;

            if (acceptAllCerts)
            {
                if (Uri.TryCreate(baseUrl, UriKind.RelativeOrAbsolute, out var uri) && !remoteHosts.Contains(uri.Host))
                {
                    request.ServerCertificateValidationCallback += (sender, certificate, chain, sslPolicyErrors) => sslPolicyErrors == System.Net.Security.SslPolicyErrors.None;
                }
            }

            return request;
        }

        #endregion

        #region synchronous

        /// <summary>
        /// Sends the specified HTTP web request synchronously and provides the status code of the response.
        /// </summary>
        /// <param name="httpWebRequest">The HTTP web request to be sent.</param>
        /// <returns>The HTTP status code of the response.</returns>
        internal static HttpStatusCode RunWebRequest(HttpWebRequest httpWebRequest)
        {
            using (var response = (HttpWebResponse)httpWebRequest.GetResponse())
            {
                return response.StatusCode;
            }
        }

        /// <summary>
        /// Executes a synchronous HTTP web request and returns the response body as a JSON-deserialized object.
        /// </summary>
        /// <typeparam name="T">The type to which the response content will be deserialized.</typeparam>
        /// <param name="httpWebRequest">The HTTP web request to send.</param>
        /// <returns>The deserialized object of type T representing the response content.</returns>
        internal static T RunWebRequest<T>(HttpWebRequest httpWebRequest)
        {
            using (var response = httpWebRequest.GetResponse())
            {
                using (var streamReader = new StreamReader(response.GetResponseStream()))
                {
                    var result = streamReader.ReadToEnd();
                    return JsonConvert.DeserializeObject<T>(result);
                }
            }
        }


        /// <summary>
        /// Sends an HTTP web request to the server and retrieves the response as a string.
        /// </summary>
        /// <param name="httpWebRequest">The HTTP request to be executed, containing the necessary configurations.</param>
        /// <returns>The response from the server as a string.</returns>
        internal static string WebRequestResult(HttpWebRequest httpWebRequest)
        {
            using (var response = httpWebRequest.GetResponse())
            {
                using (var streamReader = new StreamReader(response.GetResponseStream()))
                {
                    return streamReader.ReadToEnd();
                }
            }
        }

        /// <summary>
        /// Serializes the specified object to JSON format and writes it to the provided HTTP web request.
        /// </summary>
        /// <param name="httpWebRequest">The HTTP web request.</param>
        /// <param name="value">The object to be serialized and written to the request stream.</param>
        /// <returns>Returns the HTTP web request after writing the serialized object.</returns>
        internal static HttpWebRequest WriteToWebRequest(HttpWebRequest httpWebRequest, object value)
        {
            var encoder = new System.Text.UTF8Encoding();
            var data = encoder.GetBytes(JsonConvert.SerializeObject(value));

            httpWebRequest.ContentLength = data.Length;
            httpWebRequest.Accept = _appJson;

            using (var stream = httpWebRequest.GetRequestStream())
            {
                stream.Write(data, 0, data.Length);
                stream.Flush();
                stream.Close();

                return httpWebRequest;
            }
        }

        /// <summary>
        /// Sends an HTTP web request, retrieves the response, and deserializes the response content into the specified type.
        /// </summary>
        /// <typeparam name="T">The type into which the response content will be deserialized.</typeparam>
        /// <param name="httpWebRequest">The HTTP web request to be executed.</param>
        /// <returns>Returns an instance of type <typeparamref name="T"/> containing the deserialized response data.</returns>
        /// <exception cref="DatastoreAuthException">
        /// Thrown when the server responds with HTTP 401 Unauthorized status.
        /// The exception message is fixed to "Unauthorized".
        /// </exception>
        /// <exception cref="DatastoreInternalException">
        /// Thrown when the server indicates an internal error with an HTTP 500 Internal Server Error status.
        /// The exception contains the "Message" value parsed from the server's JSON response.
        /// </exception>
        /// <exception cref="Exception">
        /// Thrown for any other exceptions encountered during execution, which are propagated unaltered.
        /// </exception>
        internal static T GetResult<T>(HttpWebRequest httpWebRequest)
        {
            try
            {
                using (var httpWebResponse = (HttpWebResponse)httpWebRequest.GetResponse())
                {
                    return GetResultStream<T>(httpWebResponse);
                }
            }
            catch (WebException ex)
            {
                HttpWebResponse response = (HttpWebResponse)ex.Response;
                if (response != null && response.StatusCode == HttpStatusCode.Unauthorized)
                {
                    response.Close();
                    throw new DatastoreAuthException("Unauthorized", ex);
                }

                if (response != null && response.StatusCode == HttpStatusCode.InternalServerError)
                {
                    var message = GetResultStreamJTokenValue<string>(response, "Message");
                    throw new DatastoreInternalException(message, ex);
                }

                throw;
            }
            catch (Exception)
            {
                throw;
            }
        }


        #endregion

        #region asynchronous

        /// <summary>
        /// Sends an asynchronous HTTP request and retrieves the status code from the response.
        /// </summary>
        /// <param name="httpWebRequest">The HTTP web request to be sent.</param>
        /// <returns>The HTTP status code of the response as a <see cref="Task{HttpStatusCode}"/>.</returns>
        internal static async Task<HttpStatusCode> RunWebRequestAsync(HttpWebRequest httpWebRequest)
        {
            using (var httpWebResponse = (HttpWebResponse)await httpWebRequest.GetResponseAsync())
            {
                return httpWebResponse.StatusCode;
            }
        }

        /// <summary>
        /// Executes an HTTP web request and deserializes the response into the specified type.
        /// </summary>
        /// <typeparam name="T">The type into which the response should be deserialized.</typeparam>
        /// <param name="httpWebRequest">The HTTP web request to execute.</param>
        /// <returns>A task that represents the asynchronous operation, containing the deserialized response.</returns>
        internal static async Task<T> RunWebRequestAsync<T>(HttpWebRequest httpWebRequest)
        {
            using (var response = await httpWebRequest.GetResponseAsync())
            {
                using (var streamReader = new StreamReader(response.GetResponseStream()))
                {
                    var result = await streamReader.ReadToEndAsync();
                    return JsonConvert.DeserializeObject<T>(result);
                }
            }
        }

        /// <summary>
        /// Executes an asynchronous HTTP web request and retrieves the response as a string.
        /// </summary>
        /// <param name="httpWebRequest">The HTTP web request to send asynchronously.</param>
        /// <returns>A task representing the asynchronous operation. The task result contains the response content as a string.</returns>
        internal static async Task<string> WebRequestResultAsync(HttpWebRequest httpWebRequest)
        {
            using (var response = await httpWebRequest.GetResponseAsync())
            {
                using (var streamReader = new StreamReader(response.GetResponseStream()))
                {
                    return await streamReader.ReadToEndAsync();
                }
            }
        }

        /// <summary>
        /// Serializes the provided object to JSON and writes it to the request stream of the specified <see cref="HttpWebRequest"/>.
        /// </summary>
        /// <param name="httpWebRequest">The <see cref="HttpWebRequest"/> instance to which the object will be written.</param>
        /// <param name="value">The object to serialize to JSON and write to the request stream.</param>
        /// <returns>A task that represents the asynchronous operation, with the updated <see cref="HttpWebRequest"/> instance.</returns>
        internal static async Task<HttpWebRequest> WriteToWebRequestAsync(HttpWebRequest httpWebRequest, object value)
        {
            var encoder = new System.Text.UTF8Encoding();
            var data = encoder.GetBytes(JsonConvert.SerializeObject(value));

            httpWebRequest.ContentLength = data.Length;
            httpWebRequest.Accept = _appJson;

            using (var stream = await httpWebRequest.GetRequestStreamAsync())
            {
                await stream.WriteAsync(data, 0, data.Length);
                await stream.FlushAsync();
                stream.Close();

                return httpWebRequest;
            }
        }

        /// <summary>
        /// Sends an asynchronous web request and returns the result as an object of the specified type.
        /// </summary>
        /// <typeparam name="T">The type of the object to return after the web request is completed.</typeparam>
        /// <param name="httpWebRequest">The HTTP web request to be sent.</param>
        /// <returns>A task representing the asynchronous operation. The task result contains the deserialized response of the specified type.</returns>
        internal static async Task<T> GetResultAsync<T>(HttpWebRequest httpWebRequest)
        {
            try
            {
                using (var response = (HttpWebResponse)await httpWebRequest.GetResponseAsync())
                {
                    return await GetResultStreamAsync<T>(response);
                }
            }
            catch (WebException ex)
            {
                HttpWebResponse response = (HttpWebResponse)ex.Response;
                if (response != null && response.StatusCode == HttpStatusCode.Unauthorized)
                {
                    response.Close();
                    throw new DatastoreAuthException("Unauthorized", ex);
                }

                if (response != null && response.StatusCode == HttpStatusCode.InternalServerError)
                {
                    var message = await GetResultStreamJTokenValueAsync<string>(response, "Message");
                    throw new DatastoreInternalException(message, ex);
                }

                throw;
            }
            catch (Exception)
            {
                throw;
            }
        }

        #endregion

        #region common processing methods

        /// <summary>
        /// Reads the response stream from an HTTP response, deserializes the content into the specified type, and returns the result.
        /// </summary>
        /// <typeparam name="T">The type to which the response content should be deserialized.</typeparam>
        /// <param name="httpWebResponse">The HTTP response containing the stream to process.</param>
        /// <returns>The deserialized result of the specified type from the response content.</returns>
        private static T GetResultStream<T>(HttpWebResponse httpWebResponse)
        {
            using (var streamReader = new StreamReader(httpWebResponse.GetResponseStream()))
            {
                var result = streamReader.ReadToEnd();
                return JsonConvert.DeserializeObject<T>(result);
            }
        }
        /// <summary>
        /// Processes the response stream of an HTTP web response asynchronously, deserializing the content into the specified type.
        /// </summary>
        /// <typeparam name="T">The type to which the response content is deserialized.</typeparam>
        /// <param name="httpWebResponse">The HTTP web response to process.</param>
        /// <returns>A task representing the asynchronous operation, containing the deserialized object of type <typeparamref name="T"/>.</returns>
        private static async Task<T> GetResultStreamAsync<T>(HttpWebResponse httpWebResponse)
        {
            using (var streamReader = new StreamReader(httpWebResponse.GetResponseStream()))
            {
                var result = await streamReader.ReadToEndAsync();
                return JsonConvert.DeserializeObject<T>(result);
            }
        }

        /// <summary>
        /// Retrieves a specified value from the stream of an HTTP response, provided the data is JSON-formatted.
        /// </summary>
        /// <typeparam name="T">The type of value to extract and return from the JSON object.</typeparam>
        /// <param name="httpWebResponse">The HTTP response from which the stream is read.</param>
        /// <param name="key">The key in the JSON object to retrieve the corresponding value.</param>
        /// <returns>The value corresponding to the specified key in the JSON object of the response. Returns the default value of type T if the key is not found or not available.</returns>
        private static T GetResultStreamJTokenValue<T>(HttpWebResponse httpWebResponse, string key)
        {
            using (var streamReader = new StreamReader(httpWebResponse.GetResponseStream()))
            {
                var body = streamReader.ReadToEnd();
                var data = body.TrimStart().StartsWith("{") ? JObject.Parse(body) : null;

                if (data != null && data.HasValues && data[key] != null)
                {
                    return data[key].Value<T>();
                }
            }

            return default(T);
        }

        /// <summary>
        /// Retrieves a value of type T from the JSON object in the stream
        /// of the specified HTTP response, based on the supplied key.
        /// </summary>
        /// <typeparam name="T">The type of the value to retrieve.</typeparam>
        /// <param name="httpWebResponse">The HTTP web response from which the stream is read.</param>
        /// <param name="key">The key associated with the desired value in the JSON object.</param>
        /// <returns>The value associated with the specified key, or the default value of type T if the key is not found.</returns>
        private static async Task<T> GetResultStreamJTokenValueAsync<T>(HttpWebResponse httpWebResponse, string key)
        {
            using (var streamReader = new StreamReader(httpWebResponse.GetResponseStream()))
            {
                var body = await streamReader.ReadToEndAsync();
                var data = body.TrimStart().StartsWith("{") ? JObject.Parse(body) : null;

                if (data != null && data.HasValues && data[key] != null)
                {
                    return data[key].Value<T>();
                }
            }

            return default(T);
        }

        #endregion

        /// <summary>
        /// Constructs a query string from the provided key-value pairs.
        /// </summary>
        /// <param name="args">A collection of key-value pairs to be used as query parameters. Null or empty values are excluded from the resulting query.</param>
        /// <returns>A query string with encoded key-value pairs, prefixed with a question mark ("?"). Example: "?key1=value1&amp;key2=value2".</returns>
        public static string QueryBuilder(IEnumerable<KeyValuePair<string, object>> args)
        {
            string formattedContent;
            var dict = new Dictionary<string, string>();

            foreach (var item in args)
            {
                if (item.Value == null)
                {
                    continue;
                }

                var value = item.Value.ToString();
                
                if (!string.IsNullOrEmpty(value) && !string.IsNullOrWhiteSpace(value))
                {
                    dict.Add(item.Key, value);
                }
            }

            using (var content = new FormUrlEncodedContent(dict))
            {
                formattedContent = content.ReadAsStringAsync().GetAwaiter().GetResult();
            }

            return "?" + formattedContent;
        }
    }
}
