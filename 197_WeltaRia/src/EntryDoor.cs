using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Linq;
using ZALDETIA.CommonLibrary;
using WeltaRia.ClassLibraryResource;

namespace WeltaRia
{
    /// <summary>
    /// A definition of the slab used in entry door.
    /// </summary>
    [SuppressMessage("Microsoft.Maintainability", "CA1506:AvoidExcessiveClassCoupling", Justification = "An unfortunate but complex object.")]
    public class EntryDoorSlabDefinition
    {
        /// <summary>
        /// Gets or sets the unique identifier.
        /// </summary>
        /// <value>The unique identifier.</value>
        public int ID { get; set; }

        /// <summary>
        /// Gets or sets the name.
        /// </summary>
        /// <value>The name.</value>
        public string Name { get; set; }

        /// <summary>
        /// Gets or sets a value indicating whether the entry door definition group is valid.
        /// </summary>
        /// <value>True if the group is valid; otherwise false.</value>
        [Obsolete("The Valid flag was never implemented and no longer exists in the database.", true)]
        public bool Valid { get; set; }

        /// <summary>
        /// Gets or sets the call width.
        /// </summary>
        /// <value>The call width.</value>
        public Answer CallWidth { get; set; }

        /// <summary>
        /// Gets or sets the call height.
        /// </summary>
        /// <value>The call height.</value>
        public Answer CallHeight { get; set; }

        /// <summary>
        /// Gets or sets the name of the image file.
        /// </summary>
        /// <value>The name of the image file.</value>
        public string ImageFileName { get; set; }

        /// <summary>
        /// Gets or sets the questions answers.
        /// </summary>
        /// <value>The questions answers.</value>
        public GenericQuestionToAnswerList QuestionsAnswers { get; set; }

        /// <summary>
        /// Gets or sets the list of Glass Questions and Answers.
        /// </summary>
        /// <value>The glass questions answers.</value>
        public GenericQuestionToAnswerList GlassQuestionsAnswers { get; set; }

