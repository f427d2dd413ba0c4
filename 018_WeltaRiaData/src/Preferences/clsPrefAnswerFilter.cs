// clsPrefAnswerFilter (used by 233 PreferencesDisplay, GlobalChanges): the questions (by name) whose answers a
// preference answer filters.
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class clsPrefAnswerFilter
    {
        public List<string> Questions { get; } = new List<string>();
    }
}
