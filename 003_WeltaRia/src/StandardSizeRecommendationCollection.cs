using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Media.Effects;
using System.Windows.Threading;
using ZALDETIA.CommonLibrary;
namespace WeltaRia
{
    /// <summary>
    /// Basic class to contain properties regarding a collection of StandardSizeRecommendation.  Includes window group target dimensions and missing dimension messages.
    /// </summary>
    public class StandardSizeRecommendationCollection : IStandardSizeRecommendationCollection, INotifyPropertyChanged
    {
        #region Data Members
        /// <summary>
        /// Both collections are bound to the UI dispatcher given to the constructor, if one is
        /// given.
        /// </summary>
        private ObservableCollectionAsync<IStandardSizeRecommendation> m_recommendations;
        private string m_missingDimensionsMessage;
        private ObservableCollectionAsync<string> m_missingDimensions;
        private string m_noRecommendationsMessage;
        private string m_RecommendationsFiltersMessage;
        private bool m_generationComplete;
        private float m_targetWidth;
        private float m_targetHeight;
        private string m_targetWidthName;
        private string m_targetHeightName;
        /// <summary>
        /// No constructor sets this, so Awards is null until a caller assigns it.
        /// </summary>
        private List<IStandardSizeRecommendationAward> m_awards;
        #endregion

        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Value used for width target value in interface.
        /// </summary>
        /// <param name="WidthTarget">Overall width target value.</param>
        /// <param name="HeightTarget">Overall height target value.</param>
        /// <param name="UIDispatch">UIDispatch for the UI control using <see cref="ObservableCollectionAsync"> to store recommendations.</param>
        public StandardSizeRecommendationCollection(float WidthTarget, float HeightTarget, Dispatcher UIDispatch)
        {
            // Display names come from the library resources. Only the five-argument constructor
            // lets the caller name them.
            m_targetWidth = WidthTarget;
            m_targetWidthName = WindowClassLibraryResources.Strings.LookTargetWidthDisplayName;
            m_targetHeight = HeightTarget;
            m_targetHeightName = WindowClassLibraryResources.Strings.LookTargetHeightDisplayName;

            m_recommendations = new ObservableCollectionAsync<IStandardSizeRecommendation>(UIDispatch);
            m_missingDimensions = new ObservableCollectionAsync<string>(UIDispatch);
        }

        /// <summary>
        /// Value used for width target value in interface without a UIDispatch setting.
        /// </summary>
        /// <param name="WidthTarget">Overall width target value.</param>
        /// <param name="HeightTarget">Overall height target value.</param>
        public StandardSizeRecommendationCollection(float WidthTarget, float HeightTarget)
        {
            m_targetWidth = WidthTarget;
            m_targetWidthName = WindowClassLibraryResources.Strings.LookTargetWidthDisplayName;
            m_targetHeight = HeightTarget;
            m_targetHeightName = WindowClassLibraryResources.Strings.LookTargetHeightDisplayName;

            // This constructor passes no dispatcher to the collections.
            m_recommendations = new ObservableCollectionAsync<IStandardSizeRecommendation>();
            m_missingDimensions = new ObservableCollectionAsync<string>();
        }

        /// <summary>
        /// Value used for width target value in interface.
        /// </summary>
        /// <param name="WidthTarget">Overall width target value.</param>
        /// <param name="HeightTarget">Overall height target value.</param>
        /// <param name="WidthTargetName">The width dimension display name.</param>
        /// <param name="HeightTargetName">The height dimension display name.</param>
        /// <param name="UIDispatch">UIDispatch for the UI control using <see cref="ObservableCollectionAsync"> to store recommendations.</param>
        public StandardSizeRecommendationCollection(float WidthTarget, float HeightTarget, string WidthTargetName, string HeightTargetName, Dispatcher UIDispatch)
        {
            // The names are taken as given. A null name is stored as null.
            m_targetWidth = WidthTarget;
            m_targetWidthName = WidthTargetName;
            m_targetHeight = HeightTarget;
            m_targetHeightName = HeightTargetName;

            m_recommendations = new ObservableCollectionAsync<IStandardSizeRecommendation>(UIDispatch);
            m_missingDimensions = new ObservableCollectionAsync<string>(UIDispatch);
        }

