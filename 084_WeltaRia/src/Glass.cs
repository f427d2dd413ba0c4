using System;
using System.Collections.Generic;
using System.Globalization;
using System.Xml;
using DorroTo.RenderControl.Primes;

namespace WeltaRia
{
    /// <summary>
    /// One glass pane of a window: its place in the window's grid of lites, its size and
    /// position (also as drawn: the DO values), its glass questions, the TDL panes within it
    /// and the grille data taken from its questions.
    /// </summary>
    [Serializable]
    public partial class Glass : MarshalByRefObject
    {
        [NonSerialized] private ParadigmPlusAppConfig m_oAppConfig;
        [NonSerialized] private Dictionary<int, PrimeContainer> m_lPCs;

        public int Row { get; set; }
        public int Column { get; set; }
        public float StartX { get; set; }
        public float StartY { get; set; }
        public float Width { get; set; }
        public float Height { get; set; }
        public float DOStartX { get; set; }
        public float DOStartY { get; set; }
        public float DOHeight { get; set; }
        public float DOWidth { get; set; }
        /// <summary>The glass outline as drawn (the DO outline is DOSegments), and its shape.</summary>
        public SegmentList GlassSegments { get; set; } = new SegmentList();
        public WindowTypes GlassShape { get; set; }
        /// <summary>The side the glass shape faces (the bill of materials PK library reads it with GlassShape).</summary>
        public FacingTypes GlassFacing { get; set; }
        public SegmentList DOSegments { get; set; } = new SegmentList();
        /// <summary>The glass's inner and outer boundaries (059's standard-window filter clears them with the segments).</summary>
        public OffsetList Offsets { get; set; } = new OffsetList();
        public string DisplayName { get; set; }
        public bool DrawOrNot { get; set; } = true;
        public QuestionList Questions { get; set; } = new QuestionList();
        public TDLGlassList TDLGlass { get; set; } = new TDLGlassList();
        public GrilleDataList GrilleData { get; set; } = new GrilleDataList();
        public PrimeContainer oPC { get; set; } = new PrimeContainer();
        public ParadigmPlusAppConfig AppConfig { get { return m_oAppConfig; } set { m_oAppConfig = value; } }

        /// <summary>The prime container of a drawing section: the primary one when none is given or it draws there.</summary>
        public PrimeContainer GetPC(DrawingSection ds)
        {
            if (ds == null || ds.DrawsIntoPrimaryPC || ds.DrawMeNumber == 0) return oPC;
            if (m_lPCs == null) m_lPCs = new Dictionary<int, PrimeContainer>(4);
            PrimeContainer pc;
            if (!m_lPCs.TryGetValue(ds.DrawMeNumber, out pc)) m_lPCs.Add(ds.DrawMeNumber, pc = new PrimeContainer());
            return pc;
        }

        /// <summary>Rebuilds the grille data: one entry per glass question, with its current answer.</summary>
        public void CreateGrilleData()
        {
            GrilleData.Clear();
            foreach (Question q in Questions)
            {
                GrilleData gd = new GrilleData();
                gd.Name = q.BackendName;
                gd.QuestionDisplayName = q.DisplayName;
                gd.CurrentAnswerDisplayName = q.CurrentAnswer?.DisplayName;
                gd.FloatValue = q.CurrentFloatValue;
                gd.StringValue = q.CurrentStringValue;
                gd.Visible = q.Visible;
                gd.AnsweredBy = q.AnsweredBy;
                GrilleData.Add(gd);
            }
        }

        /// <summary>Writes a glass element: place and size as attributes, then the grille data.</summary>
        public void GetSerialization(PKSerializationParams serParams, XmlWriter writer)
        {
            writer.WriteStartElement("glass");
            writer.WriteAttributeString("Row", Row.ToString(CultureInfo.InvariantCulture));
            writer.WriteAttributeString("Column", Column.ToString(CultureInfo.InvariantCulture));
            writer.WriteAttributeString("StartX", StartX.ToString(CultureInfo.InvariantCulture));
            writer.WriteAttributeString("StartY", StartY.ToString(CultureInfo.InvariantCulture));
            writer.WriteAttributeString("Width", Width.ToString(CultureInfo.InvariantCulture));
            writer.WriteAttributeString("Height", Height.ToString(CultureInfo.InvariantCulture));
            if (DisplayName != null) writer.WriteAttributeString("DisplayName", DisplayName);
            foreach (GrilleData gd in GrilleData)
                gd.GetSerialization(serParams, writer);
            writer.WriteEndElement();
        }

        /// <summary>Reads what GetSerialization wrote.</summary>
        public void LoadSerialization(XmlNode node)
        {
            Func<string, float> f = n => float.Parse(node.Attributes[n]?.Value ?? "0", CultureInfo.InvariantCulture);
            Row = (int)f("Row");
            Column = (int)f("Column");
            StartX = f("StartX");
            StartY = f("StartY");
            Width = f("Width");
            Height = f("Height");
            DisplayName = node.Attributes["DisplayName"]?.Value;
            GrilleData.Clear();
            foreach (XmlNode child in node.ChildNodes)
            {
                GrilleData gd = new GrilleData();
                gd.LoadSerialization(child);
                GrilleData.Add(gd);
            }
        }
    }
}
