using System;
using System.Collections.Generic;
using System.Globalization;
using System.Xml;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.ProductGroups;
using ZALDETIA.CommonLibrary.StockUnits;

namespace WeltaRia
{
    /// <summary>
    /// Options object for serialization. Apart from the obsolete members, only
    /// StockUnitHashingMethod, ForHashCode and ResolveADPStockUnitMatching can be set. Every other
    /// member is derived from those three, and the derived flags drive the Get...ToSerialize
    /// filters and FloatToString.
    /// </summary>
    public class PKSerializationParams
    {
        public PKSerializationParams()
        {
        }

        #region Boneyard to be removed

        /// <summary>
        /// Marked obsolete with the error flag set to true, so any code that reads or writes this
        /// property fails to compile; the same holds for the two properties below.
        /// </summary>
        [Obsolete("The boneyard feature has been removed. This property is no longer populated and should not be used.",
            true)]
        public bool UseBoneyardMatching
        {
            get;
            set;
        }

        [Obsolete("The boneyard feature has been removed. This property is no longer populated and should not be used.",
            true)]
        public int BoneyardMatchingLevel
        {
            get;
            set;
        }

        [Obsolete("The boneyard feature has been removed. This property is no longer populated and should not be used.",
            true)]
        public bool BoneyardIncludeMulls
        {
            get;
            set;
        }

        #endregion

        /// <summary>
        /// Selects the hashing mode: ADPRules turns ForStockUnitHashing off, and Explicit
        /// additionally turns SkipMulls on.
        /// </summary>
        public StockUnitHashMethods StockUnitHashingMethod
        {
            get;
            set;
        }

        /// <summary>
        /// When false, the Get...ToSerialize methods return their input list unchanged and
        /// FloatToString uses round-trip formatting.
        /// </summary>
        public bool ForHashCode
        {
            get;
            set;
        }

        /// <summary>
        /// True for every hash method except ADPRules; it feeds both skip-invisible flags and the
        /// two-decimal branch of FloatToString.
        /// </summary>
        public bool ForStockUnitHashing
        {
            get
            {
                return StockUnitHashingMethod != StockUnitHashMethods.ADPRules;
            }
        }

        /// <summary>
        /// Only has an effect in FloatToString, and there only when ForStockUnitHashing is also
        /// true.
        /// </summary>
        public bool ResolveADPStockUnitMatching
        {
            get;
            set;
        }

        /// <summary>
        /// The invariant culture keeps formatted numbers identical on machines with different
        /// regional settings, so text built for a hash does not depend on the current culture.
        /// </summary>
        public IFormatProvider FormatProvider
        {
            get
            {
                return CultureInfo.InvariantCulture;
            }
        }

        /// <summary>
        /// True only for the Explicit method; nothing in this class reads it.
        /// </summary>
        public bool SkipMulls
        {
            get
            {
                return this.StockUnitHashingMethod == StockUnitHashMethods.Explicit;
            }
        }

        /// <summary>
        /// Both skip flags mirror ForStockUnitHashing, so under ADPRules invisible dimensions,
        /// questions and grille rows stay in the hash input.
        /// </summary>
        public bool SkipInvisibleDimensions
        {
            get
            {
                return this.ForStockUnitHashing;
            }
        }

        public bool SkipInvisibleQuestions
        {
            get
            {
                return this.ForStockUnitHashing;
            }
        }

        /// <summary>
        /// Returns FullList itself when not hashing, so the caller then works on its own list. When
        /// hashing, it builds a new DimensionList from FullList and drops hidden entries if
        /// SkipInvisibleDimensions is set. It then sorts by backend name, so the serialized order,
        /// and hence the hash, does not depend on the order the dimensions arrived in.
        /// </summary>
        public DimensionList GetDimensionsToSerialize(DimensionList FullList)
        {
            if (!this.ForHashCode)
            {
                return FullList;
            }
            else
            {
                DimensionList dimList = new DimensionList(FullList);
                if (this.SkipInvisibleDimensions)
                {
                    // Walking backwards keeps the indices of unvisited entries valid after
                    // RemoveAt; a forward loop would skip the item that follows each removal.
                    for (int i = dimList.Count - 1; i >= 0; i--)
                    {
                        if (!dimList[i].Visible)
                        {
                            dimList.RemoveAt(i);
                        }
                    }
                }

                dimList.Sort(new DimensionComparerByBackendName());
                return dimList;
            }
        }

        /// <summary>
        /// Same pattern as GetDimensionsToSerialize, applied to questions and sorted by backend
        /// name with QuestionComparerByBackendName.
        /// </summary>
        public QuestionList GetQuestionsToSerialize(QuestionList FullList)
        {
            if (!this.ForHashCode)
            {
                return FullList;
            }
            else
            {
                QuestionList questionList = new QuestionList(FullList);
                if (this.SkipInvisibleQuestions)
                {
                    for (int i = questionList.Count - 1; i >= 0; i--)
                    {
                        if (!questionList[i].Visible)
                        {
                            questionList.RemoveAt(i);
                        }
                    }
                }

                questionList.Sort(new QuestionComparerByBackendName());
                return questionList;
            }
        }

        /// <summary>
        /// Grille rows are filtered by SkipInvisibleQuestions rather than by a flag of their own,
        /// and are sorted with GrilleDataComparer.
        /// </summary>
        public GrilleDataList GetGrilleDataToSerialize(GrilleDataList FullList)
        {
            if (!this.ForHashCode)
            {
                return FullList;
            }
            else
            {
                GrilleDataList grilleList = new GrilleDataList(FullList);
                if (this.SkipInvisibleQuestions)
                {
                    for (int i = grilleList.Count - 1; i >= 0; i--)
                    {
                        if (!grilleList[i].Visible)
                        {
                            grilleList.RemoveAt(i);
                        }
                    }
                }

                grilleList.Sort(new GrilleDataComparer());
                return grilleList;
            }
        }

        /// <summary>
        /// Three formats are checked in order. ADP-resolved stock unit hashing rounds to two
        /// decimals, other hashing rounds to six, and plain serialization uses the round-trip "r"
        /// format so the text parses back to the same float. For 12.345678f the first case gives
        /// "12.35" and the second gives "12.345678". Math.Round receives the value widened to
        /// double, and all three use the invariant culture.
        /// </summary>
        public string FloatToString(float Value)
        {
            return this.ForStockUnitHashing && this.ResolveADPStockUnitMatching
                ? Math.Round(Value, 2).ToString(this.FormatProvider)
                : this.ForHashCode
                    ? Math.Round(Value, 6).ToString(this.FormatProvider)
                    : Value.ToString("r", this.FormatProvider);
        }
    }

