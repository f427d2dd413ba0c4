/*
 * Holds one limitation record (message, level and type) and converts it to and from XML and a
 * compact binary stream. There are two XML shapes. DetermineLevels and LoadSerialization read
 * lowercase elements whose level and type are integers. GetSerialization writes PascalCase
 * elements, and LoadSerializationSingle reads those back. The binary methods write level, type and
 * message as strings, and the load methods read them back in that same order.
 */
namespace WeltaRia
{
    using System;
    using System.Collections.Generic;
    using System.Dynamic;
    using System.IO;
    using System.Linq;
    using System.Text;
    using System.Xml;
    using WeltaRia.WebCommon;

    /// <summary>
    /// Limitation Object for Update PK content
    /// </summary>
    public class LimitationForUpdatePK : System.MarshalByRefObject, ZALDETIA.CommonLibrary.IWTSBinarySerialization
    {
        // SERIALIZATION METHODS
        private const int SerializationVersion = 1;
        private string message = null;
        private LimitationTypes limitationtype;
        private LimitationLevels limitationlevel;

        /// <summary>
        /// Bare
        /// </summary>
        public LimitationForUpdatePK()
        {
        }

        /// <summary>
        /// Returning null from a MarshalByRefObject gives the remoting lease an infinite lifetime,
        /// so a remote proxy to this object is never collected for lease expiry.
        /// </summary>
        public override object InitializeLifetimeService()
        {
            return null;
        }

        /// <summary>
        /// Language independent message
        /// </summary>
        public string Message 
        {
            get { return message; } 
            set { message= value;}
        }

        /// <summary>
        /// Limitation Type.  Tells what kind
        /// </summary>
        public LimitationTypes LimitationType
        {
            get { return this.limitationtype; }
            set { this.limitationtype = value; }
        }

        /// <summary>
        /// How bad is it?
        /// </summary>
        public LimitationLevels LimitationLevel 
        {
            get { return this.limitationlevel; }
            set { this.limitationlevel = value; }
        }
        
        /// <summary>
        /// Only ever sets the flags to true and never clears them, so the caller must initialise
        /// both. A null or empty string leaves them untouched. For example, levels 3 and 1 in the
        /// XML set both flags.
        /// </summary>
        public static void DetermineLevels(string limitationsXML, ref bool hasAnySoft, ref bool hasAnyHard)
        {
            if (!String.IsNullOrEmpty(limitationsXML))
            {
                XmlReaderSettings xrs = new XmlReaderSettings();
                // Fragment conformance accepts several top-level elements with no single root, as
                // in a concatenation of limitation records.
                xrs.ConformanceLevel = ConformanceLevel.Fragment;
                XmlReader xr = XmlReader.Create(new StringReader(limitationsXML), xrs);

                // ReadToFollowing finds matches at any depth. ReadElementContentAsInt moves past
                // the element, so the loop advances to the next match. Non-integer content throws.
                while (xr.ReadToFollowing("limitationlevel"))
                {
                    if (xr.ReadElementContentAsInt() == 3) // Soft
                        hasAnySoft = true;
                    else
                        hasAnyHard = true;
                }
            }
        }

