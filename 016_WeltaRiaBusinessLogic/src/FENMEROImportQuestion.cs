/*
 * Holds the questions an import produces and the groups that collect them. A FENMEROImportQuestion
 * is a read-only record of one question: its IDs, its name and value, how the name and value are
 * matched, how it is applied, its classes and an optional section type. Each group collects
 * questions under the name of the match that made them, with that match's fallback name and
 * whether the group came from a fallback. FENMEROImportQuestionGroups adds a lookup by name.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace WeltaRia.BusinessLogic
{
    public class FENMEROImportQuestions : List<FENMEROImportQuestion>
    { }

    public class FENMEROImportQuestionGroups : List<FENMEROImportQuestionGroup>
    {
        /// <summary>
        /// Returns the first group whose name equals the given one, ignoring case, or null; when
        /// groups share a name, the later ones cannot be reached this way.
        /// </summary>
        public FENMEROImportQuestionGroup GetGroup(string name)
        {
            foreach (var item in this)
            {
                if (item.Name.Equals(name, StringComparison.OrdinalIgnoreCase))
                {
                    return item;
                }
            }
            return null;
        }
    }

    public class FENMEROImportQuestionGroup
    {
        public FENMEROImportQuestionGroup(string name, bool addedAsFallback, string nameOfFallbackGroup)
        {
            Name = name;
            NameOfFallbackGroup = nameOfFallbackGroup;
            AddedAsFallback = addedAsFallback;
            // Throws when a group would be its own fallback, comparing without case, so a mapping
            // match that names itself as fallback fails here once it yields questions. A null
            // fallback name never matches, but a null name throws NullReferenceException.
            if (name.Equals(nameOfFallbackGroup, StringComparison.OrdinalIgnoreCase))
            {
                throw new Exception("Setup error - " + name + " is set for use fallback on failure, but is also the fallback");
            }
            Questions = new FENMEROImportQuestions();
        }

        public bool AddedAsFallback { get; }

        public string Name { get; }

        public FENMEROImportQuestions Questions { get; }

        public bool UseFallbackOnFailure
        {
            // A whitespace-only fallback name counts as set here, because this check is
            // IsNullOrEmpty rather than IsNullOrWhiteSpace.
            get { return string.IsNullOrEmpty(NameOfFallbackGroup) == false; }
        }

        public string NameOfFallbackGroup { get; }

        public string ToLongString()
        {
            StringBuilder sb = new StringBuilder();
            sb.AppendLine(string.Format("Group=[{0}] UseFallbackOnFailure={1}", Name, UseFallbackOnFailure));
            foreach (var question in Questions)
            {
                sb.AppendLine(question.ToLongString());
            }
            return sb.ToString();
        }

        public override string ToString()
        {
            return Name;
        }
    }

    public class FENMEROImportQuestion
    {
        /// <summary>
        /// Stores the values without checks, and the passed questionClass list is kept as the same
        /// instance.
        /// </summary>
        public FENMEROImportQuestion(
            string id,
            string parentID,
            string name,
            string value,
            List<QuestionClass> questionClass,
            FENMEROImportApplyValueTypes applyType,
            FENMEROImportMatchTypes questionNameMatching,
            FENMEROImportMatchTypes questionValueMatching,
            QuestionSectionType? sectionType)
        {
            ID = id;
            ParentID = parentID;
            QuestionName = name;
            QuestionValue = value;
            ApplyType = applyType;
            QuestionNameMatching = questionNameMatching;
            QuestionValueMatching = questionValueMatching;
            QuestionClass = questionClass;
            SectionType = sectionType;
        }

        public string QuestionName { get; }

        public string QuestionValue { get; }

        public FENMEROImportApplyValueTypes ApplyType { get; }

        public List<QuestionClass> QuestionClass { get; }

        public QuestionSectionType? SectionType { get; }

        public FENMEROImportMatchTypes QuestionNameMatching { get; }

        public FENMEROImportMatchTypes QuestionValueMatching { get; }

        public string ID { get; }

        public string ParentID { get; }

        public override string ToString()
        {
            return QuestionName;
        }

        public string ToLongString()
        {
            return string.Format("ID=[{0}] ParentID=[{1}] Name=[{2}] Value=[{3}] ApplyType=[{4}] QuestionClass=[{5}] SectionType=[{6}]",
                ID,
                ParentID,
                QuestionName,
                QuestionValue,
                ApplyType,
                string.Join(", ", QuestionClass),
                SectionType);
        }
    }
}