    /// <summary>
    /// Marker attribute with no members, allowed only on constructors and methods; nothing in this
    /// file reads it.
    /// </summary>
    [AttributeUsage(AttributeTargets.Constructor | AttributeTargets.Method)]
    public class JitInPKCachingAttribute : Attribute
    {
        // JIT = just in time
        public JitInPKCachingAttribute()
        {
        }
    }

    /// <summary>
    /// Holds an info link URL, icon URL and tooltip message, each starting as an empty string, so
    /// the ...Defined checks return false until a value is copied in. CopyFrom and CopyTo move all
    /// three values between this object and any IInfoLinkEntity, and the Brand overload reads the
    /// same three values from a brand.
    /// </summary>
    public class InfoLinkDefaults : IInfoLinkEntity
    {
        string _InfoLinkUrl = "";
        string _InfoLinkIconURL = "";
        string _InfoLinkToolTipMessage = "";

        public InfoLinkDefaults()
        {
        }

        private InfoLinkDefaults(String sDefaultInfoLinkUrl, string sDefaultInfoLinkIconUrl, string sDefaultInfoLinkToolTipMessage)
        {
            _InfoLinkUrl = sDefaultInfoLinkUrl;
            _InfoLinkToolTipMessage = sDefaultInfoLinkToolTipMessage;
            _InfoLinkIconURL = sDefaultInfoLinkIconUrl;
        }

        /// <summary>
        /// Assigns the source's strings as they are, null included; the ...Defined methods then
        /// treat a null the same as an empty string.
        /// </summary>
        public void CopyFrom(IInfoLinkEntity oSource)
        {
            _InfoLinkUrl = oSource.InfoLinkURL;
            _InfoLinkToolTipMessage = oSource.InfoLinkToolTipMessage;
            _InfoLinkIconURL = oSource.InfoLinkIconURL;
        }

        public void CopyTo(IInfoLinkEntity oDest)
        {
            oDest.InfoLinkURL = this._InfoLinkUrl;
            oDest.InfoLinkToolTipMessage = this._InfoLinkToolTipMessage;
            oDest.InfoLinkIconURL = this._InfoLinkIconURL;
        }

        public String InfoLinkURL
        {
            get
            {
                return _InfoLinkUrl;
            }
            set
            {
                _InfoLinkUrl = value;
            }
        }

        public String InfoLinkIconURL
        {
            get
            {
                return _InfoLinkIconURL;
            }
            set
            {
                _InfoLinkIconURL = value;
            }
        }

        public String InfoLinkToolTipMessage
        {
            get
            {
                return _InfoLinkToolTipMessage;
            }
            set
            {
                _InfoLinkToolTipMessage = value;
            }
        }

        /// <summary>
        /// IsNullOrEmpty means both a null URL and an empty URL count as undefined.
        /// </summary>
        public bool InfoLinkDefined()
        {
            return !string.IsNullOrEmpty(this.InfoLinkURL);
        }

        public bool InfoLinkIconDefined()
        {
            return !string.IsNullOrEmpty(this.InfoLinkIconURL);
        }

        public bool InfoLinkToolTipMessageDefined()
        {
            return !string.IsNullOrEmpty(this.InfoLinkToolTipMessage);
        }

        public void CopyFrom(Brand oB)
        {
            this._InfoLinkUrl = oB.InfoLinkURL;
            this._InfoLinkToolTipMessage = oB.InfoLinkToolTipMessage;
            this._InfoLinkIconURL = oB.InfoLinkIconURL;
        }
    }

    /// <summary>
    /// Record of a group id, three attribute strings and a value. All setters are private, and the
    /// constructor sets every property except Deleted.
    /// </summary>
    public class FullAttributeRecord
    {
        public FullAttributeRecord(int groupId, string attr1, string attr2, string attr3, string attrValue)
        {
            GroupId = groupId;
            Attr1 = attr1;
            Attr2 = attr2;
            Attr3 = attr3;
            AttrValue = attrValue;
        }

        public int GroupId { get; private set; }
        public string Attr1 { get; private set; }
        public string Attr2 { get; private set; }
        public string Attr3 { get; private set; }
        public string AttrValue { get; private set; }
        /// <summary>Whether the record is marked deleted; the data layer reads live records only.</summary>
        public bool Deleted { get; private set; }
    }

    /// <summary>
    /// Parses name/value pairs from an XML string during construction and exposes them through
    /// ConfiguratorNameValues. Being a MarshalByRefObject, it can be reached by reference across
    /// application domains through remoting.
    /// </summary>
    public class ConfigNameValue : MarshalByRefObject
    {
        /// <summary>
        /// Created before LoadXml runs, so the list is empty rather than null when the XML holds no
        /// pairs.
        /// </summary>
        clsNameValueList nvList;

        public ConfigNameValue(string sUserXML)
        {
            nvList = new clsNameValueList();
            LoadXml(sUserXML);
        }

        public clsNameValueList ConfiguratorNameValues
        {
            get
            {
                return nvList;
            }
        }

        /// <summary>
        /// Returning null gives the remoted object no lease, so the remoting lifetime service never
        /// expires it while its application domain runs.
        /// </summary>
        public override object InitializeLifetimeService()
        {
            return null;
        }

        /// <summary>
        /// Does nothing unless the text is non-empty and contains the substring
        /// ConfiguratorNameValues. That substring test is only a cheap filter; the real lookup
        /// below needs an element of that name as a direct child of the document root. Malformed
        /// XML that passes the filter makes LoadXml throw an XmlException out of the constructor.
        /// </summary>
        private void LoadXml(string sXML)
        {
            if ((sXML != null) && (sXML.Length > 0) && (sXML.Contains("ConfiguratorNameValues")))
            {
                string Name = "";
                string Value = "";

                XmlDocument XmlConfigNameValuesDoc = new XmlDocument();
                // A null resolver stops the parser from fetching external resources, such as DTDs
                // or external entities named in the input.
                XmlConfigNameValuesDoc.XmlResolver = null;
                XmlConfigNameValuesDoc.LoadXml(sXML);

                // position to the configurator name values node.
                XmlNode xn;
                // Finds only a direct child of the root element; if the root element is itself
                // named ConfiguratorNameValues, no pairs are read.
                XmlNode xnParent = XmlConfigNameValuesDoc.DocumentElement.SelectSingleNode("ConfiguratorNameValues");

                if (xnParent != null)
                {
                    // Each child node becomes one pair, read from its Name and Value children.
                    // Name and Value are declared outside the loop, so a node that lacks either
                    // child reuses the text from the previous node, or an empty string for the
                    // first node.
                    foreach (XmlNode xnNameValue in xnParent)
                    {
                        xn = xnNameValue.SelectSingleNode("Name");
                        if (xn != null)
                        {
                            Name = xn.InnerText;
                        }

                        xn = xnNameValue.SelectSingleNode("Value");
                        if (xn != null)
                        {
                            Value = xn.InnerText;
                        }

                        nvList.Add(new clsNameValue(Name, Value));
                    }
                }
            }
        }
    }

