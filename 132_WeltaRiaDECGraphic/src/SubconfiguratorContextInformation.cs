/*
 * Extends SubsessionContextInformation with UI state for a subconfigurator session: expansion
 * flags for sections keyed by section type, Guid or string, the question, dimension or context
 * object to select, where it was launched from, the action taken after it closes, and the selected
 * drawing.
 */
using WeltaRia.BusinessLogic;
using System.Collections.Generic;

namespace WeltaRia.DECGraphic
{
    public class SubconfiguratorContextInformation : SubsessionContextInformation
    {
        /// <summary>
        /// Built from a question control, it records which question and section to reselect.
        /// </summary>
        public QuestionInfoForReselection QuestionInfoForReselection;
        public Dictionary<QuestionSectionType, bool> SectionTypeExpanded { get; set; }
        public Dictionary<System.Guid, bool> WrappingSectionExpanded { get; set; }
        public Dictionary<string, bool> QuestionsSectionExpanded { get; set; }
        public Dictionary<System.Guid, bool> DimensionsSubsectionExpanded { get; set; }
        public Question QuestionToSelect { get; set; }
        public Dimension DimensionToSelect { get; set; }
        public DoubleClickLimitationQuestionContext ObjectToSelectContext { get; set; }
        public SubconfiguratorLaunchedFrom SubconfiguratorLaunchedFrom { get; set; }
        public PostSubconfiguratorAction ActionAfterClosingSubconfigurator { get; set; }
        public bool DisplayingUnitIsCompleteUI { get; set; }
        public SelectedDrawingInformation SelectedDrawingInformation { get; set; }

    }
}
