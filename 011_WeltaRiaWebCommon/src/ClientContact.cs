/*
 * Holds one client contact's ID, name, role, fax, phone, mobile, email and a fax-acknowledgement
 * flag, and moves it between three forms: a copy via Clone, an XML fragment via GetSerialization
 * and LoadSerialization, and a versioned binary stream via the two protected overrides of the base
 * serialization class. The string LoadSerialization parses the text and hands the root element to
 * the XmlNode overload, which ClientContactList also calls directly for each child element. The
 * XML and binary forms are separate formats, and the binary one begins with a version number that
 * the reader must match exactly.
 */
using System;
using System.Text;
using System.Xml;

namespace WeltaRia.WebCommon
{
  public class ClientContact : WELLERIAWebServicesCommonBinarySerialization
  {
    /// <summary>
    /// Written first in every binary payload and compared on load, so changing it makes payloads
    /// written with the old value throw when read.
    /// </summary>
    private const Int16 m_iBinarySerializeVersion = 1;
    private Int32 m_iClientContactID;
    private String m_sName;
    private String m_sRole;
    private String m_sFax;
    private String m_sPhone;
    private String m_sMobilePhone;
    private String m_sEmail;
    private Boolean m_bSendOrderAckToThisFax;

    /// <summary>
    /// Starts every string as empty rather than null and the ID at 0, so a new contact serializes
    /// to empty elements and ToString returns an empty name.
    /// </summary>
    public ClientContact()
        : base()
    {
      this.m_iClientContactID = 0;
      this.m_sName = "";
      this.m_sRole = "";
      this.m_sFax = "";
      this.m_sPhone = "";
      this.m_sMobilePhone = String.Empty;
      this.m_sEmail = "";
      this.m_bSendOrderAckToThisFax = false;
    }





    public override string ToString()
    {
      return this.Name;
    }

    /// <summary>
    /// Builds a new contact and copies each property across; the strings are immutable, so the copy
    /// shares no changeable state with the original.
    /// </summary>
    public ClientContact Clone()
    {
      ClientContact Contact = new ClientContact();

      Contact.ClientContactID = this.ClientContactID;
      Contact.Name = this.Name;
      Contact.Role = this.Role;
      Contact.Fax = this.Fax;
      Contact.Phone = this.Phone;
      Contact.MobilePhone = this.MobilePhone;
      Contact.Email = this.Email;
      Contact.SendOrderAckToThisFax = this.SendOrderAckToThisFax;

      return Contact;
    }

    public Int32 ClientContactID
    {
      get { return (this.m_iClientContactID); }
      set { this.m_iClientContactID = value; }

    }
    public String Name
    {
      get { return (this.m_sName); }
      set { this.m_sName = value; }
    }


    public String Role
    {
      get { return (this.m_sRole); }
      set { this.m_sRole = value; }
    }

    public String Fax
    {
      get { return (this.m_sFax); }
      set { this.m_sFax = value; }
    }

    public String Phone
    {
      get { return (this.m_sPhone); }
      set { this.m_sPhone = value; }
    }


    public String MobilePhone
    {
      get { return (this.m_sMobilePhone); }
      set { this.m_sMobilePhone = value; }
    }

    public String Email
    {
      get { return (this.m_sEmail); }
      set { this.m_sEmail = value; }
    }

    public Boolean SendOrderAckToThisFax
    {
      get { return (this.m_bSendOrderAckToThisFax); }
      set { this.m_bSendOrderAckToThisFax = value; }
    }

    /// No WeltaRia.WebCommon Serialization Version number

    public String GetSerialization()
    {
      StringBuilder sb = new StringBuilder();
      XmlWriterSettings settings = new XmlWriterSettings();
      settings.Indent = true;
      settings.OmitXmlDeclaration = true;

      // The XML declaration is omitted so that ClientContactList can insert this output raw inside
      // its own document.
      XmlWriter writer = XmlWriter.Create(sb, settings);

      writer.WriteStartElement("ClientContact");

      writer.WriteStartElement("ClientContactID");
      // The ID is written as decimal text, so 42 becomes "42", which Int32.TryParse reads back on
      // load.
      writer.WriteString(this.ClientContactID.ToString());
      writer.WriteEndElement();

      writer.WriteStartElement("Name");
      // WriteString escapes markup characters; a null or empty value writes no text, so a null
      // name loads back as an empty string.
      writer.WriteString(this.Name);
      writer.WriteEndElement();

      writer.WriteStartElement("Role");
      writer.WriteString(this.Role);
      writer.WriteEndElement();

      writer.WriteStartElement("Fax");
      writer.WriteString(this.Fax);
      writer.WriteEndElement();

      writer.WriteStartElement("Phone");
      writer.WriteString(this.Phone);
      writer.WriteEndElement();

      writer.WriteStartElement("MobilePhone");
      writer.WriteString(this.MobilePhone);
      writer.WriteEndElement();

      writer.WriteStartElement("Email");
      writer.WriteString(this.Email);
      writer.WriteEndElement();

      writer.WriteStartElement("SendOrderAckToThisFax");
      // Boolean.ToString yields "True" or "False", both of which Boolean.TryParse accepts on load.
      writer.WriteString(this.SendOrderAckToThisFax.ToString());
      writer.WriteEndElement();

      writer.WriteEndElement();

      // Flush and Close push buffered output into the StringBuilder; reading sb before this could
      // return partial text.
      writer.Flush();
      writer.Close();

      return (sb.ToString());
    }

