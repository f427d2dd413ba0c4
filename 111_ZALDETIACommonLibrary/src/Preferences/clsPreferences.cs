/*
 * Holds one preference: a question/answer pair plus group, backend group, header, override names
 * and a brand ID, with round-trip XML and binary serialization. When built with the override flag,
 * the Name and AnswerName getters return the override values if they are non-empty. Every read
 * through those getters sees the override, including both serializers, but CloneMe copies the raw
 * fields instead. XML output puts one child element per field under a "preference" element, each
 * with a single Value attribute, and loading reads the first attribute of each known child. The
 * binary writer and reader must keep the same field order, after a version number that loading
 * checks.
 */
using System;
using System.IO;
using System.Xml;

namespace ZALDETIA.CommonLibrary.Preferences
{
  public class clsPreferences : WELLERIABinarySerialization
  {
    private string sName;
    private string sQuestionAnswerName;
    private string sQuestionAnswerValue;
    private string m_sGroupName;
    private string m_sBackendGroupName;
    private string m_sHeaderName;
    private string m_sOverrideName;
    private string m_sOverrideQuestionAnswerName;
    private bool m_bUseOverrideName;
    private int m_iBrandID;
    /// <summary>
    /// Marker stored in BackendGroupName meaning the backend group was set on purpose to no group;
    /// GroupNameMatches treats it as empty, and the check is case-sensitive.
    /// </summary>
    public const string BLANK_GROUP_BACKEND_NAME = "##NONE##";
    public const string WINDOWSET_DIMENSION_HEADER = "WindowSet Dimension";
    /// <summary>
    /// Written first by GetBinarySerialization; LoadBinarySerialization requires an exact match.
    /// </summary>
    private const short m_iBinarySerializeVersion = 1;

    public clsPreferences() :
      this(false)
    {

    }

    /// <summary>
    /// The override flag has no setter, so it is fixed here. Name, AnswerName, AnswerValue and both
    /// override names start null; only the group, backend group and header strings start empty.
    /// </summary>
    public clsPreferences(bool UseOverrideName)
    {
      this.m_bUseOverrideName = UseOverrideName;
      this.m_sGroupName = string.Empty;
      this.m_sBackendGroupName = string.Empty;
      this.m_sHeaderName = string.Empty;

      m_iBrandID = 0;
    }

    /// <summary>
    /// Reads the raw fields rather than the Name/AnswerName getters, so the base names survive even
    /// when this instance uses overrides; the copy takes the flag passed in, not this instance's
    /// flag.
    /// </summary>
    public clsPreferences CloneMe(bool UseOverrideName)
    {
        var pref = new clsPreferences(UseOverrideName);
        pref.AnswerName = this.sQuestionAnswerName;
        pref.AnswerValue = this.sQuestionAnswerValue;
        pref.GroupName = this.m_sGroupName;
        pref.HeaderName = this.m_sHeaderName;
        pref.Name = this.sName;
        pref.OverrideName = this.m_sOverrideName;
        pref.OverrideQuestionAnswerName = this.m_sOverrideQuestionAnswerName;
        pref.BrandID = this.m_iBrandID;

        pref.BackendGroupName = this.BackendGroupName;

        return pref;
    }

    /// <summary>
    /// This is convoluted.  backendname is primary.. 
    /// if it's blank, groupname is used unless groupname is blank, which is checked against ##NONE##, which means no group
    /// so need to make sure we compare group names caring about those values.
    /// </summary>
    /// <param name="GroupNameToMatch"></param>
    /// <returns></returns>
    public bool GroupNameMatches(string GroupNameToMatch)
    {
      // Example: with backend "" and group "Doors", "doors" matches because case is ignored. With
      // backend "##NONE##", only a null or empty argument matches, whatever GroupName holds. A
      // null GroupName also ends up in the empty branch.
      string sGroupName = this.BackendGroupName;
      if (string.IsNullOrEmpty(sGroupName)) //not used, so use the group name
      {
        sGroupName = this.GroupName;
      }
      else if (sGroupName.Equals(BLANK_GROUP_BACKEND_NAME)) //used, but it's blank
      {
        sGroupName = string.Empty;
      }

      if(!string.IsNullOrEmpty(sGroupName))
        return sGroupName.Equals(GroupNameToMatch, StringComparison.CurrentCultureIgnoreCase);

      // No effective group: matches only when the argument is also null or empty.
      return string.IsNullOrEmpty(GroupNameToMatch);
    }

