#region Using Directives



using System.Collections.Generic;

using System.Xml;

#endregion

namespace ZALDETIA.CommonLibrary.PerformanceData
{
    /// <summary>
    /// The OperationTotalsInfoList is a collection of the OperationTotalsInfo.
    /// </summary>
    public class OperationTotalsInfoList : List<OperationTotalsInfo>
    {
        /// <summary>
        /// Get a copy of this list.
        /// </summary>
        /// <returns></returns>
        public OperationTotalsInfoList Clone()
        {
            // The new list holds the same OperationTotalsInfo instances, so changing an item
            // through either list changes it in both.
            OperationTotalsInfoList OTIL = new OperationTotalsInfoList();
            foreach (OperationTotalsInfo oTI in this)
                OTIL.Add(oTI);

            return OTIL;
        }
        /// <summary>
        /// Gets the serialization.
        /// </summary>
        /// <param name="oWriter">The o writer.</param>
        public void GetSerialization(System.Xml.XmlWriter oWriter)
        {
            oWriter.WriteStartElement("OperationTotalsInfoList");

            foreach (OperationTotalsInfo oTI in this)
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


            // Each child of the root becomes one OperationTotalsInfo, and the results are appended
            // to the current contents.
            foreach (XmlNode node in oDoc.DocumentElement.ChildNodes)
            {
                OperationTotalsInfo operationTotalsInfo = new OperationTotalsInfo();
                operationTotalsInfo.LoadSerialization(node);
                Add(operationTotalsInfo);
            }
        }

    }
}
