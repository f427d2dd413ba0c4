using System;

namespace WeltaRia
{
    /// <summary>
    /// This class is used to compare each question between to compare projects.
    /// Which need unique key for each question, window and glass ids for each question,differet difference type ,which need unique key for each.
    /// </summary>
    public class QASnapshotUniqueKey
    {
        public QADifferenceType DifferenceType { get; set; }
        public Guid QuestionInformationID { get; set; }
        public string CommonDescriptor { get; set; }
        public Guid WindowsetID { get; set; }
        public Guid WindowID { get; set; }
        public Guid GlassID { get; set; }
        public Guid WrappingID { get; set; }
        public Guid MullID { get; set; }

        public string QuestionDisplayName { get; set; }

        public QASnapshotUniqueKey()
        {
            DifferenceType = QADifferenceType.None;
            QuestionInformationID = Guid.Empty;
            CommonDescriptor = String.Empty;
            WindowsetID = Guid.Empty;
            WindowID = Guid.Empty;
            GlassID = Guid.Empty;
            WrappingID = Guid.Empty;
            MullID = Guid.Empty;
        }

        /// <summary>
        /// Every identifying field must match. For GrillePatternQuestionAnswerChanged on this key,
        /// the question ID is not compared; only this side's type counts, so the check is not
        /// symmetric. A null argument throws.
        /// </summary>
        public bool IsEqual(QASnapshotUniqueKey compareItem)
        {
            
            Boolean IsSameQuestion = false;

            if (this.QuestionInformationID == compareItem.QuestionInformationID || DifferenceType==QADifferenceType.GrillePatternQuestionAnswerChanged)
            {
                if (this.CommonDescriptor == compareItem.CommonDescriptor && this.QuestionDisplayName == compareItem.QuestionDisplayName && this.WindowsetID == compareItem.WindowsetID && this.WindowID == compareItem.WindowID && this.GlassID == compareItem.GlassID && this.WrappingID == compareItem.WrappingID && this.MullID == compareItem.MullID)
                    IsSameQuestion = true;
            }
            return IsSameQuestion;
        }
    }
}
