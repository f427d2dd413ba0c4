using System;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    /// <summary>
    /// Basic class to handle having possible mull option and answer values in a standard sizes recommendation.
    /// </summary>
    public class StandardSizeRecommendationPossibleMull
    {
        #region Data Members
        /// <summary>
        /// One candidate mull setting in a recommendation: a type and option, plus either an answer
        /// or a numeric value.
        /// </summary>
        private MullTypes m_type;
        private MullOption m_option;
        private MullAnswer m_answer;
        private float m_value;
        #endregion
        /// <summary>
        /// Any non-null instance of this class compares by setting through EqualAnswers. Other
        /// objects fall back to base.Equals.
        /// </summary>
        public override bool Equals(object obj)
        {
            bool equals = base.Equals(obj);
            StandardSizeRecommendationPossibleMull thisMullValue = obj as StandardSizeRecommendationPossibleMull;
            if (thisMullValue != null)
            {
                equals = this.EqualAnswers(thisMullValue);
            }
            return equals;
        }

        /// <summary>
        /// Equal means same type, option and answer by BackendName, with both null counting as
        /// equal, and exactly the same float value. Null is never equal.
        /// </summary>
        public bool EqualAnswers(StandardSizeRecommendationPossibleMull oMullRec)
        {
            bool isEqual = false;
            if (oMullRec != null && oMullRec.m_type == this.m_type)
            {
                if ((oMullRec.m_option == null && m_option == null) || (oMullRec.m_option != null && m_option != null && oMullRec.m_option.BackendName == m_option.BackendName))
                {
                    if ((oMullRec.m_answer == null && m_answer == null) || (oMullRec.m_answer != null && m_answer != null && oMullRec.m_answer.BackendName == m_answer.BackendName))
                    {
                        // Floats are compared exactly. For example, 24.0 and 24.0001 differ.
                        if (oMullRec.m_value == m_value)
                        {
                            isEqual = true;
                        }
                    }
                }
            }
            return isEqual;
        }

        /// <summary>
        /// The <see cref="MullTypes"> of the mull to attempt to use.
        /// </summary>
        public MullTypes PossibleType
        {
            get { return m_type; }
            set { m_type = value; }
        }

        /// <summary>
        /// The <see cref="MullOption"> to use on the mull to change.
        /// </summary>
        public MullOption PossibleOption
        {
            get { return m_option; }
            set { m_option = value; }
        }

        /// <summary>
        /// The <see cref="MullAnswer"> to use if a callout or drop down.
        /// </summary>
        public MullAnswer PossibleAnswer
        {
            get { return m_answer; }
            set { m_answer = value; }
        }

        /// <summary>
        /// The float value to use if numeric entry type
        /// </summary>
        public float PossibleValue
        {
            get { return m_value; }
            set { m_value = value; }
        }

        /// <summary>
        /// Default Constructor
        /// </summary>
        public StandardSizeRecommendationPossibleMull()
        {
            // A default instance has type Invalid, no option or answer, and value 0.
            m_type = MullTypes.None;
            m_option = null;
            m_answer = null;
            m_value = 0;
        }

        /// <summary>
        /// Constructor for a callout or drop down mull
        /// </summary>
        /// <param name="PossType"><see cref="MullTypes"> of the mull to change</param>
        /// <param name="PossOption"><see cref="MullOption"> to change on the mull</param>
        /// <param name="PossAnswer"><see cref="MullAnswer"> to set if a callout or drop down</param>
        public StandardSizeRecommendationPossibleMull(MullTypes PossType, MullOption PossOption, MullAnswer PossAnswer)
        {
            m_type = PossType;
            m_option = PossOption;
            m_answer = PossAnswer;
            // Callout and drop-down candidates keep value 0, so two of them compare equal on
            // value.
            m_value = 0;
        }

        /// <summary>
        /// Constructor for a numeric texbox entry mull
        /// </summary>
        /// <param name="PossType"><see cref="MullTypes"> of the mull to change</param>
        /// <param name="PossOption"><see cref="MullOption"> to change on the mull</param>
        /// <param name="PossValue">Float value for the mull</param>
        public StandardSizeRecommendationPossibleMull(MullTypes PossType, MullOption PossOption, float PossValue)
        {
            m_type = PossType;
            m_option = PossOption;
            // Numeric candidates never carry an answer.
            m_answer = null;
            m_value = PossValue;
        }
    }
}
