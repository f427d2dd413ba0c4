using System.Collections.Generic;

namespace WeltaRia.CommonQAManagement
{
    /// <summary>
    /// Stores the window and dimension that has a difference after QA changes, such as a shared dimension change
    /// </summary>
    public class AffectedWindowDimension
    {
        /// <summary>
        /// Pairs a window with its own dimension object, the one a shared change touched.
        /// </summary>
        public AffectedWindowDimension(AWindow Window, Dimension WindowDimension)
        {
            this.Window = Window;
            this.WindowDimension = WindowDimension;
        }
        public AWindow Window;
        public Dimension WindowDimension;

    }

    /// <summary>
    /// Stores AffectedWindowDimensions 
    /// </summary>
    public class AffectedWindowDimensionList : List<AffectedWindowDimension>
    {
    }


    /// <summary>
    /// Stores the window and question that has a difference after QA changes, such as a sharedquestion change
    /// </summary>
    public class AffectedWindowQuestion
    {

        /// <summary>
        /// Pairs a window with its own copy of a question that a shared change touched.
        /// </summary>
        public AffectedWindowQuestion(AWindow Window, Question WindowQuestion)
        {
            this.Window = Window;
            this.WindowQuestion = WindowQuestion;
        }
        public AWindow Window;
        public Question WindowQuestion;

    }

    /// <summary>
    /// Stores AffectedWindowQuestions 
    /// </summary>
    public class AffectedWindowQuestionList : List<AffectedWindowQuestion>
    {

        /// <summary>
        /// Compares by reference, so only the same window instance matches, not an equal one.
        /// </summary>
        public bool ContainsWindow(AWindow Window)
        {
            bool Contains = false;
            for (int ixAffectedWindowQuestion = 0; ixAffectedWindowQuestion < Count; ixAffectedWindowQuestion++)
            {
                // The casts to object force reference equality even if AWindow overloads ==.
                if ((object)this[ixAffectedWindowQuestion].Window == (object)Window)
                {
                    Contains = true;
                    break;
                }
            }
            // An empty list gives false.
            return Contains;
        }
    }

    /// <summary>
    /// Stores the mull and question that has a difference after QA changes, such as a sharedquestion change
    /// </summary>
    public class AffectedMullQuestion
    {

        /// <summary>
        /// Pairs a mull with its question that a shared change touched.
        /// </summary>
        public AffectedMullQuestion(Mull Mull, ExtensibleMullQuestion MullQuestion)
        {
            this.Mull = Mull;
            this.MullQuestion = MullQuestion;
        }
        public Mull Mull;
        public ExtensibleMullQuestion MullQuestion;

    }

    /// <summary>
    /// Stores AffectedMullQuestions 
    /// </summary>
    public class AffectedMullQuestionList : List<AffectedMullQuestion>
    {
    }
}