    /// <summary>
    /// Describes a group of dimensions: an id, display and backend names, a sort order and an
    /// expanded state. Every shorter constructor forwards to the five-argument one, with names
    /// defaulting to empty strings, order to 0 (ORDER_NOT_SET) and state to Expanded.
    /// </summary>
    public class DimensionGroup
    {
        /// <summary>
        /// Order value meaning that no order was assigned; the shorter constructors give GroupOrder
        /// this value.
        /// </summary>
        public const int ORDER_NOT_SET = 0;

        public int GroupID
        {
            get;
            set;
        }

        public string DisplayName
        {
            get;
            set;
        }

        public string BackendName
        {
            get;
            set;
        }

        public int GroupOrder
        {
            get;
            set;
        }

        public ExpandedState CurrentState
        {
            get;
            set;
        }

        public DimensionGroup()
            : this(0, String.Empty, String.Empty, 0, ExpandedState.Expanded)
        {
        }

        public DimensionGroup(Int32 iGroupID)
            : this(iGroupID, String.Empty, String.Empty, 0, ExpandedState.Expanded)
        {
        }

        public DimensionGroup(Int32 iGroupID, String sDisplayName)
            : this(iGroupID, sDisplayName, String.Empty, 0, ExpandedState.Expanded)
        {
        }

        public DimensionGroup(Int32 iGroupID, String sDisplayName, String sBackendName)
            : this(iGroupID, sDisplayName, sBackendName, 0, ExpandedState.Expanded)
        {
        }

        public DimensionGroup(Int32 iGroupID, String sDisplayName, String sBackendName, Int32 iOrder)
            : this(iGroupID, sDisplayName, sBackendName, iOrder, ExpandedState.Expanded)
        {
        }

        public DimensionGroup(Int32 iGroupID, String sDisplayName, String sBackendName, Int32 iOrder,
            ExpandedState eExpandedState)
        {
            this.BackendName = sBackendName;
            this.CurrentState = eExpandedState;
            this.DisplayName = sDisplayName;
            this.GroupID = iGroupID;
            this.GroupOrder = iOrder;
        }

        /// <summary>
        /// Copies all five properties into a new group; strings are immutable, so changing the
        /// copy's properties leaves the original untouched.
        /// </summary>
        public DimensionGroup Clone()
        {
            DimensionGroup oNewGroup = new DimensionGroup
            {
                BackendName = BackendName,
                CurrentState = CurrentState,
                DisplayName = DisplayName,
                GroupID = GroupID,
                GroupOrder = GroupOrder,
            };
            return oNewGroup;
        }

        /// <summary>
        /// Returns the display name, which is the empty string when a constructor without a name
        /// was used.
        /// </summary>
        public override string ToString()
        {
            return this.DisplayName;
        }
    }

    /// <summary>
    /// One configurable question. Its state is either a float Value (free numeric) or a
    /// CurrentAnswer taken from Answers (multi choice), and AnsweredBy records the answer's source.
    /// Only Value, CurrentAnswer and ClearAnswer raise DimensionChange; the plain flag properties
    /// raise nothing.
    /// </summary>
    public class Dimension : MarshalByRefObject, ICloneable, ProductGroupInterface, IInfoLinkEntity, ICommonQAndA, ICommonQAndA2
    {
        #region Constants
        /// <summary>
        /// Starting value of CompareValueTolerance for every new dimension; Clone copies whatever
        /// tolerance the source holds.
        /// </summary>
        public const float COMPARE_VALUE_TOLERANCE_DEFAULT = 0.0001f;
        public const string TARGET_DIMENSION_DELIMITER = "~!*!~";

        /// <summary>
        /// Raw visibility flag; the Visible property combines it with the filter type.
        /// </summary>
        private bool visible;
        private string displayName;
        /// <summary>
        /// Numeric value, where -1 means unanswered. The constructor and ClearAnswer set -1, and
        /// the CurrentAnswer setter copies the chosen answer's FloatValue into this field.
        /// </summary>
        private float fvalue;
        private bool convertUOM;
        private QuestionTypes questionType;
        private MeasurementTypes measurementType;
        private MeasurementTypes m_CallSizeMeasurementType;
        private AnsweredBy answeredBy;
        private bool locked;
        private AnswerList answers;
        /// <summary>
        /// Stays Guid.Empty until DimensionID is first read or set.
        /// </summary>
        private Guid dimensionid;
        private Answer m_CurrentAnswer;
        private CommonLogicValues commonlogicvalue;
        private bool bDefinesStandard;
        private CommonLock commonLocked;
        private bool bSyncWhenStacking;
        private int iOrder;
        private bool m_bIncludeInAttributeDisplay;
        private clsProductGroup m_oActiveProductGroup;
        private bool m_bRequireAllUnitsInWindowSetSelected;
        /// <summary>
        /// Setting BackendName also overwrites m_sCommonDescriptor with the same value.
        /// </summary>
        private string backendname;
        private FilteringTypes m_eFilterType;
        private string m_sCommonDescriptor;
        private StopTypeEnum m_eStopType;
        private StopTypeEnum m_eUnansweredStopType;
        private bool bShowAlternateUOM;
        private bool m_bCheckConsistency;
        private bool m_bInconCheckLocked;
        private string m_sPreferredAnswer;
        private string m_sPreferredAnswerValue;

        /// <summary>What the dimension measures, and for a measurement its fixed position (zero-based) in the panel (243's window group control).</summary>
        public WeltaRia.BusinessLogic.Attributes Attribute { get; set; }
        public int FixedPositionNumber { get; set; }

        /// <summary>
        /// True when Visible is true. Also true when the common logic value is AlwaysDisplay, even
        /// if the dimension is hidden or filtered.
        /// </summary>
        public bool OverallVisibility
        {
            get
            {
                if (this.Visible)
                {
                    return true;
                }

                if (this.CommonLogicValue == CommonLogicValues.AlwaysDisplay)
                {
                    return true;
                }

                return false;
            }
        }

