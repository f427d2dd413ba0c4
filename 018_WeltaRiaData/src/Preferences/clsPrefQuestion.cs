using System.Collections.Generic;
using WeltaRia;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// One question of a <see cref="clsPrefHeader"/> with its answers.
    /// </summary>
    public class clsPrefQuestion
    {
        public string Name { get; set; }
        public WeltaRia.QuestionTypes QuestionType { get; set; }
        public List<clsPrefAnswer> Answers { get; } = new List<clsPrefAnswer>();

        public void AddAnswer(clsPrefAnswer answer) => Answers.Add(answer);
    }
}
