using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Shared XML writer settings and helpers so every serialized object produces the same indented
    /// output with no XML declaration.
    /// </summary>
    public static class XmlSettingHelper
    {
        /// <summary>
        /// ConformanceLevel.Auto lets the same settings serve both full documents and single
        /// fragments, such as one object's element written into a StringBuilder.
        /// </summary>
        public static XmlWriterSettings GetSettings()
        {
            return new XmlWriterSettings()
            {
                Indent = true,
                OmitXmlDeclaration = true,
                ConformanceLevel = ConformanceLevel.Auto
            };
        }


        public static string DocumentToString(XmlDocument Doc)
        {
            StringBuilder sb;
            XmlWriter xtw;


            sb = new StringBuilder();

            // Flush before Close so everything buffered reaches the StringBuilder before it is
            // read back as a string.
            xtw = XmlWriter.Create(sb, GetSettings());
            Doc.Save(xtw);
            xtw.Flush();
            xtw.Close();


            return sb.ToString();
        }

        /// <summary>
        ///  Save the Document to a stream without having to store it in a StringBuilder first.
        /// 
        /// The XmlWriter.Create(…) function and the XmlDocument.Save(…) function
        /// support a variety of stream types, including in-memory, file streams, TextWriter
        /// and StringBuilder as well as several more specific implementations of Stream or
        /// TextWriter. There is functionality to write directly to a file while writing a
        /// XmlDocument object, without having to use XmlTextWriter.
        /// We pass the settings to XmlWriter and write through it.
        /// 
        /// </summary>
        /// <param name="Doc">The Document to Save</param>
        /// <param name="FileName">The Filename to save it to</param>
        public static void SaveDocumentToFile(XmlDocument Doc, string FileName)
        {
            // The file is written through XmlWriter.Create so the shared settings apply; Close
            // releases the file handle.
            XmlWriter xtw = XmlWriter.Create(FileName, GetSettings());
            Doc.Save(xtw);
            xtw.Flush();
            xtw.Close();
        }
    }
}
