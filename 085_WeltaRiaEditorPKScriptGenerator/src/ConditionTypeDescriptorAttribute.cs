/*
 * Attaches a VB and a C# description string to enum fields and reads them back by reflection.
 * GetAttribute finds the field named by a value's ToString and returns that field's attribute.
 * GetFieldDescriptors pairs every value of an enum type with its attribute, so each value must be
 * a single named field.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;

namespace WeltaRiaEditor.PKScriptGenerator
{
    [AttributeUsage(AttributeTargets.Field, AllowMultiple = false)]
    public class ConditionTypeDescriptorAttribute : Attribute
    {
        public static ConditionTypeDescriptorAttribute GetAttribute(object SourceObject)
        {
            // A field without the attribute gives null. A value whose ToString names no field,
            // such as an undefined number, makes GetField return null, and GetCustomAttribute then
            // throws.
            return (ConditionTypeDescriptorAttribute)Attribute.GetCustomAttribute(SourceObject.GetType().GetField(SourceObject.ToString()), typeof(ConditionTypeDescriptorAttribute));
        }

        public static KeyValuePair<ConditionTypes, ConditionTypeDescriptorAttribute>[] GetFieldDescriptors(Type EnumType)
        {
            List<KeyValuePair<ConditionTypes, ConditionTypeDescriptorAttribute>> Results = new List<KeyValuePair<ConditionTypes, ConditionTypeDescriptorAttribute>>();
            // Pairs come in Enum.GetValues order, sorted by value, and each value is cast to
            // ConditionTypes before its field is looked up.
            foreach (ConditionTypes en in Enum.GetValues(EnumType))
            {
                Results.Add(new KeyValuePair<ConditionTypes, ConditionTypeDescriptorAttribute>(en, GetAttribute(en)));
            }
            return Results.ToArray();
        }

        public ConditionTypeDescriptorAttribute(string NewVBDescription, string NewCSharpDescription)
        {
            this.VBDescription = NewVBDescription;
            this.CSharpDescription = NewCSharpDescription;
        }

        private string sVBDescription = "";
        public string VBDescription
        {
            get
            {
                return sVBDescription;
            }
            protected set
            {
                if (sVBDescription != value)
                {
                    sVBDescription = value;
                }
            }
        }

        private string sCSharpDescription = "";
        public string CSharpDescription
        {
            get
            {
                return sCSharpDescription;
            }
            protected set
            {
                if (sCSharpDescription != value)
                {
                    sCSharpDescription = value;
                }
            }
        }

    }
}
