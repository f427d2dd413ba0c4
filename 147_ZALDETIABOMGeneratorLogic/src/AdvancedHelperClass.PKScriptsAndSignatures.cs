/*
 * Moves two kinds of XML-backed data between a master database, the working database and in-memory
 * objects: PK scripts, which hold a non-company-specific block plus named company-specific hooks,
 * and table signature lists, which describe tables, columns and column update mappings. The
 * parsing methods walk the XML forward with an XmlTextReader and fill PKScript or
 * TableSignatureList objects. CreateTableSignatureXML writes the same element layout back, so a
 * list can be stored as text and read again. The loader methods query the master connection and,
 * depending on a flag, return either header fields only or also the parsed XML. The save methods
 * build SQL text from object fields and treat a positive affected-row count as success, while the
 * working database keeps one PK script row keyed 'CurrentVersion' and one signature row keyed
 * 'CurrentSignature'.
 */
using System;
using System.IO;
using System.Data;
using System.Xml;
using System.Xml.XPath;
using System.Windows.Forms;
using System.Security.Cryptography;
using ZALDETIA.BOMGenerator.Logic.DataObjects.Other;

namespace ZALDETIA.BOMGenerator.Logic
{
  public partial class AdvancedHelperClass
  {
    #region Accessors/Mutators

    /// <summary>
    /// Parses PK script XML into a PKScript in one forward pass. A NonCSScript element sets the
    /// non-company-specific text, and each CSScriptHook element becomes one PKScriptHook appended
    /// in document order; other elements are skipped. An empty string yields a PKScript whose only
    /// field set here is XMLFile. Version is never set here, which is why GetPKScriptFromMaster
    /// assigns it after calling this.
    /// </summary>
    public PKScript NewGetPKScriptFromXML(string XMLFile)
    {
      PKScript ReturnPKScript = new PKScript();

      //Always store the PK Script as passed to this function
      ReturnPKScript.XMLFile = XMLFile;

      //Create an XmlTextReader Object if there is scripting to read
      if (XMLFile.Length > 0)
      {
        // The reader works forward only and applies no schema, so unknown elements are passed
        // over, while malformed XML makes Read throw XmlException.
        StringReader ssr = new StringReader(XMLFile);
        XmlTextReader textReader = new XmlTextReader(ssr);
        // With a null resolver, the reader fetches no external DTDs or entities that the text
        // refers to.
        textReader.XmlResolver = null;

        //Read the text reader, and handle each subsequent node accordingly
        for (int i=0; i<textReader.AttributeCount; i++)
        {
          textReader.ReadAttributeValue();
        }

        while (textReader.Read())
        {
          PKScriptHook TempScriptHook;
          
          //Only work with element type nodes
          switch (textReader.NodeType)
          {
            case XmlNodeType.Element:
              // Only start tags are acted on; text, whitespace and end tags at this level just
              // advance the loop.
              switch (textReader.Name)
              {
                //Assign the non-CS stuff
                case "NonCSScript":
                  // The script is taken from the second node after the NonCSScript start tag. The
                  // expected layout is therefore exactly one node, such as whitespace, between the
                  // tag and the text or CDATA node that holds the script; any other layout stores
                  // the value of whatever node sits there.
                  textReader.Read();
                  textReader.Read();
                  ReturnPKScript.NonCSScript = textReader.Value;
                  break;

                //Assign the CS stuff
                case "CSScriptHook":
                  // A new hook is made for each CSScriptHook element. The inner loop consumes
                  // everything up to the matching end tag, so the outer loop resumes after it. If
                  // the input ends first, the partly filled hook is still added.
                  TempScriptHook = new PKScriptHook();
                  while (textReader.Read())
                  {
                    if (textReader.NodeType==XmlNodeType.EndElement)
                    {
                      if (textReader.Name == "CSScriptHook")
                      {
                        break;
                      }
                    }

                    if (textReader.NodeType == XmlNodeType.Element)
                    {
                      switch (textReader.Name)
                      {
                        case "Name":
                          // Name comes from the node directly after its start tag, while
                          // Declaration below skips one node first, in the same way as
                          // NonCSScript.
                          textReader.Read();
                          TempScriptHook.Name = textReader.Value;
                          break;

                        case "Declaration":
                          textReader.Read();
                          textReader.Read();
                          TempScriptHook.Declaration = textReader.Value;
                          break;
                      }
                    }
                  }
                  // Names are not checked for duplicates, so two hooks with the same name both end
                  // up in the list.
                  ReturnPKScript.CSScriptHooks.Add(TempScriptHook);
                  break;
              }
              break;
          }
        }
      }

      return ReturnPKScript;
    }

    /// <summary>
    /// Assembles Visual Basic source text joined with CRLF. The first region holds the output of
    /// GenerateCompleteNonCSScript. The second region lists each company-specific hook, wrapped
    /// between comment lines that carry its XMLStartNodeName and XMLEndNodeName. For example, with
    /// two hooks the second region holds six lines in hook order, framed by one blank line after
    /// the region header and one before #End Region. With no hooks, it holds only those two blank
    /// lines.
    /// </summary>
    public string NewGeneratePKScript(PKScript SourcePKScript)
    {
      string ReturnString = "";

      //Add the BOM generic, non-company specific script to the code
      ReturnString += "#Region \"** BOM Routines - Non-Company Specific --DO NOT MODIFY IN CODE-- **\"";
      ReturnString += "\r\n" + SourcePKScript.GenerateCompleteNonCSScript();
      ReturnString += "\r\n#End Region";
      ReturnString += "\r\n";

      //Add the BOM generic, company specific script to the code
      ReturnString += "\r\n#Region \"** BOM Routines - Company Specific **\"";
      ReturnString += "\r\n";
      foreach (PKScriptHook ScriptHook in SourcePKScript.CSScriptHooks)
      {
        // The leading apostrophe makes each marker line a Visual Basic comment, so the node names
        // stay in the generated source without being compiled.
        ReturnString += "\r\n'" + ScriptHook.XMLStartNodeName;
        ReturnString += "\r\n" + ScriptHook.CompleteScript;
        ReturnString += "\r\n'" + ScriptHook.XMLEndNodeName;
      }
      ReturnString += "\r\n";
      ReturnString += "\r\n#End Region";

      return ReturnString;
    }

