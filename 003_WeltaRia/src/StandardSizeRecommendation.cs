using System;
using System.Collections.Generic;
using System.Linq;
using System.ComponentModel;
using System.Windows.Media.Imaging;

namespace WeltaRia
{
    /// <summary>
    /// <see cref="IStandardSizeRecommendation">
    /// Basic implementation class to represent properties and data regarding a potential standard size
    /// recommendation.  Class is helper based to allow recommendation tracking and display modification
    /// in the standard sizes display.
    /// </summary>
    public class StandardSizeRecommendation : IStandardSizeRecommendation
    {
        #region Data Members
        private string m_description;
        private double m_price;
        private string m_priceLabel;
        private string m_heightText;
        private string m_widthText;
        private BitmapImage m_image;
        private float m_totalDifference;
        private float m_largestDifference;
        private float m_nextLargestDifference;
        private float m_widthDifference;
        private float m_heightDifference;
        private bool m_isLargerThanIdeal;
        private bool m_containsCustomSizes;
        private List<IStandardSizeRecommendationAward> m_awards;
        /// <summary>
        /// Keyed by window ID. Each window lists the dimensions this recommendation sets on it.
        /// </summary>
        private Dictionary<Guid, List<DimensionToSet>> m_windowDimsToSet;
        private bool m_isSelected;
        /// <summary>
        /// Either mull may be null when the recommendation changes no mull in that direction.
        /// </summary>
        private StandardSizeRecommendationPossibleMull m_horizontalMullToTry;
        private StandardSizeRecommendationPossibleMull m_verticalMullToTry;
               
        #endregion
        #region IStandardSizeRecommendation Members

        /// <summary>
        /// Mapping of windows to coordinates of dimensions that
        /// should be set based on this recommendation parameters.
        /// </summary>
        public Dictionary<System.Guid, List<DimensionToSet>> WindowDimensionsToSet
        {
            get { return m_windowDimsToSet; }
            set { m_windowDimsToSet = value; }
        }

        /// <summary>
        /// Optional horizontal mull settings.
        /// </summary>
        public StandardSizeRecommendationPossibleMull HorizontalMullToTry
        {
            get { return m_horizontalMullToTry; }
            set { m_horizontalMullToTry = value; }
        }

        /// <summary>
        /// Optional vertical mull settings.
        /// </summary>
        public StandardSizeRecommendationPossibleMull VerticalMullToTry
        {
            get { return m_verticalMullToTry; }
            set { m_verticalMullToTry = value; }
        }

        public StandardSizeRecommendation()
        {
            // Both collections start empty, not null, so Equals and callers can enumerate them at
            // once.
            m_awards = new List<IStandardSizeRecommendationAward>();
            m_windowDimsToSet = new Dictionary<Guid, List<DimensionToSet>>();
        }

        /// <summary>
        /// Equality is by content. Every window in this instance must exist in obj, with the same
        /// number of dimension entries, each matching one entry there.
        /// </summary>
        public override bool Equals(object obj)
        {
            // The same reference is equal without comparing content.
            if (base.Equals(obj))
            {
                return true;
            }

            bool equals = false;
             
            StandardSizeRecommendation thisSizeRecommendation = obj as StandardSizeRecommendation;
            if (thisSizeRecommendation != null)
            {
                equals = this.m_windowDimsToSet.Count == thisSizeRecommendation.WindowDimensionsToSet.Count;
                // Only this instance's windows are enumerated. The window counts must match, so obj
                // cannot hold windows that are missing here.
                foreach (Guid windowID in this.m_windowDimsToSet.Keys)
                {
                    if (thisSizeRecommendation.WindowDimensionsToSet.ContainsKey(windowID))
                    {
                        bool isWindowEqual = true;
                        List<DimensionToSet> aWinDimtoSetTemp = thisSizeRecommendation.WindowDimensionsToSet[windowID];
                        List<DimensionToSet> aWinDimtoSet = m_windowDimsToSet[windowID];
                        if (aWinDimtoSetTemp.Count == aWinDimtoSet.Count)
                        {
                            foreach (DimensionToSet oWinDimtoSet in aWinDimtoSet)
                            {
                                DimensionToSet currentDimtoSet = oWinDimtoSet;
                                bool bDimensionMatchFound = false;
                                foreach (DimensionToSet oWinDimtoSetTemp in aWinDimtoSetTemp)
                                {
                                    DimensionToSet tempDimtoSet = oWinDimtoSetTemp;
                                    // An entry matches on the same DimensionID and AnswerID, and
                                    // on NumericValue: both null, or both set and within 0.001.
                                    // For example, 35.5 matches 35.5005 but not 35.502.
                                    if (currentDimtoSet.DimensionID == tempDimtoSet.DimensionID &&
                                        (currentDimtoSet.AnswerID == tempDimtoSet.AnswerID &&
                                        ((currentDimtoSet.NumericValue == tempDimtoSet.NumericValue) || 
                                        (currentDimtoSet.NumericValue.HasValue && tempDimtoSet.NumericValue.HasValue && 
                                        Math.Abs(currentDimtoSet.NumericValue.Value - tempDimtoSet.NumericValue.Value) < 0.001))))
                                    {
                                        bDimensionMatchFound = true;
                                        break;
                                    }
                                }

                                if (!bDimensionMatchFound)
                                {
                                    isWindowEqual = false;
                                    break;
                                }
                            }

                            // The mull checks run inside the per-window loop, once for each
                            // window.
                            bool isMullEqual = false;
                            bool isHorizontalEqual = false;

                            // A null mull on obj equals only a null mull here. Otherwise
                            // PossibleMull.Equals decides, which returns false for a null on this
                            // side.
                            if (thisSizeRecommendation.HorizontalMullToTry == null)
                            {
                                isHorizontalEqual = this.HorizontalMullToTry == null;
                            }
                            else
                            {
                                isHorizontalEqual = thisSizeRecommendation.HorizontalMullToTry.Equals(this.HorizontalMullToTry);
                            }

                            if (thisSizeRecommendation.VerticalMullToTry == null)
                            {
                                isMullEqual = this.VerticalMullToTry == null;
                            }
                            else
                            {
                                isMullEqual = thisSizeRecommendation.VerticalMullToTry.Equals(this.VerticalMullToTry);
                            }

                            if (isWindowEqual && isMullEqual && isHorizontalEqual)
                            {
                                // This window and both mulls match, so the next window is checked.
                                continue;
                            }
                        }

                        // Reached when the dimension counts differ or any dimension or mull check
                        // fails.
                        equals = false;
                        break;
                    }

                    // Reached when obj has no entry for this window.
                    equals = false;
                    break;
                }
            }

            return equals;
        }

