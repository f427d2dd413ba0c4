#region Using Directives



using System.Collections.Generic;

using System.Xml;

#endregion

namespace ZALDETIA.CommonLibrary.PerformanceData
{
    /// <summary>
    /// The TimedInfoList is simply a collection of TimedInfo objects.
    /// </summary>
    public class TimedInfoList : List<TimedInfo>
    {
        /// <summary>
        /// Get a copy of this list.
        /// </summary>
        /// <returns></returns>
        public TimedInfoList Clone()
        {
            // The new list holds the same TimedInfo instances, so changing an item through either
            // list changes it in both.
            TimedInfoList TIL = new TimedInfoList();
            foreach (TimedInfo oTI in this)
                TIL.Add(oTI);

            return TIL;
        }
        /// <summary>
        /// Gets the serialization.
        /// </summary>
        /// <param name="oWriter">The o writer.</param>
        public void GetSerialization(System.Xml.XmlWriter oWriter)
        {
            oWriter.WriteStartElement("TimedInfoList");

            foreach (TimedInfo oTI in this)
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


            // Every child of the root is read as one TimedInfo, whatever its element name. Items
            // are appended to what the list already contains.
            foreach (XmlNode node in oDoc.DocumentElement.ChildNodes)
            {
                TimedInfo operationTimedInfo = new TimedInfo();
                operationTimedInfo.LoadSerialization(node);
                Add(operationTimedInfo);
            }
        }

    }
}