    /// <summary>
    /// Lists every PK script on the master database. Each row triggers a separate
    /// GetPKScriptFromMaster call, so with GetScriptXML true there is one extra query per script;
    /// with false, each entry carries only Version. When DataSetHasRecords reports no rows, the
    /// list is returned empty.
    /// </summary>
    public PKScriptList GetAvailablePKScriptsFromMaster(bool GetScriptXML)
    {
      PKScriptList ReturnPKScripts = new PKScriptList();

      DataSet ReturnDataSet = null;
      string tempSQLString = "SELECT pks_ID, pks_Version FROM PKScripts";

      ReturnDataSet = ExecuteSQLQuery(oSettings.MasterDBConnectionString, tempSQLString);
      //Find out what PKScripts are available on the Master DB
      if (HelperRoutines.DataSetHasRecords(ReturnDataSet))
      {
        foreach (DataRow currRow in ReturnDataSet.Tables[0].Rows)
        {
          // The lookup goes by pks_Version, not pks_ID. If two rows share a version, both entries
          // load the script of whichever matching row comes first in the second query.
          ReturnPKScripts.Add(GetPKScriptFromMaster(currRow["pks_Version"].ToString(), GetScriptXML));
        }
      }

      return ReturnPKScripts;
    }

    /// <summary>
    /// Returns the PK script for one version from the master database. If GetScriptXML is false or
    /// no row matches, the result is an empty PKScript with only Version set.
    /// </summary>
    public PKScript GetPKScriptFromMaster(string TargetVersion, bool GetScriptXML)
    {
      PKScript ReturnPKScript = new PKScript();

      if (GetScriptXML == true)
      {
        DataSet ReturnDataSet = null;
        // The version is placed between quotes after passing through
        // HelperRoutines.MakeStringSQLSafe, the same way every SQL value is built here.
        string tempSQLString = "SELECT * FROM PKScripts WHERE pks_Version = '" + HelperRoutines.MakeStringSQLSafe(TargetVersion) + "'";

        ReturnDataSet = ExecuteSQLQuery(oSettings.MasterDBConnectionString, tempSQLString);
        //Find out what PKScripts are available on the Master DB
        if (HelperRoutines.DataSetHasRecords(ReturnDataSet))
        {
          // Only the first matching row is parsed. The parser returns a new object, which replaces
          // the empty one created above.
          ReturnPKScript = NewGetPKScriptFromXML(ReturnDataSet.Tables[0].
            Rows[0]["pks_FileScript"].ToString());
        }
      }

      // Version is assigned after parsing because NewGetPKScriptFromXML builds a fresh PKScript
      // without one; setting it earlier would be lost when the object is replaced.
      ReturnPKScript.Version = TargetVersion;

      return ReturnPKScript;
    }

    /// <summary>
    /// Stores the script's version and raw XML as the working database's current PK script. An
    /// existence check on the 'CurrentVersion' row chooses between UPDATE and INSERT, so the first
    /// save creates that row and later saves overwrite it. Returns true only when
    /// ExecuteSQLNonQuery reports a positive count; zero or a negative count gives false.
    /// </summary>
    public bool NewUpdateSavedScript(PKScript SourcePKScript)
    {
      bool ReturnBool = false;
      int RecordsAffected = -1;
      string tempSQLString;

      if (HelperRoutines.DataSetHasRecords(ExecuteSQLQuery(oSettings.ConnectionString,
        "SELECT pks_ID FROM BOM_PKScript WHERE pks_ID = 'CurrentVersion'")))
      {
        tempSQLString = "UPDATE BOM_PKScript SET pks_Version = '" + HelperRoutines.MakeStringSQLSafe(SourcePKScript.Version) +
          "', pks_PKScriptXML = '" + HelperRoutines.MakeStringSQLSafe(SourcePKScript.XMLFile) + "'";
      }
      else
      {
        tempSQLString = "INSERT INTO BOM_PKScript (pks_ID, pks_Version, pks_PKScriptXML) " +
          "VALUES ('CurrentVersion', '" + HelperRoutines.MakeStringSQLSafe(SourcePKScript.Version) + "', '" +
          HelperRoutines.MakeStringSQLSafe(SourcePKScript.XMLFile) + "')";
      }

      RecordsAffected = ExecuteSQLNonQuery(oSettings.ConnectionString, tempSQLString);

      //Did the SQL statement do what it was supposed to?
      if (RecordsAffected > 0)
      {
        ReturnBool = true;
      }
      else
      {
        ReturnBool = false;
      }

      return ReturnBool;
    }

    #endregion

    #region Table Signature Functions

