using System.Text;
using System.Xml;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary.Quotation
{
    public class SpecialOrderStatusList : WELLERIABinarySerializationList<SpecialOrderStatusDynamic>
    {
        private const short m_iBinarySerializeVersion = 1;

        /// <summary>
        /// Returns the first status flagged final; if several are flagged, later ones are never
        /// returned. Null when none is.
        /// </summary>
        public SpecialOrderStatusDynamic FinalStatus
        {
            get
            {
                foreach (var oData in this)
                    // find the status labeled with the flag
                    if (oData.IsFinal)
                        return oData;

                return null;
            }
        }

        public string FinalStatusName
        {
            get
            {
                foreach (var oData in this)
                    // find the status labeled with the flag
                    if (oData.IsFinal)
                        return oData.Name;
                // Falls back to "Unknown" instead of null when no status is final.
                return "Unknown";
            }
        }

        public int FinalStatusID
        {
            get
            {
                foreach (var oData in this)
                    // find the status labeled with the flag
                    if (oData.IsFinal)
                        return oData.ID;
                // Returns 0 when no status is final, which cannot be told apart from a real status
                // with ID 0.
                return 0;
            }
        }

        public bool IsFinal(int ID)
        {
            // iterate over the list of items looking for a match on the ID column
            foreach (var oData in this)
                // we found a final match so true is returned
                if (oData.ID == ID && oData.IsFinal)
                    return true;
            return false;
        }

        public bool IsFinal(string Name)
        {
            // Name matching lowercases both sides with the current culture; a null Name throws
            // here, and a null status name throws in the loop.
            var sName = Name.ToLower();

            // iterate over the list of items looking for a match on the name column
            foreach (var oData in this)
                // we found a final match so true is returned
                if (oData.Name.ToLower() == sName && oData.IsFinal)
                    return true;
            return false;
        }

        /// <summary>
        /// Returns the first status with that ID, or null.
        /// </summary>
        public SpecialOrderStatusDynamic FindSpecialOrderStatus(int ID)
        {
            SpecialOrderStatusDynamic oData = null;

            // iterate over the list of items looking for a match on the ID column
            foreach (var oDatum in this)
                // we found a match so the status is returned
                if (oDatum.ID == ID)
                {
                    oData = oDatum;
                    break;
                }

            return oData;
        }

        public SpecialOrderStatusDynamic FindSpecialOrderStatus(string Name)
        {
            SpecialOrderStatusDynamic oData = null;
            var sName = Name.ToLower();

            // iterate over the list of items looking for a match on the name column
            foreach (var oDatum in this)
                // we found a match so the status is returned
                if (oDatum.Name.ToLower() == sName)
                {
                    oData = oDatum;
                    break;
                }

            return oData;
        }

        public int FindSpecialOrderID(string Name)
        {
            // Returns -1 when no name matches, unlike FinalStatusID and DefaultStatusID, which
            // fall back to 0.
            var iReturn = -1;
            var sName = Name.ToLower();

            // iterate over the list of items looking for a match on the name column
            foreach (var oData in this)
                // we found a match so its ID is returned
                if (oData.Name.ToLower() == sName)
                {
                    iReturn = oData.ID;
                    break;
                }

            return iReturn;
        }

        public string FindSpecialOrderName(int ID)
        {
            var sReturn = "Unknown";

            // iterate over the list of items looking for a match on the ID column
            foreach (var oData in this)
                // we found a match so its name is returned
                if (oData.ID == ID)
                {
                    sReturn = oData.Name;
                    break;
                }

            return sReturn;
        }

        /// <summary>
        /// First status whose DefaultFor equals the type, or null; no check ensures one default per
        /// type.
        /// </summary>
        public SpecialOrderStatusDynamic DefaultStatus(SpecialOrderTypes eType)
        {
            foreach (var oData in this)
                // find the status that is the default for the type
                if (oData.DefaultFor == eType)
                    return oData;

            return null;
        }

        public int DefaultStatusID(SpecialOrderTypes eType)
        {
            var iReturn = 0;

            // iterate over the list of items looking for a match on the default type
            foreach (var oData in this)
                // we found a match so its ID is returned
                if (oData.DefaultFor == eType)
                {
                    iReturn = oData.ID;
                    break;
                }

            return iReturn;
        }

        protected override short BinarySerializeVersion => m_iBinarySerializeVersion;

        protected override System.Type ChildObjectType => typeof(SpecialOrderStatusDynamic);

        public string GetSerialization()
        {
            var xmlOutput = new StringBuilder();
            var xw = XmlWriter.Create(xmlOutput, XmlSettingHelper.GetSettings());

            xw.WriteStartElement("SpecialOrderStatusList");

            foreach (var specialOrderStatusDynamic in this) xw.WriteRaw(specialOrderStatusDynamic.GetSerialization());

            xw.WriteEndElement();

            xw.Flush();
            xw.Close();

            return xmlOutput.ToString();
        }
    }
}
