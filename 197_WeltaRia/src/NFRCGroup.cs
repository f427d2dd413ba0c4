using System; 
using System.Collections; 
using System.Collections.Generic; 

using ZALDETIA.CommonLibrary;


namespace WeltaRia
{
    /// <summary>
    /// The NFRCGroup stores information about predefined windows in the database.
    /// </summary>
    /// <remarks>
    /// <para>
    /// This class stores information about predefined NFRC groups. This information includes the group name, group
    /// description, group ID, all child NFRC groups, and all of the related Questions and Answers. In addition it also 
    /// calculates wether or not this group matches a given set of current answers.
    /// </para>
    /// <para>
    /// When determining if a window matches any of the Groups in <see cref="StaticData.NFRCGroups"/> the method
    /// <see cref="MatchesWindowsCurrentAnswers"/> is called against all <see cref="NFRCGroup"/> object in that 
    /// collection.
    /// </para>
    /// </remarks>
    /// <param name="GroupName">The name of the new Group</param>
    /// <param name="Description">The description for this group or an empty string if it has none</param>
    /// <returns>A new instance of the <see cref="NFRCGroup"/> object.</returns>
    /// <overloads>
    /// <para>There are several overloads for the constructor of this class:</para>
    /// <list type="bullet">
    ///     <item><description><see cref="NFRCGroup"/> (no parameters) - The default constructor NFRCGroup()</description></item>
    ///     <item><description><see cref="NFRCGroup"/> (2) - The primary constructor NFRCGroup(string, string)</description></item>
    ///     <item><description><see cref="NFRCGroup"/> (3) - You can specify the group ID as well as the group name and 
    ///     description</description></item>
    /// </list>
    /// <para/> 
    /// <para>
    /// Typical NFRC files would have the following structure:
    /// </para>
    /// <code>
    /// &lt;NFRCGroups&gt;     (root level - this node must exist for OpenNFRCFilters to work)
    ///   &lt;NFRCGroup Name="Alum Clad Wood Window" Description="Clad Aluminum Window with Wood Interior"&gt;
    ///     &lt;Type Name="Base Material Type"&gt;
    ///       &lt;Answer Name="Clad Aluminum" /&gt;
    ///     &lt;/Type&gt;
    ///     &lt;Type Name="Base Material Type"&gt;
    ///       &lt;Answer Name="Wood or Pine" /&gt;
    ///     &lt;/Type&gt;
    ///   &lt;/NFRCGroup&gt;
    /// &lt;NFRCGroups&gt;
    /// </code>
    /// <para>
    /// When determining if the current answer (<see cref="Question.CurrentAnswer"/> matches the NFRCGroup, the value
    /// object will test the <see cref="QuestionGroup.Name"/> the <see cref="Question.Name"/>, and the 
    /// <see cref="Answer.Name"/>.
    /// </para>
    /// <para>An NFRCGroup file can have multiple NFRCGroup elements, which can be stacked into each other to include other 
    /// Questions and Answers. In addition, the Answers can hold multiple values for the same <see cref="QuestionGroup"/>
    /// and <see cref="Question"/> forming <b>OR</b> conditions. For example, to include any window that has clad 
    /// aluminum, wood, OR pine as the material and a a multi-layer coating.
    /// </para>
    /// <code>
    /// &lt;NFRCGroups&gt;     (root level - this node must exist for OpenNFRCFilters to work)
    ///   &lt;NFRCGroup Name="Alum Clad Wood Window" Description="Clad Aluminum Window with Wood Interior"&gt;
    ///     &lt;Type Name="Base Material Type"&gt;
    ///       &lt;Answer Name="Clad Aluminum" /&gt;
    ///         &lt;Answer Name="Wood or Pine" /&gt;
    ///         &lt;Answer Name="Pine" /&gt;
    ///     &lt;/Type&gt;
    ///     &lt;Type Name="Frame/Glass Performance"&gt;
    ///       &lt;Answer Name="Multi" /&gt;
    ///     &lt;/Type&gt;
    ///   &lt;/NFRCGroup&gt;
    /// &lt;NFRCGroups&gt;
    /// </code>
    /// </overloads>
    /// <seealso cref="StaticData.NFRCGroups"/>
    /// <seealso cref="Question.CurrentAnswer"/>
    /// <seealso cref="QuestionGroup.Name"/>
    /// <seealso cref="Question.Name"/>
    /// <seealso cref="Answer.Name"/>
    [Obsolete("The NFRCGroup2 class should be used instead.")]
    public class NFRCGroup
	{
		/// <summary>
		/// Constructs a new NFRCGroup with an ID of -1 and values of string.Empty for the 
		/// <see cref="GroupName"/> and <see cref="Description"/>
		/// </summary>
		/// <returns></returns>
		[Obsolete("The NFRCGroup2 class should be used instead.")]
        public NFRCGroup() : this(-1, String.Empty, String.Empty) { }

			
		/// <summary>
		/// Constructs a new NFRCGroup with an ID of -1 and defined values for the 
		/// <see cref="GroupName"/> and <see cref="Description"/>
		/// </summary>
		/// <returns></returns>
		[Obsolete("The NFRCGroup2 class should be used instead.")]
        public NFRCGroup( string GroupName, string Description ) : this(-1, GroupName, Description) { }

            
		/// <summary>
		/// Constructs a new NFRCGroup with the defined ID value, name, and description. This method is normally
		/// used by the business object to instantiate an NFRCGroup from its Serialized string.
		/// </summary>
		/// <returns></returns>
		[Obsolete("The NFRCGroup2 class should be used instead.")]
        public NFRCGroup( int GroupID, string GroupName, string Description )
		{
			this.GroupID = GroupID;
			this.GroupName = GroupName;
			this.Description = Description;
			// This constructor leaves ChildNFRCGroups null; only the four-argument constructor
			// creates it.
			this.QandAs = new List<NFRCQandA>();

		}

