/*
 * Links a user ID to a contact ID and contact name, and round-trips the three values through a
 * flat XML element whose children share the property names.
 */
using System;
using System.Text;
using System.Xml;

namespace WeltaRia.WebCommon
{
  public class UserContactData
  {
    private Guid m_gUserID;
    private String m_sContactID;
    private String m_sContactName;

    /// <summary>
    /// Strings start empty rather than null, and the ID starts as Guid.Empty.
    /// </summary>
    public UserContactData()
      : base()
    {
      this.m_gUserID = Guid.Empty;
      this.m_sContactID = "";
      this.m_sContactName = "";
    }

    public Guid UserID
    {
      get { return m_gUserID; }
      set { this.m_gUserID = value; }
    }

    public String ContactID
    {
      get { return (this.m_sContactID); }
      set { this.m_sContactID = value; }
    }

    public String ContactName
    {
      get { return (this.m_sContactName); }
      set { this.m_sContactName = value; }
    }

    public override string ToString()
    {
      return (this.m_sContactName);
    }

    public String GetSerialization()
    {
      StringBuilder sb = new StringBuilder();
      XmlWriterSettings settings = new XmlWriterSettings();
      settings.Indent = true;
      settings.OmitXmlDeclaration = true;

      // Produces an indented fragment with no XML declaration, and WriteString escapes any markup
      // in the values.
      XmlWriter writer = XmlWriter.Create(sb, settings);
      // Root element for the xml string.
      writer.WriteStartElement("UserContactData");

      writer.WriteStartElement("UserID");
      writer.WriteString(this.UserID.ToString());
      writer.WriteEndElement();

      writer.WriteStartElement("ContactID");
      writer.WriteString(this.ContactID);
      writer.WriteEndElement();

      writer.WriteStartElement("ContactName");
      writer.WriteString(this.ContactName);
      writer.WriteEndElement();

      writer.WriteEndElement();

      writer.Flush();
      writer.Close();

      return (sb.ToString());
    }

    public void LoadSerialization(String serialization)
    {
      XmlDocument xdoc = new XmlDocument();

      xdoc.LoadXml(serialization);

      this.LoadSerialization(xdoc.DocumentElement);
    }

    /// <summary>
    /// All three child elements are required: if one is missing, SelectSingleNode returns null and
    /// reading InnerText throws NullReferenceException, leaving any earlier fields already
    /// assigned.
    /// </summary>
    public void LoadSerialization(XmlNode node)
    {
      XmlNode aNode = node.SelectSingleNode("UserID");

      // The text must be in a form the Guid constructor accepts, such as the one Guid.ToString
      // writes; otherwise FormatException is thrown.
      this.UserID = new Guid(aNode.InnerText);

      aNode = node.SelectSingleNode("ContactID");

      this.ContactID = aNode.InnerText;

      aNode = node.SelectSingleNode("ContactName");

      this.ContactName = aNode.InnerText;
    }
  }
}
