// Stand-in for the ActiveReports v2 report engine (DataDynamics.ActiveReports), a whole outside product: only the
// members the suite calls. A report is a list of sections holding controls; its layout is read from an embedded
// resource, a file or a stream whose XML lists them (<Section Name=".." Type="Detail"><Control Type="TextBox"
// Name=".." Text=".."/></Section>); Run fills a Document with one page holding the controls' texts; the exports
// write those texts (text export) or an empty file. No rendering, printing or designer.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Xml;

namespace DataDynamics.ActiveReports
{
    /// <summary>
    /// The layout must be loaded before Run, because Run works only from the sections and controls
    /// that LoadLayout placed in Sections. Run then replaces Document and CurrentPage with a new
    /// document of one page. That page holds the text of each visible control with a non-empty
    /// text, in section order. DataSource and Script are kept but never read, so data binding and
    /// report scripts have no effect here.
    /// </summary>
    public class ActiveReport : Component
    {
        private readonly Dictionary<string, object> m_oNamedItems = new Dictionary<string, object>();
        public SectionCollection Sections { get; } = new SectionCollection();
        public object DataSource { get; set; }
        public string ExpressionErrorMessage { get; set; }
        public PageSettings PageSettings { get; } = new PageSettings();
        public Document.Document Document { get; private set; } = new Document.Document();
        public Document.Page CurrentPage { get; private set; } = new Document.Page();
        public StyleSheet StyleSheet { get; } = new StyleSheet();
        public string Script { get; set; }
        public bool IsDirty { get; set; }

        public void AddNamedItem(string name, object item) { m_oNamedItems[name] = item; }
        public void SetLicense(string key) { }

        public void LoadLayout(Type type, string resourceName)
        {
            Stream stream = type.Assembly.GetManifestResourceStream(resourceName);
            if (stream == null)
                throw new ArgumentException("Layout resource " + resourceName + " not found.");
            using (stream) LoadLayout(stream);
        }

        public void LoadLayout(string fileName)
        {
            using (Stream stream = File.OpenRead(fileName)) LoadLayout(stream);
        }

        public void LoadLayout(Stream stream)
        {
            XmlDocument doc = new XmlDocument();
            doc.Load(stream);
            Sections.Clear();
            foreach (XmlElement s in doc.GetElementsByTagName("Section"))
            {
                Section section = Section.Create(s.GetAttribute("Type"), s.GetAttribute("Name"));
                foreach (XmlElement c in s.GetElementsByTagName("Control"))
                {
                    ARControl control = ARControl.Create(c.GetAttribute("Type"));
                    control.Name = c.GetAttribute("Name");
                    control.Text = c.GetAttribute("Text");
                    if (control is SubReport subReport) subReport.ReportName = c.GetAttribute("ReportName");
                    section.Controls.Add(control);
                }
                Sections.Add(section);
            }
            IsDirty = false;
        }

        public void Run() { Run(true); }

        /// <summary>
        /// Each section raises Format and BeforePrint once, and syncDocument is ignored. In
        /// ActiveReports, a Detail section is formatted once for each record of the data source.
        /// </summary>
        public void Run(bool syncDocument)
        {
            Document = new Document.Document();
            Document.Page page = new Document.Page { Orientation = PageSettings.Orientation };
            foreach (Section section in Sections)
            {
                section.RaiseFormat(this);
                foreach (ARControl control in section.Controls)
                    if (control.Visible && !string.IsNullOrEmpty(control.Text))
                        page.Texts.Add(control.Text);
            }
            Document.Pages.Add(page);
            CurrentPage = page;
        }
    }

    public class SectionCollection : CollectionBase
    {
        public Section this[int index] => (Section)List[index];
        public Section this[string name]
        {
            get
            {
                foreach (Section s in List) if (s.Name == name) return s;
                return null;
            }
        }
        public void Add(Section section) { List.Add(section); }
    }

