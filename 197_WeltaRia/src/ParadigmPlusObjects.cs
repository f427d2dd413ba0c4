using System;
using System.Collections.Generic;
using System.Collections;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.ProductGroups;


namespace WeltaRia
{
	/// <summary>
	/// Summary description for QuestionInt.
	/// </summary>
	public class QuestionInt : Question
	{
		/// <summary>
		/// A property that hides the QuestionID.  This property returns an Int32
		/// which is used by the Assistant framework and Managers.
		/// </summary>
        public new int QuestionID
        {
            get
            {
                // The Int32 lives in the first four bytes of the Guid. Guid.ToByteArray writes its
                // leading int field little-endian, and BitConverter reads it back in machine
                // order, so the value round-trips on little-endian machines. For example, 5 is
                // stored as Guid 00000005-0000-0000-0000-000000000000, whose bytes begin 05 00 00
                // 00, and this reads back as 5.
                return BitConverter.ToInt32(base.QuestionID.ToByteArray(), 0);
            }
            set
            {
                byte[] bytes = new byte[8];
                // This Guid constructor requires an eight-byte array for its last argument, so the
                // zero array is needed for the call to succeed. The two shorts and all eight bytes
                // are zero, so only the int carries data. For example, -1 becomes
                // ffffffff-0000-0000-0000-000000000000, and the getter reads that back as -1.
                base.QuestionID = new Guid(value, 0, 0, bytes);
            }
        }
	}
}

namespace WeltaRia
{
	/// <summary>
	/// Summary description for AnswerInt.
	/// </summary>
	public class AnswerInt : Answer
	{
        public int AnswerID
        {
            get
            {
                // AnswerID and ID read and write the same base Guid, so setting either one changes
                // both. The same first-four-byte encoding as QuestionInt applies: 7 is stored as
                // Guid 00000007-0000-0000-0000-000000000000.
                return BitConverter.ToInt32(base.ID.ToByteArray(), 0);
            }
            set
            {
                byte[] bytes = new byte[8];
                base.ID = new Guid(value, 0, 0, bytes);
            }
        }

        /// <summary>
        /// This hides the base Guid ID with an Int32 view. Code that holds the object as Answer
        /// still sees the full Guid.
        /// </summary>
        public new int ID
        {
            get
            {
                return BitConverter.ToInt32(base.ID.ToByteArray(), 0);
            }
            set
            {
                byte[] bytes = new byte[8];
                base.ID = new Guid(value, 0, 0, bytes);
            }
        }
	}
}

namespace WeltaRia
{
    public class GrilleQuestionGroup : IInfoLinkEntity
    {
        private string m_sDisplayName;
        private string m_sBackendName;
        private ExpandedState m_eExpandedState;
        private int m_iGroupOrder;
        private int m_iGQGID;
        private bool m_bVisible;
        private List<GrilleQuestion> m_lGrilleQuestions;

        /// <summary>
        /// A value representing that the group order is not yet set.
        /// </summary>
        public const int ORDER_NOT_SET = 0;

        public GrilleQuestionGroup()
        {
            m_sDisplayName = "Grilles";
            m_sBackendName = "Grilles";
            m_eExpandedState = ExpandedState.Expanded;
            m_iGroupOrder = 0;
            // This is the ID meant for grille questions.
            m_iGQGID = 1;
            m_bVisible = true;
            m_lGrilleQuestions = new List<GrilleQuestion>();
            // by default, add the standard two questions
            m_lGrilleQuestions.Add(new GrilleQuestion("Grille Type", "GrilleType", true, "None", GrilleQuestionType.GrilleType));
            m_lGrilleQuestions.Add(new GrilleQuestion("Grille Pattern", "Grille Pattern", true, "None", GrilleQuestionType.GrillePattern));
        }

        public GrilleQuestion GrilleTypeQuestion
        {
            // Returns the first question of type GrilleType, or null if there is none.
            get { return m_lGrilleQuestions.Find(GrilleTypeCheck); }
        }

        public GrilleQuestion GrillePatternQuestion
        {
            // Returns the first question of type GrillePattern, or null if there is none.
            get { return m_lGrilleQuestions.Find(GrillePatternCheck); }
        }

        private static bool GrilleTypeCheck(GrilleQuestion gQ)
        {
            if (gQ.GrilleQuestionType == GrilleQuestionType.GrilleType)
                return true;
            return false;
        }

        private static bool GrillePatternCheck(GrilleQuestion gQ)
        {
            if (gQ.GrilleQuestionType == GrilleQuestionType.GrillePattern)
                return true;
            return false;
        }

        public override string ToString()
        {
            return m_sDisplayName;
        }
     #region IGrilleOjbect Members

        public int ID
        {
            get
            {
                return m_iGQGID;
            }
            set
            {
                m_iGQGID = value;
            }
        }

        public bool Visible
        {
            get
            {
                return m_bVisible;
            }
            set
            {
                m_bVisible = value;
            }
        }

        /// <summary>
        /// Gets or sets the order of the grille group.
        /// </summary>
        public int GroupOrder
        {
            get { return m_iGroupOrder; }
            set { m_iGroupOrder = value; }
        }

        /// <summary>
        /// Gets or sets the backend name.
        /// </summary>
        public string BackendName
        {
            get { return m_sBackendName; }
            set { m_sBackendName = value; }
        }

        /// <summary>
        /// Sets the visibility of all grille questions to false.
        /// </summary>
        public void HideAllQuestions()
        {
            // This sets the stored flag on each question. A question with a filter set may still
            // report a different value from Visible.
            foreach (GrilleQuestion gQ in m_lGrilleQuestions)
            {
                gQ.Visible = false;
            }
        }

        /// <summary>
        /// Sets the visibility of all grille questions to true.
        /// </summary>
        public void ShowAllQuestions()
        {
            foreach (GrilleQuestion gQ in m_lGrilleQuestions)
            {
                gQ.Visible = true;
            }
        }

        /// <summary>
        /// Indicates if the Question Group has visible questions or not.
        /// </summary>
        public bool HasVisibleQuestions()
        {
            // This uses each question's Visible getter, so filter types count here. An empty list
            // returns false.
            foreach (GrilleQuestion gQ in m_lGrilleQuestions)
            {
                if (gQ.Visible == true)
                    return true;
            }
            return false;
        }

        public string Name
        {
            get { return m_sDisplayName; }
            set { m_sDisplayName = value; }
        }
        public ExpandedState CurrentState
        {
            get { return m_eExpandedState; }
            set { m_eExpandedState = value; }
        }

        public List<GrilleQuestion> GrilleQuestions
        {
            get { return m_lGrilleQuestions; }
            // The list is replaced by reference, not copied. The caller and this group then share
            // the same list object.
            set { m_lGrilleQuestions = value; }
        }

