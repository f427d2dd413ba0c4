using System;
using System.Text;
using System.Xml;

namespace WeltaRia.WebCommon
{
  /// <summary>
  /// Summary for user to client connection
  /// </summary>
  public class UserClientData
  {
    /// <summary>
    /// Written as the Version attribute but never checked on load.
    /// </summary>
    private const int SerializationVersion = 2;
    private Guid m_UserID;
    private Guid m_ClientID;
    private Boolean m_NeedsAttention;
    private String m_sClientName;
    private String m_sSecurityXML;
    private Boolean m_bIsInactive;

    public UserClientData()
      : base()
    {
      // Default fulfillment type.
      this.FulfillmentType = 0;
      this.m_NeedsAttention = false;
      this.m_sClientName = "";
      this.m_UserID = new Guid("00000000-0000-0000-0000-000000000000");
      this.m_ClientID = new Guid("00000000-0000-0000-0000-000000000000");
      // Default is an empty security element rather than an empty string.
      this.m_sSecurityXML = "<ZALDETIASecurity></ZALDETIASecurity>";
      this.m_bIsInactive = false;
    }
    public override string ToString()
    {
      return (m_sClientName);
    }


    public Boolean NeedsAttention
    {
      get { return m_NeedsAttention; }
      set { m_NeedsAttention = value; }
    }

    public Guid UserID
    {
      get { return m_UserID; }
      set { m_UserID = value; }
    }

    public Guid ClientID
    {
      get { return m_ClientID; }
      set { m_ClientID = value; }
    }

    public String clientName
    {
      get { return m_sClientName; }
      set { m_sClientName = value; }
    }

    public int FulfillmentType { get; set; }

    public String SecurityXML
    {
      get { return m_sSecurityXML; }
      set { m_sSecurityXML = value; }
    }

    public Boolean IsInactive
    {
      get { return m_bIsInactive; }
      set { m_bIsInactive = value; }
    }

    /// <summary>
    /// Serializes a list of user to client connections
    /// </summary>
    /// <param name="sqlResult">list of user to client connections</param>
    /// <returns>string containing the serialized list</returns>
    public string GetSerialization(UserClientDataList sqlResult)
    {
      // Serialize sqlResult object to a string
      StringBuilder sb = new StringBuilder();
      XmlWriterSettings settings = new XmlWriterSettings();
      settings.Indent = true;
      settings.OmitXmlDeclaration = true;
      XmlWriter writer = XmlWriter.Create(sb, settings);
      // Root element for the xml string is "UserClient"
      writer.WriteStartElement("UserClient");
      writer.WriteAttributeString("Version", SerializationVersion.ToString());

      // iterate through sqlResult list
      foreach (var dr in sqlResult)
      {
        // start of each item in the list
        writer.WriteStartElement("usertoclients");

        // userid element and value
        writer.WriteStartElement("userid");
        writer.WriteAttributeString("Value", dr.UserID.ToString());
        writer.WriteEndElement();

        // clientid element and value
        writer.WriteStartElement("clientid");
        writer.WriteAttributeString("Value", dr.ClientID.ToString());
        writer.WriteEndElement();

        // clientName element and value
        writer.WriteStartElement("clientName");
        writer.WriteAttributeString("Value", dr.clientName);
        writer.WriteEndElement();

        // isinactive(SERIALIZE ONLY IF TRUE) element and value
        if (dr.IsInactive)
        {
          writer.WriteStartElement("isinactive");
          writer.WriteAttributeString("Value", dr.IsInactive.ToString());
          writer.WriteEndElement();
        }

        // fulfillmenttype element and value
        writer.WriteStartElement("fulfillmenttype");
        writer.WriteAttributeString("Value", dr.FulfillmentType.ToString());
        writer.WriteEndElement();

        // needsattention element and value
        writer.WriteStartElement("needsattention");
        writer.WriteAttributeString("Value", dr.NeedsAttention.ToString());
        writer.WriteEndElement();

        // securityxml element and value
        writer.WriteStartElement("securityxml");
        writer.WriteAttributeString("Value", dr.SecurityXML);
        writer.WriteEndElement();


        // Close out the element definition
        writer.WriteEndElement();
      }

      writer.WriteEndElement();
      writer.Flush();
      writer.Close();
      return (sb.ToString());
    }

    /// <summary>
    /// Reads the first attribute by position, not by the name "Value"; a node that is missing or
    /// has no attributes throws.
    /// </summary>
    private string GetAttrValue(XmlNode node, int Count)
    {
      return (node.Attributes.Item(Count).Value);
    }
    /// <summary>
    /// Deserializes object to UserClientDataList
    /// </summary>
    /// <param name="serialized">string containing the serialized list</param>
    /// <returns>UserClientDataList object</returns>
    public UserClientDataList LoadSerialization(string serialized)
    {
      UserClientDataList returnObj = new UserClientDataList();
      XmlDocument xmlDoc = new XmlDocument();
      xmlDoc.LoadXml(serialized);

      XmlNode node = null;

      // iterate through xml
      foreach (XmlNode xmlNodeChild in xmlDoc.DocumentElement)
      {
        UserClientData obj = new UserClientData();

        // deserialize userid value
        node = xmlNodeChild.SelectSingleNode("userid");
        obj.UserID = new Guid(GetAttrValue(node, 0));

        // deserialize clientid value
        node = xmlNodeChild.SelectSingleNode("clientid");
        obj.ClientID = new Guid(GetAttrValue(node, 0));

        // deserialize clientName value
        node = xmlNodeChild.SelectSingleNode("clientName");
        obj.clientName = Convert.ToString(GetAttrValue(node, 0));

        // deserialize fulfillmenttype value
        node = xmlNodeChild.SelectSingleNode("fulfillmenttype");
        // Optional, so older XML without this element keeps the default of 0.
        if (node != null)
        {
          obj.FulfillmentType = int.Parse(GetAttrValue(node, 0));
        };

        // deserialize needsattention value
        node = xmlNodeChild.SelectSingleNode("needsattention");
        obj.NeedsAttention = bool.Parse(GetAttrValue(node, 0));

        // deserialize securityxml value
        node = xmlNodeChild.SelectSingleNode("securityxml");
        obj.SecurityXML = Convert.ToString(GetAttrValue(node, 0));

        node = xmlNodeChild.SelectSingleNode("isinactive");
        if (node != null)
        {  // this value may not exist when the list is serialized.
          obj.IsInactive = bool.Parse(GetAttrValue(node, 0));
        };


        returnObj.Add(obj);
      }

      return (returnObj);
    }
  }
}