    /// <summary>
    /// Parses a table signature document into a TableSignatureList stamped with the given Version.
    /// Each DatabaseTableSignature becomes one TableSignature. Within it, leaf elements set fields,
    /// each TableColumn adds a ColumnSignature, and each UpdateMapping adds a mapping together with
    /// its ExtraMappingCommand rules. Wrapper elements such as TableColumns, UpdateMappings and
    /// ExtraMappingCommands match no case and are just stepped through, so the layout
    /// CreateTableSignatureXML writes is accepted. Empty input returns an empty list that still
    /// carries Version.
    /// </summary>
    public TableSignatureList CreateTableSignaturesFromExistingSignatureFile(string XMLCode, string Version)
    {
      TableSignatureList ReturnSignatures = new TableSignatureList();
      ReturnSignatures.Version = Version;

      if (XMLCode.Length > 0)
      {
        //Get the connection and figure out our database name
        string DatabaseName = GetSQLConnection(Settings.ConnectionString).Database;

        StringReader ssr = new StringReader(XMLCode);
        // As in the PK script parser, this reader uses no resolver and no schema, and malformed
        // XML throws from Read.
        XmlTextReader textReader = new XmlTextReader(ssr);
        textReader.XmlResolver = null;

        //Read the text reader, and handle each subsequent node accordingly
        for (int i = 0; i < textReader.AttributeCount; i++)
        {
          textReader.ReadAttributeValue();
        }

        while (textReader.Read())
        {
          TableSignature TempTableSignature;
          ColumnSignature TempColumnSignature;
          UpdateMapping TempUpdateMapping;
          UpdateMappingRule TempUpdateMappingRule;

          switch (textReader.NodeType)
          {
            case XmlNodeType.Element:
              switch (textReader.Name)
              {
                //Read in the details for the individual table signature
                case "DatabaseTableSignature":
                  // Every leaf value below is read from the single node that follows its start
                  // tag. For CreateStatement, that node is the CDATA section the writer emits.
                  TempTableSignature = new TableSignature();
                  // Nodes are consumed up to the matching end tag, so nested elements never reach
                  // the outer switch. If the document ends first, the partly built signature is
                  // still added after the loop.
                  while (textReader.Read())
                  {
                    if (textReader.NodeType == XmlNodeType.EndElement)
                    {
                      if (textReader.Name == "DatabaseTableSignature")
                      {
                        break;
                      }
                    }
                    if (textReader.NodeType == XmlNodeType.Element)
                    {
                      switch (textReader.Name)
                      {
                        case "SignatureID":
                          textReader.Read();
                          TempTableSignature.ID = textReader.Value;
                          break;
                        case "TableName":
                          textReader.Read();
                          TempTableSignature.TableName = textReader.Value;
                          break;
                        case "TableType":
                          textReader.Read();
                          TempTableSignature.TableType = textReader.Value;
                          break;
                        case "TableColumn":
                          //Read the information of this table column
                          TempColumnSignature = new ColumnSignature();

                          // This is the same end-tag scan, scoped to one TableColumn.
                          while (textReader.Read())
                          {
                            if (textReader.NodeType == XmlNodeType.EndElement)
                            {
                              if (textReader.Name == "TableColumn")
                              {
                                break;
                              }
                            }
                            if (textReader.NodeType == XmlNodeType.Element)
                            {
                              switch (textReader.Name)
                              {
                                case "ColumnName":
                                  textReader.Read();
                                  TempColumnSignature.ColumnName = textReader.Value;
                                  break;
                                case "OrdinalPosition":
                                  textReader.Read();
                                  // Convert.ToInt16 throws FormatException for non-numeric text
                                  // and OverflowException for values outside -32768 to 32767, and
                                  // either exception aborts the whole parse.
                                  TempColumnSignature.OrdinalPosition = Convert.ToInt16(textReader.Value);
                                  break;
                                case "IsNullable":
                                  textReader.Read();
                                  // Only the exact text "Yes" means nullable. "yes", "No" or
                                  // anything else gives false, which matches the Yes/No pair the
                                  // writer emits.
                                  if (textReader.Value == "Yes")
                                  {
                                    TempColumnSignature.IsNullable = true;
                                  }
                                  else
                                  {
                                    TempColumnSignature.IsNullable = false;
                                  }
                                  break;
                                case "DataType":
                                  textReader.Read();
                                  TempColumnSignature.DataType = textReader.Value;
                                  break;
                              }
                            }
                          }
                          
                          //Add the column to our signature
                          TempTableSignature.Columns.Add(TempColumnSignature);
                          break;
                        case "CreateOrder":
                          textReader.Read();
                          // The parsed number is added to the current CreateOrder rather than
                          // replacing it, so several CreateOrder elements in one signature
                          // accumulate. For example, a value already at 2 plus an element of 3
                          // gives 5.
                          TempTableSignature.CreateOrder = TempTableSignature.CreateOrder + Convert.ToInt16(textReader.Value);
                          break;
                        case "CreateStatement":
                          textReader.Read();
                          // Text is appended here as well, so several CreateStatement elements
                          // concatenate in document order.
                          TempTableSignature.CreateStatement = TempTableSignature.CreateStatement + textReader.Value;
                          break;
                        case "OldTableName":
                          textReader.Read();
                          // OldTableName and UpdateMappingsExist are stored on the mapping
                          // collection as a whole, not on any single mapping.
                          TempTableSignature.UpdateMappings.SourceTable = textReader.Value;
                          break;
                        case "UpdateMappingsExist":
                          textReader.Read();
                          if (textReader.Value == "Yes")
                          {
                            TempTableSignature.UpdateMappings.UpdateMappingsExist = true;
                          }
                          else
                          {
                            TempTableSignature.UpdateMappings.UpdateMappingsExist = false;
                          }
                          break;
                        case "UpdateMapping":
                          //Read the information of this update mapping
                          TempUpdateMapping = new UpdateMapping();

                          // This is the same end-tag scan, scoped to one UpdateMapping. Each
                          // ExtraMappingCommand child produces one rule through a further nested
                          // scan.
                          while (textReader.Read())
                          {
                            if (textReader.NodeType == XmlNodeType.EndElement)
                            {
                              if (textReader.Name == "UpdateMapping")
                              {
                                break;
                              }
                            }
                            if (textReader.NodeType == XmlNodeType.Element)
                            {
                              switch (textReader.Name)
                              {
                                case "UpdateMappingID":
                                  textReader.Read();
                                  TempUpdateMapping.ID = textReader.Value;
                                  break;
                                case "NewColumnName":
                                  textReader.Read();
                                  TempUpdateMapping.NewColumnName = textReader.Value;
                                  break;
                                case "OldColumnName":
                                  textReader.Read();
                                  TempUpdateMapping.OldColumnName = textReader.Value;
                                  break;
                                case "ExtraMappingCommand":
                                  TempUpdateMappingRule = new UpdateMappingRule();

                                  while (textReader.Read())
                                  {
                                    if (textReader.NodeType == XmlNodeType.EndElement)
                                    {
                                      if (textReader.Name == "ExtraMappingCommand")
                                      {
                                        break;
                                      }
                                    }
                                    if (textReader.NodeType == XmlNodeType.Element)
                                    {
                                      switch (textReader.Name)
                                      {
                                        case "CommandID":
                                          textReader.Read();
                                          TempUpdateMappingRule.ID = textReader.Value;
                                          break;
                                        case "CommandType":
                                          textReader.Read();
                                          // Only "Truncation" is recognised. Any other command
                                          // type leaves RuleType at whatever a new
                                          // UpdateMappingRule starts with, and no error is raised.
                                          switch (textReader.Value)
                                          {
                                            case "Truncation":
                                              TempUpdateMappingRule.RuleType = UpdateMappingRuleTypes.Truncation;
                                              break;
                                          }
                                          break;
                                        case "CommandValue":
                                          textReader.Read();
                                          TempUpdateMappingRule.RuleValue = textReader.Value;
                                          break;
                                      }
                                    }
                                  }

                                  // The rule is added even when it had no CommandID, CommandType
                                  // or CommandValue children.
                                  TempUpdateMapping.MappingRules.Add(TempUpdateMappingRule);
                                  break;
                              }
                            }
                          }

                          //Add our update mapping to the table signature
                          TempTableSignature.UpdateMappings.Add(TempUpdateMapping);
                          break;
                      }
                    }
                  }

                  //Add our Table Signature to our return Signature set
                  ReturnSignatures.Add(TempTableSignature);
                  break;
              }
              break;
          }
        }
      }


      return ReturnSignatures;
    }