		/// <summary>
		/// Constructs a new NFRCGroup with the defined ID value, name, and description and assigns
		/// this group to the group listed in <paramref name="ParentGroupID"/>.
		/// This method is normally used by the business object to instantiate an 
		/// NFRCGroup from its Serialized string.
		/// </summary>
		/// <returns></returns>
		[Obsolete("The NFRCGroup2 class should be used instead.")]
        public NFRCGroup( int GroupID, string GroupName, string Description, int ParentGroupID )
		{
			this.GroupID = GroupID;
			this.GroupName = GroupName;
			this.Description = Description;
			this.ParentGroupID = ParentGroupID;
			this.ChildNFRCGroups = new List<NFRCGroup>();
			this.QandAs = new List<NFRCQandA>();

		}

        

		/// <summary>
		/// The <see cref="GroupID"/> property returns the ID value corrisponding to the records
		/// in the database. A value of -1 indicates that this is a new NFRC group.
		/// </summary>
		/// <remarks>
		/// This value is assigned by the database and is published by the <see cref="StaticData"/>
		/// class.
		/// </remarks>
		[Obsolete("The NFRCGroup2 class should be used instead.")]
        public int GroupID{ get; set; }


		/// <summary>
		/// The <see cref="GroupName"/> property is the title for the group that will be shown in the combo box 
		/// on the main user interface.
		/// </summary>
		[Obsolete("The NFRCGroup2 class should be used instead.")]
        public string GroupName{ get; set; }


		/// <summary>
		/// The <see cref="Description"/> property is a detailed description of this group. These are shown in the tip window
		/// which appears when the user hovers over the list item in the combo box of the user interface.
		/// </summary>
		[Obsolete("The NFRCGroup2 class should be used instead.")]
        public string Description{ get; set; }


		/// <summary>
		/// The <see cref="NFRCQandA"/> property contains a collection of the relevant questions and answers.
		/// </summary>
		/// <seealso cref="NFRCQandA"/>
		[Obsolete("The NFRCGroup2 class should be used instead.")]
        public List<NFRCQandA> QandAs{ get; set; }


		/// <summary>
		/// The <see cref="ParentGroupID"/> property refers to a different NFRCGroup ID of a group that is stacked with this
		/// one. For example, you could create a group for "AW - Aluminum A Grade" and stack "Metal Meets Specs Reqts." on top
		/// of that group. In which case the <see cref="ParentGroupID"/> on the child group would point to the parent group.
		/// </summary>
		[Obsolete("The NFRCGroup2 class should be used instead.")]
        public int ParentGroupID{ get; set; }


		/// <summary>
		/// The <see cref="ChildNFRCGroups"/> property returns a collection of any child groups that have been assigned to this group.
		/// </summary>
		[Obsolete("The NFRCGroup2 class should be used instead.")]
        public List<NFRCGroup> ChildNFRCGroups{ get; set; }
        #region Methods

        /// <summary>
        /// This method evaluates to check of this is a new object (<see cref="GroupID"/>==-1) or has been loaded from
        /// the database (has a corresponding GroupID greater than -1)
        /// </summary>
        /// <seealso cref="GroupID"/>
        [Obsolete("The NFRCGroup2 class should be used instead.")]
        public bool IsNew()
        {

            // -1 is the sentinel for a group not yet stored; the parameterless and two-argument
            // constructors set it.
            return GroupID == -1;
        }


