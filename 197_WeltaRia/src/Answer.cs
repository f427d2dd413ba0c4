using System;
using System.Collections;
using System.Globalization;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.ProductGroups;

namespace WeltaRia
{
	public class DisplayAnswer : Answer
	{
		public DisplayAnswer()
		{
		}
		public override string ToString()
		{
			return this.DisplayName;
		}
	}

	/// <summary>
	/// An answer to a configurator question. Visibility combines the stored flag with FilterType,
	/// and default matching accepts either the typed value or BackendName.
	/// </summary>
	public class Answer: System.ICloneable, ZALDETIA.CommonLibrary.ProductGroups.ProductGroupInterface, IInfoLinkEntity
	{
		// member vars
		private bool visible;
		private bool m_DefaultVisible;
		private string displayName;
		private	string stringValue;
		private float floatValue;
		private Guid gid;
		private int leadtime;
		private string backendname;
		private string sHelpImage;
		private string sHelpDescription;
		private string sCustomReportValue;
		private int iOrder;
		private ArrayList alIDs;
        private FilteringTypes m_eFilteringType;
        private clsProductGroup m_oActiveProductGroup;

	    public Answer() : this(null,true,null,-1f,Guid.NewGuid())
		{
		}
		public Answer(string displayname): this(displayname,true,null,-1f,Guid.NewGuid()) 
		{
		}
        
		public Answer(string displayname, bool vis) : this(displayname,vis,null,-1f,Guid.NewGuid())
		{
		}
		public Answer(string displayname, bool vis, string stringvalue, string backendname) : this(displayname,vis,stringvalue)
		{
			this.backendname = backendname;
		}
		public Answer(string displayname, bool vis, string stringvalue) : this(displayname,vis,stringvalue,-1f,Guid.NewGuid())
		{
		}
		
		public Answer(string displayname, bool vis, float floatvalue) : this(displayname,vis,null,floatvalue,Guid.NewGuid())
		{
		}
		
		/// <summary>
		/// StringValue always ends up as "" because the stringvalue argument is overwritten below.
		/// BackendName takes the raw displayname, so it stays null when displayname is null even
		/// though DisplayName becomes "Unassigned".
		/// </summary>
		private Answer(string displayname, bool vis, string stringvalue, float floatvalue, Guid AnswerID)
		{
			// displayname
			if (displayname == null)
			{
				displayName = "Unassigned";
			}
			else 
			{
				displayName = displayname;
			}
               			 
			visible = vis;
			m_DefaultVisible = visible;
			stringValue = stringvalue;
			floatValue = floatvalue;
			gid = AnswerID;
			backendname = displayname;
			sHelpDescription = "";
			sHelpImage = "";
			sCustomReportValue = "";
			stringValue = "";
			//Just to ensure that we are always initialized.
			m_eFilteringType = FilteringTypes.NotFiltered;
            HoverText = string.Empty;
		}
        /// <summary>
        /// Keeps the same ID as the source, so the clone stands for the same answer rather than a
        /// new one.
        /// </summary>
        public virtual object Clone()
        {
            Answer ans= new Answer(null, true, null, -1f, this.gid);
            FillClone(ans);
            return ans;
        }
        /// <summary>
        /// Copies fields directly, not through setters. This keeps the DisplayName setter from
        /// overwriting an empty backendname and stops Visible from being recomputed.
        /// ActiveProductGroup and IDs are handled differently: the product group reference is
        /// shared, and IDs is not copied at all.
        /// </summary>
        protected void FillClone(Answer Clone)
        {
			Clone.backendname = this.backendname;
			Clone.displayName = this.displayName;
			Clone.floatValue = this.floatValue;
			Clone.sHelpDescription = this.sHelpDescription;
			Clone.sHelpImage = this.sHelpImage;
			Clone.gid = this.gid;
			Clone.leadtime = this.leadtime;
			Clone.stringValue = this.stringValue;
			Clone.visible = this.visible;
			Clone.m_DefaultVisible = this.m_DefaultVisible;
			Clone.sCustomReportValue = this.sCustomReportValue;
			Clone.iOrder = iOrder;
			Clone.m_eFilteringType = m_eFilteringType;
			Clone.m_oActiveProductGroup = m_oActiveProductGroup;
            Clone.InfoLinkURL = this.InfoLinkURL;
            Clone.InfoLinkIconURL = this.InfoLinkIconURL;
            Clone.InfoLinkToolTipMessage = this.InfoLinkToolTipMessage;
            Clone.HoverText = this.HoverText;
        }