    public class Section
    {
        public string Name { get; set; }
        public bool Visible { get; set; } = true;
        public ControlCollection Controls { get; } = new ControlCollection();
        public event EventHandler Format;
        public event EventHandler BeforePrint;

        internal void RaiseFormat(object report)
        {
            Format?.Invoke(this, EventArgs.Empty);
            BeforePrint?.Invoke(this, EventArgs.Empty);
        }

        internal static Section Create(string type, string name)
        {
            Section s;
            switch (type)
            {
                case "PageHeader": s = new PageHeader(); break;
                case "PageFooter": s = new PageFooter(); break;
                case "GroupHeader": s = new GroupHeader(); break;
                case "GroupFooter": s = new GroupFooter(); break;
                case "ReportHeader": s = new ReportHeader(); break;
                case "ReportFooter": s = new ReportFooter(); break;
                default: s = new Detail(); break;
            }
            s.Name = name;
            return s;
        }
    }

    public class Detail : Section { }
    public class PageHeader : Section { }
    public class PageFooter : Section { }
    public class GroupHeader : Section { }
    public class GroupFooter : Section { }
    public class ReportHeader : Section { }
    public class ReportFooter : Section { }

    public class ControlCollection : CollectionBase
    {
        public ARControl this[int index] => (ARControl)List[index];
        public void Add(ARControl control) { List.Add(control); }
    }

    public class ARControl
    {
        public string Name { get; set; }
        public bool Visible { get; set; } = true;
        public virtual string Text { get; set; }

        internal static ARControl Create(string type)
        {
            switch (type)
            {
                case "Label": return new Label();
                case "CheckBox": return new CheckBox();
                case "Line": return new Line();
                case "Shape": return new Shape();
                case "Picture": return new Picture();
                case "Barcode": return new Barcode();
                case "SubReport": return new SubReport();
                default: return new TextBox();
            }
        }
    }

    public class TextBox : ARControl
    {
        public Font Font { get; set; } = new Font(FontFamily.GenericSansSerif, 10f);
        public string ClassName { get; set; }
        public TextAlignment Alignment { get; set; }
        public object Value { get => Text; set => Text = value?.ToString(); }
    }

    public class Label : TextBox { }
    public class CheckBox : TextBox { public bool Checked { get; set; } }
    public class Line : ARControl { }
    public class Shape : ARControl { }
    public class Picture : ARControl { public Image Image { get; set; } }
    public class Barcode : ARControl { }

    public class SubReport : ARControl
    {
        public ActiveReport Report { get; set; }
        public string ReportName { get; set; }
    }

    public enum TextAlignment { Left, Center, Right, Justify }

    public class Margins
    {
        public float Top { get; set; } = 1f;
        public float Bottom { get; set; } = 1f;
        public float Left { get; set; } = 1f;
        public float Right { get; set; } = 1f;
    }

    public class PageSettings
    {
        public Margins Margins { get; } = new Margins();
        public Document.PageOrientation Orientation { get; set; } = Document.PageOrientation.Portrait;
        public float PaperHeight { get; set; } = 11f;
        public float PaperWidth { get; set; } = 8.5f;
        public PaperKind PaperKind { get; set; } = PaperKind.Letter;
        public PaperSourceKind PaperSource { get; set; } = PaperSourceKind.AutomaticFeed;
        public string PaperSourceName { get; set; } = string.Empty;
    }

    public class StyleSheet
    {
        private readonly List<Style> m_alStyles = new List<Style> { new Style { Name = "Normal" } };
        public int Count => m_alStyles.Count;
        public Style this[int index] => m_alStyles[index];
    }

    public class Style { public string Name { get; set; } }
}

namespace DataDynamics.ActiveReports.DataSources
{
    public class XMLDataSource
    {
        public string RecordsetPattern { get; set; }
        public string FileURL { get; set; }
        public XmlDocument Document { get; private set; }

        public void LoadXML(string xml)
        {
            Document = new XmlDocument();
            Document.LoadXml(xml);
        }
    }
}