        /// <summary>
        /// This method evaluates to determine if the answers in the supplied collection match those in the 
        /// <see cref="QandAs"/> collection.
        /// </summary>
        /// <remarks>The method evaluates to default to positive match and will continue to test all answers
        /// in the <see cref="QandAs"/> collection to see if they match the corrisponding answers in the 
        /// <paramref name="SourceWindowQuestionGroupList"/>. If a single question group name, question name or
        /// answer name does not match then the method breaks out of the loop and returns false.
        /// </remarks>
        [Obsolete("The NFRCGroup2 class should be used instead.")]
        public bool MatchesWindowsCurrentAnswers(QuestionGroupList SourceWindowQuestionGroupList)
        {

            // Starts true so a group with no QandAs matches every window.
            bool IsMatch = true;

            foreach (NFRCQandA qa in QandAs)
            {
                // Every QandA must match (AND); the first missing group, question or answer, or
                // non-current answer, stops with false.
                QuestionGroup qg = SourceWindowQuestionGroupList[qa.QuestionGroup];
                if (qg != null)
                {
                    Question q = qg.Questions[qa.Question];

                    if (q != null)
                    {
                        Answer a = q.Answers[qa.Answer];

                        // The named answer must exist and equal the question's current answer.
                        if (a != null && a.Equals(q.CurrentAnswer))
                            continue;
                        else
                        {
                            IsMatch = false;
                            break;
                        }
                    }
                    else
                    {
                        IsMatch = false;
                        break;
                    }
                }
                else
                {
                    IsMatch = false;
                    break;
                }
            }



            return IsMatch;

        }
        #endregion
      
    }


	/// <summary>
	/// This object stores the question group name, question, and answer corrisponding to 
	/// a reference from the NFRC* tables 
	/// </summary>
	[Obsolete("The NFRCQandA2 class should be used instead")]
    public class NFRCQandA
	{

		/// <summary>
		/// Constructs a new instance of the <see cref="NFRCQandA"/>. The parameters should correspond
		/// with values from the NFRC file, they are used to test against the values in the end users
		/// question layout.
		/// </summary>
		[Obsolete("The NFRCQandA2 class should be used instead")]
        public NFRCQandA( string QuestionGroup, string Question, string Answer )
		{

			this.QuestionGroup = QuestionGroup;
			this.Question = Question;
			this.Answer = Answer;

		}


		/// <summary>
		/// Gets and sets the question group name. This should match <see cref="Label.Text"/> and appears 
		/// in the ## section of the question layout.
		/// </summary>
		[Obsolete("The NFRCQandA2 class should be used instead")]
        public string QuestionGroup{ get; set; }

		/// <summary>
		/// Gets and sets the question name. This should match <see cref="Label.Text"/> and appears 
		/// in the ~~ section of the question layout.
		/// </summary>
		[Obsolete("The NFRCQandA2 class should be used instead")]
        public string Question{ get; set; }

		/// <summary>
		/// Gets and sets the answer name. This should match the first entry selected by the <see cref="Choice.Text"/>
		/// entry. If this answer does not match then the window should not match the NFRC index.
		/// </summary>
		[Obsolete("The NFRCQandA2 class should be used instead")]
        public string Answer{ get; set; }

	}

    /// <summary>
    /// Defines the values for a particular NFRC group. All 
    /// </summary>
    [Obsolete("The NFRCValue2 class should be used instead")]
    public class NFRCValue
    {
		/// <summary>
		/// Constructs a new instance of the <see cref="NFRCValue"/> object and initializes ID values to -1, 
		/// numeric values to -1.0 and strings to String.Empty.
		/// </summary>
		[Obsolete("The NFRCValue2 class should be used instead")]
        public NFRCValue()
		{
			SeriesID = -1;
			ProductTypeID = -1;
			ShapeID = -1;
			BaseProductTypeID = -1;
			ProductConfigurationID = -1;
			GroupID = -1;

			UFactor = -1.0F;
			CR = -1.0F;
			SHGC = -1.0F;
			VT = -1.0F;
			AL = -1.0F;

			ExtraFields = String.Empty;
			CPD = String.Empty;
		}

        /// <summary>
        /// Defines the associated series ID for the associated NFRC values.
        /// </summary>
        [Obsolete("The NFRCValue2 class should be used instead")]
        public int SeriesID{ get; set; }

        /// <summary>
        /// Defines the associated product type ID for the associated NFRC values.
        /// </summary>
        [Obsolete("The NFRCValue2 class should be used instead")]
        public int ProductTypeID{ get; set; }


        /// <summary>
        /// Defines the associated shape ID for the associated NFRC values.
        /// </summary>
        [Obsolete("The NFRCValue2 class should be used instead")]
        public int ShapeID{ get; set; }


        /// <summary>
        /// Defines the associated base product type ID for the associated NFRC values.
        /// </summary>
        [Obsolete("The NFRCValue2 class should be used instead")]
        public int BaseProductTypeID{ get; set; }


        /// <summary>
        /// Defines the associated product configuration ID for the associated NFRC values.
        /// </summary>
        [Obsolete("The NFRCValue2 class should be used instead")]
        public int ProductConfigurationID{ get; set; }


