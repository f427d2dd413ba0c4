/*
 * Holds data for the assessment configurator: a message with a severity level tied to a question
 * and a dimension, and a small record used to reselect a question under a section header.
 */
using System;
using WeltaRia.BusinessLogic;
using ZALDETIA.CommonLibrary;
using System.Windows.Controls;
using System.Windows;

namespace WeltaRia.DECGraphic
{
    public class AssessmentConfiguratorMessage
    {
        public Question Question;
        public Dimension Dimension;

        public AssessmentConfiguratorMessage(string MessageText, LimitationLevels Level, Question Question, Dimension Dimension)
        {
            this.MessageText = MessageText;
            this.Level = Level;
            this.Question = Question;
            this.Dimension = Dimension;
        }

        /// <summary>
        /// Copies Message and LimitationLevel out of Limitation, so a null Limitation throws
        /// NullReferenceException.
        /// </summary>
        public AssessmentConfiguratorMessage(Limitations Limitation, Question Question, Dimension Dimension)
        {
            this.MessageText = Limitation.Message;
            this.Level = Limitation.LimitationLevel;
            this.Question = Question;
            this.Dimension = Dimension;
        }

        public string MessageText { get; set; }

        /// <summary>
        /// Integer view of Level. Convert.ToInt32 returns the enum's underlying value, and the
        /// setter casts any int back with no range check, so 99 is stored even if no member has
        /// that value.
        /// </summary>
        public int LimitationLevel
        {
            get
            {
                return Convert.ToInt32(Level);
            }
            set
            {
                Level = (LimitationLevels)value;
            }
        }

        public LimitationLevels Level { get; set; }
    }
    
    internal class AssessmentQuestionInfoForReselection
    {
        public QuestionInformation QuestionInformation;
        public bool SectionIsDimensions;
        public string SectionHeaderText;
    }
}
