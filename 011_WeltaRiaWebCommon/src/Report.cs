/*
 * Holds one report definition and, through instance methods that ignore the calling instance's own
 * fields, converts a whole ReportList to and from XML. Each report becomes a Report element whose
 * fields are child elements carrying their text in a single Value attribute. LayoutType and the
 * two script references are optional on load, so documents lacking them still parse, while every
 * other field is required. Loading keeps document order.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;

namespace WeltaRia.WebCommon
{

  /// <summary>
  /// Summary for a report definition
  /// </summary>
  public class Report
  {
    /// <summary>
    /// Written as the root's Version attribute; LoadSerialization never reads it back.
    /// </summary>
    private const int SerializationVersion = 1;

    private Guid m_gReportID;
    private String m_sName;
    private String m_sDescription;
    private String m_sDefinition;
    private String m_sRecordSetPattern;
    private String m_sDataSourceFileName;
    private int m_ReportOrder;
    private Boolean m_bManufacturerOnly;

    /// <summary>
    /// Chains to the named constructor with an empty name, so both constructors set the same
    /// defaults.
    /// </summary>
    public Report() : this("") { }

    public Report(String name)
      : base()
    {
      this.m_gReportID = Guid.Empty;
      this.m_sName = name;
      this.m_sDescription = "";
      this.m_sDefinition = "";
      this.m_sRecordSetPattern = "";
      this.m_sDataSourceFileName = "";
      this.m_ReportOrder = 0;
      this.m_bManufacturerOnly = false;
      LayoutType = 0;
      // Starts as an empty list, which GetSerialization treats as having no script references.
      ScriptReferences = new List<string>();
    }

    public override string ToString()
    {
      return (m_sName);
    }

    public Guid ReportID
    {
      get { return m_gReportID; }
      set { m_gReportID = value; }
    }

    public String Name
    {
      get { return m_sName; }
      set { m_sName = value; }
    }

    public String Description
    {
      get { return m_sDescription; }
      set { m_sDescription = value; }
    }

    public String Definition
    {
      get { return m_sDefinition; }
      set { m_sDefinition = value; }
    }

    public String RecordSetPattern
    {
      get { return m_sRecordSetPattern; }
      set { m_sRecordSetPattern = value; }
    }

    public String DataSourceFileName
    {
      get { return m_sDataSourceFileName; }
      set { m_sDataSourceFileName = value; }
    }

    public int ReportOrder
    {
      get { return m_ReportOrder; }
      set { m_ReportOrder = value; }
    }

    public Boolean ManufacturerOnly
    {
      get { return m_bManufacturerOnly; }
      set { m_bManufacturerOnly = value; }
    }

    public int LayoutType { get; set; }
    /// <summary>
    /// When present, index 0 is the standard script reference and index 1 the custom one, matching
    /// the element names written and read.
    /// </summary>
    public List<String> ScriptReferences { get; set; }

    /// <summary>
    /// Serializes a list of reports
    /// </summary>
    /// <param name="sqlResult">list of reports</param>
    /// <returns>string containing the serialized list</returns>
    public string GetSerialization(ReportList sqlResult)
    {
      // Serialize sqlResult object to a string
      StringBuilder sb = new StringBuilder();
      XmlWriterSettings settings = new XmlWriterSettings();
      settings.Indent = true;
      settings.OmitXmlDeclaration = true;
      // Indented output without an XML declaration is built into sb and returned once the writer
      // is closed.
      XmlWriter writer = XmlWriter.Create(sb, settings);
      // Root element for the xml string is "Reports"
      writer.WriteStartElement("Reports");
      writer.WriteAttributeString("Version", SerializationVersion.ToString());

      // iterate through sqlResult list
      foreach (Report dr in sqlResult)
      {
        // start of each item in the list
        writer.WriteStartElement("Report");

        // ReportID element and value
        writer.WriteStartElement("ReportID");
        writer.WriteAttributeString("Value", dr.ReportID.ToString());
        writer.WriteEndElement();

        // Name element and value
        writer.WriteStartElement("Name");
        writer.WriteAttributeString("Value", dr.Name);
        writer.WriteEndElement();

        // Description element and value
        writer.WriteStartElement("Description");
        writer.WriteAttributeString("Value", dr.Description);
        writer.WriteEndElement();

        // Definition element and value
        writer.WriteStartElement("Definition");
        writer.WriteAttributeString("Value", dr.Definition);
        writer.WriteEndElement();

        // RecordSetPattern element and value
        writer.WriteStartElement("RecordSetPattern");
        writer.WriteAttributeString("Value", dr.RecordSetPattern);
        writer.WriteEndElement();

        // DataSourceFileName element and value
        writer.WriteStartElement("DataSourceFileName");
        writer.WriteAttributeString("Value", dr.DataSourceFileName);
        writer.WriteEndElement();

        // ReportOrder element and value
        writer.WriteStartElement("ReportOrder");
        // ReportOrder must fit in Int16, -32768 to 32767; a value such as 40000 throws
        // OverflowException here.
        writer.WriteAttributeString("Value", Convert.ToInt16(dr.ReportOrder).ToString());
        writer.WriteEndElement();

        // ManufacturerOnly element and value
        writer.WriteStartElement("ManufacturerOnly");
        // Stored as 1 or 0 and read back through Convert.ToInt32 then Convert.ToBoolean, where any
        // nonzero number means true.
        writer.WriteAttributeString("Value", Convert.ToInt32(dr.ManufacturerOnly).ToString());
        writer.WriteEndElement();

        writer.WriteStartElement("LayoutType");
        writer.WriteAttributeString("Value", Convert.ToInt32(dr.LayoutType).ToString());
        writer.WriteEndElement();

        // Both script elements are written only when the list holds exactly two entries; a null,
        // empty or three-item list writes neither.
        if (dr.ScriptReferences != null && dr.ScriptReferences.Count == 2)
        {
          // ScriptReferenceStandard element and value
          writer.WriteStartElement("ScriptReferenceStandard");
          writer.WriteAttributeString("Value", dr.ScriptReferences[0]);
          writer.WriteEndElement();

          // ScriptReferenceCustom element and value
          writer.WriteStartElement("ScriptReferenceCustom");
          writer.WriteAttributeString("Value", dr.ScriptReferences[1]);
          writer.WriteEndElement();
        }

        writer.WriteEndElement();
      }

      writer.WriteEndElement();
      writer.Flush();
      writer.Close();
      return (sb.ToString());
    }

    /// <summary>
    /// Returns the attribute at position Count, not by name, so it depends on Value being the first
    /// attribute; a null node, as from a missing element, throws NullReferenceException.
    /// </summary>
    private string GetAttrValue(XmlNode node, int Count)
    {
      return (node.Attributes.Item(Count).Value);
    }
    /// <summary>
    /// Deserializes object to ReportList
    /// </summary>
    /// <param name="serialized">string containing the serialized list</param>
    /// <returns>ReportList object</returns>
    public ReportList LoadSerialization(string serialized)
    {
      // A new list is built on each call; the instance this is called on is not changed.
      ReportList returnObj = new ReportList();

      XmlDocument xmlDoc = new XmlDocument();
      xmlDoc.LoadXml(serialized);

      XmlNode node = null;

      // iterate through xml
      foreach (XmlNode xmlNodeChild in xmlDoc.DocumentElement)
      {
        // Starts from constructor defaults, so LayoutType is 0 and ScriptReferences is empty until
        // the elements below override them.
        Report obj = new Report();

        // deserialize id value
        node = xmlNodeChild.SelectSingleNode("ReportID");
        // ReportID is required: a missing element throws NullReferenceException and a malformed
        // GUID throws FormatException.
        obj.ReportID = new Guid(GetAttrValue(node, 0));

        // deserialize Name value
        node = xmlNodeChild.SelectSingleNode("Name");
        obj.Name = Convert.ToString(GetAttrValue(node, 0));

        // deserialize Description value
        node = xmlNodeChild.SelectSingleNode("Description");
        obj.Description = Convert.ToString(GetAttrValue(node, 0));

        // deserialize Definition value
        node = xmlNodeChild.SelectSingleNode("Definition");
        obj.Definition = Convert.ToString(GetAttrValue(node, 0));

        // deserialize RecordSetPattern value
        node = xmlNodeChild.SelectSingleNode("RecordSetPattern");
        obj.RecordSetPattern = Convert.ToString(GetAttrValue(node, 0));

        // deserialize DataSourceFileName value
        node = xmlNodeChild.SelectSingleNode("DataSourceFileName");
        obj.DataSourceFileName = Convert.ToString(GetAttrValue(node, 0));

        // deserialize ReportOrder value
        node = xmlNodeChild.SelectSingleNode("ReportOrder");
        // Accepts any Int32 on load, although saving narrows the value to Int16.
        obj.ReportOrder = Convert.ToInt32(GetAttrValue(node, 0));

        // deserialize ManufacturerOnly value
        node = xmlNodeChild.SelectSingleNode("ManufacturerOnly");
        obj.ManufacturerOnly = Convert.ToBoolean(Convert.ToInt32(GetAttrValue(node, 0)));
        // deserialize layout value
        node = xmlNodeChild.SelectSingleNode("LayoutType");
        // LayoutType is optional; a report without it keeps 0 and skips the script-reference
        // block.
        if (node != null)
          obj.LayoutType = Convert.ToInt32(GetAttrValue(node, 0));

        // element-based layout
        if (obj.LayoutType == 1)
        {
          // deserialize script references
          obj.ScriptReferences = new List<string>();
          // Each missing reference becomes an empty string, so a layout-1 report always ends with
          // exactly two entries and writes both elements again on save; for other layouts any
          // script elements in the document are ignored.
          node = xmlNodeChild.SelectSingleNode("ScriptReferenceStandard");
          obj.ScriptReferences.Add(node != null ? GetAttrValue(node, 0) : string.Empty);
          node = xmlNodeChild.SelectSingleNode("ScriptReferenceCustom");
          obj.ScriptReferences.Add(node != null ? GetAttrValue(node, 0) : string.Empty);
        }

        returnObj.Add(obj);
      }

      return (returnObj);
    }
  }

}