        /// <summary>
        /// Gets or sets the value of the associated NFRC group id.
        /// </summary>
        [Obsolete("The NFRCValue2 class should be used instead")]
        public int GroupID{ get; set; }


        /// <summary>
        /// Gets or sets the U factor for the associated NFRC group.
        /// </summary>
        [Obsolete("The NFRCValue2 class should be used instead")]
        public float UFactor{ get; set; }


        /// <summary>
        /// Gets or sets the CR value for this NFRC group.
        /// </summary>
        [Obsolete("The NFRCValue2 class should be used instead")]
        public float CR{ get; set; }


        /// <summary>
        /// Gets or sets the solar heat gain for this NFRC group.
        /// </summary>
        [Obsolete("The NFRCValue2 class should be used instead")]
        public float SHGC{ get; set; }

        /// <summary>
        /// Gets or sets the visible trascense for this NFRC group.
        /// </summary>
        [Obsolete("The NFRCValue2 class should be used instead")]
        public float VT{ get; set; }

        /// <summary>
        /// Gets or sets the air leakage for this NFRC group.
        /// </summary>
        [Obsolete("The NFRCValue2 class should be used instead")]
        public float AL{ get; set; }


        /// <summary>
        /// Gets or sets the extra fields entered in the crypto code.
        /// </summary>
        [Obsolete("The NFRCValue2 class should be used instead")]
        public string ExtraFields{ get; set; }


        /// <summary>
        /// Gets or sets the code provided by NFRC for cross verification of this code
        /// </summary>
        [Obsolete("The NFRCValue2 class should be used instead")]
        public string CPD{ get; set; }

    }

    /// <summary>
    /// The NFRCGroup2 stores information about predefined windows in the database.
    /// </summary>
    /// <remarks>
    /// <para>
    /// This class stores information about predefined NFRC groups. This information includes the group name, group
    /// description, group ID, all child NFRC groups, and all of the related Questions and Answers. In addition it also 
    /// calculates wether or not this group matches a given set of current answers.
    /// </para>
    /// <para>
    /// When determining if a window matches any of the Groups in <see cref="StaticData.NFRCGroups"/> the method
    /// <see cref="MatchesWindowsCurrentAnswers"/> is called against all <see cref="NFRCGroup2"/> object in that 
    /// collection.
    /// </para>
    /// </remarks>
    /// <param name="GroupName">The name of the new Group</param>
    /// <param name="Description">The description for this group or an empty string if it has none</param>
    /// <returns>A new instance of the <see cref="NFRCGroup2"/> object.</returns>
    /// <overloads>
    /// <para>There are several overloads for the constructor of this class:</para>
    /// <list type="bullet">
    ///     <item><description><see cref="NFRCGroup2"/> (no parameters) - The default constructor NFRCGroup2()</description></item>
    ///     <item><description><see cref="NFRCGroup2"/> (2) - The primary constructor NFRCGroup2(string, string)</description></item>
    ///     <item><description><see cref="NFRCGroup2"/> (3) - You can specify the group ID as well as the group name and 
    ///     description</description></item>
    /// </list>
    /// <para/> 
    /// <para>
    /// Typical NFRC files would have the following structure:
    /// </para>
    /// <code>
    /// &lt;NFRCGroups&gt;     (root level - this node must exist for OpenNFRCFilters to work)
    ///   &lt;NFRCGroup Name="Alum Clad Wood Window" Description="Clad Aluminum Window with Wood Interior"&gt;
    ///     &lt;Type Name="Base Material Type"&gt;
    ///       &lt;Answer Name="Clad Aluminum" /&gt;
    ///     &lt;/Type&gt;
    ///     &lt;Type Name="Base Material Type"&gt;
    ///       &lt;Answer Name="Wood or Pine" /&gt;
    ///     &lt;/Type&gt;
    ///   &lt;/NFRCGroup&gt;
    /// &lt;NFRCGroups&gt;
    /// </code>
    /// <para>
    /// When determining if the current answer (<see cref="Question.CurrentAnswer"/> matches the NFRCGroup2, the value
    /// object will test the <see cref="QuestionGroup.Name"/> the <see cref="Question.Name"/>, and the 
    /// <see cref="Answer.Name"/>.
    /// </para>
    /// <para>An NFRCGroup2 file can have multiple NFRCGroup2 elements, which can be stacked into each other to include other 
    /// Questions and Answers. In addition, the Answers can hold multiple values for the same <see cref="QuestionGroup"/>
    /// and <see cref="Question"/> forming <b>OR</b> conditions. For example, to include any window that has clad 
    /// aluminum, wood, OR pine as the material and a a multi-layer coating.
    /// </para>
    /// <code>
    /// &lt;NFRCGroups&gt;     (root level - this node must exist for OpenNFRCFilters to work)
    ///   &lt;NFRCGroup Name="Alum Clad Wood Window" Description="Clad Aluminum Window with Wood Interior"&gt;
    ///     &lt;Type Name="Base Material Type"&gt;
    ///       &lt;Answer Name="Clad Aluminum" /&gt;
    ///         &lt;Answer Name="Wood or Pine" /&gt;
    ///         &lt;Answer Name="Pine" /&gt;
    ///     &lt;/Type&gt;
    ///     &lt;Type Name="Frame/Glass Performance"&gt;
    ///       &lt;Answer Name="Multi" /&gt;
    ///     &lt;/Type&gt;
    ///   &lt;/NFRCGroup&gt;
    /// &lt;NFRCGroups&gt;
    /// </code>
    /// </overloads>
    /// <seealso cref="StaticData.NFRCGroups"/>
    /// <seealso cref="Question.CurrentAnswer"/>
    /// <seealso cref="QuestionGroup.Name"/>
    /// <seealso cref="Question.Name"/>
    /// <seealso cref="Answer.Name"/>
    public class NFRCGroup2
    {
        /// <summary>
        /// Constructs a new NFRCGroup2 with an ID of -1 and values of string.Empty for the 
        /// <see cref="GroupName"/> and <see cref="Description"/>
        /// </summary>
        /// <returns></returns>
        public NFRCGroup2() : this(-1, String.Empty, String.Empty) { }

            
        /// <summary>
        /// Constructs a new NFRCGroup2 with an ID of -1 and defined values for the 
        /// <see cref="GroupName"/> and <see cref="Description"/>
        /// </summary>
        /// <returns></returns>
        public NFRCGroup2( string GroupName, string Description ) : this(-1, GroupName, Description) { }

        
        /// <summary>
        /// Constructs a new NFRCGroup2 with the defined ID value, name, and description. This method is normally
        /// used by the business object to instantiate an NFRCGroup2 from its Serialized string.
        /// </summary>
        /// <returns></returns>
        public NFRCGroup2( int GroupID, string GroupName, string Description )
        {
            this.GroupID = GroupID;
            this.GroupName = GroupName;
            this.Description = Description;
            // This constructor leaves ChildNFRCGroups null; only the four-argument constructor
            // creates it.
            this.QandAs = new NFRCQAList();

        }

