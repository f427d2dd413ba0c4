using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// One question group of a <see cref="PreferenceGroup"/>.
    /// </summary>
    public class clsPrefHeader
    {
        public string Name { get; set; }
        // The client whose preferences these are; Guid.Empty for none.
        public System.Guid ClientID { get; set; }
        public List<clsPrefQuestion> Questions { get; } = new List<clsPrefQuestion>();

        public void AddQuestion(clsPrefQuestion question) => Questions.Add(question);

        // Its name, as the preferences window shows it.
        public override string ToString() => Name;
    }
}
