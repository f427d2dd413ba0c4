using System;
using System.Collections.Generic;

namespace WeltaRia
{
    /// <summary>
    ///  Define a BaseLook, an abstract representation of a window - this should possess generalized concepts of width and height
    /// </summary>
    public abstract class ABaseLook
    {
        protected int m_BaseLookID;
        protected int m_numWindows;
        protected string m_Name;

        protected LookConfigurations m_lookConfiguration;

        protected List<Ratio> m_possibleRatios;
        protected Ratio m_SelectedRatio;

        protected float m_specifiedFirstSize;
        protected float m_specifiedSecondSize;
        protected float m_specifiedFlankerSize;
        protected float m_specifiedCenterSize;

        /// <summary>
        /// Generalied Constructor for BaseLook, takes in id, number of windows, and list of possible ratios between windows
        /// </summary>
        /// <param name="baseLookID">id of baselook - to be used when loading from DB</param>
        /// <param name="numWindows">number of windows contained in the BaseLook</param>
        /// <param name="possibleRatios">List of possible ratios between windows contained in the look, in the order of the windows</param>
        public ABaseLook(int baseLookID, int numWindows, string name, LookConfigurations lookConfig, List<Ratio> possibleRatios)
        {
            // The possible-ratios list is kept by reference, in window order. The selected ratio
            // stays null until a derived SetRatio sets it.
            m_BaseLookID = baseLookID;
            m_numWindows = numWindows;
            m_Name = name;
            m_lookConfiguration = lookConfig;
            m_possibleRatios = possibleRatios;
        }

        public int WindowsCount
        {
            get
            {
                return m_numWindows;
            }
            set
            {
                m_numWindows = value;
            }
        }

        public LookConfigurations LookConfiguration
        {
            get
            {
                return m_lookConfiguration;
            }

            set
            {
                m_lookConfiguration = value;
            }
        }
     
        /// <summary>
        /// Has no setter. Only the derived SetRatio implementations choose the ratio, which keeps
        /// the selection limited to PossibleRatios.
        /// </summary>
        public Ratio SelectedRatio
        {
            get
            {
                return m_SelectedRatio;
            }
        }
        public List<Ratio> PossibleRatios
        {
            get
            {
                return m_possibleRatios;
            }
        }

        public float? SpecifySize
        {
            get
            {
                // A null here means no ratio has been chosen, so no fixed size applies yet.
                if (m_SelectedRatio == null)
                    return null;
                switch(m_SelectedRatio.Type)
                {
                    case RatioTypes.SpecifyCenter :
                        return m_specifiedCenterSize;
                    case RatioTypes.SpecifyFlankers :
                        return m_specifiedFlankerSize ;
                    case RatioTypes.SpecifyLeftOrBottom :
                        return m_specifiedFirstSize ;
                    case RatioTypes.SpecifyRightOrTop :
                        return m_specifiedSecondSize;
                    // SpecifyRatios, and any other type, sizes windows by proportion only, so no
                    // single size is returned.
                    default :
                        return null;
                }
            }
        }

        #region Non-translatable Funcs

        public abstract void SetRatio(Guid relatedAnswerID);
        public abstract void SetRatio(Dimension dimension);
        public abstract void ValidRatioSelected();
        public abstract List<LookRatioValidationError> ValidateRatioSelected();
        public abstract void SetFlankerSize (float flanker);
        public abstract void SetCenterSize (float center);
        public abstract void SetFirstSize (float first);
        public abstract void SetSecondSize(float second);
        /// <summary>
        /// ALook.ResetBaseLookFillFlags sets this to false on every base look in a look.
        /// </summary>
        public abstract bool FillLookFlag { get; set; }

        #endregion


    }
}
