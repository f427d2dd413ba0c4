/*
 * Holds one named value change (the text before, the text after, and an optional flag about the
 * old value) and converts it to and from two forms. One form is an XML element written with
 * XmlWriter and read with XmlDocument; the other is a binary form written through the base class's
 * SerializationWriter hooks. The XML pair and the binary pair are independent, and each load
 * method must read what its matching write method emits.
 */
using System.Text;
using System.Xml;
using System;

namespace ZALDETIA.CommonLibrary
{
    [Serializable()]
    public class AttributeChange : WELLERIABinarySerialization
    {
        public const string SerializationName = "AttributeChange";
        public const int SerializationVersion = 1;

        public string Name { get; set; }
        public string OldValue { get; set; }
        public string NewValue { get; set; }
        public bool? OldValueEditable { get; set; }

        /// <summary>
        /// Every string starts empty so that GetSerialization can read their lengths;
        /// OldValueEditable stays null, meaning not known.
        /// </summary>
        public AttributeChange()
        {
            Name = string.Empty;
            OldValue = string.Empty;
            NewValue = string.Empty;
            OldValueEditable = null;
        }

        /// <summary>
        /// OldValueEditable keeps its default null here, so its XML element is written with empty
        /// text.
        /// </summary>
        public AttributeChange(string name, string oldValue, string newValue)
        {
            Name = name;
            OldValue = oldValue;
            NewValue = newValue;
        }

        public AttributeChange(string name, string oldValue, string newValue, bool oldValueEditable)
        {
            Name = name;
            OldValue = oldValue;
            NewValue = newValue;
            OldValueEditable = oldValueEditable;
        }

        public string GetSerialization()
        {
            XmlWriterSettings setting = XmlSettingHelper.GetSettings();
            System.Text.StringBuilder sb = new System.Text.StringBuilder();
            using (XmlWriter w = XmlWriter.Create(sb, setting))
            {
                w.WriteStartElement(SerializationName);

                // An empty string produces no element, and LoadSerialization leaves a property
                // untouched when its element is absent, so on load an empty value comes back as
                // whatever the target object already held.
                if (Name.Length > 0)
                {
                    w.WriteStartElement("Name");
                    w.WriteString(Name);
                    w.WriteEndElement();
                }
                if (OldValue.Length > 0)
                {
                    w.WriteStartElement("OldValue");
                    w.WriteString(OldValue);
                    w.WriteEndElement();
                }
                // This element is always written. A null OldValueEditable gives an empty string
                // from Nullable ToString, so the element is empty; true or false give "True" or
                // "False".
                w.WriteStartElement("OldValueEditable");
                w.WriteString(OldValueEditable.ToString());
                w.WriteEndElement();

                if (NewValue.Length > 0)
                {
                    w.WriteStartElement("NewValue");
                    w.WriteString(NewValue);
                    w.WriteEndElement();
                }
                w.WriteEndElement();
            }
            string retVal = sb.ToString();
            return retVal;
        }

        public void LoadSerialization(string xml)
        {

            XmlDocument xDoc = new System.Xml.XmlDocument();
            xDoc.LoadXml(xml);

            XmlElement parent = xDoc.DocumentElement;
            foreach (XmlNode oChildNode in parent.ChildNodes)
            {
                if (oChildNode.NodeType == XmlNodeType.Element)
                {
                    // Elements are matched by name, so their order in the XML does not matter and
                    // unknown elements are ignored.
                    switch (oChildNode.Name)
                    {
                        case "Name":
                            Name = oChildNode.InnerText;
                            break;
                        case "OldValue":
                            OldValue = oChildNode.InnerText;
                            break;
                        case "OldValueEditable":
                            // An empty element, as written for null, leaves OldValueEditable as it
                            // was. Any other text goes to Convert.ToBoolean, which accepts "True"
                            // or "False" in any letter case and throws FormatException otherwise.
                            if (!string.IsNullOrEmpty(oChildNode.InnerText))
                            {
                                OldValueEditable = Convert.ToBoolean(oChildNode.InnerText);
                            }
                            break;
                        case "NewValue":
                            NewValue = oChildNode.InnerText;
                            break;
                    }
                }
            }
        }

        #region Binary Serialization

        protected override byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter Writer, bool CalledFromParent)
        {
            //*****
            //NOTE:
            //When modifying this method, make any corresponding changes to the 
            //Load Method and change the serialization version number.
            //*****
            Writer.Write(Name);
            // The order Name, NewValue, OldValue must match the reads in LoadBinarySerialization
            // exactly, since the reader takes strings back by position only.
            Writer.Write(NewValue);
            Writer.Write(OldValue);
            return WeltaRia.WebCommon.SerializationWriter.ReturnData(Writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader Reader, bool CalledFromParent)
        {
            Name = Reader.ReadString();
            NewValue = Reader.ReadString();
            OldValue = Reader.ReadString();
        }

        #endregion
    }

}
