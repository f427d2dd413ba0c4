#region Using Directives



using System.Collections.Generic;

using System.Xml;

#endregion

namespace ZALDETIA.CommonLibrary.PerformanceData
{
    /// <summary>
    /// The PreferenceTotalsInfoList is collection of the PreferenceTotalsInfo.
    /// </summary>
    public class PreferenceTotalsInfoList : List<PreferenceTotalsInfo>
    {
        /// <summary>
        /// Get a copy of this list.
        /// </summary>
        /// <returns></returns>
        public PreferenceTotalsInfoList Clone()
        {
            // The new list holds the same PreferenceTotalsInfo instances, so changing an item
            // through either list changes it in both.
            PreferenceTotalsInfoList PTIL = new PreferenceTotalsInfoList();
            foreach (PreferenceTotalsInfo PTI in this)
                PTIL.Add(PTI);

            return PTIL;
        }
        /// <summary>
        /// Gets the serialization.
        /// </summary>
        /// <param name="oWriter">The o writer.</param>
        public void GetSerialization(System.Xml.XmlWriter oWriter)
        {
            oWriter.WriteStartElement("PreferenceTotalsInfoList");

            foreach (PreferenceTotalsInfo oTI in this)
            {
                oTI.GetSerialization(oWriter);
            }

            oWriter.WriteEndElement();
        }
        /// <summary>
        /// Loads the serialization.
        /// </summary>
        /// <param name="sXML">The s XML.</param>
        public void LoadSerialization(string sXML)
        {
            XmlDocument oDoc = new XmlDocument();
            oDoc.LoadXml(sXML);


            // Each child of the root becomes one PreferenceTotalsInfo. Loading appends to the list
            // instead of replacing its contents.
            foreach (XmlNode node in oDoc.DocumentElement.ChildNodes)
            {
                PreferenceTotalsInfo operationPreferenceTotalsInfo = new PreferenceTotalsInfo();
                operationPreferenceTotalsInfo.LoadSerialization(node);
                Add(operationPreferenceTotalsInfo);
            }
        }

    }
}
