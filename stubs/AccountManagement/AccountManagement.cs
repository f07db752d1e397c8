// Stand-in for System.DirectoryServices.AccountManagement (not in Mono) and the Active Directory domain
// behind it, which is a sign-in service and not rebuilt: the domain's SID and its groups come from
// directory.txt beside this assembly, and the current user is this process's account, given a SID in
// that domain.
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security.Principal;

namespace System.DirectoryServices.AccountManagement
{
    public enum ContextType
    {
        Machine,
        Domain,
        ApplicationDirectory,
    }

    public class PrincipalContext : IDisposable
    {
        public PrincipalContext(ContextType contextType)
        {
            ContextType = contextType;
        }

        public ContextType ContextType { get; }

        public void Dispose() { }
    }

    public class GroupPrincipal
    {
        GroupPrincipal(string name, SecurityIdentifier sid)
        {
            Name = name;
            Sid = sid;
        }

        public string Name { get; }
        public SecurityIdentifier Sid { get; }

        /// <summary>The group of that name (or SID) in the directory, or null.</summary>
        public static GroupPrincipal FindByIdentity(PrincipalContext context, string identityValue)
        {
            foreach (var line in DomainDirectory.Lines().Where(l => !l.StartsWith("domain ")))
            {
                string[] parts = line.Split(new[] { ' ' }, 2);
                if (string.Equals(parts[1], identityValue, StringComparison.OrdinalIgnoreCase) || parts[0] == identityValue)
                    return new GroupPrincipal(parts[1], new SecurityIdentifier(parts[0]));
            }
            return null;
        }
    }

    public class UserPrincipal
    {
        UserPrincipal(string samAccountName, SecurityIdentifier sid)
        {
            SamAccountName = samAccountName;
            Sid = sid;
        }

        public string SamAccountName { get; }
        public SecurityIdentifier Sid { get; }

        /// <summary>The account this process runs as, with a relative id in the domain that its name fixes.</summary>
        public static UserPrincipal Current
        {
            get
            {
                string name = Environment.UserName;
                uint hash = 2166136261;
                foreach (char c in name) hash = (hash ^ c) * 16777619;
                return new UserPrincipal(name, new SecurityIdentifier(DomainDirectory.DomainSid + "-" + (1000 + hash % 100000)));
            }
        }
    }

    static class DomainDirectory
    {
        internal static IEnumerable<string> Lines()
        {
            string file = Path.Combine(Path.GetDirectoryName(new Uri(typeof(DomainDirectory).Assembly.CodeBase).LocalPath), "directory.txt");
            return File.ReadAllLines(file).Select(l => l.Trim()).Where(l => l.Length > 0 && !l.StartsWith("#"));
        }

        internal static string DomainSid => Lines().First(l => l.StartsWith("domain ")).Substring("domain ".Length);
    }
}