    /// <summary>
    /// Serialises a TableSignatureList to XML text in the element layout that
    /// CreateTableSignaturesFromExistingSignatureFile reads. Saving and reloading therefore
    /// round-trips IDs, names, types, columns, create order and statement, and mappings with their
    /// rules. The list's own Version is not written; the reader takes it as a separate argument
    /// instead.
    /// </summary>
    public string CreateTableSignatureXML(TableSignatureList SourceTableSignatures)
    {
      string ReturnString;

      //Create the XML used to represent this data structure as XML
      XmlTextWriter TempWriter;
      StringWriter TempStringWriter;

      TempStringWriter = new StringWriter();

      // Because the target is a StringWriter, which reports UTF-16, WriteStartDocument declares
      // utf-16 encoding.
      TempWriter = new XmlTextWriter(TempStringWriter);
      TempWriter.WriteStartDocument();
      TempWriter.WriteStartElement("DatabaseTableSignatures");
      // The same fixed value is written on every document;
      // CreateTableSignaturesFromExistingSignatureFile does not read it.
      TempWriter.WriteAttributeString("version", "0.5.0");

      foreach (TableSignature CurrTableSignature in SourceTableSignatures)
      {
        TempWriter.WriteStartElement("DatabaseTableSignature");
        TempWriter.WriteElementString("SignatureID", CurrTableSignature.ID);
        TempWriter.WriteElementString("TableName", CurrTableSignature.TableName);
        TempWriter.WriteElementString("TableType", CurrTableSignature.TableType);

        TempWriter.WriteStartElement("TableColumns");
        foreach (ColumnSignature CurrColumnSignature in CurrTableSignature.Columns)
        {
          TempWriter.WriteStartElement("TableColumn");
          TempWriter.WriteElementString("ColumnName", CurrColumnSignature.ColumnName);
          TempWriter.WriteElementString("OrdinalPosition", CurrColumnSignature.OrdinalPosition.ToString());
          // Yes/No is spelled exactly as the reader tests for it.
          if (CurrColumnSignature.IsNullable == true)
          {
            TempWriter.WriteElementString("IsNullable", "Yes");
          }
          else
          {
            TempWriter.WriteElementString("IsNullable", "No");
          }
          TempWriter.WriteElementString("DataType", CurrColumnSignature.DataType);
          TempWriter.WriteEndElement();
        }
        TempWriter.WriteEndElement();

        TempWriter.WriteElementString("CreateOrder", CurrTableSignature.CreateOrder.ToString());

        TempWriter.WriteStartElement("CreateStatement");
        // CDATA keeps characters such as < and & in the SQL text unescaped. A statement that
        // contains ]]> makes WriteCData throw ArgumentException.
        TempWriter.WriteCData(CurrTableSignature.CreateStatement);
        TempWriter.WriteEndElement();
        
        // The whole UpdateMappings block, including UpdateMappingsExist and OldTableName, is
        // written only when at least one mapping exists. For a table with none, those two values
        // are not saved, and a reload leaves them at their defaults.
        if (CurrTableSignature.UpdateMappings.Count > 0)
        {
          TempWriter.WriteStartElement("UpdateMappings");
          if (CurrTableSignature.UpdateMappings.UpdateMappingsExist == true)
          {
            TempWriter.WriteElementString("UpdateMappingsExist", "Yes");
          }
          else
          {
            TempWriter.WriteElementString("UpdateMappingsExist", "No");
          }
          TempWriter.WriteElementString("OldTableName", CurrTableSignature.UpdateMappings.SourceTable);
          foreach (UpdateMapping CurrUpdateMapping in CurrTableSignature.UpdateMappings)
          {
            TempWriter.WriteStartElement("UpdateMapping");
            TempWriter.WriteElementString("UpdateMappingID", CurrUpdateMapping.ID);
            TempWriter.WriteElementString("NewColumnName", CurrUpdateMapping.NewColumnName);
            TempWriter.WriteElementString("OldColumnName", CurrUpdateMapping.OldColumnName);

            // An ExtraMappingCommands wrapper is written only for mappings that have rules.
            if (CurrUpdateMapping.MappingRules.Count > 0)
            {
              TempWriter.WriteStartElement("ExtraMappingCommands");

              foreach (UpdateMappingRule CurrUpdateMappingRule in CurrUpdateMapping.MappingRules)
              {
                TempWriter.WriteStartElement("ExtraMappingCommand");
                TempWriter.WriteElementString("CommandID", CurrUpdateMappingRule.ID);
                // RuleType.ToString() gives the enum member name, so Truncation is written as
                // "Truncation", the one value the reader maps back.
                TempWriter.WriteElementString("CommandType", CurrUpdateMappingRule.RuleType.ToString());
                TempWriter.WriteElementString("CommandValue", CurrUpdateMappingRule.RuleValue);
                TempWriter.WriteEndElement();
              }

              TempWriter.WriteEndElement();
            }

            TempWriter.WriteEndElement();
          }
          TempWriter.WriteEndElement();
        }

        TempWriter.WriteEndElement();
      }
      TempWriter.WriteEndElement();
      TempWriter.WriteEndDocument();

      ReturnString = TempStringWriter.ToString();
      return ReturnString;
    }

