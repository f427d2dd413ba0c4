using System;
using System.Collections.Generic;
using System.Resources;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// An enum value as a list or combo box shows it: its text is the resource "EnumName_Member" of the given set
    /// (ClientFilter_ShowActive, GeneralYesNoChanges_No ...), or the member's own name where the set has none.
    /// </summary>
    public class EnumUIWrapper<T> where T : struct
    {
        private readonly ResourceManager m_oResources;

        public EnumUIWrapper(T value, ResourceManager resources)
        {
            Value = value;
            m_oResources = resources;
        }

        public T Value { get; private set; }

        public static explicit operator T(EnumUIWrapper<T> wrapper)
        {
            return wrapper.Value;
        }

        /// <summary>One wrapper for each distinct value of the enum, in value order.</summary>
        public static List<EnumUIWrapper<T>> GetValues(ResourceManager resources)
        {
            List<EnumUIWrapper<T>> values = new List<EnumUIWrapper<T>>();
            HashSet<T> seen = new HashSet<T>();
            foreach (T value in Enum.GetValues(typeof(T)))
            {
                if (seen.Add(value))
                    values.Add(new EnumUIWrapper<T>(value, resources));
            }
            return values;
        }

        public override string ToString()
        {
            string name = Value.ToString();
            string text = m_oResources == null ? null : m_oResources.GetString(typeof(T).Name + "_" + name);
            return string.IsNullOrEmpty(text) ? name : text;
        }
    }
}
