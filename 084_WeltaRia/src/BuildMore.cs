using System.Collections.Generic;

using WeltaRia;

namespace WeltaRia
{
    /// <summary>
    /// A helper class that holds all the parameters that is driving
    /// the build more functionality.
    /// </summary>
    public class BuildMoreParameters
    {
        #region Constructor

        public BuildMoreParameters(AWindowGroup windowGroup)
        {
            this.WindowGroup = windowGroup;
            this.Questions = new List<BuildMoreQuestion>();

            //assume for backwards compatibility
            this.AllowBuildMore = false;
        }

        #endregion
        
        #region Properties

        /// <summary>
        /// Window Group that is driving the build more functionality
        /// </summary>
        public AWindowGroup WindowGroup
        {
            get;
            set;
        }

        /// <summary>
        /// Whether this WG can build more or not
        /// </summary>
        public bool AllowBuildMore
        {
            get;
            set;
        }

        /// <summary>
        /// The questions being asked during the build more
        /// </summary>
        public List<BuildMoreQuestion> Questions
        {
            get;
            set;
        }

        #endregion

        #region Method

        /// <summary>
        /// Checks the question set and, as a side effect, appends a Quantity question when no
        /// AnswersAsColumn question is present. Returns true with an empty message when Questions
        /// is null or empty, and nothing is appended then.
        /// </summary>
        public bool ValidateQuestions(out string errorMessage)
        {
            bool bValidated = true;
            errorMessage = string.Empty;

            // An empty list skips validation and also skips adding the quantity question.
            if(this.Questions != null && this.Questions.Count > 0)
            {
                //look for multiple quantity questions; we only want 1
                bool bFoundQuantityQuestion = false;
                // Stops at the first failing rule, so errorMessage only ever holds one message.
                foreach (BuildMoreQuestion question in this.Questions)
                {
                    if (!bFoundQuantityQuestion)
                    {
                        // Only AnswersAsColumn counts as the quantity question here. A second such
                        // question fails the check in the else branch.
                        bFoundQuantityQuestion = (question.QuestionDisplayType == BuildMoreQuestionDisplayType.AnswersAsColumn);
                    }
                    else
                    {
                        // The flag is already true in this branch, so only the display type
                        // decides whether this is a duplicate.
                        if ((question.QuestionDisplayType == BuildMoreQuestionDisplayType.AnswersAsColumn) && (bFoundQuantityQuestion))
                        {
                            //error, more than one
                            bValidated = false;
                            errorMessage = InterfaceResources.Strings.BuildMoreNotAllowed;
                            break;
                        }
                    }

                    //validate Default and Text or Numeric question types
                    if (!string.IsNullOrEmpty(question.DefaultValue) && (question.QuestionDisplayType != BuildMoreQuestionDisplayType.FreeNumericQuestionAsColumn && question.QuestionDisplayType != BuildMoreQuestionDisplayType.FreeTextQuestionAsColumn))
                    {
                        //only these two question types can have default values
                        bValidated = false;
                        errorMessage = InterfaceResources.Strings.QuestionCannotHaveDefaultValue;
                        break;
                    }
                    //validate Required and Text or Numeric question types
                    else if (!question.Required && (question.QuestionDisplayType != BuildMoreQuestionDisplayType.FreeNumericQuestionAsColumn && question.QuestionDisplayType != BuildMoreQuestionDisplayType.FreeTextQuestionAsColumn))
                    {
                        //all other question types have to be required
                        bValidated = false;
                        errorMessage = InterfaceResources.Strings.QuestionMustBeRequired;
                        break;
                    }
                }

                //add the quantity question if it doesn't already exist
                if (!bFoundQuantityQuestion)
                {
                    // A null common descriptor with the Quantity type marks this as the added
                    // quantity question. It gets an empty default value and is required, taken
                    // from the chained constructor.
                    BuildMoreQuestion quantityQuestion = new BuildMoreQuestion(null, InterfaceResources.Strings.BuildMoreQuantityQuestionLabel, BuildMoreQuestionDisplayType.Quantity);
                    // Changes the caller's list, so calling this twice on a list that had no
                    // quantity question adds a second Quantity question.
                    this.Questions.Add(quantityQuestion);
                }
            }

            return bValidated;
        }