    /// <summary>
    /// Overwrites the signature XML of the working database's 'CurrentSignature' row and leaves its
    /// version column as it is. When that row does not exist, nothing is written and the caller is
    /// not told, since this method returns nothing and ignores the affected-row count.
    /// </summary>
    public void UpdateTableSignatureFile(string XMLCode)
    {
      //The current signature is the only thing that can be updated, so check to 
      //make sure we have something to update first
      if (HelperRoutines.DataSetHasRecords(ExecuteSQLQuery(oSettings.ConnectionString,
        "SELECT * FROM BOM_TableSignature WHERE dts_ID = 'CurrentSignature'")))
      {
        //Do the Update
        ExecuteSQLNonQuery(oSettings.ConnectionString,
          "UPDATE BOM_TableSignature SET dts_SignatureFile = '" + HelperRoutines.MakeStringSQLSafe(XMLCode) + "' " +
          "WHERE dts_ID = 'CurrentSignature'");
      }
    }

    /// <summary>
    /// Returns the stored signature XML of 'CurrentSignature', or an empty string when the row is
    /// missing. A NULL column also gives an empty string, because DBNull converts to "".
    /// CreateTableSignaturesFromExistingSignatureFile treats an empty string as no signatures.
    /// </summary>
    public string GetSavedSignatureFile()
    {
      string ReturnString = "";
      DataSet TempDataSet = new DataSet();
      TempDataSet = ExecuteSQLQuery(oSettings.ConnectionString, "" +
        "SELECT * FROM BOM_TableSignature WHERE dts_ID = 'CurrentSignature'");
      if (HelperRoutines.DataSetHasRecords(TempDataSet))
      {
        ReturnString = TempDataSet.Tables[0].Rows[0]["dts_SignatureFile"].ToString();
      }

      return ReturnString;
    }

    /// <summary>
    /// Runs the same lookup as GetSavedSignatureFile but returns dts_Version; the result is an
    /// empty string when no current signature row exists.
    /// </summary>
    public string GetCurrentSignatureFileVersion()
    {
      string ReturnString = "";
      DataSet TempDataSet = ExecuteSQLQuery(oSettings.ConnectionString, "" +
        "SELECT * FROM BOM_TableSignature WHERE dts_ID = 'CurrentSignature'");
      if (HelperRoutines.DataSetHasRecords(TempDataSet))
      {
        ReturnString = TempDataSet.Tables[0].Rows[0]["dts_Version"].ToString();
      }

      return ReturnString;
    }