        /// <summary>
        /// Constructs a new NFRCGroup2 with the defined ID value, name, and description and assigns
        /// this group to the group listed in <paramref name="ParentGroupID"/>.
        /// This method is normally used by the business object to instantiate an 
        /// NFRCGroup2 from its Serialized string.
        /// </summary>
        /// <returns></returns>
        public NFRCGroup2( int GroupID, string GroupName, string Description, int ParentGroupID )
        {
            this.GroupID = GroupID;
            this.GroupName = GroupName;
            this.Description = Description;
            this.ParentGroupID = ParentGroupID;
            this.ChildNFRCGroups = new List<NFRCGroup2>();
            this.QandAs = new NFRCQAList();

        }

        /// <summary>
        /// -1 marks a group not yet stored, as IsNew checks.
        /// </summary>
        public int GroupID
        {
            get;
            set;
        }

        /// <summary>
        /// The <see cref="GroupName"/> property is the title for the group that will be shown in the combo box 
        /// on the main user interface.
        /// </summary>
        public string GroupName
        {
            get;
            set;
        }

        /// <summary>
        /// The <see cref="Description"/> property is a detailed description of this group. These are shown in the tip window
        /// which appears when the user hovers over the list item in the combo box of the user interface.
        /// </summary>
        public string Description
        {
            get;
            set;
        }

        /// <summary>
        /// Conditions tested by MatchesWindowsCurrentAnswers; every entry must hold for a match.
        /// </summary>
        public NFRCQAList QandAs
        {
            get;
            set;
        }

        /// <summary>
        /// The <see cref="ParentGroupID"/> property refers to a different NFRCGroup ID of a group that is stacked with this
        /// one. For example, you could create a group for "AW - Aluminum A Grade" and stack "Metal Meets Specs Reqts." on top
        /// of that group. In which case the <see cref="ParentGroupID"/> on the child group would point to the parent group.
        /// </summary>
        public int ParentGroupID
        {
            get;
            set;
        }

        /// <summary>
        /// The <see cref="ChildNFRCGroups"/> property returns a collection of any child groups that have been assigned to this group.
        /// </summary>
        public List<NFRCGroup2> ChildNFRCGroups
        {
            get;
            set;
        }

        #region Methods

        /// <summary>
        /// This method evaluates to check of this is a new object (<see cref="GroupID"/>==-1) or has been loaded from
        /// the database (has a corresponding GroupID greater than -1)
        /// </summary>
        /// <seealso cref="GroupID"/>
        public bool IsNew()
        {
            // -1 is the sentinel for a new group, set by the shorter constructors.
            return GroupID == -1;
        }


