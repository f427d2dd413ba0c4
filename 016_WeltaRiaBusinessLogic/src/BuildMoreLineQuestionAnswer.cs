/*
 * Holds one question answer on a build-more line, with its descriptor and display type.
 */
namespace WeltaRia.BusinessLogic
{
    public class BuildMoreLineQuestionAnswer
    {       
        public string CommonDescriptor { get; set; }         
        public BuildMoreQuestionDisplayType QuestionDisplayType { get; set; }
        public string Answer { get; set; }
    }
}
