/*
 * Lets the user pick how to mull a unit into a window group: add a new unit, copy grouped units,
 * copy a single unit, or remove a unit. The constructor decides which radio buttons are shown and
 * enabled, based on allowedActions, the app config and the caller's flags, then checks one as the
 * starting choice. RadioButtonSelected swaps a child control into brdControlContainer based on the
 * checked radio: a site picker for a new unit, or a unit picker for copy or remove. In the copy
 * flow, the unit picker's Next validates the unit, then swaps in a site picker whose Next
 * validates again with the chosen sites and closes with DialogResult true. The caller then reads
 * ChosenMullingAction, SelectedSites, SelectedWindow and SelectedWindowSet. In assessment mode the
 * options are hidden and the line item's quote attachment images are shown instead.
 * AddUnitSideBySide wraps the dialog and a product selection form in a retry loop.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Forms;
using System.Windows.Interop;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using System.Windows.Resources;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.BusinessLogic;
using Binding = System.Windows.Data.Binding;
using Point = System.Windows.Point;
using Image = System.Windows.Controls.Image;
using Brushes = System.Windows.Media.Brushes;
using FontFamily = System.Windows.Media.FontFamily;

namespace WeltaRia.UI
{
    public partial class FormChooseMullingOptions : WPFWindowWrapper, IDisposable
    {
        #region Private Members
        /// <summary>
        /// Site-picking control, created lazily by RadioButtonSelected for a new unit and rebuilt
        /// in copy-and-mull mode by MullUnitCheck. It stays null until one of those runs, so
        /// SelectedSites returns null before then.
        /// </summary>
        private CtrlChooseMullingSite m_ctrlChooseMullingSite;
        /// <summary>
        /// Unit-picking control for the copy and remove actions, created once and reused. Its
        /// WindowsWithX list holds windows whose marks must be cleared through ClearXForWindowCopy
        /// before switching views or closing.
        /// </summary>
        private CtrlChooseMullingUnit m_ctrlChooseMullingUnit;

        /// <summary>
        /// Group being edited. Its LibraryObject is used for the copy-eligibility checks and for
        /// clearing window marks.
        /// </summary>
        private AWindowGroup m_oWindowGroup;
        /// <summary>
        /// App config that supplies the radio text overrides and the AllowCopyAndMull switch, and
        /// is passed to both child controls.
        /// </summary>
        private ParadigmPlusAppConfig m_oConfig;
        /// <summary>
        /// Passed unchanged to every CtrlChooseMullingSite this window creates.
        /// </summary>
        private bool m_bFromUXConfigurator;
        /// <summary>
        /// Window IDs supplied by the caller. When not null, RadioButtonSelected preselects them in
        /// the unit control and locks the options around that selection.
        /// </summary>
        private List<Guid> m_lSeletedWindowIDs;
        /// <summary>
        /// True only when allowedActions includes AddCopyOfPartialUnit and the form is not for an
        /// assessment. It controls whether the single-unit copy radio is shown, here and in
        /// BackButtonClick.
        /// </summary>
        private bool m_bEnableCopyAndMullSingleUnit;
        /// <summary>
        /// Stored assessment flag. The constructor itself branches on its forAssessment parameter.
        /// </summary>
        private bool m_bForAssessment;
        /// <summary>
        /// Quote held for the dialog's lifetime and released in Dispose.
        /// </summary>
        private clsQuotation m_Quote;
        /// <summary>
        /// Style dictionary used to restyle the radios and handed to each child control. When null,
        /// nothing is restyled.
        /// </summary>
        private ResourceDictionary _currentStyles;

        //Delegates

        public delegate bool CanMullUnitHandler(bool bLongCheck, bool mullAndCopy, AWindowset selectedWindowSet, AWindow selectedWindow, MullingSiteList selectedMullingSites);
        #endregion
        #region Public Members
        /// <summary>
        /// Optional validation callback. When null, every unit and site choice is accepted. Both
        /// call sites pass true for bLongCheck and mullAndCopy. The site list is null when checking
        /// a unit and filled when checking the site.
        /// </summary>
        public CanMullUnitHandler CanMullUnitCheckEvent;
        #endregion

        #region Properties
        /// <summary>
        /// Set by RadioButtonSelected from whichever radio is checked, and by the caller for
        /// reading after ShowDialog. BackButtonClick also uses it to rebuild the unit control in
        /// the right mode.
        /// </summary>
        public MullingActions ChosenMullingAction { get; set; }
        /// <summary>
        /// Forwards to the site control, so it reflects the last site view shown. Returns null if
        /// no site control exists.
        /// </summary>
        public MullingSiteList SelectedSites
        {
            get
            {
                if (m_ctrlChooseMullingSite != null)
                    return m_ctrlChooseMullingSite.SelectedSites;
                return null;
            }
        }
        /// <summary>
        /// Set only after MullUnitCheck accepts a unit. The new-unit Next path resets both
        /// selections to null, which is how AddUnitSideBySide tells the new-unit result apart from
        /// a copy.
        /// </summary>
        public AWindow SelectedWindow { get; private set; }
        public AWindowset SelectedWindowSet { get; private set; }
        #endregion

        #region Contructors
        
        /// <summary>
        /// Builds the XAML controls. The full constructor chains here so the radios and panels
        /// exist before it touches them.
        /// </summary>
        public FormChooseMullingOptions()
        {
            InitializeComponent();
        }
        
        /// <summary>
        /// Setup order matters: styles and icon first, then fields, then radio texts. After that
        /// come action gating, the forced new-unit override, assessment images, and finally the
        /// initial check. The initial check comes last because checking a radio can raise its
        /// Checked event.
        /// </summary>
        public FormChooseMullingOptions(AWindowGroup WG, ParadigmPlusAppConfig AppConfig, bool FromUXConfigurator,
                                       Icon icon, string captionText, bool mullNewUnit, List<Guid> selectedItems, bool forceNewMullUnit, bool forAssessment, clsQuotation quote, clsApplicationObject appObject, bool allowRemoveUnit, List<MullingActions> allowedActions, ResourceDictionary currentStyles)
            : this()
        {
            _currentStyles = currentStyles;
            // Applies the named radio styles from _currentStyles, so it must follow the assignment
            // above.
            UpdateStyles();
            SetIconFromWinFormsIcon(icon);
            Title = captionText;
            m_oWindowGroup = WG;
            m_oConfig = AppConfig;
            m_bFromUXConfigurator = FromUXConfigurator;
            m_bForAssessment = forAssessment;
            m_Quote = quote;
            // Reads m_oConfig, so it has to run after the config field is assigned.
            InitializeRadioTexts();
            m_lSeletedWindowIDs = selectedItems;

            // With a null or empty allowedActions list, nothing in this block runs. No radio is
            // disabled here, and the single-copy radio's visibility is left as it was.
            if (allowedActions != null && allowedActions.Count > 0)
            {
                m_bEnableCopyAndMullSingleUnit = !forAssessment && allowedActions.Contains(MullingActions.AddCopyOfPartialUnit);
                rdoCopyAndMullSingle.Visibility = m_bEnableCopyAndMullSingleUnit ? Visibility.Visible : Visibility.Collapsed;
                if (m_bEnableCopyAndMullSingleUnit)
                {
                    //We need to enable the Copy & Mull Single option in the UI only if there is at least one window that can be copied
                    rdoCopyAndMullSingle.IsEnabled = false;
                    // Visits every window in every set. One copyable window is enough to enable
                    // the single-copy radio.
                    foreach (AWindowset windowSet in m_oWindowGroup.WindowSets)
                        foreach (AWindow window in windowSet.Windows)
                        {
                            CanWindowBeCopiedParameters canWindowBeCopiedParameters = new CanWindowBeCopiedParameters(m_oWindowGroup, window);
                            if (m_oWindowGroup.LibraryObject.CanMullAndCopyWindow(canWindowBeCopiedParameters))
                            {
                                rdoCopyAndMullSingle.IsEnabled = true;
                            }
                        }
                }

                // New-unit and grouped-copy radios are disabled rather than hidden, so they stay
                // visible but cannot be picked.
                if (!allowedActions.Contains(MullingActions.AddUnit))
                    rdoMullNewUnit.IsEnabled = false;

                if (!allowedActions.Contains(MullingActions.AddCopyOfUnit))
                    rdoCopyAndMull.IsEnabled = false;
            }

            // Removal is hidden unless the caller allows it. When it is shown, it is still
            // disabled unless allowedActions explicitly contains RemoveUnit.
            if (allowRemoveUnit)
            {
                // A null or empty list counts the same as a list without RemoveUnit.
                if (allowedActions == null || allowedActions.Count == 0 || !allowedActions.Contains(MullingActions.RemoveUnit))
                    radioButtonRemoveUnit.IsEnabled = false;
            }
            else
                radioButtonRemoveUnit.Visibility = Visibility.Collapsed;
          

            // A forced new unit, a config that disallows copy and mull, or assessment mode all
            // reduce the dialog to the new-unit path. All four radios are hidden and mullNewUnit
            // is forced true, so the new-unit radio is checked below if it is still enabled.
            if ((forceNewMullUnit || !AppConfig.AllowCopyAndMull) || forAssessment)
            {
                mullNewUnit = true;
                rdoMullNewUnit.Visibility = Visibility.Collapsed;
                rdoCopyAndMull.Visibility = Visibility.Collapsed;
                rdoCopyAndMullSingle.Visibility = Visibility.Collapsed;
                radioButtonRemoveUnit.Visibility = Visibility.Collapsed;
            }
            
            // Image panels start hidden. LoadAttachmentImages makes them visible when it adds at
            // least one image, or the placeholder.
            stackPanelImages.Visibility = Visibility.Collapsed;
            scrollImages.Visibility = Visibility.Collapsed;

            if (forAssessment && quote != null && quote.QuoteAttachments != null && WG.LineItemMasterID != Guid.Empty)
            {
                //We are only going to display QuoteAttachments for the Assessment forms. The images taken in the factory should stay private
                //Enlarge the Mulling Options window
                Width = 1012;
                // Enlarged size leaves room for the 440-wide image column next to the options.
                Height = 748;
                MinHeight = 736;
                MinWidth = 565;

                LoadAttachmentImages(quote, WG.LineItemMasterID, appObject);
            }

            // In assessment mode the options panel is hidden even though a radio is still checked
            // below.
            if (forAssessment)
            {
                stackPanelOptions.Visibility = Visibility.Collapsed;
            }

            // Initial choice by priority: new unit, then single copy (only when exactly one item
            // was preselected), then grouped copy, then removal. A radio is skipped if disabled,
            // and if all are disabled none is checked.
            if (mullNewUnit && rdoMullNewUnit.IsEnabled)
                rdoMullNewUnit.IsChecked = true;
            else if (m_bEnableCopyAndMullSingleUnit && selectedItems.Count == 1 && rdoCopyAndMullSingle.IsEnabled)
                rdoCopyAndMullSingle.IsChecked = true;
            else if (rdoCopyAndMull.IsEnabled)
                rdoCopyAndMull.IsChecked = true;
            else if(radioButtonRemoveUnit.IsEnabled)
                radioButtonRemoveUnit.IsChecked = true;
        }
        #endregion

        #region Public Functions

        /// <summary>
        /// Appends each dictionary to this window's merged resources in order. A null or empty
        /// collection changes nothing, and calling it twice adds the dictionaries twice.
        /// </summary>
        public void SetStyles(Collection<ResourceDictionary> mergedDictionary)
        {
            if (mergedDictionary != null && mergedDictionary.Count > 0)
            {
                foreach (ResourceDictionary resourceDictionary in mergedDictionary)
                {
                    Resources.MergedDictionaries.Add(resourceDictionary);
                }
            }
        }

        #endregion
        #region Private Functions

        /// <summary>
        /// Looks up a named style for each of the four radios under the MullingOptionsRadioButtons
        /// target. Does nothing when no style dictionary was given.
        /// </summary>
        private void UpdateStyles()
        {
            if (_currentStyles != null)
            {
                rdoMullNewUnit.Style = UIHelper.GetStyle(StyleTarget.MullingOptionsRadioButtons, "MullingOptionsNew", _currentStyles);
                rdoCopyAndMull.Style = UIHelper.GetStyle(StyleTarget.MullingOptionsRadioButtons, "MullingOptionsCopy", _currentStyles);
                rdoCopyAndMullSingle.Style = UIHelper.GetStyle(StyleTarget.MullingOptionsRadioButtons, "MullingOptionsCopyPartial", _currentStyles);
                radioButtonRemoveUnit.Style = UIHelper.GetStyle(StyleTarget.MullingOptionsRadioButtons, "MullingOptionsRemove", _currentStyles);
            }
        }
        /// <summary>
        /// Adds an Image to stackPanelImages for each line-item JPEG or thumbnail attachment that
        /// matches lineItemMasterID and can be loaded and unzipped. Attachments that fail any step
        /// are skipped silently. If nothing was added, a placeholder image with the "no pictures"
        /// text is drawn instead.
        /// </summary>
        private void LoadAttachmentImages(clsQuotation Quote, Guid lineItemMasterID, clsApplicationObject applicationObject)
        {
            #region //We are only going to display QuoteAttachments for the Assessment forms. The images taken in the factory should stay private

            if (Quote != null && Quote.QuoteAttachments != null && lineItemMasterID != Guid.Empty)
            {
                // Walks the attachments backwards, so images appear in reverse collection order,
                // with the last attachment at the top of the stack.
                for (int i = Quote.QuoteAttachments.Count - 1; i >= 0; i--)
                {
                    QuoteAttachmentBase QA = Quote.QuoteAttachments[i];

                    bool bIsLineItemJPEG = (QA.AttachmentType == QuoteAttachmentType.LIJPEG);
                    bool bIsLineItemThumbnail = (QA.AttachmentType == QuoteAttachmentType.LIThumbnail);

                    if (bIsLineItemJPEG || bIsLineItemThumbnail)
                    {
                        bool bMatch = false;
                        // LineID decides the match when it is set. LineItemMasterID is consulted
                        // only when LineID is empty, and with both empty the attachment is
                        // skipped.
                        if (QA.LineID != Guid.Empty)
                        {
                            bMatch = (QA.LineID == lineItemMasterID);
                        }
                        else
                        {
                            if (QA.LineItemMasterID != Guid.Empty)
                            {
                                bMatch = (QA.LineItemMasterID == lineItemMasterID);
                            }
                        }
                        if (bMatch)
                        {
                            // Attachment bytes are fetched on demand. An exception, or data still
                            // not marked loaded after the fetch, skips this attachment.
                            if (!QA.DataLoaded)
                            {
                                try
                                {
                                    QA.AttachmentData = applicationObject.DataAccess.FillQuoteAttachmentData(QA.AttachmentID, QA.QuoteID, QA.AttachmentHashCode);
                                    if (!QA.DataLoaded)
                                        continue;
                                }
                                catch { continue; }

                            }

                            if (QA.AttachmentData != null)
                            {
                                byte[] data;
                                try
                                {
                                    // Stored data is compressed, so it is unzipped before
                                    // decoding. An unzip failure skips only this attachment.
                                    data = Zip.UnZipDataByte(QA.AttachmentData);
                                }
                                catch
                                {
                                    continue;
                                }
                                if (data != null)
                                {
                                    Image image = new Image();
                                    // Decodes the unzipped bytes from a rewound MemoryStream.
                                    // Freeze makes the bitmap read-only so it can be shared.
                                    var img = new BitmapImage();
                                    img.BeginInit();
                                    MemoryStream memory = new MemoryStream();
                                    memory.Write(data, 0, data.Length);
                                    memory.Position = 0;
                                    img.StreamSource = memory;
                                    img.EndInit();
                                    img.Freeze();
                                    image.Source = img;
                                    // Width 440 matches the placeholder below, so the image column
                                    // stays the same width whether or not pictures exist.
                                    image.Width = 440;
                                    image.Margin = new Thickness(0, 0, 0, 6);
                                    stackPanelImages.Children.Add(image);
                                    //Update the visibility of the Images controls in the Options form
                                    stackPanelImages.Visibility = Visibility.Visible;
                                    stackPanelImages.VerticalAlignment = VerticalAlignment.Center;
                                    scrollImages.Visibility = Visibility.Visible;
                                }
                            }
                        }
                    }
                }
            }

            //If the images stack panel has no children, let's add one with the "no picture taken" image
            if (stackPanelImages.Children.Count == 0)
            {
                // Placeholder: a 440 by 635 Pbgra32 bitmap with a zero-filled pixel buffer, so it
                // is fully transparent, with a stride of 440 * 4 = 1760 bytes per row. This gives
                // the column its size, and the message is drawn over it.
                var image = new Image(); 

                byte[] pixels = new byte[440 * 635 * 4];
                BitmapSource bmpSource = BitmapSource.Create(440, 635, 96.0, 96.0, PixelFormats.Pbgra32, null, pixels, 440 * 4);

                var visual = new DrawingVisual();
                using (DrawingContext dc = visual.RenderOpen())
                {
                    dc.DrawImage(bmpSource, new Rect(0, 0, 440, 635));
                    // The text starts at x 0 and y 317, since 635/2 is integer division, which is
                    // roughly the vertical middle of the placeholder.
                    dc.DrawText(
                        new FormattedText(Strings.NoPicturesTakenForThisLine,
                                          System.Globalization.CultureInfo.InvariantCulture,
                                          System.Windows.FlowDirection.LeftToRight,
                                          new Typeface(new FontFamily("Segoe UI"), FontStyles.Italic, FontWeights.Normal, FontStretches.Normal),
                                          32,
                                          Brushes.Gray),
                        new System.Windows.Point(0, 635/2));

                }
                // The finished drawing is wrapped in a DrawingImage so it can be the source of an
                // Image control like the real pictures.
                var imageSource = new DrawingImage(visual.Drawing);
                image.Source = imageSource;
                image.Width = 440;
                image.Margin = new Thickness(0, 0, 0, 6);

                stackPanelImages.Children.Add(image);
                
                //Update the visibility of the Images controls in the Options form
                stackPanelImages.Visibility = Visibility.Visible;
                scrollImages.Visibility = Visibility.Visible;
            }

            #endregion
        }

        /// <summary>
        /// Sets default labels and tooltips from Strings, then replaces each one whose config
        /// override is non-empty. An empty config string keeps the default.
        /// </summary>
        private void InitializeRadioTexts()
        {
            //Mull New Unit
            rdoMullNewUnit.Content = Strings.MullNewUnitRadioText;
            rdoMullNewUnit.ToolTip = Strings.MullNewUnitRadioTooltip;

            //Copy And Mull
            rdoCopyAndMull.Content = Strings.CopyAndMullGroupedUnitsRadioText;
            rdoCopyAndMull.ToolTip = Strings.CopyAndMullGroupedUnitsRadioTooltip;

            //Copy And Mull Single Unit
            rdoCopyAndMullSingle.Content = Strings.CopyAndMullSingleUnitRadioText;
            rdoCopyAndMullSingle.ToolTip = Strings.CopyAndMullSingleUnitRadioToolTip;

            //Remove unit
            radioButtonRemoveUnit.Content = Strings.RemoveUnit;
            radioButtonRemoveUnit.ToolTip = Strings.RemoveUnitTooltip;
            
            if (!String.IsNullOrEmpty(m_oConfig.MullNewUnitRadioText))
                rdoMullNewUnit.Content = m_oConfig.MullNewUnitRadioText;
            if (!String.IsNullOrEmpty(m_oConfig.MullNewUnitRadioToolTip))
                rdoMullNewUnit.ToolTip = m_oConfig.MullNewUnitRadioToolTip;
            if (!String.IsNullOrEmpty(m_oConfig.CopyAndMullGroupedUnitsRadioText))
                rdoCopyAndMull.Content = m_oConfig.CopyAndMullGroupedUnitsRadioText;
            if (!String.IsNullOrEmpty(m_oConfig.CopyAndMullGroupedUnitsRadioToolTip))
                rdoCopyAndMull.ToolTip = m_oConfig.CopyAndMullGroupedUnitsRadioToolTip;
            if (!String.IsNullOrEmpty(m_oConfig.CopyAndMullSingleUnitRadioText))
                rdoCopyAndMullSingle.Content = m_oConfig.CopyAndMullSingleUnitRadioText;
            if (!String.IsNullOrEmpty(m_oConfig.CopyAndMullSingleUnitRadioToolTip))
                rdoCopyAndMullSingle.ToolTip = m_oConfig.CopyAndMullSingleUnitRadioToolTip;


            // When single-unit copy is not enabled, the grouped-copy radio gets the plain copy
            // wording. This replaces both the default and any config override set above.
            if (!m_bEnableCopyAndMullSingleUnit)
            {
                //Copy And Mull
                rdoCopyAndMull.Content = Strings.CopyAndMull;
                rdoCopyAndMull.ToolTip = Strings.CopyAndMullRadioTooltip;
            }
        }

        /// <summary>
        /// Maps the checked radio to ChosenMullingAction and shows the matching child control. For
        /// a new unit that is the site picker. Otherwise it is the unit picker, preloaded with the
        /// caller's selected IDs when there are any.
        /// </summary>
        private void RadioButtonSelected(object sender, RoutedEventArgs e)
        {
            // The new-unit branch comes first, and any other checked radio falls through to the
            // unit-picker branch.
            if (rdoMullNewUnit.IsChecked.Value)
            {
                ChosenMullingAction = MullingActions.AddUnit;
                if (m_ctrlChooseMullingSite == null)
                {
                    // Built once and reused. Its Next, Cancel and Back events route back into this
                    // window.
                    m_ctrlChooseMullingSite = new CtrlChooseMullingSite(m_oWindowGroup, m_oConfig, m_bFromUXConfigurator, Title);
                    m_ctrlChooseMullingSite.NextButtonClick += MullingSiteNextButtonClick;
                    m_ctrlChooseMullingSite.CancelButtonClick += CancelButtonClick;
                    m_ctrlChooseMullingSite.BackButtonClick += BackButtonClick;
                    if (_currentStyles != null)
                    {
                        m_ctrlChooseMullingSite.SetStyles(_currentStyles);
                    }

                    m_ctrlChooseMullingSite.Redraw();
                }
                // False makes the site control's Next close the dialog directly, without the
                // copy-and-mull site validation.
                m_ctrlChooseMullingSite.UsingCopyAndMullWorkFlow = false;
                brdControlContainer.Child = m_ctrlChooseMullingSite;

                // Coming back from a copy mode, marks left on windows by the unit control are
                // cleared and the site view is redrawn to drop them.
                if (m_ctrlChooseMullingUnit != null)
                {
                    //Remove X's
                    if (m_ctrlChooseMullingUnit.WindowsWithX.Count > 0)
                    {
                        m_oWindowGroup.LibraryObject.ClearXForWindowCopy(m_ctrlChooseMullingUnit.WindowsWithX);
                        m_ctrlChooseMullingUnit.WindowsWithX.Clear();
                        m_ctrlChooseMullingSite.Redraw();
                    }
                }
            }
            else
            {
                // GetValueOrDefault treats an indeterminate state as unchecked. Removal wins over
                // single copy, and anything else is a grouped copy.
                var bRemoveUnit = radioButtonRemoveUnit.IsChecked.GetValueOrDefault(false);
                var bCopyAndMullSingleUnit = rdoCopyAndMullSingle.IsChecked.GetValueOrDefault(false);
                if(bRemoveUnit)
                    ChosenMullingAction = MullingActions.RemoveUnit;
                else if (bCopyAndMullSingleUnit)
                    ChosenMullingAction = MullingActions.AddCopyOfPartialUnit;
                else
                    ChosenMullingAction = MullingActions.AddCopyOfUnit;

                // The single-copy and remove modes are fixed when the control is created. On later
                // switches only the remove flag is passed, through UpdateSelectUnitText.
                if (m_ctrlChooseMullingUnit == null)
                {
                    m_ctrlChooseMullingUnit = new CtrlChooseMullingUnit(m_oWindowGroup, m_oConfig, bCopyAndMullSingleUnit, bRemoveUnit);
                    if (_currentStyles != null)
                    {
                        m_ctrlChooseMullingUnit.SetStyles(_currentStyles);
                    }

                    m_ctrlChooseMullingUnit.CancelButtonClick += CancelButtonClick;
                    m_ctrlChooseMullingUnit.NextButtonClick += MullingUnitNextButtonClick;
                }
                else
                    m_ctrlChooseMullingUnit.UpdateSelectUnitText(bRemoveUnit);

                // Switching to grouped copy clears marks set during a single-unit selection before
                // the selection is rebuilt.
                if (rdoCopyAndMull.IsChecked.Value)
                {
                    //Remove X's
                    if (m_ctrlChooseMullingUnit.WindowsWithX.Count > 0)
                    {
                        m_oWindowGroup.LibraryObject.ClearXForWindowCopy(m_ctrlChooseMullingUnit.WindowsWithX);
                        m_ctrlChooseMullingUnit.WindowsWithX.Clear();
                    }
                }
                m_ctrlChooseMullingUnit.InitializeSelectedWindows();
                brdControlContainer.Child = m_ctrlChooseMullingUnit;
                // With preselected IDs, the options are shown but locked to the current selection.
                // New unit is disabled, and grouped copy stays enabled only while it is checked.
                // Single copy stays enabled while checked or when exactly one ID was given. For
                // example, one ID with grouped copy checked leaves both copy radios enabled.
                if (m_lSeletedWindowIDs != null)
                {
                    m_ctrlChooseMullingUnit.SelectWindowsByIDs(m_lSeletedWindowIDs, true);
                    if (m_bEnableCopyAndMullSingleUnit)
                    {
                        stackPanelOptions.Visibility = Visibility.Visible;
                        rdoCopyAndMull.Visibility = Visibility.Visible;
                        rdoMullNewUnit.Visibility = Visibility.Visible;
                        rdoCopyAndMullSingle.Visibility = Visibility.Visible;
                        rdoMullNewUnit.IsEnabled = false;
                        rdoCopyAndMull.IsEnabled = rdoCopyAndMull.IsChecked.Value;
                        rdoCopyAndMullSingle.IsEnabled = (rdoCopyAndMullSingle.IsChecked.Value || m_lSeletedWindowIDs.Count == 1);
                        // With single copy checked, grouped copy is enabled again when the
                        // preselected window is the only window in its set.
                        if (rdoCopyAndMullSingle.IsChecked.Value)
                        {
                            Guid thisWindowID = m_lSeletedWindowIDs[0];
                            foreach (AWindowset windowSet in m_oWindowGroup.WindowSets)
                                foreach (AWindow window in windowSet.Windows)
                                    if (window.ID == thisWindowID && windowSet.Windows.Count == 1)
                                        rdoCopyAndMull.IsEnabled = true;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Next handler for the site picker. In the copy flow the unit was already accepted, so
        /// only the sites are checked here, together with the stored unit selection.
        /// </summary>
        private void MullingSiteNextButtonClick(object sender, EventArgs e)
        {
            //Valid Units has already been checked, need to check valid sites
            if (m_ctrlChooseMullingSite.UsingCopyAndMullWorkFlow)
            {
                bool bAllowMull = true;
                if (CanMullUnitCheckEvent != null)
                    bAllowMull = CanMullUnitCheckEvent(true, true, SelectedWindowSet, SelectedWindow, SelectedSites);
                if (bAllowMull)
                {
                    DialogResult = true;
                    Close();
                }
                else
                    System.Windows.Forms.MessageBox.Show(Strings.InvalidMullSite, Title, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
            else
            {
                // New-unit result: both selections cleared so the caller sees null for window and
                // window set and uses SelectedSites alone.
                SelectedWindowSet = null;
                SelectedWindow = null;
                DialogResult = true;
                Close();
            }
        }

        /// <summary>
        /// Next handler for the unit picker. It warns when nothing is selected, otherwise it hands
        /// off to the removal or copy check based on ChosenMullingAction.
        /// </summary>
        private void MullingUnitNextButtonClick(object sender, EventArgs e)
        {
            AWindow selectedWindow;
            AWindowset selectedWindowset;

            if (m_ctrlChooseMullingUnit.FindSelectedWindowOrWindowSet(out selectedWindowset, out selectedWindow))
            {
                if (ChosenMullingAction == MullingActions.RemoveUnit)
                {
                    RemoveUnitCheck(selectedWindowset);
                }
                else
                {
                    MullUnitCheck(selectedWindowset, selectedWindow);
                }
            }
            else
            {
                System.Windows.Forms.MessageBox.Show(Strings.SelectAUnitToCopy, Title, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Removal is done here, not by the caller. The set must allow user deletion, then pass
        /// CanDeleteWindowset, whose reason text is shown on refusal. On success stacking is
        /// switched off, the unit is deleted and the dialog closes with true.
        /// </summary>
        private void RemoveUnitCheck(AWindowset selectedWindowset)
        {
            string sTell = String.Empty;
            if (selectedWindowset.AllowUserDelete)
            {
                if (BusinessLogicDEC.CanDeleteWindowset(m_oWindowGroup, selectedWindowset, out sTell))
                {
                    m_oWindowGroup.StackingInProgress = false;
                    BusinessLogicDEC.DeleteUnit(m_oWindowGroup, selectedWindowset);
                    DialogResult = true;
                    Close();
                }
                else
                {
                    System.Windows.Forms.MessageBox.Show(sTell, Title, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
            }
            else
            {
                System.Windows.Forms.MessageBox.Show(BusinessLogic.Resources.Strings.InvalidSelectionMayNotDelete, Title, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Validates the chosen unit with no sites. If accepted, stores the selection, clears
        /// window marks, and replaces the site control with a fresh one built in copy-and-mull
        /// mode, which is the trailing true argument. The options are hidden so the user continues
        /// in the site step, where Next validates again with sites.
        /// </summary>
        private void MullUnitCheck(AWindowset selectedWindowset, AWindow selectedWindow)
        {
            bool bAllowMull = true;
            if (CanMullUnitCheckEvent != null)
                bAllowMull = CanMullUnitCheckEvent(true, true, selectedWindowset, selectedWindow, null);
            if (bAllowMull)
            {
                SelectedWindow = selectedWindow;
                SelectedWindowSet = selectedWindowset;
                if (m_ctrlChooseMullingUnit.WindowsWithX != null && m_ctrlChooseMullingUnit.WindowsWithX.Count > 0)
                    m_oWindowGroup.LibraryObject.ClearXForWindowCopy(m_ctrlChooseMullingUnit.WindowsWithX);


                // The old site control is detached from this window's handlers, its render control
                // disposed and cleaned up before it is replaced, so it no longer calls back here.
                if (m_ctrlChooseMullingSite != null)
                {
                    if (m_ctrlChooseMullingSite.NextButtonClick != null)
                        m_ctrlChooseMullingSite.NextButtonClick -= MullingSiteNextButtonClick;
                    if (m_ctrlChooseMullingSite.CancelButtonClick != null)
                        m_ctrlChooseMullingSite.CancelButtonClick -= CancelButtonClick;
                    if (m_ctrlChooseMullingSite.BackButtonClick != null)
                        m_ctrlChooseMullingSite.BackButtonClick -= BackButtonClick;
                    if (m_ctrlChooseMullingSite.renderControl != null)
                        m_ctrlChooseMullingSite.renderControl.Dispose();
                    m_ctrlChooseMullingSite.CleanUp();
                    m_ctrlChooseMullingSite = null;
                }
                m_ctrlChooseMullingSite = new CtrlChooseMullingSite(m_oWindowGroup, m_oConfig, m_bFromUXConfigurator, Title, true);
                if (_currentStyles != null)
                {
                    m_ctrlChooseMullingSite.SetStyles(_currentStyles);
                }
                m_ctrlChooseMullingSite.NextButtonClick += MullingSiteNextButtonClick;
                m_ctrlChooseMullingSite.CancelButtonClick += CancelButtonClick;
                m_ctrlChooseMullingSite.BackButtonClick += BackButtonClick;
                m_ctrlChooseMullingSite.UsingCopyAndMullWorkFlow = true;
                brdControlContainer.Child = m_ctrlChooseMullingSite;
                stackPanelOptions.Visibility = Visibility.Collapsed;
                rdoCopyAndMull.Visibility = Visibility.Collapsed;
                rdoMullNewUnit.Visibility = Visibility.Collapsed;
                rdoCopyAndMullSingle.Visibility = Visibility.Collapsed;
                m_ctrlChooseMullingSite.Redraw();
            }
            else
                System.Windows.Forms.MessageBox.Show(Strings.InvalidMullUnitSelection, Title, MessageBoxButtons.OK, MessageBoxIcon.Warning);
        }

        /// <summary>
        /// Back from the copy-flow site step to the unit picker. If the unit control does not exist
        /// yet, it is rebuilt in the mode recorded in ChosenMullingAction. The options panel is
        /// shown again, with the single-copy radio only when that action is enabled.
        /// </summary>
        private void BackButtonClick(object sender, EventArgs e)
        {
            if (m_ctrlChooseMullingUnit == null)
            {
                m_ctrlChooseMullingUnit = new CtrlChooseMullingUnit(m_oWindowGroup, m_oConfig, ChosenMullingAction == MullingActions.AddCopyOfPartialUnit, ChosenMullingAction == MullingActions.RemoveUnit);
                if (_currentStyles != null)
                {
                    m_ctrlChooseMullingUnit.SetStyles(_currentStyles);
                }
                m_ctrlChooseMullingUnit.CancelButtonClick += CancelButtonClick;
                m_ctrlChooseMullingUnit.NextButtonClick += MullingUnitNextButtonClick;
                m_ctrlChooseMullingUnit.InitializeSelectedWindows();
            }
            brdControlContainer.Child = m_ctrlChooseMullingUnit;
            stackPanelOptions.Visibility = Visibility.Visible;
            rdoCopyAndMull.Visibility = Visibility.Visible;
            rdoMullNewUnit.Visibility = Visibility.Visible;
            rdoCopyAndMullSingle.Visibility = m_bEnableCopyAndMullSingleUnit ? Visibility.Visible : Visibility.Collapsed;
        }

        /// <summary>
        /// Cancel from either child control closes with false, with one exception. When a site
        /// picker cancels because no mulling sites exist and the remove radio is visible and
        /// enabled, the window stays open so removal can still be chosen.
        /// </summary>
        private void CancelButtonClick(object sender, EventArgs e)
        {
            if (sender is CtrlChooseMullingSite && (sender as CtrlChooseMullingSite).CanceledDueToNoMullingSites)
            {
                if (radioButtonRemoveUnit.IsVisible && radioButtonRemoveUnit.IsEnabled)
                    return;
            }

            DialogResult = false;
            Close();
        }

        #endregion

        #region Static Methods
        /// <summary>
        /// Runs the options dialog locked to the new-unit path, then a product selection form for
        /// the chosen sites, and returns the new window set. Returns null if dimensions are
        /// incomplete or the options dialog is cancelled.
        /// </summary>
        public static AWindowset AddUnitSideBySide(AWindowGroup windowGroup, System.Windows.Forms.Form parentForm, NumericDisplayParameters numericDisplayParameters, ParadigmPlusAppConfig appConfig, ApplicationPrefs appPrefs, ConfiguratorAppObject configApp, Icon formIcon)
        {
            AWindowset newwindowset = null;

            if (windowGroup.UnableToDrawMe())
                System.Windows.Forms.MessageBox.Show(parentForm, Strings.YouMustFinishEnteringDimensionsForEachUnitBeforeAddingAnotherUnit, Strings.AddUnit);
            else
            {
                windowGroup.StackingInProgress = true;//prevent stacking recalculations
                // bDialogResult1 starts null so the loop runs at least once. Cancelling product
                // selection reopens the options dialog, and only cancelling the options dialog
                // breaks out.
                bool? bDialogResult = false;
                bool? bDialogResult1 = null;

                // The group's token, as product selection takes it: the first window set with a positive TokenID, else 0.
                int tokenID = 0;
                foreach (AWindowset windowSet in windowGroup.WindowSets)
                    if (windowSet.TokenID > 0) { tokenID = windowSet.TokenID; break; }
                // Allowed actions cover the mulling and unit-removal workflows for this group and
                // token. Because the dialog is opened with a forced new unit, its radios are
                // hidden anyway.
                List<MullingActions> allowedActions = BusinessLogicDEC.DetermineAllowedMullingActions(windowGroup, false, false, false, false, true,
                                                                                            new List<MullingWorkflows> { MullingWorkflows.Mulling, MullingWorkflows.UnitRemoval }, tokenID);

                do
                {
                    // Arguments: not from the UX configurator, new unit requested and forced, no
                    // preselected items, not an assessment, no quote or app object, removal
                    // hidden, and no style dictionary.
                    using (FormChooseMullingOptions formChooseMullingOptions = new FormChooseMullingOptions(windowGroup,
                                                                                                            appConfig, false,
                                                                                                            parentForm.Icon, parentForm.Text, true, null, true, false, null, null, false, allowedActions, null))
                    {
                        // Makes the WinForms parent the owner of this WPF window, so the modal
                        // dialog stays tied to it.
                        WindowInteropHelper helper = new WindowInteropHelper(formChooseMullingOptions);
                        helper.Owner = parentForm.Handle;
                        bDialogResult = formChooseMullingOptions.ShowDialog();

                        if (bDialogResult.HasValue && bDialogResult.Value)
                        {
                            // Both selections null marks the new-unit result set by
                            // MullingSiteNextButtonClick. A copy result ends this pass without
                            // product selection, so the loop opens the dialog again.
                            if (formChooseMullingOptions.SelectedWindow == null && formChooseMullingOptions.SelectedWindowSet == null)
                            {
                                ProductSelectionForm tempProdSelectForm = new ProductSelectionForm(windowGroup,
                                                                                                    formChooseMullingOptions.SelectedSites, -1,
                                                                                                     numericDisplayParameters,
                                                                                                     appPrefs, configApp, formIcon, parentForm.Handle);

                                bDialogResult1 = tempProdSelectForm.ShowDialog();
                                if (bDialogResult1.HasValue && bDialogResult1.Value)
                                {
                                    newwindowset = tempProdSelectForm.NewWindowset;
                                }
                            }
                        }
                        else
                            break;
                    }
                } while (!bDialogResult1.HasValue || !bDialogResult1.Value);

                // Reached after both a break and a successful product selection, so stacking is
                // always switched back on before returning.
                windowGroup.StackingInProgress = false;
            }
            return newwindowset;
        }
        #endregion

        #region Events
        /// <summary>
        /// On close, clears marks left by the unit control and lets it clean up, then detaches this
        /// window's handlers from the site control. The control references themselves are released
        /// in Dispose.
        /// </summary>
        private void WPFWindowWrapper_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            if (m_ctrlChooseMullingUnit != null)
            {
                //Remove X's
                if (m_ctrlChooseMullingUnit.WindowsWithX.Count > 0)
                {
                    m_oWindowGroup.LibraryObject.ClearXForWindowCopy(m_ctrlChooseMullingUnit.WindowsWithX);
                    m_ctrlChooseMullingUnit.WindowsWithX.Clear();
                }
                m_ctrlChooseMullingUnit.CleanUp();
            }
            if (m_ctrlChooseMullingSite != null)
            {
                if (m_ctrlChooseMullingSite.NextButtonClick != null)
                    m_ctrlChooseMullingSite.NextButtonClick -= MullingSiteNextButtonClick;
                if (m_ctrlChooseMullingSite.CancelButtonClick != null)
                    m_ctrlChooseMullingSite.CancelButtonClick -= CancelButtonClick;
                if (m_ctrlChooseMullingSite.BackButtonClick != null)
                    m_ctrlChooseMullingSite.BackButtonClick -= BackButtonClick;
            }
        }
        private void WPFWindowWrapper_ContentRendered(object sender, EventArgs e)
        {
        }
        #endregion

        #region IDisposable implementation

        /// <summary>
        /// Releases both child controls, with handlers detached before CleanUp, and drops
        /// references to the group, styles, quote and owner. In AddUnitSideBySide the using block
        /// calls this once the dialog's result handling is done, so results must be read inside
        /// that block.
        /// </summary>
        public void Dispose()
        {
            SelectedWindow = null;
            SelectedWindowSet = null;
            if (m_ctrlChooseMullingSite != null)
            {
                if (m_ctrlChooseMullingSite.NextButtonClick != null)
                    m_ctrlChooseMullingSite.NextButtonClick -= MullingSiteNextButtonClick;
                if (m_ctrlChooseMullingSite.CancelButtonClick != null)
                    m_ctrlChooseMullingSite.CancelButtonClick -= CancelButtonClick;
                if (m_ctrlChooseMullingSite.BackButtonClick != null)
                    m_ctrlChooseMullingSite.BackButtonClick -= BackButtonClick;
                m_ctrlChooseMullingSite.CleanUp();
                m_ctrlChooseMullingSite = null;
            }
            if (m_ctrlChooseMullingUnit != null)
            {
                if (m_ctrlChooseMullingUnit.CancelButtonClick != null)
                    m_ctrlChooseMullingUnit.CancelButtonClick -= CancelButtonClick;
                if (m_ctrlChooseMullingUnit.NextButtonClick != null)
                    m_ctrlChooseMullingUnit.NextButtonClick -= MullingUnitNextButtonClick;
                m_ctrlChooseMullingUnit.CleanUp();
                m_ctrlChooseMullingUnit = null;
            }
            m_oWindowGroup = null;
            _currentStyles = null;
            m_Quote = null;
            Owner = null;
        }
        #endregion
    }
}