        public object Clone()
        {
            // The new group's constructor adds the two default grille questions. The list is then
            // replaced below, so the clone holds only copies of this group's questions.
            GrilleQuestionGroup gQG = new GrilleQuestionGroup();
            gQG.m_eExpandedState = m_eExpandedState;
            gQG.m_iGQGID = m_iGQGID;
            gQG.m_iGroupOrder = m_iGroupOrder;
            gQG.m_bVisible = m_bVisible;
            // Each question is cloned, so a change to a question in the clone leaves the original
            // untouched.
            gQG.m_lGrilleQuestions = new List<GrilleQuestion>();
            foreach (GrilleQuestion grilleQuestion in m_lGrilleQuestions)
            {
                gQG.m_lGrilleQuestions.Add((GrilleQuestion)grilleQuestion.Clone());
            }
            gQG.m_sBackendName = m_sBackendName;
            gQG.m_sDisplayName = m_sDisplayName;
            // The info-link fields are copied after the questions, and the strings are shared by
            // reference.
            gQG.InfoLinkURL = this.InfoLinkURL;
            gQG.InfoLinkIconURL = this.InfoLinkIconURL;
            gQG.InfoLinkToolTipMessage = this.InfoLinkToolTipMessage;
            return gQG;
        }
        #endregion

        #region IInfoLinkEntity Members

        /// <summary>
        /// A URL link that will apply to the grille question group when selected.
        /// </summary>
        public string InfoLinkURL { get; set; }

        /// <summary>
        /// Icon path applied to this QuestionGroup.
        /// </summary>
        public string InfoLinkIconURL { get; set; }

        /// <summary>
        /// A tool tip message that will appear when hovering over the entity.
        /// </summary>
        public string InfoLinkToolTipMessage { get; set; }

        /// <summary>
        /// Used to determine if the Info Link URL is set within the entity.
        /// </summary>
        /// <returns>True if the Info Link URL is not empty or null, False if it is empty or null.</returns>
        public bool InfoLinkDefined()
        {
            if (!string.IsNullOrEmpty(this.InfoLinkURL))
                return true;
            return false;
        }

        /// <summary>
        /// Used to determine if the Info Link icon URL is set within the entity.
        /// </summary>
        /// <returns>True if the Info Link icon URL is not empty or null, False if it is empty or null.</returns>
        public bool InfoLinkIconDefined()
        {
            if (!string.IsNullOrEmpty(this.InfoLinkIconURL))
                return true;
            return false;
        }

        /// <summary>
        /// Used to determine if the Info Link tool tip message is set within the entity.
        /// </summary>
        /// <returns>True if the tool tip message is not empty or null, False if it is empty or null.</returns>
        public bool InfoLinkToolTipMessageDefined()
        {
            if (!string.IsNullOrEmpty(this.InfoLinkToolTipMessage))
                return true;
            return false;
        }

        #endregion

        /// <summary>
        /// This will interogate the GrilleQuestions and return the strictest (highest) Stop Type applied.
        /// </summary>
        public StopTypeEnum GetStopType()
        {
            // The search starts from the enum default. An empty question list therefore returns
            // the default stop type.
            StopTypeEnum retVal = default(StopTypeEnum);

            foreach (GrilleQuestion myQ in this.GrilleQuestions)
            {

                //Determine which of the two StopTypes is stricter. 
                retVal = CommonFunctions.GetStricterStopType(retVal, myQ.StopType);
            }
            return retVal;
        }

    }
}

namespace WeltaRia
{
    public class GrilleQuestion : IInfoLinkEntity
    {
        private string m_sDisplayName;
        private string m_sBackendName;
        private GrilleQuestionType m_eGrilleQuestionType;
        private bool m_bVisible;
        private string m_sNoneSelectedName;
        private int m_iID;
        private FilteringTypes m_eFilterType;

        public GrilleQuestion(string displayName, string backendName, bool visible, string noneSelectedName, GrilleQuestionType grilleQuestionType)
        {
            m_sDisplayName = displayName;
            m_sBackendName = backendName;
            m_bVisible = visible;
            m_sNoneSelectedName = noneSelectedName;
            m_eGrilleQuestionType = grilleQuestionType;
            // The ID is derived from the question type: GrilleType gives 1 and GrillePattern gives
            // 2. Any other type leaves it at 0.
            if (grilleQuestionType == GrilleQuestionType.GrilleType)
                m_iID = 1;
            else if (grilleQuestionType == GrilleQuestionType.GrillePattern)
                m_iID = 2;
            StopType = default(StopTypeEnum);
            UnansweredStopType = default(StopTypeEnum);
            m_eFilterType = FilteringTypes.NotFiltered;
        }

        public object Clone()
        {
            // The clone is built through the constructor, so its ID comes from the type rule above
            // and not from this instance's ID field. The constructor also receives the Visible
            // getter's result, not the raw flag, so a question with a HideOnePlus filter hands in
            // true.
            GrilleQuestion cloned = new GrilleQuestion(this.DisplayName, this.BackendName, this.Visible, this.NoneSelectedName, this.GrilleQuestionType)
            {
                StopType = this.StopType,
                UnansweredStopType = this.UnansweredStopType,
                InfoLinkURL = this.InfoLinkURL,
                InfoLinkIconURL = this.InfoLinkIconURL,
                MarketingText = this.MarketingText,
                AllowDrawingPreview = this.AllowDrawingPreview, 
                FilterType = this.FilterType
            };
            return cloned;
        }

        /// <summary>
        /// Gets or sets the ID of the GrilleQuestion
        /// </summary>
        public int ID
        {
            get { return this.m_iID; }
            set { this.m_iID = value; }
        }

        /// <summary>
        /// Gets or sets the displayname of the GrilleQuestion
        /// </summary>
        public string DisplayName
        {
            get { return this.m_sDisplayName; }
            set { this.m_sDisplayName = value; }
        }

        /// <summary>
        /// Gets or sets the backend name of the GrilleQuestion
        /// </summary>
        public string BackendName
        {
            get { return this.m_sBackendName; }
            set { this.m_sBackendName = value; }
        }

        /// <summary>
        /// Gets or sets the visibitlity status of the GrilleQuestion
        /// </summary>
        public bool Visible
        {
            get
            {
                // HideOnePlus makes the question report visible whatever the stored flag is, so
                // HideAllQuestions has no visible effect on such a question. Any other filter type
                // except NotFiltered makes it report hidden, even when the flag is true.
                if (FilterType == FilteringTypes.HideOnePlus)
                    return true;

                // The stored flag counts only when no filter is set. Setting Visible to true can
                // therefore still read back false.
                return m_bVisible && FilterType == FilteringTypes.NotFiltered;
            }
            // Only the stored flag is written. What the getter returns also depends on FilterType,
            // so a value written here may not read back the same.
            set { m_bVisible = value; }
        }

        /// <summary>
        /// Gets or sets the 'None Selected' name for the GrilleQuestion, this is displayed
        /// if the GrilleQuestion has not been answered
        /// </summary>
        public string NoneSelectedName
        {
            get { return m_sNoneSelectedName; }
            set { m_sNoneSelectedName = value; }
        }

