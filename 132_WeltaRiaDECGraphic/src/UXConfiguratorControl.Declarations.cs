/*
 * Shared declarations for the partial UXConfiguratorControl class: a private style enum, delegate
 * signatures, dependency properties for layout and dimension-grid sizing, static state shared by
 * every instance, and small parameter holders. The delegates and holder types let work and results
 * be passed between methods as a single object or callback. The members that use them are defined
 * in the class's other partial files.
 */
using System.Xaml;
using System.Windows;
using System.Windows.Media.Imaging;
using System.ComponentModel;
using System.Windows.Controls;
using System.Xml.Serialization;
using System.Windows.Interop;
using System.Windows.Forms.Integration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using WeltaRia.ProgrammingPoints;
using WeltaRia.BusinessLogic;

using DecGraphicResources = WeltaRia.DECGraphic.DecGraphicResources;
using Data = WeltaRia.Data;

namespace WeltaRia.DECGraphic
{
    #region UXConfiguratorControl class
    /// <summary>
    /// Interaction logic for UXConfiguratorControl.xaml
    /// </summary>
    public partial class UXConfiguratorControl : UserControl, IUnitIsCompleteDisplayHost
    {
        #region enums

        /// <summary>
        /// Distinguishes a base configurator style from a custom one when styles are combined.
        /// </summary>
        private enum CombinedConfiguratorStyleType
        { Base, Custom };

        #endregion

        #region delegates

        /// <summary>
        /// Private callbacks carrying a nomenclature search result with its price, images, or the
        /// BackgroundWorker that produced it. These signatures have the form needed to hand results
        /// back to another thread through a dispatcher.
        /// </summary>
        private delegate void UpdateAdvancedAnswerPricingDelegate(Data.NomenclatureSearchResult result, double totalPrice);
        /// <summary>
        /// Public callbacks for previewing a drawing and for reporting pricing, warnings and
        /// limitation lists for a question and its answer tag.
        /// </summary>
        public delegate void PreviewDrawingDelegate(QuestionInformation question, AnswerTag answerTag, AWindowGroup windowgroup);
        public delegate void UpdateAnswerPricingDelegate(AnswerPricing answerPricing);
        public delegate void UpdateAnswerWarningsDelegate(QuestionInformation question, AnswerTag answerTag, LimitationList messages);
        public delegate void PassLimitationsListToUIDelegate(QuestionInformation question, LimitationList limitations);
        private delegate void SetProductMatchAnswerImageDelegate(System.Windows.Media.Imaging.BitmapImage image, bool forBrandImage);
        private delegate void AddAdvancedAnswerDelegate(BackgroundWorker worker, Data.NomenclatureSearchResult result, CustomerPricingOutput price, BitmapImage productImage, BitmapImage brandImage);
        private delegate void IncrementAdvancedAnswerProgressDelegate(BackgroundWorker worker);

        #endregion

        #region public properties

        /// <summary>
        /// Each property is registered with no metadata, so until set it holds the default for its
        /// type: false for the bools, 0.0 for the relative widths and ratio, and 0 for the cell
        /// sizes.
        /// </summary>
        public static readonly DependencyProperty IsSubconfiguratorProperty = DependencyProperty.Register("IsSubconfigurator", typeof(bool), typeof(UXConfiguratorControl));
        public static readonly DependencyProperty BehindSubconfiguratorProperty = DependencyProperty.Register("BehindSubconfigurator", typeof(bool), typeof(UXConfiguratorControl));
        public static readonly DependencyProperty DefaultLeftSideRelativeWidthProperty = DependencyProperty.Register("DefaultLeftSideRelativeWidth", typeof(double), typeof(UXConfiguratorControl));
        public static readonly DependencyProperty DefaultRightSideRelativeWidthProperty = DependencyProperty.Register("DefaultRightSideRelativeWidth", typeof(double), typeof(UXConfiguratorControl));
        public static readonly DependencyProperty DimensionAnswerGridMinCellSizeProperty = DependencyProperty.Register("DimensionAnswerGridMinCellSize", typeof(int), typeof(UXConfiguratorControl));
        public static readonly DependencyProperty DimensionAnswerGridMaxCellSizeProperty = DependencyProperty.Register("DimensionAnswerGridMaxCellSize", typeof(int), typeof(UXConfiguratorControl));
        public static readonly DependencyProperty DimensionAnswerGridAnswerControlToCellRatioProperty = DependencyProperty.Register("DimensionAnswerGridAnswerControlToCellRatio", typeof(double), typeof(UXConfiguratorControl));
        
        #endregion

        #region private variables

        /// <summary>
        /// Static, so every instance of the control shares one lock and one flag rather than having
        /// its own.
        /// </summary>
        private static object m_oStyleLocker = new object();
        private static bool m_bProductSearchLogPurged = false;
        #endregion

        #region private structs

        /// <summary>
        /// Because this is a struct, assigning or passing it copies it. Setting Cancelled on a copy
        /// does not change the original.
        /// </summary>
        private struct DoMinMaxPreviewParams
        {
            public bool Cancelled { get; set; }
            public BackgroundWorker BehindTheScenesWorker { get; set; }
            public AnswerPredictionParameters OverarchingPredictionParams { get; set; }
        }

        /// <summary>
        /// Groups a window-group snapshot, data access and the current and previous recommendations
        /// into one object so they can be passed as a single argument.
        /// </summary>
        private class SizeRecommendationParams
        {
            public WindowGroupCloneSnapshot WindowGroupSnapShot { get; set; }
            public Data.IAppDataAccess DataAccess { get; set; }
            public IStandardSizeRecommendationCollection SizeRecommendations { get; set; }
            public ObservableCollectionAsync<IStandardSizeRecommendation> PrevRecs { get; set; }
        }

        /// <summary>
        /// Holds both the recommendations to validate and the collection that receives the
        /// validated ones.
        /// </summary>
        private class SizeRecommendationValidationParams
        {
            public WindowGroupCloneSnapshot WindowGroupSnapShot { get; set; }
            public Data.IAppDataAccess DataAccess { get; set; }
            public IStandardSizeRecommendationCollection SizeRecommendationsToValidate { get; set; }
            public IStandardSizeRecommendationCollection ValidatedRecommendations { get; set; }
        }
        #endregion
    }

    #endregion
}