    public bool NameMatchesUntranslated(string sName)
    {
      bool bRetVal = false;

      // Wraps this instance in a one-item list to reuse the list-based translation, then compares
      // the first result's Name with sName using case-sensitive equality.
      clsPreferencesList list = new clsPreferencesList() {this};

      if (QuotingPreferences.TranslatePreferenceList(list, false)[0].Name == sName)
      {
        bRetVal = true;
      }

      return bRetVal;
    }

    #region Properties

    public string Name
    {
      get
      {
        // The override wins only when the flag is set and the override is non-null and non-empty;
        // otherwise the base name is returned, which may be null.
        if (this.m_bUseOverrideName && m_sOverrideName != null && m_sOverrideName.Length > 0)
        {
          return this.m_sOverrideName;
        }
        else
        {
          return this.sName;
        }
      }
      // Always writes the base name, never the override, so with an active override this
      // assignment does not change what the getter returns.
      set
      {
        this.sName = value;
      }
    }

    public string AnswerName
    {
      get
      {
        if (this.m_bUseOverrideName && m_sOverrideQuestionAnswerName != null && m_sOverrideQuestionAnswerName.Length > 0)
        {
          return m_sOverrideQuestionAnswerName;
        }
        else
        {
          return this.sQuestionAnswerName;
        }
      }
      // Like Name, this writes only the base answer name, not the override.
      set
      {
        this.sQuestionAnswerName = (string)value;
      }
    }

    public string AnswerValue
    {
      get
      {
        return this.sQuestionAnswerValue;
      }
      set
      {
        this.sQuestionAnswerValue = (string)value;
      }
    }

    public string GroupName
    {
      get { return m_sGroupName; }
      set { m_sGroupName = value; }
    }

    public string BackendGroupName
    {
      get { return m_sBackendGroupName; }
      set { m_sBackendGroupName = value; }
    }

    public string HeaderName
    {
      get{return m_sHeaderName;}
      set{m_sHeaderName = value;}
    }

    public string OverrideName
    {
      get { return m_sOverrideName; }
      set { m_sOverrideName = value; }
    }

    public string OverrideQuestionAnswerName
    {
      get { return m_sOverrideQuestionAnswerName; }
      set { m_sOverrideQuestionAnswerName = value; }
    }

    public int BrandID
    {
      get { return m_iBrandID; }
      set { m_iBrandID = value; }
    }
    #endregion

    #region Serialization XML

    private const int SerializationVersion = 1;

    public void GetSerialization(XmlWriter myXmlTextWriter)
    {
      // The order here does not matter to LoadSerialization, which picks each field by element
      // name.
      myXmlTextWriter.WriteStartElement("preference");
      myXmlTextWriter.WriteAttributeString("Version", SerializationVersion.ToString());

      myXmlTextWriter.WriteStartElement("answername");
      // Written through the getter, so with an active override the override value lands in
      // "answername" and becomes the base value when the XML is reloaded. Name works the same way.
      myXmlTextWriter.WriteAttributeString("Value", AnswerName);
      myXmlTextWriter.WriteEndElement();

      myXmlTextWriter.WriteStartElement("answervalue");
      myXmlTextWriter.WriteAttributeString("Value", AnswerValue);
      myXmlTextWriter.WriteEndElement();

      myXmlTextWriter.WriteStartElement("name");
      myXmlTextWriter.WriteAttributeString("Value", Name);
      myXmlTextWriter.WriteEndElement();

      myXmlTextWriter.WriteStartElement("groupname");
      myXmlTextWriter.WriteAttributeString("Value", GroupName);
      myXmlTextWriter.WriteEndElement();

      myXmlTextWriter.WriteStartElement("HeaderName");
      myXmlTextWriter.WriteAttributeString("Value", HeaderName);
      myXmlTextWriter.WriteEndElement();

      myXmlTextWriter.WriteStartElement("OverrideName");
      myXmlTextWriter.WriteAttributeString("Value", OverrideName);
      myXmlTextWriter.WriteEndElement();

      myXmlTextWriter.WriteStartElement("OverrideQuestionAnswerName");
      myXmlTextWriter.WriteAttributeString("Value", OverrideQuestionAnswerName);
      myXmlTextWriter.WriteEndElement();

      // Omitted when zero or negative; loading then leaves BrandID as it was, which is 0 for a new
      // instance.
      if (this.m_iBrandID > 0)
      {
        myXmlTextWriter.WriteStartElement("BrandID");
        myXmlTextWriter.WriteAttributeString("Value", m_iBrandID.ToString());
        myXmlTextWriter.WriteEndElement();
      }

      // Omitted when null or empty; a loaded instance keeps its previous backend name.
      if (!string.IsNullOrEmpty(this.m_sBackendGroupName))
      {
        myXmlTextWriter.WriteStartElement("BackendName");
        myXmlTextWriter.WriteAttributeString("Value", m_sBackendGroupName);
        myXmlTextWriter.WriteEndElement();
      }

      myXmlTextWriter.WriteEndElement();
    }