        /// <summary>
        /// The Grille Question type, specifies if the question is a GrilleType, GrilleQuestion,
        /// or Dimension
        /// </summary>
        public GrilleQuestionType GrilleQuestionType
        {
            get { return m_eGrilleQuestionType; }
            set { m_eGrilleQuestionType = value; }
        }

        public FilteringTypes FilterType
        {
            get { return m_eFilterType; }
            set { m_eFilterType = value; }
        }

        /// <summary>
        /// What action to stop with once the question is answered.
        /// </summary>
        public StopTypeEnum StopType { get; set; }

        /// <summary>
        /// What action to stop with if the question is not answered.
        /// </summary>
        public StopTypeEnum UnansweredStopType { get; set; }

        #region IInfoLinkEntity Members

        private string infoLinkURL;
        public string InfoLinkURL
        {
            get { return infoLinkURL; }
            set { infoLinkURL = value; }
        }

        private string infoLinkIconURL;
        public string InfoLinkIconURL
        {
            get { return infoLinkIconURL; }
            set { infoLinkIconURL = value; }
        }

        [Obsolete("Question info link tooltip now serves as question marketing text.")]
        public string InfoLinkToolTipMessage
        {
            // The tooltip is an alias for MarketingText. Setting either one changes the other.
            get { return MarketingText; }
            set { this.MarketingText = value; }
        }

        public bool AllowDrawingPreview { get; set; }

        public bool InfoLinkDefined()
        {
            if (!string.IsNullOrEmpty(this.InfoLinkURL))
                return true;
            return false;
        }

        public bool InfoLinkIconDefined()
        {
            if (!string.IsNullOrEmpty(this.InfoLinkIconURL))
                return true;
            return false;
        }

        [Obsolete("Question info link tooltip now serves as question marketing text.")]
        public bool InfoLinkToolTipMessageDefined()
        {
            // Always returns false, even when MarketingText is set, because the tooltip now serves
            // as marketing text.
            return false;
        }

        /// <summary>
        /// Used to supplement the InfoLinkURL and the InfoLinkIconURL properties.
        /// Holds a question specific marketing message.
        /// </summary>
        public string MarketingText { get; set; }

        #endregion
    }

}

// Paradigm Plus extensibility objects
namespace WeltaRia
{
    /// <summary>
    /// Class QuestionGroup.
    /// </summary>
    public  class QuestionGroup : ICloneable, IInfoLinkEntity
    {
        private	 string						name;
        private  string                     backendname;
        private  QuestionList               questions;
        private  ExpandedState              currentState;
        private	 int						iGroupOrder;
        private Guid gID;

        /// <summary>
        /// A null display name becomes an empty string, so ToString and Name never return null from
        /// construction.
        /// </summary>
        public QuestionGroup() : this(null) { }
        
        /// <summary>
        /// Initializes a new instance of the <see cref="QuestionGroup"/> class.
        /// </summary>
        /// <param name="displayname">The displayname.</param>
        public QuestionGroup(string displayname)
        {
			questions = new QuestionList();
			name = displayname;
			if (name == null) {
				name = "";
			}
			currentState = ExpandedState.Expanded;
			iGroupOrder = 0;
		}

		/// <summary>
		/// This will interogate the Questions and return the strictest (highest) Stop Type applied.
		/// </summary>
		public StopTypeEnum GetStopType() 
		{
            // This delegates to QuestionList, so what an empty list returns depends on
            // QuestionList.GetStopType.
            return this.questions.GetStopType();
		}

		/// <summary>
		/// Gets a string that represents this question group.
		/// </summary>
		/// <returns> string that represents this question group.</returns>
		public override string ToString()
		{
			return name;		
		}

        /// <summary>
        /// Gets or sets the ID.
        /// </summary>
        /// <value>The ID.</value>
		public Guid ID
		{
            get { return gID; }
            set { gID = value; }
		}

        /// <summary>
        /// Gets or sets the group order.
        /// </summary>
        /// <value>The group order.</value>
        public int GroupOrder
        {
            get {return iGroupOrder;}
            set {iGroupOrder = value;}
        }

        /// <summary>
        /// Gets or sets the name of the backend.
        /// </summary>
        /// <value>The name of the backend.</value>
        public string BackendName
        {
            get { return backendname; }
            set { backendname = value; }
        }

        /// <summary>
        /// Hides all questions.
        /// </summary>
        public void HideAllQuestions()
        {
            this.questions.HideAllQuestions();
        }

        /// <summary>
        /// Shows all questions.
        /// </summary>
        public void ShowAllQuestions()
        {
            this.questions.ShowAllQuestions();
        }

        /// <summary>
        /// Determines whether this instance has un answered question.
        /// </summary>
        /// <returns>
        /// 	<c>true</c> if this instance has un answered question; otherwise, <c>false</c>.
        /// </returns>
        public bool HasUnAnsweredQuestion()
        {
            bool unAnsweredQuestion = false;
            // Stops at the first unanswered question. An empty group returns false.
            foreach (Question Q in this.questions)
            {
                if (Q.IsNotAnswered())
                {
                    unAnsweredQuestion = true;
                    break;
                }
            }
            return unAnsweredQuestion;
        }

        /// <summary>
        /// Determines whether [has question] [the specified question ID].
        /// </summary>
        /// <param name="QuestionID">The question ID.</param>
        /// <returns>
        /// 	<c>true</c> if [has question] [the specified question ID]; otherwise, <c>false</c>.
        /// </returns>
        public bool HasQuestion(Guid QuestionID)
        {
            bool hasquestion = false;
            // Compares by Guid equality and stops at the first match. An empty group returns
            // false.
            foreach (Question Q in this.questions)
            {
                if (Q.QuestionID == QuestionID)
                {
                    hasquestion = true;
                    break;
                }
            }
            return hasquestion;
        }
        
        /// <summary>
        /// Indicates if the Question Group has visible questions or not.
        /// </summary>
        public bool HasVisibleQuestions()
        {
            bool visible = false;
            // Stops at the first visible question. An empty group returns false.
            foreach (Question Q in this.questions)
            {
                if (Q.Visible)
                {
                    visible = true;
                    break;
                }
            }
            return visible;
        }



        // Properties
        /// <summary>
        /// Gets or sets the name.
        /// </summary>
        /// <value>The name.</value>
        public string Name
        {
            get {return name;}
            set {name = value;}
        }

		/// <summary>
		/// Property CurrentState.
		/// </summary>
		public ExpandedState CurrentState
		{
			get {return currentState;}
			set {currentState = value;}
		}

        /// <summary>
        /// Gets or sets the questions.
        /// </summary>
        /// <value>The questions.</value>
		public QuestionList Questions 
		{
			get{ return questions; }
			set{ questions = value; }
		}

        #region ICloneable Members

        /// <summary>
        /// Creates a new object that is a copy of the current instance.
        /// </summary>
        /// <returns>
        /// A new object that is a copy of this instance.
        /// </returns>
        public object Clone()
        {
            // The parameterless Clone always copies the questions as well.
            return Clone(false);
        }

