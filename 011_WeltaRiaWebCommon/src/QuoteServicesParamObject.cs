/*
 * Carries a quote ID and a flag for quote lines not yet ordered, and round-trips both through a
 * small XML document whose element names differ from the property names.
 */
using System;
using System.Text;
using System.Xml;

namespace WeltaRia.WebCommon
{
  public class QuoteServicesParamObject
  {
    public QuoteServicesParamObject()
    {
      this.QuoteID = Guid.Empty;
      this.QuoteHasLinesThatHaveNotBeenOrdered = false;
    }

    public QuoteServicesParamObject(Guid quoteID)
    {
      this.QuoteID = quoteID;
      this.QuoteHasLinesThatHaveNotBeenOrdered = false;
    }
    public Guid QuoteID { get; set; }
    public Boolean QuoteHasLinesThatHaveNotBeenOrdered { get; set; }


    #region Serialization  

    public String GetSerialization()
    {
      var sb = new StringBuilder();
      var settings = new XmlWriterSettings();

      settings.Indent = true;
      settings.OmitXmlDeclaration = true;

      var writer = XmlWriter.Create(sb, settings);

      writer.WriteStartElement("quoteservicesparamobject");

      writer.WriteStartElement("quoteid");
      // Guid.ToString writes the hyphenated 32-digit form, which the Guid constructor parses on
      // load.
      writer.WriteString(this.QuoteID.ToString());
      writer.WriteEndElement();

      writer.WriteStartElement("linesnotordered");
      writer.WriteString(this.QuoteHasLinesThatHaveNotBeenOrdered.ToString());
      writer.WriteEndElement();

      writer.WriteEndElement();

      writer.Flush();
      writer.Close();

      return (sb.ToString());
    }

    public void LoadSerialization(String serialization)
    {
      var xdoc = new XmlDocument();

      xdoc.LoadXml(serialization);

      this.LoadSerialization(xdoc.DocumentElement);
    }

    /// <summary>
    /// Dispatches on each child element's name; unknown names are ignored, and absent ones keep
    /// their current values.
    /// </summary>
    public void LoadSerialization(XmlNode node)
    {
      foreach (XmlNode tempNode in node.ChildNodes)
      {
        switch (tempNode.Name)
        {
          case "quoteid":
            // A malformed ID throws FormatException here and stops the load partway, after any
            // earlier elements were applied.
            this.QuoteID = new Guid(tempNode.InnerText);
            break;

          case "linesnotordered":
            // Boolean.Parse accepts only true or false, in any case, and throws on anything else,
            // including an empty element.
            this.QuoteHasLinesThatHaveNotBeenOrdered = Boolean.Parse(tempNode.InnerText);
            break;
        }
      }
    }
    #endregion Serialization
  } // end class
}
