// Stand-in for an Active Directory domain as LORVAVEX.EVRERA's CLS_ActiveDirectory reaches it through
// System.DirectoryServices (DirectoryEntry, DirectorySearcher) and System.DirectoryServices.AccountManagement
// (PrincipalContext, UserPrincipal, PrincipalSearcher): only the members it calls. Mono lacks AccountManagement
// and has no domain, so the domain is a plain users file: <AD_USERS_DIR>/<server or domain>.users (AD_USERS_DIR
// defaults to /etc/ad-users). A context without a name uses the domain in USERDOMAIN, else the machine name.
// One account a line, fields separated by '|' (lines starting with '#' are comments):
//   sAMAccountName|password|objectGUID|enabled(1/0)|givenName|sn|displayName|description|userPrincipalName|whenCreated|whenChanged|lastLogon
// Dates are ISO 8601 (yyyy-MM-ddTHH:mm:ss), an empty lastLogon means never.
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;

namespace System.DirectoryServices
{
    /// <summary>One domain: the accounts of its users file.</summary>
    internal class Domain
    {
        public readonly Dictionary<string, string>[] Accounts;
        private static readonly string[] Fields = { "sAMAccountName", "password", "objectGUID", "enabled", "givenName", "sn", "displayName", "description", "userPrincipalName", "whenCreated", "whenChanged", "lastLogon" };

        private Domain(string file)
        {
            Accounts = File.ReadAllLines(file).Where(l => l.Trim() != "" && !l.StartsWith("#"))
                .Select(l => l.Split('|')).Select(p => Fields.Select((f, i) => new { f, v = i < p.Length ? p[i] : "" }).ToDictionary(x => x.f, x => x.v, StringComparer.OrdinalIgnoreCase)).ToArray();
        }

        /// <summary>Opens the domain and, when a user name is given, binds with it, as a domain controller would.</summary>
        public static Domain Bind(string name, string userName, string password)
        {
            name = string.IsNullOrEmpty(name) ? Environment.GetEnvironmentVariable("USERDOMAIN") ?? Environment.MachineName : name;
            string file = Path.Combine(Environment.GetEnvironmentVariable("AD_USERS_DIR") ?? "/etc/ad-users", name + ".users");
            if (!File.Exists(file)) throw new PrincipalServerDownException("The server is not operational.");
            var domain = new Domain(file);
            if (!string.IsNullOrEmpty(userName) && !domain.Validate(userName, password)) throw new DirectoryServicesCOMException("The user name or password is incorrect.");
            return domain;
        }

        public Dictionary<string, string> Find(string attribute, string value) =>
            Accounts.FirstOrDefault(a => string.Equals(a[attribute], value, StringComparison.OrdinalIgnoreCase));

        /// <summary>A user name as sAMAccountName, DOMAIN\name or name@domain (the userPrincipalName).</summary>
        public bool Validate(string userName, string password)
        {
            string sam = userName.Contains("\\") ? userName.Substring(userName.IndexOf('\\') + 1) : userName;
            var a = Find("sAMAccountName", sam) ?? Find("userPrincipalName", userName);
            return a != null && a["enabled"] == "1" && a["password"] == password;
        }

        public static object Value(Dictionary<string, string> a, string attribute)
        {
            string v = a.TryGetValue(attribute, out string s) ? s : "";
            if (v == "") return null;
            return attribute.StartsWith("when", StringComparison.OrdinalIgnoreCase) || attribute.Equals("lastLogon", StringComparison.OrdinalIgnoreCase)
                ? (object)DateTime.Parse(v, CultureInfo.InvariantCulture) : v;
        }
    }

    public class DirectoryServicesCOMException : Exception
    {
        public DirectoryServicesCOMException(string message) : base(message) { }
    }

    public class PrincipalServerDownException : Exception
    {
        public PrincipalServerDownException(string message) : base(message) { }
    }

    public class DirectoryEntry : IDisposable
    {
        private readonly string _user, _password;
        internal Dictionary<string, string> Account;
        public string Path { get; }

        public DirectoryEntry(string path) : this(path, null, null) { }
        public DirectoryEntry(string path, string username, string password) { Path = path; _user = username; _password = password; }

        /// <summary>The domain named by LDAP://server[/...]; binding happens here, on first use, as in the framework.</summary>
        internal Domain Bind() => Domain.Bind(Path.Replace("LDAP://", "").Split('/')[0], _user, _password);

        public PropertyCollection Properties => new PropertyCollection(Account);

        /// <summary>
        /// Dispose does nothing in this stub, while the framework's DirectoryEntry releases its
        /// directory binding.
        /// </summary>
        public void Dispose() { }
    }

    public class PropertyCollection
    {
        private readonly Dictionary<string, string> _account;
        internal PropertyCollection(Dictionary<string, string> account) { _account = account; }
        public PropertyValueCollection this[string propertyName] => new PropertyValueCollection(_account == null ? null : Domain.Value(_account, propertyName));
    }