        /// <summary>
        /// Clones the specified no questions.
        /// </summary>
        /// <param name="NoQuestions">if set to <c>true</c> [no questions].</param>
        public QuestionGroup Clone(bool NoQuestions)
        {
            // The clone keeps the same ID, so the original and the clone cannot be told apart by
            // ID alone.
            QuestionGroup newQG = new QuestionGroup(this.name);
            newQG.BackendName = this.BackendName;
            newQG.CurrentState = this.currentState;
            newQG.GroupOrder = this.GroupOrder;
            newQG.ID = this.ID;
            // When NoQuestions is true, the clone gets an empty question list but keeps every
            // other property.
            if (!NoQuestions)
            {
                foreach (Question Q in this.questions)
                {
                    // Each question is cloned, not shared with the original.
                    newQG.Questions.Add(Q.Clone());
                }
            }
            newQG.InfoLinkURL = this.InfoLinkURL;
            newQG.InfoLinkIconURL = this.InfoLinkIconURL;
            // Copies the group's own tooltip field. QuestionGroup does not alias it to any other
            // property.
            newQG.InfoLinkToolTipMessage = this.InfoLinkToolTipMessage;
            return newQG;
        }

        #endregion

        #region IScriptable Members
#pragma warning disable 809
        /// <summary>
        /// Because the error flag is true, any call to this method fails to compile. It is kept
        /// only to preserve the public signature.
        /// </summary>
        [Obsolete("This has been replaced with binary serialization", true)]
        public string GetVSAScript(
            string ObjectName, 
            bool ObjectAlreadyDeclared, 
            string CollectionName, 
            bool AddToCollection, 
            ref int Counter,
            Translator oTranslator,
            TranslationTables eQuestionGroupTable,
            TranslationTables eQuestionsTable,
            TranslationTables eAnswersTable)
        {
            return string.Empty;
        }
        #endregion

        #region IInfoLinkEntity Members

        /// <summary>
        /// A URL link that will apply to the question group when selected.
        /// </summary>
        public string InfoLinkURL { get; set; }

        /// <summary>
        /// Icon path applied to this QuestionGroup.
        /// </summary>
        public string InfoLinkIconURL { get; set; }

        /// <summary>
        /// A tool tip message that will appear when hovering over the entity.
        /// </summary>
        public string InfoLinkToolTipMessage { get; set; }

        /// <summary>
        /// Used to determine if the Info Link URL is set within the entity.
        /// </summary>
        /// <returns>True if the Info Link URL is not empty or null, False if it is empty or null.</returns>
        public bool InfoLinkDefined()
        {
            if (!string.IsNullOrEmpty(this.InfoLinkURL))
                return true;
            return false;
        }

        /// <summary>
        /// Used to determine if the Info Link icon URL is set within the entity.
        /// </summary>
        /// <returns>True if the Info Link icon URL is not empty or null, False if it is empty or null.</returns>
        public bool InfoLinkIconDefined()
        {
            if (!string.IsNullOrEmpty(this.InfoLinkIconURL))
                return true;
            return false;
        }

        /// <summary>
        /// Used to determine if the Info Link tool tip message is set within the entity.
        /// </summary>
        /// <returns>True if the tool tip message is not empty or null, False if it is empty or null.</returns>
        public bool InfoLinkToolTipMessageDefined()
        {
            if (!string.IsNullOrEmpty(this.InfoLinkToolTipMessage))
                return true;
            return false;
        }

        #endregion
    }
}

namespace WeltaRia
{
    /// <summary>
    /// Class WindowAndStandard.
    /// </summary>
    public class WindowAndStandard : System.MarshalByRefObject
    {
        private int iWID;
        private bool bDefinesStandard;

        /// <summary>
        /// Gets or sets the WID.
        /// </summary>
        /// <value>The WID.</value>
        public int WID
        {
            get { return iWID; }
            set { iWID = value; }
        }

        /// <summary>
        /// Gets or sets a value indicating whether [defines standard].
        /// </summary>
        /// <value><c>true</c> if [defines standard]; otherwise, <c>false</c>.</value>
        public bool DefinesStandard
        {
            get { return bDefinesStandard; }
            set { bDefinesStandard = value; }
        }

    }
}

// Paradigm Plus extensibility objects
namespace WeltaRia
{
	public class MullAnswer : Answer
	{
		MullTypes mulltype;

		/// <summary>
		/// Gets or sets the type of the mull.
		/// </summary>
		/// <value>The type of the mull.</value>
        public MullTypes mullType
		{
			get {return mulltype;}
			set {mulltype = value;}
		}

		/// <summary>
		/// Creates a new object that is a copy of the current instance.
		/// </summary>
		/// <returns>
		/// A new object that is a copy of this instance.
		/// </returns>
        public override object Clone()
        {
            MullAnswer newMull = new MullAnswer();
            // FillClone copies the base Answer fields first, then the mull type is added on top.
            this.FillClone(newMull);
            newMull.mullType = this.mulltype;
            return newMull;
        }

		/// <summary>
		/// Gets a string that represents this answer.
		/// </summary>
		/// <returns> string that represents this answer.</returns>
		public override string ToString()
		{
			return this.BackendName;
		}
        /// <summary>
        /// Compares the answer BackendName and MullType to determine if they are equal
        /// </summary>
        /// <param name="A1"></param>
        /// <param name="A2"></param>
        public static bool SameTypeAndName(MullAnswer A1, MullAnswer A2)
        {
            if (A1 == null && A2 == null) return true;
            // Reached only when at least one argument is non-null. The XOR is true when exactly
            // one is null, so the member access below never sees a null reference.
            if (A1 == null ^ A2 == null) return false;

            // Both the names and the mull types must be equal. BackendName is compared with string
            // ==, which is ordinal and case-sensitive.
            if (A1.BackendName == A2.BackendName && A1.mulltype == A2.mulltype)
                return true;
            return false;
        }

	}
}

// Paradigm Plus extensibility objects
namespace WeltaRia
{
    /// <summary>
    /// Class DetachedAnswer.
    /// </summary>
    public class DetachedAnswer : ICloneable
	{
		private Guid m_gQuestionID;
		private Guid m_gGroupID;
		private Answer m_Answer;

        public DetachedAnswer()
        {
			// The parameterless constructor leaves Answer null. Clone requires a non-null Answer,
			// because it calls Clone on it.
			m_Answer = null;
			m_gQuestionID = Guid.Empty;
			m_gGroupID = Guid.Empty;
		}

        /// <summary>
        /// Initializes a new instance of the <see cref="DetachedAnswer"/> class.
        /// </summary>
        /// <param name="answer">The answer.</param>
        /// <param name="QuestionID">The question ID.</param>
        /// <param name="GroupID">The group ID.</param>
        public DetachedAnswer(Answer answer, Guid QuestionID, Guid GroupID)
        {
			m_gGroupID = GroupID;
			m_gQuestionID = QuestionID;
			m_Answer = answer;
		}

