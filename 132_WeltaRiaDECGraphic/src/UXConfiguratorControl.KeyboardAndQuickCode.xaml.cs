/*
 * Handles keyboard input for the configurator's answer list and its dimension answer grid, and
 * drives question navigation, favourite and quick code application, and brand switching. Both
 * KeyDown handlers follow one pattern: arrow keys move focus among answer controls, Enter or Space
 * selects the focused answer, PageUp and PageDown call the Back and Next button handlers with a
 * null sender, and letters or digits build a type-ahead prefix that moves focus to a matching
 * answer. They share m_oCurrentlyFocusedImage, CurrentAnswerAutoCompleteString and
 * LastAnswerAutoCompleteDate, and count keystrokes and mouse clicks in separate counters. Applying
 * a favourite or a quick code stores the resulting window group, then calls
 * SetCurrentConfigurationBrandID before SetInDECMode. The brand switch swaps the data access
 * first, so that preference dictionaries, measurement type and styles are rebuilt from the new
 * brand.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.PartsConfigurator;
using WeltaRia.BusinessLogic;
using WeltaRia.BusinessLogic.Resources;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media.Effects;
using WF = System.Windows.Forms;
using WeltaRia.DECGraphic.DecGraphicResources;
using System.Windows.Threading;
using System.Windows.Media.Animation;
using BL = WeltaRia.BusinessLogic;
using WeltaRia.BusinessLogic.Resources;
using WeltaRia.UI;
using System.Xml.Linq;
using System.Windows.Forms.Integration;

namespace WeltaRia.DECGraphic
{
    using Point = System.Windows.Point;

    public partial class UXConfiguratorControl : UserControl, IUnitIsCompleteDisplayHost
    {
        /// <summary>
        /// Keyboard handler for the answer controls in wrapPanelItems. Every child is cast to
        /// BaseAnswerControlWPF, so the panel must hold only that type or the cast throws. Arrow
        /// keys, Enter and Space do nothing while no question is selected or the selected question
        /// is locked.
        /// </summary>
        private void wrapPanelItems_KeyDown(object sender, KeyEventArgs e)
        {
            switch (e.Key)
            {
                case Key.Left:
                case Key.Right:
                case Key.Up:
                case Key.Down:
                    if (SelectedQuestion != null && !SelectedQuestion.QuestionInfo.IsLocked)
                    {
                        if (m_oCurrentlyFocusedImage != null)
                        {
                            // The keystroke is counted as soon as a focused control exists, even
                            // if no target is found below.
                            this.m_numNavKeyStrokes++;

                            // Get the index of the currently focused image - always start arrow key navigation from this point rather than from the top left
                            int iIndex = this.wrapPanelItems.Children.IndexOf(m_oCurrentlyFocusedImage);
                            if (iIndex > -1)
                            {
                                // Translating the origin into panel coordinates gives each
                                // control's top-left corner. Up and Down compare these corners:
                                // equal X means the same column, and a different Y means a
                                // different row.
                                Point p = new Point(0, 0);
                                Point pointCurrentlyFocused = m_oCurrentlyFocusedImage.TranslatePoint(p, this.wrapPanelItems);

                                BaseAnswerControlWPF control = null;
                                if (e.Key == Key.Left)
                                {
                                    // Left walks back in child order to the nearest enabled
                                    // control. At index 0, or with only disabled controls before
                                    // it, control stays null and focus does not move.
                                    while (iIndex > 0 && control == null)
                                    {
                                        control = (BaseAnswerControlWPF)this.wrapPanelItems.Children[--iIndex];
                                        if (!control.IsEnabled)
                                        {
                                            control = null;
                                        }
                                    }
                                }
                                else if (e.Key == Key.Right)
                                {
                                    // Right mirrors Left, stopping after the last child.
                                    while (iIndex + 1 < this.wrapPanelItems.Children.Count && control == null)
                                    {
                                        control = (BaseAnswerControlWPF)this.wrapPanelItems.Children[++iIndex];

                                        if (!control.IsEnabled)
                                        {
                                            control = null;
                                        }
                                    }
                                }
                                else if (e.Key == Key.Up || e.Key == Key.Down)
                                {
                                    // Up and Down scan the children one index at a time in the
                                    // chosen direction. For example, with focus at index 3 at
                                    // (200,0), Down checks index 4 at (300,0), which is the same
                                    // row and skipped, then index 5 at (0,80), kept as the
                                    // fallback, then index 7 at (200,80), which has the same X and
                                    // wins.
                                    int iMax = this.wrapPanelItems.Children.Count - 1;
                                    int iDirection = e.Key == Key.Up ? -1 : 1;
                                    int iTarget = iIndex + iDirection;
                                    while (iTarget >= 0 && iTarget <= iMax)
                                    {
                                        BaseAnswerControlWPF candidateControl = (BaseAnswerControlWPF)this.wrapPanelItems.Children[iTarget];

                                        if (candidateControl.IsEnabled)
                                        {
                                            Point pointCandidateControl = candidateControl.TranslatePoint(p, this.wrapPanelItems);
                                            // X is compared exactly, so a candidate counts as the
                                            // same column only if its left edge is at exactly the
                                            // same position, not merely overlapping.
                                            if (pointCandidateControl.X == pointCurrentlyFocused.X)  // In the same column
                                            {
                                                // Found the same column. Set "control" to the candidate control and break from the loop.
                                                control = candidateControl;
                                                break;
                                            }
                                            else if (control == null && pointCandidateControl.Y != pointCurrentlyFocused.Y)  // Entering a different row
                                            {
                                                // It's possible that we won't find a control in the same column for our target row (because trying to go up or down from, e.g., a block
                                                // into the middle of a button group). In that case keep track of the first control in the target row so that we can fall back to that control
                                                // rather than just abandoning the keyboard navigation.
                                                control = candidateControl;
                                            }
                                        }

                                        // The scan does not stop at the first different row. A
                                        // same-column control found in any later row replaces the
                                        // fallback, and only reaching either end of the children
                                        // ends the search with the fallback.
                                        iTarget += iDirection;
                                    }
                                }

                                if (control != null)
                                {
                                    control.SetFocus();
                                }
                            }
                        }

                        // The event is marked handled even when nothing moved, so arrow keys do
                        // not route on to parent elements while an unlocked question is selected.
                        e.Handled = true;
                    }
                    break;
                case Key.Enter:
                case Key.Space:
                    // Selection uses the tracked focused control, not the keyboard focus itself,
                    // and it is counted as an answer keystroke rather than a navigation keystroke.
                    if (SelectedQuestion != null && !SelectedQuestion.QuestionInfo.IsLocked && m_oCurrentlyFocusedImage != null)
                    {
                        this.m_numAnswerKeyStrokes++;
                        SelectAnswer(m_oCurrentlyFocusedImage, AnsweredBy.User);
                        e.Handled = true;
                    }
                    break;
                // Passing a null sender makes butBack_Click skip m_numNavClicks, so a key press is
                // counted only once, as a keystroke. The method returns without setting e.Handled.
                case Key.PageUp:
                    this.m_numNavKeyStrokes++;
                    this.butBack_Click(null, null);
                    return;
                case Key.PageDown:
                    this.m_numNavKeyStrokes++;
                    this.butNext_Click(null, null);
                    return;
                default:
                    // Type-ahead runs only for letters, top-row digits and keypad digits pressed
                    // with no Ctrl or Alt, so shortcuts such as Ctrl+C never reach the prefix.
                    if (!Keyboard.IsKeyDown(Key.LeftCtrl) && !Keyboard.IsKeyDown(Key.RightCtrl) && !Keyboard.IsKeyDown(Key.LeftAlt) && !Keyboard.IsKeyDown(Key.RightAlt) &&
                        ((e.Key >= Key.A && e.Key <= Key.Z) ||
                        (e.Key >= Key.D0 && e.Key <= Key.D9) ||
                        (e.Key >= Key.NumPad0 && e.Key <= Key.NumPad9)))
                    {
                        DateTime dtmNow = DateTime.Now;

                        string sKey = null;
                        if (e.Key >= Key.A && e.Key <= Key.Z)
                        {
                            // For Key.A to Key.Z, ToString yields the single uppercase letter.
                            // Matching below ignores case, so lower-case answer text still
                            // matches.
                            sKey = e.Key.ToString();
                        }
                        else
                        {
                            // Top-row and keypad digits map to the same character, so either row
                            // types the same prefix.
                            switch (e.Key)
                            {
                                case Key.D0:
                                case Key.NumPad0:
                                    sKey = "0";
                                    break;
                                case Key.D1:
                                case Key.NumPad1:
                                    sKey = "1";
                                    break;
                                case Key.D2:
                                case Key.NumPad2:
                                    sKey = "2";
                                    break;
                                case Key.D3:
                                case Key.NumPad3:
                                    sKey = "3";
                                    break;
                                case Key.D4:
                                case Key.NumPad4:
                                    sKey = "4";
                                    break;
                                case Key.D5:
                                case Key.NumPad5:
                                    sKey = "5";
                                    break;
                                case Key.D6:
                                case Key.NumPad6:
                                    sKey = "6";
                                    break;
                                case Key.D7:
                                case Key.NumPad7:
                                    sKey = "7";
                                    break;
                                case Key.D8:
                                case Key.NumPad8:
                                    sKey = "8";
                                    break;
                                case Key.D9:
                                case Key.NumPad9:
                                    sKey = "9";
                                    break;
                            }
                        }

                        // Keys pressed within 5 seconds of the previous one extend the prefix, and
                        // otherwise it restarts. For example, B then R two seconds later gives
                        // "BR", but R six seconds after B gives "R". Each key resets the timer.
                        if (!string.IsNullOrEmpty(CurrentAnswerAutoCompleteString) && LastAnswerAutoCompleteDate != DateTime.MinValue && LastAnswerAutoCompleteDate.AddSeconds(5) >= dtmNow)
                        {
                            CurrentAnswerAutoCompleteString += sKey;
                        }
                        else
                        {
                            CurrentAnswerAutoCompleteString = sKey;
                        }
                        LastAnswerAutoCompleteDate = dtmNow;

                        // If the focused answer still starts with the prefix, focus stays where it
                        // is. Typing further letters of the current answer therefore never jumps
                        // to an earlier answer that also matches.
                        bool boolFindMatch = true;
                        if (m_oCurrentlyFocusedImage != null &&
                            !string.IsNullOrEmpty(m_oCurrentlyFocusedImage.AnswerTextForAutoComplete) &&
                            m_oCurrentlyFocusedImage.AnswerTextForAutoComplete.StartsWith(CurrentAnswerAutoCompleteString, StringComparison.InvariantCultureIgnoreCase))
                        {
                            boolFindMatch = false;
                        }
                        if (boolFindMatch)
                        {
                            // Scans in child order and focuses the first enabled answer whose text
                            // starts with the prefix. If none matches, focus stays put and the
                            // prefix keeps growing until the 5-second gap resets it.
                            foreach (BaseAnswerControlWPF control in this.wrapPanelItems.Children)
                            {
                                if (control.IsEnabled &&
                                    !string.IsNullOrEmpty(control.AnswerTextForAutoComplete) &&
                                    control.AnswerTextForAutoComplete.StartsWith(CurrentAnswerAutoCompleteString, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    control.SetFocus();
                                    e.Handled = true;
                                    break;
                                }
                            }
                        }
                    }
                    break;
            }
        }

        /// <summary>
        /// Enter or Space on an answer button in this workflow selects the button that raised the
        /// event (sender), not the tracked focused control. Other senders and all other keys are
        /// ignored.
        /// </summary>
        private void grdEnterLooksDimensionWorkflow_KeyDown(object sender, KeyEventArgs e)
        {
            switch (e.Key)
            {
                case Key.Enter:
                case Key.Space:
                    if (sender is BaseAnswerButtonWPF && SelectedQuestion != null && !SelectedQuestion.QuestionInfo.IsLocked)
                    {
                        this.m_numAnswerKeyStrokes++;
                        SelectAnswer((sender as BaseAnswerButtonWPF), AnsweredBy.User);
                        e.Handled = true;
                    }
                    break;
            }
        }

        /// <summary>
        /// Grid counterpart of wrapPanelItems_KeyDown. Arrow navigation moves by Grid row and
        /// column instead of child order. Enter, Space, PageUp, PageDown and type-ahead behave like
        /// the wrap panel handler.
        /// </summary>
        private void gridDimensionAnswers_KeyDown(object sender, KeyEventArgs e)
        {
            switch (e.Key)
            {
                case Key.Left:
                case Key.Right:
                case Key.Up:
                case Key.Down:
                    if (SelectedQuestion != null && !SelectedQuestion.QuestionInfo.IsLocked)
                    {
                        // The focused control's parent carries the Grid.Row and Grid.Column
                        // values, since the answer cells are Border elements wrapping the answer
                        // control.
                        if (m_oCurrentlyFocusedImage != null && m_oCurrentlyFocusedImage.Parent != null && m_oCurrentlyFocusedImage.Parent is UIElement)
                        {
                            UIElement cell = (UIElement)m_oCurrentlyFocusedImage.Parent;
                            int iColIndex = Grid.GetColumn(cell);
                            int iRowIndex = Grid.GetRow(cell);
                            // Each pass moves one cell in the arrow's direction and stops at the
                            // first enabled answer. Empty or disabled cells are skipped, and the
                            // scan continues while both indices stay above 0 and below the row and
                            // column counts. A focused cell in row 0 or column 0 therefore never
                            // moves.
                            while (iColIndex > 0 && iRowIndex > 0 && iColIndex < this.gridDimensionAnswers.ColumnDefinitions.Count && iRowIndex < this.gridDimensionAnswers.RowDefinitions.Count)
                            {
                                if (e.Key == Key.Left)
                                {
                                    iColIndex--;
                                }
                                else if (e.Key == Key.Right)
                                {
                                    iColIndex++;
                                }
                                else if (e.Key == Key.Up)
                                {
                                    iRowIndex--;
                                }
                                else if (e.Key == Key.Down)
                                {
                                    iRowIndex++;
                                }

                                // Collects every grid child placed at the target row and column.
                                // More than one element can share a cell, hence the loop below.
                                IEnumerable<UIElement> coll =
                                    from UIElement UiCell in this.gridDimensionAnswers.Children
                                    where Grid.GetRow(UiCell) == iRowIndex && Grid.GetColumn(UiCell) == iColIndex
                                    select UiCell;

                                BaseAnswerControlWPF control = null;
                                foreach (UIElement element in coll)
                                {
                                    // Only a Border whose Child is an answer control counts. Other
                                    // elements in the cell are passed over.
                                    if (element is Border)
                                    {
                                        control = ((Border)element).Child as BaseAnswerControlWPF;
                                    }
                                    if (control != null)
                                    {
                                        break;
                                    }
                                }

                                // A disabled control or an empty cell does not end the search. The
                                // loop carries on one more cell in the same direction.
                                if (control != null && control.IsEnabled)
                                {
                                    control.SetFocus();
                                    break;
                                }
                            }
                        }

                        // Handled for every arrow key while an unlocked question is selected,
                        // whether or not focus moved.
                        e.Handled = true;
                    }
                    break;
                case Key.Enter:
                case Key.Space:
                    if (SelectedQuestion != null && !SelectedQuestion.QuestionInfo.IsLocked && m_oCurrentlyFocusedImage != null)
                    {
                        this.m_numAnswerKeyStrokes++;
                        SelectAnswer(m_oCurrentlyFocusedImage, AnsweredBy.User);
                        e.Handled = true;
                    }
                    break;
                case Key.PageUp:
                    this.m_numNavKeyStrokes++;
                    this.butBack_Click(null, null);
                    return;
                case Key.PageDown:
                    this.m_numNavKeyStrokes++;
                    this.butNext_Click(null, null);
                    return;
                default:
                    if (!Keyboard.IsKeyDown(Key.LeftCtrl) && !Keyboard.IsKeyDown(Key.RightCtrl) && !Keyboard.IsKeyDown(Key.LeftAlt) && !Keyboard.IsKeyDown(Key.RightAlt) &&
                        ((e.Key >= Key.A && e.Key <= Key.Z) ||
                        (e.Key >= Key.D0 && e.Key <= Key.D9) ||
                        (e.Key >= Key.NumPad0 && e.Key <= Key.NumPad9)))
                    {
                        DateTime dtmNow = DateTime.Now;

                        string sKey = null;
                        if (e.Key >= Key.A && e.Key <= Key.Z)
                        {
                            sKey = e.Key.ToString();
                        }
                        else
                        {
                            switch (e.Key)
                            {
                                case Key.D0:
                                case Key.NumPad0:
                                    sKey = "0";
                                    break;
                                case Key.D1:
                                case Key.NumPad1:
                                    sKey = "1";
                                    break;
                                case Key.D2:
                                case Key.NumPad2:
                                    sKey = "2";
                                    break;
                                case Key.D3:
                                case Key.NumPad3:
                                    sKey = "3";
                                    break;
                                case Key.D4:
                                case Key.NumPad4:
                                    sKey = "4";
                                    break;
                                case Key.D5:
                                case Key.NumPad5:
                                    sKey = "5";
                                    break;
                                case Key.D6:
                                case Key.NumPad6:
                                    sKey = "6";
                                    break;
                                case Key.D7:
                                case Key.NumPad7:
                                    sKey = "7";
                                    break;
                                case Key.D8:
                                case Key.NumPad8:
                                    sKey = "8";
                                    break;
                                case Key.D9:
                                case Key.NumPad9:
                                    sKey = "9";
                                    break;
                            }
                        }

                        if (!string.IsNullOrEmpty(CurrentAnswerAutoCompleteString) && LastAnswerAutoCompleteDate != DateTime.MinValue && LastAnswerAutoCompleteDate.AddSeconds(5) >= dtmNow)
                        {
                            CurrentAnswerAutoCompleteString += sKey;
                        }
                        else
                        {
                            CurrentAnswerAutoCompleteString = sKey;
                        }
                        LastAnswerAutoCompleteDate = dtmNow;

                        bool boolFindMatch = true;
                        if (m_oCurrentlyFocusedImage != null &&
                            !string.IsNullOrEmpty(m_oCurrentlyFocusedImage.AnswerTextForAutoComplete) &&
                            m_oCurrentlyFocusedImage.AnswerTextForAutoComplete.StartsWith(CurrentAnswerAutoCompleteString, StringComparison.InvariantCultureIgnoreCase))
                        {
                            boolFindMatch = false;
                        }
                        if (boolFindMatch)
                        {
                            // Grid type-ahead checks Border children in child order and focuses
                            // the first one whose answer text starts with the prefix. This loop
                            // checks text only and does not test IsEnabled.
                            foreach (Border b in this.gridDimensionAnswers.Children.OfType<Border>())
                            {
                                if (b.Child is BaseAnswerControlWPF)
                                {
                                    BaseAnswerControlWPF control = (BaseAnswerControlWPF)b.Child;
                                    if (!string.IsNullOrEmpty(control.AnswerTextForAutoComplete) &&
                                        control.AnswerTextForAutoComplete.StartsWith(CurrentAnswerAutoCompleteString, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        control.SetFocus();
                                        e.Handled = true;
                                        break;
                                    }
                                }
                            }
                        }
                    }
                    break;
            }
        }

        /// <summary>
        /// Moves to the previous question. Click mode is reverted and any pending text entry is
        /// saved first. A null sender, as passed by the PageUp handlers, is not counted as a click.
        /// </summary>
        private void butBack_Click(object sender, RoutedEventArgs e)
        {
            this.RevertControlClickMode();
            this.HandleSaveTextEntryWhenTryPerformAction();

            // If there is no previous question, nothing is selected, and no click is counted even
            // for a real click.
            QuestionControlWPF prevQuestion = this.GetPreviousQuestion(this.SelectedQuestion, true);
            if (prevQuestion != null)
            {
                if (sender != null)
                {
                    m_numNavClicks++;
                }
                this.SelectQuestion(prevQuestion, true, QuestionSelectedScrollBehavior.ScrollToMiddleIfInTopHalf);
            }
        }

        /// <summary>
        /// Moves to the next question unless saving the pending text entry has just completed the
        /// unit.
        /// </summary>
        private void butNext_Click(object sender, RoutedEventArgs e)
        {
            this.RevertControlClickMode();

            // Completion is read before and after the save. Was complete: advance. Incomplete and
            // still incomplete: advance. Incomplete and completed by the save: stay on the current
            // question.
            bool boolUnitWasComplete = this.IsUnitComplete;
            this.HandleSaveTextEntryWhenTryPerformAction();
            if (boolUnitWasComplete || !IsUnitComplete)
            {
                if (sender != null)
                {
                    m_numNavClicks++;
                }
                this.GoToNextQuestion(false);
            }
        }

        /// <summary>
        /// Finds and selects the next question, scrolling it to the middle if it lies in the bottom
        /// half. When no question is selected, auto-advance starts from
        /// GetFirstAutoAdvanceQuestion, and a manual move calls GetNextQuestion with null.
        /// boolGoToProductSelection is filled but not used here.
        /// </summary>
        private void GoToNextQuestion(bool AutoAdvance)
        {
            QuestionControlWPF nextQuestion = null;
            bool boolGoToProductSelection;
            if (this.SelectedQuestion != null)
            {
                var section = this.SelectedQuestion.ParentSection;
                // The second argument is true only when auto-advancing from a question outside the
                // product selection section. A manual move passes false for both flags.
                nextQuestion = this.GetNextQuestion(this.SelectedQuestion, AutoAdvance && section != this.ProductSelectionSection, out boolGoToProductSelection, AutoAdvance);
            }
            else
            {
                if (AutoAdvance)
                {
                    nextQuestion = this.GetFirstAutoAdvanceQuestion(out boolGoToProductSelection);
                }
                else
                {
                    nextQuestion = this.GetNextQuestion(null, false, out boolGoToProductSelection, false);
                }
            }
            // With no next question the current selection is left unchanged.
            if (nextQuestion != null)
            {
                this.SelectQuestion(nextQuestion, true, QuestionSelectedScrollBehavior.ScrollToMiddleIfInBottomHalf);
            }
        }

        /// <summary>
        /// Converts a saved favourite into the current window group and enters DEC mode with it.
        /// Nothing happens while Configuration.CenterpointApplicationObject is null.
        /// </summary>
        private void ConvertMyFavoriteToWindowGroup(ZALDETIA.CommonLibrary.Favorite favorite)
        {
            if (Configuration.CenterpointApplicationObject != null)
            {
                AWindowGroup window = this.WindowGroup;
                string sPKUpdateMessage = string.Empty;
                // The window group is passed by reference and may be replaced. The return value is
                // true when the favourite is invalid, and sPKUpdateMessage receives serialized
                // conversion errors.
                bool favoriteInvalid = AddFormBusinessLogic.ConvertMyFavoriteToWindowGroup(favorite, ref window, ref sPKUpdateMessage, Configuration.Token);
                if (!favoriteInvalid)
                {
                    // Runs for a valid favourite. The number is set
                    // before SetWindowGroup takes the group, and the brand is switched before DEC
                    // mode is entered so that preferences and styles match the favourite's brand.
                    window.BaseNumber = NextLIM.Number;
                    BuildLimitationMessageFromPKUpdateMessage(sPKUpdateMessage);
                    this.SetWindowGroup(window, false);
                    this.SetCurrentConfigurationBrandID(favorite.BrandID);
                    this.TentativeInitialConfigurationMethod = InitialConfigurationMethods.MyFavorite;
                    this.SetInDECMode(true, null, true, false, true);
                    m_bUseMyFavoriteToConfigureLine = true;
                }
                // An invalid favourite leaves the window group, brand and DEC mode untouched and
                // only shows an information box naming the favourite type from the app
                // configuration.
                if (favoriteInvalid)
                {
                    String sFavoritesNameSingular = Configuration.CenterpointApplicationObject.AppConfig.MyFavoritesNameSingular;
                    MessageBox.Show(
                        String.Format(BL.Resources.Strings.ThisFavoriteIsNotValidForTheCurrentQuote, sFavoritesNameSingular),
                        DecGraphicResources.Strings.Invalid + " " + sFavoritesNameSingular,
                        MessageBoxButton.OK, MessageBoxImage.Information);
                }
            }
        }

        /// <summary>
        /// Deserializes conversion errors and appends one unit-level error Limitations entry per
        /// error to m_MyFavoritePKUpdateMessage. An error list that loads no entries adds nothing.
        /// </summary>
        private void BuildLimitationMessageFromPKUpdateMessage(string sPKUpdateMessage)
        {
            PKConversionErrorList pkConversionErrors = new PKConversionErrorList();
            pkConversionErrors.LoadSerialization(sPKUpdateMessage);
            foreach (PKConversionErrors PKConversionError in pkConversionErrors)
            {
                Limitations lim = new Limitations();
                lim.Message = PKConversionError.ErrorMessage;
                lim.LimitationType = LimitationTypes.Error;
                lim.LimitationLevel = LimitationLevels.Unit;
                // UnusablePKs maps to the Locked source. OverlappingPKs and every other error type
                // map to Uncorrectable.
                if (PKConversionError.PKConversionError == PKConversionErrorsType.UnusablePKs)
                {
                    lim.LimitationSource = LimitationSources.Locked;
                }
                else if (PKConversionError.PKConversionError == PKConversionErrorsType.OverlappingPKs)
                {
                    lim.LimitationSource = LimitationSources.Uncorrectable;
                }
                else
                {
                    lim.LimitationSource = LimitationSources.Uncorrectable;
                }
                // The list is created on first use and is not cleared here, so entries from
                // earlier calls remain alongside new ones.
                if (m_MyFavoritePKUpdateMessage == null)
                {
                    m_MyFavoritePKUpdateMessage = new ArrayList();
                }
                m_MyFavoritePKUpdateMessage.Add(lim);
            }
        }

        /// <summary>
        /// Applies a quick code to the current window group and, when it applied, enters DEC mode
        /// under the code's brand. Any exception goes to the parent form's error handler, and the
        /// brand and DEC-mode step is then skipped unless the OK path had already been
        /// reached.
        /// </summary>
        private void PerformQuickCode(QuickCode c)
        {
            // addingStandard is filled only by the NormalQuickCode layout step. boolAddedViewCode
            // decides whether the brand switch and DEC mode run after the try block.
            StandardList addingStandard = default(StandardList);
            bool boolAddedViewCode = false;
            this.RevertControlClickMode();
            try
            {
                AWindowGroup windows = this.WindowGroup;
                bool boolApplied = false;
                // The window group is passed by reference. boolApplied reports whether the
                // business logic changed it, independently of the result.
                PerformQuickCodeResult result = AddFormBusinessLogic.PerformQuickCode(c, ref windows, out boolApplied);
                if (boolApplied)
                {
                    // The group is stored whenever the business logic reports a change, even when
                    // the result is not OK.
                    this.SetWindowGroup(windows, false);
                }

                // Any result not listed here leaves boolAddedViewCode false, so no brand switch or
                // DEC mode follows.
                switch (result)
                {
                    case PerformQuickCodeResult.OK:
                        boolAddedViewCode = true;
                        break;
                    case PerformQuickCodeResult.InvalidQuickCode:
                        ZALDETIABox.Show(UIResourcesAccess.InvalidCode(), UIResourcesAccess.QuickCode());
                        boolAddedViewCode = false;
                        break;
                    case PerformQuickCodeResult.NormalQuickCode:
                        // A normal quick code first resolves a layout. A null layout is reported
                        // as an invalid code, just like InvalidQuickCode.
                        AWindowset windowsLayout = this.AddFormBusinessLogic.ApplyLayoutQuestionsForNormalQuickCode(c, out addingStandard);
                        if (windowsLayout == null)
                        {
                            ZALDETIABox.Show(UIResourcesAccess.InvalidCode(), UIResourcesAccess.QuickCode());
                            boolAddedViewCode = false;
                        }
                        else if (c.StopAtLayout)
                        {
                            // With StopAtLayout, a modal Windows Forms dialog shows the layout.
                            // The unit type and standard it returns are passed into
                            // ApplyQuickCode.
                            UnitInformation form = new UnitInformation(windowsLayout, addingStandard, this.Configuration.AddingStandard, true,
                                this.Configuration.FormIcon, Configuration.ConfiguratorAppObject);
                            form.ShowInTaskbar = false;
                            form.ShowDialog();
                            // Cancelling the dialog leaves boolAddedViewCode false, so the code is
                            // not applied and DEC mode is not entered.
                            if (form.DialogResult == WF.DialogResult.OK)
                            {
                                bool boolApplied2 = false;
                                this.AddFormBusinessLogic.ApplyQuickCode(c, windowsLayout, ref windows, form.UnitType, form.StandardID, out boolApplied2);
                                if (boolApplied2)
                                {
                                    this.SetWindowGroup(windows, true);
                                }
                                boolAddedViewCode = true;
                            }
                        }
                        else
                        {
                            bool boolApplied2 = false;
                            // Without StopAtLayout the code is applied straight to the resolved
                            // layout, using this overload's argument order. The window group is
                            // then stored with true as the second argument, unlike the first store
                            // above.
                            this.AddFormBusinessLogic.ApplyQuickCode(c, ref windows, windowsLayout, out boolApplied2);
                            if (boolApplied2)
                            {
                                this.SetWindowGroup(windows, true);
                            }
                            boolAddedViewCode = true;
                        }
                        break;
                }
            }
            catch (Exception ex)
            {
                // After an exception, boolAddedViewCode keeps the value it had reached. It is
                // false unless the OK or a successful layout path had already set it.
                this.ParentForm.DisplayErrorHandlerForm(ex);
            }
            if (boolAddedViewCode)
            {
                this.SetCurrentConfigurationBrandID(c.BrandID);
                // The last argument is true only for view codes, so other quick code types enter
                // DEC mode with it false.
                this.SetInDECMode(true, null, true, false, c.QuickCodeType == QuickCodeTypes.ViewCode);
            }
        }

        /// <summary>
        /// Builds a pricing quote for a single part. It clones the current quote, clears the
        /// clone's line items, and adds the part converted to one line item. If the conversion
        /// returns null, the quote comes back with no line items.
        /// </summary>
        private clsQuotation PartsSelectionControl_CreateQuoteForCustomerPricing(Part part)
        {
            clsQuotation q = this.Configuration.Quote.SmartClone(false, false);
            if (q.LineItemMasters != null)
            {
                q.LineItemMasters.Clear();
            }
            // q is passed by reference, so the converter may replace or modify the clone before
            // the line item is added.
            clsLineItemMaster lim = this.GetPartsConvertor().ConvertPartToLIM(part, 100, null, this.Configuration.KeepOverrideDealerPricing, false, ref q, 1, null, null);
            if (lim != null)
            {
                q.AddLineItemMaster(lim);
            }
            return q;
        }

        /// <summary>
        /// Picking a part always clears the change-workflow flag for product selection.
        /// </summary>
        private void PartsSelectionControl_PartSelected()
        {
            this.ProductSelectionIsForChangeWorkflow = false;
        }

        /// <summary>
        /// Rebuilds the dimension and non-dimension preference dictionaries and pushes them to the
        /// tabs and messages control when it exists. SetCurrentConfigurationBrandID calls it after
        /// switching data access.
        /// </summary>
        private void ComputePreferenceLookupDictionaries()
        {
            IDictionary<string, clsPreferences> dblDimensionPreferences, dblNonDimensionPreferences;

            // Customer context, whether direct or through a subconfigurator whose main
            // configurator is in customer context, reads preferences from the quote filtered by
            // the current brand ID. Every other context reads them from the brand's data access.
            if (this.Context == ConfigurationSessionContexts.Customer || (this.SubconfiguratorContextInformation != null && this.SubconfiguratorContextInformation.MainConfiguratorContext == ConfigurationSessionContexts.Customer))
            {
                clsPreferencesList preferences = null;
                // Without a quote, null preferences are passed on to the lookup.
                if (this.Configuration.Quote != null)
                {
                    preferences = this.Configuration.Quote.ConfiguratorPreferences;
                }
                AttributeDisplayData.GetPreferenceLookupDictionary(preferences, out dblDimensionPreferences, out dblNonDimensionPreferences, this.CurrentConfigurationBrandID);
            }
            else
            {
                this.Configuration.MainDataAccess.GetPreferenceLookupDictionary(out dblDimensionPreferences, out dblNonDimensionPreferences);
            }
            this.DimensionPreferences = dblDimensionPreferences;
            this.NonDimensionPreferences = dblNonDimensionPreferences;

            if (this.TabsAndMessagesControl != null)
            {
                this.TabsAndMessagesControl.SetPreferences(this.DimensionPreferences, this.NonDimensionPreferences);
            }
        }

        /// <summary>
        /// Switches every brand-dependent part of the configuration to BrandID. The order matters:
        /// data access is swapped first because the token lookup, preference dictionaries,
        /// measurement type and tabs control all read Configuration.MainDataAccess.
        /// </summary>
        private void SetCurrentConfigurationBrandID(int BrandID)
        {
            // The comparison runs before MainDataAccess is replaced. Otherwise it would always
            // compare the new brand with itself.
            bool boolChangeBrand = BrandID != this.Configuration.MainDataAccess.CurrentBrandID;
            this.CurrentConfigurationBrandID = BrandID;
            this.Configuration.MainDataAccess = this.Configuration.AllDataAccess.All[BrandID];
            // The token node ID is re-resolved only when the brand actually changes and a token is
            // set. Calling with the current brand keeps the existing TokenID.
            if (boolChangeBrand && !string.IsNullOrEmpty(this.Configuration.Token))
            {
                this.Configuration.TokenID = this.Configuration.MainDataAccess.GetTokenNodeID(this.Configuration.Token);
            }
            // Preferences are recomputed on every call, even for the same brand, and styles are
            // reapplied last once all brand data is in place.
            this.ComputePreferenceLookupDictionaries();
            this.NumericDisplayParameters.BackendMeasurementType = this.Configuration.MainDataAccess.BackendMeasurementType;
            if (this.TabsAndMessagesControl != null)
            {
                this.TabsAndMessagesControl.AppDataAccess = Configuration.MainDataAccess;
            }
            this.ApplyStyles(false);
        }
    }
}
