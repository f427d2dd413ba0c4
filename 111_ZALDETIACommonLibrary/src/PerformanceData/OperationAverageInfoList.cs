#region Using Directives



using System.Collections.Generic;

using System.Xml;

#endregion

namespace ZALDETIA.CommonLibrary.PerformanceData
{
    /// <summary>
    /// OperationAverageInfoList is a collection class for OperationAverageInfo objcets.
    /// </summary>
    public class OperationAverageInfoList : List<OperationAverageInfo>
    {
        /// <summary>
        /// Get a copy of this list.
        /// </summary>
        /// <returns></returns>
        public OperationAverageInfoList Clone()
        {
            // The new list holds the same OperationAverageInfo instances, so changing an item
            // through either list changes it in both.
            OperationAverageInfoList OTIL = new OperationAverageInfoList();
            foreach (OperationAverageInfo oTI in this)
                OTIL.Add(oTI);

            return OTIL;
        }
        /// <summary>
        /// Gets the serialization.
        /// </summary>
        /// <param name="oWriter">The o writer.</param>
        public void GetSerialization(System.Xml.XmlWriter oWriter)
        {
            oWriter.WriteStartElement("OperationAverageInfoList");

            foreach (OperationAverageInfo oTI in this)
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


            // Every child of the root is read as an OperationAverageInfo, and the results are
            // appended to the current contents.
            foreach (XmlNode node in oDoc.DocumentElement.ChildNodes)
            {
                OperationAverageInfo operationAverageInfo = new OperationAverageInfo();
                operationAverageInfo.LoadSerialization(node);
                Add(operationAverageInfo);
            }
        }

    }
}
