/*
 * Collection of ClientContact that adds lookup by contact ID and an XML form whose root element
 * wraps each contact's own XML fragment. Binary serialization is left to the base list class,
 * which this class configures with a version number and the child type.
 */
using System;
using System.Text;
using System.Xml;

namespace WeltaRia.WebCommon
{
  public class ClientContactList : WELLERIAWebServicesCommonBinarySerializationList<ClientContact>
  {
    private const Int16 m_iBinarySerializeVersion = 1;

    /// <summary>
    /// The integer here is a ClientContactID, not a list position; a linear scan returns the first
    /// match or null, so this[7] finds the contact whose ID is 7.
    /// </summary>
    public ClientContact this[Int32 iClientContactID]
    {

      get
      {
        foreach (ClientContact aClientContact in this)
        {
          if (aClientContact.ClientContactID == iClientContactID)
            return (aClientContact);
        }

        return (null);
      }
    }

    public String GetSerialization()
    {
      StringBuilder sb = new StringBuilder();
      XmlWriterSettings settings = new XmlWriterSettings();
      settings.Indent = true;
      settings.OmitXmlDeclaration = true;

      XmlWriter writer = XmlWriter.Create(sb, settings);

      writer.WriteStartElement("ClientContactList");

      foreach (ClientContact aClientContact in this)
      {
        // WriteRaw inserts each child's XML unescaped, which relies on that fragment having no XML
        // declaration.
        writer.WriteRaw(aClientContact.GetSerialization());
      }

      writer.WriteEndElement();

      writer.Flush();
      writer.Close();

      return (sb.ToString());
    }

    public void LoadSerialization(String sXML)
    {
      XmlDocument xmlDoc = new XmlDocument();

      xmlDoc.LoadXml(sXML);

      XmlElement root = xmlDoc.DocumentElement;

      // Cleared before loading so the result holds only the parsed contacts; every child node of
      // the root becomes one contact.
      this.Clear();

      foreach (XmlNode node in root.ChildNodes)
      {
        ClientContact aClientContact = new ClientContact();

        aClientContact.LoadSerialization(node);

        this.Add(aClientContact);
      }
    }

    #region protected properties and methods: used for fast binary serialization

    protected override Int16 BinarySerializeVersion
    {
      get { return (m_iBinarySerializeVersion); }
    }

    protected override Type ChildObjectType
    {
      get { return (typeof(ClientContact)); }
    }
    #endregion protected properties and methods: used for fast binary serialization
  }
}
