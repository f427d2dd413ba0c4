/*
 * Typed list of preference records with one override flag. That flag goes to every record created
 * when loading XML, to CloneMe and to both FilterMe copies, but not to GetByBrandID or
 * GetByHeaderName results. Filters either clone the matching records or return the same instances;
 * header lookup and uncloned brand lookup share the instances, so changes appear in both lists.
 * XML output wraps the records' elements in a "preferences" element. Binary serialization is left
 * to the base class, which gets the version and child type from here.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml;

namespace ZALDETIA.CommonLibrary.Preferences
{
  /// <summary>
  /// Provides access to the clsPreferences Collection.
  /// </summary>
  public class clsPreferencesList : ZALDETIAArrayList
  {
    /// <summary>
    /// Fixed at construction; new records and filtered copies read it from here.
    /// </summary>
    public bool UseOverrideName { get; private set; }

    public clsPreferencesList() :
      this(false)
    {

    }

    public clsPreferencesList(bool UseOverrideName)
    {
      this.UseOverrideName = UseOverrideName;
    }
    #region Public Instance Indexer Property

    /// <summary>
    /// Indexer Property to provide access to the collection items.
    /// </summary>
    /// <value>The object to be entered into the collection (clsPreferences)</value>
    public clsPreferences this[int indexin]
    {
      get
      {
        // The cast throws if something other than a clsPreferences was stored through the base
        // list.
        return (clsPreferences)base[indexin];
      }
      set
      {
        base[indexin] = value;
      }
    }

    public clsPreferencesList CloneMe(bool UseOverrideName)
    {
      clsPreferencesList list = new clsPreferencesList(UseOverrideName);

      foreach (clsPreferences pref in this)
      {
        list.Add(pref.CloneMe(UseOverrideName));
      }

      return list;
    }

    /// <summary>
    /// Exact match, so passing 0 selects the records that have no brand.
    /// </summary>
    public clsPreferencesList FilterMe(int iBrandID)
    {
      clsPreferencesList list = new clsPreferencesList(this.UseOverrideName);

      foreach (clsPreferences pref in this)
      {
        if (pref.BrandID == iBrandID)
        {
          list.Add(pref.CloneMe(this.UseOverrideName));
        }
      }

      return list;
    }

    public clsPreferencesList FilterMe(List<string> ValidGroups)
    {
      // A null filter returns this list itself, not a copy, unlike the filtered path.
      if (ValidGroups == null)
      {
        return this;
      }

      // Upper-cases the caller's list in place, so the caller sees its strings changed. Every
      // entry here and every record's GroupName must be non-null.
      for (int ii = 0; ii < ValidGroups.Count; ii++)
      {
        ValidGroups[ii] = ValidGroups[ii].ToUpper();
      }

      clsPreferencesList list = new clsPreferencesList(this.UseOverrideName);

      foreach (clsPreferences pref in this)
      {
        if (ValidGroups.Contains(pref.GroupName.ToUpper()))
        {
          list.Add(pref.CloneMe(this.UseOverrideName));
        }
      }

      return list;
    }
    #endregion

    private const int SerializationVersion = 1;
    private const short m_iBinarySerializeVersion = 1;

    public void GetSerialization(XmlWriter myXmlTextWriter)
    {
      // An empty list writes nothing at all, not even an empty "preferences" element.
      if (this.Count == 0)
      {
        return;
      }
      myXmlTextWriter.WriteStartElement("preferences");
      myXmlTextWriter.WriteAttributeString("Version", SerializationVersion.ToString());
      
      foreach (clsPreferences pref in this)
      {
        pref.GetSerialization(myXmlTextWriter);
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
        return myStringWriter.GetStringBuilder().ToString();
    }

    public void LoadSerialization(XmlNode rootNode)
    {
      // Every child node becomes a record, whatever its type, and records are added after the
      // existing items rather than replacing them.
      foreach (XmlNode node in rootNode.ChildNodes)
      {
        clsPreferences pref = new clsPreferences(this.UseOverrideName);
        pref.LoadSerialization(node);
        this.Add(pref);
      }
    }

    public void LoadSerialization(string sXML)
    {
      XmlDocument xdoc = new XmlDocument();
      xdoc.LoadXml(sXML);

      LoadSerialization(xdoc.DocumentElement);
    }

    public clsPreferencesList GetByBrandID(int BrandID)
    {      
      List<int> li = new List<int>();
      li.Add(BrandID);

      return GetByBrandID(li, true);
    }

    public clsPreferencesList GetByBrandID(int BrandID, bool CloneList)
    {
      List<int> li = new List<int>();
      li.Add(BrandID);

      return GetByBrandID(li, CloneList);
    }

    public clsPreferencesList GetByBrandID(List<int> BrandIDs)
    {
      return GetByBrandID(BrandIDs, true);
    }

    public clsPreferencesList GetByBrandID(List<int> BrandIDs, bool CloneList)
    {
      // The result always uses the default false flag, and its clones are made with false as well,
      // whatever this list's flag is.
      clsPreferencesList li = new clsPreferencesList();

      foreach (clsPreferences pref in this)
      {
        if (BrandIDs.Contains(pref.BrandID))
        {
          // With CloneList false, the result holds the same record instances as this list.
          li.Add(CloneList?pref.CloneMe(false):pref);
        }
      }

      return li;
    }

    public clsPreferencesList GetByHeaderName(string HeaderName)
    {
      clsPreferencesList li = new clsPreferencesList();

      foreach (clsPreferences pref in this)
      {
        // Case-sensitive exact match; the result holds the same record instances as this list.
        if (pref.HeaderName == HeaderName)
        {
          li.Add(pref);
        }
      }

      return li;
    }


    protected override short BinarySerializeVersion
    {
      get
      {
        return m_iBinarySerializeVersion;
      }
    }

    /// <summary>
    /// Tells the base class which item type to create when it loads the list's binary form.
    /// </summary>
    protected override Type ChildObjectType
    {
      get
      {
        return typeof(clsPreferences);
      }
    }
  }
}
