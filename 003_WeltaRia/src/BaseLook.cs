using System;
using System.Collections.Generic;
using System.Linq;

namespace WeltaRia
{
    public class BaseLook : ABaseLook
    {

        /// <summary>
        /// Information wether this baselook changed or not (to determine if the light/fill flag should be set or not).
        /// </summary>
        private bool m_fillLookFlag;

        public BaseLook(int baseLookID, int numWindows, string name, LookConfigurations lookConfig, List<Ratio> possibleRatios)
            : base(baseLookID, numWindows, name, lookConfig, possibleRatios)
        {
        }

        public BaseLook(ConstructBaseLookParameters arg)
            : this(arg.BaseLookId, arg.UnitCount, arg.Name, arg.Configuration, arg.PossibleRatios)
        { }

        /// <summary>
        /// Sets the desired window ratio.
        /// </summary>
        /// <remarks>
        /// The FillLook flag gets set if a size is specified for the selected ratio type, or if the ratio type needs no size.
        /// </remarks>
        public override void SetRatio(Guid relatedAnswerID)
        {
            // find the ratio whith the correct id
            foreach (Ratio rat in m_possibleRatios)
            {
                // The first ratio with a matching answer ID is taken. If none matches, the earlier
                // selection is kept.
                if (rat.AnswerID == relatedAnswerID)
                {
                    m_SelectedRatio = rat;
                    break;
                }
            }

            // Ratio types that need a specified size only set the flag if that size is given
            if (m_SelectedRatio != null)
            {
                // For the four sized types, the method returns without setting the flag while the
                // matching size is zero or negative. Any other type always sets the flag.
                switch (m_SelectedRatio.Type)
                {
                    case RatioTypes.SpecifyFlankers:
                        // The form !(x > 0) also treats NaN as "no size", which x <= 0 would not
                        // do.
                        if (!(m_specifiedFlankerSize > 0))
                            return;
                        break;
                    case RatioTypes.SpecifyCenter:
                        if (!(m_specifiedCenterSize > 0))
                            return;
                        break;
                    case RatioTypes.SpecifyLeftOrBottom:
                        if (!(m_specifiedFirstSize > 0))
                            return;
                        break;
                    case RatioTypes.SpecifyRightOrTop:
                        if (!(m_specifiedSecondSize > 0))
                            return;
                        break;
                }

                // The flag is only ever set to true here; only the FillLookFlag setter clears it.
                m_fillLookFlag = true;
            }
        }

        /// <summary>
        /// Sets the desired window ratio.
        /// </summary>
        /// <remarks>
        /// The FillLook flag gets set if a size is specified for the selected ratio type, or if the ratio type needs no size.
        /// </remarks>
        public override void SetRatio(Dimension dimension)
        {
            // A null dimension or a dimension with no answer is ignored, and the current selection
            // stays unchanged.
            if (dimension != null && dimension.CurrentAnswer != null)
            {
                SetRatio(dimension.CurrentAnswer.ID);
            }
        }

        /// <summary>
        /// Sets the size of the flankers. Enables an 
        /// additionally set ratio.
        /// </summary>
        /// <remarks>FillLook flag will be set.</remarks>
        public override void SetFlankerSize(float flanker)
        {
            m_specifiedFlankerSize = flanker;
            // The flag is set even when the size is zero or negative; validation rejects such a
            // size later.
            m_fillLookFlag = true;
        }

        /// <summary>
        /// Sets the size of the center. Enables an 
        /// additionally set ratio.
        /// </summary>
        /// <remarks>FillLook flag will be set.</remarks>
        public override void SetCenterSize(float center)
        {
            m_specifiedCenterSize = center;
            m_fillLookFlag = true;
        }

        /// <summary>
        /// Sets the size of the first. Enables an 
        /// additionally set ratio.
        /// </summary>
        /// <remarks>FillLook flag will be set.</remarks>
        public override void SetFirstSize(float first)
        {
            m_specifiedFirstSize = first;
            m_fillLookFlag = true;
        }

        /// <summary>
        /// Sets the size of the second. Enables an 
        /// additionally set ratio.
        /// </summary>
        /// <remarks>FillLook flag will be set.</remarks>
        public override void SetSecondSize(float second)
        {
            m_specifiedSecondSize = second;
            m_fillLookFlag = true;
        }

        public override bool FillLookFlag
        {
            get { return m_fillLookFlag; }

            set { m_fillLookFlag = value; }
        }

        #region Validation
        /// <summary>
        /// Validate the selected ratio.
        /// </summary>
        public override List<LookRatioValidationError> ValidateRatioSelected()
        {
            List<LookRatioValidationError> errors = new List<LookRatioValidationError>();

            // With no ratio there is nothing more to check, so only this one error is returned.
            if (SelectedRatio == null)
            {
                errors.Add(LookRatioValidationError.BaseLookNoRatioSelected);
                return errors;
            }

            switch (SelectedRatio.Type)
            {
                case RatioTypes.SpecifyCenter:
                    if (m_specifiedCenterSize <= 0)
                    {
                        errors.Add(LookRatioValidationError.SpecifyCenterInvalidCenterSize);
                    }
                    // Center needs exactly three windows, while Flankers accepts three or more,
                    // for example four or five.
                    if (WindowsCount != 3)
                    {
                        errors.Add(LookRatioValidationError.BaseLookSpecifyCenterInvalidCount);
                    }
                    break;
                case RatioTypes.SpecifyFlankers:
                    if (m_specifiedFlankerSize <= 0)
                    {
                        errors.Add(LookRatioValidationError.SpecifyFlankersInvalidFlankerSize);
                    }
                    if (WindowsCount < 3)
                    {
                        errors.Add(LookRatioValidationError.BaseLookSpecifyFlankersInvalidCount);
                    }
                    break;
                case RatioTypes.SpecifyLeftOrBottom:
                    if (m_specifiedFirstSize <= 0)
                    {
                        errors.Add(LookRatioValidationError.SpecifyFirstInvalidSize);
                    }
                    // The First and Second types need at least two windows. Types not listed in
                    // the switch produce no errors.
                    if (WindowsCount < 2)
                    {
                        errors.Add(LookRatioValidationError.BaseLookSpecifyFirstInvalidCount);
                    }
                    break;
                case RatioTypes.SpecifyRightOrTop:
                    if (m_specifiedSecondSize <= 0)
                    {
                        errors.Add(LookRatioValidationError.SpecifyLastInvalidSize);
                    }
                    if (WindowsCount < 2)
                    {
                        errors.Add(LookRatioValidationError.BaseLookSpecifyLastInvalidCount);
                    }
                    break;
            }

            return errors;
        }

        public override void ValidRatioSelected()
        {
            List<LookRatioValidationError> errors = ValidateRatioSelected();
            if (errors != null && errors.Count > 0)
            {
                // Only the first error is raised. Its message is built with the look's name, so
                // the errors that follow are not reported.
                throw new Exception(errors.First().ErrorMessage(m_Name));
            }
        }
        #endregion //Validation

    }
}
