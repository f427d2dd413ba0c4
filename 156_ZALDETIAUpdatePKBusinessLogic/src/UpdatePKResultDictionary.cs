using System;
using System.Collections.Generic;
using System.Text;

namespace ZALDETIA.UpdatePKBusinessLogic {
    #region UpdatePKResultDictionary

    /// <summary>
    /// Utility class for use by the UpdatePK method
    /// </summary>
    public class UpdatePKResultDictionary : Dictionary<Guid, UpdatePKResult>, ZALDETIA.CommonLibrary.IWTSBinarySerialization {
        #region IWTSBinarySerialization Members

        /// <summary>
        /// Binary serialize a UpdatePKResultDictionary object, write to the SerializationWriter, then return the serialized bytes
        /// </summary>
        /// <param name="Writer">SerializationWriter</param>
        /// <param name="CalledFromParent">A single binary serialization is 3 steps: new SerializationWriter(), GetBinarySerialization(writer), writer.GetResults(calledfromparent)</param>
        /// <returns>Serialized bytes for the current UpdatePKResultDictionary object</returns>
        public byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter Writer, bool CalledFromParent) {

            ((System.IO.BinaryWriter)Writer).Write(this.Count);
            // Entries are written as key then value, in enumeration order, after the count; the
            // loader reads them back in exactly this sequence.
            foreach (KeyValuePair<Guid, UpdatePKResult> pair in this) {
                Writer.Write(pair.Key);
                // Uses the value's single-argument overload so the nested result appends to the
                // same writer rather than returning its own bytes.
                pair.Value.GetBinarySerialization(Writer);
            }

            // CalledFromParent decides whether the collected bytes are returned here or left for
            // the outer caller to gather.
            return WeltaRia.WebCommon.SerializationWriter.ReturnData(Writer, CalledFromParent);
        }

        /// <summary>
        /// Binary serialize a UpdatePKResultDictionary object
        /// </summary>
        /// <param name="Writer">SerializationWriter</param>
        /// <returns>Binary serialized bytes for the UpdatePKResultDictionary object</returns>
        public byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter Writer) {
            return GetBinarySerialization(Writer, true);
        }

        /// <summary>
        /// Binary serialize a current UpdatePKResultDictionary object
        /// </summary>
        /// <returns>Binary serialized bytes for the UpdatePKResultDictionary object</returns>
        public byte[] GetBinarySerialization() {
            WeltaRia.WebCommon.SerializationWriter Writer = new WeltaRia.WebCommon.SerializationWriter();
            // Passing false makes this top-level call return the finished bytes itself.
            return GetBinarySerialization(Writer, false);
        }

        /// <summary>
        /// Load a serialized UpdatePKResultDictionary object
        /// </summary>
        /// <param name="Reader">SerializationReader</param>
        /// <param name="CalledFromParent">True if being called from parent routine</param>
        public void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader Reader, bool CalledFromParent) {
            // The count comes first; a stream written with a different layout will misread every
            // entry after it.
            int count = ((System.IO.BinaryReader)Reader).ReadInt32();
            for (int i = 0; i < count; i++) {
                Guid key = Reader.ReadGuid();
                UpdatePKResult result = new UpdatePKResult();
                result.LoadBinarySerialization(Reader);
                // Add throws on a duplicate key, and also when loading into a dictionary that
                // already holds that key, since existing entries are not cleared.
                Add(key, result);
            }
        }

        /// <summary>
        /// Load a serialized UpdatePKResultDictionary object
        /// </summary>
        /// <param name="Reader">SerializationReader</param>
        public void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader Reader) {
            LoadBinarySerialization(Reader, true);
        }

        /// <summary>
        /// Load a binary serialized UpdatePKResultDictionary object
        /// </summary>
        /// <param name="data">Binary serialized bytes</param>
        public void LoadBinarySerialization(byte[] data) {
            // A fresh reader over the whole byte array, so this overload only suits data produced
            // by the parameterless GetBinarySerialization.
            LoadBinarySerialization(new WeltaRia.WebCommon.SerializationReader(data), false);
        }

        /// <summary>
        /// Return the xml serialization of this UpdatePKResultDictionary (<UpdatePKResultDictionary><UpdatePKResult Guid=".."> ... </UpdatePKResult><UpdatePKResult Guid=".."> ...</UpdatePKResult> ... </UpdatePKResultDictionary>
        /// </summary>
        public string GetSerialization() {
            StringBuilder Builder = new StringBuilder();
            using (System.Xml.XmlWriter xWriter = System.Xml.XmlWriter.Create(Builder, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings())) {

                xWriter.WriteStartElement("UpdatePKResultDictionary");
                foreach (KeyValuePair<Guid, UpdatePKResult> pair in this) {
                    xWriter.WriteStartElement("UpdatePKResult");
                    xWriter.WriteAttributeString("Guid", pair.Key.ToString());
                    // The value's XML is inserted unescaped, so it must already be well-formed for
                    // the document to parse on load.
                    xWriter.WriteRaw(pair.Value.GetSerialization());
                    xWriter.WriteEndElement();
                }
                xWriter.WriteEndElement();

            }

            return Builder.ToString();
        }

        /// <summary>
        /// Load a serialized UpdatePKResultDictionary from a <UpdatePKResultDictionary><UpdatePKResult Guid=".."> ... </UpdatePKResult><UpdatePKResult Guid=".."> ...</UpdatePKResult> ... </UpdatePKResultDictionary>
        /// </summary>
        /// <param name="xml">Serialized xml</param>
        public void LoadSerialization(string xml) {
            System.Xml.XmlDocument Doc = new System.Xml.XmlDocument();
            Doc.LoadXml(xml);

            // Comments, whitespace and elements of other names under the root are skipped.
            foreach(System.Xml.XmlNode node in Doc.DocumentElement.ChildNodes ) {
                if (node.NodeType == System.Xml.XmlNodeType.Element && node.Name == "UpdatePKResult") {
                    // A missing Guid attribute throws a null reference, and a malformed value
                    // throws a FormatException.
                    Guid key = new Guid(node.Attributes["Guid"].Value);
                    UpdatePKResult result = new UpdatePKResult();
                    result.LoadSerialization(node.InnerXml);
                    // As with the binary load, a repeated Guid throws and existing entries are
                    // kept.
                    Add(key, result);
                }
            }
            
        }

        #endregion

    }

    #endregion

}
