// Stand-in for the ActiveReports v9 viewer control (GrapeCity.ActiveReports.Viewer.Win): a plain user control that
// shows the document's page texts in a list under a tool strip holding the print and copy buttons callers look for.
// No page rendering.
using System.Windows.Forms;
using GrapeCity.ActiveReports.Document;

namespace GrapeCity.Viewer.Common.Model
{
    public enum ViewType { SinglePage, MultiplePage, Continuous }
}

namespace GrapeCity.ActiveReports.Viewer.Win
{
    public class SidebarPanel : Panel { }

    public class ViewerToolbar
    {
        public ToolStrip ToolStrip { get; } = new ToolStrip();

        /// <summary>
        /// The strip holds only these three items in this stub, unlike the ActiveReports viewer,
        /// whose tool strip also carries navigation, zoom and other buttons.
        /// </summary>
        internal ViewerToolbar()
        {
            ToolStrip.Items.Add(new ToolStripButton("Print") { Name = "tsbPrint" });
            ToolStrip.Items.Add(new ToolStripSeparator());
            ToolStrip.Items.Add(new ToolStripButton("Copy") { Name = "tsbCopy" });
        }
    }

    public class ReportViewerSettings
    {
        public bool RepositionPage { get; set; }
        public float Zoom { get; set; } = 1f;
    }

    public class Viewer : UserControl
    {
        private readonly ListBox m_oPageTexts = new ListBox { Dock = DockStyle.Fill };
        private SectionDocument m_oDocument;

        public Viewer()
        {
            Controls.Add(m_oPageTexts);
            Controls.Add(Toolbar.ToolStrip);
        }

        public int CurrentPage { get; set; }
        public int MultiplePageCols { get; set; }
        public int MultiplePageRows { get; set; }
        public GrapeCity.Viewer.Common.Model.ViewType ViewType { get; set; }
        public ViewerToolbar Toolbar { get; } = new ViewerToolbar();
        public ReportViewerSettings ReportViewer { get; } = new ReportViewerSettings();
        public Control TableOfContents { get; } = new SidebarPanel();

        public SectionDocument Document
        {
            get { return m_oDocument; }
            set
            {
                m_oDocument = value;
                m_oPageTexts.Items.Clear();
                if (value != null)
                    foreach (Document.Section.Page page in value.Pages)
                        foreach (string text in page.Texts) m_oPageTexts.Items.Add(text);
            }
        }
    }
}