    /// <summary>
    /// Builds a plain-text report of the differences between two signature lists, matching tables
    /// by ID, columns by ColumnName and update mappings by ID. The first pass checks list 1 against
    /// list 2, a blank line follows, and the second pass checks list 2 against list 1. Each missing
    /// item is reported from the side that has it, and each attribute mismatch is reported once in
    /// each direction. Indentation marks the level: no tab for missing tables, one tab for table
    /// attributes and missing columns or mappings, two tabs for column attributes. When nothing
    /// differs, the result is "\r\n" alone.
    /// </summary>
    public string GenerateSignatureFileDifferences(TableSignatureList SourceTableSignatures1, TableSignatureList SourceTableSignatures2)
    {
      string ReturnString = "";

      foreach (TableSignature CurrTableSig in SourceTableSignatures1)
      {
        // Table-level checks cover only TableName, CreateOrder and CreateStatement; TableType is
        // not compared. Update mappings are checked for presence only, not content.
        if (SourceTableSignatures2.Contains(CurrTableSig.ID) == true)
        {
          //Compare the table attributes
          if (CurrTableSig.TableName != SourceTableSignatures2[CurrTableSig.ID].TableName)
          {
            ReturnString += "\t(" + CurrTableSig.ID + ") Table Name in Signatures 1 does not match that of Signatures 2 \r\n";
          }
          // Example: if table T1 has CreateOrder 2 here and 3 in list 2, this pass adds "\t(T1)
          // Create Order in Signatures 1 does not match that of Signatures 2", and the second pass
          // adds the mirrored line.
          if (CurrTableSig.CreateOrder != SourceTableSignatures2[CurrTableSig.ID].CreateOrder)
          {
            ReturnString += "\t(" + CurrTableSig.ID + ") Create Order in Signatures 1 does not match that of Signatures 2 \r\n";
          }
          if (CurrTableSig.CreateStatement != SourceTableSignatures2[CurrTableSig.ID].CreateStatement)
          {
            ReturnString += "\t(" + CurrTableSig.ID + ") Create Statement in Signatures 1 does not match that of Signatures 2 \r\n";
          }

          //Compare the column signatures
          foreach (ColumnSignature CurrColSig in CurrTableSig.Columns)
          {
            // Columns found in both lists are compared on name, data type and nullability.
            // OrdinalPosition is not compared, so reordering columns alone produces no line.
            if (SourceTableSignatures2[CurrTableSig.ID].Columns.Contains(CurrColSig.ColumnName) == true)
            {
              if (CurrColSig.ColumnName != SourceTableSignatures2[CurrTableSig.ID].Columns[CurrColSig.ColumnName].ColumnName)
              {
                ReturnString += "\t\t(" + CurrTableSig.ID + ")(" + CurrColSig.ColumnName + ") Column Signature Name in Signature 1 does not match that of Signature 2 \r\n";
              }
              if (CurrColSig.DataType != SourceTableSignatures2[CurrTableSig.ID].Columns[CurrColSig.ColumnName].DataType)
              {
                ReturnString += "\t\t(" + CurrTableSig.ID + ")(" + CurrColSig.ColumnName + ") Column Signature Data Type in Signature 1 does not match that of Signature 2 \r\n";
              }
              if (CurrColSig.IsNullable != SourceTableSignatures2[CurrTableSig.ID].Columns[CurrColSig.ColumnName].IsNullable)
              {
                ReturnString += "\t\t(" + CurrTableSig.ID + ")(" + CurrColSig.ColumnName + ") Column Signature Nullable Status in Signature 1 does not match that of Signature 2 \r\n";
              }
            }
            else
            {
              ReturnString += "\t(" + CurrTableSig.ID + ") Column Signature '" + CurrColSig.ColumnName + "' in Signatures 1 not found in Signatures 2 \r\n";
            }
          }

          //Compare the update mappings
          foreach (UpdateMapping CurrUpdMapping in CurrTableSig.UpdateMappings)
          {
            if (SourceTableSignatures2[CurrTableSig.ID].UpdateMappings.Contains(CurrUpdMapping.ID) != true)
            {
              ReturnString += "\t(" + CurrTableSig.ID + ") Update Mapping '" + CurrUpdMapping.ID + "' in Signatures 1 not found in Signatures 2 \r\n";
            }
          }
        }
        else
        {
          ReturnString += "Table Signature '" + CurrTableSig.ID + "' in Signatures 1 not found in Signatures 2 \r\n";
        }
      }

      ReturnString += "\r\n";
      // This pass mirrors the first with the lists swapped, and it is the only pass that reports
      // tables, columns and mappings present in list 2 alone.
      foreach (TableSignature CurrTableSig in SourceTableSignatures2)
      {
        if (SourceTableSignatures1.Contains(CurrTableSig.ID) == true)
        {
          //Compare the table attributes
          if (CurrTableSig.TableName != SourceTableSignatures1[CurrTableSig.ID].TableName)
          {
            ReturnString += "\t(" + CurrTableSig.ID + ") Table Name in Signatures 2 does not match that of Signatures 1 \r\n";
          }
          if (CurrTableSig.CreateOrder != SourceTableSignatures1[CurrTableSig.ID].CreateOrder)
          {
            ReturnString += "\t(" + CurrTableSig.ID + ") Create Order in Signatures 2 does not match that of Signatures 1 \r\n";
          }
          if (CurrTableSig.CreateStatement != SourceTableSignatures1[CurrTableSig.ID].CreateStatement)
          {
            ReturnString += "\t(" + CurrTableSig.ID + ") Create Statement in Signatures 2 does not match that of Signatures 1 \r\n";
          }

          //Compare the column signatures
          foreach (ColumnSignature CurrColSig in CurrTableSig.Columns)
          {
            if (SourceTableSignatures1[CurrTableSig.ID].Columns.Contains(CurrColSig.ColumnName) == true)
            {
              if (CurrColSig.ColumnName != SourceTableSignatures1[CurrTableSig.ID].Columns[CurrColSig.ColumnName].ColumnName)
              {
                ReturnString += "\t\t(" + CurrTableSig.ID + ")(" + CurrColSig.ColumnName + ") Column Signature Name in Signature 2 does not match that of Signature 1 \r\n";
              }
              if (CurrColSig.DataType != SourceTableSignatures1[CurrTableSig.ID].Columns[CurrColSig.ColumnName].DataType)
              {
                ReturnString += "\t\t(" + CurrTableSig.ID + ")(" + CurrColSig.ColumnName + ") Column Signature Data Type in Signature 2 does not match that of Signature 1 \r\n";
              }
              if (CurrColSig.IsNullable != SourceTableSignatures1[CurrTableSig.ID].Columns[CurrColSig.ColumnName].IsNullable)
              {
                ReturnString += "\t\t(" + CurrTableSig.ID + ")(" + CurrColSig.ColumnName + ") Column Signature Nullable Status in Signature 2 does not match that of Signature 1 \r\n";
              }
            }
            else
            {
              ReturnString += "\t(" + CurrTableSig.ID + ") Column Signature '" + CurrColSig.ColumnName + "' in Signatures 2 not found in Signatures 1 \r\n";
            }
          }

          //Compare the update mappings
          foreach (UpdateMapping CurrUpdMapping in CurrTableSig.UpdateMappings)
          {
            if (SourceTableSignatures1[CurrTableSig.ID].UpdateMappings.Contains(CurrUpdMapping.ID) != true)
            {
              ReturnString += "\t(" + CurrTableSig.ID + ") Update Mapping '" + CurrUpdMapping.ID + "' in Signatures 2 not found in Signatures 1 \r\n";
            }
          }
        }
        else
        {
          ReturnString += "Table Signature '" + CurrTableSig.ID + "' in Signatures 2 not found in Signatures 1 \r\n";
        }
      }

      return ReturnString;
    }