		public DisplayAnswer CloneForDisplay()
		{
			DisplayAnswer ans = new DisplayAnswer();
            this.FillClone(ans);
			return ans;
		}
		
		public string BackendName
		{
			get{return backendname;}
			set{backendname = value;}
		}
        public override string ToString()
        {
            return this.backendname;
        }
        /// <summary>
        /// Throws when BackendName is null. Changing BackendName after insertion into a hashed
        /// collection makes the entry unreachable.
        /// </summary>
        public override int GetHashCode()
        {
            return this.BackendName.GetHashCode(); 
        }

		/// <summary>
		/// Created lazily, so the getter never returns null unless null was assigned through the
		/// setter.
		/// </summary>
		public ArrayList IDs
		{	
			get
			{
				if (alIDs == null) 
				{
					alIDs = new ArrayList();
				}
				return alIDs;
			}
			set 
			{
				alIDs = value;
			}
		}
        [Obsolete("This has been replaced with binary serialization",true)]
	    public string GetVSAScript(string ObjectName, bool ObjectAlreadyDeclared, string CollectionName, bool AddToCollection, Translator oTranslator, TranslationTables eAnswersTable)
        {
            return String.Empty;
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
		
		public bool Visible 
		{
			// AvailabilityProductGroup forces the answer visible whatever the stored flag. Any
			// filter other than NotFiltered hides it. For example, visible=true with a different filter
			// type reads false. The setter stores only the raw flag.
			get
			{
				// evolution 6155
				// filtering based on product groups now determines the outcome of the availability filter
				// depending upon the filtering types
				if (this.m_eFilteringType == FilteringTypes.AvailabilityProductGroup)
				{
					return true;
				}
				else
				{
					return (visible && (m_eFilteringType == FilteringTypes.NotFiltered));
				}
			}
			set	{visible = value;}
		}
		public bool DefaultVisible
		{
			get{return m_DefaultVisible;}
			set{m_DefaultVisible = value;}
		}

		public int LeadTime
		{
			get{return leadtime;}
			set{leadtime = value;}
		}

		public int Order
		{
			get{return iOrder;}
			set{iOrder = value;}
		}

		public string CustomReportValue
		{
			get{return sCustomReportValue;}
			set{sCustomReportValue = value;}
		}

		public String DisplayName 
		{
			get{return displayName;}
			// Keeps backendname in step with the first display name when it is empty. Once set,
			// later renames leave it unchanged.
			set
			{
				if (backendname==null || backendname.Length==0)
					backendname=value;
				displayName = value;
			}
		}
		public String StringValue 
		{
			get{return stringValue;}
			set{stringValue = value;}
		}

		public Guid ID
		{
			get{return gid;}
			set{gid = value;}
		}

		public float FloatValue 
		{
			get{return floatValue;}
			set{floatValue = value;}
		}

		public string HelpDescription
		{
			get{return sHelpDescription;}
			set{sHelpDescription = value;}
		}

		public string HelpImage
		{
			get{return sHelpImage;}
			set{sHelpImage = value;}
		}
		public bool HasHelp
		{
			get
			{
				return ((sHelpImage!=null) && (sHelpImage.Length>0));
			}
		}

		public FilteringTypes FilterType
		{
			get{return m_eFilteringType;}
			set{m_eFilteringType = value;}
		}
        public string HoverText
        {
            get;            
            set;
        }

        /// <summary>
        /// A null or empty DefaultAnswer never matches. Question types other than MultiChoiceText
        /// and MultiChoiceNumeric always return false.
        /// </summary>
        public bool IsDefaultAnswer(string DefaultAnswer, QuestionTypes QuestionType)
        {
            bool bIsDefault = false;
            if (!string.IsNullOrEmpty(DefaultAnswer))
            {
                if (QuestionType == QuestionTypes.MultiChoiceText)
                {
                    bIsDefault = StringValue == DefaultAnswer;
                    //This is a slight difference from the old code.
                    //There are a number of old databases which have this subtle bug where the backendname
                    //is being used instead of the StringValue. There are a couple of scripts that were developed that
                    //just changed the default answers to match the answer names. So, to gracefully step around this
                    //mistake, we are going to allow this qualifier to be either the StringValue or the Answer BackendName.
                    if (!bIsDefault)
                    {
                        bIsDefault = BackendName == DefaultAnswer;
                    }
                }
                else if (QuestionType == QuestionTypes.MultiChoiceNumeric)
                {
                    float fDefault;
                    //boolean and is shortcircuited
                    if (float.TryParse(DefaultAnswer, System.Globalization.NumberStyles.Float, CultureInfo.InvariantCulture, out fDefault))
                    {
                        // Parsed with the invariant culture, so "2.5" matches FloatValue 2.5
                        // within five decimals. Text that fails to parse falls through to the
                        // BackendName check below.
                        bIsDefault = ZALDETIA.CommonLibrary.GeneralMath.EqualWithinFiveDecimals(FloatValue, fDefault);
                    }
                    //This is a slight difference from the old code.
                    //There are a number of old databases which have this subtle bug where the backendname
                    //is being used instead of the StringValue. There are a couple of scripts that were developed that
                    //just changed the default answers to match the answer names. So, to gracefully step around this
                    //mistake, we are going to allow this qualifier to be either the StringValue or the Answer BackendName.
                    if (!bIsDefault)
                    {
                        bIsDefault = BackendName == DefaultAnswer;
                    }
                }
            }
            return bIsDefault;
        }

        /// <summary>
        /// Returns true if the name or stringvalue of answer is to 'Unanswered'. [There is a stability bug
        /// that was generating answers named 'Unanswered' in he past and we need to weed them out]
        /// </summary>
        public bool IsBlankAnswer()
        {
            // Matching on StringValue is exact and case-sensitive, while matching on BackendName
            // ignores case.
            return (string.IsNullOrWhiteSpace(this.DisplayName)
                    || this.StringValue == "Unanswered" 
                    || "Unanswered".Equals(this.BackendName, StringComparison.OrdinalIgnoreCase));

        }

        public string InfoLinkURL { get; set; }
        public string InfoLinkIconURL { get; set; }
        public string InfoLinkToolTipMessage { get; set; }

        public bool InfoLinkDefined()
        {
            if (!String.IsNullOrEmpty(InfoLinkURL))
            {
                return true;
            }
            return false;
        }

        public bool InfoLinkIconDefined()
        {
            if (!String.IsNullOrEmpty(InfoLinkIconURL))
            {
                return true;
            }
            return false;
        }

        public bool InfoLinkToolTipMessageDefined()
        {
            if (!String.IsNullOrEmpty(InfoLinkToolTipMessage))
            {
                return true;
            }
            return false;
        }
	}
	
