using System;
using System.Data;
using System.Data.SqlClient;

using WeltaRia;

namespace WeltaRiaEditor.PKScriptGenerator
{
	public class SimpleRuleQuestion
	{
	    #region Class Members
		
		private Guid m_gDimensionID = Guid.Empty;
		private string m_sDimensionName = "";
		
		private SimpleRuleQuestionTypes m_eType;
		private Guid m_gGroupID;
		private Guid m_gQuestionID;
		private string m_sGroupName;
		private string m_sQuestionName;
		private string m_sAnswerName;
		private string m_sAnswerValue;
		private QuestionTypes m_eQuestionType;
		private int m_iID;
		private int m_iGrilleAppID;
		private int m_iGrillePatternID;
        private QuestionConditionTypes oQuestionConditionType;
	    private bool bQuestionGroupOnly;
		private bool bSourceMissing;
		
		//info if there was an error caused by other data not being found
		private bool bErrorOnLookup;
		private string sLookupErrorMessage = "";
		
		//error handling event
		public event EventHandler<LookupErrorOccuredEventArgs> LookupErrorOccured;
		
	    #endregion Class Members
	    
	    #region Constructors/Destructors
        /// <summary>
        /// Dimension fields, grille ids, QuestionType and the flags keep their field defaults.
        /// CheckVisibility is assigned here even though it is already false by default.
        /// </summary>
        public SimpleRuleQuestion()
        {
            this.Type = SimpleRuleQuestionTypes.NotSet;
            this.GroupID = Guid.Empty;
            this.GroupName = String.Empty;
            this.QuestionID = Guid.Empty;
            this.QuestionName = String.Empty;
            this.AnswerName = String.Empty;
            this.AnswerValue = String.Empty;
            this.ID = 0;
            this.CheckVisibility = false;
        }

