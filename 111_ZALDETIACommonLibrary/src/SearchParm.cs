/*
 * Holds one search criterion: display name, field name, value, SP value name and the field's Type,
 * each exposed as a plain get/set property. SearchParmList is a List of them with nothing added.
 */
using System;
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class SearchParm
    {
        private string sDisplayName;
        private string sFieldName;
        private string sValue;
        private string sSPValueName;
        private Type tFieldType;

        /// <summary>
        /// Value starts as an empty string, while every other field starts as null.
        /// </summary>
        public SearchParm()
        {
            this.sValue = "";
        }

        public string DisplayName
        {
            set { sDisplayName = value; }
            get { return sDisplayName; }
        }
        public string FieldName
        {
            set { sFieldName = value; }
            get { return sFieldName; }
        }
        public string Value
        {
            set { sValue = value; }
            get { return sValue; }
        }
        public string SPValueName
        {
            set { sSPValueName = value; }
            get { return sSPValueName; }
        }
        public Type FieldType
        {
            set { tFieldType = value; }
            get { return tFieldType; }
        }
    }

    public class SearchParmList : List<SearchParm>
    {
    }
}
