/*
 * Holds the settings needed to run and export one report and turns them into an XML string and
 * back. GetSerialization writes each value as a child element of a RunAndExportReportInputData
 * root. LoadSerialization reads any root element's children by name, so the two must agree on
 * element names, while their order does not matter. Enums and the bool are stored as integers, and
 * the timeout element is written only when a timeout is set.
 */
using System;
using System.Globalization;
using System.Xml;
using System.Text;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;
using ZALDETIA.Reporting;

namespace ZALDETIA.IReportInterface {
   public class RunAndExportReportInputData  {

      #region Constructor
      /// <summary>
      /// Leaves every property at its type default (null references, Pdf, false and a null
      /// timeout), so LoadSerialization can fill only the elements it finds.
      /// </summary>
      public RunAndExportReportInputData() {
      }

      public RunAndExportReportInputData( ReportExportTypes exportType, string reportSource, 
         bool reportSourceIsFile, string xmlDefinition, string recordSetPattern, ActiveReportList allActiveReports,
         string destinationFileName, ActiveReportLayoutType layoutType, List<ScriptReference> scriptReferences,
         int? activeReportsTimeout ) {
         this.ExportType = exportType;
         this.ReportSource = reportSource;
         this.ReportSourceIsFile = reportSourceIsFile;
         this.XMLDefinition = xmlDefinition;
         this.RecordSetPattern = recordSetPattern;
         this.AllActiveReports = allActiveReports;
         this.DestinationFileName = destinationFileName;
         this.LayoutType = layoutType;
         this.ScriptReferences = scriptReferences;
         this.ActiveReportsTimeout = activeReportsTimeout;
      }
      #endregion

      #region Properties
      public ReportExportTypes ExportType { get; set; }
      public string ReportSource { get; set; }
      public bool ReportSourceIsFile { get; set; }
      public string XMLDefinition { get; set; }
      public string RecordSetPattern { get; set; }
      public ActiveReportList AllActiveReports { get; set; }
      public string DestinationFileName { get; set; }
      public ActiveReportLayoutType LayoutType { get; set; }
      public List<ZALDETIA.CommonLibrary.ScriptReference> ScriptReferences { get; set; }
      public int? ActiveReportsTimeout { get; set; }

      #endregion

      /// <summary>
      /// Writes the elements in alphabetical order of their names into a StringBuilder and returns
      /// the text. A null string property yields an empty element, which LoadSerialization reads
      /// back as an empty string rather than null.
      /// </summary>
      public string GetSerialization() {
         StringBuilder str = new StringBuilder();
         XmlWriter writer = XmlWriter.Create( str, XmlSettingHelper.GetSettings() );

         writer.WriteStartElement( "RunAndExportReportInputData" );

         if( ActiveReportsTimeout.HasValue ) {
            writer.WriteStartElement( "ActiveReportsTimeout" );
            writer.WriteString( ActiveReportsTimeout.Value.ToString() );
            writer.WriteEndElement();
         }

         writer.WriteStartElement( "AllActiveReports" );
         // The list writes into this wrapper element; on load, the wrapper's FirstChild is what
         // gets handed back to ActiveReportList.LoadSerialization.
         this.AllActiveReports.GetSerialization( writer );
         writer.WriteEndElement();

         writer.WriteStartElement( "DestinationFileName" );
         writer.WriteString( this.DestinationFileName );
         writer.WriteEndElement();

         writer.WriteStartElement( "ExportType" );
         // Stored as the enum's integer value, so for example MHtml becomes "3", which
         // LoadSerialization casts back to the enum.
         writer.WriteString( Convert.ToInt32( this.ExportType ).ToString() );
         writer.WriteEndElement();

         writer.WriteStartElement( "LayoutType" );
         writer.WriteString( Convert.ToInt32( this.LayoutType ).ToString() );
         writer.WriteEndElement();

         writer.WriteStartElement( "RecordSetPattern" );
         writer.WriteString( this.RecordSetPattern );
         writer.WriteEndElement();

         writer.WriteStartElement( "ReportSource" );
         writer.WriteString( this.ReportSource );
         writer.WriteEndElement();

         writer.WriteStartElement( "ReportSourceIsFile" );
         // Stored as 1 or 0; on load any nonzero integer reads as true.
         writer.WriteString( Convert.ToInt32( this.ReportSourceIsFile ).ToString() );
         writer.WriteEndElement();

         // No wrapper element is written here, because ScriptReference writes the list itself. The
         // loader hands the whole element named ScriptReferences to LoadSerializationList.
         ScriptReference.GetSerializationList( this.ScriptReferences, writer );

         writer.WriteStartElement( "XMLDefinition" );
         writer.WriteString( this.XMLDefinition );
         writer.WriteEndElement();

         writer.WriteEndElement();

         // Flushing and closing before reading the builder ensures all buffered output, including
         // closing tags, has reached the StringBuilder.
         writer.Flush();
         writer.Close();

         return str.ToString();
      }

      /// <summary>
      /// Parses the whole string as an XML document and loads from its root element; malformed XML
      /// makes LoadXml throw before any property changes.
      /// </summary>
      public void LoadSerialization( string serialization ) {
         XmlDocument doc = new XmlDocument();
         doc.LoadXml( serialization );
         LoadSerialization( doc.DocumentElement );
      }

      /// <summary>
      /// Reads only element children of node and matches them by name. Unknown names are ignored,
      /// and a missing element leaves its property as it was, so loading into a used instance can
      /// keep old values.
      /// </summary>
      public void LoadSerialization( XmlNode node ) {
         IFormatProvider culture = CultureInfo.InvariantCulture;

         foreach( XmlNode child in node.ChildNodes ) {
            if( child.NodeType == XmlNodeType.Element ) {
               string text = child.InnerText;
               switch( child.Name ) {
                  case "ActiveReportsTimeout":
                     // int.Parse throws on empty or non-numeric text, and properties set from
                     // earlier elements stay changed.
                     this.ActiveReportsTimeout = int.Parse( text );
                     break;
                  case "AllActiveReports": 
                     this.AllActiveReports = new ActiveReportList();
                     this.AllActiveReports.LoadSerialization( child.FirstChild );
                     break;
                  case "DestinationFileName":  
                     this.DestinationFileName = text;
                     break;
                  case "ExportType":
                     // The cast does not check the value, so an integer with no matching member,
                     // such as 7, is stored without error.
                     this.ExportType = ( ReportExportTypes )int.Parse( text );
                     break;
                  case "LayoutType":
                     this.LayoutType = ( ActiveReportLayoutType )int.Parse( text );
                     break;
                  case "RecordSetPattern":  
                     this.RecordSetPattern = text;
                     break;
                  case "ReportSource":
                     this.ReportSource = text;
                     break;
                  case "ReportSourceIsFile":
                     this.ReportSourceIsFile = Convert.ToBoolean( int.Parse( text ) );
                     break;
                  case "ScriptReferences":
                     this.ScriptReferences = ZALDETIA.CommonLibrary.ScriptReference.LoadSerializationList( child );
                     break;
                  case "XMLDefinition":
                     this.XMLDefinition = text;
                     break;
               }
            }
         }
      }

   }
}
