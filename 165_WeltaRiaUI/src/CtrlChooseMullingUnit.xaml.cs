/*
 * Lets the user pick one window unit from a window group, either to copy and mull it or to remove
 * it, on a render control showing the group's units. In single-unit copy-and-mull mode,
 * InitializeSelectedWindows draws an X on units that cannot be copied and records them in
 * WindowsWithX. It then preselects a first usable window through SelectWindowsByIDs. Each click
 * passes through renderControl_BeforeSelectedOrUnselectedImage, which widens the selection to a
 * whole window set or keeps one unit, depending on the mode. After Next, the host reads the choice
 * through FindSelectedWindowOrWindowSet and finally calls CleanUp.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using ZALDETIA.CommonLibrary;
using WeltaRia.BusinessLogic;
using WC = DorroTo.RenderControl;

namespace WeltaRia.UI
{
    /// <summary>
    /// Interaction logic for CtrlChooseMullingUnit.xaml
    /// </summary>
    public partial class CtrlChooseMullingUnit : UserControl
    {
        /// <summary>
        /// Raised only when the host has assigned them.
        /// </summary>
        public EventHandler CancelButtonClick;
        public EventHandler NextButtonClick;

        #region Raise WindowSelected event when a window has been selected
        public WindowSelectedEventHandler WindowSelected;
        public delegate bool WindowSelectedEventHandler(AWindow window);
        #endregion

        /// <summary>
        /// Windows that failed CanMullAndCopyWindow in InitializeSelectedWindows. It is filled only
        /// there and only in copy-and-mull mode, and each call appends without resetting.
        /// SelectWindowsByIDs reads it so that an X-marked window is never selected alone.
        /// </summary>
        public WindowList WindowsWithX { get; set; }
        /// <summary>
        /// Lets Grid_Loaded run the first Redraw only once, because WPF raises Loaded again
        /// whenever the control is re-added to a visual tree.
        /// </summary>
        private bool m_LoadedOnce;
        private BusinessLogicStacking m_oBusinessLogicStacking;
        private ParadigmPlusAppConfig m_oAppConfig;
        private AWindowGroup m_oWindowGroup;
        /// <summary>
        /// Puts every selection path into single-unit mode: uncopyable windows get an X and cannot
        /// be picked, and clicks select one unit instead of a whole window set.
        /// </summary>
        private bool _forCopyAndMullSingleUnit;

        public CtrlChooseMullingUnit()
        {
            InitializeComponent();
        }

        public void SetStyles(ResourceDictionary styles)
        {
            textBlockSelectUnit.Style = UIHelper.GetStyle(StyleTarget.WindowSetEditor, "MullingChooseUnitSelect", styles);
            textBlockNotes.Style = UIHelper.GetStyle(StyleTarget.WindowSetEditor, "MullingChooseUnitNotes", styles);
            textBlockHint.Style = UIHelper.GetStyle(StyleTarget.WindowSetEditor, "MullingChooseUnitHint", styles);
            btnCancel.Style = UIHelper.GetStyle(StyleTarget.Dialog, "MullingChooseUnitCancel", styles);
            btnNext.Style = UIHelper.GetStyle(StyleTarget.Dialog, "MullingChooseUnitNext", styles);
        }

        /// <summary>
        /// The notes and hint both start hidden; InitializeSelectedWindows shows the notes when any
        /// window gets an X. The notes text defaults to the built-in string and is replaced by the
        /// config's IntegralUnitsNote when that is non-empty.
        /// </summary>
        public CtrlChooseMullingUnit(AWindowGroup windowGroup, ParadigmPlusAppConfig appConfig, bool forCopyAndMullSingleUnit, bool forRemove) : this()
        {
            _forCopyAndMullSingleUnit = forCopyAndMullSingleUnit;

            renderControl.BeforeSelectedOrUnselectedImage += new WC.RenderControl.BeforeSelectedOrUnselectedImageHandler(renderControl_BeforeSelectedOrUnselectedImage);
            renderControl.OnSelectedImages += new DorroTo.RenderControl.RenderControl.OnSelectedImagesHandler(renderControl_SelectedImages);
            renderControl.WindowFillWithHotColor = appConfig.DrawingWindowFillWithHotColor;
            renderControl.HotColor = appConfig.DrawingHighlightColor;
            renderControl.WindowFillInnerColor = appConfig.DrawingWindowFillInnerColor;
            renderControl.WindowFillOuterColor = appConfig.DrawingWindowFillOuterColor;
            renderControl.WindowFillOption = appConfig.DrawingWindowFillOption;
            renderControl.FallbackBackgroundColor = appConfig.DrawingBackgroundColor;
            renderControl.LineColorInsteadOfWhite = appConfig.DrawingLineColorInsteadOfWhite;
            renderControl.SkipDuplicateCustomBackgroundSettings = false;

            textBlockNotes.Visibility = Visibility.Hidden;
            textBlockHint.Visibility = Visibility.Hidden;

            // UpdateSelectUnitText only changes text, so it can run before the fields below are
            // assigned.
            UpdateSelectUnitText(forRemove);
            m_oWindowGroup = windowGroup;            
            m_oAppConfig = appConfig;
            m_oBusinessLogicStacking = new BusinessLogicStacking(windowGroup);
            textBlockNotes.Text = Strings.IntegralUnitsNote;
            if (string.IsNullOrEmpty(appConfig.IntegralUnitsNote) == false)
                textBlockNotes.Text = appConfig.IntegralUnitsNote;
            WindowsWithX = new WindowList();
        }

        /// <summary>
        /// Switches the caption and the Next button label between the remove flow, where the button
        /// reads Finish, and the copy flow.
        /// </summary>
        public void UpdateSelectUnitText(bool forRemove)
        {
            if (forRemove)
            {
                textBlockSelectUnit.Text = Strings.SelectUnitToRemove;
                btnNext.Content = Strings.Finish;
            }
            else
            {
                textBlockSelectUnit.Text = Strings.SelectUnitToCopy;
                btnNext.Content = Strings.Next;
            }
        }

        /// <summary>
        /// Does nothing unless the first window set has at least one window. In copy-and-mull mode
        /// it tests every window in every set, draws an X on and records each one that fails, and
        /// keeps the first that passes in set order. Otherwise it takes the first window of the
        /// first set untested. Example: sets [A,B] and [C] where only A fails give an X on A, B
        /// preselected and the notes shown. If every window fails, an empty list is passed and the
        /// selection is cleared.
        /// </summary>
        public void InitializeSelectedWindows()
        {
            if (m_oWindowGroup.WindowSets.Count > 0 && m_oWindowGroup.WindowSets[0].Windows.Count > 0)
            {
                AWindow firstValidWindow = null;

                if (_forCopyAndMullSingleUnit)
                {
                    foreach (AWindowset windowSet in m_oWindowGroup.WindowSets)
                    {
                        foreach (AWindow window in windowSet.Windows)
                        {
                            CanWindowBeCopiedParameters canWindowBeCopiedParameters = new CanWindowBeCopiedParameters(m_oWindowGroup, window);
                            if (!m_oWindowGroup.LibraryObject.CanMullAndCopyWindow(canWindowBeCopiedParameters))
                            {
                                m_oWindowGroup.LibraryObject.DrawXForWindowCopy(window);
                                WindowsWithX.Add(window);
                            }
                            else if (firstValidWindow == null)
                            {
                                firstValidWindow = window;
                            }
                        }
                    }
                }
                else
                {
                    firstValidWindow = m_oWindowGroup.WindowSets[0].Windows[0];
                }

                if (WindowsWithX.Count > 0)
                {
                    textBlockNotes.Visibility = Visibility.Visible;
                }
                else
                {
                    textBlockNotes.Visibility = Visibility.Hidden;
                }

                List<Guid> ids = new List<Guid>();
                if (firstValidWindow != null)
                {
                    ids.Add(firstValidWindow.ID);
                }

                // advanceToNext is false, so preselection never raises NextButtonClick.
                SelectWindowsByIDs(ids, false);
            }
        }

        /// <summary>
        /// Runs before the render control applies a click. It maps the clicked ID, which may be a
        /// nested sub-unit, to its top-level window. It then rewrites SelectedImageIDs itself and
        /// reports extra IDs through AdditionalEntries.
        /// </summary>
        private bool renderControl_BeforeSelectedOrUnselectedImage(Guid LatestSelection, bool WasSelected, bool CtrlClick, out List<Guid> AdditionalEntries)
        {
            AdditionalEntries = new List<Guid>();

            // An empty ID returns false without touching the hint or the selection.
            if (LatestSelection == Guid.Empty)
            {
                return false;
            }
            else
            {
                textBlockHint.Visibility = Visibility.Hidden;
            }

            bool canMullAndCopy = false;
            AWindow selectedWindow = null;

            // Find current window
            foreach (AWindow window in m_oWindowGroup.GetAllWindows())
            {
                if (window.ID == LatestSelection)
                {
                    // select whole thing
                    selectedWindow = window;
                    break;
                }
                else if (IsSubUnit(LatestSelection, window)) // Will return true if the selection is a subunit of this window, at any nesting level
                {
                    AdditionalEntries.Add(window.ID);
                    selectedWindow = window;
                    break;
                }
            }

            if (selectedWindow != null)
            {
                // In copy-and-mull mode an uncopyable window returns false here, before the
                // selection is changed.
                if (_forCopyAndMullSingleUnit)
                {
                    CanWindowBeCopiedParameters canWindowBeCopiedParameters = new CanWindowBeCopiedParameters(m_oWindowGroup, selectedWindow);
                    canMullAndCopy = m_oWindowGroup.LibraryObject.CanMullAndCopyWindow(canWindowBeCopiedParameters);
                    if (!canMullAndCopy)
                    {
                        return false;
                    }
                }
            }
            else
            {
                // abort -- SelectedUnitID incorrect
                return true;
            }


            // The selection is reset to the clicked ID alone before any widening, so earlier
            // selections never carry over.
            renderControl.SelectedImageIDs.Clear();
            renderControl.SelectedImageIDs.Add(LatestSelection);

            // find the window set that this window is in, then add all of the windows in that window set to AdditionalEntires.
            bool foundIt = false;

            // When the window can't be copied, or on a ctrl+click outside the copy-and-mull workflow, select the whole window set
            // instead of drilling down into the unit.
            if (!canMullAndCopy || (CtrlClick && !_forCopyAndMullSingleUnit))
            {
                // canMullAndCopy is assigned only in copy-and-mull mode, and there it must be true
                // to reach this point. So outside that mode this branch always runs, and inside it
                // the else branch does. Example: in set [A,B,C], clicking sub-unit S of B outside
                // copy mode makes SelectedImageIDs S, A, C and AdditionalEntries B, A, C.
                foreach (AWindowset windowSet in m_oWindowGroup.WindowSets)
                {
                    foreach (AWindow window in windowSet.Windows)
                    {
                        if (window.ID == selectedWindow.ID)
                        {
                            foundIt = true;
                            break;
                        }
                    }

                    if (foundIt)
                    {
                        foreach (AWindow window in windowSet.Windows)
                        {
                            if (window.ID != selectedWindow.ID)
                            {
                                renderControl.SelectedImageIDs.Add(window.ID);
                                AdditionalEntries.Add(window.ID);
                            }
                        }
                        break;
                    }

                }
            }
            else
            {
                // In copy-and-mull mode the selection stays as the clicked ID alone, plus the
                // parent window reported in AdditionalEntries after a sub-unit click.
                foreach (AWindowset windowSet in m_oWindowGroup.WindowSets)
                {
                    foreach (AWindow window in windowSet.Windows)
                    {
                        if (window.ID == selectedWindow.ID)
                        {
                            foundIt = true;
                            break; // we're in the correct window set;
                        }
                    }

                    if (foundIt)
                    {
                        break;
                    }
                }
            }

            return true;
        }

        /// <summary>
        /// Depth-first search through the window's SubUnits and their own SubUnits, returning true
        /// at the first descendant with the ID. A window does not count as its own sub-unit.
        /// </summary>
        private bool IsSubUnit(Guid id, AWindow window)
        {
            
            foreach (AWindow wAwindow in window.SubUnits)
            {
                if (wAwindow.ID == id || IsSubUnit(id, wAwindow))
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Outside copy-and-mull mode, a null or empty selection restores opacity 255 for images
        /// that are not hot. In every other case the configured unhighlight opacity is used.
        /// </summary>
        private void renderControl_SelectedImages(List<Guid> IDS, Guid LatestSelection)
        {
            // only control visibility if forCopyAndMullSingleUnit -- that's the only workflow where this click event will actually do something
            renderControl.NotHotOpacity = (IDS == null || IDS.Count == 0) && !_forCopyAndMullSingleUnit ? (byte)255 : m_oAppConfig.DrawingUnhighlightOpacity;
        }

        private void Grid_Loaded(object sender, RoutedEventArgs e)
        {
            if (m_LoadedOnce)
            {
                return;
            }

            m_LoadedOnce = true;

            Redraw();
        }

        private void btnCancel_Click(object sender, RoutedEventArgs e)
        {
            if (CancelButtonClick != null)
            {
                CancelButtonClick(sender, e);
            }
        }

        /// <summary>
        /// Unlike the mulling site step, Next here raises NextButtonClick without any validation.
        /// </summary>
        private void btnNext_Click(object sender, RoutedEventArgs e)
        {
            if (NextButtonClick != null)
            {
                NextButtonClick(sender, e);
            }
        }

        /// <summary>
        /// Rebuilds the selection around the first listed ID. The anchor is the first window,
        /// across sets in order, that has that ID or has any listed ID among its direct sub-units;
        /// deeper levels are not searched. Outside copy-and-mull mode, or when another listed ID is
        /// a window in the same set, the whole set is selected. Otherwise only the first ID is
        /// selected, and nothing is selected if that window carries an X. An empty list just clears
        /// the selection. Opacity and drawing are then refreshed, and advanceToNext raises Next.
        /// </summary>
        public void SelectWindowsByIDs(List<Guid> windowIDs, bool advanceToNext)
        {
            renderControl.SelectedImageIDs.Clear();
            if (windowIDs.Count >0)
            {
                Guid id = windowIDs[0];
                bool found = false;

                foreach (AWindowset windowSet in m_oWindowGroup.WindowSets)
                {
                    foreach (AWindow window in windowSet.Windows)
                    {
                        if (window.ID == id || (window.SubUnits != null && (window.SubUnits.Cast<AWindow>().Where(x => windowIDs.Contains(x.ID))).Any()))
                        {
                            if (!_forCopyAndMullSingleUnit || AdditionalWindowsSelectedInWindowSet(windowIDs, windowSet.Windows))
                            {
                                foreach (AWindow windowSetWindow in windowSet.Windows)
                                {
                                    renderControl.SelectedImageIDs.Add(windowSetWindow.ID);
                                }
                            }
                            else if (!WindowsWithX.Contains(window))
                            {
                                // only one window or subunit in that window set can be selected for copying and mulling
                                // However, we allow windows that can't be copied and mulled to be selected (as long as it isn't windowSet/subunit)
                                // because we "drill down" to get a single unit to copy in this workflow
                                renderControl.SelectedImageIDs.Add(id);
                            }
                            found = true;
                            break;
                        }
                    }
                    if (found)
                    {
                        break;
                    }
                }
            }
            // Passes Guid.Empty because no single click triggered this refresh.
            renderControl_SelectedImages(windowIDs, Guid.Empty);
            Redraw();
            if (advanceToNext)
            {
                btnNext_Click(this, new RoutedEventArgs());
            }
        }

        /// <summary>
        /// Checks whether any ID after the first belongs to a window directly in the given list;
        /// sub-units of those windows are not searched. Example: [S, B] with B in the set gives
        /// true, while [S] alone gives false.
        /// </summary>
        private bool AdditionalWindowsSelectedInWindowSet(List<Guid> windowIDs, WindowList windows)
        {
            // As of the writing of this code, we've done node selections by subunit, so we'd only be able to have two windows selected when in the subunit.
            // However, we should be able to get multiple if we make this more sophisticated, and this code should still work then.
            for (int i = 1; i < windowIDs.Count; i++)  // start with 1 because we've already vetted the first one
            {
                foreach (AWindow window in windows)
                {
                    if (window.ID == windowIDs[i])
                    {
                        return true;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Interprets the current selection for the host. It finds the first selected top-level
        /// window in set order. If any window of that set is unselected, it returns that window; if
        /// all are selected, it returns the window set instead. In copy-and-mull mode a one-window
        /// set always returns the window. Example: in set [A,B], both selected gives the set and
        /// only A selected gives A. It returns false with both outputs null when nothing matches or
        /// after CleanUp.
        /// </summary>
        public bool FindSelectedWindowOrWindowSet(out AWindowset windowSet, out AWindow window)
        {
            windowSet = null;
            window = null;

            if (m_oWindowGroup != null)
            {
                //find the first selected window id and find its window in the window set
                foreach (AWindowset ws in m_oWindowGroup.WindowSets)
                {
                    foreach (AWindow w in ws.Windows)
                    {
                        if (renderControl.SelectedImageIDs.Contains(w.ID))
                        {
                            foreach (AWindow subWindow in w.ParentWindowset.Windows)
                            {
                                // && binds tighter than ||, so the mode check pairs only with the
                                // count check.
                                if (_forCopyAndMullSingleUnit && w.ParentWindowset.Windows.Count == 1 || !renderControl.SelectedImageIDs.Contains(subWindow.ID))
                                {
                                    window = w;
                                    return true;
                                }
                            }
                                
                            windowSet = ws;
                            return true;
                        }
                    }
                }
            }

            return false;
        }

        /// <summary>
        /// bHideDimensions never changes, so HideDimensions is always set to true here. The units
        /// come from GenerateMullingUnits, not from the site generation used in the mulling site
        /// step.
        /// </summary>
        public void Redraw()
        {
            Boolean bHideDimensions = false;
            WC.Primes.PrimeContainerList oPrimeContainers;

            oPrimeContainers = m_oBusinessLogicStacking.GenerateMullingUnits();

            renderControl.HideDimensions = !bHideDimensions;
            renderControl.PrimeContainers = oPrimeContainers;
            renderControl.Redraw();
        }

        /// <summary>
        /// Drops the group and stacking references first, so FindSelectedWindowOrWindowSet returns
        /// false afterwards. It then detaches the two handlers attached in the constructor and
        /// disposes the render control and its host. WindowsWithX is left as it is.
        /// </summary>
        public void CleanUp()
        {
            if (m_oWindowGroup != null)
            {
                m_oWindowGroup = null;
            }

            if (m_oBusinessLogicStacking != null)
            {
                m_oBusinessLogicStacking = null;
            }

            if (renderControl != null)
            {
                // removing this results in a memory leak that keeps the MullingControl2 around -- along with all the Frames and ZALDETIA2D objects used in it.
                renderControl.BeforeSelectedOrUnselectedImage -= new WC.RenderControl.BeforeSelectedOrUnselectedImageHandler(renderControl_BeforeSelectedOrUnselectedImage);
                renderControl.OnSelectedImages -= new DorroTo.RenderControl.RenderControl.OnSelectedImagesHandler(renderControl_SelectedImages);
                renderControl.Dispose();
            }

            if (wfhRenderControlHost != null)
            {
                wfhRenderControlHost.Dispose();
            }
        }
    }
}