        /// <summary>
        /// Initializes a new instance of the <see cref="EntryDoorSlabDefinition" /> class.
        /// </summary>
        public EntryDoorSlabDefinition()
            : this(-1, string.Empty, new Answer(), new Answer(), string.Empty, new GenericQuestionToAnswerList(), new GenericQuestionToAnswerList())
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="EntryDoorSlabDefinition"/> class.
        /// DEPRECATED: please use EntryDoorSlabDefinition(int iID, string sName, Answer oCW, Answer oCH, string sImageFileName, GenericQuestionToAnswerList lsQA, GenericQuestionToAnswerList lsGlassQA) for all new implementations.
        /// </summary>
        /// <param name="iID">The unique identifier.</param>
        /// <param name="sName">Name of the s.</param>
        /// <param name="bValid">if set to <c>true</c> [b valid].</param>
        /// <param name="oCW">The call width.</param>
        /// <param name="oCH">The call height.</param>
        /// <param name="sImageFileName">Name of the image file.</param>
        /// <param name="lsQA">The list of questions and answers.</param>
        /// <param name="lsGlassQA">The list of glass questions and answers.</param>
        [SuppressMessage("Microsoft.Design", "CA1062:Validate arguments of public methods", MessageId = "3", Justification = "It's deprecated, so we are hacking a bit here.")]
        [SuppressMessage("Microsoft.Design", "CA1062:Validate arguments of public methods", MessageId = "6", Justification = "It's deprecated, so we are hacking a bit here.")]
        [SuppressMessage("Microsoft.Design", "CA1062:Validate arguments of public methods", MessageId = "2", Justification = "It's deprecated, so we are hacking a bit here.")]
        [SuppressMessage("Microsoft.Design", "CA1062:Validate arguments of public methods", MessageId = "4", Justification = "It's deprecated, so we are hacking a bit here.")]
        [SuppressMessage("Microsoft.Design", "CA1062:Validate arguments of public methods", MessageId = "5", Justification = "It's deprecated, so we are hacking a bit here.")]
        [SuppressMessage("Microsoft.Design", "CA1062:Validate arguments of public methods", MessageId = "1", Justification = "It's deprecated, so we are hacking a bit here.")]
        [Obsolete("The Valid flag was never implemented and no longer exists in the database.", true)]
        public EntryDoorSlabDefinition(int iID, string sName, bool bValid, Answer oCW, Answer oCH, string sImageFileName, GenericQuestionToAnswerList lsQA, GenericQuestionToAnswerList lsGlassQA)
            : this(iID, sName, oCW, oCH, sImageFileName, lsQA, lsGlassQA)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="EntryDoorSlabDefinition"/> class.
        /// </summary>
        /// <param name="iID">The unique identifier.</param>
        /// <param name="sName">Name of the s.</param>
        /// <param name="oCW">The call width.</param>
        /// <param name="oCH">The call height.</param>
        /// <param name="sImageFileName">Name of the image file.</param>
        /// <param name="lsQA">The list of questions and answers.</param>
        /// <param name="lsGlassQA">The list of glass questions and answers.</param>
        [SuppressMessage("Microsoft.Design", "CA1062:Validate arguments of public methods", MessageId = "6", Justification = "The compiler thinks lsGlassQA can be null as it's in a list with the other public parameters, but it will not actually ever be so it's fine."), 
        SuppressMessage("Microsoft.Design", "CA1062:Validate arguments of public methods", MessageId = "2", Justification = "The compiler thinks oCW can be null as it's in a list with the other public parameters, but it will not actually ever be so it's fine."), 
        SuppressMessage("Microsoft.Design", "CA1062:Validate arguments of public methods", MessageId = "3", Justification = "The compiler thinks oCH can be null as it's in a list with the other public parameters, but it will not actually ever be so it's fine."), 
        SuppressMessage("Microsoft.Design", "CA1062:Validate arguments of public methods", MessageId = "4", Justification = "The compiler thinks lsQA can be null as it's in a list with the other public parameters, but it will not actually ever be so it's fine."), 
        SuppressMessage("Microsoft.Design", "CA1062:Validate arguments of public methods", MessageId = "5", Justification = "The compiler thinks sImageFileName can be null as it's in a list with the other public parameters, but it will not actually ever be so it's fine."), 
        SuppressMessage("Microsoft.Design", "CA1062:Validate arguments of public methods", MessageId = "1", Justification = "The compiler thinks sName can be null as it's in a list with the other public parameters, but it will not actually ever be so it's fine.")]
        public EntryDoorSlabDefinition(int iID, string sName, Answer oCW, Answer oCH, string sImageFileName, GenericQuestionToAnswerList lsQA, GenericQuestionToAnswerList lsGlassQA)
        {
            // The references are stored as given, with no null checks and no copies. The lists
            // passed in stay shared with the caller until Clone is used.
            ID = iID;
            Name = sName;
            CallWidth = oCW;
            CallHeight = oCH;
            ImageFileName = sImageFileName;
            QuestionsAnswers = lsQA;
            GlassQuestionsAnswers = lsGlassQA;
        }

        /// <summary>
        /// Clones this instance.
        /// </summary>
        /// <returns>An exact duplicate of this instance.</returns>
        [SuppressMessage("Microsoft.Design", "CA1062:Validate arguments of public methods", MessageId = "0", Justification = "The compiler thinks CallHeight can be null as it's in a list with the other public parameters, but it will not actually ever be so it's fine."), 
        SuppressMessage("Microsoft.Design", "CA1062:Validate arguments of public methods", MessageId = "1", Justification = "The compiler thinks CallWidth can be null as it's in a list with the other public parameters, but it will not actually ever be so it's fine."), 
        SuppressMessage("Microsoft.Design", "CA1062:Validate arguments of public methods", MessageId = "2", Justification = "The compiler thinks GlassQuestionsAnswers can be null as it's in a list with the other public parameters, but it will not actually ever be so it's fine."), 
        SuppressMessage("Microsoft.Design", "CA1062:Validate arguments of public methods", MessageId = "3", Justification = "The compiler thinks Name can be null as it's in a list with the other public parameters, but it will not actually ever be so it's fine."), 
        SuppressMessage("Microsoft.Design", "CA1062:Validate arguments of public methods", MessageId = "4", Justification = "The compiler thinks QuestionsAnswers can be null as it's in a list with the other public parameters, but it will not actually ever be so it's fine.")]
        public EntryDoorSlabDefinition Clone()
        {
            // This copy requires CallHeight, CallWidth and both question/answer lists to be
            // non-null, or it throws NullReferenceException. The answers are copied through
            // Answer.Clone and the lists through their own Clone, so editing the copy's lists does
            // not reach this instance.
            return new EntryDoorSlabDefinition
            {
                CallHeight = (Answer)CallHeight.Clone(),
                CallWidth = (Answer)CallWidth.Clone(),
                GlassQuestionsAnswers = GlassQuestionsAnswers.Clone(),
                ID = ID,
                ImageFileName = ImageFileName,
                Name = Name,
                QuestionsAnswers = QuestionsAnswers.Clone()
            };
        }

