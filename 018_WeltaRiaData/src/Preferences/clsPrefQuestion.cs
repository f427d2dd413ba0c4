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
        // Shown in the preferences' property grid: the color marking a filtered question, its default answer's name,
        // and whether it is shown at all.
        public System.Drawing.Color Color { get; set; } = System.Drawing.Color.White;
        public string DefaultAnswer { get; set; } = string.Empty;
        public bool Visible { get; set; } = true;
        // The question that picks a nomenclature group's brand.
        public bool IsNomenclatureBrandQuestion { get; set; }

        public void AddAnswer(clsPrefAnswer answer) => Answers.Add(answer);

        // Its name, as the preferences window shows it and stores a preference under it.
        public override string ToString() => Name;
    }
}
