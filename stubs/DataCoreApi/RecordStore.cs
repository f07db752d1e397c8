// Stand-in for the NorletraDataCoreAPI web service: its data. Records are kept per record type
// (as JSON objects); primitive values are kept per noun, by key.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using Newtonsoft.Json.Linq;

namespace DataCoreApi
{
    public class RecordStore
    {
        readonly Dictionary<Type, List<JObject>> records = new Dictionary<Type, List<JObject>>();
        readonly Dictionary<string, Dictionary<string, JToken>> values = new Dictionary<string, Dictionary<string, JToken>>();
        /// <summary>The record type each noun is written as, learned from the writes that carry a body.</summary>
        readonly Dictionary<string, Type> nounTypes = new Dictionary<string, Type>();

        public RecordStore(IEnumerable<Endpoint> endpoints)
        {
            foreach (var endpoint in endpoints.Where(e => e.Operation == Operation.Write))
            {
                var type = endpoint.BodyType ?? (Endpoint.IsRecord(endpoint.ReturnType) ? endpoint.ReturnType : null);
                if (type != null && !nounTypes.ContainsKey(endpoint.Noun)) nounTypes[endpoint.Noun] = type;
            }
        }

        public List<JObject> Records(Type type)
        {
            if (!records.TryGetValue(type, out var list)) records[type] = list = new List<JObject>();
            return list;
        }

        /// <summary>The records of a type as a read finds them: those stored as that type; else, where none are,
        /// the ones held inside stored records (a DBSRecord in a DBSExtendedRecord's BasicDetails); else stored
        /// records of its Basic… member's type, each wrapped in that member.</summary>
        public List<JObject> Readable(Type type)
        {
            if (Records(type).Count > 0) return Records(type);
            var inner = records.SelectMany(t => Members(t.Key).Where(m => TypeOf(m) == type)
                .SelectMany(m => t.Value.Select(r => r[m.Name] as JObject).Where(o => o != null))).ToList();
            if (inner.Count > 0) return inner;
            var basic = Members(type).FirstOrDefault(m => m.Name.StartsWith("Basic") && records.ContainsKey(TypeOf(m)));
            return basic == null ? inner : Records(TypeOf(basic)).Select(r => new JObject { [basic.Name] = r }).ToList();
        }

        public Dictionary<string, JToken> Values(string noun)
        {
            if (!values.TryGetValue(noun, out var dictionary)) values[noun] = dictionary = new Dictionary<string, JToken>(StringComparer.OrdinalIgnoreCase);
            return dictionary;
        }

        public bool HasValues(string noun) => values.TryGetValue(noun, out var dictionary) && dictionary.Count > 0;

        /// <summary>The record types a noun is about: the one it is written as, else the stored types whose names hold it.</summary>
        public IEnumerable<Type> TypesOf(string noun)
        {
            if (nounTypes.TryGetValue(noun, out var type)) return new[] { type };
            return records.Keys.Where(t => noun.Length > 0 && (t.Name.ToLowerInvariant().Contains(noun) || noun.Contains(t.Name.ToLowerInvariant()))).ToList();
        }

        #region ids

        static readonly System.Text.RegularExpressions.Regex IdNames = new System.Text.RegularExpressions.Regex("(id|code|address)$", System.Text.RegularExpressions.RegexOptions.IgnoreCase);

        static IEnumerable<MemberInfo> Members(Type type) =>
            type.GetFields(BindingFlags.Public | BindingFlags.Instance).Cast<MemberInfo>().Concat(type.GetProperties(BindingFlags.Public | BindingFlags.Instance));

        static Type TypeOf(MemberInfo member) => member is FieldInfo field ? field.FieldType : ((PropertyInfo)member).PropertyType;

        static bool IsIdType(Type type) => type == typeof(string) || type == typeof(Guid) || type == typeof(Guid?) || type == typeof(int) || type == typeof(long);

        /// <summary>The path to a record type's own id: ID; else XID where the type's name (less a plural s and an
        /// Info, Details, Record or Data ending) ends in X, or starts with X and XID comes first; else the id of its
        /// Basic… details; else its one …ID, unless it holds a …Value (a named value kept per that id). A type with
        /// none (a link between records) has no id of its own.</summary>
        public static List<MemberInfo> IdPath(Type type)
        {
            var members = Members(type).ToList();
            string name = System.Text.RegularExpressions.Regex.Replace(type.Name, "(?<!s)s$|(Info|Details|Record|Data)$", "").ToLowerInvariant();
            var ids = members.Where(m => m.Name.EndsWith("ID", StringComparison.OrdinalIgnoreCase) && IsIdType(TypeOf(m))).ToList();
            string Stem(MemberInfo m) => m.Name.Substring(0, m.Name.Length - 2).ToLowerInvariant();
            var id = ids.FirstOrDefault(m => Stem(m) == "")
                ?? ids.FirstOrDefault(m => Stem(m) != "" && name.EndsWith(Stem(m)))
                ?? ids.FirstOrDefault(m => Stem(m) != "" && m == members[0] && name.StartsWith(Stem(m)));
            if (id != null) return new List<MemberInfo> { id };
            var basic = members.FirstOrDefault(m => m.Name.StartsWith("Basic") && Endpoint.IsRecord(TypeOf(m)));
            if (basic != null && IdPath(TypeOf(basic)) is List<MemberInfo> inner) return new[] { basic }.Concat(inner).ToList();
            var plain = ids.Where(m => !m.Name.EndsWith("GUID", StringComparison.OrdinalIgnoreCase)).ToList();
            return plain.Count == 1 && !members.Any(m => m.Name.EndsWith("Value", StringComparison.OrdinalIgnoreCase)) ? new List<MemberInfo> { plain[0] } : null;
        }

