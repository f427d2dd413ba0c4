using System;
using System.Collections.Generic;

using System.Windows;
using System.Windows.Controls;

using WeltaRia.BusinessLogic;

namespace WeltaRia.DECGraphic
{
    public class DiffersBreakoutSelectedEventArgs : EventArgs
    {
        public int DiffersBreakoutIndex { get; set; }
        public bool IsFromInitialLoad { get; set; }

        public DiffersBreakoutSelectedEventArgs(int differsBreakoutIndex, bool isFromInitialLoad)
        {
            DiffersBreakoutIndex = differsBreakoutIndex;
            IsFromInitialLoad = isFromInitialLoad;
        }

    }
    public class QuoteClonedEventArgs : EventArgs
    {
        public ZALDETIA.CommonLibrary.Quotation.clsQuotation Quote { get; set; }

        public QuoteClonedEventArgs(ZALDETIA.CommonLibrary.Quotation.clsQuotation quote)
        {
            Quote = quote;
        }
    }

    public class SelectStepEventArgs : EventArgs
    {
        #region Events & Delegates

        #region Delegates

        #endregion

        #region PropertyChanged Event

        #endregion

        #region CollectionChanged Event

        #endregion

        #endregion

        public int SelectedStepID { get; set; }

        public string SelectedStepName { get; set; }

        public SelectStepEventArgs()
            : base()
        {
        }

        public SelectStepEventArgs(int selectedStepID, string selectedStepName)
            : base()
        {
            this.SelectedStepID = selectedStepID;
            this.SelectedStepName = selectedStepName;
        }
    }

    public class SelectAnswerEventArgs : EventArgs
    {
        #region Events & Delegates

        #region Delegates

        #endregion

        #region PropertyChanged Event

        #endregion

        #region CollectionChanged Event

        #endregion

        #endregion

        public ISelectedAnswerWPF SelectedAnswer { get; set; }

        public QuestionInformation Question { get; set; }

        public bool ClearAnswers { get; set; }

        public string AnswerText { get; set; }

        public bool IsEnteredViaTextBox { get; set; }

        #region Constructor

        public SelectAnswerEventArgs()
            : base()
        {
        }

        public SelectAnswerEventArgs(ISelectedAnswerWPF selectedAnswer, QuestionInformation question, bool clearAnswers)
            : base()
        {
            this.SelectedAnswer = selectedAnswer;
            this.Question = question;
            this.ClearAnswers = clearAnswers;
        }

        public SelectAnswerEventArgs(string answerText, QuestionInformation question)
            : base()
        {
            this.AnswerText = answerText;
            this.Question = question;
            this.IsEnteredViaTextBox = true;
        }


        #endregion

    }

    public class LimitationClickedEventArgs : EventArgs
    {
        #region Events & Delegates

        #region Delegates

        #endregion

        #region PropertyChanged Event

        #endregion

        #region CollectionChanged Event

        #endregion

        #endregion

        public Limitations Limitation { get; set; }

        #region Constructor

        public LimitationClickedEventArgs(Limitations limitation)
            : base()
        {
            this.Limitation = limitation;
        }

        #endregion

    }

    public class PreviewAnswerDrawingEventArgs : EventArgs
    {
        #region Events & Delegates

        #region Delegates

        #endregion

        #region PropertyChanged Event

        #endregion

        #region CollectionChanged Event

        #endregion

        #endregion

        public BaseAnswerControlWPF PreviewAnswer { get; set; }

        public QuestionInformation Question { get; set; }

        #region Constructor

        public PreviewAnswerDrawingEventArgs(BaseAnswerControlWPF previewAnswer, QuestionInformation question)
            : base()
        {
            this.PreviewAnswer = previewAnswer;
            this.Question = question;
        }


        #endregion

    }


    public class DiffersClickedEventArgs : EventArgs
    {
        #region Events & Delegates

        #region Delegates

        #endregion

        #region PropertyChanged Event

        #endregion

        #region CollectionChanged Event

        #endregion

        #endregion

        public DiffersModeEnum DiffersMode { get; set; }

        public QuestionInformation CurrentQuestion { get; set; }

        #region Constructor

        public DiffersClickedEventArgs(DiffersModeEnum differsMode, QuestionInformation question)
            : base()
        {
            this.DiffersMode = differsMode;
            this.CurrentQuestion = question;
        }


        #endregion

    }


    public class UpdateDrawingClickedEventArgs : EventArgs
    {
        #region Events & Delegates

        #region Delegates

        #endregion

        #region PropertyChanged Event

        #endregion

        #region CollectionChanged Event

        #endregion

        #endregion

        public QuestionInformation CurrentQuestion { get; set; }

        public List<Guid> UnitIDsForDrawing { get; set; }
        #region Constructor

        public UpdateDrawingClickedEventArgs(QuestionInformation currentQuestion, List<Guid> unitIDsForDrawing)
            : base()
        {
            this.CurrentQuestion = currentQuestion;
            this.UnitIDsForDrawing = unitIDsForDrawing;
        }


        #endregion

    }

}