	/// <summary>
	/// Mirrors Answer but also keeps an integer IntID, and its clones receive a fresh Guid rather
	/// than the source's.
	/// </summary>
	public class ExtensibleMullAnswer: System.ICloneable, ZALDETIA.CommonLibrary.ProductGroups.ProductGroupInterface, IInfoLinkEntity
	{
		// member vars
		private bool visible;
		private bool m_DefaultVisible;
		private string displayName;
		private	string stringValue;
		private float floatValue;
		private int id;
		private Guid gid;
		private int leadtime;
		private string backendname;
		private string sHelpImage;
		private string sHelpDescription;
		private string sCustomReportValue;
		private int iOrder;
        private ArrayList alIDs;
        private FilteringTypes m_eFilteringType;
        private clsProductGroup m_oActiveProductGroup;

	    public ExtensibleMullAnswer() : this(null,true,null,-1f)
		{
			id=-1;
			gid = Guid.NewGuid();
		}
		public ExtensibleMullAnswer(string displayname): this(displayname,true,null,-1f) 
		{
			id=-1;
			gid = Guid.NewGuid();
		}
        
		public ExtensibleMullAnswer(string displayname, bool vis) : this(displayname,vis,null,-1f)
		{
			id=-1;
			gid = Guid.NewGuid();
		}
		public string BackendName
		{
			get{return backendname;}
			set{backendname = value;}
		}
        public override string ToString()
        {
            return this.backendname;
        }
        public override int GetHashCode()
        {
            return this.BackendName.GetHashCode(); 
        }
		public ExtensibleMullAnswer(string displayname, bool vis, string stringvalue, string backendname) : this(displayname,vis,stringvalue)
		{
			this.backendname = backendname;
		}
		public ExtensibleMullAnswer(string displayname, bool vis, string stringvalue) : this(displayname,vis,stringvalue,-1f)
		{
		}
		
