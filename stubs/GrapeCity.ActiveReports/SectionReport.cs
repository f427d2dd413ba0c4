// Stand-in for the ActiveReports v9 section report engine (GrapeCity.ActiveReports), a whole outside product: only
// the members the suite calls. A report is a list of sections holding controls; its layout is read from XML that
// lists them (<Section Type="Detail" Name=".."><Control Type="TextBox" Name=".." Text=".." DataField=".."/></Section>).
// Run lays out the controls' texts on pages of six lines an inch: a control with a DataField shows the text of that
// XPath from the record (relative) or the data (absolute); a Detail section repeats for each record of the XML data
// source's RecordsetPattern, the other sections come once. The text and HTML exports write those texts, the other
// exports an empty file. No rendering, scripting, printing or designer.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Net;
using System.Xml;
using GrapeCity.ActiveReports.Document;
using GrapeCity.ActiveReports.Document.Section;
using GrapeCity.ActiveReports.SectionReportModel;

namespace GrapeCity.ActiveReports
{
    public class SectionReport : Component
    {
        private readonly Dictionary<string, object> m_oNamedItems = new Dictionary<string, object>();
        private readonly List<string> m_alScriptReferences = new List<string>();
        public SectionCollection Sections { get; } = new SectionCollection();
        public object DataSource { get; set; }
        public string ExpressionErrorMessage { get; set; }
        public PageSettings PageSettings { get; } = new PageSettings();
        public SectionDocument Document { get; private set; } = new SectionDocument();
        public Page CurrentPage { get; private set; } = new Page();
        public StyleSheet StyleSheet { get; } = new StyleSheet();
        public string Script { get; set; }
        public bool IsDirty { get; set; }

        public void AddNamedItem(string name, object item) { m_oNamedItems[name] = item; }

        /// <summary>Throws where the assembly can't be found, as a script reference the report can't load.</summary>
        public void AddScriptReference(string reference)
        {
            System.Reflection.AssemblyName.GetAssemblyName(reference);
            m_alScriptReferences.Add(reference);
        }

        public void LoadLayout(XmlReader reader)
        {
            XmlDocument doc = new XmlDocument();
            doc.Load(reader);
            Sections.Clear();
            foreach (XmlElement s in doc.GetElementsByTagName("Section"))
            {
                Section section = new Section { Name = s.GetAttribute("Name"), Type = s.GetAttribute("Type") };
                foreach (XmlElement c in s.GetElementsByTagName("Control"))
                {
                    ARControl control = ARControl.Create(c.GetAttribute("Type"));
                    control.Name = c.GetAttribute("Name");
                    control.Text = c.GetAttribute("Text");
                    control.DataField = c.GetAttribute("DataField");
                    if (control is SubReport subReport) subReport.ReportName = c.GetAttribute("ReportName");
                    section.Controls.Add(control);
                }
                Sections.Add(section);
            }
            IsDirty = false;
        }