        /// <summary>
        /// Null when no answer is chosen, so callers can compare backend names without first
        /// checking the answer for null.
        /// </summary>
        public string CurrentAnswerBackendName
        {
            get
            {
                if (m_CurrentAnswer == null)
                {
                    return null;
                }
                else
                {
                    return m_CurrentAnswer.BackendName;
                }
            }
        }
        /// <summary>
        /// Covers both multi choice kinds; free numeric and free text return false.
        /// </summary>
        public bool IsMultiChoice()
        {
            return this.QuestionType == QuestionTypes.MultiChoiceNumeric || this.QuestionType == QuestionTypes.MultiChoiceText;
        }
        /// <summary>
        /// Applies the visibility check, so a hidden dimension counts as answered under this
        /// overload.
        /// </summary>
        public bool IsNotAnswered()
        {
            return this.IsNotAnswered(false);
        }
        /// <summary>
        /// Returns false for a hidden dimension unless SkipVisibilityCheck is set. For free
        /// numeric, the -1 sentinel means unanswered; for multi choice numeric, a null or blank
        /// current answer does. Text question types throw NotSupportedException, but only when the
        /// switch runs, so a hidden text dimension returns false instead of throwing.
        /// </summary>
        public bool IsNotAnswered(bool SkipVisibilityCheck)
        {
            bool oRetVal = false;
            // Check this dimension's value and answer
            if (SkipVisibilityCheck || this.Visible)
            {
                switch (this.QuestionType)
                {
                    case QuestionTypes.FreeNumeric:
                        // Not answered if value equals -1
                        if (this.Value == -1)
                        {
                            oRetVal = true;
                        }
                        break;
                    case QuestionTypes.MultiChoiceNumeric:
                        // Not Answered if CurrentAnswer value is null or the blank answer.
                        if (this.CurrentAnswer == null || this.CurrentAnswer.IsBlankAnswer())
                        {
                            oRetVal = true;
                        }
                        break;
                    case QuestionTypes.FreeText:
                    case QuestionTypes.MultiChoiceText:
                        // Text dimensions are not supported.
                        throw new NotSupportedException("Text dimensions are not supported.");
                }
            }

            return oRetVal;
        }
        #endregion

        /// <summary>
        /// Raised after the change is applied. Handlers receive a clone taken before the change and
        /// this live instance.
        /// </summary>
        public event DimensionChangedHandler DimensionChange;
        public delegate void DimensionChangedHandler(Dimension originaldimension, Dimension changeddimension);

        /// <summary>
        /// Same unlimited remoting lifetime as ConfigNameValue.
        /// </summary>
        public override object InitializeLifetimeService()
        {
            return null;
        }

        /// <summary>
        /// Builds a new dimension through the three-argument constructor, then copies state.
        /// Private fields are assigned directly, so no DimensionChange is raised during a copy, and
        /// DimensionChange subscribers are not carried over to the copy. The current answer is
        /// copied by reference, while the answer list is rebuilt from each answer's Clone(). The
        /// copy's CurrentAnswer can therefore differ by reference from every entry in its own
        /// Answers list.
        /// </summary>
        public object Clone()
        {
            Dimension d = new Dimension(displayName, measurementType, questionType);
            d.answeredBy = answeredBy;
            d.convertUOM = convertUOM;
            d.locked = locked;
            // Copies the field rather than reading DimensionID. A source whose id was never read
            // passes on Guid.Empty, and the copy later generates a different id of its own.
            d.dimensionid = this.dimensionid;
            d.m_CurrentAnswer = this.m_CurrentAnswer;
            d.fvalue = this.fvalue;
            d.visible = this.visible;
            d.CommonLogicValue = this.CommonLogicValue;
            d.CommonLocked = this.commonLocked;
            // BackendName's setter also sets the common descriptor; the source's own descriptor is
            // reapplied further down.
            d.BackendName = this.backendname;
            d.SyncWhenStacking = this.SyncWhenStacking;
            d.Order = this.iOrder;
            d.IncludeInAttributeDisplay = this.IncludeInAttributeDisplay;
            d.FilterType = this.FilterType;
            d.ActiveProductGroup = this.ActiveProductGroup;
            d.RequireAllUnitsInWindowSetSelected = this.RequireAllUnitsInWindowSetSelected;
            d.StopType = this.m_eStopType;
            d.UnansweredStopType = this.m_eUnansweredStopType;
            d.InfoLinkURL = this.InfoLinkURL;
            d.InfoLinkIconURL = this.InfoLinkIconURL;
            d.MarketingText = this.MarketingText;

            foreach (Answer a in this.answers)
            {
                d.answers.Add((Answer)a.Clone());
            }

            d.FilterType = FilterType;
            d.m_sCommonDescriptor = m_sCommonDescriptor;
            d.ShowAlternateUOM = this.ShowAlternateUOM;
            d.CheckConsistency = this.CheckConsistency;
            d.InconsistencyCheckLocked = this.InconsistencyCheckLocked;
            d.CompareValueTolerance = this.CompareValueTolerance;
            d.TargetDimension = this.TargetDimension;
            // Overwrites what the constructor and the DisplayName and Order setters recorded, so
            // the copy keeps the source's original name and order, even when these are null or 0.
            d.OriginalDisplayName = this.OriginalDisplayName;
            d.OriginalOrder = this.OriginalOrder;

            return d;
        }

        public override string ToString()
        {
            return this.backendname;
        }

        #region Boneyard to be removed
        [Obsolete("The boneyard feature has been removed. This property is no longer populated from the database and should not be used.", true)]
        public int BoneyardMatchingLevelID
        {
            get;
            set;
        }

        [Obsolete("The boneyard feature has been removed. This property is no longer populated from the database and should not be used.", true)]
        public int BoneyardMatchingLevel
        {
            get;
            set;
        }
        #endregion

        public bool RequireAllUnitsInWindowSetSelected
        {
            get
            {
                return m_bRequireAllUnitsInWindowSetSelected;
            }
            set
            {
                m_bRequireAllUnitsInWindowSetSelected = value;
            }
        }

        public clsProductGroup ActiveProductGroup
        {
            get
            {
                return m_oActiveProductGroup;
            }
            set
            {
                m_oActiveProductGroup = value;
            }
        }

        /// <summary>
        /// Scans Answers, optionally only the visible ones, and returns -1 when none qualify, the
        /// same value used for an unanswered numeric dimension. For answers 24, 12 and 36 it
        /// returns 12; if all answers are hidden and VisibleAnswersOnly is true, it returns -1.
        /// </summary>
        public float GetSmallestAnswerValue(bool VisibleAnswersOnly)
        {
            float SmallestAnswerValue = float.MaxValue;

            foreach (Answer answer in this.Answers)
            {
                if (VisibleAnswersOnly)
                {
                    if (answer.Visible && answer.FloatValue < SmallestAnswerValue)
                    {
                        SmallestAnswerValue = answer.FloatValue;
                    }
                }
                else if (answer.FloatValue < SmallestAnswerValue)
                {
                    SmallestAnswerValue = answer.FloatValue;
                }
            }

            if (SmallestAnswerValue == float.MaxValue)
            {
                SmallestAnswerValue = -1;
            }

            return SmallestAnswerValue;
        }

