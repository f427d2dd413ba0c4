// EnumUIStaticLibrary (used by view fields, limited actions, 214's grouping history). The display name of an enum
// value: the resource "<EnumType>_<Value>" (as the resource names CenterpointProjectGridFields_ClientName ... have
// it), else the value's own name.
using System;
using System.Resources;

namespace ZALDETIA.CommonLibrary
{
    public static class EnumUIStaticLibrary
    {
        public static string GetLocalizedName(Enum value, ResourceManager resourceManager)
        {
            string name = resourceManager.GetString(value.GetType().Name + "_" + value.ToString());
            return string.IsNullOrEmpty(name) ? value.ToString() : name;
        }
    }
}
