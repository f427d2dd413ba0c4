/*
 * Carries the outcome of a run-and-export request, a success flag and exception text, and
 * round-trips it through XML the same way as the input data. Success is written as 1 or 0, and
 * elements are matched by name on load.
 */
using System;
using System.Text;
using System.Xml;

namespace ZALDETIA.IReportInterface {
   public class RunAndExportReportOutputData {
      #region Constructor
      public RunAndExportReportOutputData() {
      }
      #endregion

      #region Properties
      public bool Success { get; set; }
      public string Exception { get; set; }
      #endregion

      public string GetSerialization() {
         StringBuilder str = new StringBuilder();
         XmlWriter writer = XmlWriter.Create( str, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings() );

         writer.WriteStartElement( "RunAndExportReportOutputData" );

         writer.WriteStartElement( "Success" );
         writer.WriteString( Convert.ToInt32( this.Success ).ToString() );
         writer.WriteEndElement();

         writer.WriteStartElement( "Exception" );
         // A null Exception gives an empty element, so after loading it is an empty string, not
         // null.
         writer.WriteString( this.Exception );
         writer.WriteEndElement();

         writer.WriteEndElement();

         writer.Flush();
         writer.Close();

         return str.ToString();
      }

      public void LoadSerialization( string serialization ) {
         XmlDocument doc = new XmlDocument();
         doc.LoadXml( serialization );
         LoadSerialization( doc.DocumentElement );
      }

      /// <summary>
      /// Non-element children and unknown names are skipped, and a missing element leaves its
      /// property unchanged. Text in Success that is not an integer makes int.Parse throw.
      /// </summary>
      public void LoadSerialization( XmlNode node ) {
         IFormatProvider culture = System.Globalization.CultureInfo.InvariantCulture;

         foreach( XmlNode child in node.ChildNodes )	{
            if( child.NodeType == XmlNodeType.Element ) {
               string text = child.InnerText;
               switch( child.Name ) {
                  case "Success":
                     this.Success = Convert.ToBoolean( int.Parse( text ) );
                     break;
                  case "Exception":
                     this.Exception = text;
                     break;
               }
            }
         }
      }
   }
}