        /// <summary>
        /// Mirror of GetSmallestAnswerValue starting from Single.MinValue: for answers 24, 12 and
        /// 36 it returns 36, and it returns -1 when no answer qualifies.
        /// </summary>
        public float GetLargestAnswerValue(bool VisibleAnswersOnly)
        {
            float LargestAnswerValue = Single.MinValue;

            foreach (Answer answer in this.Answers)
            {
                if (VisibleAnswersOnly)
                {
                    if (answer.Visible && answer.FloatValue > LargestAnswerValue)
                    {
                        LargestAnswerValue = answer.FloatValue;
                    }
                }
                else if (answer.FloatValue > LargestAnswerValue)
                {
                    LargestAnswerValue = answer.FloatValue;
                }
            }

            if (LargestAnswerValue == Single.MinValue)
            {
                LargestAnswerValue = -1;
            }

            return LargestAnswerValue;
        }

        /// <summary>
        /// Obsolete with the error flag set, so any call fails to compile; the body only returns an
        /// empty string.
        /// </summary>
        [Obsolete("This has been replaced with binary serialization", true)]
        public string GetVSAScript(string ObjectName, bool ObjectAlreadyDeclared, string CollectionName, bool AddToCollection, ref int Counter, Translator oTranslator, TranslationTables eDimensionsTable, TranslationTables eDimensionsAnswersTable)
        {
            return string.Empty;
        }


        /// <summary>
        /// The first positive value assigned is remembered as OriginalOrder, and later assignments
        /// keep it. Setting 0, then 3, then 5 leaves OriginalOrder at 3 and Order at 5.
        /// </summary>
        public int Order
        {
            get
            {
                return iOrder;
            }
            set
            {
                if (OriginalOrder == 0 && value > 0)
                {
                    OriginalOrder = value;
                }
                iOrder = value;
            }
        }

        public bool SyncWhenStacking
        {
            get
            {
                return bSyncWhenStacking;
            }
            set
            {
                bSyncWhenStacking = value;
            }
        }

        public bool IncludeInAttributeDisplay
        {
            get
            {
                return m_bIncludeInAttributeDisplay;
            }
            set
            {
                m_bIncludeInAttributeDisplay = value;
            }
        }

        /// <summary>
        /// Does nothing, and leaves AnsweredBy unchanged, when answer is the instance already
        /// current. Otherwise it goes through the CurrentAnswer setter, so a non-null answer
        /// updates Value and raises DimensionChange. AnsweredBy is set after the event has fired,
        /// so handlers still see the old source.
        /// </summary>
        public void SetCurrentAnswerAndAnsweredBy(Answer answer, AnsweredBy answeredBy)
        {
            if (ReferenceEquals(CurrentAnswer, answer))
            {
                return;
            }

            this.CurrentAnswer = answer;
            this.AnsweredBy = answeredBy;
        }

        /// <summary>
        /// Looks the answer up by name through the Answers indexer. It changes nothing if the
        /// lookup yields null or the answer is already current, and returns true only when the
        /// current answer actually changed.
        /// </summary>
        public bool SetCurrentAnswerByAnswerNameAndAnsweredBy(string sourceAnswerName, AnsweredBy answeredBy)
        {
            Answer answer = this.Answers[sourceAnswerName];
            if (answer != null && !ReferenceEquals(answer, this.CurrentAnswer))
            {
                this.CurrentAnswer = answer;
                this.AnsweredBy = answeredBy;
                return true;
            }

            return false;
        }

        /// <summary>
        /// Assigning null stores it without raising DimensionChange and leaves Value as it was;
        /// ClearAnswer, by contrast, also resets Value to -1 and raises the event. A non-null
        /// answer copies its FloatValue into the value field directly, so the Value setter's own
        /// event does not fire a second time.
        /// </summary>
        public Answer CurrentAnswer
        {
            get
            {
                return m_CurrentAnswer;
            }
            set
            {
                if (value == null)
                {
                    m_CurrentAnswer = value;
                    return;
                }

                Dimension oldDimension = null;
                bool thereIsASubscriber = this.DimensionChange != null;
                if (thereIsASubscriber)
                {
                    // The snapshot is taken only when a handler is attached, because Clone copies
                    // every answer.
                    oldDimension = (Dimension)this.Clone();
                }
                m_CurrentAnswer = value;
                if (m_CurrentAnswer != null)
                {
                    fvalue = m_CurrentAnswer.FloatValue;
                }
                if (thereIsASubscriber)
                {
                    this.DimensionChange(oldDimension, this);
                }
            }
        }

        public string PreferredAnswer
        {
            get
            {
                return m_sPreferredAnswer;
            }
            set
            {
                m_sPreferredAnswer = value;
            }
        }

        public string PreferredAnswerValue
        {
            get
            {
                return m_sPreferredAnswerValue;
            }
            set
            {
                m_sPreferredAnswerValue = value;
            }
        }

        // Updates this Dimension to reflect the preferred answer is set.
        // Returns: True when this Dimension has a preferred answer set.
        // Sets the CurrentAnswer to the preferred answer if not a numeric dimension.
        public bool SetPreferredAnswer()
        {
            Answer PrefAnswer;
            string PrefStringValue;
            float PrefFloatValue;

            bool RetVal = GetPreferredAnswer(out PrefAnswer, out PrefStringValue, out PrefFloatValue);
            if (RetVal)
            {
                // AnsweredBy is set before the answer, so for multi choice the snapshot passed to
                // DimensionChange already shows Preferences as the source.
                answeredBy = AnsweredBy.Preferences;
                switch (questionType)
                {
                    case QuestionTypes.FreeNumeric:
                        // Stores the parsed number back as text in the current culture and leaves
                        // Value unchanged; free text stores the preferred name instead.
                        m_sPreferredAnswerValue = PrefFloatValue.ToString();
                        break;
                    case QuestionTypes.FreeText:
                        m_sPreferredAnswerValue = PrefStringValue;
                        break;
                    case QuestionTypes.MultiChoiceNumeric:
                    case QuestionTypes.MultiChoiceText:
                        CurrentAnswer = PrefAnswer;
                        break;
                }
            }

            return RetVal;
        }