        public static string IdOf(JObject record, Type type)
        {
            JToken token = record;
            foreach (var member in IdPath(type) ?? new List<MemberInfo>())
                token = token?[member.Name];
            return token == null || token.Type == JTokenType.Null ? null : token.ToString();
        }

        /// <summary>Gives the record a new id where its id is empty; answers the id.</summary>
        public string EnsureId(JObject record, Type type)
        {
            var path = IdPath(type);
            if (path == null) return null;
            JObject owner = record;
            foreach (var member in path.Take(path.Count - 1))
            {
                if (!(owner[member.Name] is JObject inner)) owner[member.Name] = inner = new JObject();
                owner = inner;
            }
            var last = path.Last();
            string current = owner[last.Name]?.Type == JTokenType.Null ? null : owner[last.Name]?.ToString();
            if (!string.IsNullOrEmpty(current) && current != Guid.Empty.ToString() && current != "0") return current;
            var idType = TypeOf(last);
            string id = idType == typeof(int) || idType == typeof(long)
                ? (Records(type).Select(r => long.TryParse(IdOf(r, type), out long n) ? n : 0).DefaultIfEmpty(0).Max() + 1).ToString()
                : Guid.NewGuid().ToString();
            owner[last.Name] = idType == typeof(int) ? new JValue(int.Parse(id)) : idType == typeof(long) ? new JValue(long.Parse(id)) : new JValue(id);
            return id;
        }

        /// <summary>Every value of the record (to two levels down) under a name that ends in "id", "code" or "address".</summary>
        public static IEnumerable<string> IdValues(JToken token, int depth = 0)
        {
            if (!(token is JObject record) || depth > 2) yield break;
            foreach (var property in record.Properties())
            {
                if (property.Value is JValue value && value.Value != null && IdNames.IsMatch(property.Name))
                    yield return value.ToString();
                foreach (var inner in IdValues(property.Value, depth + 1)) yield return inner;
            }
        }

        public static bool Matches(JObject record, IEnumerable<string> args) =>
            IdValues(record).Any(v => args.Any(a => string.Equals(v, a, StringComparison.OrdinalIgnoreCase)));

        /// <summary>The records the arguments name: by their own id where any is, else by ids that answer to every
        /// argument, else to any.</summary>
        public static List<JObject> Named(IEnumerable<JObject> records, Type type, IList<string> args)
        {
            var list = records.ToList();
            var own = list.Where(r => args.Contains(IdOf(r, type) ?? "", StringComparer.OrdinalIgnoreCase)).ToList();
            var all = list.Where(r => args.All(a => Matches(r, new[] { a }))).ToList();
            return own.Count > 0 ? own : all.Count > 0 ? all : list.Where(r => Matches(r, args)).ToList();
        }

        /// <summary>The records narrowed to those an argument names by id, where an argument does.</summary>
        public static List<JObject> Narrow(IEnumerable<JObject> records, IList<string> args)
        {
            var list = records.ToList();
            var matching = list.Where(r => Matches(r, args)).ToList();
            return matching.Count > 0 ? matching : list;
        }

        #endregion

        /// <summary>Adds the record, or replaces the one with its id. An Add* of an id that is there already fails.</summary>
        public string Store(JObject record, Type type, bool create)
        {
            string id = EnsureId(record, type);
            var list = Records(type);
            int existing = id == null ? -1 : list.FindIndex(r => IdOf(r, type) == id);
            if (existing >= 0 && create) throw new InvalidOperationException("A " + type.Name + " with id " + id + " already exists");
            if (existing >= 0) list[existing] = record;
            else list.Add(record);
            return id;
        }

        /// <summary>Removes what the arguments name: records of the noun's types and values under the noun. Answers how many.</summary>
        public int Delete(string noun, IList<string> args)
        {
            int removed = 0;
            foreach (var type in TypesOf(noun))
            {
                var named = Named(Records(type), type, args);
                removed += Records(type).RemoveAll(named.Contains);
            }
            if (values.TryGetValue(noun, out var dictionary))
                foreach (var arg in args) removed += dictionary.Remove(arg) ? 1 : 0;
            return removed;
        }

        /// <summary>How many records of any type refer to what the arguments name, not counting the named record itself.</summary>
        public int RecordsReferringTo(IList<string> args) =>
            records.Sum(t => t.Value.Count(r => Matches(r, args) && !args.Contains(IdOf(r, t.Key) ?? "", StringComparer.OrdinalIgnoreCase)));

        /// <summary>Whether anything stored under the noun (or, for a noun with no type, anywhere) answers to an argument.</summary>
        public bool LookUp(string noun, IList<string> args)
        {
            if (args.Count == 0) return true;
            if (values.TryGetValue(noun, out var dictionary) && args.Any(dictionary.ContainsKey)) return true;
            var types = TypesOf(noun).ToList();
            return (types.Count > 0 ? types : records.Keys.ToList()).Any(t => Records(t).Any(r => Matches(r, args)));
        }
    }
}
