using System.IO;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using Microsoft.XmlDiffPatch;

namespace ZALDETIA.PKTesting
{
    /// <summary>
    /// Displays an HTML file containing an XmlDiff. This can also compare two
    /// xml files or an xml strings and shows the results or a message if there
    /// are no diffs.
    /// </summary>
    public class FormXmlDiffViewer : Form
    {
        /// <summary>
        /// Opens the PK Testing topic in CenterPoint.chm when the user presses F1 or the help
        /// button.
        /// </summary>
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/The_Tools_Menu/PK_Testing.htm";
        private System.ComponentModel.IContainer components = null;
        private WebBrowser webBrowser1;

        /// <summary>
        /// Main constructor called by the static methods.
        /// </summary>
        private FormXmlDiffViewer()
        {
            InitializeComponent();

            //  Help
            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);
        }

        /// <summary>
        /// Loads the icon and browser with the specified htmlFile.
        /// </summary>
        /// <param name="icon"></param>
        /// <param name="htmlFile"></param>
        private void Initialize(System.Drawing.Icon icon, string htmlFile)
        {
            // A null icon, as when no parent form is given, leaves the form's own icon in place.
            if (icon != null)
            {
                Icon = icon;
            }
            webBrowser1.Navigate(htmlFile);
        }

        /// <summary>
        /// This compares two xml loaded as strings in memory and displays any diffs in a form
        /// that contains an html document with the diff and if they are the same, a message box
        /// saying so.
        /// </summary>
        /// <param name="parentForm"></param>
        /// <param name="resultsMatchMessage"></param>
        /// <param name="sourceXml"></param>
        /// <param name="destXml"></param>
        public static void CompareStringsAndShowResults(Form parentForm, string resultsMatchMessage, string sourceXml, string destXml)
        {
            // Kept null until created so the finally block can tell a file was never made.
            // File.Delete(null) throws, and the empty catch absorbs that.
            string sourceFile = null;
            string destFile = null;
            try
            {
                // XmlDiff compares by path, so the in-memory strings are first written to temp
                // files.
                sourceFile = Path.GetTempFileName();
                destFile = Path.GetTempFileName();
                File.WriteAllText(sourceFile, sourceXml, Encoding.UTF8);
                File.WriteAllText(destFile, destXml, Encoding.UTF8);
                CompareFilesAndShowResults(parentForm, resultsMatchMessage, sourceFile, destFile);
            }
            finally
            {
                // Cleanup errors are swallowed so they never hide an exception from the comparison
                // itself.
                try { File.Delete(sourceFile); } catch { }
                try { File.Delete(destFile); } catch { }
            }
        }

        /// <summary>
        /// This compares two xml files and displays any diffs in a form that contains an html document
        /// with the diff and if they are the same, a message box saying so.
        /// </summary>
        /// <param name="parentForm"></param>
        /// <param name="resultsMatchMessage"></param>
        /// <param name="sourceFile"></param>
        /// <param name="destFile"></param>
        public static void CompareFilesAndShowResults(Form parentForm, string resultsMatchMessage, string sourceFile, string destFile)
        {
            // Compare the two xml files and put the diffgram into a StringBuilder.
            XmlDiff xmldiff = new XmlDiff(XmlDiffOptions.IgnoreChildOrder | XmlDiffOptions.IgnoreComments);
            // Precise is the slower but exact diff algorithm. Child order and comments are already
            // excluded from the comparison.
            xmldiff.Algorithm = XmlDiffAlgorithm.Precise;
            // Both inputs must be whole documents with a single root element, not fragments.
            const bool fragment = false;
            StringBuilder diffgramXml = new StringBuilder();
            XmlWriterSettings settings = new XmlWriterSettings();
            settings.Indent = false;
            settings.OmitXmlDeclaration = true;
            settings.ConformanceLevel = ConformanceLevel.Auto;
            bool identical;
            using (XmlWriter writer = XmlWriter.Create(diffgramXml, settings))
            {
                // Compare returns true when the documents match. Either way it writes a diffgram
                // to the writer.
                identical = xmldiff.Compare(sourceFile, destFile, fragment, writer);
                // Flushes the writer so the StringBuilder holds the full diffgram before the view
                // reads it.
                writer.Flush();
                writer.Close();
            }

            // Show the results in a Form...
            using (FormXmlDiffViewer frmViewer = new FormXmlDiffViewer())
            {
                // Differences were found so show them.
                if (!identical)
                {
                    // The HTML file must outlive the browser's load. ShowDialog blocks, so the
                    // file is deleted only after the viewer closes.
                    string htmlFile = Path.GetTempFileName();
                    try
                    {
                        WriteHtmlFile(htmlFile, sourceFile, destFile, diffgramXml);
                        frmViewer.Initialize(parentForm?.Icon, htmlFile);
                        frmViewer.ShowDialog(parentForm);
                        // Returning skips the "match" message box. The finally block still removes
                        // the HTML file.
                        return;
                    }
                    finally
                    {
                        try { File.Delete(htmlFile); } catch { }
                    }
                }

                // No differences! Say so in a message box.
                MessageBox.Show(parentForm, resultsMatchMessage, frmViewer.Text);
            }
        }

