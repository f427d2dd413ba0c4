using System;
using System.Windows.Forms;
using ZALDETIA.TrackingShared;
using ZALDETIA.CommonLibrary;
using WeltaRia.Tracking;
using ZALDETIA.ApplicationObject;
using System.Drawing;

namespace WeltaRia.Tracking
{
    public partial class BaseTrackingControl : UserControl
    {
        #region Private Members

        private int m_searchOption;
        private string m_searchString;

        TrackingDataAccess m_oDataAccess;
        clsApplicationObject m_clsApplicationObject;

        #endregion

        #region Default Constructor

        /// <summary>
        /// Default Constructor
        /// </summary>
        public BaseTrackingControl()
        {
            InitializeComponent();
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// selects the display info of a line item
        /// </summary>
        /// <param name="intSearchOption">search option</param>
        /// <param name="sSearchString">searchstring</param>
        public void SelectTrackingDisplay(int intSearchOption, string sSearchString)
        {
            trackingSearchControl1.SelectTrackingDisplay(intSearchOption, sSearchString);
        }

        /// <summary>
        /// selects highlited item on the control
        /// </summary>
        /// <param name="LineItemID">lineitem ID of a part</param>
        public void SelectHighlightedItemonListView(Guid LineItemID)
        {
            trackingDisplayControl1.SelectHighlightedItemonListView(LineItemID);
        }

        /// <summary>
        /// method intializes teh forms with appl object, icon and other propeties
        /// </summary>
        /// <param name="ClsAppObject">application object</param>
        /// <param name="icon">icon image</param>
        public void Initialize(clsApplicationObject ClsAppObject, Icon icon)
        {
            m_clsApplicationObject = ClsAppObject;

            // The data access object must exist before the display control is initialized below,
            // because that control is handed it.
            m_oDataAccess = new TrackingDataAccess(m_clsApplicationObject.AppConfig.SQLServerConnectionString,
                       m_clsApplicationObject.AppConfig.ResolutionHeight,
                       m_clsApplicationObject.AppConfig.ResolutionWidth,
                       0,
                       m_clsApplicationObject.User,
                       m_clsApplicationObject.AppConfig.DealerSystem,
                       m_clsApplicationObject.AppConfig.UseWorkCalendar,
                       true,
                       0);

            // Each call subscribes the handlers again, so Initialize is meant to run once per
            // control. A second call would run every search twice.
            InitializeCustomEvents();

            // Each search type is offered only if the user holds the matching security right. The
            // third option is always off.
            trackingSearchControl1.Initialize(m_clsApplicationObject.User.ValidateSecurity("MPTrackSearchSO"),
                                              m_clsApplicationObject.User.ValidateSecurity("MPTrackSearchWO"),
                                              false,
                                              m_clsApplicationObject.User.ValidateSecurity("MPTrackSearchShipment"));
            trackingDisplayControl1.Initialize(m_oDataAccess, m_clsApplicationObject);
        }
        #endregion

        #region Private Methods

        /// <summary>
        /// Intializes custom events between the controls
        /// </summary>
        private void InitializeCustomEvents()
        {
            trackingSearchControl1.Search += new SearchClick(OnSearch);
            trackingSearchControl1.ClearClick += new ClearClick(trackingSearchControl1_ClearClick);
            // This binds to the two-argument Refresh below, an overload of Control.Refresh(), not
            // to the parameterless one.
            trackingDisplayControl1.OnRefresh += new EventHandler(Refresh);
        }

        /// <summary>
        /// Raises the clearclick of tracking search
        /// </summary>
        void trackingSearchControl1_ClearClick()
        {
            // Clearing only resets the view. The stored search is kept, so a later Refresh repeats
            // it.
            trackingDisplayControl1.ChangeControlView(DisplayOptions.None);
        }

        /// <summary>
        /// on search button click event, intializes teh data for search
        /// </summary>
        /// <param name="searchOption">searchoption</param>
        /// <param name="searchString">searchstring</param>
        private void OnSearch(int searchOption, string searchString)
        {
            // The search runs before it is stored, so if DoSearch throws, Refresh keeps repeating
            // the previous search.
            trackingDisplayControl1.DoSearch(searchOption, searchString);

            //Storing the search options into local variable for refreshing the data
            m_searchOption = searchOption;
            m_searchString = searchString;
        }

        /// <summary>
        /// Raises the refresh button click event
        /// </summary>
        /// <param name="sender">sender object</param>
        /// <param name="e">traget event</param>
        void Refresh(object sender, EventArgs e)
        {
            // Before any search has run, this passes the field defaults, 0 and null.
            trackingDisplayControl1.DoSearch(m_searchOption, m_searchString);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            // Removing with a new delegate works because delegates compare equal by target and
            // method. Removing one that was never added does nothing.
            trackingSearchControl1.Search -= new SearchClick(OnSearch);
            trackingSearchControl1.ClearClick -= new ClearClick(trackingSearchControl1_ClearClick);
            trackingDisplayControl1.OnRefresh -= new EventHandler(Refresh);
            base.Dispose(disposing);
        }

        #endregion
    }
}