        /// <summary>
        /// Assigns object data from a data reader
        /// </summary>
        /// <param name="r"></param>
        public SimpleRuleQuestion(SqlDataReader r)
            : this()
        {
            // The reader must expose every column this constructor touches. A name absent from the
            // result set throws, even on branches that only test for null.
            this.ID = (int)r["ID"];

            object oValue = r["VisibilityCondition"];
            // The null test is an extra guard. Only DBNull is expected from a reader.
            if (oValue != null && oValue != System.DBNull.Value)
            {
                this.CheckVisibility = (bool)oValue;
            }

            // Precedence is fixed: grille app, then grille pattern, then dimension, grille app
            // question, window question group and wrapping question group. The first non-null link
            // decides Type, and later links are never read.
            oValue = r["GrilleAppID"];
            if (oValue != System.DBNull.Value)
            {
                this.Type = SimpleRuleQuestionTypes.GrilleApp;
                // For grille apps and patterns the id is stored as text in AnswerValue, and
                // SameCondition compares conditions of these types by that value alone.
                // GrilleAppID and GrillePatternID are not filled on this path.
                this.AnswerValue = oValue.ToString();
                
                //if this project uses grille apps, but does not have the item assigned to the system, this will set an 
                //auto-pass rule for this item until the source item is deployed to this project.
                //id of 0 is not a valid grille app id so it should exist regardless!
                //this will break page save specs, so they won't be able to save a page if there's missing data
                if ((int)oValue > 0)
                {
                    // SourceGAI is null when the grille app is not assigned to this project. The
                    // rule is then flagged so it is left out of exported pages.
                    oValue = r["SourceGAI"];
                    if (oValue == System.DBNull.Value)
                    {
                        //item is missing from system, so it won't export out to pages
                        this.SourceMissing = true;
                    }
                }
            }
            else
            {
                oValue = r["GrillePatternID"];
                if (oValue != System.DBNull.Value)
                {
                    this.Type = SimpleRuleQuestionTypes.GrillePattern;
                    this.AnswerValue = oValue.ToString();

                    //if this project uses grille patterns, but does not have the item assigned to the system, this will set an 
                    //auto-pass rule for this item until the source item is deployed to this project.
                    //id of 0 is not a valid grille app id so it should exist regardless!
                    //this will break page save specs, so they won't be able to save a page if there's missing data
                    if ((int)oValue > 0)
                    {
                        // Same check as for grille apps, against the pattern's source column.
                        oValue = r["SourceGPI"];
                        if (oValue == System.DBNull.Value)
                        {
                            //item is missing from system, so it won't export out to pages
                            this.SourceMissing = true;
                        }
                    }

                }
                else
                {
                    // Answer name and value are read only for question and dimension conditions.
                    // Grille app and pattern conditions keep the empty defaults from the
                    // parameterless constructor.
                    oValue = r["AnswerValue"];
                    if (oValue != System.DBNull.Value)
                    {
                        this.AnswerValue = ((string)oValue);
                    }

                    oValue = r["AnswerBackendName"];
                    if (oValue != System.DBNull.Value)
                    {
                        this.AnswerName = ((string)oValue);
                    }

                    //need to identify which question cond type for this answer came from
                    //because the second method of determining question cond type is ambiguous now
                    if (!System.Convert.IsDBNull(r["QConditionType"]))
                    {
                        // A missing condition type falls back to MultiChoiceAnswer. This ensures
                        // conditions read without the column still compare equal in SameCondition.
                        this.QuestionConditionType = (QuestionConditionTypes)r.GetInt32(r.GetOrdinal("QConditionType"));
                    }
                    else
                    {
                        this.QuestionConditionType = QuestionConditionTypes.MultiChoiceAnswer;
                    }

                    //figure out what type of question this is
                    //link using dimension data
                    oValue = r["DID"];
                    // A null DID with a non-null OriginalDID means the rule still names a
                    // dimension that no longer exists. Type and ID are kept so the rule stays
                    // identifiable, and a lookup error is raised.
                    if (oValue != System.DBNull.Value)
                    {
                        this.Type = SimpleRuleQuestionTypes.WindowDimension;

                        this.DimensionID = (Guid)oValue;

                        // Names prefer the back-end name and fall back to the display name. They
                        // stay at their default when both are null.
                        oValue = r["DBack"];
                        if (oValue == System.DBNull.Value)
                        {
                            oValue = r["DDisp"];
                        }
                        if (oValue != System.DBNull.Value)
                        {
                            this.DimensionName = ((string)oValue);
                        }

                        oValue = r["DType"];
                        if (oValue != System.DBNull.Value)
                        {
                            //find out what type of question this is
                            this.QuestionType = (QuestionTypes)((int)oValue);
                        }
                    }
                    else
                    {
                        oValue = r["OriginalDID"];

                        if (oValue != System.DBNull.Value)
                        {
                            this.Type = SimpleRuleQuestionTypes.WindowDimension;

                            this.DimensionID = (Guid)oValue;

                            // Raising the error sets ErrorOnLookup and appends to
                            // LookupErrorMessage, but construction continues. Callers must check
                            // the flag afterwards.
                            this.OnLookupErrorOccured("A dimension is missing from the system.  Dimension ID = " + oValue.ToString() + ".");
                        }
                        else
                        {
                            //link using grille app question
                            oValue = r["GAQID"];
                            if (oValue != System.DBNull.Value)
                            {
                                this.Type = SimpleRuleQuestionTypes.GrilleAppQuestion;

                                this.QuestionID = (Guid)oValue;

                                oValue = r["GAQBack"];
                                if (oValue == System.DBNull.Value)
                                {
                                    oValue = r["GAQDisp"];
                                }
                                if (oValue != System.DBNull.Value)
                                {
                                    this.QuestionName = ((string)oValue);
                                }

                                oValue = r["GAQType"];
                                if (oValue != System.DBNull.Value)
                                {
                                    //find out what type of question this is
                                    this.QuestionType = (QuestionTypes)((int)oValue);
                                }
                            }
                            else
                            {
                                oValue = r["OriginalGAQID"];

                                if (oValue != System.DBNull.Value)
                                {
                                    this.Type = SimpleRuleQuestionTypes.GrilleAppQuestion;

                                    this.QuestionID = (Guid)oValue;

                                    this.OnLookupErrorOccured("A grille app question is missing from the system.  Question ID = " + oValue.ToString() + ".");
                                }
                                else
                                {
                                    //link using regular window question group
                                    oValue = r["QGID"];
                                    // A window question group link may have no question. The group
                                    // is still used, and the question is filled only when QID or
                                    // OriginalQID is present.
                                    if (oValue != System.DBNull.Value)
                                    {
                                        this.Type = SimpleRuleQuestionTypes.WindowQuestion;

                                        this.GroupID = (Guid)oValue;

                                        oValue = r["QGBack"];
                                        if (oValue == System.DBNull.Value)
                                        {
                                            oValue = r["QGDisp"];
                                        }
                                        if (oValue != System.DBNull.Value)
                                        {
                                            this.GroupName = ((string)oValue);
                                        }

                                        //check if the question exists
                                        oValue = r["QID"];
                                        if (oValue != System.DBNull.Value)
                                        {
                                            this.QuestionID = (Guid)oValue;

                                            oValue = r["QBack"];
                                            if (oValue == System.DBNull.Value)
                                            {
                                                oValue = r["QDisp"];
                                            }
                                            if (oValue != System.DBNull.Value)
                                            {
                                                this.QuestionName = ((string)oValue);
                                            }

                                            oValue = r["QType"];
                                            if (oValue != System.DBNull.Value)
                                            {
                                                //find out what type of question this is
                                                this.QuestionType = (QuestionTypes)((int)oValue);
                                            }
                                        }
                                        else
                                        {
                                            oValue = r["OriginalQID"];

                                            if (oValue != System.DBNull.Value)
                                            {
                                                this.QuestionID = (Guid)oValue;

                                                this.OnLookupErrorOccured("A window question is missing from the system.  Question ID = " + oValue.ToString() + ".");
                                            }
                                        }

                                        //fix to guard against a valid question that has no answer value - assume that this
                                        //question group is used to set the decision only.
                                        oValue = r["OriginalQID"];
                                        // With no original question id the condition targets only
                                        // the group and carries no answer to test.
                                        // QuestionGroupOnly marks it so it is not used to set an
                                        // answer.
                                        if (oValue == System.DBNull.Value)
                                        {
                                            this.QuestionGroupOnly = true;
                                        }
                                    }
                                    else
                                    {
                                        oValue = r["OriginalQGID"];

                                        if (oValue != System.DBNull.Value)
                                        {
                                            this.Type = SimpleRuleQuestionTypes.WindowQuestion;

                                            this.GroupID = (Guid)oValue;

                                            // The group is missing, but the question may still
                                            // resolve. The question lookup below runs regardless,
                                            // and may raise a second error appended to the first.
                                            this.OnLookupErrorOccured("A window question group is missing from the system.  Group ID = " + oValue.ToString() + ".");

                                            //check if the question exists
                                            oValue = r["QID"];
                                            if (oValue != System.DBNull.Value)
                                            {
                                                this.QuestionID = (Guid)oValue;

                                                oValue = r["QBack"];
                                                if (oValue == System.DBNull.Value)
                                                {
                                                    oValue = r["QDisp"];
                                                }
                                                if (oValue != System.DBNull.Value)
                                                {
                                                    this.QuestionName = ((string)oValue);
                                                }

                                                oValue = r["QType"];
                                                if (oValue != System.DBNull.Value)
                                                {
                                                    //find out what type of question this is
                                                    this.QuestionType = (QuestionTypes)((int)oValue);
                                                }
                                            }
                                            else
                                            {
                                                oValue = r["OriginalQID"];

                                                if (oValue != System.DBNull.Value)
                                                {
                                                    this.QuestionID = (Guid)oValue;

                                                    this.OnLookupErrorOccured("A window question is missing from the system.  Question ID = " + oValue.ToString() + ".");
                                                }
                                            }
                                        }
                                        else
                                        {
                                            //link using wrapping question group
                                            oValue = r["WQGID"];
                                            if (oValue != System.DBNull.Value)
                                            {
                                                this.Type = SimpleRuleQuestionTypes.WrappingQuestion;

                                                this.GroupID = (Guid)oValue;

                                                oValue = r["WQGBack"];
                                                if (oValue == System.DBNull.Value)
                                                {
                                                    oValue = r["WQGDisp"];
                                                }
                                                if (oValue != System.DBNull.Value)
                                                {
                                                    this.GroupName = ((string)oValue);
                                                }

                                                //check if the question exists
                                                oValue = r["WQID"];
                                                if (oValue != System.DBNull.Value)
                                                {
                                                    this.QuestionID = (Guid)oValue;

                                                    oValue = r["WQBack"];
                                                    if (oValue == System.DBNull.Value)
                                                    {
                                                        oValue = r["WQDisp"];
                                                    }
                                                    if (oValue != System.DBNull.Value)
                                                    {
                                                        this.QuestionName = ((string)oValue);
                                                    }

                                                    oValue = r["WQType"];
                                                    if (oValue != System.DBNull.Value)
                                                    {
                                                        //find out what type of question this is
                                                        this.QuestionType = (QuestionTypes)((int)oValue);
                                                    }
                                                }
                                                else
                                                {
                                                    oValue = r["OriginalWQID"];

                                                    if (oValue != System.DBNull.Value)
                                                    {
                                                        this.QuestionID = (Guid)oValue;

                                                        this.OnLookupErrorOccured("A wrapping question is missing from the system.  Question ID = " + oValue.ToString() + ".");
                                                    }
                                                }

                                                //fix to guard against a valid question that has no answer value - assume that this
                                                //question group is used to set the decision only.
                                                oValue = r["OriginalWQID"];
                                                // Same rule as for window groups: no original
                                                // wrapping question id means the condition covers
                                                // the group only.
                                                if (oValue == System.DBNull.Value)
                                                {
                                                    this.QuestionGroupOnly = true;
                                                }
                                            }
                                            else
                                            {
                                                oValue = r["OriginalWQGID"];

                                                if (oValue != System.DBNull.Value)
                                                {
                                                    this.Type = SimpleRuleQuestionTypes.WrappingQuestion;

                                                    this.GroupID = (Guid)oValue;

                                                    this.OnLookupErrorOccured("A wrapping question group is missing from the system.  Group ID = " + oValue.ToString() + ".");

                                                    //needed to set this else QuestionGroupOnly wasn't being set and then
                                                    //a group-only question was being used to set the answer
                                                    this.QuestionGroupOnly = true;

                                                    //check if the question exists
                                                    oValue = r["WQID"];
                                                    if (oValue != System.DBNull.Value)
                                                    {
                                                        this.QuestionID = (Guid)oValue;

                                                        oValue = r["WQBack"];
                                                        if (oValue == System.DBNull.Value)
                                                        {
                                                            oValue = r["WQDisp"];
                                                        }
                                                        if (oValue != System.DBNull.Value)
                                                        {
                                                            this.QuestionName = ((string)oValue);
                                                        }

                                                        oValue = r["WQType"];
                                                        if (oValue != System.DBNull.Value)
                                                        {
                                                            //find out what type of question this is
                                                            this.QuestionType = (QuestionTypes)((int)oValue);
                                                        }
                                                    }
                                                    else
                                                    {
                                                        oValue = r["OriginalWQID"];

                                                        if (oValue != System.DBNull.Value)
                                                        {
                                                            this.QuestionID = (Guid)oValue;

                                                            this.OnLookupErrorOccured("A wrapping question is missing from the system.  Question ID = " + oValue.ToString() + ".");
                                                        }
                                                    }
                                                }
                                                else
                                                {
                                                    //error (doesn't exist)
                                                    this.OnLookupErrorOccured("The question/answer information is missing for at least one of the rules. Usually this happens if you reimport the Q&A without reimporting the rules. Reimport the rules and try again. SimpleRuleQuestion ID = " + this.ID + ".");
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }
        
		#endregion Constructors/Destructors
        
	    #region Accessors
	    /// <summary>
		/// The type of question
		/// </summary>
		public SimpleRuleQuestionTypes Type
		{
			get
			{
				return m_eType;
			}
			set
			{
				m_eType = value;
			}
		}
		/// <summary>
		/// The unique ID of the question group
		/// </summary>
		public Guid GroupID
		{
			get
			{
				return m_gGroupID;
			}
			set
			{
				m_gGroupID = value;
			}
		}
		
		/// <summary>
		/// The back-end name of the question group
		/// </summary>
		public string GroupName
		{
			get
			{
				return m_sGroupName;
			}
			set
			{
				m_sGroupName = value;
			}
		}
		
		/// <summary>
		/// The unique ID of the question
		/// </summary>
		public Guid QuestionID
		{
			get
			{
				return m_gQuestionID;
			}
			set
			{
				m_gQuestionID = value;
			}
		}

		/// <summary>
		/// The back-end name of the question
		/// </summary>
		public string QuestionName
		{
			get
			{
				return m_sQuestionName;
			}
			set
			{
				m_sQuestionName = value;
			}
		}
		
		/// <summary>
		/// The type of the question.  This can be used to see whether or not an 
		/// answer handler is necessary.
		/// </summary>
		public QuestionTypes QuestionType
		{
			get
			{
				return m_eQuestionType;
			}
			set
			{
				m_eQuestionType = value;
			}
		}

		/// <summary>
		/// The back-end name of the answer
		/// </summary>
		public string AnswerName
		{
			get
			{
				return m_sAnswerName;
			}
			set
			{
				m_sAnswerName = value;
			}
		}
		
		/// <summary>
		/// The value of the answer
		/// </summary>
		public string AnswerValue
		{
			get
			{
				return m_sAnswerValue;
			}
			set
			{
				m_sAnswerValue = value;
			}
		}

		/// <summary>
		/// The unique id of the rule question
		/// </summary>
		public int ID
		{
			get
			{
				return m_iID;
			}
			set
			{
				m_iID = value;
			}
		}
		
		
		/// <summary>
		/// The unique id of the grille application
		/// </summary>
		public int GrilleAppID
		{
			get
			{
				return m_iGrilleAppID;
			}
			set
			{
				m_iGrilleAppID = value;
			}
		}
		
		/// <summary>
		/// The id of the grille pattern
		/// </summary>
		public int GrillePatternID
		{
			get
			{
				return m_iGrillePatternID;
			}
			set
			{
				m_iGrillePatternID = value;
			}
		}
		
		/// <summary>
		/// The unique ID of this dimension
		/// </summary>
	    public Guid DimensionID
        {
            get
            {
                return m_gDimensionID;
            }
            set
            {
                // The inequality check has no side effect. The setter behaves as a plain
                // assignment.
                if (m_gDimensionID != value)
                {
                    m_gDimensionID = value;
                }
            }
        }
        
        /// <summary>
        /// The back-end name of this dimension
        /// </summary>
        public string DimensionName
        {
            get
            {
                return m_sDimensionName;
            }
            set
            {
                if (m_sDimensionName != value)
                {
                    m_sDimensionName = value;
                }
            }
        }

        /// <summary>
        /// This is no longer needed as this info is now crucial to columns and exceptions
        /// </summary>
        public QuestionConditionTypes QuestionConditionType
        {
            get
            {
                return oQuestionConditionType;
            }
            set
            {
                if (oQuestionConditionType != value)
                {
                    oQuestionConditionType = value;
                }
            }
        }

        /// <summary>
        /// True if this question is of type BackendName not null and ParentQuestionID is null
        /// </summary>
        public bool QuestionGroupOnly
        {
            get
            {
                return bQuestionGroupOnly;
            }
            set
            {
                if (bQuestionGroupOnly != value)
                {
                    bQuestionGroupOnly = value;
                }
            }
        }

        /// <summary>
        /// True if this rule is pointing to a grille app item or grille pattern item that has since been removed from the project.
        /// This can happen if you deploy a grille app or grille pattern, create rules on that grille app or grille pattern, then delete 
        /// the grille app or grille pattern from the project.
        /// In these cases, leaving the rule in place will cause old grille app items to be exported out to the answer columns of 
        /// your pages.  If this bool is set to true, these questions will not be brought into the datagrid at all.
        /// </summary>
        public bool SourceMissing
        {
            get
            {
                return bSourceMissing;
            }
            set
            {
                if (bSourceMissing != value)
                {
                    bSourceMissing = value;
                }
            }
        }

        /// <summary>
        /// Allows identification of a problem with the data in the rule.  This is most commonly caused by a missing question
        /// group.
        /// </summary>
        public bool ErrorOnLookup
        {
            get
            {
                return bErrorOnLookup;
            }
            // Protected so that only OnLookupErrorOccured, or a derived class, can mark a lookup
            // failure.
            protected set
            {
                if (bErrorOnLookup != value)
                {
                    bErrorOnLookup = value;
                }
            }
        }

        /// <summary>
        /// Error message that should be output if there is a problem generating the question.
        /// Error conditions are caused by missing data in the db (i.e., question groups haven't been 
        /// imported into the targetted project because they haven't been imported to the source project).
        /// </summary>
        public string LookupErrorMessage
        {
            get
            {
                return sLookupErrorMessage;
            }
            protected set
            {
                if (sLookupErrorMessage != value)
                {
                    sLookupErrorMessage = value;
                }
            }
        }

        /// <summary>
        /// Allow non-scripted visibility checking on column questions when datagrids are read in dynamic mode.
        /// </summary>
        private bool bCheckVisibility;
        public bool CheckVisibility
        {
            get
            {
                return bCheckVisibility;
            }
            set
            {
                if (bCheckVisibility != value)
                {
                    bCheckVisibility = value;
                }
            }
        }

	    #endregion Accessors

	    #region Methods

        /// <summary>
        /// Assigns data from the database to this item
        /// </summary>
        /// <param name="sPPlusConnection"></param>
        /// <param name="ID"></param>
        public void LoadFromDB(string sPPlusConnection, int ID)
        {
            //open a db connection
            SqlConnection oCn = new SqlConnection(sPPlusConnection);
            oCn.Open();

            SqlDataReader oRow = null;
            try
            {
                //get the data
                string sQRS = "SELECT * FROM SimpleRuleQuestions WHERE ID = @ID";
                SqlCommand oCmd = new SqlCommand(sQRS, oCn);
                oCmd.Parameters.AddWithValue("@ID", ID);

                oRow = oCmd.ExecuteReader();
                // Columns are applied in a fixed order, and each later non-null link overwrites
                // Type. A row with several links ends as GrilleAppQuestion over GrillePattern over
                // GrilleApp over WrappingQuestion over WindowQuestion. If the query returned more
                // than one row, the last row wins.
                while (oRow.Read())
                {
                    //ID
                    if (!System.Convert.IsDBNull(oRow["ID"]))
                    {
                        this.m_iID = System.Int32.Parse(oRow["ID"].ToString());
                    }

                    //QUESTION GROUP & QUESTION - QUESTIONGROUP
                    if (!System.Convert.IsDBNull(oRow["QuestionGroupID"]))
                    {
                        this.m_gGroupID = (Guid)oRow["QuestionGroupID"];
                        // Each name lookup opens its own connection while this reader is still
                        // open, so one load may hold two connections at once.
                        this.m_sGroupName = this.GetQuestionGroupName(sPPlusConnection, this.m_gGroupID);

                        this.m_eType = SimpleRuleQuestionTypes.WindowQuestion;
                    }
                    if (!System.Convert.IsDBNull(oRow["QuestionID"]))
                    {
                        this.m_gQuestionID = (Guid)oRow["QuestionID"];
                        // QuestionID and its name are taken even when no group column is set. Type
                        // then stays as it was before this call.
                        this.m_sQuestionName = this.GetQuestionName(sPPlusConnection, this.m_gQuestionID);
                    }
                    //QUESTION GROUP & QUESTION - WRAPPINGQUESTIONGROUP
                    if (!System.Convert.IsDBNull(oRow["WrappingQuestionGroupID"]))
                    {
                        this.m_gGroupID = (Guid)oRow["WrappingQuestionGroupID"];
                        this.m_sGroupName = this.GetWrappingQuestionGroupName(sPPlusConnection, this.m_gGroupID);

                        this.m_eType = SimpleRuleQuestionTypes.WrappingQuestion;
                    }
                    if (!System.Convert.IsDBNull(oRow["WrappingQuestionID"]))
                    {
                        this.m_gQuestionID = (Guid)oRow["WrappingQuestionID"];
                        this.m_sQuestionName = this.GetWrappingQuestionName(sPPlusConnection, this.m_gQuestionID);
                    }

                    //GRILLE APP / QUESTION
                    if (!System.Convert.IsDBNull(oRow["GrilleAppID"]))
                    {
                        // Unlike the reader constructor, this path stores grille ids in
                        // GrilleAppID and GrillePatternID and leaves AnswerValue to the
                        // AnswerValue column.
                        this.m_iGrilleAppID = System.Int32.Parse(oRow["GrilleAppID"].ToString());
                        this.m_eType = SimpleRuleQuestionTypes.GrilleApp;
                    }
                    if (!System.Convert.IsDBNull(oRow["GrillePatternID"]))
                    {
                        this.m_iGrillePatternID = System.Int32.Parse(oRow["GrillePatternID"].ToString());
                        this.m_eType = SimpleRuleQuestionTypes.GrillePattern;
                    }
                    if (!System.Convert.IsDBNull(oRow["GrilleAppQuestionID"]))
                    {
                        this.m_gQuestionID = (Guid)oRow["GrilleAppQuestionID"];
                        this.m_sQuestionName = this.GetGrilleAppQuestionName(sPPlusConnection, this.m_gQuestionID);

                        this.m_eType = SimpleRuleQuestionTypes.GrilleAppQuestion;
                    }

                    //ANSWER
                    if (!System.Convert.IsDBNull(oRow["AnswerBackendName"]))
                    {
                        this.m_sAnswerName = oRow["AnswerBackendName"].ToString();
                    }
                    if (!System.Convert.IsDBNull(oRow["AnswerValue"]))
                    {
                        this.m_sAnswerValue = oRow["AnswerValue"].ToString();
                    }

                    //DIMENSION
                    if (!System.Convert.IsDBNull(oRow["DimensionID"]))
                    {
                        // Only the dimension id is loaded here. DimensionName keeps whatever value
                        // it already had.
                        this.m_gDimensionID = (Guid)oRow["DimensionID"];
                    }

                    // added question cond type even though it's now not needed - leaving in
                    // for future use, possibly
                    // QUESTION CONDITION
                    if (!System.Convert.IsDBNull(oRow["QuestionConditionType"]))
                    {
                        this.oQuestionConditionType = (QuestionConditionTypes)oRow.GetInt32(oRow.GetOrdinal("QuestionConditionType"));
                    }

                    //needed to check DB schema versions here, or this fails on any projects less than 3.8.7.
                    bool bSchema38 = (int)DataAccess.DBSchema(sPPlusConnection) >= 38;
                    if (bSchema38 && !System.Convert.IsDBNull(oRow["VisibilityCondition"]))
                    {
                        this.bCheckVisibility = (bool)oRow["VisibilityCondition"];
                    }
                    else if (!bSchema38 || System.Convert.IsDBNull(oRow["QuestionConditionType"]))
                    {
                        // This branch runs on older schemas, where it replaces any condition type
                        // read above with MultiChoiceAnswer, and when both VisibilityCondition and
                        // the condition type are null.
                        this.oQuestionConditionType = QuestionConditionTypes.MultiChoiceAnswer;
                    }
                }
            }
            finally
            {
                //clean up now that resultset is closed
                if (oRow != null)
                {
                    oRow.Close();
                }

                //close connection
                oCn.Close();
            }
        }

        //helpers
        //GETS
        private string GetQuestionName(string sPPlusConnection, Guid ID)
        {
            //open a db connection
            SqlConnection oCn = new SqlConnection(sPPlusConnection);
            oCn.Open();

            SqlDataReader oRow = null;
            try
            {
                //get the data
                string sQRS = "SELECT BackendName FROM Questions WHERE QuestionID = @ID";
                SqlCommand oCmd = new SqlCommand(sQRS, oCn);
                oCmd.Parameters.AddWithValue("@ID", ID);

                oRow = oCmd.ExecuteReader();
                while (oRow.Read())
                {
                    if (!System.Convert.IsDBNull(oRow["BackendName"]))
                    {
                        return oRow["BackendName"].ToString();
                    }
                }
            }
            finally
            {
                //clean up now that resultset is closed
                if (oRow != null)
                {
                    oRow.Close();
                }

                //close connection
                oCn.Close();
            }

            return string.Empty;
        }

        /// <summary>
        /// Same contract as GetQuestionName, against QuestionGroups.
        /// </summary>
        private string GetQuestionGroupName(string sPPlusConnection, Guid ID)
        {
            //open a db connection
            SqlConnection oCn = new SqlConnection(sPPlusConnection);
            oCn.Open();

            SqlDataReader oRow = null;
            try
            {
                //get the data
                string sQRS = "SELECT BackendName FROM QuestionGroups WHERE GroupID = @ID";
                SqlCommand oCmd = new SqlCommand(sQRS, oCn);
                oCmd.Parameters.AddWithValue("@ID", ID);

                oRow = oCmd.ExecuteReader();
                while (oRow.Read())
                {
                    if (!System.Convert.IsDBNull(oRow["BackendName"]))
                    {
                        return oRow["BackendName"].ToString();
                    }
                }
            }
            finally
            {
                //clean up now that resultset is closed
                if (oRow != null)
                {
                    oRow.Close();
                }

                //close connection
                oCn.Close();
            }

            return string.Empty;
        }

        /// <summary>
        /// Same contract as GetQuestionName, against WrappingQuestionGroups.
        /// </summary>
        private string GetWrappingQuestionGroupName(string sPPlusConnection, Guid ID)
        {
            //open a db connection
            SqlConnection oCn = new SqlConnection(sPPlusConnection);
            oCn.Open();

            SqlDataReader oRow = null;
            try
            {
                //get the data
                string sQRS = "SELECT BackendName FROM WrappingQuestionGroups WHERE GroupID = @ID";
                SqlCommand oCmd = new SqlCommand(sQRS, oCn);
                oCmd.Parameters.AddWithValue("@ID", ID);

                oRow = oCmd.ExecuteReader();
                while (oRow.Read())
                {
                    if (!System.Convert.IsDBNull(oRow["BackendName"]))
                    {
                        return oRow["BackendName"].ToString();
                    }
                }
            }
            finally
            {
                //clean up now that resultset is closed
                if (oRow != null)
                {
                    oRow.Close();
                }

                //close connection
                oCn.Close();
            }

            return string.Empty;
        }

        /// <summary>
        /// Same contract as GetQuestionName, against WrappingQuestions.
        /// </summary>
        private string GetWrappingQuestionName(string sPPlusConnection, Guid ID)
        {
            //open a db connection
            SqlConnection oCn = new SqlConnection(sPPlusConnection);
            oCn.Open();

            SqlDataReader oRow = null;
            try
            {
                //get the data
                string sQRS = "SELECT BackendName FROM WrappingQuestions WHERE QuestionID = @ID";
                SqlCommand oCmd = new SqlCommand(sQRS, oCn);
                oCmd.Parameters.AddWithValue("@ID", ID);

                oRow = oCmd.ExecuteReader();
                while (oRow.Read())
                {
                    if (!System.Convert.IsDBNull(oRow["BackendName"]))
                    {
                        return oRow["BackendName"].ToString();
                    }
                }
            }
            finally
            {
                //clean up now that resultset is closed
                if (oRow != null)
                {
                    oRow.Close();
                }

                //close connection
                oCn.Close();
            }

            return string.Empty;
        }

        /// <summary>
        /// Same contract as GetQuestionName, against GrilleAppQuestion.
        /// </summary>
        private string GetGrilleAppQuestionName(string sPPlusConnection, Guid ID)
        {
            //open a db connection
            SqlConnection oCn = new SqlConnection(sPPlusConnection);
            oCn.Open();

            SqlDataReader oRow = null;
            try
            {
                //get the data
                string sQRS = "SELECT BackendName FROM GrilleAppQuestion WHERE QuestionID = @ID";
                SqlCommand oCmd = new SqlCommand(sQRS, oCn);
                oCmd.Parameters.AddWithValue("@ID", ID);

                oRow = oCmd.ExecuteReader();
                while (oRow.Read())
                {
                    if (!System.Convert.IsDBNull(oRow["BackendName"]))
                    {
                        return oRow["BackendName"].ToString();
                    }
                }
            }
            finally
            {
                //clean up now that resultset is closed
                if (oRow != null)
                {
                    oRow.Close();
                }

                //close connection
                oCn.Close();
            }

            return string.Empty;
        }

        /// <summary>
        /// Asks if this rule is the same condition as the rule to compare it against
        /// </summary>
        /// <param name="compare"></param>
        /// <returns></returns>
        public bool SameCondition(SimpleRuleQuestion compare)
        {
            //if one is null, it's not the same condition!
            if (compare == null)
            {
                return false;
            }

            //check q cond type first to see if it can exit right away
            bool bSame = (this.Type == compare.Type);
            //same question condition type is required.
            bSame = bSame && (this.QuestionConditionType == compare.QuestionConditionType);
            bSame = bSame && (this.QuestionType == compare.QuestionType);
            bSame = bSame && (this.CheckVisibility == compare.CheckVisibility);


            //check class type first to see if it can exit right away
            if (bSame)
            {
                //type match!  Figure out which type to compare
                switch (this.Type)
                {
                    // Grille conditions are keyed only on AnswerValue, which holds the grille id
                    // when read through the reader constructor. Example: two GrilleApp conditions
                    // with AnswerValue "12" match whatever their GroupID.
                    case SimpleRuleQuestionTypes.GrilleApp:
                    case SimpleRuleQuestionTypes.GrillePattern:
                        //GrilleApp means the answer value is the key
                        bSame = bSame && (this.AnswerValue == compare.AnswerValue);
                        break;

                    // Window and wrapping questions need group, question and both answer fields to
                    // agree. Two group-only conditions with empty answers on the same group
                    // therefore match.
                    case SimpleRuleQuestionTypes.WindowQuestion:
                    case SimpleRuleQuestionTypes.WrappingQuestion:
                        bSame = bSame && (this.GroupID == compare.GroupID);
                        bSame = bSame && (this.QuestionID == compare.QuestionID);
                        bSame = bSame && (this.AnswerName == compare.AnswerName);
                        bSame = bSame && (this.AnswerValue == compare.AnswerValue);
                        break;

                    // Grille app questions have no group, so GroupID is not part of their key.
                    case SimpleRuleQuestionTypes.GrilleAppQuestion:
                        bSame = bSame && (this.QuestionID == compare.QuestionID);
                        bSame = bSame && (this.AnswerName == compare.AnswerName);
                        bSame = bSame && (this.AnswerValue == compare.AnswerValue);
                        break;

                    // Dimensions are keyed by DimensionID. DimensionName is display data and does
                    // not count.
                    case SimpleRuleQuestionTypes.WindowDimension:
                        bSame = bSame && (this.DimensionID == compare.DimensionID);
                        bSame = bSame && (this.AnswerName == compare.AnswerName);
                        bSame = bSame && (this.AnswerValue == compare.AnswerValue);
                        break;

                    // NotSet and any unlisted type never match, not even two NotSet objects.
                    default:
                        bSame = false;
                        break;
                }//end switch
            }//end type check

            return bSame;
        }

        /// <summary>
        /// Copies all simple data from the source object to this one ("this" is included in case you are using
        /// an inherited class that runs this code, though unlikely).
        /// </summary>
        /// <param name="SourceObject"></param>
        public virtual void Copy(SimpleRuleQuestion SourceObject)
        {
            this.m_eType = SourceObject.m_eType;
            this.m_gGroupID = SourceObject.m_gGroupID;
            this.m_gQuestionID = SourceObject.m_gQuestionID;
            this.m_sGroupName = SourceObject.m_sGroupName;
            this.m_sQuestionName = SourceObject.m_sQuestionName;
            this.m_sAnswerName = SourceObject.m_sAnswerName;
            this.m_sAnswerValue = SourceObject.m_sAnswerValue;
            this.m_eQuestionType = SourceObject.m_eQuestionType;
            this.m_iID = SourceObject.m_iID;
            this.m_iGrilleAppID = SourceObject.m_iGrilleAppID;
            this.m_iGrillePatternID = SourceObject.m_iGrillePatternID;
            this.m_gDimensionID = SourceObject.m_gDimensionID;
            this.m_sDimensionName = SourceObject.m_sDimensionName;
            this.oQuestionConditionType = SourceObject.oQuestionConditionType;
            this.bCheckVisibility = SourceObject.bCheckVisibility;
        }//end Copy() method

	    /// <summary>
        /// Copies all simple data from the source object to this one ("this" is included in case you are using
        /// an inherited class that runs this code, though unlikely).
        /// </summary>
        /// <param name="SourceObject"></param>
        public virtual void DeepCopy(SimpleRuleQuestion SourceObject)
        {
            this.m_eType = SourceObject.m_eType;
            this.m_gGroupID = SourceObject.m_gGroupID;
            this.m_gQuestionID = SourceObject.m_gQuestionID;
            this.m_sGroupName = SourceObject.m_sGroupName;
            this.m_sQuestionName = SourceObject.m_sQuestionName;
            this.m_sAnswerName = SourceObject.m_sAnswerName;
            this.m_sAnswerValue = SourceObject.m_sAnswerValue;
            this.m_eQuestionType = SourceObject.m_eQuestionType;
            this.m_iID = SourceObject.m_iID;
            this.m_iGrilleAppID = SourceObject.m_iGrilleAppID;
            this.m_iGrillePatternID = SourceObject.m_iGrillePatternID;
            this.m_gDimensionID = SourceObject.m_gDimensionID;
            this.m_sDimensionName = SourceObject.m_sDimensionName;
            this.oQuestionConditionType = SourceObject.oQuestionConditionType;
            this.bCheckVisibility = SourceObject.bCheckVisibility;
        }//end DeepCopy() method
        
		/// <summary>
		/// This is the handler for the LookupErrorOccured message(s).
		/// </summary>
		/// <param name="ErrorMessage"></param>
        protected virtual void OnLookupErrorOccured(string ErrorMessage)
        {
            //update the error status for this rule
            this.ErrorOnLookup = true;

            //store the error message
            this.LookupErrorMessage += "\r\n" + ErrorMessage;

            //fire the event if someone is listening
            if (LookupErrorOccured != null)
            {
                // Handlers attached after construction never see errors raised by the reader
                // constructor. Those errors remain only in ErrorOnLookup and LookupErrorMessage.
                LookupErrorOccured(this, new LookupErrorOccuredEventArgs(ErrorMessage));
            }
        }//end OnLookupErrorOccured() method

	    #endregion Methods

	}//end SimpleRuleQuestion class

}
