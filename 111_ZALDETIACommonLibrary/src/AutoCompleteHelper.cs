using System.Collections.Generic;
using System.Windows.Forms;
using System.IO;
using System.Xml;
using ZALDETIA.CommonLibrary.TerminalServer;

namespace ZALDETIA.CommonLibrary
{
  /// <summary>
  /// Static class that helps users load and save autocomplete data.
  /// </summary>
  public static class AutoCompleteHelper
  {
    /// <summary>
    /// Save and load share one lock, so within this process a load never reads a file while it is
    /// being written.
    /// </summary>
    private static object m_oLockObject = new object();
    public const string USERNAME_FILE = "UserEntries.xml";

    public static void SaveData(string sAutoCompleteFile, AutoCompleteStringCollection oACSC)
    {
      lock (m_oLockObject)
      {
        // An empty path, from an empty file name, means nothing is written.
        string sFile = GetAutoCompletePath(sAutoCompleteFile);
        if (string.IsNullOrEmpty(sFile) == false)
        {
          try
          {
            string sPath = sFile;
            XmlWriterSettings xmlsettings = new XmlWriterSettings();
            xmlsettings.Indent = true;
            // Overwrites any existing file. The layout matches what XmlSerializer writes for a
            // string array.
            using (XmlWriter oXW = XmlWriter.Create(sPath, xmlsettings))
            {
              oXW.WriteStartDocument();
              oXW.WriteStartElement("ArrayOfString");
              oXW.WriteAttributeString("xmlns", "xsi", null, "http://www.w3.org/2001/XMLSchema-instance");
              oXW.WriteAttributeString("xmlns", "xsd", null, "http://www.w3.org/2001/XMLSchema");
              foreach (string s in oACSC)
              {
                oXW.WriteElementString("string", s);
              } //fore
              oXW.WriteEndElement();
              oXW.WriteEndDocument();
            } //using
          }
          catch
          {
            //not a big deal, just can't save their input
          } //catch
        } //if
      } //lock
    } //SaveData

    public static AutoCompleteStringCollection LoadData(string sAutoCompleteFile)
    {
      lock (m_oLockObject)
      {
        // Returns an empty collection when the name is empty, the file is missing or it cannot be
        // read.
        AutoCompleteStringCollection oNames = new AutoCompleteStringCollection();
        string sFile = GetAutoCompletePath(sAutoCompleteFile);
        try
        {
          if (string.IsNullOrEmpty(sFile) == false && File.Exists(sFile) == true)
          {
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.Load(sFile);
            // Reads only the direct "string" children of the root; the root element's name is not
            // checked.
            foreach (XmlNode oNode in xmlDoc.DocumentElement.SelectNodes("string"))
            {
              if (oNode.NodeType == XmlNodeType.Element)
              {
                oNames.Add(oNode.InnerText);
              }
            } //foreach
          }
        }
        catch
        {
        }
        return oNames;
      } //lock
    } //LoadData

    /// <summary>
    /// Load the Autocomplete values into a list of strings
    /// </summary>
    /// <param name="autoCompleteFile">Path to the data file</param>
    /// <returns>List of autocomplete entries</returns>
    public static IEnumerable<string> LoadDataAsStrings(string autoCompleteFile)
    {
      AutoCompleteStringCollection entries = LoadData(autoCompleteFile);
      List<string> retVal = new List<string>();
      foreach(object item in entries)
      {
        retVal.Add(item.ToString());
      } //foreach
      return retVal;
    } //LoadDataAsStrings


    private static string GetAutoCompletePath(string sAutoCompleteFile)
    {
      string sPath = string.Empty;
      if (string.IsNullOrEmpty(sAutoCompleteFile) == false)
      {
        // Outside a terminal session the file sits beside the executable. Inside one it goes in
        // the parent of the per-user application data folder, one file per user.
        if (TerminalServer.TerminalServer.IsTerminalSession() == false)
        {
          //we're not Terminal Serving so use the StartupPath
          sPath = Path.Combine(Application.StartupPath + "\\", sAutoCompleteFile);
        }
        else
        {
          //we are Terminal Serving so use a location that all users can write to
          sPath = Path.Combine(Application.UserAppDataPath + @"\..", sAutoCompleteFile);
        } //if
      } //if
      return sPath;
    } //GetAutoCompletePath


  } //class AutoCompleteHelper
} //namespace ZALDETIA.CommonLibrary