        /// <summary>
        /// Returns a <see cref="T:System.String" /> that represents this instance.
        /// </summary>
        /// <returns>
        /// A <see cref="T:System.String" /> that represents this instance.
        /// </returns>
        public override string ToString()
        {
            // This returns null if Name was set to null. The parameterless constructor starts it
            // as an empty string.
            return Name;
        }
    }
    
    /// <summary>
    /// A list of entry door slab definitions with helper methods.
    /// </summary>
    public class EntryDoorSlabDefinitionList : List<EntryDoorSlabDefinition>
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="EntryDoorSlabDefinitionList"/> class that is empty and has the default initial capacity.
        /// </summary>
        public EntryDoorSlabDefinitionList()
        { }

        /// <summary>
        /// Initializes a new instance of the <see cref="EntryDoorSlabDefinitionList"/> class that is empty and has the specified initial capacity.
        /// </summary>
        /// <param name="capacity">The number of elements that the new list can initially store.</param>
        public EntryDoorSlabDefinitionList(int capacity)
            : base(capacity)
        { }

        /// <summary>
        /// Initializes a new instance of the <see cref="EntryDoorSlabDefinitionList"/> class that contains elements copied from the specified collection and has sufficient capacity to accommodate the number of elements copied.
        /// </summary>
        /// <param name="collection">The collection whose elements are copied to the new list.</param>
        /// <exception cref="T:System.ArgumentNullException">
        /// 	<paramref name="collection"/> is null.</exception>
        public EntryDoorSlabDefinitionList(IEnumerable<EntryDoorSlabDefinition> collection)
            : base(collection)
        { }

        /// <summary>
        /// Clones this instance.
        /// </summary>
        /// <returns>An exact duplicate of this instance.</returns>
        public EntryDoorSlabDefinitionList Clone()
        {
            // Each definition is cloned, so the new list shares no slab definition instances with
            // this one.
            EntryDoorSlabDefinitionList newList = new EntryDoorSlabDefinitionList();
            foreach (EntryDoorSlabDefinition cur in this)
            {
                newList.Add(cur.Clone());
            }
            return newList;
        }

        /// <summary>
        /// Gets the answers for a given question.
        /// </summary>
        /// <param name="QuestionID"><see cref="Guid"/> of the question whose related answers to retrieve.</param>
        /// <returns>A list of the distinct IDs of the related answers.</returns>
        public List<Guid> GetAnswersForQuestion(Guid QuestionID)
        {
            // The Contains check keeps the first-seen order and drops repeats. The cost grows with
            // the square of the number of distinct answers, and every definition's
            // QuestionsAnswers must be non-null.
            List<Guid> m_sAnswers = new List<Guid>();
            foreach (EntryDoorSlabDefinition item in this)
            {
                // Only QuestionsAnswers is searched here. GlassQuestionsAnswers is not, unlike
                // GetByQuestionAnswer below.
                foreach (GenericQuestionToAnswer GQTA in item.QuestionsAnswers.GetByQuestion(QuestionID))
                {
                    if (!m_sAnswers.Contains(GQTA.AnswerID))
                    {
                        m_sAnswers.Add(GQTA.AnswerID);
                    }
                }
            }

            return m_sAnswers;
        }

        /// <summary>
        /// Gets a list of entry door slab definitions by question and answer ids.
        /// </summary>
        /// <param name="QuestionID">ID of the question.</param>
        /// <param name="AnswerID">ID of the answer.</param>
        /// <returns>A list of entry door slab definitions whose QuestionID/AnswerID pair exists in the QuestionsAnswers property.</returns>
        public EntryDoorSlabDefinitionList GetByQuestionAnswer(Guid QuestionID, Guid AnswerID)
        {
            // A definition matches when the pair appears in either its general list or its glass
            // list. The result holds the same definition instances, not clones, and is empty when
            // nothing matches.
            return new EntryDoorSlabDefinitionList(this.Where(def =>
                def.QuestionsAnswers.Contains(QuestionID, AnswerID) || def.GlassQuestionsAnswers.Contains(QuestionID, AnswerID)));
        }

