/*
 * Hosts a render control that shows a window group's drawings, with a row of toggle buttons to
 * switch between them, a preview overlay and a panel of status messages. Callers first call
 * InitializeDrawingControl and then UpdateDrawing. UpdateDrawing stores the window group and
 * configurator state, then takes the wrapping path or the non-wrapping path. The non-wrapping path
 * rebuilds m_lDrawings and its buttons, refreshes primes and calls DisplayDrawing. DisplayDrawing
 * and UpdateWrappingDrawing both record the shown primes in m_oOriginalDrawing, which HidePreview
 * puts back after ShowPreview swaps in other primes. CheckDrawingStatus can replace the drawing
 * with messages.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Media;
using System.Windows.Media.Effects;
using System.Windows.Shapes;
using DorroTo.RenderControl;
using DorroTo.RenderControl.Primes;
using WeltaRia.BusinessLogic;
using Point = System.Windows.Point;
using Rect = System.Windows.Rect;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.PerformanceData;
using WeltaRia.UI;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Interaction logic for DrawingContainer.xaml
    /// </summary>
    public partial class DrawingContainer
    {
        #region member variables
        /// <summary>
        /// Primes shown before a preview replaced them. HidePreview puts them back; DisplayDrawing
        /// and UpdateWrappingDrawing set it each time they finish.
        /// </summary>
        private ArrayList m_oOriginalDrawing;
        /// <summary>
        /// Primes last shown by ShowPreview. Once it is non-null, later previews no longer
        /// overwrite m_oOriginalDrawing.
        /// </summary>
        private ArrayList m_oPreviewDrawing;
        /// <summary>
        /// Drawings for the current window group, in the same order as the leading toggle buttons
        /// in wpAdditionalDrawings, so a button's panel index is also its index here.
        /// </summary>
        private DCDrawingList m_lDrawings;
        /// <summary>
        /// Index into m_lDrawings of the drawing on show. It starts at 0, and DisplayDrawing resets
        /// it to 0 when asked for an index out of range.
        /// </summary>
        private int m_iSelectedAdditionalDrawingIndex;
        private AWindowGroup m_oWindowGroup;
        private ResourceDictionary m_oStyles;
        /// <summary>
        /// Opacity for images that are not selected. ApplyDrawingConfigurationSettings sets it and
        /// SetSelectedImages applies it.
        /// </summary>
        private byte m_byteNotHotOpacity;
        private bool m_bCanRecordPerformanceData;
        private bool _showFullScreenButton;
        /// <summary>
        /// Last state passed to UpdateDrawing. It is compared on the next call to detect entry into
        /// ConfigClearedForNewBlock, and read by the button update and the status check.
        /// </summary>
        private CurrentConfiguratorState _configuratorState;
        /// <summary>
        /// Status messages from the previous check. They are passed back into
        /// GetCurrentDrawingStatus and are dropped when a new block starts.
        /// </summary>
        private DrawingStatusMessageList _drawingStatusMessages;
        private bool _showMessages;
        #endregion
        #region events
        /// <summary>
        /// Each event here only forwards add and remove to the inner render control container, so
        /// handlers are attached to that control itself.
        /// </summary>
        public event RenderControl.DXFGenerationHandler BeforeDXFGeneration
        {
            add { ctrlRenderControlContainer.BeforeDXFGeneration += value; }
            remove { ctrlRenderControlContainer.BeforeDXFGeneration -= value; }
        }
        public event RenderControl.DXFGenerationHandler AfterDXFGeneration
        {
            add { ctrlRenderControlContainer.AfterDXFGeneration += value; }
            remove { ctrlRenderControlContainer.AfterDXFGeneration -= value; }
        }
        public event RenderControl.BeforeSelectedOrUnselectedImageHandler BeforeSelectedOrUnselectedImage
        {
            add { ctrlRenderControlContainer.BeforeSelectedOrUnselectedImage += value; }
            remove { ctrlRenderControlContainer.BeforeSelectedOrUnselectedImage -= value; }
        }
        public event RenderControl.OnSelectedImagesHandler OnSelectedImages
        {
            add { ctrlRenderControlContainer.OnSelectedImages += value; }
            remove { ctrlRenderControlContainer.OnSelectedImages -= value; }
        }
        public event RenderControl.OnImageRotationHandler OnImageRotation
        {
            add { ctrlRenderControlContainer.OnImageRotation += value; }
            remove { ctrlRenderControlContainer.OnImageRotation -= value; }
        }
        public event EventHandler<CustomMenuItemClickedEventArgs> CustomMenuItemClicked
        {
            add { ctrlRenderControlContainer.CustomMenuItemClicked += value; }
            remove { ctrlRenderControlContainer.CustomMenuItemClicked -= value; }
        }
        #endregion
        #region public properties

        public bool ShowSimpleUnitDimensions { get; set; }

        /// <summary>
        /// Determines whether or not the DrawingContainer has been initialized to use the RenderControlContainer without
        /// exceptions.
        /// </summary>
        public bool DrawingContainerInitialized { get; private set; }

        /// <summary>
        /// Returns Guid.Empty until the inner render control has been initialized, instead of
        /// asking the inner control.
        /// </summary>
        public Guid SelectedImageID
        {
            get
            {
                if (ctrlRenderControlContainer.RenderControlInitialized)
                    return ctrlRenderControlContainer.SelectedImageID;
                else
                    return Guid.Empty;
            }
        }

        public IEnumerable<Guid> SelectedImageIDs
        {
            get { return ctrlRenderControlContainer.SelectedImageIDs; }
        }

        /// <summary>
        /// Reports false before the render control is initialized; after that it reports the inner
        /// control's rotation flag.
        /// </summary>
        public bool ImageIsRotated
        {
            get
            {
                if (!ctrlRenderControlContainer.RenderControlInitialized)
                    return false;
                return ctrlRenderControlContainer.ImageRotated;
            }
        }

        public ArrayList PrimeContainers
        {
            get { return ctrlRenderControlContainer.PrimeContainers; }
        }

        #endregion
        /// <summary>
        /// Clearing the panel removes every child that the markup placed in it, including the
        /// full-screen button if it is there. UpdateAdditionalDrawingButtonsForWindowGroup adds
        /// that button back when it is enabled.
        /// </summary>
        public DrawingContainer()
        {
            InitializeComponent();
            //Clear out the placeholder buttons
            wpAdditionalDrawings.Children.Clear();

            //Set the user-facing strings.
            tbPreviewLabel.Text = DecGraphicResources.Strings.Preview;
        }

        /// <summary>
        /// The render control is initialized first. If that call throws,
        /// DrawingContainerInitialized stays false and none of the display flags are stored.
        /// </summary>
        public void InitializeDrawingControl(RenderControlConstructionParameters parameters, bool showFullScreenButton, bool showMessages, bool canRecordPerformanceData)
        {
            ctrlRenderControlContainer.InitializeRenderControl(parameters);
            DrawingContainerInitialized = true;
            _showFullScreenButton = showFullScreenButton;
            _showMessages = showMessages;
            m_bCanRecordPerformanceData = canRecordPerformanceData;
        }

        public void ApplyDrawingConfigurationSettings(CombinedProductSelectionAndDECConfiguration config, ConfigurationSessionContexts context)
        {
            // Copies the drawing colours and fill options from the app configuration straight onto
            // the render control.
            ctrlRenderControlContainer.FallbackBackgroundColor = config.ConfiguratorAppConfig.DrawingBackgroundColor;
            ctrlRenderControlContainer.WindowFillOption = config.ConfiguratorAppConfig.DrawingWindowFillOption;
            ctrlRenderControlContainer.WindowFillInnerColor = config.ConfiguratorAppConfig.DrawingWindowFillInnerColor;
            ctrlRenderControlContainer.WindowFillOuterColor = config.ConfiguratorAppConfig.DrawingWindowFillOuterColor;
            ctrlRenderControlContainer.WindowFillWithHotColor = config.ConfiguratorAppConfig.DrawingWindowFillWithHotColor;
            ctrlRenderControlContainer.CustomBackgroundImage = config.ConfiguratorAppConfig.CustomRenderBackgroundImage;
            ctrlRenderControlContainer.LineColorInsteadOfWhite = config.ConfiguratorAppConfig.DrawingLineColorInsteadOfWhite;
            // The opacity is only stored here and takes effect the next time SetSelectedImages
            // runs.
            m_byteNotHotOpacity = config.ConfiguratorAppConfig.DrawingUnhighlightOpacity;
            // if we're wrapping, ignore the hot color and rotation settings
            if (context != ConfigurationSessionContexts.Wrapping)
            {
                // In the wrapping context AllowRotation and HotColor keep whatever values the
                // render control already has.
                ctrlRenderControlContainer.AllowRotation = config.ConfiguratorAppConfig.AllowRotationInRenderControl;
                ctrlRenderControlContainer.HotColor = config.ConfiguratorAppConfig.DrawingHighlightColor;
            }
        }

        #region public methods
        /// <summary>
        /// False both when the render control has no prime list and when the list is empty.
        /// </summary>
        public bool HasDrawingPrimes()
        {
            ArrayList arPrimes = ctrlRenderControlContainer.PrimeContainers;
            return arPrimes != null && arPrimes.Count > 0;
        }

        /// <summary>
        /// Picks the preview that matches the drawing on show in all four fields (details drawing
        /// ID, display name, DrawMe number, window display string). If nothing is selected or
        /// nothing matches, an empty prime list is shown under the preview label.
        /// </summary>
        public void ShowPreview(IEnumerable<DCDrawing> previewDrawings)
        {
            DCDrawing previewDrawing = null;

            if (previewDrawings != null)
            {
                SelectedDrawingInformation drawingInfo = GetSelectedDrawingInformation();
                previewDrawing = drawingInfo == null ? null : previewDrawings.FirstOrDefault(x =>
                    x.DS.DetailsDrawingsID == drawingInfo.DetailDrawingID
                    && x.DS.DisplayName == drawingInfo.DisplayName
                    && x.DS.DrawMeNumber == drawingInfo.DrawMeNumber
                    && x.DS.WindowDisplayString == drawingInfo.WindowDisplayString);
            }

            // The original primes are captured only before the first preview. A second preview in
            // a row therefore does not save the first preview as the original.
            if (m_oPreviewDrawing == null)
                m_oOriginalDrawing = ctrlRenderControlContainer.PrimeContainers;
            grdPreviewLabel.Visibility = Visibility.Visible;
            if (previewDrawing == null || previewDrawing.oPCS == null)
                ctrlRenderControlContainer.PrimeContainers = new ArrayList();
            else
                ctrlRenderControlContainer.PrimeContainers = previewDrawing.oPCS;
            
            ctrlRenderControlContainer.Redraw();
            // Kept after Redraw so it holds exactly what the render control now displays.
            m_oPreviewDrawing = ctrlRenderControlContainer.PrimeContainers;
        }

        /// <summary>
        /// Hides the label and restores m_oOriginalDrawing. If that is null, the render control is
        /// given null primes.
        /// </summary>
        public void HidePreview()
        {
            grdPreviewLabel.Visibility = Visibility.Collapsed;
            ctrlRenderControlContainer.PrimeContainers = m_oOriginalDrawing;
            ctrlRenderControlContainer.Redraw();
        }

        /// <summary>
        /// Returns null when there is no drawing list or the stored index is outside it. Otherwise
        /// it copies the four fields that ShowPreview and
        /// DisplayDrawingFromSelectedDrawingInformation use to find the same drawing again.
        /// </summary>
        public SelectedDrawingInformation GetSelectedDrawingInformation()
        {
            SelectedDrawingInformation info = null;

            if (m_lDrawings != null && m_iSelectedAdditionalDrawingIndex >= 0 &&
                m_iSelectedAdditionalDrawingIndex < m_lDrawings.Count)
            {
                DCDrawing drawing = m_lDrawings[m_iSelectedAdditionalDrawingIndex];

                info = new SelectedDrawingInformation()
                {
                    DetailDrawingID = drawing.DS.DetailsDrawingsID,
                    DisplayName = drawing.DS.DisplayName,
                    DrawMeNumber = drawing.DS.DrawMeNumber,
                    WindowDisplayString = drawing.DS.WindowDisplayString
                };
            }

            return info;
        }

        /// <summary>
        /// Shows the first drawing whose four fields equal drawingInfo. Nothing happens when no
        /// window group is loaded or no drawing matches.
        /// </summary>
        public void DisplayDrawingFromSelectedDrawingInformation(SelectedDrawingInformation drawingInfo)
            {
            if (m_lDrawings != null && m_oWindowGroup != null)
            {
                for (int i = 0; i < m_lDrawings.Count; i++)
                {
                    DCDrawing drawing = m_lDrawings[i];

                    // Compares by field values rather than by index, so a drawing can be found
                    // again after m_lDrawings has been rebuilt in another order.
                    if (drawing.DS.DetailsDrawingsID == drawingInfo.DetailDrawingID
                        && drawing.DS.DisplayName == drawingInfo.DisplayName
                        && drawing.DS.DrawMeNumber == drawingInfo.DrawMeNumber
                        && drawing.DS.WindowDisplayString == drawingInfo.WindowDisplayString)
                    {
                        DisplayDrawing(i);
                        break;
                    }
                }
            }
                }

        public void SetSelectedImages(List<Guid> imageIDs, bool forceRedraw, bool controlClickMode)
        {
            // With no selection outside control-click mode, unselected images are drawn fully
            // opaque (255). Otherwise the configured unhighlight opacity dims them.
            ctrlRenderControlContainer.NotHotOpacity = (imageIDs.Count == 0 && !controlClickMode) ? (byte)255 : m_byteNotHotOpacity;
            List<Guid> currentSelectedIDs = ctrlRenderControlContainer.SelectedImageIDs;
            //By default, don't redraw.
            if (!forceRedraw)
            {
                //Check if the new list contains all of the images previously selected.
                bool previouslyContainAllNew = false;
                // The sets count as equal when the counts match and every new ID is already
                // selected, so order does not matter. For example, selected {A,B} and new {B,A}
                // skips the redraw, while new {A} redraws.
                if (currentSelectedIDs.Count == imageIDs.Count)
                {
                    previouslyContainAllNew = true;
                    foreach (Guid id in imageIDs)
                    {
                        if (!currentSelectedIDs.Contains(id))
                        {
                            previouslyContainAllNew = false;
                            break;
                        }
                    }
                }
                //If they're all already there, no need to re-draw.
                //Else, re-draw.
                forceRedraw = !previouslyContainAllNew;
            }
            if (forceRedraw)
            {
                // Only reached when forced or when the selection really changed, which avoids
                // needless redraws.
                ctrlRenderControlContainer.SetActiveImageItems(imageIDs);
            }
        }
        #endregion
        #region styles
        /// <summary>
        /// The dictionary is kept so that toggle buttons created later in
        /// UpdateAdditionalDrawingButtonsForWindowGroup take the AdditionalDrawing style from it.
        /// </summary>
        public void SetStyles(ResourceDictionary styles)
        {
            m_oStyles = styles;

            tbPreviewLabel.Style = UIHelper.GetStyle(StyleTarget.TextBlock, "PreviewLabel", m_oStyles);
            ((Polygon)vbrPreviewLabel.Visual).Style = UIHelper.GetStyle(StyleTarget.Shape, "PreviewLabel", m_oStyles);
            wpAdditionalDrawings.Style = UIHelper.GetStyle(StyleTarget.Panel, "AdditionalDrawings", m_oStyles);
        }

        /// <summary>
        /// Merges the dictionaries into this control's resources before the lookup, so
        /// TryFindResource can find BasePolygonPreviewLabel in them. When the key is not found, the
        /// polygon keeps its current style.
        /// </summary>
        public void SetStylesFromSteps(System.Collections.ObjectModel.Collection<ResourceDictionary> mergedDictionary)
        {
            if (mergedDictionary != null)
            {
                foreach (ResourceDictionary rd in mergedDictionary)
                {
                    Resources.MergedDictionaries.Add(rd);
                }
            }

            object obj = TryFindResource("BasePolygonPreviewLabel");
            if (obj != null)
            {
                ((Polygon)vbrPreviewLabel.Visual).Style = (Style)obj;
            }
            // The message panel gets the same dictionaries so its styling follows the steps.
            drawingMessagesContainer.UpdateStyleDictionary(mergedDictionary);
        }

        /// <summary>
        /// m_oStyles is not reset here, so buttons created after this still receive styles from it.
        /// </summary>
        public void ClearStyles()
        {
            tbPreviewLabel.Style = null;
            // Only the polygon's style is cleared; the polygon stays so later style calls can set it again.
            ((Polygon)vbrPreviewLabel.Visual).Style = null;
            wpAdditionalDrawings.Style = null;
        }
        #endregion styles
        /// <summary>
        /// After this, m_lDrawings is null, so GetSelectedDrawingInformation returns null and
        /// button clicks do nothing.
        /// </summary>
        public void Dispose()
        {
            ctrlRenderControlContainer.Dispose();
            m_oWindowGroup = null;
            m_lDrawings = null;
        }

        /// <summary>
        /// Updates the drawing steps for a windowgroup
        /// </summary>
        /// <param name="windowGroup"></param>
        /// <param name="context"></param>
        /// <param name="subConfigContextInfo"></param>
        /// <param name="configuratorState"></param>
        public void UpdateDrawing(AWindowGroup windowGroup, ConfigurationSessionContexts context, SubconfiguratorContextInformation subConfigContextInfo, CurrentConfiguratorState configuratorState)
        {
            // The window group is stored even when the render control is not initialized, so later
            // calls such as DisplayDrawingFromSelectedDrawingInformation can use it.
            m_oWindowGroup = windowGroup;
            
            // when the configurator state changes to ConfigClearedForNewBlock, clear the drawing status messages.
            if (configuratorState == CurrentConfiguratorState.ConfigClearedForNewBlock && configuratorState != _configuratorState)
            {
                // Messages are dropped only on the transition into ConfigClearedForNewBlock.
                // Repeated calls in that same state keep the list that CheckDrawingStatus built.
                _drawingStatusMessages = null;
            }
            // The new state must be stored before the status check and the button update, because
            // both read _configuratorState.
            _configuratorState = configuratorState;

            // Without an initialized render control, only the window group and state are recorded
            // and nothing is drawn.
            if (ctrlRenderControlContainer.RenderControlInitialized)
            {
                if (configuratorState == CurrentConfiguratorState.NotYetStarted)
                {
                    // if the project hasn't been started yet, there's no real need to check renderability up-front.
                    // Since, at this stage, there are no primes nor a windowgroup at all.
                    CheckDrawingStatus(0);
                    return;
                }
                if (context == ConfigurationSessionContexts.Wrapping)
                {
                    UpdateWrappingDrawing(subConfigContextInfo);
                }
                else
                {
                    UpdateNonWrappingDrawing();
                }
            }
        }

        /// <summary>
        /// Rebuilds the drawing list, refreshes primes for the primary drawing and for drawings
        /// that draw into the primary prime container, then shows the drawing selected before the
        /// update, or the first one if that index no longer exists.
        /// </summary>
        private void UpdateNonWrappingDrawing()
                {
            // Read before the rebuild, because UpdateAdditionalDrawingButtonsForWindowGroup
            // replaces m_lDrawings while DisplayDrawing overwrites the index.
            int selectedBeforeUpdate = m_iSelectedAdditionalDrawingIndex;

            //Update the lsit of additional drawing buttons for the current window group.
            UpdateAdditionalDrawingButtonsForWindowGroup();

            // Every drawing is marked stale. Drawings not refreshed in the loop below are then
            // refreshed by DisplayDrawing only when they are actually shown.
            m_lDrawings.SetOutOfDate(true);

            DCDrawing primaryDrawing = null;

            foreach (var drawing in m_lDrawings)
            {
                // DrawMe number 0 marks the primary drawing. It is refreshed after the loop rather
                // than inside it.
                if (drawing.DS.DrawMeNumber == 0)
                {
                    primaryDrawing = drawing;
                }
                else if (drawing.DS.DrawsIntoPrimaryPC)
                {
                    BusinessLogicDEC.GetLatestPrimes(drawing, m_oWindowGroup);
                }
            }

            if (primaryDrawing == null) //Outlying - draws into PH container, display as primary.
            {
                // With no primary drawing, the whole window group is drawn directly.
                m_oWindowGroup.DrawMe();
            }
            else
            {
                BusinessLogicDEC.GetLatestPrimes(primaryDrawing, m_oWindowGroup);
            }
            
            DisplayDrawing(selectedBeforeUpdate);
        }

        /// <summary>
        /// whether the drawing can be displayed or not
        /// </summary>
        private void HandleDrawingCanBeDisplayed(bool canBeDisplayed)
        {
            // Hides the render control when nothing can be displayed. The full-screen control is
            // enabled or disabled to match.
            ctrlRenderControlContainer.Visibility = canBeDisplayed ? Visibility.Visible : Visibility.Collapsed;
            // When the owner has assigned DrawingEnabledUpdated, it decides what to enable and the
            // full-screen button is not touched here.
            if (DrawingEnabledUpdated != null)
            {
                DrawingEnabledUpdated(canBeDisplayed);
            }
            else
            {
                buttonFullScreenImage.IsEnabled = canBeDisplayed;
            }
        }

        public delegate void DrawingEnabledChangedHandler(bool enabled);
        /// <summary>
        /// Public delegate field that the owner assigns; it receives the same flag that sets the
        /// render control's visibility.
        /// </summary>
        public DrawingEnabledChangedHandler DrawingEnabledUpdated;
        /// <summary>
        /// Wrapping has three cases. A non-empty special-order drawing is shown as is. A
        /// special-order flag with a null drawing shows a head-mullion message instead. Otherwise
        /// the mull window group at the wrapping index is drawn.
        /// </summary>
        private void UpdateWrappingDrawing(SubconfiguratorContextInformation subConfigContextInfo)
        {
            m_oWindowGroup.DrawMe();
            //HeadMullions are not currently displayed using PrimeContainers - that part of the drawing is still
            //considered old-style, while the rest is that way.
            //This is a hack to get around that, to keep things simple.

            if (m_oWindowGroup.HaveSpecialOrderDrawing && m_oWindowGroup.SpecialOrderDrawing != null && m_oWindowGroup.SpecialOrderDrawing.Count > 0)
            {
                BusinessLogicDEC.UpdateLayerContainerDisplayName(m_oWindowGroup.SpecialOrderDrawing, m_oWindowGroup.DataAccess);
                ctrlRenderControlContainer.PrimeContainers = m_oWindowGroup.SpecialOrderDrawing;
                HandleDrawingCanBeDisplayed(true);
            }
            else if (m_oWindowGroup.HaveSpecialOrderDrawing && m_oWindowGroup.SpecialOrderDrawing == null)
            {
                //If the drawing can't be drawn, show/hide the things that should be hidden/shown.
                ctrlRenderControlContainer.PrimeContainers = new PrimeContainerList();
                // Disables the display before the message panel replaces it.
                HandleDrawingCanBeDisplayed(false);
                DrawingStatusMessageList messages = new DrawingStatusMessageList()
                {
                    new DrawingStatusMessage(false, true, DrawingStatusMessageType.NotRenderable_HeadMullion)
                };

                drawingMessagesContainer.UpdateMessages(new DrawingMessagesViewModel(messages));
                drawingMessagesContainer.Visibility = Visibility.Visible;
                ctrlRenderControlContainer.Visibility = Visibility.Collapsed;
            }
            else
            {
                HandleDrawingCanBeDisplayed(true);
                //Since wrapping decks are not separate window groups when doing detailing/the walkthrough,
                //make sure to get drawing information from the correct place.
                int wrappingIndex = subConfigContextInfo.WrappingIndex;

                // An index of -1 or past the end leaves the render control's primes unchanged from
                // before this call.
                if (wrappingIndex > -1 && wrappingIndex < m_oWindowGroup.mullWindowGroups.Count)
                {
                    AMullWindowGroup mullWindowGroup = m_oWindowGroup.mullWindowGroups[wrappingIndex];
                    mullWindowGroup.CommonDLL.DrawMe();
                    ArrayList ar = mullWindowGroup.GetPrimeContainers();

                    // An empty result also leaves the previous primes on screen.
                    if (ar.Count > 0)
                    {
                        BusinessLogicDEC.UpdateLayerContainerDisplayName(ar, m_oWindowGroup.DataAccess);
                        ctrlRenderControlContainer.PrimeContainers = ar;
                    }
                }
            }

            // Records what is now shown so that HidePreview has something to restore.
            if (ctrlRenderControlContainer.RenderControlInitialized && ctrlRenderControlContainer.PrimeContainers != null)
            {
                m_oOriginalDrawing = ctrlRenderControlContainer.PrimeContainers;
            }
            else
            {
                m_oOriginalDrawing = null;
            }
            grdPreviewLabel.Visibility = Visibility.Collapsed;
        }

        /// <summary>
        /// Selects and shows one drawing. The index is clamped first; for example, 5 with three
        /// drawings becomes 0. The toggle buttons are synced, stale primes refreshed, and status
        /// messages win over the drawing. Display is disabled when there is nothing to show.
        /// </summary>
        private void DisplayDrawing(int selectedDrawingIndex)
        {
            //If the drawings list is empty, hide the things that we should hide.
            if (m_lDrawings == null || m_lDrawings.Count == 0)
            {
                //If the drawing can't be drawn, show/hide the things that should be hidden/shown.
                CheckDrawingStatus(0);
                // Gives the render control an empty list so the previous window group's drawing
                // does not stay on screen.
                ctrlRenderControlContainer.PrimeContainers = new PrimeContainerList();
                return;
            }
            
            //Make sure the drawing to display is valid.  Fix it if it is not.
            if (selectedDrawingIndex < 0 || selectedDrawingIndex >= m_lDrawings.Count)
                selectedDrawingIndex = 0;

            // The clamped index is stored, so GetSelectedDrawingInformation always reports a
            // drawing that exists.
            m_iSelectedAdditionalDrawingIndex = selectedDrawingIndex;
            
            int iCounter = 0;
            //Update the toggle buttons
            foreach (ToggleButton button in wpAdditionalDrawings.Children)
            {
                // Every child is cast to ToggleButton, including the full-screen button and
                // collapsed spare buttons. Only the child at the selected index is checked; all
                // others, the full-screen button included, are unchecked.
                button.IsChecked = iCounter == m_iSelectedAdditionalDrawingIndex;
                iCounter++;
            }

            //Get drawing info
            var drawing = m_lDrawings[selectedDrawingIndex];

            //Check to make sure it's not old.  If it is, update it.
            if (drawing.OutOfDate)
            {
                // Only drawings still marked by SetOutOfDate are refreshed, which spares drawings
                // that UpdateNonWrappingDrawing already refreshed.
                BusinessLogicDEC.GetLatestPrimes(drawing, m_oWindowGroup);
            }

            // When status messages are shown, the primes are left as they were and only the
            // display is disabled.
            if (CheckDrawingStatus(selectedDrawingIndex))
            {
                HandleDrawingCanBeDisplayed(false);
            }
            //If the drawing is Overridden and has no prime containers, there is nothing to display.
            else if (drawing.Overridden && drawing.oPCS == null)
            {
                HandleDrawingCanBeDisplayed(false);
                ctrlRenderControlContainer.PrimeContainers = new PrimeContainerList();
            }
            else
            {
                //Get the latest drawing names for pallets, etc, in case the language was changed since this was last fetched.
                BusinessLogicDEC.UpdateLayerContainerDisplayName(drawing.oPCS, m_oWindowGroup.DataAccess);

                //Set hiding of dimensions
                ctrlRenderControlContainer.HideDimensions = drawing.DS.UseStandardLogicForWhetherToDisplayDimensions
                    ? !BusinessLogicDEC.ShowDimensions(m_oWindowGroup, ShowSimpleUnitDimensions)
                    : drawing.DS.HideDimensionLinesOnDEC;

                //Gets the selected image IDs to pass into RenderControl at the end.
                List<Guid> selectedImages = ctrlRenderControlContainer.SelectedImageIDs ?? new List<Guid>();

                //Display the drawing and ensure it is at full size.
                ctrlRenderControlContainer.PrimeContainers = drawing.oPCS;
                ctrlRenderControlContainer.SetActiveImageItems(selectedImages);
                ctrlRenderControlContainer.Redraw();
                ctrlRenderControlContainer.Visibility = Visibility.Visible;

                // Primes that produced nothing count the same as a drawing that cannot be
                // displayed.
                if (ctrlRenderControlContainer.PrimeContainers.Count > 0)
                {
                    HandleDrawingCanBeDisplayed(true);
                }
                else
                {
                    HandleDrawingCanBeDisplayed(false);
                }
            }

            // Set in every branch after the empty-list return, so HidePreview restores whatever
            // this call left on screen.
            m_oOriginalDrawing = ctrlRenderControlContainer.PrimeContainers;
            grdPreviewLabel.Visibility = Visibility.Collapsed;
        }

        /// <summary>
        /// Updates the drawing status messages and shows them in place of the drawing when there are any.
        /// </summary>
        /// <returns>True if status messages are being shown.</returns>
        private bool CheckDrawingStatus(int selectedDrawingIndex)
        {
            // When messages are turned off, nothing is computed, visibility is untouched, and the
            // result is always false.
            bool showingWarning = false;
            if (_showMessages)
            {
                // Receives the previous list and whatever it returns replaces it. A null result
                // means there is nothing to report.
                _drawingStatusMessages = BusinessLogicDEC.GetCurrentDrawingStatus(m_oWindowGroup, _configuratorState, m_lDrawings, selectedDrawingIndex, _drawingStatusMessages);

                if (_drawingStatusMessages != null)
                {
                    drawingMessagesContainer.UpdateMessages(new DrawingMessagesViewModel(_drawingStatusMessages));
                    drawingMessagesContainer.Visibility = Visibility.Visible;
                    // The messages take the render control's place rather than sitting beside it.
                    ctrlRenderControlContainer.Visibility = Visibility.Collapsed;

                    showingWarning = true;
                }
                else
                {
                    drawingMessagesContainer.Visibility = Visibility.Collapsed;
                    ctrlRenderControlContainer.Visibility = Visibility.Visible;
                }
            }

            return showingWarning;
        }

        /// <summary>
        /// Walks the panel backwards so RemoveAt never shifts a child that has not been visited
        /// yet. The click handler is detached before each button is removed. The drawing list is
        /// emptied in place rather than set to null.
        /// </summary>
        public void ClearAdditionalDrawingButtons()
        {
            for (int i = wpAdditionalDrawings.Children.Count - 1; i >= 0; i--)
            {
                ((ToggleButton)wpAdditionalDrawings.Children[i]).Click -= oAdditionalDrawingButton_Click;
                wpAdditionalDrawings.Children.RemoveAt(i);
            }
            if (m_lDrawings != null)
                m_lDrawings.Clear();
        }

        public bool IsDisplayingDrawing()
        {
            // Used as the test for whether a drawing is showing, so a collapsed render control
            // that is showing messages counts as not displaying.
            return ctrlRenderControlContainer.Visibility == Visibility.Visible;
        }
        
        /// <summary>
        /// The drawing list is always rebuilt from the available sections, with fresh DCDrawing
        /// objects. The buttons are rebuilt only when the number of sections or any section's
        /// DrawMe number, display name or window display string differs. In the NotYetStarted and
        /// ConfigClearedForNewBlock states the method returns early, so m_lDrawings keeps its
        /// previous list.
        /// </summary>
        private void UpdateAdditionalDrawingButtonsForWindowGroup()
        {
            //Do not display at all if the state is not started or cleared for a new block
            if (_configuratorState == CurrentConfiguratorState.NotYetStarted || _configuratorState == CurrentConfiguratorState.ConfigClearedForNewBlock)
            {
                return;
            }

            DrawingSectionList drawingSections = BusinessLogicDEC.GetAvailableDrawingsForDEC(m_oWindowGroup, null, true);
            // A count mismatch, including a first call where there is no list yet, forces a button
            // rebuild without comparing the sections.
            bool bUpdatingButtons = m_lDrawings == null || m_lDrawings.Count != drawingSections.Count;
            if (!bUpdatingButtons)
            {
                //Check to see if the existing list of drawings is different.  Should only update
                //when required to prevent flicker on re-drawing.
                for (int iCounter = 0; iCounter < m_lDrawings.Count; iCounter++)
                {
                    DrawingSection section = drawingSections[iCounter];
                    DrawingSection compareWith = m_lDrawings[iCounter].DS;
                    if (section.DrawMeNumber != compareWith.DrawMeNumber
                        || section.DisplayName != compareWith.DisplayName
                        || section.WindowDisplayString != compareWith.WindowDisplayString)
                    {
                        bUpdatingButtons = true;
                        break;
                    }
                }
            }
            // Done after the comparison because the comparison reads the old list.
            m_lDrawings = new DCDrawingList(drawingSections.Select(x => new DCDrawing(x)));
            //If buttons need to be updated, do so now - remove old buttons, add new ones as required.
            if (bUpdatingButtons)
            {
                // The panel shows when there is more than one drawing to choose from or a
                // full-screen button to host; for example, one section with no full-screen button
                // collapses it.
                bool additionalDrawingsVisible = drawingSections.Count > 1 || _showFullScreenButton;
                if (!additionalDrawingsVisible)
                {
                    wpAdditionalDrawings.Visibility = Visibility.Collapsed;
                }
                double iMaxWidth = 0.0;
                int iFarthestIndexUsed = 0;

                //Remove the fullscreen button if it's present so that we can add more buttons before it.
                if (_showFullScreenButton && wpAdditionalDrawings.Children.IndexOf(buttonFullScreenImage) >= 0)
                {
                    // Removed so that reused buttons are all drawing buttons and new ones are
                    // appended before it, keeping button order equal to drawing order.
                    wpAdditionalDrawings.Children.RemoveAt(wpAdditionalDrawings.Children.IndexOf(buttonFullScreenImage));
                }

                //Check if an existing button can be re-used, or if more have to be created.
                //Gets the maximum width required as well.
                foreach (DrawingSection section in drawingSections)
                {
                    ToggleButton btn;
                    if (wpAdditionalDrawings.Children.Count > iFarthestIndexUsed)
                    {
                        // Buttons are reused by position, so the button at index n always stands
                        // for section n.
                        btn = (ToggleButton)wpAdditionalDrawings.Children[iFarthestIndexUsed];
                    }
                    else
                    {
                        btn = new ToggleButton
                        {
                            Margin = new Thickness(0, 3, 3, 3)
                        };
                        btn.Click += oAdditionalDrawingButton_Click;
                        wpAdditionalDrawings.Children.Add(btn);
                    }
                    btn.Visibility = Visibility.Visible;
                    // Looks up the button text in the details translation table, keyed by the
                    // section's details drawing ID, with the section's own display name passed
                    // along.
                    string displayName = m_oWindowGroup.DataAccess.TranslateMessage(section.DisplayName, section.DetailsDrawingsID.ToString(), TranslationTables.Details, "Name");
                    btn.Content = displayName;
                    // The tag holds the DrawMe number; clicks are resolved by panel index instead
                    // of by this tag.
                    btn.Tag = section.DrawMeNumber;
                    btn.ToolTip = section.WindowDisplayString;

                    // Styles given through SetStyles take precedence. The merged-dictionary
                    // resource reference is only used when none were given.
                    if (m_oStyles != null)
                    {
                        btn.Style = UIHelper.GetStyle(StyleTarget.All, "AdditionalDrawing", m_oStyles);
                    }
                    else if (Resources.MergedDictionaries != null && Resources.MergedDictionaries.Count > 0)
                    {
                        btn.SetResourceReference(StyleProperty, "BaseToggleButtonAdditionalDrawing");
                    }

                    iFarthestIndexUsed++;
                    // Measured with the font values the button reports after its style has been
                    // set. The widest label sets a common width.
                    iMaxWidth = Math.Max(iMaxWidth, ProductTreeImage.MeasureTextWidth(displayName, (FontFamily)btn.GetValue(FontFamilyProperty), (FontStyle)btn.GetValue(FontStyleProperty), (FontWeight)btn.GetValue(FontWeightProperty), (FontStretch)btn.GetValue(FontStretchProperty), (double)btn.GetValue(FontSizeProperty)));
                }

                // Adds 8 to the widest text width, so labels measuring 60 and 75 give every button
                // a width of 83.
                iMaxWidth += 8;

                //Set widths.
                int iCounter = 0;
                // The full-screen button is still out of the panel at this point, so its width is
                // left alone.
                foreach (ToggleButton btn in wpAdditionalDrawings.Children)
                {
                    btn.Width = iMaxWidth;
                    if (iCounter >= iFarthestIndexUsed)
                    {
                        // Buttons beyond the number of sections are collapsed rather than removed,
                        // so a later rebuild can reuse them.
                        btn.Visibility = Visibility.Collapsed;
                    }
                    iCounter++;
                }

                if (_showFullScreenButton)
                {
                    buttonFullScreenImage.Visibility = Visibility.Visible;
                    //And add the fullscreen button back in.
                    if (wpAdditionalDrawings.Children.IndexOf(buttonFullScreenImage) < 0)
                    {
                        // Appended last so it stays after all the drawing buttons.
                        wpAdditionalDrawings.Children.Add(buttonFullScreenImage);
                    }
                }

                if (additionalDrawingsVisible)
                {
                    wpAdditionalDrawings.Visibility = Visibility.Visible;
                }
            }
        }

        private void oAdditionalDrawingButton_Click(object sender, RoutedEventArgs e)
        {
            if (m_oWindowGroup != null && m_lDrawings != null)
            {
                // The panel index equals the drawing index because drawing buttons come first and
                // in list order.
                int iIndex = wpAdditionalDrawings.Children.IndexOf(sender as UIElement);
                DisplayDrawing(iIndex);

                //identify iso drawings for performance data
                if (m_bCanRecordPerformanceData)
                {
                    //Record isometric views: 3D drawings of the primary type
                    if ((m_lDrawings[iIndex].DS.Is3D && m_lDrawings[iIndex].DS.Type == DrawingSectionType.Primary))
                    {
                        // Records one isometric view, only for 3D drawings of the primary type,
                        // and only when the owner allowed performance recording.
                        AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(OperationType.IsometricViewsPerUserSession, true, ConfiguratorTypes.WindowAndDoor, 1, true, m_oWindowGroup.DataAccess.CurrentBrandID, m_lDrawings[iIndex].DS.DisplayName);
                    }
                }
            }
        }

        private void buttonFullScreenImage_Click(object sender, RoutedEventArgs e)
        {
            // Unchecked at once so that the toggle button acts like a plain button and never stays
            // pressed.
            buttonFullScreenImage.IsChecked = false;
            if (ViewLargeImage != null)
            {
                ViewLargeImage();
            }
        }

        public delegate void ViewLargeImageHandler();
        /// <summary>
        /// Public delegate field that the owner assigns; when it is null, the full-screen click
        /// only resets the button.
        /// </summary>
        public ViewLargeImageHandler ViewLargeImage;
    }
}