        /// <summary>
        /// Returns null for question types it does not handle, free text included, meaning that no
        /// comparison was made. Free numeric compares Value by exact float equality. Multi choice
        /// compares backend names: two nulls match, and exactly one null does not.
        /// </summary>
        public bool? MatchesPreference(Answer PrefAnswer, string PrefStringValue, float PrefFloatValue)
        {
            bool? RetVal = null;

            switch (questionType)
            {
                case QuestionTypes.FreeNumeric:
                    RetVal = (Value == PrefFloatValue);
                    break;
                case QuestionTypes.MultiChoiceNumeric:
                case QuestionTypes.MultiChoiceText:
                    if (CurrentAnswer == null || PrefAnswer == null)
                    {
                        RetVal = ((CurrentAnswer == null) && (PrefAnswer == null));
                    }
                    else
                    {
                        RetVal = (CurrentAnswer.BackendName == PrefAnswer.BackendName);
                    }
                    break;
            }

            return RetVal;
        }

        /// <summary>
        /// Returns null both when the preference cannot be resolved against this dimension and for
        /// unhandled question types; a resolved preference yields true or false.
        /// </summary>
        public bool? MatchesPreference(clsPreferences Preference)
        {
            bool? RetVal = null;
            Answer PrefAnswer;
            string PrefStringValue;
            float PrefFloatValue;

            if (GetPreferredAnswerValue(Preference.AnswerName, Preference.AnswerValue, out PrefAnswer,
                out PrefStringValue, out PrefFloatValue))
            {
                RetVal = MatchesPreference(PrefAnswer, PrefStringValue, PrefFloatValue);

            }

            return RetVal;
        }

        /// <summary>
        /// Resolves a preferred answer name and value into an Answer, a string or a float,
        /// depending on the question type. Returns false at once when both inputs are null or
        /// empty. Numeric parsing tries the value first and falls back to the name, using
        /// float.Parse with the current culture.
        /// </summary>
        public bool GetPreferredAnswerValue(string PreferredAnswer, string PreferredAnswerValue,
            out Answer PrefAnswer, out string PrefStringValue, out float PrefFloatValue)
        {
            bool RetVal = false;
            PrefAnswer = null;
            PrefStringValue = null;
            PrefFloatValue = -1f;

            if ((PreferredAnswerValue == null || PreferredAnswerValue.Length == 0) &&
                (PreferredAnswer == null || PreferredAnswer.Length == 0))
            {
                return RetVal;
            }

            switch (questionType)
            {
                case QuestionTypes.FreeNumeric:
                    try
                    {
                        // Example: with an empty value and the name "36.5", the first parse throws
                        // FormatException and the fallback parses the name to 36.5. If both parses
                        // fail, the result stays false and PrefFloatValue stays -1.
                        PrefFloatValue = float.Parse(PreferredAnswerValue);
                        RetVal = true;
                    }
                    catch // typically System.FormatException or System.ArgumentNullException
                    {
                        try
                        {
                            PrefFloatValue = float.Parse(PreferredAnswer);
                            RetVal = true;
                        }
                        catch { }
                    }
                    break;
                case QuestionTypes.FreeText:
                    // Succeeds whenever either input was non-empty, even when only the value was
                    // given and PreferredAnswer is null.
                    PrefStringValue = PreferredAnswer;
                    RetVal = true;
                    break;
                case QuestionTypes.MultiChoiceNumeric:
                    // Both strings are trimmed and upper-cased with the current culture, so
                    // display names match regardless of case and surrounding spaces.
                    string Atu1 = string.Empty;
                    if (PreferredAnswer != null)
                    {
                        Atu1 = PreferredAnswer.Trim().ToUpper();
                    }

                    string Avu1 = string.Empty;
                    if (PreferredAnswerValue != null)
                    {
                        Avu1 = PreferredAnswerValue.Trim().ToUpper();
                    }
                    float tfv = 0;
                    bool isAnswerValueFloat = false;
                    try
                    {
                        tfv = float.Parse(PreferredAnswerValue);
                        isAnswerValueFloat = true;
                    }
                    catch
                    {
                        try
                        {
                            tfv = float.Parse(PreferredAnswer);
                            isAnswerValueFloat = true;
                        }
                        catch { }
                    }

                    // Each answer is tested by number, then by display name, before the loop moves
                    // on, so the first answer in list order that passes either test wins. With
                    // answers Small (24) and Large (36) and a preferred value of "large", parsing
                    // fails, Small fails the name test, and Large is chosen.
                    foreach (Answer theAnswer in this.Answers)
                    {
                        if (isAnswerValueFloat && theAnswer.FloatValue == tfv)
                        {
                            PrefAnswer = theAnswer;
                            RetVal = true;
                            break;
                        }

                        string thisAnswerDisplayNameTrimmed = theAnswer.DisplayName.Trim().ToUpper();
                        if (thisAnswerDisplayNameTrimmed == Atu1 || thisAnswerDisplayNameTrimmed == Avu1)
                        {
                            PrefAnswer = theAnswer;
                            RetVal = true;
                            break;
                        }
                    }
                    break;
                case QuestionTypes.MultiChoiceText:
                    string Atu = string.Empty;
                    if (PreferredAnswer != null)
                    {
                        Atu = PreferredAnswer.Trim().ToUpper();
                    }

                    string Avu = string.Empty;
                    if (PreferredAnswerValue != null)
                    {
                        Avu = PreferredAnswerValue.Trim().ToUpper();
                    }

                    // Text choices match by display name only, against either the trimmed
                    // upper-case name or the trimmed upper-case value.
                    foreach (Answer theAnswer in this.Answers)
                    {
                        string thisAnswerDisplayNameTrimmed = theAnswer.DisplayName.Trim().ToUpper();
                        if (thisAnswerDisplayNameTrimmed == Atu || thisAnswerDisplayNameTrimmed == Avu)
                        {
                            PrefAnswer = theAnswer;
                            RetVal = true;
                            break;
                        }
                    }
                    break;
                // Any other question type resolves nothing and returns false.
                default:
                    break;
            }

            return RetVal;
        }

        /// <summary>
        /// Runs the same resolution on this dimension's stored PreferredAnswer and
        /// PreferredAnswerValue.
        /// </summary>
        public bool GetPreferredAnswer(out Answer PrefAnswer, out string PrefStringValue, out float PrefFloatValue)
        {
            return GetPreferredAnswerValue(m_sPreferredAnswer, m_sPreferredAnswerValue, out PrefAnswer,
                out PrefStringValue, out PrefFloatValue);
        }