        public Guid QuestionID
        {
			get { return m_gQuestionID; }
			set { m_gQuestionID = value; }
		}

        public Guid QuestionGroupID
        {
            get { return m_gGroupID; }
            set { m_gGroupID = value; }
        }


		public Answer Answer
		{
			get { return m_Answer; }
			set { m_Answer = value; }
		}
		/// <summary>
		/// Creates a new object that is a copy of the current instance.
		/// </summary>
		/// <returns>
		/// A new object that is a copy of this instance.
		/// </returns>
		public object Clone()
		{
			// The answer is cloned deeply, but the two Guids are value copies. This throws
			// NullReferenceException if Answer is null.
			return new DetachedAnswer((Answer) m_Answer.Clone(), m_gQuestionID, m_gGroupID);		
		}
        #region IScriptable Members
        /// <summary>
        /// Gets the VSA script.
        /// </summary>
        /// <param name="ObjectName">Name of the object.</param>
        /// <param name="ObjectAlreadyDeclared">if set to <c>true</c> [object already declared].</param>
        /// <param name="oTranslator">The o translator.</param>
        /// <param name="eAnswersTable">Identifies which table holds Answers</param>
        [Obsolete("This has been replaced with binary serialization", true)]
        public string GetVSAScript(string ObjectName, bool ObjectAlreadyDeclared, Translator oTranslator, TranslationTables eAnswersTable)
        {
            return string.Empty;
        }
        #endregion

    }
}

namespace WeltaRia
{
    public class WrappingQAGroup
    {
        #region Constants

        /// <summary>
        /// A value representing that the group order is not yet set.
        /// </summary>
        public const int ORDER_NOT_SET = 0;
        public const string DEFAULT_DISPLAY_NAME = "WrappingQAGroup";

        #endregion

        #region Properties

        /// <summary>
        /// Gets or sets the ID of the WQAGroup
        /// </summary>
        public int GroupID { get; set; }

        /// <summary>
        /// Gets or sets the displayname of WQAGroup
        /// </summary>
        public string DisplayName { get; set; }

        /// <summary>
        /// Gets or sets the backend name of WQAGroup
        /// </summary>
        public string BackendName { get; set; }

        /// <summary>
        /// Gets or sets the order of the grille group.
        /// </summary>
        public int GroupOrder { get; set; }

        public ExpandedState CurrentState { get; set; }

        public bool DefaultDisplayName
        {
            // Compares with ordinal string equality, so a display name that differs from the
            // default only in case counts as not default.
            get { return this.DisplayName == WrappingQAGroup.DEFAULT_DISPLAY_NAME; }
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// Default GroupID and order are both 0, which equals ORDER_NOT_SET.
        /// </summary>
        public WrappingQAGroup()
            : this(0, DEFAULT_DISPLAY_NAME, string.Empty, 0, ExpandedState.Expanded)
        {
        }

        public WrappingQAGroup(int groupID)
            : this(groupID, DEFAULT_DISPLAY_NAME, string.Empty, 0, ExpandedState.Expanded)
        {
        }

        public WrappingQAGroup(int groupID, string displayName)
            : this(groupID, displayName, string.Empty, 0, ExpandedState.Expanded)
        {
        }

        public WrappingQAGroup(int groupID, string displayName, string backendName)
            : this(groupID, displayName, backendName, 0, ExpandedState.Expanded)
        {
        }

        public WrappingQAGroup(int groupID, string displayName, string backendName, int order)
            : this(groupID, displayName, backendName, order, ExpandedState.Expanded)
        {
        }

        /// <summary>
        /// Every shorter constructor chains here, defaulting backendName to empty, order to 0 and
        /// the state to Expanded.
        /// </summary>
        public WrappingQAGroup(int groupID, string displayName, string backendName, int order, ExpandedState expandedState)
        {
            this.BackendName = backendName;
            this.CurrentState = expandedState;
            this.DisplayName = displayName;
            this.GroupID = groupID;
            this.GroupOrder = order;
        }

        public WrappingQAGroup Clone()
        {
            // The clone keeps the same GroupID as the original.
            WrappingQAGroup retVal = new WrappingQAGroup()
            {
                BackendName = this.BackendName,
                CurrentState = this.CurrentState,
                DisplayName = this.DisplayName,
                GroupID = this.GroupID,
                GroupOrder = this.GroupOrder
            };
            return retVal;
        }

        [Obsolete("This has been replaced with binary serialization", true)]
        public string GetVSAScript(string ObjectName, bool ObjectAlreadyDeclared, Translator oTranslator, TranslationTables eWrapQAGroupTable)
        {
            return string.Empty;
        }

        /// <summary>
        /// Gets a string that represents this wrapping group.
        /// </summary>
        /// <returns> string that represents this wrapping group.</returns>
        public override string ToString()
        {
            return this.DisplayName;
        }

        #endregion
    }
}

namespace WeltaRia
{
    #region QuickCode
    /// <summary>
    /// Class QuickCode.
    /// </summary>
    [Serializable]
    public class QuickCode
    {
        public QuickCode()
        {
            // Code starts null, so ToString returns null until Code is set.
            Code = null;
            ID = Guid.Empty;
            QuickCodeType = QuickCodeTypes.Normal;
            StopAtLayout = false;
            WSID = 0;
            NumberWide = 0;
            Height = 0.0f;
            Width = 0.0f;
            Visible = true;
            GroupName = "";
            BrandID = 0;
            // A TreeID of -1 marks a code not placed in a product tree. The other numeric defaults
            // are 0.
            TreeID = -1;
            TreeOrder = 0;
            ProductTreeImageRelativePath = String.Empty;
            ProductTreeDisplayName = String.Empty;
            UnitXML = String.Empty;
            Description = String.Empty;
        }

        public QuickCode Clone()
        {
            // Every property is copied, including the obsolete UnitXML. All fields are values or
            // strings.
            return new QuickCode()
            {
                BrandID = this.BrandID,
                Code = this.Code,
                Description = this.Description,
                GroupName = this.GroupName,
                Height = this.Height,
                ID = this.ID,
                NumberWide = this.NumberWide,
                ProductTreeDisplayName = this.ProductTreeDisplayName,
                ProductTreeImageRelativePath = this.ProductTreeImageRelativePath,
                QuickCodeType = this.QuickCodeType,
                StopAtLayout = this.StopAtLayout,
                TreeID = this.TreeID,
                TreeOrder = this.TreeOrder,
                UnitXML = this.UnitXML,
                Visible = this.Visible,
                Width = this.Width,
                WSID = this.WSID
            };
        }

        /// <summary>
        /// Gets or sets the name of the group.
        /// </summary>
        /// <value>The name of the group.</value>
        public string GroupName { get; set; }
        public bool Visible { get; set; }

        public float Width { get; set; }

        public float Height { get; set; }

        public override string ToString()
        {
            return this.Code;
        }

