// The reading of one name/value setting into the configuration: the setting's name is the name of the
// property it fills; a property without a setter is filled through its field (m_bName, sName, ...).
namespace ZALDETIA.ApplicationConfiguration
{
    using System;
    using System.Collections.Generic;
    using System.Drawing;
    using System.Globalization;
    using System.Reflection;
    using ZALDETIA.CommonLibrary;

    public partial class clsApplicationConfiguration
    {
        /// <summary>
        /// Instance members of any access are searched, so private setters and private fields are
        /// found; static members are never set.
        /// </summary>
        private const BindingFlags SETTING_MEMBERS = BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic;
        private static Dictionary<string, List<FieldInfo>> s_oSettingFields;

        private void ProcessStandardConfigurationSetting(string Name, string sValue)
        {
            PropertyInfo oProperty = GetType().GetProperty(Name, SETTING_MEMBERS);
            // Only a property with a setter of any access and no index parameters is used.
            if (oProperty != null && oProperty.GetSetMethod(true) != null && oProperty.GetIndexParameters().Length == 0)
            {
                object oValue;
                // A settable property ends the search even when conversion fails, so the setting
                // is then dropped silently and no field is tried.
                if (TryConvertSetting(sValue, oProperty.PropertyType, out oValue)) oProperty.SetValue(this, oValue, null);
                return;
            }
            List<FieldInfo> oFields;
            if (!SettingFields().TryGetValue(Name, out oFields)) return;
            // Every field mapped to the name is set, so m_bShowX and sShowX would both take the
            // value.
            foreach (FieldInfo oField in oFields)
            {
                object oValue;
                if (TryConvertSetting(sValue, oField.FieldType, out oValue)) oField.SetValue(this, oValue);
            }
        }

        /// <summary>The fields by the setting name they hold: m_bShowX, bShowX and sShowX hold "ShowX".</summary>
        private static Dictionary<string, List<FieldInfo>> SettingFields()
        {
            if (s_oSettingFields != null) return s_oSettingFields;
            // Keys ignore case, so "showx" finds the fields for "ShowX", though the property
            // lookup above is case-sensitive.
            var oFields = new Dictionary<string, List<FieldInfo>>(StringComparer.OrdinalIgnoreCase);
            foreach (FieldInfo oField in typeof(clsApplicationConfiguration).GetFields(SETTING_MEMBERS))
            {
                string sName = oField.Name;
                // Example: "m_bEnableTranslator" loses "m_" and then the lower-case "b", leaving
                // "EnableTranslator"; "m_ExcludeX" stays "ExcludeX".
                if (sName.StartsWith("m_")) sName = sName.Substring(2);
                sName = sName.TrimStart('_');
                int i = 0;
                while (i < sName.Length && char.IsLower(sName[i])) i++;
                // An all-lower-case name is kept whole rather than emptied.
                if (i < sName.Length) sName = sName.Substring(i);
                List<FieldInfo> oList;
                if (!oFields.TryGetValue(sName, out oList)) oFields[sName] = oList = new List<FieldInfo>();
                oList.Add(oField);
            }
            return s_oSettingFields = oFields;
        }

        private static bool TryConvertSetting(string sValue, Type oType, out object oValue)
        {
            oValue = null;
            // Only format, argument and overflow exceptions become false;
            // ArgumentOutOfRangeException from the RGB parser counts as an ArgumentException.
            try
            {
                // Nullable targets convert as their underlying type, so int? takes "5" like int.
                Type oUnderlying = Nullable.GetUnderlyingType(oType) ?? oType;
                // Numbers and dates below use the invariant culture, so "1.5" always has a dot;
                // enum names match without case.
                if (oType == typeof(string)) oValue = sValue;
                else if (oUnderlying == typeof(bool))
                {
                    bool b;
                    // Accepts "true" or "false" in any case, or an integer: "1" gives true, "0"
                    // false, and "yes" fails int.Parse and is rejected.
                    oValue = bool.TryParse(sValue, out b) ? b : int.Parse(sValue, CultureInfo.InvariantCulture) != 0;
                }
                else if (oUnderlying.IsEnum) oValue = Enum.Parse(oUnderlying, sValue, true);
                else if (oUnderlying == typeof(Color)) oValue = sValue.Contains(",") ? GetColorFromRGBValues(sValue) : Color.FromName(sValue);
                else if (oType == typeof(List<string>)) oValue = GetListFromDelimitedString(sValue, ",;");
                else if (oType == typeof(List<int>)) oValue = GetIntListFromDelimitedString(sValue, ",;");
                else if (oUnderlying.IsPrimitive || oUnderlying == typeof(decimal) || oUnderlying == typeof(DateTime))
                    oValue = Convert.ChangeType(sValue, oUnderlying, CultureInfo.InvariantCulture);
                else return false;
                return true;
            }
            catch (FormatException) { return false; }
            catch (ArgumentException) { return false; }
            catch (OverflowException) { return false; }
        }
    }
}