        /// <summary>
        /// Gets the available glass answers for the slab definitions in the list.
        /// </summary>
        /// <returns>A list of available glass answer IDs.</returns>
        public List<Guid> GetAvailableGlassAnswers()
        {
            // Only answer IDs are gathered; the question ID of each glass link is ignored. An
            // answer linked under two different glass questions therefore appears once.
            return this.SelectMany(slabDef => slabDef.GlassQuestionsAnswers)
                .Select(item => item.AnswerID)
                .Distinct()
                .ToList();
        }
    }

    /// <summary>
    /// Configures the slab glass's offsets.
    /// </summary>
    public class EntryDoorSlabGlassOffsetGroup
    {
        /// <summary>
        /// Get or sets the unique identifier.
        /// </summary>
        /// <value>The unique identifier.</value>
        public int ID { get; set; }
        
        /// <summary>
        /// Gets or sets the name.
        /// </summary>
        /// <value>The name.</value>
        public string Name { get; set; }

        /// <summary>
        /// Gets or sets the offsets.
        /// </summary>
        /// <value>The offsets.</value>
        public EntryDoorSlabGlassOffsetList Offsets { get; set; }

        /// <summary>
        /// Gets or sets the cases.
        /// </summary>
        /// <value>The cases.</value>
        public EntryDoorSlabGlassOffsetCaseList Cases { get; set; }

        /// <summary>
        /// Gets or sets the daylight opening offsets.
        /// </summary>
        /// <value>The daylight opening offsets.</value>
        public EntryDoorDaylightOpeningOffsetList DaylightOpeningOffsets { get; set; }

        /// <summary>
        /// Initializes a new instance of the <see cref="EntryDoorSlabGlassOffsetGroup"/> class.
        /// </summary>
        public EntryDoorSlabGlassOffsetGroup() : this(-1, string.Empty)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="EntryDoorSlabGlassOffsetGroup"/> class.
        /// </summary>
        /// <param name="iID">The unique identifier.</param>
        /// <param name="sName">Name of the s.</param>
        public EntryDoorSlabGlassOffsetGroup(int iID, string sName)
        {
            // The child lists are created here, so a group built by either constructor never
            // starts with a null list.
            ID = iID;
            Name = sName;
            Offsets = new EntryDoorSlabGlassOffsetList();
            Cases = new EntryDoorSlabGlassOffsetCaseList();
            DaylightOpeningOffsets = new EntryDoorDaylightOpeningOffsetList();
        }

        /// <summary>
        /// Clones this instance.
        /// </summary>
        /// <returns>An exact duplicate of this instance.</returns>
        [SuppressMessage("Microsoft.Design", "CA1062:Validate arguments of public methods", MessageId = "2", Justification = "The compiler thinks Cases can be null as it's in a list with the other public parameters, but it will not actually ever be so it's fine."), 
        SuppressMessage("Microsoft.Design", "CA1062:Validate arguments of public methods", MessageId = "3", Justification = "The compiler thinks DaylightOpeningOffsets can be null as it's in a list with the other public parameters, but it will not actually ever be so it's fine."), 
        SuppressMessage("Microsoft.Design", "CA1062:Validate arguments of public methods", MessageId = "1", Justification = "The compiler thinks Name can be null as it's in a list with the other public parameters, but it will not actually ever be so it's fine."), 
        SuppressMessage("Microsoft.Design", "CA1062:Validate arguments of public methods", MessageId = "4", Justification = "The compiler thinks Offsets can be null as it's in a list with the other public parameters, but it will not actually ever be so it's fine.")]
        public EntryDoorSlabGlassOffsetGroup Clone()
        {
            // The parameterless constructor's empty lists are replaced by clones of this group's
            // lists. The copy shares no offsets, cases or daylight offsets with this group.
            return new EntryDoorSlabGlassOffsetGroup
            {
                ID = this.ID,
                Name = this.Name,
                Offsets = this.Offsets.Clone(),
                Cases = this.Cases.Clone(),
                DaylightOpeningOffsets = this.DaylightOpeningOffsets.Clone()
            };
        }
    }

    /// <summary>
    /// A list of EntryDoorSlabGlassOffsetGroup objects.
    /// </summary>
    public class EntryDoorSlabGlassOffsetGroupList : List<EntryDoorSlabGlassOffsetGroup>
    {
        /// <summary>
        /// Clones this instance.
        /// </summary>
        /// <returns>An exact duplicate of this instance.</returns>
        public EntryDoorSlabGlassOffsetGroupList Clone()
        {
            // Each group is cloned, so the new list shares no group instances with this one.
            EntryDoorSlabGlassOffsetGroupList lsNew = new EntryDoorSlabGlassOffsetGroupList();
            foreach (EntryDoorSlabGlassOffsetGroup cur in this)
            {
                lsNew.Add(cur.Clone());
            }

            return lsNew;
        }
    }

    /// <summary>
    /// Describes an offset used when positioning slab glass.
    /// </summary>
    public class EntryDoorSlabGlassOffset
    {
        /// <summary>
        /// Gets or sets the group unique identifier.
        /// </summary>
        /// <value>The group unique identifier.</value>
        public int GroupID { get; set; }

        /// <summary>
        /// Gets or sets the order.
        /// </summary>
        /// <value>The order.</value>
        public int Order { get; set; }

        /// <summary>
        /// Gets or sets a value indicating whether [center X or Y].
        /// </summary>
        /// <value><c>true</c> if [center X or Y]; otherwise, <c>false</c>.</value>
        public bool CenterX { get; set; }

        /// <summary>
        /// Gets or sets the X offset.
        /// </summary>
        /// <value>The X offset.</value>
        public float X { get; set; }

        /// <summary>
        /// Gets or sets the Y offset.
        /// </summary>
        /// <value>The Y offset.</value>
        public float Y { get; set; }

        /// <summary>
        /// Initializes a new instance of the <see cref="EntryDoorSlabGlassOffset"/> class.
        /// </summary>
        public EntryDoorSlabGlassOffset()
            : this(-1, -1, false, 0.0F, 0.0F)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="EntryDoorSlabGlassOffset"/> class.
        /// </summary>
        /// <param name="iGroupID">The group unique identifier.</param>
        /// <param name="iOrder">The offset order.</param>
        /// <param name="bCenterX">if set to <c>true</c> [center X].</param>
        /// <param name="fX">The X offset.</param>
        /// <param name="fY">The Y offset.</param>
        public EntryDoorSlabGlassOffset(int iGroupID, int iOrder, bool bCenterX, float fX, float fY)
        {
            GroupID = iGroupID;
            Order = iOrder;
            CenterX = bCenterX;
            X = fX;
            Y = fY;
        }

        /// <summary>
        /// Clones this instance.
        /// </summary>
        /// <returns>An exact duplicate of this instance.</returns>
        public EntryDoorSlabGlassOffset Clone()
        {
            // Every member is a value type, so this member-wise copy is fully independent of the
            // original.
            return new EntryDoorSlabGlassOffset
            {
                CenterX = this.CenterX,
                GroupID = this.GroupID,
                Order = this.Order,
                X = this.X,
                Y = this.Y
            };
        }
    }

    /// <summary>
    /// A list of EntryDoorSlabGlassOffset objects.
    /// </summary>
    public class EntryDoorSlabGlassOffsetList : List<EntryDoorSlabGlassOffset>
    {
        /// <summary>
        /// Clones this instance.
        /// </summary>
        /// <returns>An exact duplicate of this instance.</returns>
        public EntryDoorSlabGlassOffsetList Clone()
        {
            // Each offset is cloned, so edits to the copy do not affect this list.
            EntryDoorSlabGlassOffsetList newList = new EntryDoorSlabGlassOffsetList();

            foreach (EntryDoorSlabGlassOffset cur in this)
            {
                newList.Add(cur.Clone());
            }

            return newList;
        }
    }

    /// <summary>
    /// Configures the offsets of slab glass for a given glass and slab.
    /// </summary>
    public class EntryDoorSlabGlassOffsetCase
    {
        /// <summary>
        /// Gets or sets the slab definition.
        /// </summary>
        /// <value>The slab definition.</value>
        public EntryDoorSlabDefinition SlabDefinition { get; set; }

        /// <summary>
        /// Gets or sets the glass answer.
        /// </summary>
        /// <value>The glass answer.</value>
        public Answer GlassAnswer { get; set; }

        /// <summary>
        /// Initializes a new instance of the <see cref="EntryDoorSlabGlassOffsetCase"/> class.
        /// </summary>
        public EntryDoorSlabGlassOffsetCase()
            : this(new EntryDoorSlabDefinition(), new Answer())
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="EntryDoorSlabGlassOffsetCase"/> class.
        /// </summary>
        /// <param name="Definition">The definition.</param>
        /// <param name="Answer">The answer.</param>
        public EntryDoorSlabGlassOffsetCase(EntryDoorSlabDefinition Definition, Answer Answer)
        {
            // The references are stored as given. The parameterless constructor passes fresh
            // objects, so neither property is null by default.
            GlassAnswer = Answer;
            SlabDefinition = Definition;
        }

        /// <summary>
        /// Clones this instance.
        /// </summary>
        /// <returns>An exact duplicate of this instance.</returns>
        [SuppressMessage("Microsoft.Design", "CA1062:Validate arguments of public methods",
            Justification = "The compiler thinks (GlassAnswer & SlabDefinition) can be null as it's in a list with the other public parameters, but it will not actually ever be so it's fine.")]
        public EntryDoorSlabGlassOffsetCase Clone()
        {
            // Both the glass answer and the slab definition must be non-null. The slab definition
            // clone includes its question/answer lists, so two cases pointing at the same
            // definition get separate copies of it.
            return new EntryDoorSlabGlassOffsetCase
            {
                GlassAnswer = (Answer)GlassAnswer.Clone(),
                SlabDefinition = SlabDefinition.Clone()
            };
        }
    }

    /// <summary>
    /// A list of EntryDoorSlabGlassOffsetCase objects.
    /// </summary>
    public class EntryDoorSlabGlassOffsetCaseList : List<EntryDoorSlabGlassOffsetCase>
    {
        /// <summary>
        /// Clones this instance.
        /// </summary>
        /// <returns>An exact duplicate of this instance.</returns>
        public EntryDoorSlabGlassOffsetCaseList Clone()
        {
            // Each case is cloned, which also clones the slab definition inside it.
            EntryDoorSlabGlassOffsetCaseList lsNew = new EntryDoorSlabGlassOffsetCaseList();

            foreach (EntryDoorSlabGlassOffsetCase cur in this)
            {
                lsNew.Add(cur.Clone());
            }

            return lsNew;
        }
    }

    /// <summary>
    /// Configures daylight opening offsets for entry door slabs (i.e. sidelights and transoms).
    /// </summary>
    public class EntryDoorDaylightOpeningOffset
    {
        /// <summary>
        /// Gets or sets the unique identifier.
        /// </summary>
        /// <value>
        /// The unique identifier.
        /// </value>
        public int ID { get; set; }

        /// <summary>
        /// Gets or sets the group unique identifier.
        /// </summary>
        /// <value>
        /// The group unique identifier.
        /// </value>
        public int GroupID { get; set; }
        
        /// <summary>
        /// Gets or sets the type of the daylight opening offset.
        /// </summary>
        /// <value>
        /// The type of the daylight opening offset.
        /// </value>
        public DaylightOpeningOffsetType OffsetType { get; set; }
        
        /// <summary>
        /// Gets or sets the daylight opening offset value.
        /// </summary>
        /// <value>
        /// The daylight opening offset value.
        /// </value>
        public float OffsetValue { get; set; }

        /// <summary>
        /// Clones this instance.
        /// </summary>
        /// <returns>An exact duplicate of this instance.</returns>
        public EntryDoorDaylightOpeningOffset Clone()
        {
            // OffsetType is copied as the same value or reference, not cloned.
            return new EntryDoorDaylightOpeningOffset
            {
                ID = ID,
                GroupID = GroupID,
                OffsetType = OffsetType,
                OffsetValue = OffsetValue
            };
        }
    }
    
    /// <summary>
    /// A list of EntryDoorDaylightOpeningOffset objects.
    /// </summary>
    public class EntryDoorDaylightOpeningOffsetList : List<EntryDoorDaylightOpeningOffset>
    {
        /// <summary>
        /// Clones this instance.
        /// </summary>
        /// <returns>An exact duplicate of this instance.</returns>
        public EntryDoorDaylightOpeningOffsetList Clone()
        {
            // Each daylight offset is cloned, so the copy is independent of this list.
            var newList = new EntryDoorDaylightOpeningOffsetList();

            foreach (var item in this)
            {
                newList.Add(item.Clone());
            }

            return newList;
        }
    }

    /// <summary>
    /// Describes a generic question-to-answer relationship.
    /// </summary>
    public class GenericQuestionToAnswer : IEquatable<GenericQuestionToAnswer>
    {
        /// <summary>
        /// Gets or sets the question unique identifier.
        /// </summary>
        /// <value>The question unique identifier.</value>
        public Guid QuestionID { get; set; }

        /// <summary>
        /// Gets or sets the answer unique identifier.
        /// </summary>
        /// <value>The answer unique identifier.</value>
        public Guid AnswerID { get; set; }

        /// <summary>
        /// Initializes a new instance of the <see cref="GenericQuestionToAnswer"/> class.
        /// </summary>
        public GenericQuestionToAnswer()
            : this(Guid.Empty, Guid.Empty)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="GenericQuestionToAnswer"/> class.
        /// </summary>
        /// <param name="gQuestionID">The question unique identifier.</param>
        /// <param name="gAnswerID">The answer unique identifier.</param>
        public GenericQuestionToAnswer(Guid gQuestionID, Guid gAnswerID)
        {
            QuestionID = gQuestionID;
            AnswerID = gAnswerID;
        }

        /// <summary>
        /// Clones this instance.
        /// </summary>
        /// <returns>A clone of this instance.</returns>
        public GenericQuestionToAnswer Clone()
        {
            // Both members are Guids, so this copy shares nothing with the original.
            return new GenericQuestionToAnswer()
            {
                AnswerID = AnswerID,
                QuestionID = QuestionID
            };
        }

        /// <summary>
        /// Indicates whether the current object is equal to another object of the same type.
        /// </summary>
        /// <param name="other">An object to compare with this object.</param>
        /// <returns>
        /// True if the current object is equal to the <paramref name="other"/> parameter; otherwise, false.
        /// </returns>
        public bool Equals(GenericQuestionToAnswer other)
        {
            // Equality needs both IDs to match. A null other throws NullReferenceException.
            return AnswerID.Equals(other.AnswerID) && QuestionID.Equals(other.QuestionID);
        }

        /// <summary>
        /// Determines whether the specified <see cref="T:System.Object"/> is equal to the current <see cref="T:System.Object"/>.
        /// </summary>
        /// <param name="obj">The <see cref="T:System.Object"/> to compare with the current <see cref="T:System.Object"/>.</param>
        /// <returns>
        /// true if the specified <see cref="T:System.Object"/> is equal to the current <see cref="T:System.Object"/>; otherwise, false.
        /// </returns>
        /// <exception cref="T:System.NullReferenceException">
        /// The <paramref name="obj"/> parameter is null.
        /// </exception>
        public override bool Equals(object obj)
        {
            // An obj that is null or not a GenericQuestionToAnswer becomes null here. The typed
            // Equals then throws NullReferenceException, as the documentation above states.
            GenericQuestionToAnswer objEquality = obj as GenericQuestionToAnswer;
            return Equals(objEquality);
        }

        /// <summary>
        /// Serves as a hash function for a particular type.
        /// </summary>
        /// <returns>
        /// A hash code for the current <see cref="T:System.Object"/>.
        /// </returns>
        public override int GetHashCode()
        {
            // XOR of both hashes stays consistent with Equals. Swapped pairs such as (A, B) and
            // (B, A) hash the same while not being equal, which only causes collisions.
            return AnswerID.GetHashCode() ^ QuestionID.GetHashCode();
        }
    }

    /// <summary>
    /// A list of <see cref="GenericQuestionToAnswer"/> objects.
    /// </summary>
    public class GenericQuestionToAnswerList : List<GenericQuestionToAnswer>
    {
        /// <summary>
        /// Clones this instance.
        /// </summary>
        /// <returns>An exact duplicate of this instance.</returns>
        public GenericQuestionToAnswerList Clone()
        {
            // Each link is cloned, so the copy's links can change without touching this list.
            GenericQuestionToAnswerList lsNew = new GenericQuestionToAnswerList();

            foreach (GenericQuestionToAnswer cur in this)
            {
                lsNew.Add(cur.Clone());
            }

            return lsNew;
        }

        /// <summary>
        /// Gets the by question.
        /// </summary>
        /// <param name="Question">The question.</param>
        /// <returns>The question.</returns>
        public GenericQuestionToAnswer GetQuestion(Guid Question)
        {
            // This returns the first link with the question, or null when there is none. Later
            // links for the same question are skipped; GetByQuestion returns them all.
            foreach (GenericQuestionToAnswer cur in this)
            {
                if (cur.QuestionID.Equals(Question))
                {
                    return cur;
                }
            }

            return null;
        }

        /// <summary>
        /// Gets the answer.
        /// </summary>
        /// <param name="Answer">The answer.</param>
        /// <returns>The answer.</returns>
        public GenericQuestionToAnswer GetAnswer(Guid Answer)
        {
            // This returns the first link with the answer, or null when there is none. GetByAnswer
            // returns all such links.
            foreach (GenericQuestionToAnswer cur in this)
            {
                if (cur.AnswerID.Equals(Answer))
                {
                    return cur;
                }
            }

            return null;
        }

        /// <summary>
        /// Gets the answers with the specified answerid.
        /// </summary>
        /// <param name="Answer">The answerid.</param>
        /// <returns>the generic</returns>
        public GenericQuestionToAnswerList GetByAnswer(Guid Answer)
        {
            // The result holds the same link instances, not clones, and is empty when nothing
            // matches.
            GenericQuestionToAnswerList ls = new GenericQuestionToAnswerList();

            foreach (GenericQuestionToAnswer genericQuestionToAnswer in this)
            {
                if (genericQuestionToAnswer.AnswerID.Equals(Answer))
                {
                    ls.Add(genericQuestionToAnswer);
                }
            }

            return ls;
        }

        /// <summary>
        /// Gets the questions with the specified questionid.
        /// </summary>
        /// <param name="Question">The questionid.</param>
        /// <returns>the generic</returns>
        public GenericQuestionToAnswerList GetByQuestion(Guid Question)
        {
            // The result holds the same link instances, not clones, and is empty when nothing
            // matches.
            GenericQuestionToAnswerList ls = new GenericQuestionToAnswerList();

            foreach (GenericQuestionToAnswer genericQuestionToAnswer in this)
            {
                if (genericQuestionToAnswer.QuestionID.Equals(Question))
                {
                    ls.Add(genericQuestionToAnswer);
                }
            }

            return ls;
        }

        /// <summary>
        /// Determines whether [contains] [the specified question unique identifier].
        /// </summary>
        /// <param name="QuestionID">The question unique identifier.</param>
        /// <param name="AnswerID">The answer unique identifier.</param>
        /// <returns>
        ///   <c>true</c> if [contains] [the specified question unique identifier]; otherwise, <c>false</c>.
        /// </returns>
        public bool Contains(Guid QuestionID, Guid AnswerID)
        {
            // This is true only when a single link carries both IDs. The question on one link and
            // the answer on another does not count.
            foreach (GenericQuestionToAnswer cur in this)
            {
                if (cur.AnswerID.Equals(AnswerID))
                {
                    if (cur.QuestionID.Equals(QuestionID))
                    {
                        return true;
                    }
                }
            }

            return false;
        }
    }

    /// <summary>
    /// Parameters associated with the eneity door slab definition look up dictionary.
    /// </summary>
    public class EntryDoorSlabDefinitionLookupParameters
    {
        /// <summary>
        /// Gets or sets the call width.
        /// </summary>
        /// <value>The call width.</value>
        public Answer CallWidth { get; set; }
        
        /// <summary>
        /// Gets or sets the call height.
        /// </summary>
        /// <value>The call height.</value>
        public Answer CallHeight { get; set; }

        /// <summary>
        /// Gets or sets the group id.
        /// </summary>
        /// <value>The group id.</value>
        public int GroupId { get; set; }

        /// <summary>
        /// Gets or sets the group size type.
        /// </summary>
        /// <value>The group size type.</value>
        public EntryDoorGroupSizeType GroupSizeType { get; set; }

        /// <summary>
        /// Gets the key for looking up a slab in the dictionary.
        /// </summary>
        /// <returns>A string based upon the properties.</returns>
        public string GetKey()
        {
            // The key has the form GroupId|SizeTypeId|WidthId|HeightId, with "NULL" for a missing
            // answer, e.g. group 3, size type 1, width answer 12, no height gives "3|1|12|NULL".
            // The separator keeps group 1 with type 12 apart from group 11 with type 2.
            // GroupSizeType must be non-null.
            return string.Join("|",
                GroupId.ToString(),
                GroupSizeType.Id.ToString(),
                CallWidth != null ? CallWidth.ID.ToString() : "NULL",
                CallHeight != null ? CallHeight.ID.ToString() : "NULL");
        }
    }
}