        public string Code { get; set; }
        public Guid ID { get; set; }
        public QuickCodeTypes QuickCodeType { get; set; }

        public bool StopAtLayout { get; set; }

        /// <summary>Whether a normal quick code builds its line from the line defaults (132's steps configurator reads it).</summary>
        public bool ApplyLineDefaults { get; set; }

        public int WSID { get; set; }

        public int NumberWide { get; set; }

        [Obsolete("This property is unused by standard code. Use IDataAccess.GetQuickCodeXML to load the unit XML when needed.")]
        public string UnitXML { get; set; }
        public string Description { get; set; }

        public int BrandID { get; set; }

        public int TreeID { get; set; }

        public int TreeOrder { get; set; }

        public string ProductTreeImageRelativePath { get; set; }

        public string ProductTreeDisplayName { get; set; }
    }
    #endregion

    #region QuickCodeComparer
    /// <summary>
    /// Class QuickCodeComparer.
    /// </summary>
    public class QuickCodeComparer : IComparer
    {
        /// <summary>
        /// Compares the specified obj1.
        /// </summary>
        /// <param name="obj1">The obj1.</param>
        /// <param name="obj2">The obj2.</param>
        public int Compare(Object obj1, Object obj2)
        {
            // Both arguments must be QuickCode objects, otherwise the cast throws
            // InvalidCastException.
            QuickCode QC1 = (QuickCode)obj1;
            QuickCode QC2 = (QuickCode)obj2;

            // String.Compare is culture-sensitive, and a null Code sorts before any non-null one.
            // Two nulls compare as equal.
            return String.Compare(QC1.Code, QC2.Code);
        }
    }
    #endregion
}

namespace WeltaRia
{
    /// <summary>
    /// Summary description for Range.
    /// </summary>
    public class Range : MarshalByRefObject
    {
        private float fStartX;
        private float fStartY;
        private float fEndX;
        private float fEndY;

    /// <param name="StartX">The start X.</param>
    /// <param name="StartY">The start Y.</param>
    /// <param name="EndX">The end X.</param>
    /// <param name="EndY">The end Y.</param>
	public Range(float StartX, float StartY, float EndX, float EndY)
	{
		fStartX = StartX;
		fStartY = StartY;
		fEndX = EndX;
		fEndY = EndY;
	}

	public Range()
	{
		fStartX = 0;
		fStartY = 0;
		fEndX = 0;
		fEndY = 0;
	}

	/// <summary>
	/// Initializes the lifetime service.
	/// </summary>
	public override object InitializeLifetimeService()
	{
		// Returning null gives this remoting object an infinite lease, so it is not collected
		// while a remote proxy still refers to it.
		return null;
	}

        /// <summary>
        /// Gets or sets the start X.
        /// </summary>
        /// <value>The start X.</value>
	public float StartX
	{
		get {return fStartX;}
		set {fStartX = value;}
	}

	/// <summary>
	/// Gets or sets the start Y.
	/// </summary>
	/// <value>The start Y.</value>
	public float StartY
	{
		get {return fStartY;}
		set {fStartY = value;}
	}

	/// <summary>
	/// Gets or sets the end X.
	/// </summary>
	/// <value>The end X.</value>
	public float EndX
	{
		get {return fEndX;}
		set {fEndX = value;}
	}

	/// <summary>
	/// Gets or sets the end Y.
	/// </summary>
	/// <value>The end Y.</value>
	public float EndY
	{
		get {return fEndY;}
		set {fEndY = value;}
	}
	
    }
}

namespace WeltaRia
{
    public class Result
	{
		private Guid m_gID;
		private int m_iReportID;
		private float m_fDPPositive;
		private float m_fDPNegative;
		private DimensionList alWindowDimensions;
		private DimensionList alWindowsetDimensions;
		private QuestionList alWindowQuestions;
		private QuestionList alWindowsetQuestions;

        public Result()
        {
			// Every new Result gets a fresh Guid. The ID setter can override it.
			m_gID = Guid.NewGuid();
			// All four lists start empty rather than null, so callers can add to them straight
			// away.
			alWindowDimensions = new DimensionList();
			alWindowQuestions = new QuestionList();
			alWindowsetDimensions = new DimensionList();
			alWindowsetQuestions = new QuestionList();
        }

        /// <summary>
        /// Gets or sets the ID.
        /// </summary>
        /// <value>The ID.</value>
		public Guid ID
		{
			get { return m_gID; }
			set { m_gID = value; }
		}

        /// <summary>
        /// Gets or sets the report ID.
        /// </summary>
        /// <value>The report ID.</value>
		public int ReportID
		{
			get { return m_iReportID; }
			set { m_iReportID = value; }
		}

        /// <summary>
        /// Gets or sets the DP positive.
        /// </summary>
        /// <value>The DP positive.</value>
		public float DPPositive
		{
			get { return m_fDPPositive; }
			set { m_fDPPositive = value; }
		}

        /// <summary>
        /// Gets or sets the DP negative.
        /// </summary>
        /// <value>The DP negative.</value>
		public float DPNegative
		{
			get { return m_fDPNegative; }
			set { m_fDPNegative = value; }
		}

        /// <summary>
        /// Gets or sets the window dimensions.
        /// </summary>
        /// <value>The window dimensions.</value>
		public DimensionList WindowDimensions
		{
			get { return alWindowDimensions; }
			set { alWindowDimensions = value; }
		}

        /// <summary>
        /// Gets or sets the window questions.
        /// </summary>
        /// <value>The window questions.</value>
		public QuestionList WindowQuestions
		{
			get { return alWindowQuestions; }
			set { alWindowQuestions = value; }
		}

        /// <summary>
        /// Gets or sets the windowset dimensions.
        /// </summary>
        /// <value>The windowset dimensions.</value>
		public DimensionList WindowsetDimensions
		{
			get { return alWindowsetDimensions; }
			set { alWindowsetDimensions = value; }
		}

        /// <summary>
        /// Gets or sets the windowset questions.
        /// </summary>
        /// <value>The windowset questions.</value>
		public QuestionList WindowsetQuestions
		{
			get { return alWindowsetQuestions; }
			set { alWindowsetQuestions = value; }
		}

    }
}

namespace WeltaRia
{
    /// <summary>
    /// Class ResultList.
    /// </summary>
    public class ResultList : ArrayList
    {
        /// <summary>
        /// Gets or sets the <see cref="WeltaRia.Result"/> at the specified indexin.
        /// </summary>
        public new Result this[int indexin]
        {
            get
            {
                // This hides the ArrayList indexer. An element that is not a Result throws
                // InvalidCastException on read, and code that uses the list as an ArrayList
                // bypasses the cast.
                return (Result)base[indexin];
            }
            set
            {
                base[indexin] = value;
            }
        }

    }
}

namespace WeltaRia
{
    public class Standard : MarshalByRefObject, ICloneable
    {
        private Guid id;
        private string name;
        private float width;
        private float height;
        private bool visible;
        private int hashcode;
        private Guid groupid;
        private int numberWide;
        StandardTypes type;