        /// <summary>
        /// Web service description of the standard size
        /// </summary>
        public string Description
        {
            get { return m_description; }
            set { m_description = value; }
        }

        /// <summary>
        /// Estimated price of the entire unit for this recommendation
        /// </summary>
        public double Price
        {
            get
            {
                // Stored as given. PriceLabel is set separately and is not derived from it.
                return m_price;
            }
            set
            {
                m_price = value;
            }
        }

        /// <summary>
        /// Formatted estimated price of the entire unit for this recommendation.
        /// </summary>
        public string PriceLabel
        {
            get { return m_priceLabel; }
            set { m_priceLabel = value; }
        }

        /// <summary>
        /// Overall height of the window in text format for the UI
        /// </summary>
        public string HeightText
        {
            get { return m_heightText; }
            set { m_heightText = value; }
        }

        /// <summary>
        /// Overall width of the window in text format for UI
        /// </summary>
        public string WidthText
        {
            get { return m_widthText; }
            set { m_widthText = value; }
        }

        /// <summary>
        /// Image of the standard product.
        /// </summary>
        public BitmapImage Image
        {
            get { return m_image; }
            set { m_image = value; }
        }

        /// <summary>
        /// Overall difference between the target and this recommendation
        /// </summary>
        public float TotalDifference
        {
            // The difference fields are stored as given; nothing here computes or checks them
            // against each other.
            get { return m_totalDifference; }
            set { m_totalDifference = value; }
        }

        /// <summary>
        /// Largest difference between the height and width between
        /// the target and this recommendation
        /// </summary>
        public float LargestDifference
        {
            get { return m_largestDifference; }
            set { m_largestDifference = value; }
        }

        /// <summary>
        /// Next largest difference of the width and height between
        /// the target and this recommendation.  Values are used for
        /// sorting.
        /// </summary>
        public float NextLargestDifference
        {
            // Used after LargestDifference as a tie-breaker when sorting.
            get { return m_nextLargestDifference; }
            set { m_nextLargestDifference = value; }
        }

        /// <summary>
        /// Bool inidcating whether or not this recommendaiton is larger than the current settings
        /// </summary>
        public bool IsLargerThanIdeal
        {
            // Like the other plain setters, this raises no change notification.
            get { return m_isLargerThanIdeal; }
            set { m_isLargerThanIdeal = value; }
        }
        
        /// <summary>
        /// Indicates whether or not custom sizes were used to reach this recommendation.
        /// </summary>
        public bool ContainsCustomSizes
        {
            get { return m_containsCustomSizes; }
            set { m_containsCustomSizes = value; }
        }

        /// <summary>
        /// Only Awards raises change events, PropertyChanging before the field is replaced and
        /// PropertyChanged after.
        /// </summary>
        public List<IStandardSizeRecommendationAward> Awards
        {
            get { return m_awards; }
            set
            {
                OnPropertyChanging("Awards");
                m_awards = value;
                OnPropertyChanged("Awards");
            }
        }

        /// <summary>
        /// The total width difference between the targ window width and this recommendation.
        /// </summary>
        public float WidthDifference
        {
            get { return m_widthDifference; }
            set { m_widthDifference = value; }
        }

        /// <summary>
        /// The total height difference between the target window height and this recommendation.
        /// </summary>
        public float HeightDifference
        {
            get { return m_heightDifference; }
            set { m_heightDifference = value; }
        }

        /// <summary>
        /// Designates whether or not the user has selected to use this recommendation's settings in
        /// the standard sizes display.
        /// </summary>
        public bool IsSelected
        {
            get { return m_isSelected; }
            // Selecting a recommendation raises no notification, so the display must refresh
            // selection by other means.
            set { m_isSelected = value; }
        }

        /// <summary>
        /// Event required for the UI to track changes on the object in the collection.
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged;

        protected void OnPropertyChanged(string name)
        {
            PropertyChangedEventHandler handler = PropertyChanged;
            if (handler != null)
            {
                handler(this, new PropertyChangedEventArgs(name));
            }
        }

        /// <summary>
        /// Event required for the UI to track changes on the object in the collection.
        /// </summary>
        public event PropertyChangingEventHandler PropertyChanging;

        /// <summary>
        /// Same handler-copy pattern as OnPropertyChanged, for the event raised before a change.
        /// </summary>
        protected void OnPropertyChanging(string name)
        {
            PropertyChangingEventHandler handler = PropertyChanging;
            if (handler != null)
            {
                handler(this, new PropertyChangingEventArgs(name));
            }
        }
        #endregion
    }
}