        /// <summary>
        /// Creates the html document used for displaying the xml diffs
        /// </summary>
        /// <param name="htmlFile"></param>
        /// <param name="sourceFile"></param>
        /// <param name="destFile"></param>
        /// <param name="diffgramXml"></param>
        private static void WriteHtmlFile(string htmlFile, string sourceFile, string destFile, StringBuilder diffgramXml)
        {
            using (var fsOut = new FileStream(htmlFile, FileMode.Create, FileAccess.Write))
            using (var hFile = new StreamWriter(fsOut))
            {
                // Create the Style portion of the html document.
                hFile.WriteLine("<html><head>");
                hFile.WriteLine("<style TYPE='text/css' MEDIA='screen'>");
                hFile.Write("<!-- td { font-family: Courier New; font-size:14; } th { font-family: Arial; } p { font-family: Arial; } -->");
                hFile.WriteLine("</style></head>");

                hFile.WriteLine("<body><table border='0'><tr><td><table border='0'>");
                hFile.WriteLine("<tr><th>" + sourceFile + "</th><th>" + destFile + "</th></tr><tr><td colspan=2><hr size=1></td></tr>");

                // Create the xml differences from the diffgramXml parameter and write them to the hFile.
                XmlDiffView xmlDiffView = new XmlDiffView();
                // XmlDiffView needs the original document as well as the diffgram to render both
                // sides.
                using (var original_xml_reader = new XmlTextReader(sourceFile))
                {
                    // External DTDs and entities are not fetched while the source file is read.
                    original_xml_reader.XmlResolver = null;
                    using (var sr = new StringReader(diffgramXml.ToString()))
                    using (var diffgram_xml_reader = new XmlTextReader(sr))
                    {
                        xmlDiffView.Load(original_xml_reader, diffgram_xml_reader);
                        xmlDiffView.GetHtml(hFile);
                    }
                }
                // Closes both tables and the body opened above. The HTML that GetHtml writes sits
                // between them.
                hFile.WriteLine("</table></table></body></html>");
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormXmlDiffViewer));
            this.webBrowser1 = new WebBrowser();
            this.SuspendLayout();
            // 
            // webBrowser1
            // 
            this.webBrowser1.AllowNavigation = false;
            this.webBrowser1.AllowWebBrowserDrop = false;
            resources.ApplyResources(this.webBrowser1, "webBrowser1");
            this.webBrowser1.Name = "webBrowser1";
            // 
            // FormXmlDiffViewer
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.webBrowser1);
            this.Name = "FormXmlDiffViewer";
            this.WindowState = FormWindowState.Maximized;
            this.ResumeLayout(false);
        }
    }
}