        /// <summary>
        /// New standards start visible and window based. The Guids start as Guid.Empty and the
        /// numbers as 0.
        /// </summary>
        public Standard() { visible = true; type = StandardTypes.WindowBased; }

        /// <summary>
        /// Gets or sets the Type of the standard.
        /// </summary>
        /// <value>The Type of the standard.</value>
        public StandardTypes standardType
        {
            get { return type; }
            set { type = value; }
        }

        /// <summary>
        /// Initializes the lifetime service.
        /// </summary>
        public override object InitializeLifetimeService()
        {
            // Returning null gives an infinite remoting lease, the same as Range.
            return null;
        }

        /// <summary>
        /// Gets or sets the number wide.
        /// </summary>
        /// <value>The number wide.</value>
        public int NumberWide
        {
            get { return numberWide; }
            set { numberWide = value; }
        }

        /// <summary>
        /// Gets or sets the ID.
        /// </summary>
        /// <value>The ID.</value>
        public Guid ID
        {
            get { return id; }
            set { id = value; }
        }

        /// <summary>
        /// Gets or sets the group ID.
        /// </summary>
        /// <value>The group ID.</value>
        public Guid GroupID
        {
            get { return groupid; }
            set { groupid = value; }
        }

        /// <summary>
        /// Gets or sets the name.
        /// </summary>
        /// <value>The name.</value>
        public string Name
        {
            get { return name; }
            set { name = value; }
        }

        /// <summary>
        /// Gets or sets the width.
        /// </summary>
        /// <value>The width.</value>
        public float Width
        {
            get { return width; }
            set { width = value; }
        }

        /// <summary>
        /// Gets or sets the height.
        /// </summary>
        /// <value>The height.</value>
        public float Height
        {
            get { return height; }
            set { height = value; }
        }

        /// <summary>
        /// Gets or sets a value indicating whether this <see cref="WeltaRia.Standard"/> is visible.
        /// </summary>
        /// <value><c>true</c> if visible; otherwise, <c>false</c>.</value>
        public bool Visible
        {
            get { return visible; }
            set { visible = value; }
        }

        /// <summary>
        /// Gets or sets the hash code.
        /// </summary>
        /// <value>The hash code.</value>
        public int HashCode
        {
            get { return hashcode; }
            set { hashcode = value; }
        }

        public override string ToString()
        {
            return Name;
        }
        #region ICloneable Members

        /// <summary>
        /// Creates a new object that is a copy of the current instance.
        /// </summary>
        /// <returns>
        /// A new object that is a copy of this instance.
        /// </returns>
        public object Clone()
        {
            // The clone copies ID and GroupID, so it matches the original under both keys. The
            // name key used by StandardList also matches.
            Standard target = new Standard()
                {
                    HashCode = this.hashcode,
                    Height = this.height,
                    ID = this.id,
                    Name = this.name,
                    Visible = this.visible,
                    width = this.width,
                    GroupID = this.groupid,
                    NumberWide = this.numberWide,
                    standardType = this.type
                };
            return target;
        }

        #endregion

        #region IScriptable Members
        /// <summary>
        /// VSA Scripting Method that will return a VSA Script to create the object
        /// </summary>
        /// <param name="ObjectName">The name of the object</param>
        /// <param name="CollectionName">The name of the collection to add the object to (if not null or empty)</param>
        /// <param name="AddToCollection">A boolean that specifys if the object should be used right away or added to a collection for later</param>
        /// <param name="oTranslator">A Translator object</param>
        /// <returns>The VSA script that will create the object or collection</returns>
        [Obsolete("This has been replaced with binary serialization", true)]
        public string GetVSAScript(string ObjectName, bool ObjectAlreadyDeclared, string CollectionName, bool AddToCollection, ref int Counter, Translator oTranslator)
        {
            return string.Empty;
        }
        #endregion
    }
}

namespace WeltaRia
{
    /// <summary>
    /// Class StandardComparer.
    /// </summary>
    public class StandardComparer : IComparer
    {
        /// <summary>
        /// Compares the specified obj1.
        /// </summary>
        /// <param name="obj1">The obj1.</param>
        /// <param name="obj2">The obj2.</param>
        public int Compare(Object obj1, Object obj2)
        {
            Standard stand1 = (Standard)obj1;
            Standard stand2 = (Standard)obj2;

            // Orders by Name with culture-sensitive comparison, and null names sort first. Both
            // arguments must be Standard objects.
            return string.Compare(stand1.Name, stand2.Name);
        }
    }
}

namespace WeltaRia
{
    /// <summary>
    /// Class StandardList.
    /// </summary>
    public class StandardList : ParadigmPlusArrayList, ICloneable
    {
        public StandardList() : base() { }

        /// <summary>
        /// Initializes a new instance of the <see cref="StandardList"/> class.
        /// </summary>
        /// <param name="capacity">The capacity.</param>
        public StandardList(int capacity) : base(capacity) { }

        /// <summary>
        /// Initializes a new instance of the <see cref="StandardList"/> class.
        /// </summary>
        /// <param name="collection">The collection.</param>
        public StandardList(ICollection collection) : base(collection) { }

        /// <summary>
        /// Gets or sets the <see cref="WeltaRia.Standard"/> at the specified indexin.
        /// </summary>
        public Standard this[int indexin]
        {
            get
            {
                // An element that is not a Standard throws InvalidCastException on read.
                return (Standard)base[indexin];
            }
            set
            {
                base[indexin] = value;
            }
        }

        #region IScriptable Members

        /// <summary>
        /// VSA Scripting Method that will return a VSA Script to create a collection of Standard objects
        /// </summary>
        /// <param name="ObjectName"></param>
        /// <param name="CollectionName"></param>
        /// <param name="AddToCollection"></param>
        /// <param name="Counter"></param>
        /// <param name="oTranslator"></param>
        [Obsolete("This has been replaced with binary serialization", true)]
        public string GetVSAScript(string ObjectName, string CollectionName, bool AddToCollection, ref int Counter, Translator oTranslator)
        {
            return string.Empty;
        }
        #endregion

        /// <summary>
        /// Numbers the wide count.
        /// </summary>
        /// <param name="NumberWide">The number wide.</param>
        public int NumberWideCount(int NumberWide)
        {
            int iCount = 0;
            foreach (Standard std in this)
            {
                // Counts exact matches. An empty list returns 0.
                if (std.NumberWide == NumberWide)
                {
                    iCount++;
                }
            }
            return iCount;
        }

        /// <summary>
        /// Visibles the count.
        /// </summary>
        public int VisibleCount
        {
            get
            {
                int iCount = 0;
                foreach (Standard std in this)
                {
                    // Counts only standards whose Visible is true. An empty list returns 0.
                    if (std.Visible)
                    {
                        iCount++;
                    }
                }
                return iCount;
            }
        }

