// Stand-in for the ActiveReports v2 viewer control and its toolbar (DataDynamics.ActiveReports.Viewer/Toolbar):
// a plain user control that shows the document's page texts in a list, with the toolbar's 22 standard tools
// (tool 14 holding the zoom combo) so that callers can relabel them. No page rendering.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace DataDynamics.ActiveReports.Toolbar
{
    public enum ButtonStyle { Icon, Text, TextAndIcon }

    public class Tool
    {
        public long Id { get; set; }
        public string Caption { get; set; }
        public string ToolTip { get; set; }
        public bool Enabled { get; set; } = true;
        public bool Visible { get; set; } = true;
    }

    public class Button : Tool
    {
        public int ImageIndex { get; set; }
        public ButtonStyle ButtonStyle { get; set; }
    }

    public class Separator : Tool { }

    public class PlaceHolder : Tool { public Control Control { get; set; } }

    public class ToolClickEventArgs : EventArgs
    {
        public ToolClickEventArgs(Tool tool) { Tool = tool; }
        public Tool Tool { get; }
    }

    public delegate void ToolClickEventHandler(object sender, ToolClickEventArgs e);

    public class Toolbar
    {
        public Toolbar()
        {
            // Every tool except 14 starts here as a bare Button with no caption, tooltip or image,
            // unlike the ActiveReports toolbar, which comes with its tools already labelled and
            // drawn.
            for (int i = 0; i < 22; i++)
                Tools.Add(i == 14 ? new PlaceHolder { Id = i, Control = new Viewer.ZoomCombo() } : (Tool)new Button { Id = i });
        }
        public Font Font { get; set; }
        public bool Visible { get; set; } = true;
        public ImageList Images { get; } = new ImageList();
        public List<Tool> Tools { get; } = new List<Tool>();
    }
}

namespace DataDynamics.ActiveReports.Viewer
{
    public enum ViewType { SinglePage, MultiplePage, Continuous, Normal = SinglePage }

    public class ZoomCombo : ComboBox { }

    public class ReportViewer
    {
        public int CurrentPage { get; set; }
        public int MultiplePageCols { get; set; }
        public int MultiplePageRows { get; set; }
        public ViewType ViewType { get; set; }
        public bool RepositionPage { get; set; }
        public bool RulerVisible { get; set; }
        public float Zoom { get; set; } = 1f;
    }

    public class TableOfContents
    {
        public string Text { get; set; }
        public int Width { get; set; }
        internal Control Control { get; } = null;
    }

    public class Viewer : UserControl
    {
        private readonly ListBox m_oPageTexts = new ListBox { Dock = DockStyle.Fill };
        private Document.Document m_oDocument;

        public Viewer() { Controls.Add(m_oPageTexts); }

        public ReportViewer ReportViewer { get; } = new ReportViewer();
        public TableOfContents TableOfContents { get; } = new TableOfContents();
        public Toolbar.Toolbar Toolbar { get; } = new Toolbar.Toolbar();
        public event Toolbar.ToolClickEventHandler ToolClick;

        public Document.Document Document
        {
            get { return m_oDocument; }
            set
            {
                m_oDocument = value;
                m_oPageTexts.Items.Clear();
                if (value != null)
                    foreach (Document.Page page in value.Pages)
                        foreach (string text in page.Texts) m_oPageTexts.Items.Add(text);
            }
        }

        /// <summary>What a click on a toolbar tool raises.</summary>
        public void PerformToolClick(int index) { ToolClick?.Invoke(this, new Toolbar.ToolClickEventArgs(Toolbar.Tools[index])); }
    }
}