    /// <summary>
    /// Throws XmlException if the text is not well-formed XML.
    /// </summary>
    public void LoadSerialization(String serialization)
    {
      XmlDocument xdoc = new XmlDocument();

      xdoc.LoadXml(serialization);

      this.LoadSerialization(xdoc.DocumentElement);
    }

    /// <summary>
    /// Reads named child elements of node into this instance without resetting it first, so a
    /// missing element leaves that property's current value; on a fresh contact that is the
    /// constructor default.
    /// </summary>
    public void LoadSerialization(XmlNode node)
    {
      XmlNode aNode = node.SelectSingleNode("ClientContactID");

      if (aNode != null)
      {
        Int32 i;

        // Non-numeric or out-of-range text, such as "abc" or "3000000000", fails TryParse and the
        // ID stays as it was.
        if (Int32.TryParse(aNode.InnerText, out i))
          this.ClientContactID = i;
      }

      aNode = node.SelectSingleNode("Name");

      if (aNode != null)
        this.Name = aNode.InnerText;

      aNode = node.SelectSingleNode("Role");

      if (aNode != null)
        this.Role = aNode.InnerText;

      aNode = node.SelectSingleNode("Fax");

      if (aNode != null)
        this.Fax = aNode.InnerText;

      aNode = node.SelectSingleNode("Phone");

      if (aNode != null)
        this.Phone = aNode.InnerText;

      aNode = node.SelectSingleNode("MobilePhone");

      if (aNode != null)
        this.MobilePhone = aNode.InnerText;

      aNode = node.SelectSingleNode("Email");

      if (aNode != null)
        this.Email = aNode.InnerText;

      aNode = node.SelectSingleNode("SendOrderAckToThisFax");

      if (aNode != null)
      {
        Boolean b;

        // Only "true" or "false", in any case, change the flag; text such as "1" leaves it
        // unchanged.
        if (Boolean.TryParse(aNode.InnerText, out b))
          this.SendOrderAckToThisFax = b;
      }
    }

    #region protected methods: used for fast binary serialization
    /// <summary>
    /// Writes the version and then each property in a fixed order; the reader consumes values
    /// strictly in sequence, so any added or reordered field must change both methods at the same
    /// position.
    /// </summary>
    protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
    {
      // -- Always write the version first
      writer.WriteOptimized(m_iBinarySerializeVersion);

      writer.WriteOptimized(this.ClientContactID);
      writer.WriteOptimized(this.Name);
      writer.WriteOptimized(this.Role);
      writer.WriteOptimized(this.Fax);
      writer.Write(this.Phone);
      writer.Write(this.MobilePhone);
      writer.WriteOptimized(this.Email);
      writer.Write(this.SendOrderAckToThisFax);

      return (SerializationWriter.ReturnData(writer, CalledFromParent));
    }

    protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
    {
      // The version is read before any data, and a mismatch throws before any property of this
      // object changes.
      Int16 iOurVersion = reader.ReadOptimizedInt16();

      if (iOurVersion != m_iBinarySerializeVersion)
        throw new Exception(SerializationReader.GetVersionMismatchMessage());

      // -- Need to be specific how we read data back correlating to how we serialized it (Write routines).
      this.ClientContactID = reader.ReadOptimizedInt32();
      this.Name = reader.ReadOptimizedString();
      this.Role = reader.ReadOptimizedString();
      this.Fax = reader.ReadOptimizedString();
      this.Phone = reader.ReadOptimizedString();
      this.MobilePhone = reader.ReadOptimizedString();
      this.Email = reader.ReadOptimizedString();
      this.SendOrderAckToThisFax = reader.ReadBoolean();

      // Closes the reader only for a top-level load; when a parent is reading nested children, the
      // shared reader must stay open for the data that follows.
      if (CalledFromParent == false)
        reader.Close();
    }
    #endregion protected methods: used for fast binary serialization
  }
}