        /// <summary>
        /// This method evaluates to determine if the answers in the supplied collection match those in the 
        /// <see cref="QandAs"/> collection.
        /// </summary>
        /// <remarks>The method evaluates to default to positive match and will continue to test all answers
        /// in the <see cref="QandAs"/> collection to see if they match the corrisponding answers in the 
        /// <paramref name="SourceWindowQuestionGroupList"/>. If a single question group name, question name or
        /// answer name does not match then the method breaks out of the loop and returns false.
        /// </remarks>
        public bool MatchesWindowsCurrentAnswers(QuestionGroupList SourceWindowQuestionGroupList)
        {
            // Starts true so an empty QandAs list matches every window.
            bool IsMatch = true;
            foreach (NFRCQandA2 qa in QandAs)
            {
                // AND over all entries; any lookup returning null or a non-current answer ends the
                // loop with false.
                QuestionGroup qg = SourceWindowQuestionGroupList[qa.QuestionGroup];
                if (qg != null)
                {
                    Question q = qg.Questions[qa.Question];
                    if (q != null)
                    {
                        Answer a = q.Answers[qa.Answer];
                        // The answer named here must be the question's current answer.
                        if (a != null && a.Equals(q.CurrentAnswer))
                            continue;
                        else
                        {
                            IsMatch = false;
                            break;
                        }
                    }
                    else
                    {
                        IsMatch = false;
                        break;
                    }
                }
                else
                {
                    IsMatch = false;
                    break;
                }
            }

            return IsMatch;
        }
        #endregion
      
    }
    /// <summary>
    /// This object stores the question group name, question, and answer corrisponding to 
    /// a reference from the NFRC* tables 
    /// </summary>
    public class NFRCQandA2 : WELLERIABinarySerialization
    {
        /// <summary>
        /// Fields are readonly and instances are shared through the cache, so an instance must
        /// never be changed after creation.
        /// </summary>
        public readonly string Question;
        public readonly string QuestionGroup;
        public readonly string Answer;

        /// <summary>
		/// Constructs a new instance of the <see cref="NFRCQandA2"/>. The parameters should correspond
		/// with values from the NFRC file, they are used to test against the values in the end users
		/// question layout.
		/// </summary>
        private NFRCQandA2(string QuestionGroup, string Question, string Answer)
		{
            // Interning lets CacheComparer compare the three strings by reference; without it
            // equal text in different string objects would not match.
            this.QuestionGroup = String.Intern(QuestionGroup);
            this.Question = String.Intern(Question);
            this.Answer = String.Intern(Answer);
		}

       

        /// <summary>
        /// Returns the cached instance for the same three strings, so equal triples share one
        /// object.
        /// </summary>
        public static NFRCQandA2 Create(string QuestionGroup, string Question, string Answer)
        {
            return GetValueForKey(new NFRCQandA2(QuestionGroup, Question, Answer));
        }


        private class CacheComparer : IEqualityComparer<NFRCQandA2>
        {
            #region IEqualityComparer<NFRCQandA2> Members

            public bool Equals(NFRCQandA2 x, NFRCQandA2 y)
            {
                // Reference equality is valid only because the constructor interns all three
                // strings.
                return ((Object.ReferenceEquals(x.Answer, y.Answer) && Object.ReferenceEquals(x.Question, y.Question))
                    && Object.ReferenceEquals(x.QuestionGroup, y.QuestionGroup));
            }

            public int GetHashCode(NFRCQandA2 obj)
            {
                // Hash of the joined text; equal interned strings give equal hashes, keeping it
                // consistent with Equals.
                return (obj.QuestionGroup + obj.Question + obj.Answer).GetHashCode();
            }

            #endregion
        }

        /// <summary>
        /// Static cache shared by the whole process; entries are never removed, and access has no
        /// lock.
        /// </summary>
        private static Dictionary<NFRCQandA2, NFRCQandA2> m_oCache = new Dictionary<NFRCQandA2, NFRCQandA2>(new CacheComparer());

        /// <summary>
        /// Returns the existing instance when one matches, otherwise stores and returns the key
        /// itself.
        /// </summary>
        private static NFRCQandA2 GetValueForKey(NFRCQandA2 key)
        {
            //if the loaded instance marches an existing instance return the existing instance
            NFRCQandA2 newValue;
            if (!m_oCache.TryGetValue(key, out newValue))
            {
                newValue = key;

                //otherwise add the newly loaded instance to the existing collection.
                m_oCache.Add(newValue, newValue);
            }

            return newValue;
        }

