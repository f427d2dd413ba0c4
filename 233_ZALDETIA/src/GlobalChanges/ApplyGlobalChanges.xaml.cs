/*
 * Runs a dialog that walks the user through a list of recorded configuration changes, one at a
 * time, and lets them tick which other lines each change should be applied to. The change list and
 * the list of line collections are read in parallel by the same index. The embedded selection
 * control shows the current pair. Ticks made on one change are copied onto every later change.
 * Apply is enabled only after the last change has been shown and some visible line is ticked.
 * Every way of leaving (apply, cancel, title-bar close) passes through the closing handler, which
 * prompts unless a flag says the exit was already decided. ExitValue then tells the caller whether
 * to apply.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.PerformanceData;
using DrawingIcon = System.Drawing.Icon;

namespace ZALDETIA.GlobalChanges
{
    /// <summary>
    /// Interaction logic for ApplyGlobalChanges.xaml
    /// </summary>
    public partial class ApplyGlobalChanges : WPFWindowWrapper
    {
        /// <summary>
        /// The help file name and topic are handed to the base window through HelpFileName and
        /// HelpFileTopic.
        /// </summary>
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Global_Changes/Global_Changes.htm";

        private int m_nSelectedIndex = 0;
        private List<GCLineItemCollection> m_gcliList;
        private UserConfigurationChangeList m_gcqaControlData;
        private bool m_bPromptForClosing = true;
        private bool m_bProcessingCheckBox = false;

        internal ApplyGlobalChanges(DrawingIcon formIcon, UserConfigurationChangeList userConfigurationChangeList, List<GCLineItemCollection> lineItemListCollection, int editedLineNumber, clsApplicationObject appObj)
        {
            InitializeComponent();
            //Set Help File
            this.HelpFileName = HELP_FILE_NAME;
            this.HelpFileTopic = HELP_FILE_TOPIC;

            // The change list and the line collection list must line up: entry i of one describes
            // the same edit as entry i of the other.
            m_gcqaControlData = userConfigurationChangeList;
            m_gcliList = lineItemListCollection;
            // With a single change there is nothing to step through, so Apply may be enabled as
            // soon as a line is ticked.
            ReachedEnd = m_gcliList.Count == 1;

            SetIconFromWinFormsIcon(formIcon);

            btnCancel.Content = PrefsGlobalChangesResources.Strings.NoChanges;
            btnApplyChanges.Content = PrefsGlobalChangesResources.Strings.ApplyChanges;
            btnPrevious.ToolTip = PrefsGlobalChangesResources.Strings.PreviousChangeButtonTooltip;
            btnNext.ToolTip = PrefsGlobalChangesResources.Strings.NextChangeButtonTooltip;

            Title = PrefsGlobalChangesResources.Strings.ApplyChangesToOtherLines;
            // The edited line number is inserted into the message's format string.
            txtUserMessage.Text = String.Format(PrefsGlobalChangesResources.Strings.ApplyGlobalChangesUserMessage, editedLineNumber);
            QandASelection.Initialize(appObj.AppConfig.CommentRoomFieldTitle);

            InitializeStyles(appObj);
        }

        public bool ExitValue { get; private set; }

        #region private methods
        private void InitializeStyles(clsApplicationObject appObj)
        {
            string sExecutingLocation = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location);
            // A non-empty DebugAppPath replaces the executing folder as the second stylesheet
            // location; otherwise both locations are the assembly's own folder.
            string sDebugLocation = (appObj == null || String.IsNullOrEmpty(appObj.AppConfig.DebugAppPath)) ? sExecutingLocation : appObj.AppConfig.DebugAppPath;
            ResourceDictionary stylesFromStylesheet = UIHelper.LoadNonPreloadedStyles(sExecutingLocation, sDebugLocation, "ApplyGlobalChanges");

            Style = UIHelper.GetStyle(StyleTarget.Window, "ApplyGlobalChanges", stylesFromStylesheet);
            pnlAdvanceEdit.Style = UIHelper.GetStyle(StyleTarget.StackPanel, "AdvanceEdit", stylesFromStylesheet);

            btnPrevious.Style = UIHelper.GetStyle(StyleTarget.Button, "Previous", stylesFromStylesheet);
            btnNext.Style = UIHelper.GetStyle(StyleTarget.Button, "Next", stylesFromStylesheet);
            btnApplyChanges.Style = UIHelper.GetStyle(StyleTarget.Button, "ApplyChanges", stylesFromStylesheet);
            btnCancel.Style = UIHelper.GetStyle(StyleTarget.Button, "Cancel", stylesFromStylesheet);

            txtUserMessage.Style = UIHelper.GetStyle(StyleTarget.TextBlock, "UserMessage", stylesFromStylesheet);
            txtEditCount.Style = UIHelper.GetStyle(StyleTarget.TextBlock, "EditCount", stylesFromStylesheet);
            QandASelection.InitializeStyles(stylesFromStylesheet);
        }

        /// <summary>
        /// Once set to true this is never cleared, so stepping back with Previous keeps Apply
        /// available.
        /// </summary>
        private bool ReachedEnd { get; set; }   // a value indicating the current index is at the end and user already go thru all the edit options

        private bool IsAnyLineSelected()
        {
            if (m_gcliList == null) return false;

            // A line counts only if it is both ticked and visible, across every change's
            // collection, so ticks on hidden rows never enable Apply or trigger the exit prompt.
            return m_gcliList.Any(lines => lines.Any(line => line.IsChecked && line.IsVisible == Visibility.Visible));
        }

        private void ResetApplyChangesEnabled()
        {
            // Apply stays disabled until the user has seen the last change, even if lines are
            // already ticked.
            if (ReachedEnd)
            {
                btnApplyChanges.IsEnabled = IsAnyLineSelected();
            }
            else
            {
                btnApplyChanges.IsEnabled = false;
            }
        }
        #endregion private methods

        #region event handlers
        private void btnPrevious_Click(object sender, RoutedEventArgs e)
        {
            if (m_nSelectedIndex > 0)
            {
                m_nSelectedIndex--;
                UpdateGlobalChangeSelected();
            }
        }

        private void btnNext_Click(object sender, RoutedEventArgs e)
        {
            // Bounds checks keep the index within 0..Count-1, so the buttons do nothing at either
            // end.
            if (m_nSelectedIndex < m_gcliList.Count - 1)
            {
                m_nSelectedIndex++;
                UpdateGlobalChangeSelected();
            }
        }

        private void UpdateGlobalChangeSelected()
        {
            // The format receives a one-based position and the total; for example, index 1 of 3
            // changes passes 2 and 3.
            txtEditCount.Text = String.Format(PrefsGlobalChangesResources.Strings.CurrentAndTotalEdits, m_nSelectedIndex + 1, m_gcliList.Count);
            // The question and answer of change i are shown together with line collection i.
            QandASelection.UpdateGlobalChangeSelected(m_gcqaControlData[m_nSelectedIndex], m_gcliList[m_nSelectedIndex]);
            btnPrevious.IsEnabled = m_nSelectedIndex > 0 ? true : false;
            btnNext.IsEnabled = m_nSelectedIndex < m_gcliList.Count - 1 ? true : false;

            // the index is already at the end and the user didn't go thru all the edit options yet
            if (m_nSelectedIndex == m_gcliList.Count - 1 && !ReachedEnd)
            {
                ReachedEnd = true;
                ResetApplyChangesEnabled();
            }
        }

        private void btnApplyChanges_Click(object sender, RoutedEventArgs e)
        {
            // Clicking Apply with nothing visible ticked does nothing and leaves the window open.
            if (IsAnyLineSelected())
            {
                if (AddPerformanceDataStatic.AddPerformanceDataObject != null)
                {
                    AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(OperationType.ApplyingSpecificationChangesToOtherLines, true, ConfiguratorTypes.WpfSalesDoc, 1, false, FindBrandID());
                }

                // ExitValue true signals the caller to apply. Clearing the prompt flag stops the
                // closing handler from asking again or logging a cancellation.
                ExitValue = true;
                m_bPromptForClosing = false;
                Close();
            }
        }

        private void btnCancel_Click(object sender, RoutedEventArgs e)
        {
            // When something is ticked, the user must confirm discarding. PromptUserToExit clears
            // the prompt flag on confirmation, so the following Close is not questioned again.
            if (IsAnyLineSelected())
            {
                if (PromptUserToExit(PrefsGlobalChangesResources.Strings.CancelApplyChangesToOtherLines))
                {
                    Close();
                }
            }
            else
            {
                if (AddPerformanceDataStatic.AddPerformanceDataObject != null)
                {
                    AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(OperationType.CancelingApplySpecificationChangesToOtherLines, true, ConfiguratorTypes.WpfSalesDoc, 1, false, FindBrandID());
                }

                // With nothing ticked there is nothing to lose, so the window closes without a
                // prompt and the closing handler is told to skip its own prompt.
                m_bPromptForClosing = false;
                Close();
            }
        }

        private void WPFWrapper_Loaded(object sender, RoutedEventArgs e)
        {
            // Handlers are attached before the first change is shown, so ticks made from the first
            // display onward are propagated.
            SetCheckBoxEventHandler();
            UpdateGlobalChangeSelected();
            ResetApplyChangesEnabled();
            ExitValue = false;

        }

        private void SetCheckBoxEventHandler()
        {
            for (int i = 0; i < m_gcliList.Count; i++)
            {
                GCLineItemCollection gcli = m_gcliList[i];

                for (int j = 0; j < gcli.Count; j++)
                {
                    // Every item of every collection is subscribed, but only the collection at the
                    // current index is read when a change arrives.
                    gcli[j].PropertyChanged += CheckBoxChanged;
                }
            }
        }

        private void CheckBoxChanged(object sender, PropertyChangedEventArgs e)
        {
            // Setting IsChecked on later items below raises PropertyChanged again on those items.
            // This flag turns those nested calls into no-ops, so the copy runs once per user
            // action.
            if (m_bProcessingCheckBox) return;
            if (m_nSelectedIndex == -1) return;
            try
            {
                m_bProcessingCheckBox = true;
                GCLineItemCollection gcli_lineItemChanged = m_gcliList[m_nSelectedIndex];

                // The whole tick state of the current collection is copied onto every later
                // collection, position by position. For example, at index 0 of 3, ticking the
                // second line ticks the second line in collections 1 and 2. Earlier collections
                // are left unchanged. This relies on later collections holding the same lines in
                // the same order, at least as many as the current one.
                if (m_nSelectedIndex < m_gcliList.Count - 1)
                {
                    for (int i = (m_nSelectedIndex + 1); i < m_gcliList.Count; i++)
                    {
                        GCLineItemCollection gcli_Now = m_gcliList[i];
                        for (int a = 0; a < gcli_lineItemChanged.Count; a++)
                        {
                            gcli_Now[a].IsChecked = gcli_lineItemChanged[a].IsChecked;
                        }
                    }
                }
                // Apply is re-evaluated only after the last change has been reached; before that
                // it stays disabled anyway.
                if (ReachedEnd)
                {
                    ResetApplyChangesEnabled();
                }
            }
            finally
            {
                m_bProcessingCheckBox = false;
            }
        }

        private void WPFWrapper_Closing(object sender, CancelEventArgs e)
        {
            // The flag is still true only when no button has already decided the exit, for example
            // a title-bar close.
            if (m_bPromptForClosing)
            {
                if (IsAnyLineSelected())
                {
                    if (!PromptUserToExit(PrefsGlobalChangesResources.Strings.CancelApplyChangesToOtherLines))
                    {
                        // Setting Cancel keeps the window open when the user chooses to return to
                        // editing.
                        e.Cancel = true;
                    }
                }

                if (!e.Cancel && AddPerformanceDataStatic.AddPerformanceDataObject != null)
                {
                    AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(OperationType.CancelingApplySpecificationChangesToOtherLines, true, ConfiguratorTypes.WpfSalesDoc, 1, false, FindBrandID());
                }
            }
        }

        #endregion event handlers


        private bool PromptUserToExit(string userMessage)
        {
            // The box has two buttons. It returns true only when the button whose Value is
            // "Cancel" is chosen; choosing "Return" gives false and the caller keeps the window
            // open.
            using (FENMEROMessageBox msgBox = new FENMEROMessageBox())
            {
                msgBox.Caption = Title; ;
                msgBox.Text = userMessage;

                var btnOpt_ReturnToEdit = new FENMEROMessageBoxButton();
                btnOpt_ReturnToEdit.IsCancelButton = false;
                btnOpt_ReturnToEdit.Text = PrefsGlobalChangesResources.Strings.ReturnToApplyChanges;
                btnOpt_ReturnToEdit.Value = "Return";
                btnOpt_ReturnToEdit.HelpText = PrefsGlobalChangesResources.Strings.ClickToReturnToApplyGlobalChangesForm;
                msgBox.AddButton(btnOpt_ReturnToEdit);

                var btnOpt_Cancel = new FENMEROMessageBoxButton();
                btnOpt_Cancel.IsCancelButton = true;
                btnOpt_Cancel.Text = PrefsGlobalChangesResources.Strings.CancelChanges;
                btnOpt_Cancel.Value = "Cancel";
                btnOpt_Cancel.HelpText = PrefsGlobalChangesResources.Strings.ClickToNotApplyChanges;
                msgBox.AddButton(btnOpt_Cancel);

                if (msgBox.Show() == btnOpt_Cancel.Value)
                {
                    if (AddPerformanceDataStatic.AddPerformanceDataObject != null)
                    {
                        AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(OperationType.CancelingApplySpecificationChangesToOtherLines, true, ConfiguratorTypes.WpfSalesDoc, 1, false, FindBrandID());
                    }

                    // Confirming the discard sets ExitValue to false and clears the prompt flag,
                    // so the Close that follows passes through the closing handler without another
                    // prompt.
                    ExitValue = false;
                    m_bPromptForClosing = false;
                    return true;
                }
                return false;
            }
        }

        private int FindBrandID()
        {
            // The brand comes from the first line of the first collection. An empty list, or an
            // empty or null first collection, yields 0.
            if (m_gcliList != null && m_gcliList.Count > 0)
            {
                GCLineItemCollection lim = m_gcliList[0];
                if (lim != null && lim.Count > 0)
                {
                    return lim[0].BrandID;
                }
            }
            return 0;
        }
    }
}
