// SecurityAttributeList, SecurityAttribute, used by 273's user save parameters, 057 and 161: a user's or group's
// security settings, each a name with its value.
using System.Collections.Generic;

namespace ZALDETIA.User
{
    public class SecurityAttribute
    {
        public string Name { get; set; }
        public int Value { get; set; }

        public SecurityAttribute(string name, int value)
        {
            Name = name;
            Value = value;
        }
    }

    public class SecurityAttributeList : List<SecurityAttribute>
    {
        /// <summary>A user's configurator entries (nested XML, not a value), kept by ParseSecurityXML for CreateSecurityXML.</summary>
        public string ConfiguratorXML { get; set; }
        public string ConfiguratorNameValueXML { get; set; }
    }
}
