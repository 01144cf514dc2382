/*
 * Holds a nested credentials type whose user name and password are fixed at initialization and can
 * be set only inside that type.
 */
using System.Reflection;

namespace ServerZeroCore.Global
{
    [Obfuscation(Feature = "apply to member * when method or constructor: virtualization", Exclude = false)]
    internal class Authorization
    {
        public class StatisticalServiceCredentials
        {
            public string Username { get; private set; } = "statistics@service.example";
            public string Password { get; private set; } = "<PASSWORD>";
        }
    }
}