        /// <summary>
        /// Stops at the first answer whose IsDefaultAnswer reports true for the current preferred
        /// answer and question type; an empty answer list gives false.
        /// </summary>
        public bool HasDefaultAnswer()
        {
            bool hasDefault = false;
            foreach (Answer answer in this.Answers)
            {
                hasDefault |= answer.IsDefaultAnswer(PreferredAnswer, QuestionType);
                if (hasDefault)
                {
                    break;
                }
            }

            return hasDefault;
        }

        // Constructors
        public Dimension()
            : this(null, MeasurementTypes.Other, QuestionTypes.FreeNumeric)
        {
        }

        public Dimension(string displayname)
            : this(displayname, MeasurementTypes.Other, QuestionTypes.FreeNumeric)
        {
        }

        public Dimension(string displayname, MeasurementTypes measurementtype)
            : this(displayname, measurementtype, QuestionTypes.FreeNumeric)
        {
        }

        /// <summary>
        /// Field initializers run before any constructor body, so every constructor starts from the
        /// default tolerance.
        /// </summary>
        private float m_fCompareValueTolerance = Dimension.COMPARE_VALUE_TOLERANCE_DEFAULT;

        /// <summary>
        /// Sets default state: visible, unanswered with value -1, unlocked, synced when stacking
        /// and not filtered. A null display name becomes "Unassigned" without setting
        /// OriginalDisplayName, so the first later DisplayName assignment records the original. The
        /// common descriptor is copied from backendname, which is still null here; BackendName's
        /// setter replaces it later.
        /// </summary>
        public Dimension(string displayname, MeasurementTypes measurementtype, QuestionTypes questiontype)
        {
            this.answers = new AnswerList();
            visible = true;
            if (displayname == null)
            {
                displayName = "Unassigned";
            }
            else
            {
                this.displayName = displayname;
                OriginalDisplayName = displayName;
            }
            fvalue = -1;
            convertUOM = false;
            this.questionType = questiontype;
            this.measurementType = measurementtype;
            answeredBy = AnsweredBy.UnAnswered;
            locked = false;
            commonLocked = CommonLock.Unlocked;
            bSyncWhenStacking = true;
            m_eFilterType = FilteringTypes.NotFiltered;
            m_sCommonDescriptor = this.backendname;
            m_eStopType = StopTypeEnum.Default;
            m_eUnansweredStopType = StopTypeEnum.Default;

            m_bCheckConsistency = false;
            m_bInconCheckLocked = false;
        }

        /// <summary>
        /// Creates a new Guid on the first read when none was set, so the first read fixes the id.
        /// Assigning Guid.Empty makes the next read generate a fresh id.
        /// </summary>
        public Guid DimensionID
        {
            get
            {
                if (dimensionid == Guid.Empty)
                {
                    dimensionid = Guid.NewGuid();
                }
                return dimensionid;
            }
            set
            {
                dimensionid = value;
            }
        }

        public CommonLogicValues CommonLogicValue
        {
            get
            {
                return commonlogicvalue;
            }
            set
            {
                commonlogicvalue = value;
            }
        }

        public bool DefinesStandard
        {
            get
            {
                return bDefinesStandard;
            }
            set
            {
                bDefinesStandard = value;
            }
        }

        public CommonLock CommonLocked
        {
            get
            {
                return commonLocked;
            }
            set
            {
                commonLocked = value;
            }
        }

        /// <summary>
        /// UnconditionallyVisible overrides the flag. Any filter type other than NotFiltered hides
        /// the dimension even when the flag is true, so setting true on a filtered dimension still
        /// reads back false.
        /// </summary>
        public bool Visible
        {
            get
            {
                // When unconditionally visible, this dimension is visible regardless of the setting for "Visible".
                if (m_eFilterType == FilteringTypes.UnconditionallyVisible)
                {
                    return true;
                }

                return visible && (m_eFilterType == FilteringTypes.NotFiltered);
            }
            set
            {
                visible = value;
            }
        }

        /// <summary>
        /// The setter records the first non-null value as OriginalDisplayName; later assignments
        /// leave that value alone.
        /// </summary>
        public string DisplayName
        {
            get
            {
                return displayName;
            }
            set
            {
                if (this.OriginalDisplayName == null)
                {
                    OriginalDisplayName = value;
                }
                displayName = value;
            }
        }

        /// <summary>
        /// Keeps CommonDescriptor equal to the backend name on each assignment; a later
        /// CommonDescriptor assignment can make the two differ.
        /// </summary>
        public string BackendName
        {
            get
            {
                return backendname;
            }
            set
            {
                backendname = value;
                this.m_sCommonDescriptor = value;
            }
        }

        /// <summary>
        /// Skips the update, keeping the old AnsweredBy, when the value is already equal. Otherwise
        /// the Value setter raises DimensionChange before AnsweredBy is updated.
        /// </summary>
        public void SetValueAndAnsweredBy(float answer, AnsweredBy answeredBy)
        {
            if (Value == answer)
            {
                return;
            }

            Value = answer;
            this.AnsweredBy = answeredBy;
        }

        /// <summary>
        /// Raises DimensionChange only when the stored value actually changes, using exact float
        /// comparison. It does not touch CurrentAnswer, so a multi choice dimension can hold a
        /// Value that differs from its answer's FloatValue.
        /// </summary>
        public float Value
        {
            get
            {
                return fvalue;
            }
            set
            {
                if (fvalue != value)
                {
                    Dimension oldDimension = null;
                    bool thereIsASubscriber = this.DimensionChange != null;
                    if (thereIsASubscriber)
                    {
                        oldDimension = (Dimension)this.Clone();
                    }
                    fvalue = value;
                    if (thereIsASubscriber)
                    {
                        this.DimensionChange(oldDimension, this);
                    }
                }
            }
        }

        public bool ConvertUOM
        {
            get
            {
                return convertUOM;
            }
            set
            {
                convertUOM = value;
            }
        }

        public QuestionTypes QuestionType
        {
            get
            {
                return questionType;
            }
            set
            {
                questionType = value;
            }
        }

        public bool Locked
        {
            get
            {
                return locked;
            }
            set
            {
                locked = value;
            }
        }

        public MeasurementTypes MeasurementKind
        {
            get
            {
                return measurementType;
            }
            set
            {
                measurementType = value;
            }
        }

        public MeasurementTypes CallSizeMeasurementKind
        {
            get
            {
                return m_CallSizeMeasurementType;
            }
            set
            {
                m_CallSizeMeasurementType = value;
            }
        }

        public AnsweredBy AnsweredBy
        {
            get
            {
                return answeredBy;
            }
            set
            {
                answeredBy = value;
            }
        }

