// Stand-in for the NorletraDataCoreAPI web service that GallaLia calls: a plain HttpListener
// server on loopback. It learns every endpoint from GallaLia by reflection, keeps the records it
// is sent in memory (seeded from seed.json beside it) and answers each call in the call's own
// return type. Requests carrying credentials are checked against the seed's accounts or a token
// it issued; directory (AD) sign-ins against the seed's directory users and groups; licences are
// always refused.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Threading;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace DataCoreApi
{
    public class DataCoreApiServer
    {
        readonly HttpListener listener = new HttpListener();
        readonly Dictionary<string, Endpoint> endpoints = Endpoint.Learn(typeof(GallaLia.ClientFunctions).Assembly);
        readonly RecordStore store;
        readonly List<JObject> accounts = new List<JObject>();
        readonly List<JObject> directoryUsers = new List<JObject>();
        readonly List<string> directoryGroups = new List<string>();
        readonly Dictionary<string, string> tokens = new Dictionary<string, string>();

        public int Port { get; }

        DataCoreApiServer(int port)
        {
            Port = port;
            store = new RecordStore(endpoints.Values.Distinct());
            Seed(Path.Combine(Path.GetDirectoryName(new Uri(typeof(DataCoreApiServer).Assembly.CodeBase).LocalPath), "seed.json"));
        }

        /// <summary>Starts a server on http://127.0.0.1:port/ with the seed's data.</summary>
        public static DataCoreApiServer Start(int port)
        {
            var server = new DataCoreApiServer(port);
            server.listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
            server.listener.Start();
            new Thread(server.Listen) { IsBackground = true }.Start();
            return server;
        }

        public void Stop() => listener.Close();

        void Seed(string file)
        {
            var seed = JObject.Parse(File.ReadAllText(file));
            accounts.AddRange(seed["accounts"].Cast<JObject>());
            directoryUsers.AddRange(seed["directoryUsers"].Cast<JObject>());
            directoryGroups.AddRange(seed["directoryGroups"].Select(g => (string)g));
            foreach (var noun in ((JObject)seed["values"]).Properties())
                foreach (var value in ((JObject)noun.Value).Properties())
                    store.Values(noun.Name.ToLowerInvariant())[value.Name] = value.Value;
            var types = typeof(GallaLia.ClientFunctions).Assembly.GetTypes().Concat(typeof(SelvoNia.Structures).Assembly.GetTypes());
            foreach (var group in ((JObject)seed["records"]).Properties())
            {
                var type = types.Single(t => t.Name == group.Name);
                foreach (JObject record in group.Value) store.Store(record, type, true);
            }
        }

        void Listen()
        {
            while (listener.IsListening)
            {
                HttpListenerContext context;
                try { context = listener.GetContext(); }
                catch (Exception) { return; }
                ThreadPool.QueueUserWorkItem(_ => Handle(context));
            }
        }

        void Handle(HttpListenerContext context)
        {
            int status = 200;
            object answer;
            try
            {
                string[] url = context.Request.RawUrl.Split(new[] { '?' }, 2);
                var segments = url[0].Split('/').Where(s => s.Length > 0).Select(Uri.UnescapeDataString).ToList();
                int at = segments.FindIndex(s => Endpoint.Find(endpoints, s) != null);
                var args = segments.Skip(at + 1).ToList();
                if (url.Length > 1)
                    args.AddRange(url[1].Split('&').Select(p => p.Split(new[] { '=' }, 2)).Where(p => p.Length == 2).Select(p => Uri.UnescapeDataString(p[1].Replace('+', ' '))));
                string body = new StreamReader(context.Request.InputStream, Encoding.UTF8).ReadToEnd();
                if (at < 0)
                {
                    status = 404;
                    answer = new { Message = "No endpoint answers " + url[0] };
                }
                else if (!Authorised(context.Request.Headers))
                {
                    status = 401;
                    answer = new { Message = "Unauthorized" };
                }
                else
                {
                    lock (store) answer = Answer(Endpoint.Find(endpoints, segments[at]), args, body, context.Request.Headers);
                }
            }
            catch (Exception ex)
            {
                status = 500;
                answer = new { Message = ex.Message };
            }
            var bytes = Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(answer));
            context.Response.StatusCode = status;
            context.Response.ContentType = "application/json";
            context.Response.ContentLength64 = bytes.Length;
            context.Response.OutputStream.Write(bytes, 0, bytes.Length);
            context.Response.Close();
        }

        bool Authorised(System.Collections.Specialized.NameValueCollection headers)
        {
            string user = headers["Username"], password = headers["Password"], token = headers["SecurityToken"];
            if (string.IsNullOrEmpty(user) && string.IsNullOrEmpty(password) && string.IsNullOrEmpty(token)) return true;
            return (!string.IsNullOrEmpty(token) && tokens.ContainsKey(token)) || Account(user, password) != null;
        }

        JObject Account(string user, string password) => accounts.FirstOrDefault(a =>
            string.Equals((string)a["Username"], user, StringComparison.OrdinalIgnoreCase) && (string)a["Password"] == password);

        /// <summary>Which pupils are in which groups: a PupilGroupMember each.</summary>
        List<JObject> GroupMembers => store.Records(typeof(SelvoNia.Structures.PupilGroupMember));

        object Answer(Endpoint endpoint, List<string> args, string body, System.Collections.Specialized.NameValueCollection headers)
        {
            var parsed = body.Length == 0 ? null : JToken.Parse(body);
            string token = headers["SecurityToken"];
            bool NamedMembership(JObject member) => (string)member["PupilID"] == args[0] && (string)member["GroupID"] == args[1];
            switch (endpoint.Name)
            {
                case "GetSecurityToken":
                    return Issue(string.IsNullOrEmpty(headers["Username"]) ? tokens[token] : headers["Username"]);
                case "IsTokenValid":
                    return args.Count > 0 && tokens.ContainsKey(args[0]);
                case "GetUserNameFromToken":
                    return token != null && tokens.TryGetValue(token, out var name) ? name : "";
                case "CheckAuthentication":
                    return Account((string)parsed?["userName"], (string)parsed?["userPassword"]) != null;
                case "PerformADSSOAuth":
                    string group = (string)parsed["ADGroupSID"], user = (string)parsed["ADSID"];
                    bool sameDomain = directoryGroups.Contains(group) && user?.LastIndexOf('-') > 0
                        && user.Substring(0, user.LastIndexOf('-')) == group.Substring(0, group.LastIndexOf('-'));
                    return sameDomain ? Issue((string)parsed["ADUsername"]) : "";
                case "PerformADAuth":
                    return directoryUsers.Any(u => string.Equals((string)u["ADUsername"], (string)parsed["ADUsername"], StringComparison.OrdinalIgnoreCase)
                        && (string)u["ADPassword"] == (string)parsed["ADPassword"]) ? Issue((string)parsed["ADUsername"]) : "";
                case "GetADUsers":
                    return directoryUsers.Where(u => args.All(a => ((string)u["DistinguishedName"]).EndsWith(a, StringComparison.OrdinalIgnoreCase)))
                        .Select(u => new JObject(u.Properties().Where(p => p.Name != "ADPassword"))).ToList();
                case "AddPupilToGroup":
                    GroupMembers.RemoveAll(NamedMembership);
                    GroupMembers.Add(JObject.FromObject(new SelvoNia.Structures.PupilGroupMember { PupilID = args[0], GroupID = args[1] }));
                    return WriteAnswer(endpoint.ReturnType, true, args[1], 1, null);
                case "DeletePupilFromGroup":
                    int takenOut = GroupMembers.RemoveAll(NamedMembership);
                    return WriteAnswer(endpoint.ReturnType, takenOut > 0, args[1], takenOut, null);
                case "ListPupilGroupMembers":
                    return GroupMembers.Where(m => (string)m["GroupID"] == args[0]).ToList();
                case "ListPupilGroupsBelongedTo":
                    var groups = GroupMembers.Where(m => (string)m["PupilID"] == args[0]).Select(m => (string)m["GroupID"]).ToList();
                    return store.Readable(typeof(SelvoNia.Structures.PupilGroup)).Where(g => groups.Contains((string)g["GroupID"])).ToList();
                case "GetVisitorSignatures":
                    var signatures = store.Values(endpoint.Noun);
                    return parsed.Select(id => (string)id).Where(signatures.ContainsKey)
                        .Select(id => new SelvoNia.Structures.VisitorSignature { VisitorID = id, Signature = (string)signatures[id] }).ToList();
            }
            if (endpoint.Name.Contains("Licen")) return Refuse(endpoint.ReturnType);
            if (parsed is JArray array && array.All(t => t is JValue))
            {
                args.AddRange(array.Select(t => t.ToString()));
                parsed = null;
            }
            switch (endpoint.Operation)
            {
                case Operation.Delete:
                    int removed = store.Delete(endpoint.Noun, args);
                    return WriteAnswer(endpoint.ReturnType, removed > 0, args.FirstOrDefault(), removed, null);
                case Operation.Write:
                    return Write(endpoint, args, parsed);
                default:
                    if (parsed != null) args.AddRange(parsed is JValue ? new[] { parsed.ToString() } : parsed.SelectTokens("..*").OfType<JValue>().Select(v => v.ToString()));
                    return Read(endpoint, args);
            }
        }

        /// <summary>A new security token for the user.</summary>
        string Issue(string user)
        {
            string token = Guid.NewGuid().ToString();
            tokens[token] = user;
            return token;
        }

        static object Refuse(Type type) =>
            type == typeof(DateTime) ? DateTime.Today.AddDays(-1) : type == typeof(bool) ? (object)false
            : Endpoint.ElementType(type) != null ? new object[0] : (object)new { Result = "Fail", Value = "Licences are not accepted" };

        object Write(Endpoint endpoint, List<string> args, JToken body)
        {
            bool create = endpoint.Name.StartsWith("Add");
            if (body is JContainer && (endpoint.BodyType != null || KeyValueNames(body) != null))
            {
                var written = new List<JObject>();
                string id = null;
                foreach (var element in body is JArray elements ? elements.ToList() : new List<JToken> { body })
                {
                    var record = endpoint.BodyType == null ? (JObject)element : JObject.FromObject(element.ToObject(endpoint.BodyType));
                    if (KeyValueNames(record) is string[] pair)
                        store.Values(endpoint.Noun)[id = (string)record[pair[0]]] = record[pair[1]];
                    else
                        id = store.Store(record, endpoint.BodyType, create);
                    written.Add(record);
                }
                return WriteAnswer(endpoint.ReturnType, true, id, written.Count, written);
            }
            if (Endpoint.IsRecord(endpoint.ReturnType))
            {
                var record = new JObject();
                var fields = JObject.FromObject(Activator.CreateInstance(endpoint.ReturnType)).Properties().Select(p => p.Name).ToList();
                for (int i = 0; i < args.Count && i < endpoint.Parameters.Length; i++)
                    if (fields.FirstOrDefault(f => string.Equals(f, endpoint.Parameters[i].Name, StringComparison.OrdinalIgnoreCase)) is string field)
                        record[field] = args[i];
                record = JObject.FromObject(record.ToObject(endpoint.ReturnType));
                store.Store(record, endpoint.ReturnType, create);
                return record;
            }
            string key = args.Count > 0 ? args[0] : Guid.NewGuid().ToString();
            bool matched = body != null || args.Count != 1 || store.LookUp(endpoint.Noun, args);
            int count = args.Count(a => store.LookUp(endpoint.Noun, new[] { a }));
            store.Values(endpoint.Noun)[key] = body ?? new JValue(string.Join("/", args.Skip(1)));
            return WriteAnswer(endpoint.ReturnType, matched, key, count, null);
        }

        /// <summary>For a record of just a name (or key) and a value, those two members' names.</summary>
        static string[] KeyValueNames(JToken record)
        {
            var names = (record as JObject ?? (record as JArray)?.FirstOrDefault() as JObject)?.Properties().Select(p => p.Name).ToArray();
            if (names?.Length != 2) return null;
            var key = names.FirstOrDefault(n => n.EndsWith("Name", StringComparison.OrdinalIgnoreCase) || n.EndsWith("Key", StringComparison.OrdinalIgnoreCase));
            var value = names.FirstOrDefault(n => n.EndsWith("Value", StringComparison.OrdinalIgnoreCase));
            return key != null && value != null ? new[] { key, value } : null;
        }

        static object WriteAnswer(Type type, bool matched, string id, int count, List<JObject> written)
        {
            if (type == typeof(bool)) return matched;
            if (type == typeof(int)) return count;
            if (type == typeof(string)) return id;
            if (Endpoint.ElementType(type) is Type element && Endpoint.IsRecord(element)) return written ?? new List<JObject>();
            if (Endpoint.IsRecord(type)) return written?.FirstOrDefault();
            return new Dictionary<string, string> { { "Result", matched ? "OK" : "Fail" }, { "Value", id } };
        }

        object Read(Endpoint endpoint, List<string> args)
        {
            var type = endpoint.ReturnType;
            string noun = endpoint.Noun;
            var types = store.TypesOf(noun).ToList();
            var element = Endpoint.ElementType(type);
            if (element != null && Endpoint.IsRecord(element)) return RecordStore.Narrow(store.Readable(element), args);
            if (element != null)
                return store.HasValues(noun) ? store.Values(noun).Keys.Cast<object>().ToList()
                    : types.SelectMany(t => store.Records(t).Select(r => (object)RecordStore.IdOf(r, t))).ToList();
            if (Endpoint.IsRecord(type))
                return args.Count == 0 ? store.Readable(type).FirstOrDefault() : RecordStore.Named(store.Readable(type), type, args).FirstOrDefault();
            if (typeof(System.Collections.IDictionary).IsAssignableFrom(type))
            {
                if (store.HasValues(noun))
                {
                    var pairs = store.Values(noun).Where(p => args.Count == 0 || args.Contains(p.Key, StringComparer.OrdinalIgnoreCase)).ToDictionary(p => p.Key, p => p.Value);
                    return pairs.Count > 0 ? pairs : (object)new { Result = "Fail" };
                }
                var record = types.SelectMany(store.Records).FirstOrDefault(r => args.Count == 0 || RecordStore.Matches(r, args));
                if (record != null) return record.Properties().ToDictionary(p => p.Name, p => p.Value is JValue ? p.Value : p.Value.ToString(Formatting.None));
                return new { Result = types.Count == 0 && args.Count == 0 ? "OK" : "Fail" };
            }
            if (type == typeof(bool)) return store.LookUp(noun, args);
            if (type == typeof(int))
                return types.Count > 0 ? types.SelectMany(store.Records).Count(r => args.Count == 0 || RecordStore.Matches(r, args))
                    : store.RecordsReferringTo(args);
            var values = store.Values(noun);
            var value = args.Select(a => values.TryGetValue(a, out var v) ? v : null).FirstOrDefault(v => v != null)
                ?? (args.Count == 0 ? values.Values.FirstOrDefault() : null);
            if (type == typeof(DateTime)) return value?.ToObject<DateTime>() ?? DateTime.MinValue;
            return value ?? "";
        }
    }
}
