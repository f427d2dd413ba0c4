/*
 * Carries the server's answer to a sign-in and converts it to and from an XML fragment rooted at
 * SerializationName. GetSerialization writes each property as a child element, and
 * LoadSerialization reads them back by element name, so both must keep the same element names and
 * text formats. Dates use a fixed pattern, numbers use the invariant culture, and the session is
 * nested as its own serialized text. The constructor creates an empty SessionCookie, so Session is
 * set even when the input has no Session element.
 */
using System;
using System.Text;
using System.Globalization;

namespace ZALDETIA.AutoloaderLib
{
  public class AuthenticateUserAppOutputParams
  {
    public const string SerializationName = "AuthenticateUserAppOutputParams";

    public AuthenticateUserAppOutputParams() { Session = new SessionCookie(); }

    public sSecureServices.ReturnCodes ReturnCode { get; set; }

    /// <summary>
    /// Indicates last update time for products (not for security updates)
    /// </summary>
    public DateTime LastUpdate { get; set; }

    public Guid UserID { get; set; }

    public SessionCookie Session { get; set; }

    public bool Manufacturer { get; set; }

    public DateTime PasswordExpirationDate { get; set; }

    public float TwoStepMarkupAmt { get; set; }

    public float TwoStepMarkupPct { get; set; }

    public string Custom6 { get; set; }

    public int UserStatus { get; set; }

    public string GetSerialization()
    {
      StringBuilder results = new StringBuilder();

      System.Xml.XmlWriterSettings writerSettings = new System.Xml.XmlWriterSettings();
      writerSettings.Indent = true;
      writerSettings.OmitXmlDeclaration = true;

      using (System.Xml.XmlWriter writer = System.Xml.XmlWriter.Create(results,writerSettings))
      {
        writer.WriteStartElement(SerializationName);
        IFormatProvider format = CultureInfo.InvariantCulture;

        writer.WriteStartElement("ReturnCode"); writer.WriteString(((int)(ReturnCode)).ToString(format)); writer.WriteEndElement();

        // The pattern keeps whole seconds only and no time zone kind, so a time with 750
        // milliseconds loads back with 0 milliseconds and as DateTimeKind.Unspecified.
        writer.WriteStartElement("LastUpdate"); writer.WriteString((LastUpdate.ToString("yyyy-MM-dd HH:mm:ss", format))); writer.WriteEndElement();

        writer.WriteStartElement("UserID"); writer.WriteString((UserID.ToString())); writer.WriteEndElement();
        // The cookie's own serialization goes inside a CDATA section so its markup is not escaped,
        // and the loader reads it back through InnerText.
        writer.WriteStartElement("Session"); writer.WriteCData(Session.GetSerialization()); writer.WriteEndElement();

        writer.WriteStartElement("Manufacturer"); writer.WriteString((Manufacturer.ToString())); writer.WriteEndElement();

        writer.WriteStartElement("PasswordExpirationDate"); writer.WriteString((PasswordExpirationDate.ToString("yyyy-MM-dd HH:mm:ss",format))); writer.WriteEndElement();

        writer.WriteStartElement("TwoStepMarkupAmt"); writer.WriteString(TwoStepMarkupAmt.ToString(format)); writer.WriteEndElement();

        writer.WriteStartElement("TwoStepMarkupPct"); writer.WriteString(TwoStepMarkupPct.ToString(format)); writer.WriteEndElement();

        writer.WriteStartElement("Custom6"); writer.WriteString((Custom6)); writer.WriteEndElement();

        writer.WriteStartElement("UserStatus"); writer.WriteString((UserStatus.ToString(format))); writer.WriteEndElement();

        writer.WriteEndElement();

        writer.Flush();
        writer.Close();
      }

      return results.ToString();
    }


    public void LoadSerialization(string xml)
    {
      // Null or empty input returns at once and leaves every property as it is.
      if (string.IsNullOrEmpty(xml)) { return; }
      System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
      // With no resolver, LoadXml does not fetch external DTDs or entities named in the text.
      doc.XmlResolver = null;
      doc.LoadXml(xml);
      LoadSerialization(doc.DocumentElement);
    }

    public void LoadSerialization(System.Xml.XmlNode rootNode)
    {
      System.IFormatProvider format = CultureInfo.InvariantCulture;
      // Only direct child elements of the root are read, and the root's own name is not checked.
      // Any element missing from the input leaves its property unchanged.
      foreach (System.Xml.XmlNode node in rootNode.ChildNodes)
      {
        if (node.NodeType != System.Xml.XmlNodeType.Element) { continue; }
        switch (node.Name)
        {
          case "ReturnCode":
            // Inside the switch, continue moves on to the next child node, so a value that is not
            // an integer keeps the current ReturnCode.
            int rc; if (!int.TryParse(node.InnerText, out rc)) { continue; }
            this.ReturnCode = (sSecureServices.ReturnCodes)rc;
            break;
          case "LastUpdate":
            // ParseExact throws a FormatException when the text does not match the pattern, unlike
            // the TryParse cases, which skip bad values.
            this.LastUpdate = DateTime.ParseExact(node.InnerText, "yyyy-MM-dd HH:mm:ss", format);
            break;
          case "UserID":
            this.UserID = new Guid(node.InnerText);
            break;
          case "Session":
            // A fresh cookie is created before loading, so values from the earlier Session object
            // do not carry over.
            this.Session = new SessionCookie();
            this.Session.LoadSerialization(node.InnerText);
            break;
          case "Manufacturer":
            bool m; if (!bool.TryParse(node.InnerText, out m)) { continue; }
            this.Manufacturer = m;
            break;
          case "PasswordExpirationDate":
            this.PasswordExpirationDate = DateTime.ParseExact(node.InnerText, "yyyy-MM-dd HH:mm:ss", format);
            break;
          case "TwoStepMarkupAmt":
            this.TwoStepMarkupAmt = float.Parse(node.InnerText, format);
            break;
          case "TwoStepMarkupPct":
            this.TwoStepMarkupPct = float.Parse(node.InnerText, format);
            break;
          case "Custom6":
            this.Custom6 = node.InnerText;
            break;
          case "UserStatus":
            int us; if (int.TryParse(node.InnerText, out us)) { this.UserStatus = us; }
            break;
          default:
            break;
        }
      }
    }
  }
}