        #endregion
    }

    /// <summary>
    /// Helper class that represents a question and its disposition
    /// </summary>
    public class BuildMoreQuestion
    {
        #region Constructore

        /// <summary>
        /// The shorter overloads chain down: no tooltip means a null tooltip, and no default or
        /// required value means an empty default with Required true.
        /// </summary>
        public BuildMoreQuestion(string commonDescriptor, string displayName, BuildMoreQuestionDisplayType displayType) : this(commonDescriptor, displayName, displayType, null) { }

        public BuildMoreQuestion(string commonDescriptor, string displayName, BuildMoreQuestionDisplayType displayType, string toolTipText) : this(commonDescriptor, displayName, displayType, string.Empty, true, toolTipText) { }
        
        public BuildMoreQuestion(string commonDescriptor, string displayName, BuildMoreQuestionDisplayType displayType, string defaultValue, bool required) : this(commonDescriptor, displayName, displayType, defaultValue, required, null) { }

        /// <summary>
        /// Answers always starts as a new empty list; callers fill it in after construction.
        /// </summary>
        public BuildMoreQuestion(string commonDescriptor, string displayName, BuildMoreQuestionDisplayType displayType, string defaultValue, bool required, string toolTipText)
        {
            this.CommonDescriptor = commonDescriptor;
            this.DisplayName = displayName;
            this.Answers = new List<BuildMoreAnswer>();
            this.QuestionDisplayType = displayType;
            this.DefaultValue = defaultValue;
            this.Required = required;
            this.ToolTipText = toolTipText;
        }

        #endregion
        
        #region Properties

        /// <summary>
        /// The Common Descriptor that this question is asking (i.e. - LiteSource)
        /// </summary>
        public string CommonDescriptor
        {
            get;
            set;
        }

        /// <summary>
        /// The Display Name of the question as to be shown to the User
        /// </summary>
        public string DisplayName
        {
            get;
            set;
        }

        /// <summary>
        /// The possible answers to the question
        /// </summary>
        public List<BuildMoreAnswer> Answers
        {
            get;
            set;
        }

        /// <summary>
        /// How to display the question and its answers
        /// </summary>
        public BuildMoreQuestionDisplayType QuestionDisplayType
        {
            get;
            set;
        }

        /// <summary>
        /// Optional text; it is null when one of the overloads without a tooltip is used.
        /// </summary>
        public string ToolTipText
        {
            get;
            set;
        }

        /// <summary>
        /// the default display value to be filled in the text box for
        /// free text and numeric question display types
        /// </summary>
        public string DefaultValue
        {
            get;
            set;
        }

        /// <summary>
        /// denotes if this question/answer has to be answered or have a valid numeric value
        /// notes that all types but the free text and free numeric question types has to
        /// be required
        /// </summary>
        public bool Required
        {
            get;
            set;
        }

        #endregion
    }

    /// <summary>
    /// Helper class that represents a possible answer to a question
    /// </summary>
    public class BuildMoreAnswer
    {
        public BuildMoreAnswer(string backendName, string displayName)
        {
            this.BackendName = backendName;
            this.DisplayName = displayName;
        }

        /// <summary>
        /// The value of the answer to be passed onto the Window Group's
        /// ResetSizeMultipy()
        /// </summary>
        public string BackendName
        {
            get;
            set;
        }

        /// <summary>
        /// The value to be displayed as part of the Price Key in the Cost Estimate
        /// and in the Notes of the Cut Sheet
        /// </summary>
        public string DisplayName
        {
            get;
            set;
        }
    }
}
