/*
 * Lets the user view and edit a line item's several notes in a modal touch control, one note at a
 * time, and hands back the rebuilt notes XML. The constructor parses the stored notes XML into one
 * NoteTextInfo per configured note, adds a button for each visible note, and selects the first
 * visible note that has data, or else the first button. Switching notes or closing calls
 * SaveCurrentNote, which writes the edited text back into the array and regenerates NewLINotesData
 * from all notes; the close path then signals ResetEvent. m_iCurrentNoteIndex and m_WasChanged are
 * the state shared by SetNoteIndex, the text-changed handler and SaveCurrentNote.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using System.Xml;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.GeneralUI.GeneralUIResources;

namespace ZALDETIA.GeneralUI
{
    [TouchQuoteModalUserControl(KeepAboveTouchKeyboard = true)]
    public partial class ucLineItemNotes : UserControl, IModalUserControl
    {
        #region Members
        private clsApplicationObject m_oAppObject;
        private clsLineItem m_oLI;
        private clsQuotation m_oQuote;
        private clsLineItemMaster m_oLIM;

        /// <summary>
        /// One entry per configured note, indexed by note number from zero; it runs parallel to
        /// m_oNoteTextInfo.
        /// </summary>
        private List<NoteRuntimeInformation> m_oNoteRuntimeInformation;

        private List<AssessmentTQColumn> m_oAssessmentColumnsWithAssociatedNotes;
        /// <summary>
        /// Column the notes were opened from; on the first save it is added to
        /// m_oAssessmentColumnsWithAssociatedNotes if no matching column is already there.
        /// </summary>
        private AssessmentTQColumn m_oSourceColumn;

        /// <summary>
        /// Structure version of the loaded XML, replaced by the configured version after each save.
        /// </summary>
        private NoteStructureVersion m_eNotesStuctureVersion;

        private bool m_UseLastModifiedInfo;
        private bool m_IsReadOnly;
        /// <summary>
        /// Set by every TextChanged and cleared by SetNoteIndex; SaveCurrentNote does nothing while
        /// it is false.
        /// </summary>
        private bool m_WasChanged;
        /// <summary>
        /// A note index (a button's Tag), not a position in spButtons.Children.
        /// </summary>
        private int m_iCurrentNoteIndex;
        private NoteTextInfo[] m_oNoteTextInfo;
        /// <summary>
        /// Set once by btnClose_Click; after that, note buttons and further closes are ignored.
        /// </summary>
        bool FormIsFinished;
        #endregion //Members

        #region Constructors
        public ucLineItemNotes(clsApplicationObject AppObject, clsLineItem LI, string LINotesData, 
            clsQuotation Quote, clsLineItemMaster lineItemMaster, 
            List<NoteRuntimeInformation> NoteRuntimeConfiguration, bool IsReadOnly, ResourceDictionary Styles, AssessmentTQColumn SourceColumn)
        {
            InitializeComponent();

            Style notesStyle = UIHelper.GetStyle(StyleTarget.Background, "Notes", Styles);

            this.Style = UIHelper.GetStyle(StyleTarget.UserControl, "LineItemNotes", Styles);
            this.brdLineItemNotes.Style = UIHelper.GetStyle(StyleTarget.Border, "LineItemNotes", Styles);

            m_oAppObject = AppObject;
            m_oLI = LI;
            string lineItemNotesDisabledMessage = AppObject.GetLineItemNotesAreDisabledMessage(Quote, lineItemMaster, LI);
            tbDisabledMessage.Text = lineItemNotesDisabledMessage;
            // Hide this when empty, using collapse messes up the original line item location.
            tbDisabledMessage.Visibility = string.IsNullOrEmpty(lineItemNotesDisabledMessage) ? Visibility.Hidden : Visibility.Visible;
            m_oQuote = Quote;
            m_oLIM = lineItemMaster;
            m_oNoteRuntimeInformation = NoteRuntimeConfiguration;

            // Read-only when the caller asks for it or when a disabled message exists; the close
            // button then shows XClose instead of Checkmark.
            m_IsReadOnly = (IsReadOnly || !string.IsNullOrEmpty(lineItemNotesDisabledMessage)) ? true : false;
            btnClose.Style = UIHelper.GetStyle(StyleTarget.Background, m_IsReadOnly ? "XClose" : "Checkmark", Styles);

            // Created unsignaled; btnClose_Click sets it once the final notes have been saved.
            ResetEvent = new ManualResetEvent(false);
            m_oSourceColumn = SourceColumn;
            // Last-modified details are shown only under note structure PlainTextWithLastUpdated.
            m_UseLastModifiedInfo = (m_oAppObject.AppConfig.NoteStructure == NoteStructureVersion.PlainTextWithLastUpdated);

            XmlDocument Document = new XmlDocument();
            
            try
            {
                // Empty or malformed notes data is swallowed here, leaving an empty document for
                // the helpers below.
                Document.LoadXml(LINotesData);
            }
            catch { }

            m_eNotesStuctureVersion = NotesHelper.GetDataStructure(Document);
            m_oAssessmentColumnsWithAssociatedNotes = NotesHelper.GetAssessmentColumnsFromXML(Document);

            // Holds the child position of the first visible note that already has data, or -1 if
            // there is none.
            int i = -1; // Current index to enable;
            int ButtonIndex = 0, h;
            NoteRuntimeInformation oNoteRuntimeInformation;
            String sMainText = null, sLastModifiedBy = null, sLastModifiedTime = null, sLockedText = null;

            // Every configured note gets an entry, visible or not, so hidden notes are still
            // written back on save.
            m_oNoteTextInfo = new NoteTextInfo[NoteRuntimeConfiguration.Count];

            // Populate Notes Buttons
            for (h = 0; h < NoteRuntimeConfiguration.Count; h++)
            {
                oNoteRuntimeInformation = m_oNoteRuntimeInformation[h];
                // Notes are numbered from one in the XML, hence h + 1; the ref results are copied
                // into a fresh NoteTextInfo on each pass.
                NotesHelper.DetermineNoteTextFromXML(Document, h + 1, m_eNotesStuctureVersion, m_oAppObject.AppConfig.NoteStructure, m_oAppObject.User.UserName,
                    ref sMainText, ref sLastModifiedBy, ref sLastModifiedTime, ref sLockedText);

                NoteTextInfo currentNoteTextInfo = new NoteTextInfo();
                currentNoteTextInfo.MainText = sMainText;
                currentNoteTextInfo.LastModifiedBy = sLastModifiedBy;
                currentNoteTextInfo.LastModifiedTime = sLastModifiedTime;
                currentNoteTextInfo.LockedText = sLockedText;
                m_oNoteTextInfo[h] = currentNoteTextInfo;
                if (oNoteRuntimeInformation.IsVisible)
                {
                    AssessmentButton Button = new AssessmentButton
                    {
                        ButtonText = oNoteRuntimeInformation.NoteConfiguration.Name,
                        Tag = h,
                        Style = notesStyle,
                        Margin = new Thickness(10),
                    };
                    Button.Click += new RoutedEventHandler(oNoteTypeButton_Click);
                    Button.Foreground = Brushes.White;
                    Button.Background = new SolidColorBrush((Color)ColorConverter.ConvertFromString("#FF3EA5DC"));
                    bool hasNoteInfo = currentNoteTextInfo.HasData;
                    RefreshNotesImage(Button, hasNoteInfo);

                    // Visible buttons take positions 0, 1, 2 and so on in order, ahead of any
                    // children the panel already holds.
                    spButtons.Children.Insert(ButtonIndex, Button);
                    ButtonIndex++;
                    if (i == -1 && hasNoteInfo)
                    {
                        i = ButtonIndex - 1;
                    }
                }
            }

            // This is a position in spButtons.Children, not a note index: the button's Tag gives
            // the note. If notes 0 and 2 are visible, note 1 is hidden and note 2 is the first
            // with data, i = 1 selects the second child, whose Tag is 2.
            int CurrentNoteIndex = i >= 0 ? i : 0;

            // Set and Show Selected Note info
            SetNoteIndex(Convert.ToInt32(((AssessmentButton)spButtons.Children[CurrentNoteIndex]).Tag));
        }
        #endregion //Constructors
        #region NoteTextInfo class
        /// <summary>
        /// Mutable holder for one note's current text, its locked text shown under past notes, and
        /// its last-modified details.
        /// </summary>
        internal class NoteTextInfo
        {
            internal string MainText;
            internal string LockedText;
            internal string LastModifiedBy;
            internal string LastModifiedTime;

            /// <summary>
            /// LastModifiedTime is not checked, so a note with only a time counts as empty.
            /// </summary>
            internal bool HasData
            {
                get
                {
                    return (!string.IsNullOrEmpty(MainText) ||
                        !string.IsNullOrEmpty(LockedText) ||
                        !string.IsNullOrEmpty(LastModifiedBy));
                }
            }

            /// <summary>
            /// Joins main and locked text with a newline only when locked text exists. MainText "a"
            /// with LockedText "b" gives a, a newline, then b; LockedText null gives just "a"; both
            /// null give an empty string.
            /// </summary>
            internal string RichTextBoxEquivalentText
            {
                get
                {
                    // Substitute blank for null values
                    string sLockedText = LockedText ?? string.Empty;

                    // Add LF if new text is added
                    if (!string.IsNullOrEmpty(sLockedText))
                        sLockedText = "\n" + sLockedText;

                    return (MainText ?? string.Empty) + sLockedText;
                }
            }
        }
        #endregion
        #region Methods
        /// <summary>
        /// Loads the Notes or NoNotes resource image recoloured white, so a button shows whether
        /// its note has data.
        /// </summary>
        private void RefreshNotesImage(AssessmentButton Button, bool HasNoteInfo)
        {
            Button.ImageSource = TouchQuoteWPFShared.ConstructSingleColorIconFromTransparentBackgroundIcon(
                string.Format("pack://application:,,,/GeneralUI;Component/resources/{0}.png",
                    HasNoteInfo ? "Notes" : "NoNotes"), Colors.White);
        }
        private void oNoteTypeButton_Click(object sender, RoutedEventArgs e)
        {
            if (FormIsFinished)
            {
                return;
            }

            // The current note is saved before switching so its edits are kept; SetNoteIndex then
            // clears m_WasChanged.
            SaveCurrentNote();

            // Set and Show Selected Note info
            SetNoteIndex(Convert.ToInt32(((AssessmentButton)sender).Tag));
        }
        /// <summary>
        /// Index is a note index: it indexes m_oNoteTextInfo and m_oNoteRuntimeInformation directly
        /// and is matched against each button's Tag.
        /// </summary>
        private void SetNoteIndex(int Index)
        {
            // Hide the previous button's border:
            foreach (AssessmentButton oButton in spButtons.Children)
            {
                // btnClose is skipped in case it sits among the panel's children; the matching
                // button gets a thick border, all others a thin one.
                if (!object.Equals(oButton, btnClose))
                {
                    int buttonIndex = Convert.ToInt32(oButton.Tag);
                    if (buttonIndex == Index)
                    {
                        oButton.IsHighlighted = buttonIndex == Index;
                        oButton.BorderThickness = new Thickness(9);
                        oButton.BorderBrush = new SolidColorBrush(Color.FromRgb(0, 4, 255));
                    }
                    else
                    {
                        oButton.BorderThickness = new Thickness(4);
                        oButton.BorderBrush = new SolidColorBrush((Color)ColorConverter.ConvertFromString("#FF3EA5DC"));
                    }
                }
            }

            NoteTextInfo oNoteTextInfo = m_oNoteTextInfo[Index];
            NoteRuntimeInformation oNoteRuntimeInformation = m_oNoteRuntimeInformation[Index];

            grpNote.Header = oNoteRuntimeInformation.NoteConfiguration.Name;
            txtNotes.Text = oNoteTextInfo.MainText;
            // Editing is blocked for the whole control when it is read-only, or for this note
            // alone when its runtime information is not enabled.
            txtNotes.IsReadOnly = m_IsReadOnly || !oNoteRuntimeInformation.IsEnabled;

            string sLastModifiedTime = oNoteTextInfo.LastModifiedTime;
            // Also hidden when no time was stored, even under the last-modified structure.
            if (string.IsNullOrEmpty(sLastModifiedTime) || !m_UseLastModifiedInfo)
                tbLastModified.Visibility = Visibility.Collapsed;
            else
            {
                tbLastModified.Visibility = Visibility.Visible;
                tbLastModified.Text = string.Format(Strings.NotesLastModifiedInformation, oNoteTextInfo.LastModifiedBy, sLastModifiedTime);
            }

            string sLockedText = oNoteTextInfo.LockedText;
            tbPastNotes.Text = sLockedText;
            grpPastNotes.Visibility = string.IsNullOrEmpty(sLockedText) ? Visibility.Collapsed : Visibility.Visible;

            m_iCurrentNoteIndex = Index;
            // Cleared after txtNotes.Text is assigned, because that assignment raises TextChanged;
            // in the other order, merely switching notes would count as an edit.
            m_WasChanged = false;

            //Set focus on the RTB
            Keyboard.Focus(txtNotes);
        }
        /// <summary>
        /// Does nothing unless the shown note was edited. Otherwise it stamps the note with the
        /// trimmed text, the user name and the current time in general format. It then records the
        /// source column, refreshes the note's button icon and rebuilds NewLINotesData from all
        /// notes.
        /// </summary>
        private void SaveCurrentNote()
        {
            if (m_WasChanged)
            {
                // First put the note information back in the NoteTextInfo object.
                // Since it's just a reference, it will change in the array too.
                NoteTextInfo oNoteTextInfo = m_oNoteTextInfo[m_iCurrentNoteIndex];
                oNoteTextInfo.MainText = txtNotes.Text.Trim();
                oNoteTextInfo.LastModifiedBy = m_oAppObject.User.UserName;
                oNoteTextInfo.LastModifiedTime = DateTime.Now.ToString("G");

                // Runs only on the first save of this control's lifetime, because MadeChanges is
                // set at the end of each save.
                if (!MadeChanges && m_oSourceColumn != null)
                {
                    if (m_oAssessmentColumnsWithAssociatedNotes == null)
                    {
                        m_oAssessmentColumnsWithAssociatedNotes = new List<AssessmentTQColumn>();
                    }

                    bool bColumnFound = false;
                    foreach (AssessmentTQColumn column in m_oAssessmentColumnsWithAssociatedNotes)
                    {
                        // A special source column matches any listed column of the same special
                        // type; an ordinary one needs an equal ColumnID and Header.
                        if (m_oSourceColumn.SpecialColumnType != AssessmentTQSpecialColumnType.None)
                        {
                            bColumnFound = column.SpecialColumnType == m_oSourceColumn.SpecialColumnType;
                        }
                        else
                        {
                            bColumnFound = ((m_oSourceColumn.ColumnID == column.ColumnID) && (String.Equals(m_oSourceColumn.Header, column.Header)));
                        }

                        if (bColumnFound)
                        {
                            break;
                        }
                    }

                    if (!bColumnFound)
                    {
                        m_oAssessmentColumnsWithAssociatedNotes.Add(m_oSourceColumn);
                    }
                }

                AssessmentButton oNoteButton = null;

                // Need to find the button which corresponds to the note we're saving:
                foreach (AssessmentButton oButton in spButtons.Children)
                {
                    if (Convert.ToInt32(oButton.Tag) == m_iCurrentNoteIndex)
                    {
                        oNoteButton = oButton;
                        break;
                    }
                }

                // Now update the border/button showing that this note has data
                RefreshNotesImage(oNoteButton, oNoteTextInfo.HasData);

                bool bHasNoteInformation = false;
                // Stops at the first note with data; clearing every note leads to the empty-string
                // branch below.
                for (int i = 0; i < m_oNoteTextInfo.Length; i++)
                {
                    bHasNoteInformation |= m_oNoteTextInfo[i].HasData;
                    if (bHasNoteInformation)
                        break;
                }

                string sXMLStringToSave;
                if (bHasNoteInformation)
                {
                    // All notes are passed, hidden ones included, along with the loaded and
                    // configured structure versions and the associated columns.
                    sXMLStringToSave = NotesHelper.GenerateNotesXML(m_eNotesStuctureVersion,
                                                                    m_oAppObject.AppConfig.NoteStructure,
                                                                    m_oAppObject.User.UserName,
                                                                    GetNoteTextInformation(),
                                                                    m_oAssessmentColumnsWithAssociatedNotes);
                }
                else
                {
                    // Don't save off an empty notes record
                    sXMLStringToSave = string.Empty;
                }

                // Update the notes data structure version
                m_eNotesStuctureVersion = m_oAppObject.AppConfig.NoteStructure;

                NewLINotesData = sXMLStringToSave;
                // Stays true from the first save on, even if later saves empty the notes.
                MadeChanges = true;
            }
        }
        /// <summary>
        /// Lazily yields one NoteData per configured note, using its row as the NoteTypes value, so
        /// row 0 becomes (NoteTypes)0; the text is RichTextBoxEquivalentText, the main text plus
        /// any locked text.
        /// </summary>
        private IEnumerable<NotesHelper.NoteData> GetNoteTextInformation()
        {
            for (int row = 0; row < m_oNoteTextInfo.Length; row++)
            {
                NoteTextInfo currentNoteInfo = m_oNoteTextInfo[row];
                yield return new NotesHelper.NoteData(currentNoteInfo.RichTextBoxEquivalentText, currentNoteInfo.LastModifiedBy, currentNoteInfo.LastModifiedTime, (NoteTypes)row);
            }
        }
        #endregion Methods
        #region Handlers
        private void btnClose_Click(object sender, RoutedEventArgs e)
        {
            // FormIsFinished makes a second close a no-op and blocks later note switches.
            // ResetEvent is set only after SaveCurrentNote, so whatever waits on it reads the
            // final NewLINotesData and MadeChanges.
            if (!FormIsFinished)
            {
                UIHelper.HideTouchKeyboard();
                FormIsFinished = true;
                SaveCurrentNote();
                ResetEvent.Set();
            }
        }
        #endregion //Handlers
        #region Properties
        public bool MadeChanges { get; private set; }
        public string NewLINotesData { get; private set; }
        
        #region IModalUserControl Members
        public ManualResetEvent ResetEvent { get; set; }
        #endregion
        #endregion

        public double? ExpandToHeightWidthRatio
        {
            get
            {
                return null;
            }
        }

        private void txtNotes_TextChanged(object sender, TextChangedEventArgs e)
        {
            // Also raised when SetNoteIndex assigns the text, which is why SetNoteIndex clears the
            // flag afterwards.
            m_WasChanged = true;
        }

        // This focus activation is a bit primative, but will handle transitioning between the
        // disabled note bar and the active note.  We may need something a bit more sophisticated
        // if we start adding additional buttons for other functions.  But I think for now we're OK.
        private void txtNotes_GotFocus(object sender, RoutedEventArgs e)
        {
            UIHelper.DisplayTouchKeyboard(UIHelper.TouchKeyboardLayout.Default);
        }
        /// <summary>
        /// Set on the first LayoutUpdated; until then HandleClickOutsideBounds does nothing.
        /// </summary>
        private bool m_bLayoutUpdated = false;
        private void UserControl_LayoutUpdated(object sender, EventArgs e)
        {
            if (!m_bLayoutUpdated) // For an unknown reason this event keeps firing forever so I had to add this or we'll loop forever
            {
                m_bLayoutUpdated = true;
                // Focus moves to the note box only once, after the first layout pass.
                Keyboard.Focus(txtNotes);
            }
        }

        public void HandleClickOutsideBounds()
        {
            // A click outside acts like the close button, saving and signalling, but only after
            // the first layout pass has run.
            if (m_bLayoutUpdated)
            {
                btnClose_Click(null, null);
            }
        }
    }
}
