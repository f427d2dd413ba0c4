using System;
using System.Collections.Generic;
using System.Linq;

namespace WeltaRia
{
    /// <summary>
    /// A glass definition of an entry door: the question/answer pairs that select it and its images
    /// (filled by the data access from EntryDoorGlassDefinitions and its tables).
    /// </summary>
    public class EntryDoorGlassDefinition
    {
        public int ID { get; set; }
        public string Name { get; set; }
        public bool GlassObject { get; set; }
        public GenericQuestionToAnswerList QuestionsAnswers { get; set; }
        public EntryDoorGlassDefinitionImageList Images { get; set; }
    }

    public class EntryDoorGlassDefinitionList : List<EntryDoorGlassDefinition>
    {
        public EntryDoorGlassDefinitionList() { }

        public EntryDoorGlassDefinitionList(IEnumerable<EntryDoorGlassDefinition> collection) : base(collection) { }

        /// <summary>The distinct IDs of the answers the definitions pair with that question, in the order first seen.</summary>
        public List<Guid> GetAnswersForQuestion(Guid QuestionID)
        {
            List<Guid> answers = new List<Guid>();
            foreach (EntryDoorGlassDefinition item in this)
                foreach (GenericQuestionToAnswer qa in item.QuestionsAnswers.GetByQuestion(QuestionID))
                    if (!answers.Contains(qa.AnswerID)) answers.Add(qa.AnswerID);
            return answers;
        }

        /// <summary>The definitions (the same instances) that hold that question/answer pair.</summary>
        public EntryDoorGlassDefinitionList GetByQuestionAnswer(Guid QuestionID, Guid AnswerID)
        {
            return new EntryDoorGlassDefinitionList(this.Where(def => def.QuestionsAnswers.Contains(QuestionID, AnswerID)));
        }
    }

    /// <summary>
    /// The glass definitions of a list indexed by their question/answer pairs, so that the answers of a question with many
    /// answers find their definitions without a search of the whole list each (NonCS_WindowQuestionFiltering's accelerator).
    /// </summary>
    public class EntryDoorGlassDefinitionListIndex
    {
        private readonly Dictionary<KeyValuePair<Guid, Guid>, EntryDoorGlassDefinitionList> m_index =
            new Dictionary<KeyValuePair<Guid, Guid>, EntryDoorGlassDefinitionList>();

        public EntryDoorGlassDefinitionListIndex(EntryDoorGlassDefinitionList definitions)
        {
            foreach (EntryDoorGlassDefinition def in definitions)
                foreach (GenericQuestionToAnswer qa in def.QuestionsAnswers)
                {
                    KeyValuePair<Guid, Guid> key = new KeyValuePair<Guid, Guid>(qa.QuestionID, qa.AnswerID);
                    EntryDoorGlassDefinitionList defs;
                    if (!m_index.TryGetValue(key, out defs)) m_index[key] = defs = new EntryDoorGlassDefinitionList();
                    if (!defs.Contains(def)) defs.Add(def);
                }
        }

        /// <summary>The definitions that hold that question/answer pair, in list order; empty when none does.</summary>
        public EntryDoorGlassDefinitionList GetByQuestionAnswer(Guid QuestionID, Guid AnswerID)
        {
            EntryDoorGlassDefinitionList defs;
            return m_index.TryGetValue(new KeyValuePair<Guid, Guid>(QuestionID, AnswerID), out defs)
                ? new EntryDoorGlassDefinitionList(defs) : new EntryDoorGlassDefinitionList();
        }
    }

    /// <summary>One image of a glass definition, placed by Index and sized by Width and Height.</summary>
    public class EntryDoorGlassDefinitionImage
    {
        public EntryDoorGlassDefinitionImage() { }

        public EntryDoorGlassDefinitionImage(int DefinitionID, int Index, float Height, float Width, string ImageFileName)
        {
            this.DefinitionID = DefinitionID;
            this.Index = Index;
            this.Height = Height;
            this.Width = Width;
            this.ImageFileName = ImageFileName;
        }

        public int DefinitionID { get; set; }
        public int Index { get; set; }
        public string ImageFileName { get; set; }
        public float Width { get; set; }
        public float Height { get; set; }
    }

    public class EntryDoorGlassDefinitionImageList : List<EntryDoorGlassDefinitionImage>
    {
    }
}
