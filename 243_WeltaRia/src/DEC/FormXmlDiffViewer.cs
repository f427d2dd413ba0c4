/*
 * Compares two XML documents with the XmlDiff library, ignoring child order and comments. When
 * they match, it shows a message box; otherwise it renders an HTML side-by-side view and shows it
 * in a maximized, modal browser form. The constructor and Initialize are private, so the two
 * static Compare methods are the only entry points. The string overload first writes both strings
 * to temp files and then calls the file overload. Every temp file is deleted in a finally block,
 * and any delete error is swallowed.
 */
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Text;
using System.Windows.Forms;
using System.Xml;

using Microsoft.XmlDiffPatch;


using WeltaRia;

namespace WeltaRia.DEC
{
  public class FormXmlDiffViewer : System.Windows.Forms.Form
  {
    private System.Windows.Forms.HelpProvider hpHelpProvider;
    private const string HELP_FILE_NAME = "CenterPoint.chm";
    private const string HELP_FILE_TOPIC = "CenterPoint/Window_and_Door_Configurator/The_Window_and_Door_Configurator_Form.htm";

    private System.ComponentModel.IContainer components;
    private System.Windows.Forms.WebBrowser webBrowser1;

    FormXmlDiffViewer()
    {
      //
      // Required for Windows Form Designer support
      //
      this.InitializeComponent();
      hpHelpProvider = new HelpProvider();
      this.HelpButton = true;
      hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
      hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
      hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
      hpHelpProvider.SetShowHelp(this, true);
    }

    /// <summary>
    /// A null icon leaves the form's default icon in place. Navigate loads the HTML file written by
    /// WriteHtmlFile.
    /// </summary>
    void Initialize(Icon icon, string htmlFile)
    {
      if (null != icon)
      {
        this.Icon = icon;
      }
      this.webBrowser1.Navigate(htmlFile);
    }

    public static void CompareStringsAndShowResults(
      Form parentForm, 
      string resultsMatchMessage, 
      string sourceXml, 
      string destXml)
    {
        // These start as null, so if GetTempFileName throws, File.Delete gets null in the finally
        // block and its exception is swallowed.
        string leftFile = null;
        string rightFile = null;
        try
        {
            leftFile = Path.GetTempFileName();
            rightFile = Path.GetTempFileName();
            File.WriteAllText(leftFile, sourceXml, Encoding.UTF8);
            File.WriteAllText(rightFile, destXml, Encoding.UTF8);
            // The temp files must still exist while the comparison and the dialog run, so they are
            // deleted only after this call returns.
            CompareFilesAndShowResults(parentForm, resultsMatchMessage, leftFile, rightFile);
        }
        finally
        {
            try { File.Delete(leftFile); }
            catch { }

            try { File.Delete(rightFile); }
            catch { }
        }
    }