    public class PropertyValueCollection
    {
        public object Value { get; }
        internal PropertyValueCollection(object value) { Value = value; }
    }

    public class SearchResult
    {
        public string Path { get; internal set; }
    }

    public class DirectorySearcher : IDisposable
    {
        private readonly DirectoryEntry _root;
        public DirectorySearcher(DirectoryEntry searchRoot) { _root = searchRoot; }

        /// <summary>Binds to the domain and returns its first account, or Nothing in an empty domain.</summary>
        public SearchResult FindOne()
        {
            // Returns the first account of the users file regardless of any search criteria. The
            // framework's DirectorySearcher instead returns the first entry under its root that
            // matches its Filter.
            var a = _root.Bind().Accounts.FirstOrDefault();
            return a == null ? null : new SearchResult { Path = $"{_root.Path}/CN={a["sAMAccountName"]}" };
        }

        public void Dispose() { }
    }
}

namespace System.DirectoryServices.AccountManagement
{
    public enum ContextType { Machine, Domain, ApplicationDirectory }

    public enum IdentityType { SamAccountName, Name, UserPrincipalName, DistinguishedName, Sid, Guid }

    public class PrincipalContext : IDisposable
    {
        internal readonly Domain Domain;
        public string Name { get; }

        public PrincipalContext(ContextType contextType) : this(contextType, null, null, null) { }
        public PrincipalContext(ContextType contextType, string name) : this(contextType, name, null, null) { }
        public PrincipalContext(ContextType contextType, string name, string userName, string password)
        {
            // Only ContextType.Domain is accepted, and other types throw NotSupportedException.
            // The framework's PrincipalContext also opens Machine and ApplicationDirectory stores.
            if (contextType != ContextType.Domain) throw new NotSupportedException("Active Directory stand-in: only ContextType.Domain.");
            Name = name;
            Domain = Domain.Bind(name, userName, password);
        }

        public bool ValidateCredentials(string userName, string password) => Domain.Validate(userName, password);

        public void Dispose() { }
    }

    public abstract class Principal : IDisposable
    {
        internal Dictionary<string, string> Account;
        internal PrincipalContext Context;

        private string Get(string attribute) => Account == null ? null : (string)Domain.Value(Account, attribute);
        public string SamAccountName => Get("sAMAccountName");
        public string Name => Get("displayName") ?? SamAccountName;
        public string DisplayName => Get("displayName");
        public string Description => Get("description");
        public string UserPrincipalName => Get("userPrincipalName");
        public Guid? Guid => Account == null ? (Guid?)null : System.Guid.Parse(Account["objectGUID"]);
        public string StructuralObjectClass => Account == null ? null : "user";
        public string GivenName => Get("givenName");
        public string Surname => Get("sn");

        public object GetUnderlyingObject() =>
            new DirectoryEntry($"LDAP://{Context.Name}/CN={SamAccountName}") { Account = Account };

        public void Dispose() { }
    }

    public class UserPrincipal : Principal
    {
        public UserPrincipal(PrincipalContext context) { Context = context; }

        public bool? Enabled => Account == null ? (bool?)null : Account["enabled"] == "1";
        public DateTime? LastLogon => Account == null ? null : (DateTime?)Domain.Value(Account, "lastLogon");

        /// <summary>The account this process runs as, in the default domain.</summary>
        public static UserPrincipal Current => FindByIdentity(new PrincipalContext(ContextType.Domain), IdentityType.SamAccountName, Environment.UserName);

        public static UserPrincipal FindByIdentity(PrincipalContext context, IdentityType identityType, string identityValue)
        {
            // Apart from Guid and UserPrincipalName, every identity type is matched against
            // sAMAccountName here. The framework looks up Name, DistinguishedName and Sid by their
            // own attributes.
            var a = identityType == IdentityType.Guid ? context.Domain.Accounts.FirstOrDefault(x => System.Guid.TryParse(x["objectGUID"], out var g) && g == System.Guid.Parse(identityValue))
                : context.Domain.Find(identityType == IdentityType.UserPrincipalName ? "userPrincipalName" : "sAMAccountName", identityValue);
            return a == null ? null : new UserPrincipal(context) { Account = a };
        }
    }

    public class PrincipalSearcher : IDisposable
    {
        private readonly Principal _filter;
        public PrincipalSearcher(Principal queryFilter) { _filter = queryFilter; }

        /// <summary>An empty filter matches every account of the context's domain.</summary>
        public PrincipalSearchResult<Principal> FindAll() =>
            new PrincipalSearchResult<Principal>(_filter.Context.Domain.Accounts.Select(a => (Principal)new UserPrincipal(_filter.Context) { Account = a }).ToList());

        public void Dispose() { }
    }

    public class PrincipalSearchResult<T> : IEnumerable<T>, IDisposable
    {
        private readonly List<T> _items;
        internal PrincipalSearchResult(List<T> items) { _items = items; }

        public IEnumerator<T> GetEnumerator() => _items.GetEnumerator();
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() => _items.GetEnumerator();

        public void Dispose() { }
    }
}
