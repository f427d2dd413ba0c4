/*
 * Paints a scrollable two-column grid of labelled values, grouped into expandable categories that
 * can nest sub-categories, and overlays one shared editor control on the row being edited. Rows
 * are not child controls. Each row's position comes from walking m_alCategories in order and
 * adding DPI-scaled row heights, and PaintCategory, FindByID, FindByPoint and CalculateHeight each
 * repeat that walk, so they must stay in step. Mouse clicks and keys find a row through
 * FindByPoint or FindByID. DoHitAttribute then positions and fills the editor for that row's type.
 * Editor events or CurrentControlUpdate write the editor text back into
 * PropAttributeItem.Attribute and raise PropertyChanged. Editor handlers ignore changes while
 * m_fInternalUpdate is set, and SaveState must run before RestoreState, which finds the selection
 * again after the categories are rebuilt.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DorroTo.PropControl;
using System.IO;
using System.Globalization;

namespace DorroTo.PropControl
{
	public class PropControl : System.Windows.Forms.UserControl
	{
		#region Properties 
        /// <summary>
        /// Set while the date-range message box is open and the opposite picker is being corrected.
        /// The correction re-enters the other picker's ValueChanged handler, and this flag stops
        /// that handler from showing a second message.
        /// </summary>
        private bool m_AlreadyPoppedMessage;
        #region Properties used in map

        /// <summary>
        /// When true, auto-advance moves to the next unlocked row. When false, it moves only to
        /// unlocked rows whose Attribute is null or whitespace. Auto-advance is used by F8, by
        /// Enter with GoToNextControlOnEnter, and by SelectFirstAutoAdvanceControl.
        /// </summary>
        public bool AutoAdvanceToAnyProperty { get; set; }
        /// <summary>
        /// F8 does nothing unless this is set. GotoNextAutoAdvanceControl also raises
        /// FoundNextAutoAdvanceControl and NoNextAutoAdvanceControl only while it is true, even
        /// though Enter still moves the focus.
        /// </summary>
        public bool EnableAutoAdvance { get; set; }
        public bool AddAllAsnwersOption;
        /// <summary>
        /// Raised by GotoNextUnansweredControl, GoToFirstUnansweredControl and
        /// SelectFirstUnansweredControl when no unlocked empty row is found, unless the caller
        /// passes DoNotThrowEvent.
        /// </summary>
        public event NoUnAnsweredPropertyHandler NoUnAnsweredProperty;
        public event FoundNextAutoAdvanceControllHandler FoundNextAutoAdvanceControl;
        public event NoNextAutoAdvanceControlHandler NoNextAutoAdvanceControl;
        /// <summary>
        /// Raised through OnPropChanged each time an editor's value is written back into a row's
        /// Attribute. That happens from the editor handlers and from CurrentControlUpdate.
        /// </summary>
        public event OnPropertyChangeHandler PropertyChanged;
        public event OnEnterKeyPressed EnterKeyPressed;
        public event OnPropControlButtonClick ButtonClick;
        public event OnPropControlCheckBoxComboBoxItemChanged PropCheckBoxComboBoxItemChanged;
        /// <summary>
        /// Raised after a row is hit by the mouse, navigated to or reselected. The arguments carry
        /// the row and its current Attribute.
        /// </summary>
        public event OnPropertyChangeHandler PropertySelected;
        public event OnPropControlButtonClick HelpButton;
        public event OnPropControlClicked PropAttributeInfoLinkClicked;
        public event OnPropControlClicked PropCategoryInfoLinkClicked;
        /// <summary>
        /// Consulted by ProcessTabKey when the child controls did not consume Tab. A handler that
        /// returns true claims the key, and the grid then does not move to the next row itself.
        /// </summary>
        public event ProcessTabHandler ProcessTab;

        /// <summary>
        /// Fraction of the row width where the value column starts, before the nesting shift. For a
        /// 400-wide row it gives 200. AdjustCenterline then subtracts Depth() * iSubCatIndentDepth
        /// / 2, so a depth of 2 moves the column to 200 - 18 = 182.
        /// </summary>
        private float nSplitter = 0.5f;
        /// <summary>
        /// Row height in 96-DPI units. Every use scales it by DpiY / 96, so at 144 DPI a row is
        /// Convert.ToInt32(22 * 144 / 96) = 33 pixels tall.
        /// </summary>
        private int nControlHeight = 22;
        /// <summary>
        /// Side length of the plus/minus box on a category bar. The box is also drawn half this
        /// value below the bar's top.
        /// </summary>
        private int nPlusMinusBox = 9;
        /// <summary>
        /// Indent scales nested sub-category rectangles right and narrows them by this amount per
        /// level. The value column moves left by half of it per Depth() level, so labels and values
        /// line up across nesting.
        /// </summary>
        private int iSubCatIndentDepth = 18; // Spacer * 3 + Box width 

        // values to indent the attribute display area for categories
        private int m_StartGreyWidth = 18;

        // Spacer between objects.  should be greater than 3.
        private int m_nSpacer = 5;
        /// <summary>
        /// Width of the "..." button shown for CustomA and PictureList rows. The button sits flush
        /// with the right edge, left of the scroll bar, and the focused CustomA highlight stops
        /// short by this width.
        /// </summary>
        private int m_nbtnWidth = 30;
        /// <summary>
        /// Logical scroll-bar width. SetupScrollBar scales it by DpiX / 96 before applying it.
        /// </summary>
        private int nScrollBarWidth = 17;

        /// <summary>
        /// When false, category bars are neither painted nor given any height in FindByID,
        /// FindByPoint and CalculateHeight, and double-clicks are ignored. SetupStyle changes it.
        /// </summary>
        private bool m_bShowCategories = true;
 
        // To record if a property has been changed...
        private Guid m_gIDFocus = Guid.Empty;
        /// <summary>
        /// Last selected row. It survives loss of focus, because OnLostFocusMe clears only
        /// m_gIDFocus. It is the starting point for navigation when no row has focus and the row
        /// OnEnterMe returns to. It is painted highlighted only when m_HideSelection is false.
        /// </summary>
        private Guid m_gSelectedID = Guid.Empty;

        /// <summary>
        /// Selected row ID captured by SaveState. RestoreState consumes it and clears it, and the
        /// HiddenSelectedID setter discards it.
        /// </summary>
        private Guid m_gStateSelectedID = Guid.Empty;
        /// <summary>
        /// Label path captured by SaveState. It holds the parent category labels in the order
        /// FindByID collects them, where each level adds itself after its recursive call returns so
        /// the innermost parent comes first, followed by the attribute's own label.
        /// </summary>
        private string[] m_asStateSelectedName = null;
        /// <summary>
        /// Set by Dispose(true). DoHitAttribute returns immediately once it is set.
        /// </summary>
        private bool m_bDisposed = false;

        /// <summary>
        /// Disposed in Dispose when it is not null.
        /// </summary>
        private System.ComponentModel.Container components = null;

        /// <summary>
        /// Top-level categories in display order. Every layout walk, search and paint iterates this
        /// list from index 0.
        /// </summary>
        private System.Collections.ArrayList m_alCategories = null;
        /// <summary>
        /// Expansion state keyed by category label, filled by ClearMe. Both AddCategory overloads
        /// reapply it, so a category added again under the same label keeps its expanded or
        /// collapsed state. It stays null until ClearMe has run once.
        /// </summary>
        private System.Collections.Generic.Dictionary<string, CategoryState> m_alCategoryState = null;
        /// <summary>
        /// Snapshot of row Attribute values keyed by row label, written by SaveCategoryValues and
        /// read by LoadCategoryValues. Only the first row with a given label is kept.
        /// </summary>
        private System.Collections.Generic.Dictionary<string, string> m_Values = new System.Collections.Generic.Dictionary<string, string>();

        /// <summary>
        /// These three values are captured by SaveState and used by RestoreState to put back the
        /// scroll position, the pinning to the bottom, and whether the selection was on screen.
        /// </summary>
        private bool m_StateWasShowingSelection = false;
        private bool m_StateWasShowingBottom = false;
        private int m_nStateScrollPos = 0;
        /// <summary>
        /// When false, the m_gSelectedID row is painted highlighted with white text even when it
        /// does not have edit focus.
        /// </summary>
        private bool m_HideSelection = true;

        #region Focus retention
        /// <summary>
        /// Scroll value recorded by OnEnterMe from before it moved to a row. Int32.MinValue means
        /// nothing is recorded. Any later change of the scroll value resets it through
        /// vScrollBar1_ValueChanged. OnMouseDownMe scrolls back to it while it is still set and
        /// within the bar's range.
        /// </summary>
        private int m_iStateScrollPreFocus = Int32.MinValue; // this is a special internal use only value to indicate that the 
                                                             // last scroll value 
        #endregion

        private bool m_bHelpDisabled = false;
                 
        #endregion
        #endregion

        /// <summary>
        /// Raised when an unanswered-row search finds and moves to a row.
        /// </summary>
        public event FoundUnAnsweredControlHandler FoundUnAnsweredControl;
		#region Constructors... Basic and circular
		/// <summary>
		/// The editors are created and added to Controls before InitializeComponent adds the scroll
		/// bar. m_iPreviousHeight is read after InitializeComponent has applied the resource size,
		/// so that OnSizeMe has a baseline height. ValueChanged is hooked here rather than in
		/// InitializeComponent.
		/// </summary>
		public PropControl()
		{

            this.m_alCategories = new System.Collections.ArrayList();
			this.m_HideSelection = true;

			this.m_bDisposed = false;

			// Handles navigation keys while the grid itself, and not an editor, has the keyboard
			// focus.
			this.KeyDown += new KeyEventHandler(this.OnKeyDownMe);
            m_AlreadyPoppedMessage = false;
            m_bHelpDisabled = false;

            CreateEditControls();
            InitializeComponent();
            m_iPreviousHeight = this.Height;
            this.vScrollBar1.ValueChanged += new EventHandler(this.vScrollBar1_ValueChanged);
		}

		#endregion // Constructors

        /// <summary>
        /// The getter returns the row with edit focus (m_gIDFocus), not m_gSelectedID. The setter
        /// writes both and, through HiddenSelectedID, also discards any saved state.
        /// </summary>
        public Guid SelectedID
        {
            get { return m_gIDFocus; }
            set
            {
                m_gIDFocus = value;
                HiddenSelectedID = value;
            }
        }

        public bool HideSelection
        {
            get { return m_HideSelection; }
            set { m_HideSelection = value; }
        }

        /// <summary>
        /// Returns the live list. Adding or removing categories through it does not call
        /// SetupScrollBar or repaint, unlike AddCategory and RemoveCategory.
        /// </summary>
        public System.Collections.ArrayList Categories
        {
            get { return m_alCategories; }
        }

        public bool HelpDisabled
        {
            get { return m_bHelpDisabled; }
            set { m_bHelpDisabled = value; }
        }

        /// <summary>
        /// When true, Enter in an editor commits the value and moves on through
        /// GotoNextAutoAdvanceControl, instead of returning to the selected row.
        /// </summary>
        public bool GoToNextControlOnEnter
        {
            get { return m_bGoToNextControlOnEnter; }
            set { m_bGoToNextControlOnEnter = value; }
        }

        /// <summary>
        /// The base class runs first so that tab order between child controls is respected. Only
        /// when that did not move focus is the current editor committed and the next unlocked row
        /// found without wrapping. The ProcessTab handler is told whether such a row exists and may
        /// claim the key. Otherwise the grid moves to that row. If there is no next row and no
        /// handler, false is returned, so Tab can leave the control.
        /// </summary>
        protected override bool ProcessTabKey(bool forward)
        {
            bool fHandled = base.ProcessTabKey(forward);
            if (fHandled == false)
            {
                CurrentControlUpdate();
                PropAttributeItem oNextPAI = GetNextControl(forward, true);
                if (ProcessTab != null)
                    fHandled = ProcessTab(forward, oNextPAI != null);

                if (fHandled == false && oNextPAI != null)
                {
                    GotoControl(oNextPAI.ID);
                    fHandled = true;
                }
            }
            return fHandled;
        }

		#region Private Methods
		/// <summary>
		/// Creates one instance of each editor kind. Each instance is shared by every row of its
		/// type, added to Controls, wired to its handlers and left hidden. DoHitAttribute later
		/// stores the row being edited in the editor's Tag, and the handlers cast the Tag back to
		/// PropAttributeItem to know which row to update.
		/// </summary>
		private void CreateEditControls()
		{
			m_cbEdit = new ComboBox();
            m_cbEdit.Visible = true;
			m_cbEdit.SelectedIndexChanged += new EventHandler(OnSelectedIndexChangedMe);
			m_cbEdit.Validated += new EventHandler(OnValidatedMe);
			// LostFocus is also routed to OnValidatedMe, so text typed into m_cbEdit is written
			// back when focus leaves without a validation pass.
			m_cbEdit.LostFocus += new EventHandler(OnValidatedMe);
			// Every editor sends KeyDown to OnKeyDownSubControls. That is how F6, F7, F8, F1,
			// Enter and Escape work while an editor has focus.
			m_cbEdit.KeyDown +=new KeyEventHandler(this.OnKeyDownSubControls);
			this.Controls.AddRange( new Control[]{m_cbEdit} );


            m_ctlCheckBoxComboBox = new CheckBoxComboBox();
            m_ctlCheckBoxComboBox.Visible = true;
            m_ctlCheckBoxComboBox.CheckBoxCheckedChanged += new System.EventHandler(m_ctlCheckBoxComboBox_CheckBoxComboBoxItemChanged);
            m_ctlCheckBoxComboBox.KeyDown += new KeyEventHandler(this.OnKeyDownSubControls);
            m_ctlCheckBoxComboBox.DropDownClosed += new CheckBoxComboBox.CheckBoxDropDownClosedHandler(m_ctlCheckBoxComboBox_CheckBoxDropDownClosed);
            this.Controls.AddRange(new Control[] { m_ctlCheckBoxComboBox });

            m_cmbImageEdit = new DropDownImage();
            m_cmbImageEdit.Visible = true;
            m_cmbImageEdit.SelectedIndexChanged += new EventHandler(OnDropDownImageSelectedIndexChange);
            m_cmbImageEdit.Validated += new EventHandler(OnDropDownImageValidated);
            m_cmbImageEdit.KeyDown += new KeyEventHandler(this.OnKeyDownSubControls);
            this.Controls.AddRange(new Control[]{m_cmbImageEdit});

            m_btnEdit = new Button();
            m_btnEdit.Visible = true;
			m_btnEdit.Click += new EventHandler(OnButtonPressed);
            m_btnEdit.KeyDown += new KeyEventHandler(this.OnKeyDownSubControls);
            m_btnEdit.BackColor = System.Drawing.SystemColors.Control;
            this.Controls.AddRange( new Control[]{m_btnEdit} );

			m_dtDateTimePickerFrom = new DateTimePicker();
            m_dtDateTimePickerFrom.Visible = true;
            m_dtDateTimePickerFrom.Format = DateTimePickerFormat.Custom;
            // The range text is built from the pickers' Text, so its date format follows the
            // current culture's short date pattern. DoHitAttribute parses the stored text by
            // splitting on spaces and reading parts 0 and 2.
            m_dtDateTimePickerFrom.CustomFormat = CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern;
			m_dtDateTimePickerFrom.ShowCheckBox = true;
            // Only the start picker is limited to today. The end picker gets its lower limit when
            // it is entered.
            m_dtDateTimePickerFrom.MaxDate = DateTime.Today;
			m_dtDateTimePickerFrom.ValueChanged += new EventHandler(OnDateTimePickerFromValueChanged);
            m_dtDateTimePickerFrom.KeyDown += new KeyEventHandler(this.OnKeyDownSubControls);

			m_dtDateTimePickerLbl = new Label();
            m_dtDateTimePickerLbl.Visible = true;
            m_dtDateTimePickerLbl.Text = " - ";

			m_dtDateTimePickerTo = new DateTimePicker();
            m_dtDateTimePickerTo.Visible = true;
            m_dtDateTimePickerTo.Format = DateTimePickerFormat.Custom;
			m_dtDateTimePickerTo.CustomFormat = CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern;
			m_dtDateTimePickerTo.ShowCheckBox = true;
			m_dtDateTimePickerTo.ValueChanged += new EventHandler(OnDateTimePickerToValueChanged);
            // When the end picker gains focus, its MinDate is set to the start picker's current
            // value.
            m_dtDateTimePickerTo.Enter += new EventHandler(m_dtDateTimePickerTo_Enter);
            m_dtDateTimePickerTo.KeyDown += new KeyEventHandler(this.OnKeyDownSubControls);
			this.Controls.AddRange( new Control[]{m_dtDateTimePickerFrom,m_dtDateTimePickerLbl,m_dtDateTimePickerTo} );
			
            m_cbxTextBoxWithCheckBox = new CheckBox();
            m_cbxTextBoxWithCheckBox.Visible = true;
            m_cbxTextBoxWithCheckBox.CheckedChanged += new EventHandler(OnCbxTextBoxWithCheckBoxOnCheckedChanged); 
            m_cbxTextBoxWithCheckBox.KeyDown += new KeyEventHandler(this.OnKeyDownSubControls);

            m_txtTextBoxWithCheckBox = new TextBox();
            m_txtTextBoxWithCheckBox.Visible = true;
            m_txtTextBoxWithCheckBox.TextChanged += new EventHandler(OnTxtTextBoxWithCheckBoxTextChanged);
            m_txtTextBoxWithCheckBox.KeyDown += new KeyEventHandler(this.OnKeyDownSubControls);
            this.Controls.AddRange(new Control[]{m_cbxTextBoxWithCheckBox,m_txtTextBoxWithCheckBox} );

            // All editors start hidden until DoHitAttribute shows the one matching the hit row.
            HideEditControls();
		}

        /// <summary>
        /// The text box is enabled only while its check box is ticked.
        /// </summary>
        private void OnCbxTextBoxWithCheckBoxOnCheckedChanged(object o, EventArgs e)
        {
            m_txtTextBoxWithCheckBox.Enabled = m_cbxTextBoxWithCheckBox.Checked;
        }
        /// <summary>
        /// Typing into the text box ticks the check box. This is skipped while DoHitAttribute is
        /// filling the box, so loading a value does not tick it by itself.
        /// </summary>
        private void OnTxtTextBoxWithCheckBoxTextChanged(object o, EventArgs e)
        {
            if (m_fInternalUpdate == true)
                return;
            m_cbxTextBoxWithCheckBox.Checked = true;
        }
        private void m_dtDateTimePickerTo_Enter(object sender, EventArgs e)
        {
            m_dtDateTimePickerTo.MinDate = m_dtDateTimePickerFrom.Value;
        }
        /// <summary>
        /// Unchecking the start picker also unchecks the end picker and stores nothing. If the
        /// start is later than the end, a message is shown once and the end picker is moved to the
        /// start value. That assignment re-enters OnDateTimePickerToValueChanged, which sees
        /// m_AlreadyPoppedMessage, skips its own message and stores the corrected range. Otherwise
        /// the "start - end" text is stored, PropertyChanged is raised, and the row is hit again.
        /// </summary>
        private void OnDateTimePickerFromValueChanged(object o, EventArgs e)
		{
			if( m_fInternalUpdate == true )
				return;


            if (((DateTimePicker)o).Checked == false)
            {
                m_dtDateTimePickerTo.Checked = false;
                return;
            }
            else
            {
				if(m_AlreadyPoppedMessage == false && m_dtDateTimePickerFrom.Value > m_dtDateTimePickerTo.Value)
				{
					m_AlreadyPoppedMessage = true;
					MessageBox.Show(PropControlResources.Strings.BeginningValueForDatesMustBeLessThanTheEndValue,PropControlResources.Strings.DateValidation);
					m_dtDateTimePickerTo.Value = m_dtDateTimePickerFrom.Value;
					m_AlreadyPoppedMessage = false;
					return;
				}
            }
            
			// The pickers are hidden before DoHitAttribute re-hits the row and shows them again at
			// its current position.
			m_dtDateTimePickerFrom.Visible = false;
			m_dtDateTimePickerTo.Visible = false;

			PropCategoryItem oFoundPCI = null;
			PropAttributeItem oFoundPAI = null;
			Rectangle oRC = new Rectangle();

			Control oC = (Control) o;
			PropAttributeItem oPAI = (PropAttributeItem) oC.Tag;
            // The stored form is the start text, " - ", then the end text. With a short date
            // pattern that contains no spaces, splitting on spaces gives the start at index 0 and
            // the end at index 2.
            oPAI.Attribute = oC.Text +" - "+ m_dtDateTimePickerTo.Text;
			// Both pickers' Tags were set to the same row by DoHitAttribute, so the start picker's
			// Tag is the row being edited here.
			PropChangeEventArgs oPCEA = new PropChangeEventArgs (); oPCEA.Attribute =(PropAttributeItem)  m_dtDateTimePickerFrom.Tag;
			oPCEA.Answer=oPAI.Attribute;
            OnPropChanged(oPCEA);
			// The row's rectangle is looked up again from the current scroll position. If the row
			// is no longer visible, the pickers stay hidden.
			if(FindByID( oPAI.ID, out oRC, out oFoundPAI, out oFoundPCI ) == false)
				return;

			oPAI = oFoundPAI;

			DoHitAttribute( oPAI, oRC );
			OnPropSelected(oPAI);
			RealignEditControl();
			this.Invalidate();
		}

        /// <summary>
        /// Forwards a single item's check change to PropCheckBoxComboBoxItemChanged, but only for
        /// user changes while a row has edit focus. m_fInternalUpdate is set for the duration of
        /// the handler call, so any check changes made by the handler do not raise the event again.
        /// </summary>
        private void m_ctlCheckBoxComboBox_CheckBoxComboBoxItemChanged(object sender, EventArgs e)
        {
            // only throw the event if we are not in an internal update.
            if (m_fInternalUpdate == true)
                return;

            if (sender is CheckBoxComboBoxItem)
            {

                CheckBoxComboBoxItem ctlItem = (CheckBoxComboBoxItem)sender;

                // if there's no focus pending, don't bother throwing the event.
                if (m_gIDFocus != Guid.Empty && ctlItem != null && ctlItem.Owner != null && ctlItem.Owner.Tag != null)
                {
                    PropAttributeItem oPAI = (PropAttributeItem)ctlItem.Owner.Tag;


                    // The item's Parent is passed on as the list control that contains the item.
                    CheckBoxComboBoxItemChangedEventArgs e1 = new CheckBoxComboBoxItemChangedEventArgs(oPAI, ctlItem, (CheckBoxComboBoxListControl)ctlItem.Parent);

                    if (PropCheckBoxComboBoxItemChanged != null)
                    {
                        m_fInternalUpdate = true;
                        PropCheckBoxComboBoxItemChanged(this, e1);
                        m_fInternalUpdate = false;
                    }
                    Rectangle oRC = new Rectangle();

                    PropCategoryItem oFoundPCI = null;
                    PropAttributeItem oFoundPAI = null;


                    FindByID(oPAI.ID, out oRC, out oFoundPAI, out oFoundPCI);

                }
            }
        }

        /// <summary>
        /// When the check-box drop-down closes, the combined text is written back if it differs
        /// from the stored Attribute. The row is then hit again, which rebuilds the list from
        /// Values and the new Attribute.
        /// </summary>
        private void m_ctlCheckBoxComboBox_CheckBoxDropDownClosed(object sender, EventArgs data)
        {
            if (m_fInternalUpdate == true)
                return;

            Control oControl = (Control)sender;

            // if there's no focus pending, don't bother throwing the event.
            if (m_gIDFocus != Guid.Empty && oControl.Tag != null)
            {
                PropAttributeItem oPAI = (PropAttributeItem)oControl.Tag;
                string strSelectedText = oPAI.Attribute == null ? string.Empty : oPAI.Attribute;

                Rectangle oRC = new Rectangle();
                PropCategoryItem oFoundPCI = null;
                PropAttributeItem oFoundPAI = null;

                // A row whose stored value is the AnswersDiffer resource text is not overwritten
                // just because the drop-down was closed.
                if (strSelectedText != PropControlResources.Strings.AnswersDiffer && strSelectedText != oControl.Text)
                {
                    oPAI.Attribute = oControl.Text;
                    PropChangeEventArgs oPCEA = new PropChangeEventArgs(oPAI, oPAI.Attribute);
                    OnPropChanged(oPCEA);
                }

                if (FindByID(oPAI.ID, out oRC, out oFoundPAI, out oFoundPCI) == false)
                    return;

                oPAI = oFoundPAI;

                DoHitAttribute(oPAI, oRC);
                OnPropSelected(oPAI);
                RealignEditControl();
                this.Invalidate();

             }
        }

		/// <summary>
		/// Mirrors OnDateTimePickerFromValueChanged. Unchecking the end picker clears the start
		/// picker. An end earlier than the start moves the start picker down to it, once, under
		/// m_AlreadyPoppedMessage.
		/// </summary>
		private void OnDateTimePickerToValueChanged(object o, EventArgs e)
		{
			if( m_fInternalUpdate == true )
				return;


            if (((DateTimePicker)o).Checked == false)
            {
                m_dtDateTimePickerFrom.Checked = false;
                return;
            }
            else
            {
				if(m_AlreadyPoppedMessage == false && m_dtDateTimePickerFrom.Value > m_dtDateTimePickerTo.Value)
				{
					m_AlreadyPoppedMessage = true;
					MessageBox.Show(PropControlResources.Strings.BeginningValueForDatesMustBeLessThanTheEndValue,PropControlResources.Strings.DateValidation);
					m_dtDateTimePickerFrom.Value = m_dtDateTimePickerTo.Value;
					m_AlreadyPoppedMessage = false;
                    return;
                }
            }

			m_dtDateTimePickerFrom.Visible = false;
			m_dtDateTimePickerTo.Visible = false;

			PropCategoryItem oFoundPCI = null;
			PropAttributeItem oFoundPAI = null;
			Rectangle oRC = new Rectangle();

			Control oC = (Control) o;
			PropAttributeItem oPAI = (PropAttributeItem) oC.Tag;
						
			// The stored range is the start picker's text, " - ", then this picker's text.
			oPAI.Attribute = m_dtDateTimePickerFrom.Text + " - " + oC.Text;

			PropChangeEventArgs oPCEA = new PropChangeEventArgs( oPAI, oPAI.Attribute );
			OnPropChanged(oPCEA);
			
			if (FindByID( oPAI.ID, out oRC, out oFoundPAI, out oFoundPCI ) == false)
				return;

			oPAI = oFoundPAI;

			DoHitAttribute( oPAI, oRC );		
			OnPropSelected(oPAI);
			RealignEditControl();
			this.Invalidate();
		}
		
        /// <summary>
        /// Navigation keys inside an editor. F6 and F7 commit the value and move to the previous or
        /// next unlocked row, wrapping around at the ends. F8 auto-advances only when
        /// EnableAutoAdvance is set. Enter commits, then either advances or re-hits the selected
        /// row. Escape re-hits the selected row without committing, so DoHitAttribute refills the
        /// editor from the stored Attribute.
        /// </summary>
        private void OnKeyDownSubControls( object o, KeyEventArgs e )
		{
			Keys key = e.KeyCode;

			switch (key)
			{
                case Keys.F6:
                    // The value is committed while m_gIDFocus still names the row being left.
                    // After the move it would name the new row.
                    CurrentControlUpdate();
                    GotoPrevControl();
					break;
                case Keys.F7:
                    CurrentControlUpdate();
                    GotoNextControl();
					break;
                case Keys.F8:
                    if (EnableAutoAdvance == true)
                    {
                        CurrentControlUpdate();
                        GotoNextAutoAdvanceControl(false,true);
                        break;
                    }
                    break;
				case Keys.Return:
                    CurrentControlUpdate();
                    if (m_bGoToNextControlOnEnter)
                        GotoNextAutoAdvanceControl(false, true);
                    else
                        GotoSelectedControl();     
                    // EnterKeyPressed is raised after the move, and only when Ctrl is not held.
                    if (EnterKeyPressed != null && e.Control == false && e.Control == false)
                        EnterKeyPressed();
					break;
				case Keys.Escape:
					GotoSelectedControl();
					break;
				// F1 raises HelpButton for the row with edit focus, unless help is disabled or no
				// such row is found.
				case Keys.F1:
                   {

       					PropCategoryItem oFoundPCI = null;
				        PropAttributeItem oFoundPAI = null;
				        System.Drawing.Rectangle oRC = new Rectangle();

                        // make sure help is not disabled.
                        if (m_bHelpDisabled == false)
                        {
                            if (FindByID(m_gIDFocus, out oRC, out oFoundPAI, out oFoundPCI))
                            {
                                PropChangeEventArgs e1 = new PropChangeEventArgs(oFoundPAI, oFoundPAI.Attribute);
                                if (HelpButton != null)
                                {
                                    if (e1.Attribute != null)
                                        HelpButton(this, e1);
                                }
                            }
                        }
					}
				break;
			}
		}
		
		/// <summary>
		/// Same F-key navigation as OnKeyDownSubControls, for when the grid itself has focus. No
		/// editor is showing here, so nothing is committed, and Enter and Escape are not handled.
		/// </summary>
		private void OnKeyDownMe( object o, KeyEventArgs e )
		{
			Keys key = e.KeyCode;

			switch (key)
			{
				case Keys.F6:
					GotoPrevControl();
					break;
				case Keys.F7:
					GotoNextControl();
					break;
                case Keys.F8:
                    if (EnableAutoAdvance == true)
                        GotoNextAutoAdvanceControl(false,true);
                    break;
				case Keys.F1:
					{
						PropCategoryItem oFoundPCI = null;
						PropAttributeItem oFoundPAI = null;
						System.Drawing.Rectangle oRC = new Rectangle();

                        // make sure help is not disabled.
                        if (m_bHelpDisabled == false)
                        {
                            if (FindByID(m_gIDFocus, out oRC, out oFoundPAI, out oFoundPCI))
                            {
                                PropChangeEventArgs e1 = new PropChangeEventArgs(oFoundPAI, oFoundPAI.Attribute);
                                if (HelpButton != null)
                                {
                                    if (e1.Attribute != null)
                                        HelpButton(this, e1);
                                }
                            }
                        }
					}
					break;
			}

		}

		/// <summary>
		/// Hitting a category bar hides the editors and clears both focus and selection. When
		/// fDoExpandLogic is set, the category is toggled and the scroll bar recomputed.
		/// SetupScrollBar may clamp the scroll value, so the bar's rectangle is shifted by the
		/// change before ScrollToRectangle runs. For example, if the value drops from 100 to 40,
		/// the rectangle moves down by 60.
		/// </summary>
		private void DoHitCategory(PropCategoryItem oPCI, System.Drawing.Rectangle oRC, bool fDoExpandLogic)
		{
		
			HideEditControls();
			this.SelectedID = Guid.Empty;
			// this grey square is the only non-colored portion of a category.
				if(fDoExpandLogic)
				{
					oPCI.Expanded = !oPCI.Expanded;
					
					int nOldValue = this.vScrollBar1.Value;
					SetupScrollBar();
					oRC.Offset( 0, nOldValue-this.vScrollBar1.Value );
					ScrollToRectangle( ref oRC );
				}

			this.Invalidate();
		}
			    
		/// <summary>
		/// Shows and fills the shared editor for the hit row's type, sized to the rectangle oRC and
		/// focused. Fills run under m_fInternalUpdate, so their change events are ignored. Locked
		/// rows get m_cbEdit positioned and tagged but hidden, and Unknown and other unhandled
		/// types show nothing. Either way SelectedID becomes the row at the end, so the row is
		/// highlighted and becomes the target of CurrentControlUpdate.
		/// </summary>
		private void DoHitAttribute( PropAttributeItem oPAI, System.Drawing.Rectangle oRC )
		{
			if( this.Disposing || m_bDisposed )
				return;

			// The value column start. For a 400-wide row at depth 1, it is 200 - 9 = 191.
			int nControlStart = (int) (oRC.Width * nSplitter);		
			nControlStart -= AdjustCenterline( oPAI );

			int nScrollWidth = this.vScrollBar1.Visible ? this.vScrollBar1.Width : 0;

			// Returns when called while another fill is in progress, leaving the current editor
			// untouched.
			if (m_fInternalUpdate ==true )
				return;

			HideEditControls();			
			string[] arrayStrings = null;
			// A MaxLength of 0 or less means 32767 characters, which is also applied to m_cbEdit,
			// the check-box text box and the check-box combo.
			int controlWidth = oPAI.MaxLength > 0 ? oPAI.MaxLength : 32767;
			this.m_cbEdit.MaxLength = controlWidth;
            this.m_txtTextBoxWithCheckBox.MaxLength = controlWidth;
            m_ctlCheckBoxComboBox.MaxLength = controlWidth;

			if ( oPAI.Locked == false)
			{
				switch (oPAI.Type)
				{                    
                    // The stored form is "Checked - text", as written by CurrentControlUpdate.
                    // Splitting on spaces with a limit of 3 turns "Checked - a b" into "Checked",
                    // "-" and "a b", so part 2 keeps the spaces inside the text.
                    case PropAttributeType.TextBoxWithCheckBox:
                        {
                            if (oPAI.Attribute != null && oPAI.Attribute.Length > 0)
                                arrayStrings = oPAI.Attribute.Split(new char[] { ' ' }, 3);
   
                            m_fInternalUpdate = true;
                            m_txtTextBoxWithCheckBox.Text = string.Empty;
                            m_cbxTextBoxWithCheckBox.Checked = false;
                            // The check box is a fixed 24 pixels wide. The text box starts right
                            // after it and ends 8 pixels before the scroll bar.
                            m_cbxTextBoxWithCheckBox.Bounds = new Rectangle(oRC.X + nControlStart, oRC.Y, 24, oRC.Height);
                            m_cbxTextBoxWithCheckBox.Tag = oPAI;

                            m_txtTextBoxWithCheckBox.Bounds = new Rectangle(oRC.X + nControlStart + 24, oRC.Y, oRC.Width - nControlStart - nScrollWidth - 24-8, oRC.Height);
                            m_txtTextBoxWithCheckBox.Tag = oPAI;
                           
                            // When the stored text has fewer than three parts, reading part 2
                            // throws, and the empty catch leaves the box empty and unticked.
                            if (oPAI.Attribute != null && oPAI.Attribute.Length > 0 && arrayStrings.Length > 0)
                            {

                                try
                                {
                                    m_txtTextBoxWithCheckBox.Text = Convert.ToString(arrayStrings[2]);

                                    if (m_txtTextBoxWithCheckBox.Text.Trim().Length > 0)
                                    {
                                        m_cbxTextBoxWithCheckBox.Checked = true;
                                    }
                                }
                                catch
                                {
                                }
                            }

                            m_cbxTextBoxWithCheckBox.Visible = true;
                            m_txtTextBoxWithCheckBox.Visible = true;

                            // If Focus does not take, for example because the grid is not yet
                            // focusable, ActiveControl is set so that focus lands on the editor
                            // once the form activates the grid.
                            m_txtTextBoxWithCheckBox.Focus();
                            if (m_txtTextBoxWithCheckBox.ContainsFocus == false)
                            {
                                this.ActiveControl = m_txtTextBoxWithCheckBox;
                            }
                            m_fInternalUpdate = false;

                        }

                        break;
                    // Part 0 of the stored text goes to the start picker and part 2 to the end
                    // picker. Both pickers stay unchecked when the Attribute is empty. For a
                    // 400-wide row with the column at 200 and no scroll bar, the start picker is
                    // at x 200 and 94 wide, the " - " label at 294 and 14 wide, and the end picker
                    // at 308 and 94 wide.
                    case PropAttributeType.DateTimeRange:
					{
                        if (oPAI.Attribute != null && oPAI.Attribute.Length > 0)
                            arrayStrings = oPAI.Attribute.Split(' ');
                         
						m_fInternalUpdate = true;

                        m_dtDateTimePickerFrom.Bounds = new Rectangle(oRC.X + nControlStart, oRC.Y, (oRC.Width - nControlStart - nScrollWidth) / 2 - 6, oRC.Height);
                        m_dtDateTimePickerFrom.Checked = false;
                        m_dtDateTimePickerTo.Checked = false;

                        if (oPAI.Attribute != null && oPAI.Attribute.Length > 0)
                        {
                            if (arrayStrings.Length > 0)
                            {
                                m_dtDateTimePickerFrom.Text = arrayStrings[0];
                            }
                            m_dtDateTimePickerFrom.Checked = true;
                        }

						m_dtDateTimePickerFrom.Tag = oPAI;
						m_dtDateTimePickerFrom.Visible = true;

						m_dtDateTimePickerFrom.Focus();
						if(m_dtDateTimePickerFrom.ContainsFocus == false)
						{
							this.ActiveControl = m_dtDateTimePickerFrom;
						}

						//Create the label.						
						m_dtDateTimePickerLbl.Bounds = new Rectangle(oRC.X + nControlStart + (oRC.Width - nControlStart - nScrollWidth) / 2 - 6, oRC.Y , 14, oRC.Height);
						m_dtDateTimePickerLbl.Visible = true;

						m_dtDateTimePickerTo.Bounds = new Rectangle(oRC.X + nControlStart + (oRC.Width - nControlStart - nScrollWidth) / 2 + 8, oRC.Y, (oRC.Width - nControlStart - nScrollWidth) / 2 - 6, oRC.Height);
                        if (oPAI.Attribute != null && oPAI.Attribute.Length > 0)
                        {
                            if (arrayStrings.Length > 2)
                            {
                                m_dtDateTimePickerTo.Text = arrayStrings[2];
                            }
                            m_dtDateTimePickerTo.Checked = true;
                        }

						m_dtDateTimePickerTo.Tag = oPAI;
						m_dtDateTimePickerTo.Visible = true;
						m_fInternalUpdate = false;
					}
					break;
				// EditText uses m_cbEdit in Simple style as a plain edit box with no list. The
				// text is cleared, inserted through SelectedText and then fully selected, so
				// typing replaces the old value.
				case PropAttributeType.EditText:
					m_fInternalUpdate = true;
                    m_cbEdit.DropDownStyle = ComboBoxStyle.Simple;
					if (m_cbEdit.Items != null)
						m_cbEdit.Items.Clear();
					m_cbEdit.Bounds = new Rectangle( oRC.X + nControlStart, oRC.Y, oRC.Width - nControlStart - nScrollWidth, oRC.Height );
					
                    m_cbEdit.Text = String.Empty;                               
                    if (oPAI.Attribute != null && oPAI.Attribute.Length > 0)
                    {
                        this.m_cbEdit.SelectedText = oPAI.Attribute;
                    }
                    else
                    {
                        this.m_cbEdit.SelectedText = "";
                    }
					m_cbEdit.SelectionStart = 0;
					if (oPAI.Attribute != null && oPAI.Attribute.Length > 0)
					{
						m_cbEdit.SelectionLength = oPAI.Attribute.Length;
					}
					m_cbEdit.Tag = oPAI;

					m_cbEdit.Visible = true;
					m_cbEdit.Focus();
					if( m_cbEdit.ContainsFocus == false)
					{
						this.ActiveControl = m_cbEdit;
					}
					m_fInternalUpdate = false;
					break;
				// DropDown lists the row's Values but still accepts free text. The stored
				// Attribute becomes the initial text.
				case PropAttributeType.DropDown:
					m_fInternalUpdate = true;
                    m_cbEdit.DropDownStyle = ComboBoxStyle.DropDown;
					m_cbEdit.Items.Clear();
					foreach (Object item in oPAI.Values)
						m_cbEdit.Items.Add(item);
					m_cbEdit.Text = oPAI.Attribute;
					m_cbEdit.Bounds = new Rectangle( oRC.X + nControlStart, oRC.Y, oRC.Width - nControlStart - nScrollWidth, oRC.Height );
					m_cbEdit.Tag = oPAI;

					m_cbEdit.Visible = true;
					m_cbEdit.Focus();
					if( m_cbEdit.ContainsFocus == false)
					{
						this.ActiveControl = m_cbEdit;
					}
					m_fInternalUpdate = false;
					break;
               // Each entry in Values is used as a DropDownImageItem when it is one. Anything
               // else, including a null entry or an entry whose cast throws, is wrapped in a new
               // DropDownImageItem built from its string.
               case PropAttributeType.DropDownImage:
                    {
                        m_fInternalUpdate = true;
                        m_cmbImageEdit.ImageListIcon = oPAI.ImageListIcon;

                        m_cmbImageEdit.Items.Clear();
                        for(int x =0; x< oPAI.Values.Count; x++)
                        {
                            try
                            {
                                DropDownImageItem objDdII = (DropDownImageItem)oPAI.Values[x];
                                if (objDdII != null)
                                {
                                    m_cmbImageEdit.Items.Add(objDdII);
                                }
                                else
                                {
                                    objDdII = new DropDownImageItem( Convert.ToString( oPAI.Values[x] ) );
                                    m_cmbImageEdit.Items.Add(objDdII);
                                }
                            }
                            catch
                            {
                                DropDownImageItem objDdII = new DropDownImageItem( Convert.ToString( oPAI.Values[x] ) );
                                m_cmbImageEdit.Items.Add(objDdII);
                            }
                        }
                        m_cmbImageEdit.Text = oPAI.Attribute;
                        m_cmbImageEdit.Bounds = new Rectangle( oRC.X + nControlStart, oRC.Y, oRC.Width - nControlStart - nScrollWidth, oRC.Height );
                        m_cmbImageEdit.Tag = oPAI;

                        m_cmbImageEdit.Visible = true;
                        m_cmbImageEdit.Focus();
                        if( m_cmbImageEdit.ContainsFocus == false)
                        {
                            this.ActiveControl = m_cmbImageEdit;
                        }
                    }
                    m_fInternalUpdate = false;
                    break;
				// DropList restricts the choice to the row's Values. Selecting an item is handled
				// in OnSelectedIndexChangedMe.
				case PropAttributeType.DropList:
					m_fInternalUpdate = true;
                    m_cbEdit.DropDownStyle = ComboBoxStyle.DropDownList;
					m_cbEdit.Items.Clear();
					foreach (Object item in oPAI.Values)
						m_cbEdit.Items.Add(item);
					m_cbEdit.Text = oPAI.Attribute;
					m_cbEdit.Bounds = new Rectangle( oRC.X + nControlStart, oRC.Y, oRC.Width - nControlStart - nScrollWidth, oRC.Height );
					m_cbEdit.Tag = oPAI;

					m_cbEdit.Visible = true;
					m_cbEdit.Focus();
					if( m_cbEdit.ContainsFocus == false)
					{
						this.ActiveControl = m_cbEdit;
					}
					m_fInternalUpdate = false;
					break;
				// StaticText fills, tags and focuses m_cbEdit but never sets Visible, so after
				// HideEditControls above the box stays hidden and PaintCategory draws the value
				// instead.
				case PropAttributeType.StaticText:
					m_fInternalUpdate = true;
					m_cbEdit.Items.Clear();
					m_cbEdit.Text = oPAI.Attribute;
					m_cbEdit.Focus();
					if( m_cbEdit.ContainsFocus == false)
					{
						this.ActiveControl = m_cbEdit;
					}
					m_cbEdit.Bounds = new Rectangle( oRC.X + nControlStart, oRC.Y, oRC.Width - nControlStart - nScrollWidth, oRC.Height );
					m_cbEdit.Tag = oPAI;

					m_fInternalUpdate = false;
					break;
				// CustomA and PictureList show only the "..." button at the right edge. Clicking
				// it raises ButtonClick through OnButtonPressed. The value itself is painted, not
				// edited.
				case PropAttributeType.CustomA:
					m_fInternalUpdate = true;
					m_cbEdit.Items.Clear();
					m_btnEdit.Text = "...";
					m_btnEdit.Bounds = new Rectangle( oRC.X + oRC.Width - this.m_nbtnWidth - nScrollWidth, oRC.Y, this.m_nbtnWidth , oRC.Height );
					m_btnEdit.Tag = oPAI;

					m_btnEdit.Visible = true;
					m_btnEdit.Focus();
					if( m_btnEdit.ContainsFocus == false)
					{
						this.ActiveControl = m_btnEdit;
					}
					m_fInternalUpdate = false;
					break;
				case PropAttributeType.PictureList:
					m_fInternalUpdate = true;
					m_cbEdit.Items.Clear();
					m_btnEdit.Text = "...";
					m_btnEdit.Bounds = new Rectangle( oRC.X + oRC.Width - this.m_nbtnWidth-nScrollWidth, oRC.Y, this.m_nbtnWidth , oRC.Height );
					m_btnEdit.Tag = oPAI;

					m_btnEdit.Visible = true;
					m_btnEdit.Focus();
					if( m_btnEdit.ContainsFocus == false)
					{
						this.ActiveControl = m_btnEdit;
					}
					m_fInternalUpdate = false;
					break;
				case PropAttributeType.DropDownCheckBox:
					m_fInternalUpdate = true;
					m_ctlCheckBoxComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
					m_ctlCheckBoxComboBox.Items.Clear();

                    // The Attribute is split on ", " to find which values start checked. A null
                    // Attribute gives one empty entry, so nothing is checked.
                    List<string> CheckedItems = new List<string>(System.Text.RegularExpressions.Regex.Split( oPAI.Attribute ?? string.Empty ,  ", ")) ; 
					foreach (Object item in oPAI.Values) {
						string value =item.ToString();

                        int count = m_ctlCheckBoxComboBox.CheckBoxItems.Count;
						m_ctlCheckBoxComboBox.Items.Add( value );                       
                        int countafter = m_ctlCheckBoxComboBox.CheckBoxItems.Count;

                        // An item is checked only when Add grew CheckBoxItems, so the lookup by
                        // value text is done only for entries that created a new check-box item.
                        if (CheckedItems.Contains(value) == true && countafter != count)
                            m_ctlCheckBoxComboBox.CheckBoxItems[value].Checked = true;
                    }

				
					m_ctlCheckBoxComboBox.Text = oPAI.Attribute;
					m_ctlCheckBoxComboBox.Bounds = new Rectangle( oRC.X + nControlStart, oRC.Y, oRC.Width - nControlStart - nScrollWidth, oRC.Height );
					m_ctlCheckBoxComboBox.Tag = oPAI;

					m_ctlCheckBoxComboBox.Visible = true;
					m_ctlCheckBoxComboBox.Focus();
					if( m_ctlCheckBoxComboBox.ContainsFocus == false)
					{
						this.ActiveControl = m_ctlCheckBoxComboBox;
					}
					m_fInternalUpdate = false;
					break;
				default:
					break;
				}


			}
			else 
			{
				m_fInternalUpdate = true;
				this.m_cmbImageEdit.Visible = false;
				m_cbEdit.DropDownStyle = ComboBoxStyle.Simple;
				m_cbEdit.Items.Clear();
				m_cbEdit.Visible = false;
				m_cbEdit.Text = oPAI.Attribute;
				m_cbEdit.Bounds = new Rectangle( oRC.X + nControlStart, oRC.Y, oRC.Width - nControlStart - nScrollWidth, oRC.Height );
				m_cbEdit.Tag = oPAI;

				m_fInternalUpdate = false;
			}
				
			// Set last, after the editor is in place, so the repaint highlights this row. It also
			// makes m_gIDFocus the target of CurrentControlUpdate.
			this.SelectedID = oPAI.ID;
			
			this.Invalidate();
		}

		/// <summary>
		/// The value column moves left by half an indent step per nesting level. For example,
		/// Depth() = 3 gives 3 * 18 / 2 = 27 pixels.
		/// </summary>
		private int AdjustCenterline( PropAttributeItem oPAI )
		{
			return FindParentCategory( oPAI).Depth() * iSubCatIndentDepth/2;
		}

		/// <summary>
		/// Hides every editor kind. A caller then shows at most one of them again.
		/// </summary>
		private void HideEditControls()
		{
			this.m_cbEdit.Visible = false;
			this.m_btnEdit.Visible = false;
            this.m_cmbImageEdit.Visible = false;
			m_dtDateTimePickerLbl.Visible  = false;
			m_dtDateTimePickerFrom.Visible = false;			
			m_dtDateTimePickerTo.Visible   = false;
            m_cbxTextBoxWithCheckBox.Visible = false;
            m_txtTextBoxWithCheckBox.Visible = false;
            m_ctlCheckBoxComboBox.Visible = false;
 		}
		
		/// <summary>
		/// Commits any edit in progress first. Then, if OnEnterMe scrolled the grid when focus
		/// arrived, scrolls back to the recorded value so the hit test matches what was clicked. On
		/// an attribute row, a click inside the info-icon square just left of the value column
		/// raises the info link, and anywhere else hits the row. On a category bar, a click in the
		/// icon square at the right end raises the category link, and otherwise only a click in the
		/// grey strip toggles the category.
		/// </summary>
		private void OnMouseDownMe(object o, MouseEventArgs e)
		{	
			if( this.m_gIDFocus != Guid.Empty )
			{
				CurrentControlUpdate();
			}
			
			// Was preserved when focus was lost, so the scroll value is basically "shaved" off, so that selection is preserved.
			if (this.m_iStateScrollPreFocus != Int32.MinValue && this.m_iStateScrollPreFocus != vScrollBar1.Value 
                && this.m_iStateScrollPreFocus >= vScrollBar1.Minimum && m_iStateScrollPreFocus <= vScrollBar1.Maximum)
            {
				vScrollBar1.Value = this.m_iStateScrollPreFocus;
				RealignEditControl();
				this.Invalidate();
			}	

			PropCategoryItem oFoundPCI = null;
			PropAttributeItem oFoundPAI = null;
			Rectangle oRC = new Rectangle();

			if( FindByPoint( e.Location, out oRC, out oFoundPAI, out oFoundPCI ) == true)
			{
				if( oFoundPAI != null )
				{				
					bool fItemClicked = false;
					if (oFoundPAI.InfoLinkIcon != null && oFoundPAI.InfoLinkURL != null)
					{
						// For example, with the row at x 0, a 182 column start and a 22 row
						// height, the info-icon hit area runs from x 160 to 182.
						int nControlStart = (int) (oRC.Width * nSplitter);
						nControlStart -= AdjustCenterline( oFoundPAI );
						int infoLinkRight = oRC.X + nControlStart;
						int infoLinkLeft  = (int)(infoLinkRight - oRC.Height);

						if (e.X >= infoLinkLeft && e.X <= infoLinkRight)
						{
							fItemClicked = true;
							if (PropAttributeInfoLinkClicked != null)
								PropAttributeInfoLinkClicked(oFoundPAI.InfoLinkURL);
						}
					}
					if (!fItemClicked)
					{
						DoHitAttribute( oFoundPAI, oRC );
						OnPropSelected(oFoundPAI);
					}				
				}
				else 
				{
                    int nScrollWidth = this.vScrollBar1.Visible ? this.vScrollBar1.Width : 0;
                    //Check if we've clicked on the square

                    int squareRight = (oRC.X + oRC.Width - nScrollWidth);
                    // The category icon square is one row height wide, ending at the scroll bar's
                    // left edge.
                    int squareLeft = (squareRight - oRC.Height);
                    if (e.X >= squareLeft && e.Y <= (oRC.Height + oRC.Y) && oFoundPCI.InfoLinkIcon != null && oFoundPCI.InfoLinkURL != null)
                    {
                        if (PropCategoryInfoLinkClicked != null)
                            PropCategoryInfoLinkClicked(oFoundPCI.InfoLinkURL);
                    }
                    else
					    DoHitCategory( oFoundPCI, oRC, (e.X < oRC.X + m_StartGreyWidth) );
				}				
			}
		}
	
		/// <summary>
		/// m_ResizedWhileHidden records a resize while hidden, so OnVisibleChangedMe can realign
		/// later. Whether the selection was on screen is checked against the old height before
		/// SetupScrollBar changes the scroll value, so it can be scrolled back into view
		/// afterwards. m_iPreviousHeight is updated last.
		/// </summary>
		private void OnSizeMe( object o, EventArgs e )
		{
			m_ResizedWhileHidden = (! this.Visible);

			if(m_iPreviousHeight != this.Height)
			{
				bool fSelectionShowing = IsSelectionShowing(true); 
				
				SetupScrollBar();
				
				if(fSelectionShowing)
				{
					ScrollToSelection();
				}
				
				m_iPreviousHeight = this.Height;
			}
			RealignEditControl();
			this.Invalidate();
		}
			
		/// <summary>
		/// The mouse position is taken at the time of the double-click, but the hit test uses x =
		/// Width - 1, so any point along the row's height finds it. On a category bar, a
		/// double-click outside the info icon toggles the category from anywhere. On an attribute
		/// row, only the info icon responds.
		/// </summary>
		private void OnDoubleClickMe(object o, EventArgs e)
		{
            if (m_bShowCategories == false)
                return;

			Point oPoint= this.PointToClient(System.Windows.Forms.Control.MousePosition);
			Point oPoint2 = new Point(this.Width-1,oPoint.Y);
			PropAttributeItem oFoundPAI = null;
			PropCategoryItem oFoundPCI = null;
			Rectangle       oRC = new Rectangle();

			if( FindByPoint( oPoint2, out oRC, out oFoundPAI, out oFoundPCI ) == true)
			{
				if( oFoundPAI == null && oFoundPCI != null )
				{
					bool fItemClicked = false;
					if (oFoundPCI.InfoLinkIcon != null && oFoundPCI.InfoLinkURL != null)
					{
						int infoLinkRight = oRC.X + oRC.Width - (vScrollBar1.Visible ? this.vScrollBar1.Width : 0);
						int infoLinkLeft  = (int)(infoLinkRight - oRC.Height);

						if (oPoint.X >= infoLinkLeft && oPoint.X <= infoLinkRight)
						{
							fItemClicked = true;
							if (PropCategoryInfoLinkClicked != null)
								PropCategoryInfoLinkClicked(oFoundPCI.InfoLinkURL);
						}
					}

					if (!fItemClicked)
						DoHitCategory( oFoundPCI, oRC, true);
				}
				else
				{
					if (oFoundPAI.InfoLinkIcon != null && oFoundPAI.InfoLinkURL != null)
					{
						int nControlStart = (int) (oRC.Width * nSplitter);
						nControlStart -= AdjustCenterline( oFoundPAI );
						int infoLinkRight = oRC.X + nControlStart;
						int infoLinkLeft  = (int)(infoLinkRight - oRC.Height);

						if (oPoint.X >= infoLinkLeft && oPoint.X <= infoLinkRight && PropAttributeInfoLinkClicked != null)
							PropAttributeInfoLinkClicked(oFoundPAI.InfoLinkURL);
					}
				}
			}
		}

		/// <summary>
		/// Stores the picked text and raises PropertyChanged. The selected DropDownImageItem is
		/// kept in the row's Tag, which PaintCategory reads to draw the image. The row is then hit
		/// again to rebuild the editor.
		/// </summary>
		private void OnDropDownImageSelectedIndexChange( object o, EventArgs e)
		{
            if (m_fInternalUpdate == true)
				return;

			this.m_cmbImageEdit.Visible = false;

			PropCategoryItem oFoundPCI = null;
			PropAttributeItem oFoundPAI = null;
			Rectangle oRC = new Rectangle();

			Control oControl = (Control) o;
			PropAttributeItem oPAI = (PropAttributeItem) oControl.Tag;
			oPAI.Attribute = oControl.Text;
			PropChangeEventArgs oPCEA = new PropChangeEventArgs((PropAttributeItem) m_cmbImageEdit.Tag, oPAI.Attribute);						
			OnPropChanged(oPCEA);

			if (FindByID( oPAI.ID, out oRC, out oFoundPAI, out oFoundPCI ) == false)
				return;

			oPAI = oFoundPAI;
			oPAI.Tag = (DropDownImageItem) this.m_cmbImageEdit.SelectedItem;
			DoHitAttribute( oPAI, oRC );		
			OnPropSelected(oPAI);
			RealignEditControl();
			this.Invalidate();
		}

		/// <summary>
		/// m_cbEdit selection change for DropDown and DropList rows. The answer passed on is the
		/// selected item object when the list has items, and the plain text otherwise. The box is
		/// hidden, and the row is re-hit at its current position.
		/// </summary>
		private void OnSelectedIndexChangedMe(object o, EventArgs e)
		{
			if (m_fInternalUpdate == true)
				return;

			this.m_cbEdit.Visible = false;

			PropCategoryItem oFoundPCI = null;
			PropAttributeItem oFoundPAI = null;
			Rectangle oRC = new Rectangle();

			Control oControl = (Control) o;
			PropAttributeItem oPAI = (PropAttributeItem) oControl.Tag;
			oPAI.Attribute = oControl.Text;
			PropChangeEventArgs oPCEA = new PropChangeEventArgs();					
			oPCEA.Attribute = (PropAttributeItem) m_cbEdit.Tag;					

			if(this.m_cbEdit.Items.Count > 0)
			{
				oPCEA.SetAnswer(this.m_cbEdit.SelectedItem);
			}
			else
			{
				oPCEA.SetAnswer(oPAI.Attribute);
			}
			OnPropChanged(oPCEA);

			if (FindByID( oPAI.ID, out oRC, out oFoundPAI, out oFoundPCI ) == false)
				return;

			oPAI = oFoundPAI;

			DoHitAttribute( oPAI, oRC );		
			OnPropSelected(oPAI);
			RealignEditControl();
			this.Invalidate();
		}

		/// <summary>
		/// Runs on validation even during internal updates. It writes the text back only while a
		/// row has edit focus and the text differs from the stored value.
		/// </summary>
		private void OnDropDownImageValidated(object o, EventArgs e)
		{
			Control oControl = (Control) o;

			// if there's no focus pending, don't bother throwing the event.
			if (m_gIDFocus != Guid.Empty && m_cmbImageEdit.Tag != null) 
			{
				PropAttributeItem oPAI = (PropAttributeItem) m_cmbImageEdit.Tag;

				if (oPAI.Attribute != oControl.Text) 
				{										
					oPAI.Attribute = oControl.Text;					
					PropChangeEventArgs oPCEA = new PropChangeEventArgs(oPAI, oPAI.Attribute);						
                    OnPropChanged(oPCEA);
				}
			}
		}
		/// <summary>
		/// Shared by m_cbEdit's Validated and LostFocus events. The text is written back only while
		/// a row has edit focus, the Tag holds a row, and the stored value is neither the
		/// AnswersDiffer text nor already equal to the box text.
		/// </summary>
		private void OnValidatedMe(object o, EventArgs e)
		{
			if( m_fInternalUpdate == false)
			{
				Control oControl = (Control) o;

				// if there's no focus pending, don't bother throwing the event.
				if( m_gIDFocus != Guid.Empty && oControl.Tag != null) 
				{
					PropAttributeItem oPAI = (PropAttributeItem) oControl.Tag;
					string strSelectedText = oPAI.Attribute == null ? string.Empty : oPAI.Attribute;

					if (strSelectedText != PropControlResources.Strings.AnswersDiffer && strSelectedText != oControl.Text) 
					{										
						oPAI.Attribute = oControl.Text;
						
						PropChangeEventArgs oPCEA = new PropChangeEventArgs(oPAI, oPAI.Attribute);
						OnPropChanged(oPCEA);
					}
				}
			}
		}

		/// <summary>
		/// Raises ButtonClick with the button as sender and the row stored in its Tag. The grid
		/// itself changes nothing.
		/// </summary>
		private void OnButtonPressed(object o, EventArgs e)
		{
			if (m_fInternalUpdate == true)
				return;
		
			Control oControl = (Control) o;
			
			// if there's no focus pending, don't bother throwing the event.
			if (m_gIDFocus != Guid.Empty) 
			{
				PropAttributeItem oPAI = (PropAttributeItem) m_btnEdit.Tag;

				PropChangeEventArgs oPCEA = new PropChangeEventArgs(oPAI, oPAI.Attribute);
				if (ButtonClick != null)
					ButtonClick(o, oPCEA);
			}
		}

		/// <summary>
		/// Left empty because OnPaintMe covers every pixel from an off-screen bitmap. Skipping the
		/// background erase stops the grid from flashing between erase and draw.
		/// </summary>
		protected override void OnPaintBackground(PaintEventArgs pe)
		{
		}
		/// <summary>
		/// Draws into a bitmap of the control's size and then copies it in one step. A zero or
		/// negative size returns early, because a bitmap cannot be created with that size.
		/// </summary>
		private void OnPaintMe(object sender, System.Windows.Forms.PaintEventArgs pe)
		{
			if( this.Width <= 0 || this.Height <= 0)
				return;

			using( Bitmap offScreenBmp = new Bitmap(this.Width, this.Height) )
			{
				System.Drawing.Graphics g = System.Drawing.Graphics.FromImage(offScreenBmp);

				this.PaintOnMe(g);
				pe.Graphics.DrawImage(offScreenBmp, 0, 0);
				g.Dispose();
			}			
		}

		private void PaintOnMe(Graphics g)
		{
			//Paint bar behind dropdownboxes "Gray"
			g.FillRectangle(Brushes.LightGray,0,0,this.Width,this.Height);

            // The font size follows the scaled row height. At 96 DPI, ((22 - 5) / 4) * 3 * 72 / 96
            // is 4 * 216 / 96 = 9 points in integer steps. At 144 DPI, ((33 - 5) / 4) * 3 * 72 /
            // 144 gives 10.5, which the cast truncates to 10.
            float fontSize = ((Convert.ToInt32(nControlHeight * g.DpiY / 96f) - 5) / 4) * 3 * 72 / g.DpiY;
            Font TextFont = new Font("Arial", (int)fontSize);
            // m_cbEdit gets the same font as the painted text, so its text matches the rows.
            m_cbEdit.Font = TextFont;

			// The first row is drawn at minus the scroll value, so scrolling shifts the whole
			// virtual layout up.
			int nScrollBarY = vScrollBar1.Value;

			// 1st available top row on the screen
			
			Rectangle oRectClip = new Rectangle  ( 0, 
								                    0 - nScrollBarY, 
								                    this.Width, 
								                    Convert.ToInt32(nControlHeight * g.DpiY / 96f));

			for (int ii = 0; ii < this.m_alCategories.Count; ii++)
			{
				PropCategoryItem oPCI = (PropCategoryItem) m_alCategories[ii];
				
				// Each visible top-level category returns the y just below its last row, which
				// becomes the start of the next category.
				if(oPCI.Visible == true)
					oRectClip.Y = this.PaintCategory( oPCI, oRectClip, true, g, TextFont, ii );
			}
		}

        /// <summary>
        /// Set by OnSizeMe when the resize happened while hidden, and cleared by OnVisibleChangedMe
        /// once the control is shown again.
        /// </summary>
        private bool m_ResizedWhileHidden;
        private CheckBox m_cbxTextBoxWithCheckBox;
        private TextBox m_txtTextBoxWithCheckBox;
        /// <summary>
        /// Height at the last OnSizeMe, used to detect height changes and to check whether the
        /// selection was showing before the resize.
        /// </summary>
        private int m_iPreviousHeight;
        private DateTimePicker m_dtDateTimePickerFrom;
        private Label m_dtDateTimePickerLbl;
        private DateTimePicker m_dtDateTimePickerTo;
        private VScrollBar vScrollBar1;
        private ComboBox m_cbEdit;
        private Button m_btnEdit;
        private DropDownImage m_cmbImageEdit;
        private CheckBoxComboBox m_ctlCheckBoxComboBox;
        private bool m_fInternalUpdate; // Used to when code is updating selection paramters, and doesn't want to have events thrown while this is occuring.
        private bool m_bGoToNextControlOnEnter;

        /// <summary>
        /// Paints one category starting at oRC and returns the y where the next item begins. When
        /// categories are shown, the bar with its plus/minus box, label, optional info icon and
        /// underline takes one row. When expanded, each attribute row is drawn with its highlight,
        /// label, icon, value and alternate-attribute lines, and sub-categories recurse into an
        /// indented rectangle. The row heights added here must match CalculateHeight, FindByID and
        /// FindByPoint, or hit testing drifts away from what is painted.
        /// </summary>
        private int PaintCategory(PropCategoryItem oPCI, System.Drawing.Rectangle oRC, bool DarkCategory, Graphics g, Font TextFont, int index)
		{
			Color oRectColor;
			Pen	  oPen;
			Brush oBrush;
			if( DarkCategory )
			{
				oRectColor= Color.Gray;
				oPen      = System.Drawing.Pens.White;
				oBrush    = System.Drawing.Brushes.White;
			}	
			else
			{
				oRectColor= Color.LightGray;
				oPen      = System.Drawing.Pens.Black;
				oBrush    = System.Drawing.Brushes.Black;
			}

            int ypost = 0;
            int nInterval = nPlusMinusBox;

            //Paint the gray background for Labels Region
            if (m_bShowCategories) {
                // Everything from here to the row advance below belongs to the bar and is skipped
                // when categories are hidden.
                g.FillRectangle(new SolidBrush(oRectColor), oRC);

            Rectangle oRCPM    = new Rectangle( 
                                                oRC.X + m_nSpacer, 
                                                oRC.Y + (nInterval / 2),
                                                nInterval,
                                                nInterval ); 

			g.DrawRectangle( oPen, oRCPM );
			g.DrawLine ( oPen,  oRCPM.X + 2, 
								oRCPM.Y + oRCPM.Height/2,
								oRCPM.X + oRCPM.Width - 2,
								oRCPM.Y + oRCPM.Height /2);
			
			// The vertical stroke is added only while collapsed, which turns the minus into a
			// plus.
			if(!oPCI.Expanded)
				g.DrawLine (oPen,   oRCPM.X + oRCPM.Width/2 , 
									oRCPM.Y + 2,
									oRCPM.X + oRCPM.Width/2 ,
									oRCPM.Y + oRCPM.Height-2);

			g.DrawString (oPCI.Label,
							 TextFont,
							 oBrush,
							 (oRCPM.X + oRCPM.Width + m_nSpacer), 
							 (oRC.Y  + 1));

            int nScrollBarWidth = this.vScrollBar1.Visible ? this.vScrollBar1.Width : 0;

            //Paint Info Icon if any
            if (!string.IsNullOrEmpty(oPCI.InfoLinkIcon) && File.Exists(oPCI.InfoLinkIcon))
            {
                using (Image oInfoIcon = Image.FromFile(oPCI.InfoLinkIcon))
                    g.DrawImage(oInfoIcon, 
                        oRC.X + oRC.Width - oRC.Height - nScrollBarWidth, 
                        oRC.Y + 1, 
                        oRC.Height, 
                        oRC.Height);
            }

   
            // ypost becomes the bar's bottom line and, after the advance, the top of the first
            // row, where the group bar begins.
            ypost = oRC.Y + oRC.Height - 1;

			// gray strip
			g.DrawLine(System.Drawing.Pens.Black, oRC.X + Convert.ToInt32(nControlHeight * g.DpiY / 96f),ypost,oRC.X + oRC.Width,ypost );

			oRC.Y +=  Convert.ToInt32(this.nControlHeight * g.DpiY / 96f);
			ypost = oRC.Y;
            }

			if( oPCI.Expanded )
			{
				for (int ii= 0; ii < oPCI.AttributePropItems.Count; ii++)
				{
					PropAttributeItem oPAI = (PropAttributeItem) oPCI.AttributePropItems[ii];
	
					if (oPAI.Type == PropAttributeType.SubCategory)
					{
						// A SubCategory row carries its nested category in Values[0].
						PropCategoryItem oIndPCI = (PropCategoryItem) oPAI.Values[0];
						if( oIndPCI.Visible )
						{
							Rectangle oIndRC = Indent( oRC );
							int y = this.PaintCategory( oIndPCI, oIndRC, DarkCategory, g, TextFont, ii);
							// Fills the indent gap to the left of the nested block, from this
							// block's top to the y the recursion returned, in the parent's bar
							// colour.
							g.FillRectangle( new SolidBrush(oRectColor), oRC.X, oRC.Y, oIndRC.X-oRC.X, y-oRC.Y );
							oRC.Y = y;
						}
					}
					else
					{
						// reverse the starting position
						int nControlStart = (int) (oRC.Width * nSplitter);		
						// The same shift AdjustCenterline applies, taken from this category's
						// Depth(), so the divider lines up with where DoHitAttribute places the
						// editor.
						nControlStart -= oPCI.Depth () * iSubCatIndentDepth/2;

						SolidBrush oBackColor = new SolidBrush( oPAI.BackGroundColor );
						g.FillRectangle( oBackColor, oRC );


						// gray the space in front of the square - 
						g.FillRectangle( new SolidBrush(oRectColor), oRC.X, oRC.Y, m_StartGreyWidth , oRC.Height + oPAI.GetAlternateAttributesTotalHeight() );

						// Highlight the area beyond the square
						if( m_gIDFocus == oPAI.ID )
						{
							// The highlight for the focused row: CustomA leaves room for its
							// button, CustomB spans the full width, and every other type covers
							// only the label column.
							switch(oPAI.Type)
							{
								case PropAttributeType.CustomA:
									g.FillRectangle( System.Drawing.Brushes.Blue, oRC.X + m_StartGreyWidth , oRC.Y + 1, oRC.Width - m_nbtnWidth , oRC.Height - 2);
									break;
								case PropAttributeType.CustomB:
									g.FillRectangle( System.Drawing.Brushes.Blue, oRC.X + m_StartGreyWidth, oRC.Y + 1, oRC.Width    , oRC.Height - 2);
									break;
								default:
									g.FillRectangle( System.Drawing.Brushes.Blue, oRC.X + m_StartGreyWidth, oRC.Y + 1, nControlStart - m_StartGreyWidth, oRC.Height - 2);
									break;
							}
						}
						else
						{
							// within this category, if the actual menu item is selected, Highlight that for a frame..
							if( m_gSelectedID == oPAI.ID && this.m_HideSelection == false)
							{
								g.FillRectangle( System.Drawing.Brushes.Blue, oRC.X + m_StartGreyWidth, oRC.Y + 1, nControlStart - m_StartGreyWidth, oRC.Height - 2);
							}
						}
						// ***********************************************************
	
						Brush oTextBrush;
					
		
						// Highlighted rows use white text, both the focused row and the selected
						// row when selection is not hidden.
						if( m_gIDFocus == oPAI.ID || ( m_gSelectedID == oPAI.ID && this.m_HideSelection == false ) )
						{
							oTextBrush = new SolidBrush(Color.White);
						}
						else
						{
							oTextBrush = new SolidBrush(Color.Black);
						}
					
						RectangleF oRCF = new RectangleF( oRC.X + m_StartGreyWidth, 
							oRC.Y + 3,
							nControlStart - m_StartGreyWidth,
							Convert.ToInt32(nControlHeight*g.DpiY / 96f) );

						StringFormat oStrFormat = new StringFormat();
						// Labels stay on one line and are cut at a word with an ellipsis when
						// wider than the label column.
						oStrFormat.Trimming = System.Drawing.StringTrimming.EllipsisWord;
                        oStrFormat.FormatFlags = StringFormatFlags.NoWrap;
					
						g.DrawString(	oPAI.Label,
										TextFont,
										oTextBrush,
										oRCF,
										oStrFormat); 
					
						//Paint Info Icon if any
						if (!string.IsNullOrEmpty(oPAI.InfoLinkIcon) && File.Exists(oPAI.InfoLinkIcon) )
						{
							using (Image oInfoIcon = Image.FromFile(oPAI.InfoLinkIcon))
								g.DrawImage(oInfoIcon, nControlStart - oRC.Height, oRC.Y + 1, oRC.Height, oRC.Height);
						}

						// Paint each of the alternate attributes
						for (int ii2 = 0; ii2 < oPAI.AlternateAttributes.Length; ii2++)
						{
							PropAttributeItem oAA = oPAI.AlternateAttributes[ii2];

							// Paint the label first
							RectangleF oARCF = new RectangleF( oRCF.X + oPAI.AlternateAttributeItemHeight,
												oRCF.Y  + Convert.ToInt32(nControlHeight*g.DpiY / 96f) + oPAI.AlternateAttributeItemHeight * ii2,
												oRCF.Width,
												10);
							g.DrawString(oAA.Label,
										new Font(TextFont.FontFamily, 7),
										oTextBrush,
										oARCF,
										oStrFormat); 

						
						}

						Brush oValueBrush;
						// Values of Unknown-type and locked rows are painted grey.
						if( oPAI.Type == PropAttributeType.Unknown || oPAI.Locked == true)
							oValueBrush = new SolidBrush(Color.Gray);
						else
							oValueBrush = new SolidBrush(Color.Black);

						// An image row draws its image from the row's ImageListIcon using the
						// index of the DropDownImageItem kept in Tag, with the text placed after
						// the image width. A missing item or any exception falls back to text
						// only.
						if( oPAI.Type == PropAttributeType.DropDownImage)
						{
							try
							{
							    DropDownImageItem objImageItem = (DropDownImageItem) oPAI.Tag;
                                if (objImageItem != null)
                                {
							        Size oImageSize = this.m_cmbImageEdit.ImageListIcon.ImageSize;
							        oPAI.ImageListIcon.Draw(g, oRC.X+nControlStart, oRC.Y, objImageItem.ImageIndex);
							        g.DrawString (oPAI.GetAttributeValue(),
								    TextFont,
									oValueBrush,
									(oRC.X + nControlStart+oImageSize.Width), 
									(oRC.Y));
                                }
                                else
                                {
                                    g.DrawString (oPAI.GetAttributeValue(),
                                     TextFont,
                                     oValueBrush,
                                     (oRC.X + nControlStart), 
                                     (oRC.Y));
                                }
							}
							catch
							{
								g.DrawString (oPAI.GetAttributeValue(),
								 TextFont,
								 oValueBrush,
								 (oRC.X + nControlStart), 
								 (oRC.Y));
							}
						}
						else if(	m_gIDFocus != oPAI.ID || 
							(	m_gIDFocus == oPAI.ID && 
							(	oPAI.Type == PropAttributeType.Unknown || 
							m_gIDFocus == oPAI.ID && oPAI.Type == PropAttributeType.PictureList || 
							m_gIDFocus == oPAI.ID && oPAI.Type == PropAttributeType.DropDownCheckBox || 
								( m_gIDFocus == oPAI.ID && !this.m_cbEdit.Visible && !this.m_btnEdit.Visible  && oPAI.Type != PropAttributeType.DateTimeRange ))))
						{
							//Check if the box is visible.
							if(nControlStart > m_StartGreyWidth)
							{
								g.DrawString (oPAI.GetAttributeValue(),
									TextFont,
									oValueBrush,
									(oRC.X + nControlStart), 
									(oRC.Y+3));
							}
						}

						// Paint the value second
						for (int ii2 = 0; ii2 < oPAI.AlternateAttributes.Length; ii2++)
						{
							PropAttributeItem oAA = oPAI.AlternateAttributes[ii2];
							
							// Paint the value							
							g.DrawString(oAA.GetAttributeValue(),
								new Font(TextFont.FontFamily, 7),
                               							oValueBrush,
								(oRC.X + nControlStart), 
								(oRC.Y + Convert.ToInt32(nControlHeight*g.DpiY / 96f) + oPAI.AlternateAttributeItemHeight * ii2));
							
							// Paint dividing lines...
							g.DrawLine ( System.Drawing.Pens.Black, 
												oRC.X + m_StartGreyWidth, 
												oRC.Y + Convert.ToInt32(nControlHeight*g.DpiY / 96f) + oPAI.AlternateAttributeItemHeight * (ii2 + 1) - 1, 
												oRC.X + oRC.Width,
												oRC.Y + Convert.ToInt32(nControlHeight*g.DpiY / 96f) + oPAI.AlternateAttributeItemHeight * (ii2 + 1) - 1);
						
						}

						oValueBrush.Dispose();

						//Paint divider only if the box is visible.
						if(oPAI.Type != PropAttributeType.CustomA && oPAI.Type != PropAttributeType.CustomB && nControlStart > m_StartGreyWidth )
							g.DrawLine ( System.Drawing.Pens.Black, oRC.X + nControlStart, oRC.Y, oRC.X + nControlStart, oRC.Y + oRC.Height + oPAI.GetAlternateAttributesTotalHeight() );

						// paint a baseline under the item.
						g.DrawLine( System.Drawing.Pens.Black, oRC.X + m_StartGreyWidth, oRC.Y + oRC.Height-1, oRC.X + oRC.Width, oRC.Y + oRC.Height -1 );

						// Advances by one scaled row plus the alternate-attribute lines. FindByID,
						// FindByPoint and CalculateHeight advance the same way.
						oRC.Y += Convert.ToInt32(this.nControlHeight*g.DpiY / 96f);
						// add the offset in for the height of the alternate items
						oRC.Y += oPAI.GetAlternateAttributesTotalHeight();
					}						
				}
				
				//Paint CategoryLine.
				if( oPCI.DrawGroupBar )
				{
					int nWidth = 2;
					using(Pen oBarPen = new Pen(oBrush, nWidth))
					{
						float nRow = ypost;
						float nPlusMinusBox_Level = oRC.X + m_nSpacer + nPlusMinusBox / 2f;

						g.DrawLine( oBarPen, nPlusMinusBox_Level - nWidth, nRow, nPlusMinusBox_Level + nWidth, nRow);
						g.DrawLine( oBarPen, nPlusMinusBox_Level, nRow, nPlusMinusBox_Level, oRC.Y - 2 );
						g.DrawLine( oBarPen, nPlusMinusBox_Level - nWidth, oRC.Y - 2  , nPlusMinusBox_Level + nWidth, oRC.Y - 2 );
					}
				}
			}

			

			// The y just below the last painted item. PaintOnMe and the sub-category recursion
			// continue from it.
			return oRC.Y;
		}

		/// <summary>
		/// Raised only when the arguments carry a row, so ReselectSelectedControl raises nothing
		/// when the selection cannot be found.
		/// </summary>
		private void OnPropSelected(PropChangeEventArgs e)
		{
			if (PropertySelected != null)
			{
				if (e.Attribute != null) 
					PropertySelected(this, e);
			}
		}
		/// <summary>
		/// Does nothing when PAI is null or nobody is subscribed.
		/// </summary>
		private void OnPropSelected(PropAttributeItem PAI)
		{
			if(PropertySelected != null && PAI != null)
			{
                PropChangeEventArgs e = new PropChangeEventArgs(PAI, PAI.Attribute);
                PropertySelected(this, e);
			}
		}
	
		private void OnPropChanged(PropChangeEventArgs e)
		{
			if (PropertyChanged != null)
			{
				PropertyChanged(this, e);
			}
		}

		/// <summary>
		/// Clamps nVal into the range from nMin to nMax. For example, Bound(15, 0, 10) gives 10 and
		/// Bound(-3, 0, 10) gives 0.
		/// </summary>
		private int Bound( int nVal, int nMin, int nMax )
		{
			int nRetVal = (nVal < nMin) ? nMin : nVal;
			nRetVal = (nRetVal > nMax) ? nMax : nRetVal;
			return nRetVal;
		}

		/// <summary>
		/// Clamps a requested scroll value to the range from 0 to the start of the last full page.
		/// For example, with Maximum 500 and LargeChange 200, a request for 350 gives 300, and -10
		/// gives 0. When the content fits in one page, every request gives 0.
		/// </summary>
		private int BoundScrollValue( int newValue )
		{
			// Catch the basic scenarios
			if( newValue <= 0)
				return 0;

			int nMaxValue = this.vScrollBar1.Maximum - this.vScrollBar1.LargeChange;
			if(nMaxValue <= 0)
				return 0;

			if( nMaxValue < newValue)
				return nMaxValue;
			
			return newValue;
		}


		#endregion PRIVATE METHODS

		#region PUBLIC METHODS

		// HasNextControl 
		public bool HasNextControl()
		{
			// Checks for an unlocked row after the current one without wrapping. When no row is
			// focused or selected, GetNextControl still wraps, so the answer is whether any
			// unlocked visible row exists.
			return (bool)( GetNextControl( true, true) != null );
		}

		// GotoPrevControl 
		public void GotoPrevControl()
		{
			// Looks backwards and wraps to the last unlocked row when the start is reached.
			PropAttributeItem oPrevPAI = GetNextControl( false, false );
            if (oPrevPAI != null)
                GotoControl(oPrevPAI.ID);
		}


		// GotoNextControl 
		public void GotoNextControl()
		{
			// Looks forwards and wraps to the first unlocked row when the end is reached.
			PropAttributeItem oNextPAI = this.GetNextControl( true, false );
            if (oNextPAI != null)
                this.GotoControl(oNextPAI.ID);
		}

        // Similar to GotoNextAutoAdvanceControl() except that if there is no valid property then it will default to the first 
        // control.
        public void SelectFirstAutoAdvanceControl(bool DoNotThrowEvent)
        {
            // Starts from the top rather than from the current row. If no candidate is found, the
            // very first row is still selected, locked or not, and NoNextAutoAdvanceControl is
            // raised unless suppressed. Focus is not forced, because GotoControl is called with
            // SetFocus false.
            PropAttributeItem oPAI = null;
            if (AutoAdvanceToAnyProperty)
            {
                oPAI = GetFirstControl(true, false);
            }
            else
            {
                oPAI = GetFirstUnansweredControl();
            }

            if (oPAI != null)
            {
                GotoControl(oPAI.ID, false);
                if (FoundNextAutoAdvanceControl != null)
                    FoundNextAutoAdvanceControl();
            }
            else
            {
                oPAI = GetFirstControl(false, false);
                if (oPAI !=null)
                {
                    GotoControl(oPAI.ID, false);
                }

                if( NoNextAutoAdvanceControl != null &&  DoNotThrowEvent == false )
                    NoNextAutoAdvanceControl();
            }
        }


		// GotoNextAutoAdvanceControl 
		public void GotoNextAutoAdvanceControl(bool DoNotThrowEvent,bool DoNotLoopSearch)
		{
            // AutoAdvanceToAnyProperty decides between the next unlocked row and the next
            // unanswered row. The events are raised only while EnableAutoAdvance is set.
            PropAttributeItem oPAI = null;
            // ser Property is set to true, go to the Next Control if AutoAdvance is enabled
            if (AutoAdvanceToAnyProperty)
            {
                oPAI = GetNextControl( true, DoNotLoopSearch );
			}
            else
			{
                oPAI = GetUnansweredNextControl( true, DoNotLoopSearch );		
			}

		    if (oPAI != null)
		    {
                GotoControl(oPAI.ID);
                if (FoundNextAutoAdvanceControl != null && EnableAutoAdvance == true)
                    FoundNextAutoAdvanceControl();
            }
            else if (NoNextAutoAdvanceControl != null && (DoNotThrowEvent == false && EnableAutoAdvance == true))
            {
                NoNextAutoAdvanceControl();
            }
		}

        public void GotoNextUnansweredControl(bool DoNotThrowEvent, bool DoNotLoopSearch)
        {
            // Moves to the next unlocked row whose Attribute is null or whitespace. It wraps to
            // the first such row unless DoNotLoopSearch is set.
            PropAttributeItem oPAI = GetUnansweredNextControl(true, DoNotLoopSearch);
            if (oPAI != null)
            {
                GotoControl(oPAI.ID);
                if (FoundUnAnsweredControl != null)
                    FoundUnAnsweredControl();
            }
            else if (NoUnAnsweredProperty != null && (DoNotThrowEvent == false))
            {
                NoUnAnsweredProperty();
            }
        }


        public bool GoToFirstUnansweredControl(bool DoNotThrowEvent)
        {
            // Searches from the top and returns whether a row was found and focused.
            PropAttributeItem oPAI = GetFirstUnansweredControl();
            if (oPAI != null)
            {
                GotoControl(oPAI.ID);
                if (FoundUnAnsweredControl != null)
                    FoundUnAnsweredControl();
            }
            else if (NoUnAnsweredProperty != null && (DoNotThrowEvent == false))
            {
                NoUnAnsweredProperty();
            }
            return (oPAI!=null);
        }
        // Similar to GotoNextUnansweredControl() except that if there is no empty property then it will default to the first 
        // control.
        public void SelectFirstUnansweredControl(bool DoNotThrowEvent)
        {
            // Like GoToFirstUnansweredControl, but falls back to the very first row and does not
            // force focus. NoUnAnsweredProperty is still raised in the fallback case unless
            // suppressed.
            PropAttributeItem oPAI = GetFirstUnansweredControl();
            if (oPAI != null)
            {
                GotoControl(oPAI.ID, false);
                if (FoundUnAnsweredControl != null)
                    FoundUnAnsweredControl();
            }
            else
            {
                oPAI = GetFirstControl(false,false);
                if (oPAI != null)
                {
                    GotoControl(oPAI.ID, false);
                }
                if (NoUnAnsweredProperty != null && (DoNotThrowEvent == false))
                {
                    NoUnAnsweredProperty();
                }
            }
        }      

        /// <summary>
        /// Starts from the focused row, or the selected row when none has focus. It steps by
        /// probing a point one row below, or above, at x = Width - 1, hit-testing each step until
        /// it lands on an unlocked, empty row or misses. FindByPoint works in virtual coordinates,
        /// so rows scrolled out of view are found, but rows inside collapsed categories are not.
        /// Category bars give no row and are simply passed over.
        /// </summary>
        private PropAttributeItem GetUnansweredNextControl( bool Forward, bool DoNotLoopSearch )
        {
            PropAttributeItem oNextPAI = null;
            PropAttributeItem oFoundPAI = null;
			PropCategoryItem oFoundPCI = null;
			Rectangle		 oRect		 = new Rectangle();

            Guid FocusID = Guid.Empty;
            if (m_gIDFocus != Guid.Empty)
            {
                FocusID = m_gIDFocus;
            }
            else
            {
                FocusID = m_gSelectedID;
            }

            // The Graphics object is created only to read DpiY for the row pitch. It is disposed
            // in the finally block.
            Graphics g = CreateGraphics();
            try
            {

                if (FindByID(FocusID, out oRect, out oFoundPAI, out oFoundPCI) == true)
                {
                    bool Finished = false;
                    while (oNextPAI == null && Finished == false)
                    {
                        Point oPoint = new Point();
                        if (Forward)
                        {
                            // The forward probe lands one pixel into the row after the current row
                            // and its alternate-attribute lines. For example, at 96 DPI, a row at
                            // y 44 with no alternates is probed at 44 + 1 + 22 = 67.
                            oPoint = new Point(this.Width - 1, oRect.Y + 1 + Convert.ToInt32(nControlHeight * g.DpiY / 96f) + (oFoundPAI != null ? oFoundPAI.GetAlternateAttributesTotalHeight() : 0));
                        }
                        else
                        {
                            oPoint = new Point(this.Width - 1, oRect.Y + 1 - Convert.ToInt32(nControlHeight * g.DpiY / 96f));
                        }
                        if (FindByPoint(oPoint, out oRect, out oFoundPAI, out oFoundPCI) == false)
                        {
                            Finished = true;
                        }
                        else
                        {
                            if (oFoundPAI != null && oFoundPAI.Locked == false && (oFoundPAI.Attribute == null || oFoundPAI.Attribute.Trim().Length == 0))
                            {
                                oNextPAI = oFoundPAI;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (g != null)
                {
                    g.Dispose();
                }
            }

            // If we couldn't find a next one RESET, and start searching from the top
            if (oNextPAI == null && DoNotLoopSearch == false)
            {
                if (Forward)
                    oNextPAI = GetFirstUnansweredControl();
                else
                    oNextPAI = GetLastUnansweredControl();

            }

            return oNextPAI;

        }

        /// <summary>
        /// Same stepping walk as GetUnansweredNextControl, but any unlocked row qualifies. The step
        /// from a category bar is one row. When no row is focused or selected, a forward search is
        /// forced to wrap, so it returns the first unlocked visible row. A backward search returns
        /// a row only if DoNotLoop is false.
        /// </summary>
        private PropAttributeItem GetNextControl( bool Forward, bool DoNotLoop )
        {
            PropAttributeItem oNextPAI = null;
            PropAttributeItem oFoundPAI = null;
			PropCategoryItem oFoundPCI = null;
			Rectangle		 oRect		 = new Rectangle();

            Guid FocusID = Guid.Empty;
            if (m_gIDFocus != Guid.Empty)
            {
                FocusID = m_gIDFocus;
            }
            else
            {
                FocusID = m_gSelectedID;
            }

            if (FocusID == Guid.Empty)
            {
                if (Forward)
                    DoNotLoop = false;
            }
            else
            {
                Graphics g = CreateGraphics();
                try
                {
                    if (FindByID( FocusID, out oRect, out oFoundPAI, out oFoundPCI) == true)
                    {
                        bool Finished = false;
                        while (oNextPAI == null && Finished == false)
                        {
                            Point oPoint;
                            if (oFoundPAI != null)
                            {
                                if (Forward)
                                {
                                    oPoint = new Point(this.Width - 1, oRect.Y + 1 + Convert.ToInt32(nControlHeight * g.DpiY / 96f) + oFoundPAI.GetAlternateAttributesTotalHeight());
                                }
                                else
                                {
                                    oPoint = new Point(this.Width - 1, oRect.Y + 1 - Convert.ToInt32(nControlHeight * g.DpiY / 96f));
                                }
                            }
                            else
                            {
                                if (Forward)
                                {
                                    oPoint = new Point(this.Width - 1, oRect.Y + 1 + Convert.ToInt32(nControlHeight * g.DpiY / 96f));
                                }
                                else
                                {
                                    oPoint = new Point(this.Width - 1, oRect.Y + 1 - Convert.ToInt32(nControlHeight * g.DpiY / 96f));
                                }
                            }
                            if (FindByPoint(oPoint, out oRect, out oFoundPAI, out oFoundPCI) == false)
                            {
                                Finished = true;
                            }
                            else
                            {
                                if (oFoundPAI != null && oFoundPAI.Locked == false)
                                {
                                    oNextPAI = oFoundPAI;
                                }

                            }
                        }
                    }
                }
                finally
                {
                    if (g != null)
                    {
                        g.Dispose();
                    }
                }
            }

			// If we couldn't find a next one RESET, and start searching from the top
			if(oNextPAI == null && DoNotLoop == false)
			{
                if (Forward)
                    oNextPAI = GetFirstControl(true, false);
                else
                    oNextPAI = GetLastControl(true, false);
			}

            return oNextPAI;

        }

		// GotoControl Called from localization
		private void GotoControl(Guid gIDFind)
		{
            this.GotoControl(gIDFind, true);
        }

        /// <summary>
        /// Scrolls the row into view, then hits it if focus is forced, a row was already being
        /// edited, or the grid holds focus. If the grid still does not contain focus after the hit,
        /// edit focus is dropped and the editors are hidden, leaving the row only selected.
        /// Otherwise only the selection moves and the grid repaints. PropertySelected is raised
        /// whenever the row is found, and category IDs are ignored.
        /// </summary>
        private void GotoControl(Guid gIDFind, bool SetFocus)
        {
			PropCategoryItem oFoundPCI = null;
			PropAttributeItem oFoundPAI = null;
			Rectangle		 oRect		 = new Rectangle();

			if( FindByID( gIDFind, out oRect, out oFoundPAI, out oFoundPCI) == true
				&& oFoundPAI != null )
			{
				ScrollToRectangle( ref oRect );

				if ( SetFocus == true || m_gIDFocus != Guid.Empty || this.ContainsFocus)
				{
					DoHitAttribute( oFoundPAI, oRect );
                    if (this.ContainsFocus == false)
					{
                        m_gIDFocus = Guid.Empty;
						HideEditControls();
					}
				}
				else
				{
					HiddenSelectedID = oFoundPAI.ID;
					this.Invalidate();
				}
				
				OnPropSelected(oFoundPAI);
			}

		}

        /// <summary>
        /// Commits the editor state of the row with edit focus. All editors are hidden first. Then,
        /// for unlocked TextBoxWithCheckBox, EditText, DateTimeRange, DropDown and DropDownCheckBox
        /// rows, the value is copied into Attribute, and in most cases PropertyChanged is raised
        /// only if the value actually changed. Other types store their values from their own editor
        /// events. m_gIDFocus is left unchanged, and callers such as OnLostFocusMe clear it.
        /// </summary>
        public void CurrentControlUpdate()
        {
			HideEditControls();

			PropCategoryItem oFoundPCI = null;
			PropAttributeItem oFoundPAI = null;
			Rectangle		 oRect		 = new Rectangle();

			if( this.m_gIDFocus != Guid.Empty &&
				FindByID( this.m_gIDFocus, out oRect, out oFoundPAI, out oFoundPCI))
			{
                if (oFoundPAI.Locked == false && oFoundPAI.Type == PropAttributeType.TextBoxWithCheckBox)
                {
                    if (m_cbxTextBoxWithCheckBox.Checked)
                    {
                        // The stored form is "Checked - " plus the text. The event answer is built
                        // from Checked.ToString(), so it carries "True - " plus the text instead.
                        if (oFoundPAI.Attribute != "Checked - " + m_txtTextBoxWithCheckBox.Text)
                        {
                            oFoundPAI.Attribute = "Checked - " + m_txtTextBoxWithCheckBox.Text;

                            PropChangeEventArgs oPCEA = new PropChangeEventArgs();
                            oPCEA.Attribute = oFoundPAI;
                            oPCEA.SetAnswer(m_cbxTextBoxWithCheckBox.Checked.ToString() + " - " + m_txtTextBoxWithCheckBox.Text);
                            OnPropChanged(oPCEA);
                        }
                    }
                    else
                    {
                        // An unticked box clears the text, under m_fInternalUpdate so the clear
                        // does not tick the box again, and stores an empty Attribute.
                        m_fInternalUpdate = true;
                        m_txtTextBoxWithCheckBox.Text = "";
                        m_fInternalUpdate = false;
                        if (oFoundPAI.Attribute != "")
                        {
                            oFoundPAI.Attribute = "";

                            PropChangeEventArgs oPCEA = new PropChangeEventArgs();
                            oPCEA.Attribute = oFoundPAI;
                            oPCEA.SetAnswer(m_cbxTextBoxWithCheckBox.Checked.ToString() + " - " + m_txtTextBoxWithCheckBox.Text);
                            OnPropChanged(oPCEA);
                        }
                    }
                }

                else if ( oFoundPAI.Locked == false && oFoundPAI.Type == PropAttributeType.EditText )
				{
                    if ((oFoundPAI.Attribute == null ? string.Empty : oFoundPAI.Attribute) != m_cbEdit.Text)
                    {
                        oFoundPAI.Attribute = m_cbEdit.Text;

                        PropChangeEventArgs oPCEA = new PropChangeEventArgs(oFoundPAI, oFoundPAI.Attribute);
                        OnPropChanged(oPCEA);
                    }
				}
				else if ( oFoundPAI.Locked == false && oFoundPAI.Type == PropAttributeType.DateTimeRange)
				{
					// Only a range with both ends checked is stored. Otherwise the Attribute is
					// set to "" and PropertyChanged is raised every time, even when it was already
					// empty.
					if ( m_dtDateTimePickerFrom .Checked == true && m_dtDateTimePickerTo.Checked == true)
					{						
						if ( oFoundPAI.Attribute != m_dtDateTimePickerFrom.Text + " - " + m_dtDateTimePickerTo.Text)
						{				
							oFoundPAI.Attribute = m_dtDateTimePickerFrom.Text + " - " + m_dtDateTimePickerTo.Text;

							PropChangeEventArgs oPCEA = new PropChangeEventArgs( oFoundPAI, oFoundPAI.Attribute);
							OnPropChanged(oPCEA);
						}
					}
                    else
                    {
                        oFoundPAI.Attribute = "";
                        PropChangeEventArgs oPCEA = new PropChangeEventArgs(oFoundPAI, oFoundPAI.Attribute);
                        OnPropChanged(oPCEA);
                    }
				}
				else if ( oFoundPAI.Locked == false && oFoundPAI.Type == PropAttributeType.DropDown)
				{
                    if ((oFoundPAI.Attribute == null ? string.Empty : oFoundPAI.Attribute) != m_cbEdit.Text)
                    {
                        oFoundPAI.Attribute = m_cbEdit.Text;

                        PropChangeEventArgs oPCEA = new PropChangeEventArgs();
                        oPCEA.Attribute = oFoundPAI;
                        // The answer is the selected list object when one is selected, and the
                        // typed text otherwise.
                        if (m_cbEdit.Items.Count > 0 && m_cbEdit.SelectedItem != null)
                        {
                            oPCEA.SetAnswer(m_cbEdit.SelectedItem);
                        }
                        else
                        {
                            oPCEA.SetAnswer(m_cbEdit.Text);
                        }
                        OnPropChanged(oPCEA);
                    }
				}
                else if (oFoundPAI.Locked == false && oFoundPAI.Type == PropAttributeType.DropDownCheckBox)
                {
                    if ((oFoundPAI.Attribute == null ? string.Empty : oFoundPAI.Attribute) != m_ctlCheckBoxComboBox.Text)
                    {
                        oFoundPAI.Attribute = m_ctlCheckBoxComboBox.Text;

                        PropChangeEventArgs oPCEA = new PropChangeEventArgs(oFoundPAI, oFoundPAI.Attribute);
                        OnPropChanged(oPCEA);
                    }

                }
			}
		}

		/// <summary>
		/// Leaving the grid commits the edit and drops edit focus, but keeps m_gSelectedID, so the
		/// row stays selected and OnEnterMe can return to it.
		/// </summary>
		private void OnLostFocusMe(object o, EventArgs e)
		{ 
			CurrentControlUpdate();
			m_gIDFocus = Guid.Empty;
			this.Invalidate();
		}

		/// <summary>
		/// On entry with no row in edit focus, returns to the selected row, or to the first row
		/// when none is selected, unless an internal update is running. The scroll value captured
		/// before that move is recorded afterwards, so the ValueChanged reset caused by the move
		/// does not erase it.
		/// </summary>
		private void OnEnterMe(object o, EventArgs e)
		{
			int nScrollValueBeforeFocus = this.vScrollBar1.Value;

			if (m_gIDFocus == Guid.Empty && m_fInternalUpdate == false)
			{
				//goto selected control,if exists, first control otherwise				
				if( this.m_gSelectedID != Guid.Empty)
				{
					this.GotoControl(this.m_gSelectedID);
				}
				else
				{
					this.GotoFirstControl();
				}
			}

			this.m_iStateScrollPreFocus = nScrollValueBeforeFocus;

		}

		/// <summary>
		/// Realigns the editor only when a resize happened while hidden and a row has edit focus.
		/// </summary>
		private void OnVisibleChangedMe(object sender, System.EventArgs e)
		{
			// if we we're resized while the control was hidden, we want to reset the screen and realign objects now that it
			// is shown again.
			if(this.m_ResizedWhileHidden == true && this.Visible)
			{
				m_ResizedWhileHidden = false;
			
				if(this.m_gIDFocus != Guid.Empty)
				{
					RealignEditControl();
				}
			}
		}
		
		/// <summary>
		/// Sets the scroll range so that Value runs from 0 to total height minus panel height. For
		/// example, 800 pixels of content in a 300-high panel gives Maximum 800 and LargeChange
		/// 300, with a last Value of 500. When the content fits, the bar is hidden and reset to 0.
		/// A view pinned to the bottom stays pinned, as long as it was not also at the top.
		/// Otherwise the old Value is clamped to the new range.
		/// </summary>
		private void SetupScrollBar()
		{
			int nTotalDrawHeight = CalculateTotalDrawingHeight();
			int nPanelHeight = this.Height;

            Graphics g = CreateGraphics();
            try
            {
                // Read before LargeChange and Maximum are changed, so it reflects the view as it
                // was.
                bool bWasShowingBottom = IsBottomShowing();

                if (nPanelHeight < 0)
                    nPanelHeight = 0;

                this.vScrollBar1.LargeChange = nPanelHeight;
                this.vScrollBar1.SmallChange = Convert.ToInt32(this.nControlHeight * g.DpiY / 96f);
                this.vScrollBar1.Maximum = (nTotalDrawHeight) > nPanelHeight ? nTotalDrawHeight : nPanelHeight;
                this.vScrollBar1.Minimum = 0;
                this.vScrollBar1.Width = Convert.ToInt32(this.nScrollBarWidth * g.DpiX / 96f);

                if (nPanelHeight >= nTotalDrawHeight)
                {
                    this.vScrollBar1.Value = 0;
                    this.vScrollBar1.Visible = false;
                    return;
                }
                else
                {
                    if (bWasShowingBottom == true && this.vScrollBar1.Value != 0)
                        ScrollToBottom();
                    else
                        this.vScrollBar1.Value = BoundScrollValue(this.vScrollBar1.Value); //do this in case I resized and the value is too 

                    this.vScrollBar1.Visible = true;
                }
            }
            finally
            {
                if (g != null)
                {
                    g.Dispose();
                }
            }
        }

		/// <summary>
		/// True when the selected row is found in an expanded category and lies fully inside 0 to
		/// nHeight. With UsePreviousHeight set, nHeight is the height from before the current
		/// resize.
		/// </summary>
		private bool IsSelectionShowing(bool UsePreviousHeight)
		{
			if( m_gSelectedID != Guid.Empty )
			{
				PropCategoryItem oPCI = null;
				PropAttributeItem oPAI = null;
				System.Drawing.Rectangle oRC = new Rectangle();

				int nHeight = UsePreviousHeight ? this.m_iPreviousHeight : this.Height;

				if( FindByID(this.m_gSelectedID, out oRC, out oPAI, out oPCI) &&
					oRC.Bottom <= nHeight &&
					oRC.Top >= 0)
					return true;
 			}

			return false;
		}

		/// <summary>
		/// For example, with Maximum 800 and LargeChange 300, any Value of 500 or more counts as
		/// showing the bottom.
		/// </summary>
		private bool IsBottomShowing()
		{
			// Full selection is showing at the bottom of the screen, if the Width (our panel width) and the Maximum 
			// layout save for the large amount are the same, then the bottom of the canvas is showing.
			return(this.vScrollBar1.Value + this.vScrollBar1.LargeChange >= this.vScrollBar1.Maximum );
		}


		/// <summary>
		/// Moves to the start of the last full page.
		/// </summary>
		private void ScrollToBottom()
		{
			this.vScrollBar1.Value = this.vScrollBar1.Maximum - this.vScrollBar1.LargeChange;
		}

		private void ScrollToSelection()
		{
			if( this.m_gSelectedID != Guid.Empty)
			{
				PropCategoryItem oPCI = null;
				PropAttributeItem oPAI = null;
				System.Drawing.Rectangle oRC = new Rectangle();

				if( this.FindByID(this.m_gSelectedID, out oRC, out oPAI, out oPCI) )
					ScrollToRectangle(ref oRC);
			}
		}
		
		/// <summary>
		/// Scrolls by the smallest amount that brings the rectangle fully into the control's
		/// height. The rectangle is moved by the same amount through ref, so callers keep using its
		/// new on-screen position. For example, a rectangle whose bottom is 330 in a 300-high
		/// control raises the scroll value by 30 and moves the rectangle up by 30. The rectangle is
		/// moved even when BoundScrollValue clamps the scroll.
		/// </summary>
		private void ScrollToRectangle(ref System.Drawing.Rectangle rect)
		{
			// if it is too low on the screen, then scroll it up..
			if (rect.Bottom > this.Height)
			{
				int adjustValue = rect.Bottom - this.Height;

				rect.Offset(0,-adjustValue);

				this.vScrollBar1.Value = BoundScrollValue(this.vScrollBar1.Value + adjustValue);
			}
			else if (rect.Top < 0)
			{
				int adjustValue = 0 - rect.Top;

				rect.Offset(0, adjustValue);

				this.vScrollBar1.Value = BoundScrollValue(this.vScrollBar1.Value - adjustValue);
			}
		}

		/// <summary>
		/// After a scroll, resize or re-expansion, moves whichever editor family is visible onto
		/// the focused row's new rectangle. The checks run in a fixed order, and only the first
		/// visible family is moved. The sizes match DoHitAttribute's. The check-box text box loses
		/// 32 pixels, the 24-pixel box plus an 8-pixel gap.
		/// </summary>
		private void RealignEditControl()
		{
			int nScrollWidth = this.vScrollBar1.Visible ? this.vScrollBar1.Width : 0;

			PropCategoryItem oFoundPCI = null;
			PropAttributeItem oFoundPAI = null;
			Rectangle oRC = new Rectangle();			

            if (m_cbxTextBoxWithCheckBox.Visible)
            {
                if (FindByID(this.m_gIDFocus, out oRC, out oFoundPAI, out oFoundPCI) == true)
                {
                    int nControlStart = (int)(oRC.Width * nSplitter);
                    nControlStart -= AdjustCenterline(oFoundPAI);

                    m_cbxTextBoxWithCheckBox.Bounds = new Rectangle(oRC.X + nControlStart, oRC.Y, 24, oRC.Height);
                    m_txtTextBoxWithCheckBox.Bounds = new Rectangle(oRC.X + nControlStart + 24, oRC.Y, 
                        oRC.Width - nControlStart - nScrollWidth - 32, oRC.Height);                 
                }
            }
            else if (m_dtDateTimePickerFrom.Visible)
			{
				if (FindByID(this.m_gIDFocus, out oRC, out oFoundPAI, out oFoundPCI) == true)
				{
					int nControlStart = (int) (oRC.Width * nSplitter);
					nControlStart -= AdjustCenterline( oFoundPAI );
					
					m_dtDateTimePickerFrom.Bounds = new Rectangle( oRC.X + nControlStart, oRC.Y, (oRC.Width - nControlStart - nScrollWidth)/2 - 6, oRC.Height );								

					m_dtDateTimePickerLbl.Bounds  = new Rectangle( (oRC.X + nControlStart + (oRC.Width - nControlStart - nScrollWidth)/2 - 6), oRC.Y, 14, oRC.Height );

					m_dtDateTimePickerTo.Bounds   = new Rectangle( 
						oRC.X + nControlStart + (oRC.Width - nControlStart - nScrollWidth)/2 + 8, oRC.Y,
						(oRC.Width - nControlStart - nScrollWidth) /2 - 6, oRC.Height );								

				}
			}
			else if (m_cbEdit.Visible)
			{
				if (FindByID(this.m_gIDFocus, out oRC, out oFoundPAI, out oFoundPCI) == true)
				{
					int nControlStart = (int) (oRC.Width * nSplitter);		
					nControlStart -= AdjustCenterline( oFoundPAI );					
					m_cbEdit.Bounds = new Rectangle( oRC.X + nControlStart, oRC.Y, oRC.Width - nControlStart - nScrollWidth, oRC.Height );
				}
			}
			else if (m_cmbImageEdit.Visible)
			{
				if (FindByID(this.m_gIDFocus, out oRC, out oFoundPAI, out oFoundPCI) == true)
				{
					int nControlStart = (int) (oRC.Width * nSplitter);		
					nControlStart -= AdjustCenterline( oFoundPAI );					
					m_cmbImageEdit.Bounds = new Rectangle( oRC.X + nControlStart, oRC.Y, oRC.Width - nControlStart - nScrollWidth, oRC.Height );
				}
			}
			else if (m_btnEdit.Visible)
			{
				if (FindByID(this.m_gIDFocus, out oRC, out oFoundPAI, out oFoundPCI) == true)
				{
					int nControlStart = (int) (oRC.Width * nSplitter);		
					nControlStart -= AdjustCenterline( oFoundPAI );

					m_btnEdit.Bounds = new Rectangle( oRC.X + oRC.Width - this.m_nbtnWidth - nScrollWidth, oRC.Y, this.m_nbtnWidth , oRC.Height );
				}
			}
			else if (m_ctlCheckBoxComboBox.Visible)
			{
				if (FindByID(this.m_gIDFocus, out oRC, out oFoundPAI, out oFoundPCI) == true)
				{
					int nControlStart = (int) (oRC.Width * nSplitter);		
					nControlStart -= AdjustCenterline( oFoundPAI );
					
					m_ctlCheckBoxComboBox.Bounds = new Rectangle( oRC.X + nControlStart, oRC.Y, oRC.Width - nControlStart - nScrollWidth, oRC.Height );
				}
			}
		}

		/// <summary>
		/// Shifts the rectangle right by one indent step and narrows it by the same amount. For
		/// example, (0, y, 400, h) becomes (18, y, 382, h).
		/// </summary>
		private Rectangle Indent( Rectangle oRC)
		{
			int nDepth = iSubCatIndentDepth;
			return new System.Drawing.Rectangle( oRC.X + nDepth, 
												 oRC.Y,
												 oRC.Width - nDepth,
												 oRC.Height );
		}
		#region Find and Stuff
		//recursive

		//AttrExists
		private bool AttrExists( Guid gIDToFind)
		{
			//Category
			Stack<PropCategoryItem> categories = new Stack<PropCategoryItem>(this.m_alCategories.Count);

			foreach( PropCategoryItem pci in this.m_alCategories )
			{
				categories.Push (pci);
			}

			while( categories.Count > 0 )
			{
				PropCategoryItem oPCI = categories.Pop();

				foreach( PropAttributeItem oPAI in oPCI.AttributePropItems )
				{
					if( oPAI.Type == PropAttributeType.SubCategory )
					{
						categories.Push ((PropCategoryItem) oPAI.Values[0]);
					}
					else if (oPAI.ID == gIDToFind)
					{
						return true;
					}
				}

			}
			return false;

		}


		//FindByID
		//recursive

		private bool FindByID( Guid gIDToFind, out Rectangle oFoundRC, out PropAttributeItem oFoundAttr, out PropCategoryItem oFoundCat)
		{
			List<PropCategoryItem> dummy = new List<PropCategoryItem>();
			return this.FindByID(gIDToFind, out oFoundRC, out oFoundAttr, out oFoundCat, dummy, true);
		}

		/// <summary>
		/// Starts the layout walk at minus the scroll value, so the returned rectangle is in
		/// current on-screen coordinates. Rectangles are one row-height step shorter than the
		/// spacing between rows. At 96 DPI a row is 21 high on a 22 pitch, so the pixel line
		/// between rows belongs to neither row.
		/// </summary>
		private bool FindByID( Guid gIDToFind, out Rectangle oFoundRC, out PropAttributeItem oFoundAttr, out PropCategoryItem oFoundCat, List<PropCategoryItem> alParents, bool SkipContracted)
		{
			using (Graphics g = this.CreateGraphics())
			{
				int nScrollBarY = this.vScrollBar1.Value;

				Rectangle oRectClip  = new Rectangle  ( 0, 
					0 - nScrollBarY, 
					this.Width, 
					Convert.ToInt32((this.nControlHeight-1) * g.DpiY / 96f));
				// Figure out where the springboarding code should start

				for (int ii = 0; ii < this.m_alCategories.Count; ii++)
				{
					PropCategoryItem oPCI = (PropCategoryItem) m_alCategories[ii];
					if(FindByID(gIDToFind, out oFoundRC, out oFoundAttr, out oFoundCat, alParents, SkipContracted, oPCI, ref oRectClip) == true)
						return true;
				}
			}
			oFoundRC  = new Rectangle();
			oFoundCat = null;
			oFoundAttr = null;

			return false;
		}
		/// <summary>
		/// Searches one category recursively, moving oRC.Y down past every bar and row it skips, so
		/// the caller continues from the right y. Hidden categories take no space. With
		/// SkipContracted false, rows of collapsed categories are walked and counted even though
		/// they are not painted, which lets SelectControl find the path it must expand. alParents
		/// receives each containing category after its recursive call returns, so the innermost
		/// category is added first.
		/// </summary>
		private bool FindByID( Guid gIDToFind, out Rectangle oFoundRC, out PropAttributeItem oFoundAttr, out PropCategoryItem oFoundCat, List<PropCategoryItem> alParents, bool SkipContracted, PropCategoryItem oPCI, ref Rectangle oRC)
		{
			if(oPCI.Visible == false)
			{
				oFoundAttr = null;
				oFoundCat = null;
				oFoundRC = new Rectangle();
				return false;
			}

			using (Graphics g = this.CreateGraphics())
			{
				if( this.m_bShowCategories)
				{
					if( oPCI.ID == gIDToFind)
					{
						oFoundCat = oPCI;
						oFoundAttr = null;
						oFoundRC = oRC;
						return true;
					}
					oRC.Y += Convert.ToInt32(this.nControlHeight * g.DpiY / 96f);
				}
				if (SkipContracted == false || oPCI.Expanded == true)
				{
					for (int ii = 0; ii < oPCI.AttributePropItems.Count; ii++)
					{
					
						PropAttributeItem oPAI = (PropAttributeItem) oPCI.AttributePropItems[ii];
                    
						if( oPAI.Type == PropAttributeType.SubCategory )
						{
							Rectangle oIndentedRC = Indent( oRC );
							PropCategoryItem oIndPCI = (PropCategoryItem) oPAI.Values[0];
						
							if(FindByID( gIDToFind, out oFoundRC, out oFoundAttr, out oFoundCat, alParents, SkipContracted, oIndPCI, ref oIndentedRC) == true)
							{
								// The parent is added only on success, after the nested search has
								// already added the inner categories.
								alParents.Add(oPCI);	
								return true;
							}
							oRC.Y = oIndentedRC.Y;
						}
						else 
						{
							if( gIDToFind == oPAI.ID)
							{
								alParents.Add(oPCI);	
								oFoundAttr = oPAI;
								oFoundCat = null;
								oFoundRC = oRC;
								return true;
							}

							oRC.Y += Convert.ToInt32(this.nControlHeight * g.DpiY / 96f);
							// add the offset in for the height of the alternate items
							oRC.Y += oPAI.GetAlternateAttributesTotalHeight();						
						}
                    

					} // for
				} // If 
			}
			oFoundAttr = null;
			oFoundCat = null;
            oFoundRC = new Rectangle();
            return false;
		}
			    		     
		//FindByPoint
		private bool FindByPoint( Point pt, out Rectangle oFoundRC, out PropAttributeItem oFoundAttr, out PropCategoryItem oFoundCat )
		{
			using (Graphics g = this.CreateGraphics())
			{
				int nScrollBarY = this.vScrollBar1.Value;
			
				Rectangle oRectClip  = new Rectangle  ( 0, 
					0 - nScrollBarY, 
					this.Width, 
					Convert.ToInt32((this.nControlHeight-1) * g.DpiY / 96f));
				
				for (int ii = 0; ii < this.m_alCategories.Count; ii++)
				{
					PropCategoryItem oPCI = (PropCategoryItem) m_alCategories[ii];
					if(FindByPoint(pt, out oFoundRC, out oFoundAttr, out oFoundCat, oPCI, ref oRectClip) == true)
						return true;
				}
			}
			oFoundRC  = new Rectangle();
            oFoundCat = null;
			oFoundAttr = null;

			return false;
		}
			
		/// <summary>
		/// Collapsed categories contribute only their bar. The point can also lie outside the
		/// visible client area, since only the rectangles are tested.
		/// </summary>
		private bool FindByPoint( Point pt, out Rectangle oFoundRC, out PropAttributeItem oFoundAttr, out PropCategoryItem oFoundCat, PropCategoryItem oPCI, ref Rectangle oRC)
		{
            if (oPCI.Visible == false)
            {
                oFoundAttr = null;
                oFoundCat = null;
                oFoundRC = new Rectangle();
                return false;
            }

			using (Graphics g = this.CreateGraphics())
			{
				//If we don't have categories, offset the category find by a little extra
				if(this.m_bShowCategories)
				{
					// If its in the clip rectangle for the category, we're done...
					if( oRC.Contains(pt) )
					{
						oFoundCat = oPCI;
						oFoundRC = oRC;
						oFoundAttr = null;
						return true;
					}
					oRC.Y += Convert.ToInt32(this.nControlHeight * g.DpiY / 96f);
				}

				if (oPCI.Expanded == true)
				{
				
					for (int ii = 0; ii < oPCI.AttributePropItems.Count; ii++)
					{
						PropAttributeItem oPAI = (PropAttributeItem) oPCI.AttributePropItems[ii];
                        
						if( oPAI.Type == PropAttributeType.SubCategory )
						{									
							Rectangle oIndentedRC = Indent( oRC );
							PropCategoryItem oIndPCI = (PropCategoryItem) oPAI.Values[0];
						
							if(FindByPoint( pt, out oFoundRC, out oFoundAttr, out oFoundCat, oIndPCI, ref oIndentedRC) == true)
								return true;

							oRC.Y = oIndentedRC.Y;
						}
						else 
						{
							if( oRC.Contains(pt) )
							{
								oFoundAttr = oPAI;
								oFoundCat = null;
								oFoundRC = oRC;
								return true;
							}
							oRC.Y += Convert.ToInt32(this.nControlHeight * g.DpiY / 96f);
							// add the offset in for the height of the alternate items
							oRC.Y += oPAI.GetAlternateAttributesTotalHeight();
						}
                        
					} // for
				} // If 
			}
			oFoundAttr = null;
			oFoundCat = null;
			oFoundRC  = new Rectangle();
			return false;
		}


        #endregion //find and Stuff

        #region Event Handlers
        /// <summary>
        /// Raised by user scrolling, before any hit test. The editor is moved along with its row.
        /// </summary>
        private void OnScrollMe(object o, ScrollEventArgs e)
		{
			RealignEditControl();
			this.Invalidate();
		}

		/// <summary>
		/// Any change of scroll value cancels the pending scroll restore in OnMouseDownMe.
		/// </summary>
		private void vScrollBar1_ValueChanged(object sender, System.EventArgs e)
		{
			this.m_iStateScrollPreFocus = Int32.MinValue;		
		}
				
        #endregion

        /// <summary>
        /// Changes the selection without giving the row edit focus. The setter also discards state
        /// saved by SaveState, so a later RestoreState does not bring back an older selection.
        /// </summary>
        public Guid HiddenSelectedID
        {
            get { return m_gSelectedID; }
            private set
            {
                // the slightly more violent version, clear everything!
                m_gSelectedID = value;
                m_gStateSelectedID = Guid.Empty;
                m_asStateSelectedName = null;
            }
        }


        /// <summary>
        /// Changes how categories are drawn and how wide the grey strip is. It does not repaint or
        /// recompute the scroll bar, so callers follow it with UpdateMe or a similar refresh.
        /// </summary>
        public void SetupStyle(bool fShowCategories)
        {
            using (Graphics g = this.CreateGraphics())
            {
                m_bShowCategories = fShowCategories;
                this.m_StartGreyWidth = fShowCategories ? Convert.ToInt32(nControlHeight * g.DpiY / 96f) : 0;
            }
        }

        public void GoToFirstEditableControl()
        {
            // Finds the first unlocked EditText row whose Attribute is exactly "". A null
            // Attribute does not count.
            PropAttributeItem oControl = this.GetFirstControl(true, true);
            if (oControl != null)
            {
                this.GotoControl(oControl.ID);
            }
        }

        //Goto Selected Control.
        public void GotoSelectedControl()
        {
            // Does nothing when no row is selected.
            if (this.m_gSelectedID != Guid.Empty)
            {
                GotoControl(m_gSelectedID);
            }
        }
        // The only time an external class should need to reselect the selected control is to refresh the display in sequential modes;
        public void ReselectSelectedControl()
        {
            // Raises PropertySelected for the selected row if it is found in an expanded category.
            // Otherwise the arguments carry no row and nothing is raised.
            PropChangeEventArgs oPCEA = new PropChangeEventArgs();

            PropCategoryItem oFoundPCI = null;
            PropAttributeItem oFoundPAI = null;
            Rectangle oRC = new Rectangle();

            if (m_gSelectedID != Guid.Empty)
            {
                if (FindByID(this.m_gSelectedID, out oRC, out oFoundPAI, out oFoundPCI) == true)
                {
                    if (oFoundPAI != null)
                    {
                        oPCEA.Attribute = oFoundPAI;
                        oPCEA.SetAnswer(oFoundPAI.Attribute);
                    }
                }
            }

            OnPropSelected(oPCEA);
        }

        //Public SelectControl
        public bool SelectControl( Guid ID )
        {
            // Selects with focus forced into the editor.
            return SelectControl(ID, true);
        }

        public bool SelectControl(Guid ID, bool SetFocus)
        {
			PropCategoryItem oFoundPCI = null;
			PropAttributeItem oFoundPAI = null;
			Rectangle		 oRect     = new Rectangle();

			
			// The search includes collapsed categories, so every category that contains the row is
			// collected and expanded before the row is hit. A category ID, or a row inside a
			// hidden category, returns false.
			List<PropCategoryItem> parents = new List<PropCategoryItem>();
			bool ret = false;
			if( FindByID( ID, out oRect, out oFoundPAI, out oFoundPCI, parents, false) == true && 
				oFoundPAI != null)
			{				
				bool ExpandedSomething = false;

				foreach(PropCategoryItem item in parents)
				{
					if(item.Expanded == false)
					{
						item.Expanded = true;
						ExpandedSomething = true;
					}
				}
				

				// If we "showed" something we didn't before,  the work done by
				// this might be wasted, but we'll let the user
				// of the control decide what else should be done.
				if( ExpandedSomething )
				{
					// Expanding changes the layout height, so the scroll range is recomputed
					// before GotoControl looks the row up again at its new position.
					this.Invalidate();
					SetupScrollBar();
				}
				this.GotoControl(ID,SetFocus);
				ret = true;
			}
			return ret;
        }

		//Public Goto First Control
		public void GotoFirstUnlockedControl()
		{
			// Goes to the first unlocked row in an expanded, visible category.
			PropAttributeItem oControl = this.GetFirstControl( true, false );
			if( oControl != null )
			{
				this.GotoControl( oControl.ID );
			}
		}

		public void GotoFirstControl()
		{
			// May land on a locked row. DoHitAttribute then selects it without showing an editor.
			PropAttributeItem oControl = this.GetFirstControl( false, false );
			if( oControl != null )
			{
				this.GotoControl( oControl.ID );
			}
		}

		public void GotoLastControl()
		{
			PropAttributeItem oControl = this.GetLastControl( false, false );
			if( oControl != null )
			{
				this.GotoControl( oControl.ID );
			}
		}

		public void GotoLastEditableControl()
		{
			// Goes to the last unlocked EditText row whose Attribute is exactly "".
			PropAttributeItem oControl = this.GetLastControl( true, true );
			if( oControl != null )
			{
				this.GotoControl( oControl.ID );
			}
		}
		
		//Gets the last control. See GetFirstControl for params.
		private PropAttributeItem GetLastControl(bool SkipLocked, bool OnlyEmptyEditBox)
		{
			PropAttributeItem oLastPAI = null;
			for( int i = this.m_alCategories.Count - 1; oLastPAI == null && i >= 0; i-- )
			{
				oLastPAI = GetLastControl(SkipLocked, OnlyEmptyEditBox, (PropCategoryItem)this.m_alCategories[i]);
			}
			return oLastPAI;
		}

		/// <summary>
		/// Scans one category from its last row backwards, recursing into sub-categories.
		/// Collapsed, hidden or null categories yield nothing.
		/// </summary>
		private PropAttributeItem GetLastUnansweredControl( PropCategoryItem oPCI )
		{
			if( oPCI == null || oPCI.Expanded == false || oPCI.Visible == false)
				return null;

			PropAttributeItem oLastPAI = null;

			for (int ii = oPCI.AttributePropItems.Count-1; oLastPAI == null && ii >= 0; ii--)
			{
				PropAttributeItem oPAI = (PropAttributeItem) oPCI.AttributePropItems[ii];
				if( oPAI.Type == PropAttributeType.SubCategory )
					oLastPAI = GetLastUnansweredControl( (PropCategoryItem) oPAI.Values[0]);
				else if( oPAI.Locked == false && (oPAI.Attribute == null || oPAI.Attribute.Trim().Length == 0) )
					oLastPAI = oPAI;
			}
			return oLastPAI;
		}
		/// <summary>
		/// Backwards counterpart of GetFirstControl for one category, with the same SkipLocked and
		/// OnlyEmptyEditBox rules.
		/// </summary>
		private PropAttributeItem GetLastControl(bool SkipLocked, bool OnlyEmptyEditBox, PropCategoryItem oPCI)
		{
			if( oPCI == null || oPCI.Expanded == false || oPCI.Visible == false)
				return null;

			PropAttributeItem oLastPAI = null;

			for (int ii=oPCI.AttributePropItems.Count-1; oLastPAI == null && ii >= 0; ii--)
			{
				PropAttributeItem oPAI = (PropAttributeItem) oPCI.AttributePropItems[ii];
				if( oPAI.Type == PropAttributeType.SubCategory )
					oLastPAI = GetLastControl(SkipLocked, OnlyEmptyEditBox, (PropCategoryItem) oPAI.Values[0]);
                else
                {
                    if ((SkipLocked == false || oPAI.Locked == false) )
                    {
                        if (OnlyEmptyEditBox == false || (oPAI.Type == PropAttributeType.EditText && (oPAI.Attribute == "")))
						    oLastPAI = oPAI;
                    }
				}
			}
			return oLastPAI;
		}

	    /// <summary>
	    /// Returns the first unlocked row whose Attribute is null or whitespace, in display order.
	    /// </summary>
	    private PropAttributeItem GetFirstUnansweredControl()
	    {
	        PropAttributeItem oFirstPAI = null;
	        for (int i = 0; oFirstPAI == null && i < this.m_alCategories.Count; i++)
	        {
	            oFirstPAI = this.GetFirstUnansweredControl((PropCategoryItem) this.m_alCategories[i]);
	        }
	        return oFirstPAI;
	    }

		/// <summary>
		/// Scans categories from the first, so it returns the last unanswered row within the first
		/// top-level category that has one.
		/// </summary>
		private PropAttributeItem GetLastUnansweredControl()
		{
			PropAttributeItem oFirstPAI = null;
			for( int i = 0; oFirstPAI == null && i < this.m_alCategories.Count; i++ )
			{
				oFirstPAI = GetLastUnansweredControl((PropCategoryItem)this.m_alCategories[i]);
			}
			return oFirstPAI;
		}

		/// <summary>
		/// SkipLocked drops locked rows. OnlyEmptyEditBox keeps only EditText rows whose Attribute
		/// is exactly "".
		/// </summary>
		private PropAttributeItem GetFirstControl(bool SkipLocked, bool OnlyEmptyEditBox)
		{
			PropAttributeItem oFirstPAI = null;
			for( int i = 0; oFirstPAI == null && i < this.m_alCategories.Count; i++ )
			{
				oFirstPAI = GetFirstControl(SkipLocked, OnlyEmptyEditBox, (PropCategoryItem)this.m_alCategories[i]);
			}
			return oFirstPAI;
		}

        private PropAttributeItem GetFirstUnansweredControl(PropCategoryItem oPCI)
        {
            // Collapsed and hidden categories are skipped, so rows the user cannot see are never
            // chosen.
            if (oPCI == null || oPCI.Expanded == false || oPCI.Visible == false)
                return null;

            PropAttributeItem oFirstPAI = null;
            for (int ii = 0; oFirstPAI == null && ii < oPCI.AttributePropItems.Count; ii++)
            {
                PropAttributeItem oPAI = (PropAttributeItem)oPCI.AttributePropItems[ii];
                if (oPAI.Type == PropAttributeType.SubCategory)
                    oFirstPAI = GetFirstUnansweredControl((PropCategoryItem)oPAI.Values[0]);
                else if (oPAI.Locked == false && (oPAI.Attribute == null || oPAI.Attribute.Trim().Length == 0))
                    oFirstPAI = oPAI;
            }
            return oFirstPAI;
        }
        
		private PropAttributeItem GetFirstControl(bool SkipLocked, bool OnlyEmptyEditBox, PropCategoryItem oPCI)
		{
			// Rows inside collapsed or hidden categories are never returned. Sub-categories are
			// searched in place, at the position of their row.
			if( oPCI == null || oPCI.Expanded == false || oPCI.Visible == false)
				return null;

			PropAttributeItem oFirstPAI = null;
			for (int ii = 0; oFirstPAI == null && ii < oPCI.AttributePropItems.Count; ii++)
			{
				PropAttributeItem oPAI = (PropAttributeItem) oPCI.AttributePropItems[ii];
				if( oPAI.Type == PropAttributeType.SubCategory )
                    oFirstPAI = GetFirstControl(SkipLocked, OnlyEmptyEditBox, (PropCategoryItem)oPAI.Values[0]);
                else
                {
                    if ( (SkipLocked == false || oPAI.Locked == false))
                    {
                        if (OnlyEmptyEditBox == false || (oPAI.Type == PropAttributeType.EditText && (oPAI.Attribute == "")))
                            oFirstPAI = oPAI;
                    }
				}
			}
			return oFirstPAI;
		}
			    		 
		/// <summary>
		/// Records each category's expansion by label before clearing. If two categories share a
		/// label, the first one's state is kept. Focus and selection IDs are left as they are, and
		/// RestoreState looks them up again once new categories are added.
		/// </summary>
		public void ClearMe()
		{
			HideEditControls();
           
			// store a hash of the expansion state, so when we redraw the categories (presumably with some different or
			// added category's attributes or different answers, the states will be consistent...
			m_alCategoryState = new Dictionary<string, CategoryState>();
			
			foreach (PropCategoryItem pci in this.m_alCategories)
			{
				if(this.m_alCategoryState.ContainsKey(pci.Label) == false)
				{
					CategoryState CS = new CategoryState(pci.Label, pci.Expanded);
					m_alCategoryState.Add(pci.Label, CS);
				}
			}	

			this.m_alCategories.Clear();
            this.SetupScrollBar();
            this.Invalidate();
        }
        public void ClearSelections()
        {
            // Clears both edit focus and selection, and discards saved state.
            this.SelectedID = Guid.Empty;
        }
        public void UpdateMe()
        {
            // Refreshes the grid after outside changes to rows: hides editors, recomputes the
            // scroll range, repaints and brings the selection back into view.
            this.HideEditControls();
			this.SetupScrollBar();
			this.Invalidate();
			this.ScrollToSelection();
        }

        public void RemoveCategory(Guid gID)
        {
            // Only top-level categories are searched, and only the first one with the ID is
            // removed.
            int nCount = this.m_alCategories.Count;
            for (int i = 0; i < nCount; i++)
            {
                PropCategoryItem pci = (PropCategoryItem)this.m_alCategories[i];
                if (pci.ID == gID)
                {
                    this.m_alCategories.Remove(pci);
                    break;
                }
            }

            this.SetupScrollBar();
        }

        public System.Guid AddCategory(string sLabel)
        {
            return this.AddCategory(sLabel, (string)null);
        }


        public System.Guid AddCategory(string sLabel, string Tag)
        {
            // The label is the key for the saved expansion state, so a re-added category with the
            // same label reopens as it was before ClearMe.
            PropCategoryItem oPCI = new PropCategoryItem(sLabel);
            if (m_alCategoryState != null && m_alCategoryState.ContainsKey(sLabel) == true)
            {

                CategoryState CS = m_alCategoryState[sLabel];
                oPCI.Expanded = CS.Expanded;
            }
            oPCI.Tag = Tag;
            this.m_alCategories.Add(oPCI);
            this.SetupScrollBar();

            return oPCI.ID;
        }
        public void AddCategory(PropCategoryItem oPCI)
        {
            // Same state restoration by label as the string overload, for a category built by the
            // caller.
            if (m_alCategoryState != null && m_alCategoryState.ContainsKey(oPCI.Label) == true)
            {

                CategoryState CS = m_alCategoryState[oPCI.Label];
                oPCI.Expanded = CS.Expanded;
            }
            this.m_alCategories.Add(oPCI);
            this.SetupScrollBar();
        }

		public void AddCategoryAttribute(System.Guid gID, ref PropAttributeItem oPAI)
		{
			// Only top-level categories are matched. An unknown ID adds nothing. The ref parameter
			// is never reassigned.
			int iCount = this.m_alCategories.Count;
			for (int i=0; i<iCount; i++)
			{
				PropCategoryItem pci = (PropCategoryItem) this.m_alCategories[i];
				if (pci.ID == gID)
				{
					pci.AttributePropItems.Add (oPAI);
					this.SetupScrollBar();		
					return;
				}
			}
		}

		public void InsertCategoryAttribute(System.Guid gID, ref PropAttributeItem oPAI, int index)
		{
			// Inserts at index inside the matched top-level category's rows, then recomputes the
			// scroll range.
			int iCount = this.m_alCategories.Count;
			for (int i=0; i<iCount; i++)
			{
				PropCategoryItem pci = (PropCategoryItem) this.m_alCategories[i];
				if (pci.ID == gID)
				{					
					pci.AttributePropItems.Insert(index, oPAI);					
					this.SetupScrollBar();
					return;
				}
			}
		}

       public void SaveCategoryValues( String categoryName)
        {
            // Only the category's direct rows are saved, keyed by label. The previous snapshot is
            // replaced, and an unknown category leaves it untouched.
            PropCategoryItem category = this.FindCategory(categoryName);
            if (category != null)
            {
				m_Values.Clear();
				foreach (PropAttributeItem item in category.AttributePropItems)
				{
					if(this.m_Values.ContainsKey(item.Label) == false) 
					{
						m_Values.Add(item.Label, item.Attribute);
					}
				}
            }
        }

        public void LoadCategoryValues( String categoryName)
        {
            // Writes saved values back into rows with matching labels. It raises no
            // PropertyChanged and does not repaint.
            PropCategoryItem category = this.FindCategory(categoryName);
            if (category != null)
            {
                foreach (PropAttributeItem item in category.AttributePropItems)
                {
					if(this.m_Values.ContainsKey(item.Label) == true) 
						item.Attribute = m_Values[item.Label];
                }
            }
        }


		//Note: Must be done at least once.
		public void SaveState()
		{
			// Stores the scroll value, whether the bottom and the selection were showing, and the
			// selection's ID together with its label path. RestoreState uses the label path to
			// find an equivalent row after the rows have been rebuilt with new IDs.
			m_nStateScrollPos          = this.vScrollBar1.Value;
			m_StateWasShowingBottom    = this.IsBottomShowing() ;
			m_StateWasShowingSelection = this.IsSelectionShowing(false); 
			
			// Figure out what the currently selected control is by ID, if we can't find it, don't worry about it...

			m_gStateSelectedID = m_gSelectedID;
		
			m_asStateSelectedName = null;
			if( m_gStateSelectedID != Guid.Empty )
			{
				PropCategoryItem    oFoundPCI;
				PropAttributeItem   oFoundPAI;
				Rectangle		    oRect		 = new Rectangle();
				List<PropCategoryItem> alParents = new List<PropCategoryItem>();

				if(FindByID( m_gStateSelectedID, out oRect, out oFoundPAI, out oFoundPCI, alParents, true) == true)
				{
					m_asStateSelectedName = new string[alParents.Count + 1];

					for (int ii = 0; ii < alParents.Count; ii++)
					{
						m_asStateSelectedName[ii] = alParents[ii].Label;
					}
					m_asStateSelectedName[alParents.Count] = oFoundPAI.Label;
				}
			}				
		}

		/// <summary>
		/// If the saved row ID still exists anywhere, it is selected again. Otherwise the label
		/// path is followed: the first name is matched among top-level categories, the middle names
		/// through GetSubCategoryByLabel, and the last name through GetAttributeByLabel. Edit focus
		/// is restored as well when a row had it. The scroll is then put back, pinned to the bottom
		/// or clamped to the saved value, but only when the content is taller than the control, and
		/// the editor is realigned.
		/// </summary>
		public void RestoreState()
		{				
			// go to the attribute if it exists.
			if(	m_gStateSelectedID != Guid.Empty )
			{
				if( AttrExists( m_gStateSelectedID) == true )
				{
					// Assigned directly, not through HiddenSelectedID, whose setter would clear
					// the saved state that is still being read.
					m_gSelectedID = m_gStateSelectedID;
				}
				else
				{
					bool fWasHavingFocus = m_gIDFocus != Guid.Empty;
					this.m_gSelectedID = Guid.Empty;
					m_gIDFocus = Guid.Empty;
					// At least two names are needed: a category label and an attribute label.
					if( this.m_asStateSelectedName != null &&
						this.m_asStateSelectedName.Length >= 2	)	// at least a category and an attribute were found
					{
						PropCategoryItem pci = null;
						
						foreach( PropCategoryItem item in this.m_alCategories)
						{
							if( item.Label == this.m_asStateSelectedName[0] )
							{
								pci = item;
								break;
							}
						}

						// iterate through the sub levels to find the last category...
						int nCount = m_asStateSelectedName.Length - 1;
						for( int ii = 1; ii < nCount && pci != null; ii++)
						{
							pci = pci.GetSubCategoryByLabel (this.m_asStateSelectedName[ii]);
						}

						if (pci != null)
						{
                            PropAttributeItem pai = pci.GetAttributeByLabel(this.m_asStateSelectedName[this.m_asStateSelectedName.Length - 1], true);
							if (pai != null) 
							{
								this.m_gSelectedID = pai.ID;
								if (fWasHavingFocus)
									this.m_gIDFocus = this.m_gSelectedID;
							}
						}
					}
					this.Invalidate();
				}
			}
			m_gStateSelectedID = Guid.Empty;
			m_asStateSelectedName = null;

			if(CalculateTotalDrawingHeight() > this.Height)
			{
				int nScrollValue = this.BoundScrollValue(this.m_nStateScrollPos);
				if( this.m_StateWasShowingBottom && nScrollValue != 0)
					ScrollToBottom();
				else 
					vScrollBar1.Value = nScrollValue;

				if( m_StateWasShowingSelection == true && m_gSelectedID != Guid.Empty)
					ScrollToSelection();
			}
			this.RealignEditControl();
			this.Invalidate();
		}

		// called from Map Code, not recommended usage.
		public System.Windows.Forms.ComboBox ActiveComboBox
		{
			// The shared m_cbEdit, whose items, style and Tag are replaced each time a row is hit.
			get { return m_cbEdit; }
		}
		
		/// <summary>
		/// Total scrollable height of all visible categories. It counts rows together
		/// with their alternate-attribute lines.
		/// </summary>
		private int CalculateTotalDrawingHeight()
		{
			int nDrawHeight = 0;

			// Hidden top-level categories add no height.
			for (int ii=0; ii<this.m_alCategories.Count; ii++)
			{
				PropCategoryItem pci = (PropCategoryItem) this.m_alCategories[ii];
				if( pci.Visible)
					nDrawHeight += CalculateHeight(pci);
			}
			return nDrawHeight;
		}
	
		/// <summary>
		/// Mirrors PaintCategory's layout: one bar row when categories are shown, plus one row per
		/// attribute with its alternate-attribute lines and the full height of each visible
		/// sub-category, counted only while expanded.
		/// </summary>
		private int CalculateHeight( PropCategoryItem oPCI)
		{
			// For example, at 96 DPI, a shown and expanded category with three plain rows is 22 +
			// 3 * 22 = 88 pixels. Collapsed, it is 22.
			int nTotalHeight = 0;

			using (Graphics g = this.CreateGraphics())
			{
				if( this.m_bShowCategories == true)	
					nTotalHeight += Convert.ToInt32(this.nControlHeight * g.DpiY / 96f);		// Category bar height

				if( oPCI.Expanded == true )
				{
					foreach( PropAttributeItem oPAI in oPCI.AttributePropItems)
					{
						if( oPAI.Type == PropAttributeType.SubCategory )
						{
							PropCategoryItem pci = (PropCategoryItem) oPAI.Values[0];
							if (pci.Visible)
							{
								nTotalHeight +=  CalculateHeight( pci );
							}
						}
						else 
						{
							nTotalHeight += Convert.ToInt32(this.nControlHeight * g.DpiY / 96f);
							nTotalHeight += oPAI.GetAlternateAttributesTotalHeight();
						}
					} // for each
				} // if expanded
			}
			return nTotalHeight;
		}

		/// <summary>
		/// Determines the index of the currently selected attribute in a category. If the selected index
		/// cannot be determined, it returns -1
		/// Used in searches to select last viewed attribute in a new category whose single control is a 
		/// combo box or list, whose selected index in a control switches categories.
		/// </summary>
		/// <param name="categoryID"></param>
		/// <returns></returns>
		public bool FindSelectedIndex(Guid categoryID, ref int selectedIndex, ref PropAttributeItem selectedPAI)
		{
            // Only direct rows of the category are compared with the row that has edit focus. The
            // index counts sub-category rows too, so it is a position in AttributePropItems.
            selectedPAI = null;
			selectedIndex = -1;
			PropCategoryItem category = this.FindCategory(categoryID);
			if(category == null)
			{
				return false;
			}
			for (int i=0; i<category.AttributePropItems.Count; i++)
			{
				PropAttributeItem pai = (PropAttributeItem)category.AttributePropItems[i];
				if ( pai.ID == this.m_gIDFocus )
				{
                    selectedPAI = pai;
					selectedIndex = i;
					return true;
				}
			}
			return false;	
		}
		
		public PropCategoryItem FindCategory( Guid categoryID )
		{
			// Goes through FindByID, so only categories reachable through expanded parents are
			// found, and an attribute ID gives null.
			PropAttributeItem paiIgnored;
			PropCategoryItem found;
			System.Drawing.Rectangle rectIgnored;
			this.FindByID(categoryID, out rectIgnored, out paiIgnored, out found);
			return found;
		}

        public PropCategoryItem FindCategory(string Category)
        {
            // Matches top-level category labels only, and returns the first match.
            PropCategoryItem found = null;

            foreach (PropCategoryItem pc in this.Categories)
               if(pc.Label == Category)
                {
                    found = pc;
                    break;
                }
            return found;
        }

        public PropAttributeItem FindAttribute(string category, Guid attributeID)
        {
            // Looks only at direct rows of the first top-level category with that label.
            PropCategoryItem pc = this.FindCategory(category);
            PropAttributeItem found = null;

            foreach (PropAttributeItem pa in pc.AttributePropItems)
                if (pa.ID == attributeID)
                {
                    found = pa;
                    break;
                }
            return found;
        }

		public PropCategoryItem FindParentCategory ( PropAttributeItem oPAI)
		{
			// Searches every top-level category depth-first, collapsed or not. It returns the
			// innermost category that directly holds the row, matched by ID.
			PropCategoryItem pci = null;
			foreach( PropCategoryItem p in this.Categories)
			{
				pci = FindParentCategory(oPAI, p);
				if( pci != null)
					break;
			}
			return pci;
		}
		/// <summary>
		/// A sub-category row is searched before moving on to the next row, and the loop stops at
		/// the first match.
		/// </summary>
		private PropCategoryItem FindParentCategory ( PropAttributeItem oPAI, PropCategoryItem oParentPCI)
		{
			PropCategoryItem pci = null;
			foreach( PropAttributeItem attr in oParentPCI.AttributePropItems)
			{
				if( attr.Type == PropAttributeType.SubCategory )
				{
					pci = FindParentCategory(oPAI, (PropCategoryItem)attr.Values[0]);
				}
				else if( attr.ID == oPAI.ID )
				{
					pci = oParentPCI;
				}

				if( pci != null)
					break;
			}	
			return pci;
		}

		public bool RemoveSelectedCategoryAttribute ( Guid categoryID)
		{	
			// Removes the row with edit focus if it is a direct row of the category. The method
			// returns right after Remove, so the foreach never continues over the changed
			// collection. The scroll range and the painting are not updated here.
			PropCategoryItem category = this.FindCategory(categoryID);
			
			if(category == null)
			{
				return false;
			}

			foreach(PropAttributeItem attr in category.AttributePropItems)
			{
				if( attr.ID == m_gIDFocus )
				{
					category.AttributePropItems.Remove(attr);
					return true;
				}
			}			

			return false;
		}

        /// <summary>
        /// The disposed flag is set before base disposal, so a late DoHitAttribute returns instead
        /// of touching editors that are being disposed.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {

		        this.m_bDisposed = true;
		        if(components != null)
		        {
			        components.Dispose();
		        }
            }
            base.Dispose(disposing);
        }
        #endregion 
        #region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PropControl));
            this.vScrollBar1 = new System.Windows.Forms.VScrollBar();
            this.SuspendLayout();
            // 
            // vScrollBar1
            // 
            resources.ApplyResources(this.vScrollBar1, "vScrollBar1");
            this.vScrollBar1.LargeChange = 1;
            this.vScrollBar1.Maximum = 0;
            this.vScrollBar1.Name = "vScrollBar1";
            this.vScrollBar1.Scroll += new System.Windows.Forms.ScrollEventHandler(this.OnScrollMe);
            // 
            // $this
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.Controls.Add(this.vScrollBar1);
            this.Name = "PropControl";
            this.SizeChanged += new System.EventHandler(this.OnSizeMe);
            this.VisibleChanged += new System.EventHandler(this.OnVisibleChangedMe);
            this.Paint += new System.Windows.Forms.PaintEventHandler(this.OnPaintMe);
            this.DoubleClick += new System.EventHandler(this.OnDoubleClickMe);
            this.Enter += new System.EventHandler(this.OnEnterMe);
            this.Leave += new System.EventHandler(this.OnLostFocusMe);
            this.MouseDown += new System.Windows.Forms.MouseEventHandler(this.OnMouseDownMe);
            this.ResumeLayout(false);
		}
	    #endregion

        public delegate void FoundNextAutoAdvanceControllHandler();

        public delegate void FoundUnAnsweredControlHandler();

        public delegate void NoNextAutoAdvanceControlHandler();

        public delegate void NoUnAnsweredPropertyHandler();

        public delegate void OnEnterKeyPressed();

        public delegate void OnPropControlButtonClick(Object o, PropChangeEventArgs e);

        public delegate void OnPropControlCheckBoxComboBoxItemChanged(Object o, CheckBoxComboBoxItemChangedEventArgs e);

        public delegate void OnPropControlClicked(String InfoLinkURL);

        public delegate void OnPropertyChangeHandler(Object o, PropChangeEventArgs e);

        /// <summary>
        /// Return true to claim the Tab key. HasNextControl tells the handler whether the grid has
        /// another unlocked row to move to.
        /// </summary>
        public delegate bool ProcessTabHandler(bool Forward, bool HasNextControl);
	}
}
