/*
 * Stores a question-and-answer step as a script history entry. Six string properties read and
 * write the base AdditionalData dictionary under their own names, and GetUniqueDataFields reports
 * those six keys to SortDataFields. Unlike the BOM and pricing entries, it has only a
 * parameterless constructor, so loading from XML goes through the base LoadXmlSerialization.
 */
using System;
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class QAHistoryEntry : ScriptHistoryEntry
    {
        /// <summary>
        /// Public text constants; their values are compiled into any caller that uses them.
        /// </summary>
        public const string GRILLES_QUESTIONGROUP_NAME = "Grilles";
        public const string GRILLEAPP_QUESTION_NAME = "Grille Type";
        public const string GRILLEPATTERN_QUESTION_NAME = "Grille Pattern";
        public const string GRILLES_ALL_ANSWERS = "All Grille Answers";

        public String Context
        {
            get { return GetValue("Context"); }
            set { SetValue("Context", value); }
        }

        public String QuestionGroup
        {
            get { return GetValue("QuestionGroup"); }
            set { SetValue("QuestionGroup", value); }
        }

        public String Question
        {
            get { return GetValue("Question"); }
            set { SetValue("Question", value); }
        }

        public String Answer
        {
            get { return GetValue("Answer"); }
            set { SetValue("Answer", value); }
        }

        public String Unit
        {
            get { return GetValue("Unit"); }
            set { SetValue("Unit", value); }
        }

        public String Value
        {
            get { return GetValue("Value"); }
            set { SetValue("Value", value); }
        }

        protected override IEnumerable<string> GetUniqueDataFields()
        {
            return new string[] { "Context", "QuestionGroup", "Question", "Answer", "Unit", "Value" };
        }


        public QAHistoryEntry()
            : base()
        { }
    }
}
