using System;
using System.Collections.Generic;
using System.Drawing;
using System.Xml;
using DorroTo.RenderControl;
using DorroTo.RenderControl.Primes;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    /// <summary>
    /// A mull: the joint between the windows and windowsets of a window group, vertical or horizontal.
    /// It keeps its place and size, the mull type, option and value chosen with who answered each,
    /// the units on its four sides, its mull questions and the prime container it is drawn into.
    /// </summary>
    public class Mull : MarshalByRefObject, ICloneable, IMulled
    {
        private Dictionary<int, PrimeContainer> m_lPCs;
        private object m_oShape;

        public Mull()
        {
            MullID = Guid.NewGuid();
            oPC = new PrimeContainer();
            oPC.ID = MullID;
        }

        public Mull(MullOrientations orientation) : this()
        {
            MullOrientation = orientation;
        }

        /// <summary>The mull's advanced drawing parametric, as windows, windowsets and groups hold theirs.</summary>
        public IDisposable ADP { get; set; }

        public Guid MullID { get; set; }
        public int WSID { get; set; }
        public string DisplayName { get; set; } = string.Empty;
        public string VisualIndicator { get; set; }
        /// <summary>The mull's performance ratings and whether the performance tab shows them (as a window's).</summary>
        public PerformanceRatingValueList PerformanceRatingValues { get; set; }
        public PerformanceDataVisibility DisplayPerformanceData { get; set; }
        public MullOrientations MullOrientation { get; set; }
        public MullTypes MullType { get; set; }
        public MullQuestionTypes QuestionType { get; set; }
        public MullCustomAnswer MullCustomAnswer { get; set; }
        public MirrorMullTypes MirrorUserAnswer { get; set; }

        public float StartX { get; set; }
        public float StartY { get; set; }
        public float Width { get; set; }
        public float Height { get; set; }
        public float EndX { get { return StartX + Width; } }
        public float EndY { get { return StartY + Height; } }
        public ZALDETIARectangleF PreviousBox { get; set; }

        /// <summary>The mull's size value (its width across the joint), bounded by MinValue and MaxValue.</summary>
        public float Value { get; set; }
        public float MinValue { get; set; }
        public float MaxValue { get; set; }
        public float CompareValueTolerance { get; set; } = Question.COMPARE_VALUE_TOLERANCE_DEFAULT;

        public bool IsCustom { get; set; }
        public bool Locked { get; set; }
        public bool Visible { get; set; } = true;
        public bool AllowsStandardValue { get; set; } = true;
        public bool AllowsCustomValue { get; set; }
        public bool AllowedMullTypesSet { get; set; }
        public List<MullTypes> AllowedMullTypes { get; set; } = new List<MullTypes>();

        public AnsweredBy AnsweredBy { get; set; }
        public AnsweredBy MullTypeAnsweredBy { get; set; }
        public AnsweredBy MullValueAnsweredBy { get; set; }
        public AnsweredBy MullOptionAnsweredBy { get; set; }
        public AnsweredBy MullMirrorAnsweredBy { get; set; }

        public StopTypeEnum MullTypeStopType { get; set; }
        public StopTypeEnum MullValueStopType { get; set; }
        public StopTypeEnum MullOptionStopType { get; set; }
        public StopTypeEnum CustomMullValueStopType { get; set; }

        public Answer CurrentAnswer { get; set; }
        public AnswerList Answers { get; set; } = new AnswerList();
        public MullOption SelectedMullOption { get; set; }
        /// <summary>The selected option's backend name; empty with none selected.</summary>
        public string SelectedMullOptionBackendName => SelectedMullOption?.BackendName ?? string.Empty;
        public List<MullOption> MullOptions { get; set; } = new List<MullOption>();
        /// <summary>Mull option ID to the List&lt;int&gt; of its question IDs.</summary>
        public System.Collections.Hashtable MullOptionToQuestions { get; set; }
        /// <summary>Whether the mull's sizes are converted to the user's unit of measure.</summary>
        public bool ConvertUOM { get; set; }
        public ExtensibleMullQuestionList Questions { get; set; } = new ExtensibleMullQuestionList();

        public MulledList LeftWindows { get; set; } = new MulledList();
        public MulledList RightWindows { get; set; } = new MulledList();
        public MulledList TopWindows { get; set; } = new MulledList();
        public MulledList BottomWindows { get; set; } = new MulledList();
        public MulledList LeftWindowSets { get; set; } = new MulledList();
        public MulledList RightWindowSets { get; set; } = new MulledList();
        public MulledList TopWindowSets { get; set; } = new MulledList();
        public MulledList BottomWindowSets { get; set; } = new MulledList();

        public PrimeContainer oPC { get; set; }

        Guid IMulled.ID { get { return MullID; } }
        MullList IMulled.LeftMulls { get { return new MullList(); } }
        MullList IMulled.RightMulls { get { return new MullList(); } }
        MullList IMulled.TopMulls { get { return new MullList(); } }
        MullList IMulled.BottomMulls { get { return new MullList(); } }

        /// <summary>The questions that belong to the selected mull option (none without one).</summary>
        public ExtensibleMullQuestionList QuestionsForSelectedOption
        {
            get
            {
                ExtensibleMullQuestionList result = new ExtensibleMullQuestionList();
                if (SelectedMullOption != null)
                    foreach (ExtensibleMullQuestion q in Questions)
                        if (q.MullOptionID == SelectedMullOption.MullID)
                            result.Add(q);
                return result;
            }
        }

        /// <summary>The strictest of the type, value, option and custom value stop types and the questions'.</summary>
        public StopTypeEnum GetStopType()
        {
            StopTypeEnum stop = CommonFunctions.GetStricterStopType(MullTypeStopType, MullValueStopType);
            stop = CommonFunctions.GetStricterStopType(stop, MullOptionStopType);
            stop = CommonFunctions.GetStricterStopType(stop, CustomMullValueStopType);
            return CommonFunctions.GetStricterStopType(stop, Questions.GetStopType());
        }

        public bool OverlapsX(float RangeStartX, float RangeEndX)
        {
            return StartX < RangeEndX && EndX > RangeStartX;
        }

        public bool OverlapsY(float RangeStartY, float RangeEndY)
        {
            return StartY < RangeEndY && EndY > RangeStartY;
        }

        public void SetStartXAndXCenter(float startX)
        {
            StartX = startX;
        }

        public void SetStartYAndYCenter(float startY)
        {
            StartY = startY;
        }

        public MullOption FindOptionByID(int ID)
        {
            return MullOptions.Find(o => o.MullID == ID);
        }

        public MullOption FindOptionByBackendName(string backendName)
        {
            return MullOptions.Find(o => o.BackendName == backendName);
        }

        public bool SameSelectedOption(Mull other)
        {
            if (SelectedMullOption == null || other.SelectedMullOption == null)
                return SelectedMullOption == other.SelectedMullOption;
            return SelectedMullOption.MullID == other.SelectedMullOption.MullID;
        }

        public bool SameCurrentAnswer(Mull other)
        {
            if (CurrentAnswer == null || other.CurrentAnswer == null)
                return CurrentAnswer == other.CurrentAnswer;
            return CurrentAnswer.BackendName == other.CurrentAnswer.BackendName;
        }

        /// <summary>Lets go of the units on all four sides.</summary>
        public void ClearWindowReferences()
        {
            foreach (MulledList list in new[] { LeftWindows, RightWindows, TopWindows, BottomWindows, LeftWindowSets, RightWindowSets, TopWindowSets, BottomWindowSets })
                list.Clear();
        }

        /// <summary>A copy with its own lists and questions; the units on its sides are the same.</summary>
        public object Clone()
        {
            Mull m = (Mull)MemberwiseClone();
            m.AllowedMullTypes = new List<MullTypes>(AllowedMullTypes);
            m.MullOptions = new List<MullOption>(MullOptions);
            m.Questions = (ExtensibleMullQuestionList)Questions.Clone();
            m.LeftWindows = new MulledList(LeftWindows); m.RightWindows = new MulledList(RightWindows);
            m.TopWindows = new MulledList(TopWindows); m.BottomWindows = new MulledList(BottomWindows);
            m.LeftWindowSets = new MulledList(LeftWindowSets); m.RightWindowSets = new MulledList(RightWindowSets);
            m.TopWindowSets = new MulledList(TopWindowSets); m.BottomWindowSets = new MulledList(BottomWindowSets);
            m.m_lPCs = null;
            return m;
        }

        /// <summary>Writes each mull question; the reader is LoadQuestionSerialization.</summary>
        public void GetQuestionSerialization(XmlWriter writer, PKSerializationParams serParams)
        {
            foreach (ExtensibleMullQuestion q in Questions)
                q.GetStandardSerialization(writer, serParams);
        }

        /// <summary>Reads the questions that GetQuestionSerialization wrote into the questions of the same ID, adding those not held.</summary>
        public void LoadQuestionSerialization(XmlNode node)
        {
            foreach (XmlNode questionNode in node.SelectNodes("question"))
            {
                ExtensibleMullQuestion loaded = new ExtensibleMullQuestion();
                loaded.LoadStandardSerialization(questionNode);
                ExtensibleMullQuestion held = Questions.QuestionWithID(loaded.IntQuestionID);
                if (held != null)
                    held.LoadStandardSerialization(questionNode);
                else
                    Questions.Add(loaded);
            }
        }

        /// <summary>The name of the path a shaped mull is drawn along; null for a straight one.</summary>
        public string PathName { get; set; }

        /// <summary>Whether this mull and the other have a unit on their left (right, top, bottom) in common.</summary>
        public bool SharesLeftWindow(Mull other) { return Shares(LeftWindows, other.LeftWindows); }
        public bool SharesRightWindow(Mull other) { return Shares(RightWindows, other.RightWindows); }
        public bool SharesTopWindow(Mull other) { return Shares(TopWindows, other.TopWindows); }
        public bool SharesBottomWindow(Mull other) { return Shares(BottomWindows, other.BottomWindows); }

        /// <summary>Whether a unit on this mull's left (right) and one on the other's are stacked on one horizontal mull.</summary>
        public bool AreLeftWindowsHorizontallyMulled(Mull other) { return Mulled(LeftWindows, other.LeftWindows, MullOrientations.Horizontal); }
        public bool AreRightWindowsHorizontallyMulled(Mull other) { return Mulled(RightWindows, other.RightWindows, MullOrientations.Horizontal); }
        /// <summary>Whether a unit above (below) this mull and one above (below) the other stand side by side on one vertical mull.</summary>
        public bool AreTopWindowsVerticallyMulled(Mull other) { return Mulled(TopWindows, other.TopWindows, MullOrientations.Vertical); }
        public bool AreBottomWindowsVerticallyMulled(Mull other) { return Mulled(BottomWindows, other.BottomWindows, MullOrientations.Vertical); }

        private static bool Shares(MulledList mine, MulledList theirs)
        {
            return mine.Exists(u => theirs.Exists(t => t.ID == u.ID));
        }

        private static bool Mulled(MulledList mine, MulledList theirs, MullOrientations orientation)
        {
            foreach (IMulled u in mine)
                foreach (IMulled t in theirs)
                    foreach (MullList mulls in new[] { u.TopMulls, u.BottomMulls, u.LeftMulls, u.RightMulls })
                        if (mulls != null)
                            foreach (Mull m in mulls)
                                if (m.MullOrientation == orientation && (m.LeftWindows.Contains(t) || m.RightWindows.Contains(t) || m.TopWindows.Contains(t) || m.BottomWindows.Contains(t)))
                                    return true;
            return false;
        }

        /// <summary>The shape a shaped mull is drawn with (a Slope, PointTop or Radius), null for a straight one.</summary>
        public object GetShape()
        {
            return m_oShape;
        }

        public void SetShape(object shape)
        {
            m_oShape = shape;
        }

        /// <summary>A sloped mull: its short and tall side, facing one way.</summary>
        public class Slope
        {
            public Slope() { }

            /// <summary>A slope of that tall and short side, facing that way (the sunroom posts make theirs so).</summary>
            public Slope(float tallSide, float shortSide, FacingTypes facing) { TallSide = tallSide; ShortSide = shortSide; Facing = facing; }

            public FacingTypes Facing;
            public float ShortSide, TallSide;
        }

        /// <summary>A mull under a pointed top: its width, the peak's height and the heights at both sides.</summary>
        public class PointTop
        {
            public float Width, PeakHeight, LeftHeight, RightHeight;
        }

        /// <summary>A curved mull: an arc about its center from StartAngle to EndAngle.</summary>
        public class Radius
        {
            public float XCenter, YCenter, MullRadius, StartAngle, EndAngle;
        }

        /// <summary>The container of a drawing section: oPC for none, the primary one or number 0, else one per section number.</summary>
        public PrimeContainer GetPC(DrawingSection ds)
        {
            if (ds == null || ds.DrawsIntoPrimaryPC || ds.DrawMeNumber == 0)
                return oPC;
            if (m_lPCs == null)
                m_lPCs = new Dictionary<int, PrimeContainer>(4);
            PrimeContainer pc;
            if (!m_lPCs.TryGetValue(ds.DrawMeNumber, out pc))
            {
                pc = new PrimeContainer();
                pc.ID = MullID;
                m_lPCs[ds.DrawMeNumber] = pc;
            }
            return pc;
        }

        public void DrawMe()
        {
            DrawMe(null);
        }

        /// <summary>Draws the mull's outline into the section's container.</summary>
        public void DrawMe(DrawingSection ds)
        {
            PrimeContainer pc = GetPC(ds);
            pc.ClearPrimes();
            if (Visible && Width > 0 && Height > 0)
                pc.AddPrime(new DrawRectangle(StartX, StartY, Width, Height, Color.Black, 0, 0f));
        }
    }
}