    /// <summary>
    /// Copies the version and XML of one master TableSignatures row, chosen by tsf_ID, onto the
    /// working database's 'CurrentSignature' row. Nothing happens when the master row is missing.
    /// Because only an UPDATE is issued, a working database without that row is also left
    /// unchanged, and no result is returned either way.
    /// </summary>
    public void AddNewTableSignatureFileVersionFromMasterDatabase(string TargetDatabaseSignatureID)
    {
      DataSet TempDataSet = new DataSet();
      TempDataSet = ExecuteSQLQuery(oSettings.MasterDBConnectionString, "" +
        "SELECT * FROM TableSignatures WHERE tsf_ID = '" + HelperRoutines.MakeStringSQLSafe(TargetDatabaseSignatureID) + "'");

      if (HelperRoutines.DataSetHasRecords(TempDataSet))
      {
        string tempSQLString = "UPDATE BOM_TableSignature SET ";
        // Both values come from the first matching master row.
        tempSQLString += "dts_Version = '" + HelperRoutines.MakeStringSQLSafe(TempDataSet.Tables[0].Rows[0]["tsf_Version"].ToString()) + "'";
        tempSQLString += ", dts_SignatureFile = '" + HelperRoutines.MakeStringSQLSafe(TempDataSet.Tables[0].Rows[0]["tsf_FileScript"].ToString()) + "'";
        tempSQLString += " WHERE dts_ID = 'CurrentSignature'";

        ExecuteSQLNonQuery(oSettings.ConnectionString, tempSQLString);
      }
    }
    #endregion

    #region Master Database Signature Functions

    /// <summary>
    /// Lists the finalized master signatures whose previous version equals CurrentVersion, that is,
    /// the versions this database can move to next. Each match costs a second query through
    /// GetDatabaseSignature, which also parses the stored XML when GetTableSignatures is true.
    /// </summary>
    public DatabaseSignatureList GetAvailableSignatureFileVersions(string CurrentVersion, string ApplicationVersion, bool GetTableSignatures)
    {
      DatabaseSignatureList ReturnSignatures = new DatabaseSignatureList();
      DataSet ReturnDataSet = new DataSet();

      //Find out the different ways this database can be updated
      ReturnDataSet = ExecuteSQLQuery(oSettings.MasterDBConnectionString, "" +
        "SELECT tsf_ID, tsf_Version, tsf_PreviousVersion, tsf_Finalized " + 
        "FROM TableSignatures WHERE tsf_PreviousVersion = '" + 
        HelperRoutines.MakeStringSQLSafe(CurrentVersion) + "' AND tsf_Finalized = 1");
      if (HelperRoutines.DataSetHasRecords(ReturnDataSet))
      {
        foreach (DataRow currRow in ReturnDataSet.Tables[0].Rows)
        {
          ReturnSignatures.Add(GetDatabaseSignature(currRow["tsf_ID"].ToString(), GetTableSignatures));
        }
      }

      // The list is sorted descending by NumericalVersion, so the first entry has the highest
      // value; with no matches it stays empty.
      ReturnSignatures.SortColumn = "NumericalVersion";
      ReturnSignatures.SortingOrder = GenericComparer.SortOrder.Descending;
      ReturnSignatures.Sort();

      return ReturnSignatures;
    }

    /// <summary>
    /// Loads every master signature, finalized or not, from a single query rather than one query
    /// per row. The flag chooses both the column list and whether tsf_FileScript is parsed, so the
    /// two must change together. Reading tsf_FileScript from a row of the narrower query throws,
    /// because that column is absent.
    /// </summary>
    public DatabaseSignatureList GetAllDatabaseSignatures(bool GetTableSignatures)
    {
      DatabaseSignatureList ReturnSignatures = new DatabaseSignatureList();

      DataSet ReturnDataSet = new DataSet();

      if (GetTableSignatures == true)
      {
        ReturnDataSet = ExecuteSQLQuery(oSettings.MasterDBConnectionString, "" +
          "SELECT * FROM TableSignatures");
      }
      else
      {
        ReturnDataSet = ExecuteSQLQuery(oSettings.MasterDBConnectionString, "" +
          "SELECT tsf_ID, tsf_Version, tsf_PreviousVersion, tsf_Finalized FROM TableSignatures");
      }
      if (HelperRoutines.DataSetHasRecords(ReturnDataSet))
      {
        foreach (DataRow currRow in ReturnDataSet.Tables[0].Rows)
        {
          DatabaseSignature tempSignature = new DatabaseSignature();
          tempSignature.ID = currRow["tsf_ID"].ToString();
          tempSignature.Version = currRow["tsf_Version"].ToString();
          tempSignature.SourceVersion = currRow["tsf_PreviousVersion"].ToString();
          tempSignature.Finalized = Convert.ToBoolean(currRow["tsf_Finalized"]);
          if (GetTableSignatures == true)
          {
            // Each signature's table list gets the same version string as the signature itself.
            tempSignature.TableSignatures = CreateTableSignaturesFromExistingSignatureFile(
              currRow["tsf_FileScript"].ToString(), tempSignature.Version);
          }

          ReturnSignatures.Add(tempSignature);
        }
      }

      return ReturnSignatures;
    }

    /// <summary>
    /// Loads one master signature by ID, handling the flag the same way as
    /// GetAllDatabaseSignatures. When no row matches, a new DatabaseSignature is returned with none
    /// of its fields set here. Its ID keeps whatever default DatabaseSignature gives it rather than
    /// the requested ID.
    /// </summary>
    public DatabaseSignature GetDatabaseSignature(string DatabaseSignatureID, bool GetTableSignatures)
    {
      DatabaseSignature ReturnSignature = new DatabaseSignature();

      DataSet ReturnDataSet = new DataSet();

      if (GetTableSignatures == true)
      {
        ReturnDataSet = ExecuteSQLQuery(oSettings.MasterDBConnectionString, "" +
          "SELECT * FROM TableSignatures WHERE tsf_ID = '" + HelperRoutines.MakeStringSQLSafe(DatabaseSignatureID) + "'");
      }
      else
      {
        ReturnDataSet = ExecuteSQLQuery(oSettings.MasterDBConnectionString, "" +
          "SELECT tsf_ID, tsf_Version, tsf_PreviousVersion, tsf_Finalized FROM TableSignatures " +
          "WHERE tsf_ID = '" + HelperRoutines.MakeStringSQLSafe(DatabaseSignatureID) + "'");
      }
      if (HelperRoutines.DataSetHasRecords(ReturnDataSet))
      {
        ReturnSignature.ID = DatabaseSignatureID;
        ReturnSignature.Version = ReturnDataSet.Tables[0].Rows[0]["tsf_Version"].ToString();
        ReturnSignature.SourceVersion = ReturnDataSet.Tables[0].Rows[0]["tsf_PreviousVersion"].ToString();
        ReturnSignature.Finalized = Convert.ToBoolean(ReturnDataSet.Tables[0].Rows[0]["tsf_Finalized"]);
        if (GetTableSignatures == true)
        {
          ReturnSignature.TableSignatures = CreateTableSignaturesFromExistingSignatureFile(
            ReturnDataSet.Tables[0].Rows[0]["tsf_FileScript"].ToString(), ReturnSignature.Version);
        }
      }

      return ReturnSignature;
    }

