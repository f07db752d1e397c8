// Stand-in for the NorletraDataCoreAPI web service: what it knows of each endpoint, learned from
// GallaLia's own public calls by reflection (name, body type and return type).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Text.RegularExpressions;
using System.Threading.Tasks;

namespace DataCoreApi
{
    public enum Operation { Read, Write, Delete }

    public class Endpoint
    {
        /// <summary>The few URLs that are not named after the call that sends them (matched with their case:
        /// "status" is getStatus, "Status" the central server's own).</summary>
        static readonly Dictionary<string, string> Aliases = new Dictionary<string, string>
        {
            { "status", "getStatus" },
            { "RegisterCore", "Register" },
            { "SyncScaninfo", "SyncScancodes" },
            { "TodaysGroupTrackingSummary", "TodaysGroupTrackingSummaryController" },
        };

        static readonly string[] WriteVerbs = { "Add", "Change", "Create", "Disable", "Enable", "Expire", "Fast", "Import", "Lock", "Unlock",
            "Master", "Slave", "Perform", "Register", "Replace", "Reset", "Send", "Set", "Sign", "Suspend", "Sync", "Turn", "Update", "Upload", "Write" };
        static readonly string[] DeleteVerbs = { "Del", "Delete", "Remove", "Purge" };
        static readonly string[] NounVerbs = WriteVerbs.Concat(DeleteVerbs).Concat(new[] { "Get", "List", "Collect", "Check", "Count", "Is", "Was", "Obtain", "Identify" }).ToArray();

        public string Name { get; private set; }
        public string Noun { get; private set; }
        public Operation Operation { get; private set; }
        public Type ReturnType { get; private set; }
        /// <summary>The record type its body carries (the element type for a collection), or null.</summary>
        public Type BodyType { get; private set; }
        public ParameterInfo[] Parameters { get; private set; }

        public static Dictionary<string, Endpoint> Learn(Assembly library)
        {
            var endpoints = new Dictionary<string, Endpoint>(StringComparer.OrdinalIgnoreCase);
            var methods = library.GetExportedTypes().Where(t => t.Name != "Helpers")
                .SelectMany(t => t.GetMethods(BindingFlags.Public | BindingFlags.Static))
                .Where(m => m.GetParameters().Any(p => p.ParameterType.Name.EndsWith("NetworkInfo")) || m.GetParameters().Any(p => p.Name == "baseUrl"));
            foreach (var method in methods)
            {
                string name = Regex.Replace(method.Name, "Async$", "");
                if (!endpoints.TryGetValue(name, out var endpoint))
                    endpoints[name] = endpoint = new Endpoint { Name = name, Noun = NounOf(name), Operation = OperationOf(name) };
                var parameters = method.GetParameters().Where(p => !p.ParameterType.Name.EndsWith("NetworkInfo") && p.Name != "baseUrl").ToArray();
                if (endpoint.Parameters == null || parameters.Length > endpoint.Parameters.Length) endpoint.Parameters = parameters;
                endpoint.ReturnType = Unwrap(method.ReturnType);
                foreach (var parameter in parameters.Where(p => IsRecord(ElementType(p.ParameterType) ?? p.ParameterType)))
                {
                    endpoint.BodyType = ElementType(parameter.ParameterType) ?? parameter.ParameterType;
                }
            }
            return endpoints;
        }

        /// <summary>The endpoint a URL segment names, or null.</summary>
        public static Endpoint Find(Dictionary<string, Endpoint> endpoints, string segment) =>
            endpoints.TryGetValue(Aliases.TryGetValue(segment, out var name) ? name : segment, out var endpoint) ? endpoint : null;

        static Type Unwrap(Type type) =>
            type == typeof(Task) ? typeof(void) : type.IsGenericType && type.GetGenericTypeDefinition() == typeof(Task<>) ? type.GetGenericArguments()[0] : type;

        static Operation OperationOf(string name)
        {
            string verb = FirstWord(name);
            return DeleteVerbs.Contains(verb) ? Operation.Delete : WriteVerbs.Contains(verb) ? Operation.Write : Operation.Read;
        }

        static string FirstWord(string name) => Regex.Match(name, "^[a-z]+|^[A-Z][a-z]*").Value is string word && word.Length > 0
            ? char.ToUpperInvariant(word[0]) + word.Substring(1) : "";

        /// <summary>What the endpoint's name is about: less its verb, a leading "All" and a plural "s".</summary>
        public static string NounOf(string name)
        {
            string verb = FirstWord(name);
            string noun = NounVerbs.Contains(verb) && name.Length > verb.Length ? name.Substring(verb.Length) : name;
            noun = Regex.Replace(noun, "^All(?=[A-Z])", "");
            noun = Regex.Replace(noun, "(?<![su])s$", "");
            return noun.ToLowerInvariant();
        }

        /// <summary>The element type of a collection (not of a dictionary or a string), or null.</summary>
        public static Type ElementType(Type type)
        {
            if (type == typeof(string) || typeof(IDictionary).IsAssignableFrom(type)) return null;
            if (type.IsArray) return type.GetElementType();
            var enumerable = type.IsGenericType && type.GetGenericTypeDefinition() == typeof(IEnumerable<>)
                ? type : type.GetInterfaces().FirstOrDefault(i => i.IsGenericType && i.GetGenericTypeDefinition() == typeof(IEnumerable<>));
            return enumerable?.GetGenericArguments()[0];
        }

        /// <summary>A record type of the service's own (SelvoNia's or GallaLia's), not a framework type.</summary>
        public static bool IsRecord(Type type) =>
            (type.IsClass || (type.IsValueType && !type.IsPrimitive && !type.IsEnum)) && !type.Namespace.StartsWith("System") && !type.IsGenericType;
    }
}
