using System;
using System.Collections.Generic;
using RaptorDB;
using WeltaRia.WebCommon;
namespace WeltaRia.Data
{
    /// <summary>
    /// Stores keys as the fields joined by the 0x1D group separator, so the fields themselves must
    /// not contain that character.
    /// </summary>
    public class RaptorDataAccessStatic
    {
        const char mc_Delim = (char)0x1D;
        const string ms_DelimDisplay = "0x1D";

        /// <summary>
        /// The group comes first, then Attr1 through Attr3. For example, group G with a, b, c gives
        /// "G\x1Da\x1Db\x1Dc".
        /// </summary>
        const string ms_AttrbiuteKeyFormatThreeAttr = "{0}\u001D{1}\u001D{2}\u001D{3}";
        const string ms_AttributeKeyFormatTwoAttr = "{0}\u001D{1}\u001D{2}";
        const string ms_ValueFormatTwoColumn = "{0}\u001D{1}";

        const string ms_AttributeSchemaVersionKey = "FENMERO_RAPTOR_ATTRIBUTE_SCHEMA_VERSION";

         public static string LookupAttribute(ARaptorDBString oRaptorDB, RaptorDBAttributeSchemaVersion SchemaVer, string Attr1, string Attr2, string Attr3, string Group, DateTime EffectiveDate)
        {
            
           //when read, we should trim the trailing white space.

            if (SchemaVer >= RaptorDBAttributeSchemaVersion.Version1)
            {
                // From schema Version1 on, keys were stored with trailing spaces removed, so
                // lookups must trim them the same way or they will miss.
                Attr1 = (Attr1 == null ? null : Attr1.TrimEnd(' '));
                Attr2 = (Attr2 == null ? null : Attr2.TrimEnd(' '));
                Attr3 = (Attr3 == null ? null : Attr3.TrimEnd(' '));
                Group = (Group == null ? null : Group.TrimEnd(' '));
            }

            string sKey = string.Format(ms_AttrbiuteKeyFormatThreeAttr, Group, Attr1, Attr2, Attr3);
            byte[] sBinary;
            AttributeDataList sList = new AttributeDataList();
            // sBinary stays null when the key is absent, and the method then returns an empty
            // string.
            oRaptorDB.Get(sKey, out sBinary);
            string sResult = string.Empty;

            if (sBinary != null)
            {
                sList.LoadBinarySerialization(sBinary);
                foreach (AttributeData data in sList)
                {
                    // Takes the first entry effective on or before the date. This relies on the
                    // stored list being in descending date order.
                    if (data.EffectiveDate <= EffectiveDate)
                    {
                        sResult = data.Value;
                        break; //since the list is in descending date order stop here - no need to go any further.
                    }
                }
            }
            return sResult;
        }


        /// <summary>
        /// This lookup method will match only two columns
        /// </summary>
        /// <param name="Attr1"></param>
        /// <param name="Attr2"></param>
        /// <param name="Group"></param>
        /// <param name="oRaptorDB"></param>
        /// <returns></returns>
        public static IDictionary<string, string> LookupAttributeByAttribute1And2(ARaptorDBString oRaptorDB, RaptorDBAttributeSchemaVersion SchemaVer, string Attr1, string Attr2, string Group, DateTime EffectiveDate)
        {
            
            //when read, we should trim the trailing white space.

            if (SchemaVer >= RaptorDBAttributeSchemaVersion.Version1)
            {
                Attr1 = (Attr1 == null ? null : Attr1.TrimEnd(' '));
                Attr2 = (Attr2 == null ? null : Attr2.TrimEnd(' '));
                Group = (Group == null ? null : Group.TrimEnd(' '));
            }

            // The three-part key holds values encoded as "key\x1Dvalue" pairs.
            string sKey = string.Format(ms_AttributeKeyFormatTwoAttr, Group, Attr1, Attr2);
            byte[] sBinary;
            AttributeDataList sList = new AttributeDataList();
            oRaptorDB.Get(sKey, out sBinary);
            Dictionary<string, string> sResultList = new Dictionary<string, string>();
            if (sBinary != null)
            {
                sList.LoadBinarySerialization(sBinary);
                foreach (AttributeData data in sList)
                {
                    if (data.EffectiveDate <= EffectiveDate)
                    {
                        // Each value must contain the delimiter; without it, sValues[1] throws.
                        string[] sValues = data.Value.Split(mc_Delim);
                        string key = sValues[0];
                        string value = sValues[1];
                        // With the list newest first, the first entry for a key that is effective
                        // by the date wins and older ones are skipped.
                        if (!sResultList.ContainsKey(key))
                            sResultList.Add(key, value);
                    }
                }
            }
            return sResultList;
        }

        /// <summary>
        /// This method will return the version of the Attribute schema.
        /// </summary>
        /// <param name="RaptorDB"></param>
        /// <returns></returns>
        public static RaptorDBAttributeSchemaVersion GetSchemaVersion(ARaptorDBString RaptorDB)
        {
            //assume version 0 - i.e. no value.
            RaptorDBAttributeSchemaVersion sResult = RaptorDBAttributeSchemaVersion.Initial;
            string sValue;
            // A missing or empty value means Initial. A value that is not an enum name makes
            // Enum.Parse throw.
            RaptorDB.Get(ms_AttributeSchemaVersionKey, out sValue); //will return null if no value.
            if (!String.IsNullOrEmpty(sValue))
            {
                sResult = (RaptorDBAttributeSchemaVersion)System.Enum.Parse(typeof(RaptorDBAttributeSchemaVersion), sValue);
            }
            return sResult;
        }
    }
}
