/*
 * Reads a field of any accessibility from an object's runtime type by reflection, as ChaosTesting
 * does for a private error list.
 */
using System;
using System.Reflection;

namespace FENMERO.ParadigmSqlRetry.Simmy
{
    internal static class Ext
    {
        public static T GetPrivateFieldValue<T>(this object obj, string propName)
        {
            if (obj == null) throw new ArgumentNullException(nameof(obj));
            Type t = obj.GetType();
            // Private fields declared only in a base class are not found by this lookup.
            FieldInfo fi = t.GetField(propName, BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic);
            if (fi == null)
                throw new ArgumentOutOfRangeException(nameof(propName), $"Property {propName} was not found in Type {obj.GetType().FullName}");

            return (T)fi.GetValue(obj);
        }
    }
}