        /// <summary>
        /// Collection of <see cref="IStandardSizeRecommendation"> found meeting the overall width and height target settings.
        /// </summary>
        public ObservableCollectionAsync<IStandardSizeRecommendation> Recommendations
        {
            get { return m_recommendations; }
            // Unlike most setters here, this raises no PropertyChanged, so views bound to the old
            // collection are not told it was replaced.
            set { m_recommendations = value; }
        }

        /// <summary>
        /// Message stating why no recommendations were found when using standard sizes.
        /// </summary>
        public string MissingDimensionsMessage
        {
            get { return m_missingDimensionsMessage; }
            set 
            { 
                m_missingDimensionsMessage = value;
                // The string passed must match the property name exactly, or bindings will not
                // refresh.
                OnPropertyChanged("MissingDimensionsMessage");
            }
        }

        /// <summary>
        /// Collection of dimensionsIds that conditions are missing data to run on.
        /// </summary>
        public ObservableCollectionAsync<string> MissingDimensions
        {
            get { return m_missingDimensions; }
            set 
            { 
                m_missingDimensions = value;
                OnPropertyChanged("MissingDimensions");
            }
        }

        public string NoRecommendationsMessage
        {
            get { return m_noRecommendationsMessage; }
            set 
            { 
                m_noRecommendationsMessage = value;
                OnPropertyChanged("NoRecommendationsMessage");
            }
        }
        /// <summary>
        /// The property name and the notification use "Filtered", while the field is named
        /// m_RecommendationsFiltersMessage. Bindings must use the property name.
        /// </summary>
        public string RecommendationsFilteredMessage
        {
            get { return m_RecommendationsFiltersMessage; }
            set 
            { 
                m_RecommendationsFiltersMessage = value;
                OnPropertyChanged("RecommendationsFilteredMessage");
            }
        }

        /// <summary>
        /// Indicates whether or not we are done with the generation step.
        /// Used by the UI to know when it is safe to use the 
        /// <see cref="Recommendations"> collection.
        /// </summary>
        public bool GenerationIsComplete
        {
            // The UI reads Recommendations only after this turns true, so set it last, once the
            // collection is filled.
            get { return m_generationComplete; }
            set 
            { 
                m_generationComplete = value;
                OnPropertyChanged("GenerationIsComplete");
            }
        }

        /// <summary>
        /// The value of the "Target" overall window width to determine 
        /// the substitution based on.
        /// </summary>
        public float TargetWidth
        {
            get { return m_targetWidth; }
            set 
            { 
                // Changing a target raises a notification only. It does not regenerate the
                // recommendations.
                m_targetWidth = value; 
                OnPropertyChanged("TargetWidth");
            }
        }

        /// <summary>
        /// The value of the "Target" overall window height to
        /// determine the substitution based on.
        /// </summary>
        public float TargetHeight
        {
            get { return m_targetHeight; }
            set 
            { 
                m_targetHeight = value;
                OnPropertyChanged("TargetHeight");
            }
        }

        public string TargetWidthName
        {
            get { return m_targetWidthName; }
            set
            {
                m_targetWidthName = value;
                OnPropertyChanged("TargetWidthName");
            }
        }

        public string TargetHeightName
        {
            get { return m_targetHeightName; }
            set
            {
                m_targetHeightName = value;
                OnPropertyChanged("TargetHeightName");
            }
        }

        public List<IStandardSizeRecommendationAward> Awards
        {
            get { return m_awards; }
            // No change notification is raised for Awards.
            set { m_awards = value; }
        }

        protected void OnPropertyChanged(string name)
        {
            // The handler is copied first, so an unsubscribe between the null check and the call
            // cannot make it null.
            PropertyChangedEventHandler handler = PropertyChanged;
            if (handler != null)
            {
                handler(this, new PropertyChangedEventArgs(name));
            }
        }
    }
}