		public ExtensibleMullAnswer(string displayname, bool vis, float floatvalue) : this(displayname,vis,null,floatvalue)
		{
		}
		
		/// <summary>
		/// As in Answer, StringValue is always reset to "" and BackendName stays null when
		/// displayname is null. This constructor also gives id -1 and a new Guid.
		/// </summary>
		private ExtensibleMullAnswer(string displayname, bool vis, string stringvalue, float floatvalue)
		{
			// displayname
			if (displayname == null)
			{
				displayName = "Unassigned";
			}
			else 
			{
				displayName = displayname;
			}
               			 
			visible = vis;
			m_DefaultVisible = visible;
			stringValue = stringvalue;
			floatValue = floatvalue;
			id =-1;
			gid = Guid.NewGuid();
			backendname = displayname;
			sHelpDescription = "";
			sHelpImage = "";
			sCustomReportValue = "";
			stringValue = "";
			m_eFilteringType = FilteringTypes.NotFiltered;
		}
		
		/// <summary>
		/// Goes through setters, so DisplayName's backendname rule applies. BackendName is assigned
		/// first, so that rule cannot replace it. IDs and HoverText are not copied, and the clone
		/// gets a new Guid.
		/// </summary>
		public virtual object Clone()
		{
			ExtensibleMullAnswer ans = new ExtensibleMullAnswer();
			ans.BackendName = this.backendname;
			ans.DisplayName = this.displayName;
			ans.FloatValue = this.floatValue;
			ans.HelpDescription = this.HelpDescription;
			ans.HelpImage = this.HelpImage;
			ans.id = this.id;
			ans.gid = Guid.NewGuid();
			ans.LeadTime = this.leadtime;
			ans.StringValue = this.stringValue;
			ans.Visible = this.visible;
			ans.DefaultVisible = this.m_DefaultVisible;
			ans.CustomReportValue = this.sCustomReportValue;
			ans.Order = this.iOrder;
			ans.FilterType = this.FilterType;
			ans.ActiveProductGroup = ActiveProductGroup;
			ans.InfoLinkURL = this.InfoLinkURL;
			ans.InfoLinkIconURL = this.InfoLinkIconURL;
			ans.InfoLinkToolTipMessage = this.InfoLinkToolTipMessage;

			return ans;
		}
		/// <summary>
		/// ExtensibleMullAnswer's Guid becomes DisplayAnswer.ID, and IntID is dropped. The InfoLink
		/// fields are not carried over.
		/// </summary>
		public DisplayAnswer CloneForDisplay()
		{
			DisplayAnswer ans = new DisplayAnswer();
			ans.BackendName = this.backendname;
			ans.DisplayName = this.displayName;
			ans.FloatValue = this.floatValue;
			ans.HelpDescription = this.HelpDescription;
			ans.HelpImage = this.HelpImage;
			ans.ID = this.gid;
			ans.LeadTime = this.leadtime;
			ans.StringValue = this.stringValue;
			ans.Visible = this.visible;
			ans.DefaultVisible = this.m_DefaultVisible;
			ans.CustomReportValue = this.sCustomReportValue;
			ans.Order = this.iOrder;
			ans.FilterType = this.FilterType;
			ans.ActiveProductGroup = ActiveProductGroup;
			return ans;
		}

