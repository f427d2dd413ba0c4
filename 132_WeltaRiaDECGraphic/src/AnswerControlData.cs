using System;
using System.Collections.Generic;
using WeltaRia.BusinessLogic;
using WeltaRia.Data;

namespace WeltaRia.DECGraphic
{
    public class AnswerControlData
    {
        #region Attribtues

        #endregion  // Attributes

        #region Public Attribtues

        public AnswerControlDataTypes Type;
        public List<Guid> Windows;
        public Question SelectedQuestion;
        public QuestionGroup SelectedQuestionGroup;
        public Dimension SelectedDimension;
        public Guid WindowSetID;
        public List<Dimension> TipToTipDimensions;
        public AWindowGroup WindowGroup;

        #endregion  // Public Attributes
    }
    public class AnswerControlWrapQuestion : AnswerControlData
    {
        #region Public Attribtues

        /// <summary>
        /// (ZALDETIA) Stores the ID of the selected window/window set on the Wrap Door drawing.
        /// </summary>
        public Guid MullWindowGroupID = new Guid(); 

        #endregion  // Public Attributes
    }

    public class AnswerControlGrilleApp : AnswerControlData
    {
        #region Public Attribtues

        public GrilleAppList GrilleApps;
        public AGrilleApp SelectedGrilleApp;

        #endregion  // Public Attributes
    }

    public class AnswerControlGrillePattern : AnswerControlData
    {
        #region Public Attribtues

        public GrillePatternList GrillePatterns;
        public AGrillePattern SelectedGrillePattern;

        #endregion  // Public Attributes
    }
}
