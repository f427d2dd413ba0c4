/*
 * Turns enum members into display labels from their EnumDescription attribute, and ToList pairs
 * every member of an enum type with its label.
 */
using System;
using System.Reflection;
using System.Collections;
using System.Collections.Generic;

namespace ZALDETIA.TELDATORCore
{
    public static class EnumHelper
    {
        /// <summary>
        /// Return the attribute description
        /// </summary>
        public static string GetDescription(System.Enum value)
        {
            // Without RemoveBlanks, members lacking the attribute get their member name as label.
            return GetDescription(value, false);
        }

        public static string GetDescription(System.Enum value, bool RemoveBlanks)
        {
            if (value == null)
                throw new ArgumentNullException("value");

            String s_reval = value.ToString();

            // The value must be a defined member: for an undefined one such as (ComponentTypes)5,
            // ToString gives "5", GetField returns null and the next line throws
            // NullReferenceException.
            FieldInfo fi = value.GetType().GetField(value.ToString());
            EnumDescriptionAttribute[] attributes = (EnumDescriptionAttribute[])fi.GetCustomAttributes(
                    typeof(EnumDescriptionAttribute), false);

            // Only the first attribute is used; with RemoveBlanks, an undescribed member yields an
            // empty string.
            if (attributes != null && attributes.Length > 0)
                s_reval = attributes[0].Description;
            else if (RemoveBlanks == true)
                s_reval = "";

            return s_reval;
        }

        public static IList ToList(Type type)
        {
            return ToList(type, false);
        }

        public static IList ToList(Type type, bool RemoveBlanks)
        {
            if (type == null)
                throw new ArgumentNullException("type");

            ArrayList list = new ArrayList();
            Array enumValues = Enum.GetValues(type);

            foreach (Enum value in enumValues)
            {
                String s_descr = GetDescription(value, RemoveBlanks);

                // Empty labels are dropped, so ComponentTypes with RemoveBlanks lists only
                // LineComponent and RadiusComponent.
                if (s_descr.Length > 0)
                {
                    list.Add(new KeyValuePair<Enum, String>(value, s_descr));
                }
            }

            return list;
        }
    }
}