namespace DataDynamics.ActiveReports.Document
{
    public enum PageOrientation { Default, Portrait, Landscape }
    public enum Units { Inches, Hundredths, Pixels }

    public class Document : IDisposable
    {
        public string Name { get; set; }
        public List<Page> Pages { get; } = new List<Page>();
        public Printer Printer { get; } = new Printer();
        public void Print(bool showPrintDialog, bool showPrintProgressDialog, bool usePrintingThread) { }
        public void Dispose() { }
    }

    public class Page
    {
        public PageOrientation Orientation { get; set; }
        public Units Units { get; set; }
        public float Width { get; set; } = 850f;
        public float Height { get; set; } = 1100f;
        public List<string> Texts { get; } = new List<string>();
        public void Draw(Graphics graphics, RectangleF bounds)
        {
            float y = bounds.Top;
            using (Font font = new Font(FontFamily.GenericSansSerif, 10f))
                foreach (string text in Texts) { graphics.DrawString(text, font, Brushes.Black, bounds.Left, y); y += font.Height; }
        }
    }

    public class Printer : PrintDocument
    {
        public string PrinterName { get => PrinterSettings.PrinterName; set => PrinterSettings.PrinterName = value; }
        public bool Landscape { get => DefaultPageSettings.Landscape; set => DefaultPageSettings.Landscape = value; }
        public PaperKind PaperKind { get; set; } = PaperKind.Letter;
        public PaperSize PaperSize { get; set; } = new PaperSize("Custom", 850, 1100);
    }
}

namespace DataDynamics.ActiveReports.Interop
{
    public class SystemPrinter
    {
        private Bitmap m_oPage = new Bitmap(1, 1);
        public string PrinterName { get; set; }
        public bool Landscape { get; set; }
        public Graphics Graphics { get; private set; }
        public void StartJob(string name) { Graphics = Graphics.FromImage(m_oPage); }
        public void StartPage() { }
        public void EndPage() { }
        public void EndJob() { Graphics?.Dispose(); }
    }
}

namespace DataDynamics.ActiveReports.Export
{
    /// <summary>The exports of the stand-in: the page texts, one line each, for text; an empty file otherwise.</summary>
    public abstract class DocumentExport : IDisposable
    {
        /// <summary>
        /// The base export writes nothing to the stream. PdfExport, RtfExport and TiffExport do not
        /// override it, so they leave the stream empty, whereas ActiveReports writes the document
        /// in each of those formats.
        /// </summary>
        public virtual void Export(Document.Document document, Stream stream) { }
        public void Dispose() { }
    }
}

namespace DataDynamics.ActiveReports.Export.Pdf { public class PdfExport : Export.DocumentExport { } }
namespace DataDynamics.ActiveReports.Export.Rtf { public class RtfExport : Export.DocumentExport { } }

namespace DataDynamics.ActiveReports.Export.Tiff
{
    public enum CompressionScheme { None, Ccitt3, Ccitt4, Lzw, Rle }
    public class TiffExport : Export.DocumentExport
    {
        public CompressionScheme CompressionScheme { get; set; }
        public bool Dither { get; set; }
    }
}

namespace DataDynamics.ActiveReports.Export.Text
{
    public class TextExport : Export.DocumentExport
    {
        public string TextDelimiter { get; set; } = " ";
        public string PageDelimiter { get; set; } = "\f";
        public bool SupressEmptyLines { get; set; }

        /// <summary>
        /// The text of each page goes out one line at a time, with PageDelimiter written between
        /// pages but not after the last one. With SupressEmptyLines set, texts that are only
        /// whitespace are dropped.
        /// </summary>
        public override void Export(Document.Document document, Stream stream)
        {
            StreamWriter writer = new StreamWriter(stream);
            for (int i = 0; i < document.Pages.Count; i++)
            {
                if (i > 0) writer.Write(PageDelimiter);
                foreach (string text in document.Pages[i].Texts)
                    if (!SupressEmptyLines || text.Trim().Length > 0)
                        writer.WriteLine(text);
            }
            writer.Flush();
        }
    }
}