        /// <summary>
        /// Write order QuestionGroup, Question, Answer must match the read order in
        /// LoadSerialization.
        /// </summary>
        protected override byte[] GetBinarySerialization(WebCommon.SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(this.QuestionGroup);
            writer.WriteOptimized(this.Question);
            writer.WriteOptimized(this.Answer);
            return WebCommon.SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Fields are readonly and instances come from the cache, so loading into an existing
        /// instance is not supported.
        /// </summary>
        protected override void LoadBinarySerialization(WebCommon.SerializationReader reader, bool CalledFromParent)
        {
            throw new NotImplementedException("Please use static LoadSerialization method to instanciate this class from serialization.");
        }

        public static NFRCQandA2 LoadSerialization(WebCommon.SerializationReader reader, bool CalledFromParent)
        {
            // Reads in the same order as GetBinarySerialization writes.
            NFRCQandA2 temp = new NFRCQandA2(
                String.Intern(reader.ReadOptimizedString()),
                String.Intern(reader.ReadOptimizedString()),
                String.Intern(reader.ReadOptimizedString())
                );

            // Only a top-level load closes the reader; a parent call leaves it open for the
            // remaining data.
            if (!(CalledFromParent))
                reader.Close();

            // Returns the shared cached instance when the same triple was already loaded.
            return GetValueForKey(temp);

        }

        /// <summary>
        /// Defaults to CalledFromParent true, so this overload never closes the reader.
        /// </summary>
        public static NFRCQandA2 LoadSerialization(WebCommon.SerializationReader reader)
        {
            return LoadSerialization(reader, true);
        }

        
    }

    /// <summary>
    /// Defines the values for a particular NFRC group. All 
    /// </summary>
    public class NFRCValue2 : WELLERIABinarySerializationWithKey
    {
		/// <summary>
		/// Creates a new instance of the <see cref="NFRCValue2"/> object with the given values.
		/// </summary>
        public static NFRCValue2 Create(int groupID, float uFactor, float CR, float SHGG, float VT, float AL, string extraFields, string cpd)
        {
            // Values come in only through Create or deserialization because the setters are
            // private.
            return new NFRCValue2()
            {
                GroupID = groupID,
                UFactor = uFactor, 
                CR = CR, 
                SHGC = SHGG, 
                VT = VT, 
                AL = AL, 
                ExtraFields = extraFields, 
                CPD = cpd
            };

        }

        /// <summary>
        /// -1 and empty strings mark unset values until Create or loading fills them.
        /// </summary>
        private NFRCValue2()
		{
			GroupID = -1;
			UFactor = -1.0F;
			CR = -1.0F;
			SHGC = -1.0F;
			VT = -1.0F;
			AL = -1.0F;

			ExtraFields = String.Empty;
			CPD = String.Empty;
		}

        /// <summary>
        /// Compares all fields; the float fields use exact equality.
        /// </summary>
        private class CacheComparer : IEqualityComparer<NFRCValue2>
        {
            #region IEqualityComparer<NFRCValue2> Members

            public bool Equals(NFRCValue2 x, NFRCValue2 y)
            {
                return x.GroupID == y.GroupID &&
                    x.UFactor == y.UFactor &&
                    x.CR == y.CR &&
                    x.SHGC == y.SHGC &&
                    x.VT == y.VT &&
                    x.AL == y.AL &&
                    string.Equals(x.ExtraFields, y.ExtraFields) &&
                    string.Equals(x.CPD, y.CPD);
            }

            public int GetHashCode(NFRCValue2 obj)
            {
                // Fields are joined with ':' so equal values give equal text and equal hashes.
                return ((obj.GroupID.ToString() + ":" + obj.UFactor.ToString() + ":" + obj.CR.ToString()
                    + ":" + obj.SHGC.ToString() + ":" + obj.VT.ToString() + ":" + obj.AL.ToString()
                    + ":" + obj.ExtraFields + obj.CPD)
                    .GetHashCode());
            }

            #endregion
        }

        /// <summary>
        /// Declared but not used by any code shown here.
        /// </summary>
        private static Dictionary<NFRCValue2, NFRCValue2> m_oCache = new Dictionary<NFRCValue2, NFRCValue2>(new CacheComparer());
        
        /// <summary>
        /// Gets or sets the value of the associated NFRC group id.
        /// </summary>
        public int GroupID
        {
            get;
            private set;
        }


        /// <summary>
        /// Gets or sets the U factor for the associated NFRC group.
        /// </summary>
        public float UFactor
        {
            get;
            private set;
        }


        /// <summary>
        /// Gets or sets the CR value for this NFRC group.
        /// </summary>
        public float CR
        {
            get;
            private set;
        }


        /// <summary>
        /// Gets or sets the solar heat gain for this NFRC group.
        /// </summary>
        public float SHGC
        {
            get;
            private set;
        }

        /// <summary>
        /// Gets or sets the visible trascense for this NFRC group.
        /// </summary>
        public float VT
        {
            get;
            private set;
        }


        /// <summary>
        /// Gets or sets the air leakage for this NFRC group.
        /// </summary>
        public float AL
        {
            get;
            private set;
        }

