/*
 * Hosts a render control where the user picks the place for a mull within a window group, and
 * checks that choice before the wizard moves on. The constructor copies drawing colours from the
 * app config and builds a BusinessLogicStacking object for the group. Redraw asks that object for
 * candidate sites, hands them to the render control and preselects the site it reports. Next, or a
 * double-click while something is selected, runs ValidateStacking on the selected image IDs,
 * stores the result in SelectedSites and raises NextButtonClick only when it passes. The host must
 * call CleanUp to detach and dispose the render control.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using ZALDETIA.CommonLibrary;
using WeltaRia.BusinessLogic;
using WC = DorroTo.RenderControl;

namespace WeltaRia.UI
{
    /// <summary>
    /// Interaction logic for CtrlChooseMullingSite.xaml
    /// </summary>
    public partial class CtrlChooseMullingSite : UserControl
    {
        /// <summary>
        /// Created for the window group in the constructor and used by both Redraw and Validate.
        /// CleanUp sets it to null.
        /// </summary>
        private BusinessLogicStacking m_oBusinessLogicStacking;
        private ParadigmPlusAppConfig AppConfig;
        /// <summary>
        /// Title used for the message boxes that Validate shows.
        /// </summary>
        private string m_CaptionText;
        private AWindowset m_oSelectedWindowSet;
        private AWindow m_oSelectedWindow;
        /// <summary>
        /// Filled by Redraw from a GenerateSites out parameter, so it stays false until the first
        /// Redraw. The UsingCopyAndMullWorkFlow setter reads it to decide whether the hint is
        /// shown.
        /// </summary>
        private bool m_bHintVisibleState;
        private bool m_bUsingCopyAndMullWorkFlow;

        /// <summary>
        /// Callbacks for the host, each raised only when assigned. NextButtonClick fires only after
        /// Validate succeeds.
        /// </summary>
        public EventHandler NextButtonClick;
        public EventHandler CancelButtonClick;
        public EventHandler BackButtonClick;

        /// <summary>
        /// Set only by a successful Validate, so it holds the sites from the last validation that
        /// passed. CleanUp clears it.
        /// </summary>
        public MullingSiteList SelectedSites { get; private set; }

        public bool CanceledDueToNoMullingSites { get; private set; }

        /// <summary>
        /// Setting this updates hint visibility at once. With the workflow on, the hint is Hidden
        /// and keeps its layout space. With it off, the hint is Visible if the last Redraw reported
        /// one and Collapsed otherwise, so setting it before Redraw collapses the hint. The flag
        /// also limits clicks to a single selection in the selection handler.
        /// </summary>
        public bool UsingCopyAndMullWorkFlow
        {
            get
            {
                return m_bUsingCopyAndMullWorkFlow;
            }
            set
            {
                m_bUsingCopyAndMullWorkFlow = value;
                if (m_bUsingCopyAndMullWorkFlow)
                {
                    textBlockHint.Visibility = Visibility.Hidden;
                }
                else
                {
                    textBlockHint.Visibility = m_bHintVisibleState && !UsingCopyAndMullWorkFlow ? Visibility.Visible : Visibility.Collapsed;
                }

            }
        }

        /// <summary>
        /// Looks up each named style in the given dictionary for the two text blocks and three
        /// buttons created by InitializeComponent.
        /// </summary>
        public void SetStyles(ResourceDictionary styles)
        {
            textBlockSelectLocation.Style = UIHelper.GetStyle(StyleTarget.WindowSetEditor, "MullingChooseSiteSelect", styles);
            textBlockHint.Style = UIHelper.GetStyle(StyleTarget.WindowSetEditor, "MullingChooseSiteHint", styles);
            btnBack.Style = UIHelper.GetStyle(StyleTarget.Dialog, "MullingChooseSiteBack", styles);
            btnNext.Style = UIHelper.GetStyle(StyleTarget.Dialog, "MullingChooseSiteNext", styles);
            btnCancel.Style = UIHelper.GetStyle(StyleTarget.Dialog, "MullingChooseSiteCancel", styles);
        }

        public CtrlChooseMullingSite()
        {            
            InitializeComponent();
        }

        /// <summary>
        /// Attaches the selection and double-click handlers that CleanUp later removes, and copies
        /// highlight, fill and background settings from the config. The back button is collapsed
        /// when showBackButton is false.
        /// </summary>
        public CtrlChooseMullingSite(AWindowGroup WG, ParadigmPlusAppConfig AppConfig, bool FromUXConfigurator, string captionText, bool showBackButton = true)
            : this()
        {
            renderControl.BeforeSelectedOrUnselectedImage += new WC.RenderControl.BeforeSelectedOrUnselectedImageHandler(renderControl_BeforeSelectedOrUnselectedImage);
            renderControl.OnDoubleClick += new DorroTo.RenderControl.RenderControl.OnDoubleClickHandler(renderControl_OnDoubleClick);
            renderControl.HotColor = AppConfig.NonConfiguratorDrawingHighlightColor;
            renderControl.WindowFillInnerColor = AppConfig.DrawingWindowFillInnerColor;
            renderControl.WindowFillOuterColor = AppConfig.DrawingWindowFillOuterColor;
            renderControl.WindowFillOption = AppConfig.DrawingWindowFillOption;
            renderControl.FallbackBackgroundColor = AppConfig.DrawingBackgroundColor;
            renderControl.LineColorInsteadOfWhite = AppConfig.DrawingLineColorInsteadOfWhite;
            renderControl.SkipDuplicateCustomBackgroundSettings = FromUXConfigurator;
            m_CaptionText = captionText;

            this.AppConfig = AppConfig;
            m_oBusinessLogicStacking = new BusinessLogicStacking(WG);
            btnBack.Visibility = showBackButton ? Visibility.Visible : Visibility.Collapsed;
            textBlockSelectLocation.Visibility = Visibility.Visible;
        }

        /// <summary>
        /// Runs the main constructor and also keeps the window set and window chosen earlier.
        /// CleanUp clears both.
        /// </summary>
        public CtrlChooseMullingSite(AWindowGroup WG, ParadigmPlusAppConfig AppConfig, bool FromUXConfigurator, string captionText, AWindowset selectedWindowSet, AWindow selectedWindow, bool showBackButton)
            : this(WG, AppConfig, FromUXConfigurator, captionText, showBackButton)
        {
            m_oSelectedWindow = selectedWindow;
            m_oSelectedWindowSet = selectedWindowSet;
        }

        /// <summary>
        /// Runs before the render control applies a selection change. In the copy-and-mull workflow
        /// the list is reset to the latest clicked ID, so a new click replaces the selection
        /// instead of extending it. No additional entries are reported, and true is returned in
        /// every case.
        /// </summary>
        private bool renderControl_BeforeSelectedOrUnselectedImage(Guid LatestSelection, bool WasSelected, bool CtrlClick, out List<Guid> AdditionalEntries)
        {
            AdditionalEntries = new List<Guid>();

            if (UsingCopyAndMullWorkFlow)
            {
                // ensure that only one window/window set can be selected

                renderControl.SelectedImageIDs.Clear();
                renderControl.SelectedImageIDs.Add(LatestSelection);
            }

            return true;
        }

        private void renderControl_OnDoubleClick(float X, float Y)
        {
            // A double-click acts as Next only when something is selected, and it still goes
            // through Validate.
            if (renderControl.SelectedImageIDs.Count > 0)
            {
                btnNext_Click(this, new RoutedEventArgs());  // raise click event on Next button
            }
        }

        private void btnCancel_Click(object sender, RoutedEventArgs e)
        {
            if (CancelButtonClick != null)
            {
                CancelButtonClick(sender, e);
            }
        }

        private void btnNext_Click(object sender, RoutedEventArgs e)
        {
            if (Validate())
            {
                if (NextButtonClick != null)
                {
                    NextButtonClick(sender, e);
                }
            }
        }
        
        private void btnBack_Click(object sender, RoutedEventArgs e)
        {
            if (BackButtonClick != null)
            {
                BackButtonClick(sender, e);
            }
        }

        /// <summary>
        /// Passes the current selection to ValidateStacking. Success stores the computed mulling
        /// sites. Errors show the message plainly, warnings show it with a warning icon, and both
        /// keep the user on this step. Any other result also returns false.
        /// </summary>
        private bool Validate()
        {
            MullingSiteList oMullingSites = null;
            string sMessage = null;
            switch (m_oBusinessLogicStacking.ValidateStacking(renderControl.SelectedImageIDs, out oMullingSites, out sMessage))
            {
                case StackingValidation.WithoutErrors:
                    SelectedSites = oMullingSites;
                    return true;
                case StackingValidation.WithErrors:
                    System.Windows.Forms.MessageBox.Show(sMessage, m_CaptionText);
                    return false;
                case StackingValidation.WithMullSiteWarning:
                    System.Windows.Forms.MessageBox.Show(sMessage, m_CaptionText, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                    return false;
            }
            return false;
        }

        public void Redraw()
        {

            MullingSite oPrimedMullingSite = null;
            Boolean bHideDimensions;
            WC.Primes.PrimeContainerList oPrimeContainers;

            // Besides the sites, this call refreshes m_bHintVisibleState, which the
            // UsingCopyAndMullWorkFlow setter reads.
            m_oBusinessLogicStacking.GenerateSites(out oPrimedMullingSite, out bHideDimensions, out oPrimeContainers, out m_bHintVisibleState);

            // When GenerateSites returns true, dimensions are shown; when it returns false, they
            // are hidden.
            renderControl.HideDimensions = !bHideDimensions;
            renderControl.PrimeContainers = oPrimeContainers;
            if (oPrimedMullingSite != null)
            {
                // Preselects the site that GenerateSites marks as primed, so validation can pass
                // without a click. When there is none, the render control keeps whatever selection
                // it had.
                renderControl.SelectedImageID = oPrimedMullingSite.ID;
            }
            
            renderControl.Redraw();
        }

        /// <summary>
        /// Detaches the handlers attached in the constructor, disposes the render control and its
        /// host, and drops references. Removing with a new delegate instance works because C#
        /// delegate removal matches on target and method.
        /// </summary>
        public void CleanUp()
        {
            if (renderControl != null)
            {
                // removing this results in a memory leak that keeps the MullingControl around -- along with all the Frames and ZALDETIA2D objects used in it.
                renderControl.BeforeSelectedOrUnselectedImage -= new WC.RenderControl.BeforeSelectedOrUnselectedImageHandler(renderControl_BeforeSelectedOrUnselectedImage);
                renderControl.OnDoubleClick -= new DorroTo.RenderControl.RenderControl.OnDoubleClickHandler(renderControl_OnDoubleClick);
                renderControl.Dispose();
            }

            if (wfhRenderControlHost != null)
            {
                wfhRenderControlHost.Dispose();
            }

            m_oSelectedWindow = null;
            m_oSelectedWindowSet = null;
            m_oBusinessLogicStacking = null;
            SelectedSites = null;
         }
    }
}