        public void Run(bool syncDocument)
        {
            Document = new SectionDocument();
            Data.XMLDataSource source = DataSource as Data.XMLDataSource;
            XmlNode data = source?.GetData();
            XmlNodeList records = data?.SelectNodes(source.RecordsetPattern);
            XmlNode first = records != null && records.Count > 0 ? records[0] : data;
            int linesPerPage = Math.Max(1, (int)((PageSettings.PaperHeight - PageSettings.Margins.Top - PageSettings.Margins.Bottom) * 6));
            Page page = null;
            foreach (Section section in Sections)
                foreach (XmlNode record in section.Type == "Detail" && records != null ? (IEnumerable)records : new[] { first })
                    foreach (ARControl control in section.Controls)
                    {
                        if (!string.IsNullOrEmpty(control.DataField))
                            control.Text = record?.SelectSingleNode(control.DataField)?.InnerText;
                        if (!control.Visible || string.IsNullOrEmpty(control.Text))
                            continue;
                        if (page == null || page.Texts.Count == linesPerPage)
                            Document.Pages.Add(page = new Page { Orientation = PageSettings.Orientation });
                        page.Texts.Add(control.Text);
                    }
            // A report with nothing to show still makes its one page.
            if (page == null)
                Document.Pages.Add(page = new Page { Orientation = PageSettings.Orientation });
            CurrentPage = page;
        }
    }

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
        public PageOrientation Orientation { get; set; } = PageOrientation.Portrait;
        public float PaperHeight { get; set; } = 11f;
        public float PaperWidth { get; set; } = 8.5f;
        public PaperKind PaperKind { get; set; } = PaperKind.Letter;
        public PaperSourceKind PaperSource { get; set; } = PaperSourceKind.AutomaticFeed;
        public string PaperSourceName { get; set; } = string.Empty;
    }

    public class SystemPrinter
    {
        private readonly Bitmap m_oPage = new Bitmap(1, 1);
        public string PrinterName { get; set; }
        public bool Landscape { get; set; }
        public Graphics Graphics { get; private set; }
        /// <summary>
        /// Graphics draws on a one-pixel bitmap in this stub, so no page reaches a printer, unlike
        /// the ActiveReports SystemPrinter, which prints to the printer it names.
        /// </summary>
        public void StartJob(string name) { Graphics = Graphics.FromImage(m_oPage); }
        public void StartPage() { }
        public void EndPage() { }
        public void EndJob() { Graphics?.Dispose(); }
    }

    public static class PrintExtension
    {
        /// <summary>
        /// Prints nothing and returns false in this stub, whatever the arguments, unlike the
        /// ActiveReports extension, which sends the document to a printer.
        /// </summary>
        public static bool Print(this SectionDocument document, bool showPrintDialog, bool showPrintProgressDialog, bool usePrintingThread) { return false; }
    }
}

namespace GrapeCity.ActiveReports.SectionReportModel
{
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
        public string Type { get; set; }
        public ControlCollection Controls { get; } = new ControlCollection();
    }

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
        public string DataField { get; set; }

        internal static ARControl Create(string type)
        {
            switch (type)
            {
                case "Label": return new Label();
                case "CheckBox": return new CheckBox();
                case "SubReport": return new SubReport();
                default: return new TextBox();
            }
        }
    }

    public class TextBox : ARControl
    {
        public Font Font { get; set; } = new Font(FontFamily.GenericSansSerif, 10f);
        public string ClassName { get; set; }
        public Rendering.TextAlignment Alignment { get; set; }
    }

    public class Label : TextBox { }
    public class CheckBox : TextBox { public bool Checked { get; set; } }

    public class SubReport : ARControl
    {
        public SectionReport Report { get; set; }
        public string ReportName { get; set; }
    }

    public class StyleSheet
    {
        private readonly List<Style> m_alStyles = new List<Style> { new Style { Name = "Normal" } };
        public int Count => m_alStyles.Count;
        public Style this[int index] => m_alStyles[index];
    }

    public class Style { public string Name { get; set; } }
}

namespace GrapeCity.ActiveReports.Rendering
{
    public enum TextAlignment { Left, Center, Right, Justify }
}

namespace GrapeCity.ActiveReports.Data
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

        /// <summary>The XML given, else the file of FileURL; null for neither.</summary>
        internal XmlDocument GetData()
        {
            if (Document == null && !string.IsNullOrEmpty(FileURL))
            {
                Document = new XmlDocument();
                Document.Load(FileURL);
            }
            return Document;
        }
    }
}

namespace GrapeCity.ActiveReports.Extensibility.Printing
{
    public class Printer : PrintDocument
    {
        public string PrinterName { get => PrinterSettings.PrinterName; set => PrinterSettings.PrinterName = value; }
        public bool Landscape { get => DefaultPageSettings.Landscape; set => DefaultPageSettings.Landscape = value; }
        public PaperKind PaperKind { get; set; } = PaperKind.Letter;
        public PaperSize PaperSize { get; set; } = new PaperSize("Custom", 850, 1100);
    }
}

