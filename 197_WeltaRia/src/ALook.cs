using System;
using System.Collections.Generic;
using System.Linq;

namespace WeltaRia
{
    /// <summary>
    ///   Represents a single window (possibly composed of many sub windows) on a monitor
    ///   Defines the look that windows will take (dimensions and ratios of base windows).  This may perhaps be a composite of many baselooks.
    ///   Derived classes will provide LookAction and the sizing functions
    /// </summary>
    public abstract class ALook<T, U, V, W>
        where T : ABaseLook 
        where U : IStandardSizeRecommendation
        where V : IStandardSizeRecommendationAward
        where W : IStandardSizeRecommendationCollection
    {
        /// <summary>
        /// Identifier of the look as stored in the database; only the full constructor sets it, so
        /// the empty and limited constructors leave it at 0.
        /// </summary>
        protected int m_LookID;

        protected float m_width;
        protected float m_height;
        protected LookStatusFlag m_lookAction;

        /// <summary>
        /// A null bound in any of these four means there is no limit on that side.
        /// </summary>
        protected float? m_minWidth;
        protected float? m_maxWidth;
        protected float? m_minHeight;
        protected float? m_maxHeight;

        protected LookConfigurations m_lookConfiguration;

        /// <summary>
        /// The full constructor stores these lists as references and does not copy them, so changes
        /// the caller makes later show up in this look. The empty and limited constructors leave
        /// them null.
        /// </summary>
        protected List<T> m_baseLooks;

        protected float m_specifiedFirstSize;
        protected float m_specifiedSecondSize;
        protected float m_specifiedFlankerSize;
        protected float m_specifiedCenterSize;

        protected List<Ratio> m_possibleRatios;
        /// <summary>
        /// Stays null until a derived class sets it in SetRatio. SpecifySize relies on that null to
        /// mean "nothing specified yet".
        /// </summary>
        protected Ratio m_SelectedRatio;

        protected W m_possibleRecommendations;
        protected U m_selectedRecommendation;

        /// <summary>
        ///   Storage for the calculated sizes for each sub window, to speed up calculation time (only recalculate when necessary)
        /// </summary>
        protected List<float> m_baseLookSizes;

        /// <summary>
        ///   Storage for the calculated BaseLook positions for each window.  Used to speed up calculation time (only recalculate when necessary)
        /// </summary>
        protected Dictionary<int, List<float>> m_baseLookWindowSizes;

        /// <summary>
        ///   Empty constructor for a look
        /// </summary>
        public ALook()
        {
        }

        /// <summary>
        ///  Proper Constructor for a look, take in id, min/max height and width, list of composing BaseLooks and list of possible ratios
        /// </summary>
        /// <param name="lookID">ID of Look, to be used when loading a study from the database</param>
        /// <param name="minWidth">Minimum allowed width for the look.  Null indicated that there is no minimum</param>
        /// <param name="maxWidth">Maximum allowed width for the look.  Null indicated that there is no maximum</param>
        /// <param name="minHeight">Minimum allowed height for the look.  Null indicated that there is no minimum</param>
        /// <param name="maxHeight">Maximum allowed height for the look.  Null indicated that there is no maximum</param>
        /// <param name="baseLooks">List of BaseLooks that compose this look</param>
        /// <param name="possibleRatios">List of possible ratios between subwindows (should all have length equal to the summ of the widths / heights of the BaseLooks_)</param>
        public ALook(int lookID, LookConfigurations lookConfig, float? minWidth, float? maxWidth, float? minHeight, float? maxHeight, List<T> baseLooks, List<Ratio> possibleRatios)
            : this(minWidth, maxWidth, minHeight, maxHeight)
        {
            // The chained limited constructor has already stored the min/max bounds before these
            // assignments run.
            m_LookID = lookID;
            m_lookConfiguration = lookConfig;
            m_baseLooks = baseLooks;
            m_possibleRatios = possibleRatios;
        }

        /// <summary>
        ///   Limited constructor for a Look.  Takes min and max widths and heights as args, but instantiates the look as an empty shell
        /// </summary>
        /// <param name="minWidth">the minimum allowed width for the look</param>
        /// <param name="maxWidth">the maximum allowed width for the look</param>
        /// <param name="minHeight">the minimum allowed height for the look</param>
        /// <param name="maxHeight">the maximum allowed height for the look</param>
        public ALook(float? minWidth, float? maxWidth, float? minHeight, float? maxHeight)
        {
            m_minWidth = minWidth;
            m_minHeight = minHeight;
            m_maxWidth = maxWidth;
            m_maxHeight = maxHeight;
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
        /// Read only. A ratio can only be selected through the abstract SetRatio overloads, so
        /// derived classes decide which ratio is valid.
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
                // With no ratio selected there is no specified size, so this returns null rather
                // than a stale 0.
                if (m_SelectedRatio == null)
                    return null;
                switch (m_SelectedRatio.Type)
                {
                    case RatioTypes.SpecifyCenter:
                        return m_specifiedCenterSize;
                    case RatioTypes.SpecifyFlankers:
                        return m_specifiedFlankerSize;
                    case RatioTypes.SpecifyLeftOrBottom:
                        return m_specifiedFirstSize;
                    case RatioTypes.SpecifyRightOrTop:
                        return m_specifiedSecondSize;
                    // SpecifyRatios, and any other type, sizes panes purely by ratio and has no
                    // fixed pane size.
                    default:
                        return null;
                }
            }
        }

        public List<T> BaseLooks
        {
            get
            {
                return m_baseLooks;
            }
        }

        /// <summary>
        /// Resets the Fill Look Flag for all base looks contained in this look
        /// </summary>
        public void ResetBaseLookFillFlags()
        {
            // Throws NullReferenceException if the look was built with the empty or limited
            // constructor and no base looks were set.
            foreach (T b in this.BaseLooks)
            {
                b.FillLookFlag = false;
            }
        }

        public U SelectedSizeRecommendation
        {
            get
            {
                return this.m_selectedRecommendation;
            }
            set
            {
                this.m_selectedRecommendation = value;
            }
        }
        public W PossibleSizeRecommendations
        {
            get
            {
                return this.m_possibleRecommendations;
            }
            set
            {
                this.m_possibleRecommendations = value;
            }
        }
        #region Non-translatable methods
        public abstract float GetWidth();
        public abstract void SetWidth(float w);

        public abstract float GetHeight();
        public abstract void SetHeight(float h);
        
        public abstract void SetFlankerSize (float flanker);
        public abstract void SetCenterSize (float center);
        public abstract void SetFirstSize (float first);
        public abstract void SetSecondSize(float second);
        
        public abstract void SetRatio(Guid relatedAnswerID);
        public abstract void SetRatio(Dimension dimension);

        /// <summary>
        /// baseLookIndex is a position in BaseLooks, in the order the base looks were supplied.
        /// </summary>
        public abstract void SetBaseLookRatio(Guid relatedAnswerID, int baseLookIndex);
        public abstract void ValidRatioSelected();
        public abstract List<LookRatioValidationError> ValidateRatioSelected();
        public abstract void SetBaseLookSpecifySize ( int baseLookIndex, RatioTypes dimType, float dimValue );
        
        public abstract LookStatusFlag LookAction { get; set; }
        #endregion
    }
}