    public string GetSerialization()
    {        
        var myStringWriter = new StringWriter() {NewLine = String.Empty};
        XmlWriter xw = XmlWriter.Create(myStringWriter, XmlSettingHelper.GetSettings());
        GetSerialization(xw);
        xw.Flush();
        xw.Close();
        // The XML text is taken from the string writer only after the XmlWriter has been flushed
        // and closed.
        return myStringWriter.GetStringBuilder().ToString();
    }

    public void LoadSerialization(string serialization)
    {
      // Null or empty input leaves the instance unchanged; malformed XML throws from LoadXml.
      if (string.IsNullOrEmpty(serialization))
      {
        return;
      }

      var xdoc = new System.Xml.XmlDocument();
      xdoc.LoadXml(serialization);

      LoadSerialization(xdoc.DocumentElement);
    }

    public void LoadSerialization(XmlNode node)
    {
      // Only these three are reset, so an absent override or group element cannot keep an old
      // value. Name, answers, header, BrandID and backend name keep earlier values when their
      // element is missing.
      this.GroupName = string.Empty;
      this.OverrideName = string.Empty;
      this.OverrideQuestionAnswerName = string.Empty;

      foreach (XmlNode node1 in node.ChildNodes)
      {
        if (node1.NodeType == XmlNodeType.Element)
        {
          // Read before the switch, so every element child, including ones with unknown names,
          // must carry at least one attribute.
          string sVal = this.GetAttrValue(node1, 0);
          switch (node1.Name)
          {
            case "name":
              this.Name = sVal;
              break;
            case "answervalue":
              this.AnswerValue = sVal;
              break;
            case "answername":
              this.AnswerName = sVal;
              break;
            case "groupname":
             this.GroupName = sVal;
             break; 
            case "HeaderName":
             this.HeaderName = sVal;
             break;
            case "OverrideName":
             this.OverrideName = sVal;
             break;
            case "OverrideQuestionAnswerName":
             this.OverrideQuestionAnswerName = sVal;
             break;
            case "BrandID":
             // Writes the field directly; a value that does not parse sets BrandID to 0.
             int.TryParse(sVal, out m_iBrandID);
             break;
            case "BackendName":
             this.m_sBackendGroupName = sVal;
             break;
          }
        }
      }
    }

    private string GetAttrValue(XmlNode node, int Count)
    {
      return node.Attributes.Item(Count).Value;
    }
    #endregion Serialization

    protected override byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer, bool CalledFromParent)
    {
      // The version goes first so the reader can reject a mismatched format before reading any
      // field.
      writer.WriteOptimized((short)m_iBinarySerializeVersion);

      // This field order must match LoadBinarySerialization exactly. Name and AnswerName go
      // through the getters, so an active override is stored as the base value.
      writer.Write(this.AnswerName);
      writer.Write(this.AnswerValue);
      writer.Write(this.GroupName);
      writer.Write(this.HeaderName);
      writer.Write(this.Name);
      writer.Write(this.OverrideName);
      writer.Write(this.OverrideQuestionAnswerName);
      writer.Write(this.BrandID);
      writer.Write(this.BackendGroupName);

      return WeltaRia.WebCommon.SerializationWriter.ReturnData(writer, CalledFromParent);
    }

    protected override void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader, bool CalledFromParent)
    {
      // On a mismatch the exception is thrown before any field is assigned, so the instance is
      // left unchanged.
      if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
      {
        throw new System.Exception(WeltaRia.WebCommon.SerializationReader.GetVersionMismatchMessage());
      }

      this.AnswerName = reader.ReadString();
      this.AnswerValue = reader.ReadString();
      this.GroupName = reader.ReadString();
      this.HeaderName = reader.ReadString();
      this.Name = reader.ReadString();
      this.OverrideName = reader.ReadString();
      this.OverrideQuestionAnswerName = reader.ReadString();
      this.BrandID = reader.ReadInt32();
      this.BackendGroupName = reader.ReadString();

      // The reader is closed only at top level; when a parent is reading nested objects, its
      // shared reader must stay open.
      if (!CalledFromParent)
      {
        reader.Close();
      }
    }
  }
}