namespace GrapeCity.ActiveReports.Document
{
    public class SectionDocument : IDisposable
    {
        public string Name { get; set; }
        public List<Page> Pages { get; } = new List<Page>();
        public Extensibility.Printing.Printer Printer { get; } = new Extensibility.Printing.Printer();
        public void Dispose() { }
    }
}

namespace GrapeCity.ActiveReports.Document.Section
{
    public enum PageOrientation { Default, Portrait, Landscape }
    public enum Units { Inches, Hundredths, Pixels }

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
}

namespace GrapeCity.ActiveReports.Export
{
    /// <summary>The exports of the stand-in: the page texts, one line each, for text, in paragraphs for HTML; an empty file otherwise.</summary>
    public abstract class SectionExport : IDisposable
    {
        public virtual void Export(SectionDocument document, Stream stream) { }
        public void Dispose() { }
    }
}

namespace GrapeCity.ActiveReports.Export.Pdf.Section { public class PdfExport : Export.SectionExport { } }
namespace GrapeCity.ActiveReports.Export.Word.Section { public class RtfExport : Export.SectionExport { } }

namespace GrapeCity.ActiveReports.Export.Image.Tiff.Section
{
    public enum CompressionScheme { None, Ccitt3, Ccitt4, Lzw, Rle }
    public class TiffExport : Export.SectionExport
    {
        public CompressionScheme CompressionScheme { get; set; }
        public bool Dither { get; set; }
    }
}

namespace GrapeCity.ActiveReports.Export.Html.Section
{
    public class HtmlExport : Export.SectionExport
    {
        public Enum BookmarkStyle { get; set; }
        public Enum CharacterSet { get; set; }
        public bool CreateFramesetPage { get; set; }
        public bool IncludeHtmlHeader { get; set; } = true;
        public bool IncludePageMargins { get; set; }
        public bool MultiPage { get; set; }
        public Enum OutputType { get; set; }
        public bool Pagination { get; set; }
        public bool RemoveVerticalSpace { get; set; }
        public string Title { get; set; }

        /// <summary>The page texts, a paragraph each, in one HTML page.</summary>
        public override void Export(SectionDocument document, Stream stream)
        {
            StreamWriter writer = new StreamWriter(stream);
            writer.WriteLine("<html><head><title>" + WebUtility.HtmlEncode(Title) + "</title></head><body>");
            foreach (Page page in document.Pages)
                foreach (string text in page.Texts)
                    writer.WriteLine("<p>" + WebUtility.HtmlEncode(text) + "</p>");
            writer.WriteLine("</body></html>");
            writer.Flush();
        }

        /// <summary>
        /// Both overloads that take a page range ignore it in this stub and write every page,
        /// unlike ActiveReports, which exports only the pages the range names.
        /// </summary>
        public void Export(SectionDocument document, Stream stream, string pageRange) { Export(document, stream); }
        public void Export(SectionDocument document, string filePath, string pageRange)
        {
            using (Stream stream = File.Create(filePath)) Export(document, stream);
        }
    }
}

namespace GrapeCity.ActiveReports.Export.Xml.Section
{
    public class TextExport : Export.SectionExport
    {
        public string TextDelimiter { get; set; } = " ";
        public string PageDelimiter { get; set; } = "\f";
        public bool SuppressEmptyLines { get; set; }

        public override void Export(SectionDocument document, Stream stream)
        {
            StreamWriter writer = new StreamWriter(stream);
            for (int i = 0; i < document.Pages.Count; i++)
            {
                if (i > 0) writer.Write(PageDelimiter);
                foreach (string text in document.Pages[i].Texts)
                    if (!SuppressEmptyLines || text.Trim().Length > 0)
                        writer.WriteLine(text);
            }
            writer.Flush();
        }
    }
}
