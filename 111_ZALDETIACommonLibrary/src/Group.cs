/*
 * Describes a user group with an ID, a display name, a description, a security level and a block
 * of security XML, and converts it to and from an XML string; GroupList is an ArrayList whose
 * indexer returns items typed as Group.
 */
using System;
using System.Text;
using System.Xml;


namespace ZALDETIA.CommonLibrary
{

    public class Group
    {

        public Guid GroupID;

        /// <summary>
        /// Used to store the name of the group. The name is a friendly string that 
        /// is shown to the users. It may contain spaces and other characters (apostrophe, etc).
        /// </summary>
        public string Name;


        /// <summary>
        /// Stored as XML markup, not text: GetSerialization inserts it unescaped and the loader
        /// reads it back with InnerXml, so it must be a well-formed fragment for the round trip to
        /// work.
        /// </summary>
        public string SecurityXML;

        public string Description;

        public int SecurityLevel;

        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            writer.WriteStartElement("Group");

            writer.WriteStartElement("Description");
            writer.WriteString(this.Description);
            writer.WriteEndElement();

            writer.WriteStartElement("GroupID");
            writer.WriteString(this.GroupID.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("Name");
            writer.WriteString(this.Name);
            writer.WriteEndElement();

            writer.WriteStartElement("SecurityLevel");
            // Written with the current culture's integer format and read back with int.Parse.
            writer.WriteString(this.SecurityLevel.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("SecurityXML");
            writer.WriteRaw(this.SecurityXML);
            writer.WriteEndElement();

            writer.WriteEndElement(); // Group

            writer.Flush();
            writer.Close();
            return sb.ToString();

        }

        public void LoadSerialization(string serializedData)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serializedData);
            XmlNode rootNode = doc.DocumentElement;
            this.LoadSerialization(rootNode);
        }

        public void LoadSerialization(XmlNode rootNode)
        {
            // Each element is looked up as a direct child; a missing one throws when InnerText is
            // read.
            Description = rootNode.SelectSingleNode("Description").InnerText;
            GroupID = new Guid(rootNode.SelectSingleNode("GroupID").InnerText);
            Name = rootNode.SelectSingleNode("Name").InnerText;
            SecurityLevel = int.Parse(rootNode.SelectSingleNode("SecurityLevel").InnerText);
            SecurityXML = rootNode.SelectSingleNode("SecurityXML").InnerXml;
        }
    }


    public class GroupList : System.Collections.ArrayList
    {
        /// <summary>
        /// The typed getter casts, so an item that is not a Group, added through the untyped Add,
        /// throws InvalidCastException when read here.
        /// </summary>
        public new Group this[int indexin]
        {
            get
            {
                return (Group)(base[indexin]);
            }
            set
            {
                base[indexin] = value;
            }
        }
    }
}
