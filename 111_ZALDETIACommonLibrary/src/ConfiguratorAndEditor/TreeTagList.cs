using System;
using System.Collections;
using System.Xml;
using ZALDETIA.CommonLibrary;


namespace ZALDETIA.CommonLibrary.ConfiguratorAndEditor
{
    /// <summary>
    /// A list of tree tags. Basically an array list with a typesafe 
    /// indexer and serialization functions.
    /// </summary>
    public class TreeTagList : ArrayList
    {

        // Serialization version indicator
        private const int SerializationVersion = 1;



        /// <summary>
        /// typesafe indexer
        /// </summary>
        public new TreeTag this[int indexin]
        {
            get
            {
                // Throws an InvalidCastException if a non-TreeTag object was added through the
                // untyped ArrayList methods.
                return ((TreeTag)base[(int)indexin]);
            }
            set
            {
                base[indexin] = value;
            }
        }

        /// <summary>
        /// Retrieves all of the tree tags in the
        /// list one by one by serializing them
        /// and sending them out in an XML wrapper
        /// </summary>
        /// <returns></returns>
        public string GetSerialization()
        {
            System.Text.StringBuilder sb = new System.Text.StringBuilder();
            using (XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings()))
            {
                writer.WriteStartElement("TreeTags");
                // The version is written as an attribute but LoadSerialization never reads it.
                writer.WriteAttributeString("Version", SerializationVersion.ToString());

                for (int i = 0; i < this.Count; i++)
                {
                    TreeTag t = this[i];
                    writer.WriteRaw(t.GetSerialization());
                }
                writer.WriteEndElement();

                writer.Flush();
                writer.Close();

            }
            return sb.ToString();
        }

        /// <summary>
        /// Takes the serialized data and 
        /// sets up all of the tree tags from 
        /// that data
        /// </summary>
        /// <param name="serializedData"></param>
        public void LoadSerialization(string serializedData)
        {
            XmlDocument xd = new XmlDocument();
            xd.LoadXml(serializedData);
            foreach (XmlNode node in xd.DocumentElement.ChildNodes)
            {
                TreeTag item = new TreeTag();
                item.LoadSerialization(node);
                Add(item);
            }
        }
    }


}