    public static void CompareFilesAndShowResults(
      Form parentForm, 
      string resultsMatchMessage, 
      string sourceFile, 
      string destFile)
    {
      // Documents that differ only in the order of child elements or in comments count as
      // matching.
      const XmlDiffOptions OPTIONS = XmlDiffOptions.IgnoreChildOrder | XmlDiffOptions.IgnoreComments;
      XmlDiff xmlDiff = new XmlDiff(OPTIONS);
      xmlDiff.Algorithm = XmlDiffAlgorithm.Precise;
      StringBuilder diffgramXml = new StringBuilder();
      // The XmlWriter writes straight into the StringBuilder, so diffgramXml holds the diffgram
      // once the writer is flushed.
      var stringWriter = diffgramXml;
      // ConformanceLevel.Auto and no XML declaration keep the diffgram text easy to reparse from a
      // string in WriteHtmlFile.
      XmlWriterSettings xmlWriterSettings = new XmlWriterSettings 
      { 
          Indent = false, 
          OmitXmlDeclaration = true, 
          ConformanceLevel = ConformanceLevel.Auto 
      };
      bool filesMatch;
      using (XmlWriter xmlWriter = XmlWriter.Create(stringWriter, xmlWriterSettings))
      {
          // The false argument compares whole documents rather than fragments. The method returns
          // true when the documents match under OPTIONS, and in any case writes the diffgram.
          filesMatch = xmlDiff.Compare(sourceFile, destFile, false, xmlWriter);
          // Flushing before the StringBuilder is read ensures the buffered diffgram text has
          // reached it.
          xmlWriter.Flush();
          xmlWriter.Close();
      }

      // The form is created even when the documents match, because its Text serves as the message
      // box caption.
      using (FormXmlDiffViewer formDiffer = new FormXmlDiffViewer())
      {
        if (filesMatch)
        {
          MessageBox.Show(parentForm, resultsMatchMessage, formDiffer.Text);
        }
        else
        {
            string htmlFile = Path.GetTempFileName();
            try
            {
                WriteHtmlFile(htmlFile, sourceFile, destFile, diffgramXml);
                // With no parent form, the icon is null and Initialize keeps the default icon.
                formDiffer.Initialize(parentForm?.Icon, htmlFile);
                // ShowDialog blocks until the viewer closes, so the HTML file is deleted only
                // after the user is done with it.
                formDiffer.ShowDialog(parentForm);
            }
            finally
            {
                try { File.Delete(htmlFile); }
                catch { }
            }
        }
      }
    }

    /// <summary>
    /// Writes an HTML page with a header row holding both file paths, followed by XmlDiffView's
    /// rendering of the diffgram applied to the left file.
    /// </summary>
    static void WriteHtmlFile(string htmlFile, string leftFile, string rightFile, StringBuilder diffgramXml)
    {
        using (FileStream fs = new FileStream(htmlFile, FileMode.Create, FileAccess.Write))
        using(StreamWriter sw = new StreamWriter(fs))
        {
            sw.WriteLine("<html><head>");
            sw.WriteLine("<style TYPE='text/css' MEDIA='screen'>");
            sw.Write("<!-- td { font-family: Courier New; font-size:14; } th { font-family: Arial; } p { font-family: Arial; } -->");
            sw.WriteLine("</style></head>");
            sw.WriteLine("<body><table border='0'><tr><td><table border='0'>");
            sw.WriteLine("<tr><th>" + leftFile + "</th><th>" + rightFile + "</th></tr><tr><td colspan=2><hr size=1></td></tr>");
            XmlDiffView xmlDiffView = new XmlDiffView();
            using (XmlTextReader srcReader = new XmlTextReader(leftFile))
            {
                // With a null resolver, the source reader does not fetch external resources such
                // as DTDs.
                srcReader.XmlResolver = null;
                using (var stringReader = new StringReader(diffgramXml.ToString()))
                using (XmlTextReader diffReader = new XmlTextReader(stringReader))
                {
                    // Load needs the original source and the diffgram together to rebuild both
                    // sides for display.
                    xmlDiffView.Load(srcReader, diffReader);
                    xmlDiffView.GetHtml(sw);
                }
            }
            // Closes the outer and inner tables opened in the body header.
            sw.WriteLine("</table></table></body></html>");
        }
    }

    /// <summary>
    /// Clean up any resources being used.
    /// </summary>
    protected override void Dispose(bool disposing)
    {
      if (disposing)
      {
        if (components != null)
        {
          components.Dispose();
        }
      }
      base.Dispose(disposing);
    }

    #region Windows Form Designer generated code
    /// <summary>
    /// Required method for Designer support - do not modify
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent()
    {
        System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormXmlDiffViewer));
        this.webBrowser1 = new System.Windows.Forms.WebBrowser();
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
        this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
        this.Controls.Add(this.webBrowser1);
        this.Name = "FormXmlDiffViewer";
        this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
        this.ResumeLayout(false);

    }
    #endregion
  }
}