        public ArrayList IDs
        {
            get
            {
                if (alIDs == null)
                {
                    alIDs = new ArrayList();
                }
                return alIDs;
            }
            set
            {
                alIDs = value;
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
		/// Same rule as Answer.Visible: AvailabilityProductGroup forces the answer visible, and any
		/// filter other than NotFiltered hides it.
		/// </summary>
		public bool Visible 
		{
			get
			{
				// evolution 6155
				// filtering based on product groups now determines the outcome of the availability filter
				if (this.m_eFilteringType == FilteringTypes.AvailabilityProductGroup)
				{
					return true;
				}
				else
				{
					return (visible && (m_eFilteringType == FilteringTypes.NotFiltered));
				}
			}
			set	{visible = value;}
		}
		public bool DefaultVisible
		{
			get{return m_DefaultVisible;}
			set{m_DefaultVisible = value;}
		}

		public int LeadTime
		{
			get{return leadtime;}
			set{leadtime = value;}
		}

		public int Order
		{
			get{return iOrder;}
			set{iOrder = value;}
		}

		public string CustomReportValue
		{
			get{return sCustomReportValue;}
			set{sCustomReportValue = value;}
		}

		public String DisplayName 
		{
			get{return displayName;}
			set
			{
				if (backendname==null || backendname.Length==0)
					backendname=value;
				displayName = value;
			}
		}
		public String StringValue 
		{
			get{return stringValue;}
			set{stringValue = value;}
		}

		public Guid ID
		{
			get{return gid;}
			set{gid = value;}
		}
		public int IntID
		{
			get{return id;}
			set{id=value;}
		}
		public float FloatValue 
		{
			get{return floatValue;}
			set{floatValue = value;}
		}

		public string HelpDescription
		{
			get{return sHelpDescription;}
			set{sHelpDescription = value;}
		}

		public string HelpImage
		{
			get{return sHelpImage;}
			set{sHelpImage = value;}
		}
		public bool HasHelp
		{
			get
			{
				return ((sHelpImage!=null) && (sHelpImage.Length>0));
			}
		}

		public FilteringTypes FilterType
		{
			get{return m_eFilteringType;}
			set{m_eFilteringType = value;}
		}

        /// <summary>
        /// Returns true if the name or stringvalue of answer is to 'Unanswered'. [There is a stability bug
        /// that was generating answers named 'Unanswered' in he past and we need to weed them out]
        /// </summary>
        public bool IsBlankAnswer()
        {
            return (string.IsNullOrWhiteSpace(this.DisplayName)
                    || this.StringValue == "Unanswered"
                    || "Unanswered".Equals(this.BackendName, StringComparison.OrdinalIgnoreCase));

        }

        public string InfoLinkURL { get; set; }
        public string InfoLinkIconURL { get; set; }
        public string InfoLinkToolTipMessage { get; set; }

        public bool InfoLinkDefined()
        {
            if (!String.IsNullOrEmpty(InfoLinkURL))
            {
                return true;
            }
            return false;
        }

        public bool InfoLinkIconDefined()
        {
            if (!String.IsNullOrEmpty(InfoLinkIconURL))
            {
                return true;
            }
            return false;
        }

        public bool InfoLinkToolTipMessageDefined()
        {
            if (!String.IsNullOrEmpty(InfoLinkToolTipMessage))
            {
                return true;
            }
            return false;
        }
	}
}