        /// <summary>
        /// Loads a list of limitations from XML
        /// </summary>
        /// <param name="sXML"></param>
        /// <returns></returns>
        public static List<LimitationForUpdatePK> LoadSerialization(string sXML)
        {
            List<LimitationForUpdatePK> limitations = new List<LimitationForUpdatePK>();
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(sXML);

            LimitationForUpdatePK temp;
            XmlNode currentNode;

            // Each child of the root is one limitation and must contain message, limitationlevel
            // and limitationtype elements, because SelectSingleNode results are used without a
            // null check.
            foreach (XmlNode xNode in xmlDoc.DocumentElement.ChildNodes)
            {
                temp = new LimitationForUpdatePK();

                currentNode = xNode.SelectSingleNode("message");
                temp.Message = currentNode.InnerText;

                currentNode = xNode.SelectSingleNode("limitationlevel");
                // The cast does not check that the integer is a defined enum member, so unknown
                // numbers pass through unchanged.
                temp.LimitationLevel = (LimitationLevels)int.Parse(currentNode.InnerText);

                currentNode = xNode.SelectSingleNode("limitationtype");
                temp.LimitationType = (LimitationTypes)int.Parse(currentNode.InnerText);

                limitations.Add(temp);
            }

            return limitations;
        }

        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            // The using block disposes the writer, which flushes its buffered output into sb
            // before sb.ToString is read below.
            using (XmlWriter w = XmlWriter.Create(sb, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings()))
            {
                w.WriteStartElement("LimitationForUpdatePK");  // Limitation

                // A null or empty message writes no Message element. Loading that XML then leaves
                // the target's existing message unchanged.
                if (!String.IsNullOrEmpty(this.Message))
                {
                    w.WriteStartElement("Message");
                    w.WriteString(this.Message);
                    w.WriteEndElement();
                }

                w.WriteStartElement("LimitationLevel");
                // Writes the numeric value. Enum.Parse in LoadSerializationSingle accepts numeric
                // strings as well as names, so this round-trips.
                w.WriteString(((int)this.LimitationLevel).ToString());
                w.WriteEndElement();

                w.WriteStartElement("LimitationType");
                w.WriteString(((int)this.LimitationType).ToString());
                w.WriteEndElement();

                w.WriteEndElement(); // Limitation
            }
            return sb.ToString();
        }
        /// <summary>
        /// Load Serialization of a single limitation
        /// </summary>
        /// <param name="xml"></param>
        /// 
        public void LoadSerializationSingle(string xml)
        {
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(xml);

            // Matches only direct element children by name. Unknown names are ignored, and absent
            // elements keep the object's current values.
            foreach (XmlNode node in xmlDoc.DocumentElement.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Element)
                {
                    switch (node.Name)
                    {
                        case "Message":
                            message = node.InnerText;
                            break;
                        case "LimitationLevel":
                            this.LimitationLevel = (LimitationLevels)Enum.Parse(typeof(LimitationLevels), node.InnerText);
                            break;
                        case "LimitationType":
                            this.LimitationType = (LimitationTypes)Enum.Parse(typeof(LimitationTypes), node.InnerText);
                            break;
                    }
                }
            }
        }
        // Load To a Serialization Writer
        public byte[] GetBinarySerialization(SerializationWriter Writer, bool CalledFromParent)
        {

            //**START DATA AREA**
            Writer.Write(this.LimitationLevel.ToString());
            // The enums are written by name, unlike the XML form, which uses numbers.
            // LoadBinarySerialization must read these three strings in the same order.
            Writer.Write(this.LimitationType.ToString());
            Writer.Write(this.Message);
            //**END DATA AREA**


            return SerializationWriter.ReturnData(Writer, CalledFromParent);
        }
        // Overloaded call
        public byte[] GetBinarySerialization(SerializationWriter Writer)
        {
            // The overload taking a shared writer passes true, and the parameterless overload,
            // which creates its own writer, passes false. Both results come from
            // SerializationWriter.ReturnData.
            return GetBinarySerialization(Writer, true);

        }

        public byte[] GetBinarySerialization()
        {
            SerializationWriter writer = new SerializationWriter();
            return GetBinarySerialization(writer, false);
        }

        // Load from a SerializationReader
        public void LoadBinarySerialization(SerializationReader Reader, bool CalledFromParent)
        {
            // Reads in the write order: level, then type, then message. Enum.Parse turns the
            // stored names back into values and throws on an unrecognised string.
            this.LimitationLevel = (LimitationLevels)Enum.Parse(typeof(LimitationLevels), Reader.ReadString());
            this.LimitationType = (LimitationTypes)Enum.Parse(typeof(LimitationTypes), Reader.ReadString());
            this.Message = Reader.ReadString();
        }

        // Overloaded call
        public void LoadBinarySerialization(SerializationReader Reader)
        {
            LoadBinarySerialization(Reader, true);
        }

        // Overloaded call
        public void LoadBinarySerialization(byte[] data)
        {
            // Wraps the bytes in a fresh reader and passes false, matching the parameterless
            // GetBinarySerialization.
            LoadBinarySerialization(new SerializationReader(data), false);
        }

    }
}