        /// <summary>
        /// Can be replaced as a whole; CurrentAnswer is not checked against the new list.
        /// </summary>
        public AnswerList Answers
        {
            get
            {
                return answers;
            }
            set
            {
                answers = value;
            }
        }

        public FilteringTypes FilterType
        {
            get
            {
                return m_eFilterType;
            }
            set
            {
                m_eFilterType = value;
            }
        }

        /// <summary>
        /// Resets the answer source, current answer and value together and raises DimensionChange
        /// once, even if the dimension was already unanswered.
        /// </summary>
        public void ClearAnswer()
        {
            Dimension oldDimension = null;
            bool thereIsASubscriber = this.DimensionChange != null;
            if (thereIsASubscriber)
            {
                oldDimension = (Dimension)this.Clone();
            }

            answeredBy = AnsweredBy.UnAnswered;
            m_CurrentAnswer = null;
            fvalue = -1;

            if (thereIsASubscriber)
            {
                this.DimensionChange(oldDimension, this);
            }
        }

        public string CommonDescriptor
        {
            get
            {
                return m_sCommonDescriptor;
            }
            set
            {
                m_sCommonDescriptor = value;
            }
        }

        public StopTypeEnum StopType
        {
            get
            {
                return m_eStopType;
            }
            set
            {
                m_eStopType = value;
            }
        }

        public StopTypeEnum UnansweredStopType
        {
            get
            {
                return m_eUnansweredStopType;
            }
            set
            {
                m_eUnansweredStopType = value;
            }
        }

        public bool ShowAlternateUOM
        {
            get
            {
                return bShowAlternateUOM;
            }
            set
            {
                if (bShowAlternateUOM != value)
                {
                    bShowAlternateUOM = value;
                }
            }
        }

        public bool CheckConsistency
        {
            get
            {
                return m_bCheckConsistency;
            }
            set
            {
                m_bCheckConsistency = value;
            }
        }

        public bool InconsistencyCheckLocked
        {
            get
            {
                return m_bInconCheckLocked;
            }
            set
            {
                m_bInconCheckLocked = value;
            }
        }

        public float CompareValueTolerance
        {
            get
            {
                return m_fCompareValueTolerance;
            }
            set
            {
                if (m_fCompareValueTolerance != value)
                {
                    m_fCompareValueTolerance = value;
                }
            }
        }

        public String InfoLinkURL { get; set; }

        public String InfoLinkIconURL { get; set; }

        /// <summary>
        /// Alias of MarketingText under the info link interface: reading or writing it reads or
        /// writes MarketingText.
        /// </summary>
        [Obsolete("Dimension info link tooltip now serves as dimension marketing text.")]
        public String InfoLinkToolTipMessage
        {
            get
            {
                return this.MarketingText;
            }
            set
            {
                this.MarketingText = value;
            }
        }

        public bool InfoLinkDefined()
        {
            if (!string.IsNullOrEmpty(this.InfoLinkURL))
            {
                return true;
            }

            return false;
        }

        public bool InfoLinkIconDefined()
        {
            if (!string.IsNullOrEmpty(this.InfoLinkIconURL))
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// Always returns false, even when MarketingText holds text.
        /// </summary>
        [Obsolete("Dimension info link tooltip now serves as dimension marketing text.")]
        public bool InfoLinkToolTipMessageDefined()
        {
            return false;
        }

        public string MarketingText { get; set; }

        public string TargetDimension { get; set; }

        /// <summary>
        /// Set only by the constructor, the DisplayName setter and Clone.
        /// </summary>
        public string OriginalDisplayName { get; private set; }

        /// <summary>
        /// Set only by the Order setter, on the first positive value, and by Clone.
        /// </summary>
        public int OriginalOrder { get; private set; }
    }

    /// <summary>
    /// Pairs a height answer id with a width answer id and an egress flag; both ids start as
    /// Guid.Empty and the flag starts false.
    /// </summary>
    public class CallWidthToCallHeight
    {
        private Guid m_gHeightID;
        private Guid m_gWidthID;
        private bool m_bMeetsEgress;

        public CallWidthToCallHeight()
        {
            m_gHeightID = Guid.Empty;
            m_gWidthID = Guid.Empty;
        }

        public Guid HeightAnswerID
        {
            get
            {
                return m_gHeightID;
            }
            set
            {
                m_gHeightID = value;
            }
        }

        public Guid WidthAnswerID
        {
            get
            {
                return m_gWidthID;
            }
            set
            {
                m_gWidthID = value;
            }
        }

        public bool MeetsEgress
        {
            get
            {
                return m_bMeetsEgress;
            }
            set
            {
                m_bMeetsEgress = value;
            }
        }

    }

    // strongly typed List for dealing with CallWidthToCallHeight objects
    public class CallWidthToCallHeightList : List<CallWidthToCallHeight>
    {
        // Constructors -
        // There is no default capacity monkeying those need to be passed down.

        public CallWidthToCallHeightList() : base() { }

        public CallWidthToCallHeightList(int Capacity) : base(Capacity) { }

        // Create a subset of this that only contains width answer = that of target
        public CallWidthToCallHeightList SubSetByWidth(Guid WidthAnswerID)
        {

            // The result is a new list holding the same pair objects, so changing a pair through
            // the subset also changes it in this list; no match gives an empty list.
            CallWidthToCallHeightList ReturnCallWidthToCallHeightList = new CallWidthToCallHeightList();

            // Example: pairs (W1,H1), (W1,H2) and (W2,H1) filtered by W1 give the first two, in
            // their original order.
            foreach (CallWidthToCallHeight thisCallWidthToCallHeight in this)
            {
                if (thisCallWidthToCallHeight.WidthAnswerID == WidthAnswerID)
                {
                    ReturnCallWidthToCallHeightList.Add(thisCallWidthToCallHeight);
                }
            }

            return ReturnCallWidthToCallHeightList;
        }

        // Create a subset of this that only contains height answer = that of target
        public CallWidthToCallHeightList SubSetByHeight(Guid HeightAnswerID)
        {

            // Same pattern as SubSetByWidth, matching on the height id; the pairs are shared with
            // this list, not copied.
            CallWidthToCallHeightList ReturnCallWidthToCallHeightList = new CallWidthToCallHeightList();

            foreach (CallWidthToCallHeight thisCallWidthToCallHeight in this)
            {
                if (thisCallWidthToCallHeight.HeightAnswerID == HeightAnswerID)
                {
                    ReturnCallWidthToCallHeightList.Add(thisCallWidthToCallHeight);
                }
            }

            return ReturnCallWidthToCallHeightList;
        }
    }

}