    /// <summary>
    /// Inserts a master signature row from Version and SourceVersion, with tsf_Finalized fixed at
    /// 0. No tsf_ID or tsf_FileScript is supplied; the XML is stored separately through
    /// UpdateDatabaseSignatureXMLToMasterDatabase. GetAvailableSignatureFileVersions returns only
    /// rows with tsf_Finalized = 1, so a row added here is not offered as an upgrade, and nothing
    /// here sets that flag. Returns true when the insert reports a positive count.
    /// </summary>
    public bool AddDatabaseSignatureToMasterDatabase(DatabaseSignature SourceDatabaseSignature)
    {
      bool ReturnBool = false;
      int RecordsAffected = -1;

      string tempSQLString = "INSERT INTO TableSignatures ";
      tempSQLString += "(";
      tempSQLString += "tsf_Version";
      tempSQLString += ", tsf_PreviousVersion";
      tempSQLString += ", tsf_Finalized";
      tempSQLString += ") ";
      tempSQLString += "VALUES (";
      tempSQLString += "'" + HelperRoutines.MakeStringSQLSafe(SourceDatabaseSignature.Version) + "'";
      tempSQLString += ", '" + HelperRoutines.MakeStringSQLSafe(SourceDatabaseSignature.SourceVersion) + "'";
      tempSQLString += ", 0";
      tempSQLString += ");";

      RecordsAffected = ExecuteSQLNonQuery(oSettings.MasterDBConnectionString, tempSQLString);

      //Did the query do what it was supposed to?
      if (RecordsAffected > 0)
      {
        ReturnBool = true;
      }
      else
      {
        ReturnBool = false;
      }

      return ReturnBool;
    }

    /// <summary>
    /// Rewrites the version and previous version of the master row whose tsf_ID matches the
    /// signature's ID, leaving tsf_Finalized and tsf_FileScript untouched. Returns false when no
    /// row has that ID.
    /// </summary>
    public bool UpdateDatabaseSignatureToMasterDatabase(DatabaseSignature SourceDatabaseSignature)
    {
      bool ReturnBool = false;
      int RecordsAffected = -1;

      string tempSQLString = "UPDATE TableSignatures SET ";
      tempSQLString += "tsf_Version = '" + HelperRoutines.MakeStringSQLSafe(SourceDatabaseSignature.Version) + "'";
      tempSQLString += ", tsf_PreviousVersion = '" + HelperRoutines.MakeStringSQLSafe(SourceDatabaseSignature.SourceVersion) + "'";
      tempSQLString += " WHERE tsf_ID = '" + HelperRoutines.MakeStringSQLSafe(SourceDatabaseSignature.ID) + "'";

      RecordsAffected = ExecuteSQLNonQuery(oSettings.MasterDBConnectionString, tempSQLString);

      //Did the query do what it was supposed to?
      if (RecordsAffected > 0)
      {
        ReturnBool = true;
      }
      else
      {
        ReturnBool = false;
      }

      return ReturnBool;
    }

    /// <summary>
    /// Replaces only the stored XML of one master signature, for example text produced by
    /// CreateTableSignatureXML. Returns false when the ID matches no row.
    /// </summary>
    public bool UpdateDatabaseSignatureXMLToMasterDatabase(string DatabaseSignatureID, string SignatureXML)
    {
      bool ReturnBool = false;
      int RecordsAffected = -1;

      string tempSQLString = "UPDATE TableSignatures SET ";
      tempSQLString += "tsf_FileScript = '" + HelperRoutines.MakeStringSQLSafe(SignatureXML) + "'";
      tempSQLString += " WHERE tsf_ID = '" + HelperRoutines.MakeStringSQLSafe(DatabaseSignatureID) + "'";

      RecordsAffected = ExecuteSQLNonQuery(oSettings.MasterDBConnectionString, tempSQLString);

      //Did the query do what it was supposed to?
      if (RecordsAffected > 0)
      {
        ReturnBool = true;
      }
      else
      {
        ReturnBool = false;
      }

      return ReturnBool;
    }

    /// <summary>
    /// Deletes the master row that matches the signature's ID; ID is the only field read from the
    /// argument. Returns false when nothing was deleted.
    /// </summary>
    public bool RemoveDatabaseSignatureFromMasterDatabase(DatabaseSignature SourceDatabaseSignature)
    {
      bool ReturnBool = false;
      int RecordsAffected = -1;

      string tempSQLString = "DELETE FROM TableSignatures WHERE";
      tempSQLString += " tsf_ID = '" + HelperRoutines.MakeStringSQLSafe(SourceDatabaseSignature.ID) + "'";
      tempSQLString += ";";

      RecordsAffected = ExecuteSQLNonQuery(oSettings.MasterDBConnectionString, tempSQLString);

      //Did the query do what it was supposed to?
      if (RecordsAffected > 0)
      {
        ReturnBool = true;
      }
      else
      {
        ReturnBool = false;
      }

      return ReturnBool;
    }
    #endregion
  }
}
