using System.Collections.Generic;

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
