/*
 * Pairs a field ID with a string value and defines the two sentinel strings that mark a backend
 * NULL or an unanswered value, which NFRCHistoryLog turns into display text. It also defines two
 * marker attributes placed on NFRCFields enum members, whose static helpers read them through
 * reflection.
 */
using System;

namespace ZALDETIA.CommonLibrary
{
    public class NFRCFieldInfo
    {
        public string ID;
        public string Value;

        public const string NullBackendValue = "###NULL###";
        public const string UnansweredBackendValue = "###Unanswered###";

        public NFRCFieldInfo()
        {
            ID = null;
            Value = null;
        }

        public NFRCFieldInfo(string ID, string Value)
        {
            this.ID = ID;
            this.Value = Value;
        }

        public void SetData(string ID, string Value)
        {
            this.ID = ID;
            this.Value = Value;
        }
    }
    public class SqlDistinctInvalidAttribute : Attribute
    {
        private bool bSqlDistinctInvalid;

        public bool SqlDistinctInvalid()
        {
            return bSqlDistinctInvalid;
        }
        public SqlDistinctInvalidAttribute()
        {
            bSqlDistinctInvalid = true;
        }
        /// <summary>
        /// Finds the enum member by its name and reads the attribute without inheritance, returning
        /// false when it is absent. A value that is not a named member formats as a number, so
        /// GetMember finds nothing and the [0] index throws.
        /// </summary>
        public static bool SqlDistinctIsInvalid(NFRCFields eFieldName)
        {
            object[] attrs = typeof(NFRCFields).GetMember(eFieldName.ToString())[0].GetCustomAttributes(typeof(SqlDistinctInvalidAttribute), false);
            return (attrs.Length > 0) && ((SqlDistinctInvalidAttribute)attrs[0]).bSqlDistinctInvalid;
        }
    }
    public class IsValueTypeAttribute : Attribute
    {
        private bool bIsValueType;

        public bool IsValueType()
        {
            return bIsValueType;
        }
        public IsValueTypeAttribute()
        {
            bIsValueType = true;
        }
        /// <summary>
        /// Uses the same lookup; the flag is only ever set true in the constructor, so the result
        /// is true exactly when the member carries the attribute.
        /// </summary>
        public static bool IsValueType(NFRCFields eFieldName)
        {
            object[] attrs = typeof(NFRCFields).GetMember(eFieldName.ToString())[0].GetCustomAttributes(typeof(IsValueTypeAttribute), false);
            return (attrs.Length > 0) && ((IsValueTypeAttribute)attrs[0]).IsValueType();
        }
    }
}
