/*
 * Attaches a display text to enum members and converts between members and those texts by
 * reflection, falling back to the member name in both directions.
 */
using System;
using System.Reflection;

namespace ZALDETIA.CommonLibrary.Scheduling
{
    public class EnumDescriptionAttribute : Attribute
    {
        public EnumDescriptionAttribute(string strDescription)
        {
            Description = strDescription;
        }

        public string Description
        {
            get;
            private set;
        }

        /// <summary>
        /// Looks up the member by the name ToString gives; a combined flags value or an undefined
        /// number such as 7 yields a name with no matching member, so the plain ToString text is
        /// returned. Only attributes declared directly on the member count.
        /// </summary>
        public static string ToDescriptionString(Enum val) 
        {
            var attributes = val.GetType().GetMember(val.ToString());
            if (attributes != null && attributes.Length > 0)
            {
                var DescriptionAttributes = attributes[0].GetCustomAttributes(typeof(EnumDescriptionAttribute), false); 
                if (DescriptionAttributes != null && DescriptionAttributes.Length > 0)
                {
                    return ((EnumDescriptionAttribute)DescriptionAttributes[0]).Description;
                }
            }

            return val.ToString();
        }

        public static T GetValueFromDescription<T>(string description)
        {
            var type = typeof(T);
            if (!type.IsEnum)
            {
                throw new InvalidOperationException();
            }

            // A member with a description matches only that text, compared case-sensitively; a
            // member without one matches its name. Attributed members asked for by name fall
            // through to Enum.IsDefined and Enum.Parse below, so for a member Open described as
            // "Open Order" both strings return Open.
            foreach (var field in type.GetFields())
            {
                var attributes = field.GetCustomAttribute(typeof(EnumDescriptionAttribute)) as EnumDescriptionAttribute;
                if (attributes != null)
                {
                    if (attributes.Description == description)
                    {
                        return (T)field.GetValue(null);
                    }
                }
                else
                {
                    if (field.Name == description)
                    {
                        return (T)field.GetValue(null);
                    }
                }
            }

            if (Enum.IsDefined(typeof(T), description))
            {
                return (T)Enum.Parse(type, description);
            }

            throw new ArgumentException("Not found.", "description");
        }
    }
}