        /// <summary>
        /// Gets or sets the extra fields entered in the crypto code.
        /// </summary>
        public string ExtraFields
        {
            get;
            private set;
        }

        /// <summary>
        /// Gets or sets the code provided by NFRC for cross verification of this code
        /// </summary>
        public string CPD
        {
            get;
            private set;
        }

        /// <summary>
        /// Keyed by GroupID, so two values with the same group share a key.
        /// </summary>
        public override object Key
        {
	        get
	        {
		        return this.GroupID;
	        }
        }

        /// <summary>
        /// Field order here must match LoadBinarySerialization; floats are written at full size.
        /// </summary>
        protected override byte[] GetBinarySerialization(WebCommon.SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(this.GroupID);
            writer.Write(this.UFactor);
            writer.Write(this.CR);
            writer.Write(this.SHGC);
            writer.Write(this.VT);
            writer.Write(this.AL);
            writer.WriteOptimized(this.ExtraFields);
            writer.WriteOptimized(this.CPD);
            return WebCommon.SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(WebCommon.SerializationReader reader, bool CalledFromParent)
        {
            // Reads in the exact order GetBinarySerialization writes.
            this.GroupID = reader.ReadOptimizedInt32();
            this.UFactor = reader.ReadSingle();
            this.CR = reader.ReadSingle();
            this.SHGC = reader.ReadSingle();
            this.VT = reader.ReadSingle();
            this.AL = reader.ReadSingle();
            this.ExtraFields = reader.ReadOptimizedString();
            this.CPD = reader.ReadOptimizedString();

            // Only a top-level load closes the reader.
            if (!CalledFromParent)
                reader.Close();
        }

        public static NFRCValue2 LoadSerialization(WebCommon.SerializationReader reader, bool CalledFromParent)
        {
            NFRCValue2 data = new NFRCValue2();
            data.LoadBinarySerialization(reader, CalledFromParent);
            return data;
        }
        public static NFRCValue2 LoadSerialization(WebCommon.SerializationReader reader)
        {
            NFRCValue2 data = new NFRCValue2();
            data.LoadBinarySerialization(reader);
            return data;
        }
        
    }
    /// <summary>
    /// Dictionary keyed by GroupID holding NFRCValue2 entries.
    /// </summary>
    public class NFRCValueList : WELLERIABinarySerializationDictionary<int, NFRCValue2>
    {
        public NFRCValueList() : base() { }

        protected override short BinarySerializeVersion
        {
            get { return 1; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(NFRCValue2); }
        }

        protected override void LoadBinarySerialization(WebCommon.SerializationReader reader, bool CalledFromParent)
        {
            // The stored version must equal 1 or loading fails before any element is read.
            if (reader.ReadOptimizedInt16() != this.BinarySerializeVersion)
                throw new Exception(WebCommon.SerializationReader.GetVersionMismatchMessage());

            int elementCount = reader.ReadOptimizedInt32();
            for (int i = 0; i < elementCount; i++)
            {
                // Each element is read without closing the shared reader.
                NFRCValue2 temp = NFRCValue2.LoadSerialization(reader);
                // On a duplicate GroupID the first value read is kept and later ones are dropped.
                if (!ContainsKey(temp.GroupID))
                    base.Add(temp.GroupID, temp);

            }

            if (!CalledFromParent)
                reader.Close();
        }

        public static NFRCValueList LoadSerialization(byte[] data)
        {
            NFRCValueList temp = new NFRCValueList();
            temp.LoadBinarySerialization(data);
            return temp;
        }
    }
    /// <summary>
    /// Ordered list of QandA conditions; duplicates are kept.
    /// </summary>
    public class NFRCQAList : WELLERIABinarySerializationList<NFRCQandA2>
    {
        public NFRCQAList()
        {
        }

        protected override short BinarySerializeVersion
        {
            get { return 1; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(NFRCQandA2); }
        }

        protected override void LoadBinarySerialization(WebCommon.SerializationReader reader, bool CalledFromParent)
        {
            // The stored version must equal 1 or loading fails.
            if (reader.ReadOptimizedInt16() != BinarySerializeVersion)
                throw new Exception(WebCommon.SerializationReader.GetVersionMismatchMessage());

            int elementCount = reader.ReadOptimizedInt32();
            for (int i = 0; i < elementCount; i++)
            {
                // Each element is read without closing the shared reader, and equal triples
                // resolve to one cached instance.
                NFRCQandA2 temp = NFRCQandA2.LoadSerialization(reader);
                this.Add(temp);
            }
            if (!CalledFromParent)
                reader.Close();
        }

        public static NFRCQAList LoadSerialization(byte[] data)
        {
            NFRCQAList temp = new NFRCQAList();
            temp.LoadBinarySerialization(data);
            return temp;
        }

        public NFRCQAList(IEnumerable<NFRCQandA2> values) : base(values)
        {
            
        }

    }

}
