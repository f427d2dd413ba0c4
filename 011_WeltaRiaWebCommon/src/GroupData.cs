using System;
using System.Text;
using System.Xml;

namespace WeltaRia.WebCommon
{
  /// <summary>
  /// Summary for a security group
  /// </summary>
  public class GroupData
  {
    /// <summary>
    /// Written as the Version attribute but never checked on load.
    /// </summary>
    private const int SerializationVersion = 1;
    private Guid m_GroupID;
    private string m_sGroupName;
    private string m_sSecurityXML;
    private string m_sDescription;
    private int m_SecurityLevel;

    public GroupData()
      : base()
    {
      this.m_GroupID = new Guid("00000000-0000-0000-0000-000000000000");
      this.m_sGroupName = "";
    }
    public override string ToString()
    {
      return (m_sGroupName);
    }

    public Guid GroupID
    {
      get { return m_GroupID; }
      set { m_GroupID = value; }
    }

    public String groupName
    {
      get { return m_sGroupName; }
      set { m_sGroupName = value; }
    }

    public String SecurityXML
    {
      get { return m_sSecurityXML; }
      set { m_sSecurityXML = value; }
    }

    public String Description
    {
      get { return m_sDescription; }
      set { m_sDescription = value; }
    }

    public int SecurityLevel
    {
      get { return m_SecurityLevel; }
      set { m_SecurityLevel = value; }
    }

    /// <summary>
    /// Serializes a list of groups
    /// </summary>
    /// <param name="sqlResult">list of groups</param>
    /// <returns>string containing the serialized list</returns>
    public string GetSerialization(GroupDataList sqlResult)
    {
      // Serialize sqlResult object to a string
      StringBuilder sb = new StringBuilder();
      XmlWriterSettings settings = new XmlWriterSettings();
      settings.Indent = true;
      settings.OmitXmlDeclaration = true;
      XmlWriter writer = XmlWriter.Create(sb, settings);
      // Root element for the xml string is "UserGroup"
      writer.WriteStartElement("UserGroup");
      writer.WriteAttributeString("Version", SerializationVersion.ToString());

      // iterate through sqlResult list
      foreach (GroupData dr in sqlResult)
      {
        // start of each item in the list
        writer.WriteStartElement("groups");

        // groupid element and value
        writer.WriteStartElement("groupid");
        writer.WriteAttributeString("Value", dr.GroupID.ToString());
        writer.WriteEndElement();

        // groupName element and value
        writer.WriteStartElement("groupName");
        writer.WriteAttributeString("Value", dr.groupName);
        writer.WriteEndElement();

        // securityXML element and value
        writer.WriteStartElement("securityXML");
        writer.WriteAttributeString("Value", dr.SecurityXML);
        writer.WriteEndElement();

        // description element and value
        writer.WriteStartElement("description");
        writer.WriteAttributeString("Value", dr.Description);
        writer.WriteEndElement();

        // securitylevel element and value
        writer.WriteStartElement("securitylevel");
        writer.WriteAttributeString("Value", dr.SecurityLevel.ToString());
        writer.WriteEndElement();

        writer.WriteEndElement();
      }

      writer.WriteEndElement();
      writer.Flush();
      writer.Close();
      return (sb.ToString());
    }

    private string GetAttrValue(XmlNode node, int Count)
    {
      return (node.Attributes.Item(Count).Value);
    }
    /// <summary>
    /// Deserializes object to GroupDataList
    /// </summary>
    /// <param name="serialized">string containing the serialized list</param>
    /// <returns>GroupDataList object</returns>
    public GroupDataList LoadSerialization(string serialized)
    {
      GroupDataList returnObj = new GroupDataList();
      XmlDocument xmlDoc = new XmlDocument();
      xmlDoc.LoadXml(serialized);

      XmlNode node = null;

      // iterate through xml
      foreach (XmlNode xmlNodeChild in xmlDoc.DocumentElement)
      {
        GroupData obj = new GroupData();

        // deserialize groupid value
        node = xmlNodeChild.SelectSingleNode("groupid");
        obj.GroupID = new Guid(GetAttrValue(node, 0));

        // deserialize groupName value
        node = xmlNodeChild.SelectSingleNode("groupName");
        obj.groupName = Convert.ToString(GetAttrValue(node, 0));

        // deserialize securityXML value
        node = xmlNodeChild.SelectSingleNode("securityXML");
        obj.SecurityXML = Convert.ToString(GetAttrValue(node, 0));

        node = xmlNodeChild.SelectSingleNode("description");
        obj.Description = Convert.ToString(GetAttrValue(node, 0));

        // deserialize securitylevel value
        node = xmlNodeChild.SelectSingleNode("securitylevel");
        // Convert.ToInt32 throws on empty or non-numeric text.
        obj.SecurityLevel = Convert.ToInt32(GetAttrValue(node, 0));


        returnObj.Add(obj);
      }

      // Needed to insure that when serialized groups are added, they will come back in the
      // correct alphabetical order.
      returnObj.Sort
        (
      delegate (GroupData x, GroupData y)
      {
        return x.groupName.CompareTo(y.groupName);
      }
        );

      return (returnObj);
    }
  }

}
