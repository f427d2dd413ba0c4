/*
 * Groups training areas in a list that serializes to and from XML, and to binary through its
 * WELLERIABinarySerializationList base. TrainingData wraps that list together with display
 * settings. Whether anything is worth showing is decided bottom-up: TrainingData asks the list,
 * and the list asks each TrainingArea.
 */
using System;
using System.Xml;
using WeltaRia.WebCommon;
using System.IO;

namespace ZALDETIA.CommonLibrary
{
    public class TrainingAreaList : WELLERIABinarySerializationList<TrainingArea>
    {
        private const short m_iBinarySerializeVersion = 1;

        /// <summary>
        /// Returns true as soon as one area reports displayable data. An empty list gives false.
        /// </summary>
        public bool HasDataForDisplay()
        {
            if (this.Count > 0)
            {
                foreach (TrainingArea oArea in this)
                {
                    if (oArea.HasDataForDisplay())
                    {
                        return true;
                    }
                }
            }
            return false;
        }

        public string GetSerialization()
        {
            System.Text.StringBuilder stringWriter = new System.Text.StringBuilder();
            System.Xml.XmlWriterSettings settings = new XmlWriterSettings();
            // Produces indented output with no XML declaration, so the returned string can be
            // embedded in another document as a fragment.
            settings.Indent = true;
            settings.OmitXmlDeclaration = true;

            System.Xml.XmlWriter myXmlTextWriter = System.Xml.XmlWriter.Create(stringWriter, settings);

            this.GetSerialization(myXmlTextWriter);

            //flush and close the stream
            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();

            return (stringWriter.ToString());
        }

        /// <summary>
        /// Writes into the caller's writer without flushing or closing it, so this list can be
        /// nested inside a larger document.
        /// </summary>
        public void GetSerialization(System.Xml.XmlWriter myXmlTextWriter)
        {
            //open tag
            myXmlTextWriter.WriteStartElement("TrainingAreaList");

            //write out the xml
            foreach (TrainingArea oTrainingArea in this)
            {
                //loop through each TrainingArea and write out the xml data
                oTrainingArea.GetSerialization(myXmlTextWriter);
            }

            //close tag
            myXmlTextWriter.WriteEndElement();

        }

        public void LoadSerialization(string sXML)
        {
            // A null or empty string leaves the list unchanged instead of letting LoadXml throw.
            if (sXML == null || sXML.Length == 0)
            {
                return;
            }

            System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
            doc.LoadXml(sXML);

            //root node
            System.Xml.XmlNode node = doc.DocumentElement;

            this.LoadSerialization(node);
        }

        /// <summary>
        /// Appends one TrainingArea per child of Node and keeps existing entries. A null node is
        /// ignored.
        /// </summary>
        public void LoadSerialization(System.Xml.XmlNode Node)
        {
            if (Node == null)
            {
                return;
            }

            //loop through each node and load Training Area objects
            foreach (System.Xml.XmlNode node in Node.ChildNodes)
            {
                //instantiate the TrainingArea object
                TrainingArea oTrainingArea = new TrainingArea();

                //send in xml node and have object load itself up
                oTrainingArea.LoadSerialization(node);

                //add the training area to the training Area collection
                this.Add(oTrainingArea);
            }

        }

        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(TrainingArea); }
        }

    }

    public class TrainingData
    {
        public TrainingAreaList Areas { get; set; }
        public string DefaultEmail { get; set; }
        public string TrainingTitle { get; set; }
        public string ApplicationPath { get; set; }


        /// <summary>
        /// Returns false when Areas is null or has nothing to display.
        /// </summary>
        public bool HasDataForDisplay()
        {
            if (Areas != null && Areas.HasDataForDisplay())
            {
                return true;
            }
            return false;
        }

    }


}