        /// <summary>
        /// Hash codes the count.
        /// </summary>
        /// <param name="HashCode">The hash code.</param>
        public int HashCodeCount(int HashCode)
        {
            int iCount = 0;
            foreach (Standard std in this)
            {
                // Counts standards whose stored HashCode property equals the argument. This is not
                // the object's GetHashCode.
                if (std.HashCode == HashCode)
                {
                    iCount++;
                }
            }
            return iCount;
        }

        /// <summary>
        /// Gets or sets the <see cref="WeltaRia.Standard"/> with the specified name.
        /// </summary>
        public Standard this[string name]
        {
            get
            {
                // Lookup by name goes through GetKey below, so entries are keyed by Standard.Name.
                return (Standard)GetValueForKey(name);
            }
            set
            {
                SetValueForKey(name, value);
            }

        }

        /// <summary>
        /// Gets the key.
        /// </summary>
        /// <param name="target">The target.</param>
        protected override string GetKey(object target)
        {
            // The key is the standard's Name. Changing a name after it is added may affect
            // lookups, depending on how ParadigmPlusArrayList stores keys.
            return ((Standard)target).Name;
        }

        /// <summary>
        /// Shows all answers.
        /// </summary>
        public void ShowAllAnswers()
        {
            // This sets the visibility of every Standard in the list to true.
            foreach (Standard S in this)
            {
                S.Visible = true;
            }
        }

        /// <summary>
        /// Hides all answers.
        /// </summary>
        public void HideAllAnswers()
        {
            // This sets the visibility of every Standard in the list to false.
            foreach (Standard S in this)
            {
                S.Visible = false;
            }
        }

        #region ICloneable Members

        /// <summary>
        /// Creates a new object that is a copy of the current instance.
        /// </summary>
        /// <returns>
        /// A new object that is a copy of this instance.
        /// </returns>
        public override object Clone()
        {
            // Each Standard is cloned, so the new list shares no elements with this one.
            StandardList stndList = new StandardList();
            foreach (Standard std in this)
            {
                Standard newStd = (Standard)std.Clone();
                stndList.Add(newStd);
            }
            return stndList;
        }

        #endregion

        /// <summary>
        /// Gets the group I ds.
        /// </summary>
        public List<Guid> GetGroupIDs()
        {
            // The capacity is set to Count because the number of distinct group IDs can never
            // exceed the number of standards.
            List<Guid> groupIDList = new List<Guid>(this.Count);
            foreach(Standard std in this)
            {
                // Keeps only the first occurrence of each group ID, in list order. Contains is a
                // linear scan, so this costs O(n²). For example, groups A, B, A give [A, B]. An
                // empty list gives an empty result.
                if(!groupIDList.Contains(std.GroupID))
                    groupIDList.Add(std.GroupID);
            }
            return groupIDList;
        }
    }
}

namespace WeltaRia
{
    /// <summary>
    /// Class StandardGroup.
    /// </summary>
    public class StandardGroup : MarshalByRefObject
    {
        /// <param name="gID">The g ID.</param>
        /// <param name="sName">Name of the s.</param>
        public StandardGroup(Guid gID, string sName)
        {
            id = gID;
            name = sName;
        }

        public StandardGroup()
        {
        }

        private Guid id;
        private string name;

        /// <summary>
        /// Initializes the lifetime service.
        /// </summary>
        public override object InitializeLifetimeService()
        {
            // Returning null gives an infinite remoting lease.
            return null;
        }

        /// <summary>
        /// Gets or sets the ID.
        /// </summary>
        /// <value>The ID.</value>
        public Guid ID
        {
            get { return id; }
            set { id = value; }
        }

        /// <summary>
        /// Gets or sets the name.
        /// </summary>
        /// <value>The name.</value>
        public string Name
        {
            get { return name; }
            set { name = value; }
        }

        public override string ToString()
        {
            return name;
        }


    }
}

namespace WeltaRia
{
    /// <summary>
    /// Class StandardGroupQuestions.
    /// </summary>
    public class StandardGroupQuestions : MarshalByRefObject
    {
        private Guid gGroupID;
        private ZALDETIAArrayList alQuestions;
        private ZALDETIAArrayList alDimensions;
        private ZALDETIAArrayList alWrapQuestions;
        private ZALDETIAArrayList alGrilleAppQuestions;
        private ZALDETIAArrayList alGrillePatternQuestions;

		public StandardGroupQuestions()
		{
            // All five lists start empty rather than null.
            alQuestions = new ZALDETIAArrayList();
			alDimensions = new ZALDETIAArrayList();
            alGrilleAppQuestions = new ZALDETIAArrayList();
            alGrillePatternQuestions = new ZALDETIAArrayList();
            alWrapQuestions = new ZALDETIAArrayList();
		}

        /// <summary>
        /// Gets or sets the group ID.
        /// </summary>
        /// <value>The group ID.</value>
        public Guid GroupID
        {
            get { return gGroupID; }
            set { gGroupID = value; }
        }

        /// <summary>
        /// Gets or sets the questions.
        /// </summary>
        /// <value>The questions.</value>
        public ZALDETIAArrayList Questions
        {
            get { return alQuestions; }
            set { alQuestions = value; }
        }
        /// <summary>
        /// Gets or sets the dimensions.
        /// </summary>
        /// <value>The dimensions.</value>
        public ZALDETIAArrayList Dimensions
        {
            get { return alDimensions; }
            set { alDimensions = value; }
        }

        /// <summary>
        /// Gets or sets the grille app questions.
        /// </summary>
        /// <value>The grille app questions.</value>
        public ZALDETIAArrayList GrilleAppQuestions
        {
            get { return alGrilleAppQuestions; }
            set { alGrilleAppQuestions = value; }
        }

        /// <summary>
        /// Gets or sets the grille pattern questions.
        /// </summary>
        /// <value>The grille pattern questions.</value>
        public ZALDETIAArrayList GrillePatternQuestions
        {
            get { return alGrillePatternQuestions; }
            set { alGrillePatternQuestions = value; }
        }
        /// <summary>
        /// Gets or sets the wrap questions.
        /// </summary>
        /// <value>The wrap questions.</value>
        public ZALDETIAArrayList WrapQuestions
        {
            get { return alWrapQuestions; }
            set { alWrapQuestions = value; }
        }
    }
}

namespace WeltaRia
{
    /// <summary>
    /// Used to determine what questions should be asked based
    /// on the current selection of other GrilleQuestions
    /// </summary>
    public class StandardGrilleQuestion
    {
        private int iID;
        private ZALDETIAArrayList alQuestions;

        public StandardGrilleQuestion()
        {
            // The question list starts empty rather than null.
            alQuestions = new ZALDETIAArrayList();
        }

        /// <summary>
        /// Gets or sets the ID of the GrilleQuesiton
        /// </summary>
        public int ID
        {
            get { return iID; }
            set { iID = value; }
        }

        /// <summary>
        /// The list of questions associated with the current grille question
        /// </summary>
        public ZALDETIAArrayList Questions
        {
            get { return alQuestions; }
            set { alQuestions = value; }
        }

    }
}
