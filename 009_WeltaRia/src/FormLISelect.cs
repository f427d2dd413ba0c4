/*
 * Shows the line items of a quote in an editable grid and writes the user's additions, removals,
 * edits and header changes back into that quote when the dialog is accepted or completed. A list
 * of SelectedQuoteData entries drives everything: GenerateForm turns them into tab pages and grid
 * columns, LoadData has each one fill rows, the grid events and buttons have them validate, and
 * SaveData has them copy row values into the target quote. The grid handlers work on oListedItems,
 * a working quote that LoadData builds from oSelQuote, and SaveData copies the result into
 * oSelQuote. The ShowDialog overloads must be used so that GenerateForm creates the columns before
 * the Load event runs LoadData, which reads cells by column name. The dirty flags, the
 * deleted-line list and the hidden-line list carry state between these steps.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Collections.Generic;
using System.ComponentModel;
using ZALDETIA.ApplicationConfiguration.CustomProcess;
using System.Data;
using System.Reflection;
using System.Windows.Forms;
using ZALDETIA.ApplicationPrefs;
using ZALDETIA.CallOldParadigm;
using ZALDETIA.CenterpointUI;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using WeltaRia;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.GeneralUI;
using WeltaRia.SpecialOrder;
using ZALDETIA.HelperClasses;
using HelperClassesResources = ZALDETIA.HelperClasses.Resources;

namespace WeltaRia
{
    public partial class FormLISelect : Form
	{
        #region Members

        /// <summary>
        /// Help provider created in the constructor; it binds the form to the help file and topic
        /// below and shows that topic as this form's help.
        /// </summary>
        private HelpProvider hpHelpProvider;
        /// <summary>
        /// Help file name and topic path handed to hpHelpProvider in the constructor.
        /// </summary>
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC =
            "CenterPoint/The_CenterPoint_Toolbar/Returns_Form.htm";
		/// <summary>
		/// True from construction and set again at the end of LoadData, by the add handlers, by
		/// remove, by a successful edit, by a valid cell edit and by leaving a header control; only
		/// SaveData clears it. Accept saves only while it is set, and Cancel asks before discarding
		/// while it or bNewItemCount is set.
		/// </summary>
		private bool bDirty = true;
		/// <summary>
		/// Set by add, blank-return add, remove and a successful edit, and cleared by SaveData.
		/// While true, SaveData takes its add path, which copies every listed master and line into
		/// oSelQuote; while false, it takes the edit path, which only writes existing rows back.
		/// </summary>
		private bool bNewItemCount = false;

		/// <summary>
		/// Selected Quote Data
		/// </summary>
		private List<SelectedQuoteData> alSQD;

		/// <summary>
		/// Grid column index that CellValueChanged treats as the selection check box column; only
		/// changes in the column at this index revalidate the row.
		/// </summary>
		private const int SELECTEDCHECKBOX = 0;

		/// <summary>
		/// Passed to the SQDColSelected entry created in the constructor.
		/// </summary>
		private bool bShowSelected = true; // SELECT/REMOVE/UNSELECTED	
		/// <summary>
		/// Application object that gives access to configuration, the current user's rights, local
		/// and remote data access and configurator lookup.
		/// </summary>
		private ZALDETIA.ApplicationObject.clsApplicationObject oAppObject;
		/// <summary>
		/// Hook object consulted before and after new and edited lines; several of its calls can
		/// veto the step.
		/// </summary>
		private AProgrammingPoints m_oProgrammingPoints;
		/// <summary>
		/// Source quote. Rows and saves look up source masters and lines in it by
		/// SourceLineItemMaster and SourceLineItem, and GenerateFilter hides its lines. The
		/// four-argument constructor replaces null with an empty quote whose QuotationID is
		/// Guid.Empty.
		/// </summary>
		private clsQuotation oUnselQuote;
		/// <summary>
		/// Target quote that SaveData writes into and SelQuote returns; LoadData reads the starting
		/// rows from it.
		/// </summary>
		private clsQuotation oSelQuote;
		/// <summary>
		/// Working quote that mirrors the grid rows. LoadData adds oSelQuote's masters and lines to
		/// it under the same IDs, add, remove and edit change it, and SaveData writes its contents
		/// back into oSelQuote.
		/// </summary>
		private clsQuotation oListedItems;
		private ArrayList rGlobalData;
		/// <summary>
		/// Value a cell held when editing began, or the sender's text when a header control was
		/// entered; ValidData receives it as the previous value.
		/// </summary>
		private object oPreviousData; // THIS IS USED FOR RECALCULATION
		/// <summary>
		/// IDs of oUnselQuote lines that must not show. LoadData gives no row to a line whose
		/// source line is listed and hides rows whose line or parent line ID is listed, and
		/// SaveData does not throw for a listed line without a row. The setup constructor keeps the
		/// caller's list object, so additions made by GenerateFilter also appear in the caller's
		/// list.
		/// </summary>
		private List<Guid> m_HiddenLineIDs;
        /// <summary>
        /// Row styles: white for odd positions, pale green for even positions and master header
        /// rows, light gray for line rows under master headers.
        /// </summary>
        private DataGridViewCellStyle csOdd;
        private DataGridViewCellStyle csEven;
        private DataGridViewCellStyle csReadOnly;
		
		/// <summary>
		/// Backing field of ReadOnly; when it is true, Cancel closes without the discard prompt.
		/// </summary>
		private bool bReadOnly = false;

		/// <summary>
		/// Set only when the Order button completes successfully; read through Completed.
		/// </summary>
		private bool bCompleted = false;

	    /// <summary>
	    /// Taken from the setup; GenerateForm makes the form read-only when this is set and
	    /// oSelQuote's status is not Prospect.
	    /// </summary>
	    private bool m_ReadOnlyIfOrdered = false;

        /// <summary>
        /// When false, SaveData refuses to save a grid with no rows. The plain constructor sets it
        /// to true, and the setup constructor takes it from the setup.
        /// </summary>
        private bool bSaveWithNoRows = false;

        /// <summary>
        /// Master and line ID pairs of rows removed by the Remove button. SaveData replays them
        /// against oSelQuote with DeleteLine, which removes the whole master when it holds fewer
        /// than two lines.
        /// </summary>
        private List<GuidGuid> m_DeletedLines;
        /// <summary>
        /// Callback run by the two add handlers on each new master (with a null line) and then on
        /// each of its lines (with a null master), before the row is built.
        /// </summary>
        private Action<clsLineItemMaster, clsLineItem> m_dItemStatus;
        /// <summary>
        /// Exposed as ChildQuoteIsDirty; Accept sets it after a save while oSelQuote has Bid
        /// status.
        /// </summary>
        private bool m_bQuoteIsDirty = false;

		/// <summary>
		/// When set, LoadData makes a line's row read-only if the line's LockType is
		/// LockedFromFlatFee.
		/// </summary>
		private bool m_bLockLinesWithLockType = false;
        
        /// <summary>
        /// When set, LoadData adds one header row per master above its line rows, and the edit path
        /// of SaveData writes back only header rows and untagged rows. The setup constructor also
        /// hides the select buttons when it is set.
        /// </summary>
        private bool m_bShowLineItemMaster = false;
        /// <summary>
        /// Applied as ReadOnly to every line row that LoadData adds; the setup constructor gives it
        /// the same value as m_bShowLineItemMaster.
        /// </summary>
        private bool m_bLineItemsAreReadOnly = false;

        #endregion
		/// <summary>
		/// Controls created, named and laid out by InitializeComponent in the designer part of this
		/// class.
		/// </summary>
		private System.Windows.Forms.Panel panelButtons;
		private System.Windows.Forms.Button btnCancel;
		private System.Windows.Forms.Button btnAccept;
		private System.Windows.Forms.Button btnEdit;
		private System.Windows.Forms.Panel panelQuoteInfo;
		private System.Windows.Forms.GroupBox groupBoxQuote;
		private System.Windows.Forms.Panel panelQuoteName;
		private System.Windows.Forms.Label labelIDNumber;
		private System.Windows.Forms.Panel panelLI;
		private System.Windows.Forms.GroupBox groupBoxLI;
        /// <summary>
        /// Grid holding one row per line, plus master header rows when enabled. Only GenerateForm
        /// adds its columns, and the code reads cells by the names columnSelected, columnLIMGuid,
        /// columnLIGuid, columnLIMGuidParent, columnLIGuidParent and columnEdited, so entries of
        /// alSQD must supply those columns.
        /// </summary>
        private System.Windows.Forms.DataGridView dataGridViewLI;
		/// <summary>
		/// Gets one tab page per quote-level entry of alSQD in GenerateForm; it is hidden when
		/// there are none.
		/// </summary>
		private System.Windows.Forms.TabControl tcQuoteData;
		private System.Windows.Forms.Panel panelLIButtons;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanelLIButtons;
		private System.Windows.Forms.Button btnSelectAll;
		private System.Windows.Forms.Button btnSelectNone;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanelButtons;
		private System.Windows.Forms.Button btnOrder;
        private System.Windows.Forms.Button btnAdd;
        private System.Windows.Forms.Button btnRemove;
        private Panel pnlAddBlankReturnLine;
        private Button btnAddBlankReturnLine;
        private Panel pnlTemplateOptions;
        private Button btnTemplateOptions;


        /// <summary>
        /// Base constructor: wires help, sets the default captions and button visibility, creates
        /// the working quote, the lists and the row styles, and seeds alSQD with six entries that
        /// every form keeps. Used alone, it leaves oUnselQuote null and oSelQuote an empty quote,
        /// which GenerateForm treats as the fully customized case.
        /// </summary>
        public FormLISelect(AProgrammingPoints programmingPoints,
		                    ZALDETIA.ApplicationObject.clsApplicationObject appObject)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
            // Requests the caption help button; with the provider's keyword and Topic navigator
            // set, help opens that topic for this form.
            hpHelpProvider = new HelpProvider();
            HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

			m_oProgrammingPoints = programmingPoints;
			oAppObject = appObject;

			// Defaults for a return dialog; the setup constructor overwrites most of them from its
			// Names and Options arrays.
			Title = "Order Return";
			FormDescription = "Line Items";
			IDNumber = "";
			ShowAddButton = true;
			ShowEditButton = false;

			// No icon unless the icon constructor sets one.
			ShowIcon = false;
			Icon = null;

			ShowQuoteName = false;

			ShowOrderButton = false;
			bCompleted = false;
			// Setting ReadOnly to false only records the flag; it does not enable any button.
			ReadOnly = false;
            // Saving an empty grid is allowed unless a setup says otherwise.
            bSaveWithNoRows = true;
            // Default callback applied to newly added lines; the setup constructor replaces it.
            SetNewItemStatus(ProgrammingPoints.FormLISelectSetup.LeaveStatus);

			// Initial empty target; the four-argument constructor replaces it with the caller's
			// quote or one derived from the source.
			oSelQuote = new clsQuotation();
			// Fresh working quote; LoadData fills it from oSelQuote.
			oListedItems = new clsQuotation();
			rGlobalData = new ArrayList();

			m_HiddenLineIDs = new List<Guid>();

            m_DeletedLines = new List<GuidGuid>();

            csOdd = new DataGridViewCellStyle();
            csOdd.BackColor = Color.White;

            csReadOnly = new DataGridViewCellStyle();
            csReadOnly.BackColor = Color.LightGray;

            csEven = new DataGridViewCellStyle();
            csEven.BackColor = Color.PaleGreen;

            // SQD entries in display order. GenerateForm creates columns and tab pages in this
            // order, and the setup constructor appends its own entries after these six.
            alSQD = new List<SelectedQuoteData>();
            alSQD.Add(new SQDColSelected(bShowSelected));
            alSQD.Add(new SQDColLIMGuid());
            alSQD.Add(new SQDColLIGuid());
            alSQD.Add(new SQDColLIMGuidParent());
            alSQD.Add(new SQDColLIGuidParent());
            alSQD.Add(new SQDColEdited());
        }

		/// <summary>
		/// Stores both quotes, picks the caption from the first one present, then makes sure both
		/// fields are non-null, so later code can read tax, status and line data from them without
		/// null checks.
		/// </summary>
		public FormLISelect(AProgrammingPoints programmingPoints,
		                    ZALDETIA.ApplicationObject.clsApplicationObject appObject,
		                    clsQuotation oUnselQuote,
		                    clsQuotation oSelQuote
		                   ) : this(programmingPoints, appObject)
		{
			this.oUnselQuote = oUnselQuote;
			this.oSelQuote = oSelQuote;

			if (this.oUnselQuote != null)
			{
				// The caption is the name and the user quote number separated by a space, taken
				// from the source quote when one is given.
				IDNumber = oUnselQuote.QuotationName + " " + oUnselQuote.UserQuoteNumber;
			}
			else if (oSelQuote != null)
			{
				IDNumber = oSelQuote.QuotationName + " " + oSelQuote.UserQuoteNumber;
			}
			else
			{
				// With neither quote given, the caption falls back to the Unassigned resource
				// string.
				IDNumber = CommonLibraryResources.Strings.Unassigned;
			}

			// With both quotes missing, empty quotes are created, and the source gets Guid.Empty
			// as its ID.
			if (oSelQuote == null && oUnselQuote == null)
			{
				this.oUnselQuote = new clsQuotation();
				this.oUnselQuote.QuotationID = Guid.Empty;
				this.oSelQuote = new clsQuotation();
			}
			else if (oSelQuote != null && oUnselQuote == null)
			{
				// With a target but no source, an empty source quote is created, so source lookups
				// simply find nothing.
				this.oUnselQuote = new clsQuotation();
				this.oUnselQuote.QuotationID = Guid.Empty;
			}
			else if (oSelQuote == null || oUnselQuote == null)
			{
				// With only the source given, the target is built from it with Prospect status, no
				// parent or child quotes and no user quote number.
				if (oSelQuote == null && oUnselQuote != null)
				{
					this.oSelQuote = new clsQuotation(oUnselQuote);
					this.oSelQuote.Status = QuoteStatus.Prospect;
					this.oSelQuote.ChildQuotes.Clear();
					this.oSelQuote.ParentQuotes.Clear();
					this.oSelQuote.UserQuoteNumber = null;
					this.oSelQuote.Status = QuoteStatus.Prospect;
				}
			}

			// The working quote takes the target's Tax3, Tax4 and ClientTaxCodeID. This runs after
			// the branches above, so oSelQuote is never null here.
			oListedItems.Tax3 = this.oSelQuote.Tax3;
			oListedItems.Tax4 = this.oSelQuote.Tax4;
			oListedItems.ClientTaxCodeID = this.oSelQuote.ClientTaxCodeID;
		}

		/// <summary>
		/// Same as the four-argument constructor, but shows the given icon in the caption.
		/// </summary>
		public FormLISelect(AProgrammingPoints programmingPoints,
		                    ZALDETIA.ApplicationObject.clsApplicationObject appObject,
		                    clsQuotation oUnselQuote,
		                    clsQuotation oSelQuote,
		                    Icon oIcon
		                   ) : this(programmingPoints, appObject, oUnselQuote, oSelQuote)
		{
			this.Icon = oIcon;
			ShowIcon = true;
		}

		/// <summary>
		/// Setup constructor: runs the four-argument constructor, then applies the setup's hidden
		/// lines, extra SQD entries, captions, button options, line filter, new-line status
		/// callback, and read-only and save rules.
		/// </summary>
		public FormLISelect(AProgrammingPoints programmingPoints,
		                    ZALDETIA.ApplicationObject.clsApplicationObject appObject,
		                    clsQuotation oUnselQuote,
		                    clsQuotation oSelQuote,
		                    List<Guid> HiddenLineIDs,
		                    FormLISelectSetup oSetup
		                   ) : this(programmingPoints, appObject, oUnselQuote, oSelQuote)
		{
			// The caller's list object is kept rather than replaced, so GenerateFilter below adds
			// to that same list.
			m_HiddenLineIDs = HiddenLineIDs;
			if(HiddenLineIDs == null)
			{
				m_HiddenLineIDs = new List<Guid>();
			}

			// Setup entries come after the six default entries, so their columns and tabs follow
			// them.
			foreach(SelectedQuoteData ssqd in oSetup.SQDs)
			{
				alSQD.Add(ssqd);
			}

			// Names[0] is the title and Names[1] the grid caption. Names[2] replaces the ID
			// caption only when it is non-empty, so Names must hold at least three items.
			Title = oSetup.Names[0];
			FormDescription = oSetup.Names[1];
			string s = oSetup.Names[2];
			if(s != null && s.Length != 0)
			{
				IDNumber = s;
			}

			// Option indexes: 0 Add, 1 Edit, 2 Remove, 3 selected column, 4 quote name, 5 Order, 6
			// blank return line, 7 template options. The array needs at least eight items.
			ShowAddButton = oSetup.Options[0];
            ShowRemoveButton = oSetup.Options[2];
            ShowEditButton =  oSetup.Options[1];

			ShowSelectedCheckBox = oSetup.Options[3];
			ShowQuoteName = oSetup.Options[4];
            ShowOrderButton = oSetup.Options[5];
            ShowAddBlankReturnLineButton = oSetup.Options[6];
            ShowTemplateOptionsButton = oSetup.Options[7];

            // The button caption is the configured singular template name followed by Options.
            btnTemplateOptions.Text = oAppObject.AppConfig.SystemNameTemplateSingular + " Options";

            // Both flags follow ShowLineItemMaster, so when master header rows are shown, the line
            // rows under them are read-only.
            m_bShowLineItemMaster = oSetup.ShowLineItemMaster;
            m_bLineItemsAreReadOnly = oSetup.ShowLineItemMaster;

            // Without select buttons, their panel is hidden and the grid grows by the panel's
            // height to fill the gap.
            if (oSetup.HideSelectButtons || m_bShowLineItemMaster)
            {
                btnSelectAll.Visible = false;
                btnSelectNone.Visible = false;
                panelLIButtons.Visible = false;
                dataGridViewLI.Height += panelLIButtons.Height;
            }

            // Runs after the hidden list is set and after the quotes were made non-null, so the
            // filter's hits join the list that LoadData will use.
            GenerateFilter(oSetup.LineFilter);
            
			// Replaces the default callback; a null callback would make the add handlers throw
			// when they invoke it.
			SetNewItemStatus(oSetup.NewLineStatus);

			m_ReadOnlyIfOrdered = oSetup.ReadOnlyIfOrdered;

			bSaveWithNoRows = oSetup.SaveWithNoRows;

			m_bLockLinesWithLockType = oSetup.LockLinesWithLockType;
			// For Bid quotes, the select-all, select-none and Remove buttons are hidden whatever
			// the setup options say.
			if (this.oSelQuote.Status == QuoteStatus.Bid)
			{
	            btnSelectAll.Visible = false;
	            btnSelectNone.Visible = false;
				
	            btnRemove.Visible = false;
			}
		}

		// <---------
		#region Private Methods
		
		private void FormLISelect_Load(object sender, System.EventArgs e)
		{
			// INITILIZE
			Cursor.Current = Cursors.WaitCursor;
			// Runs during Load, which ShowDialog raises after GenerateForm has built the columns
			// that LoadData reads by name.
			LoadData();
			Cursor.Current = Cursors.Default;
		}
		#endregion
		// --------->
		public bool ChildQuoteIsDirty
		{
			// Lets the caller learn that Accept saved a Bid-status quote.
			get { return m_bQuoteIsDirty;}
			set { m_bQuoteIsDirty = value;}
		}

		/// <summary>
		/// Hides Form.ShowDialog rather than overriding it, so GenerateForm runs only when the call
		/// goes through a FormLISelect reference. A call through a Form reference would leave the
		/// grid without columns before LoadData.
		/// </summary>
		public new DialogResult ShowDialog()
		{
			GenerateForm();
			return base.ShowDialog();
		}

		public new DialogResult ShowDialog(IWin32Window oOwner)
		{
			GenerateForm();
			return base.ShowDialog(oOwner);
		}

		/// <summary>
		/// Builds tab pages and grid columns from alSQD, sizes the form to them and applies the
		/// read-only-if-ordered rule. Quote-level entries each contribute a data panel shown on its
		/// own tab, and line-level entries contribute columns.
		/// </summary>
		private void GenerateForm()
		{
			int HiddenDataHeight = 0;
			int HiddenDataWidth = 0;

			// Tab pages are cleared first; grid columns are not.
			tcQuoteData.TabPages.Clear();

			//--
			// THIS WILL LOAD UP THE GUI COMPONENTS (TABS, COLUMNS)
			// ACCORDING TO SELECTEDQUOTEDATA.
			// THEN WE CAN LOAD THE DATA AS NORMAL.

			foreach(SelectedQuoteData oSQD in alSQD)
			{
				if(oSQD.Level == SelectedQuoteLevel.Quote)
				{
					// DESIGN TAB TO HIDE
					if(oSQD.DataFieldPanel.Height > HiddenDataHeight)
					{
						// The tallest and widest panels decide the extra height of the quote area
						// and the minimum form width.
						HiddenDataHeight = oSQD.DataFieldPanel.Height;
					}
					if(oSQD.DataFieldPanel.Width > HiddenDataWidth)
					{
						HiddenDataWidth = oSQD.DataFieldPanel.Width;
					}
					// A panel that already has a parent keeps it and gets no new tab. Otherwise a
					// tab page keyed by the panel's Name and captioned with the entry's Name
					// becomes its parent.
					if(oSQD.DataFieldPanel.Parent == null)
					{
						tcQuoteData.TabPages.Add(oSQD.DataFieldPanel.Name, oSQD.Name);
						oSQD.DataFieldPanel.Parent = (Control) tcQuoteData.TabPages[oSQD.DataFieldPanel.Name];
					}
					// DISABLE LEAVE EVENTS FOR POST RECALCULATE DATA
					foreach(Control ctlControl in oSQD.DataFieldPanel.Controls)
					{
						// Every nested control of the panel gets Enter and Leave handlers, so
						// leaving any header field revalidates all entries through Panel_Leave.
						RecursiveControlEvent(ctlControl);
					}
				}
				else if(oSQD.Level == SelectedQuoteLevel.LineItem)
				{
					// DESIGN COLUMN TO HIDE
					foreach(DataGridViewColumn dcColumn in oSQD.cDataField)
					{
						// Header clicks cannot sort, so rows stay in the order that LoadData and
						// the add handlers create them.
						dcColumn.SortMode = DataGridViewColumnSortMode.NotSortable;
						dataGridViewLI.Columns.Add(dcColumn);
					}
				}
			}

			// Quote area height is the name panel plus the tallest data panel; for example, 30
			// plus 120 gives 150 pixels.
			panelQuoteInfo.Height = panelQuoteName.Height + HiddenDataHeight;
			

			// This signifies that the entire thing is customized.
			// plus the rules for using add with selected quote data are very complex
			if(oUnselQuote == null)
			{
				// A null source occurs only with the two-argument constructor, since the
				// four-argument one always creates a source; in that case Add, Remove and Edit are
				// all shown.
				ShowAddButton = true;
				ShowRemoveButton = true;
				ShowEditButton = true;

				#region Hide quantity available column if there is no unselected quote
				if (oUnselQuote == null)
				{
					// If the available quantity column is missing, the resulting exception is
					// swallowed and nothing else changes.
					try
					{
						dataGridViewLI.Columns["columnAvailableQuantity"].Visible = false;
					}
					catch
					{}
				}
				#endregion
			}

			#region Rig empty oSelQuote quote for entry - related to above changes to oUnselQuote on new Quote
				// Makes sure a target quote exists before the status check below.
				if (oSelQuote == null)
				{
					oSelQuote = new clsQuotation();
				}
			#endregion

			// With no quote-level tabs, the tab control is hidden and the quote area shrinks to a
			// fixed 40 pixels.
			if (tcQuoteData.TabPages.Count <= 0)
			{
				tcQuoteData.Visible = false;
				panelQuoteInfo.Height = 40;
			}

			// Form height is the sum of the three stacked panels; width only grows, up to the
			// widest data panel.
			Height = panelLI.Height + panelQuoteInfo.Height + panelButtons.Height;
			if(HiddenDataWidth > Width)
			{
				Width = HiddenDataWidth;
			}
			
			// When the setup asks for it, any status other than Prospect disables Order and,
			// through ReadOnly, also Add, Edit, Remove and Accept.
			if(m_ReadOnlyIfOrdered && oSelQuote.Status != QuoteStatus.Prospect)
			{
				btnOrder.Enabled = false;
				ReadOnly = true;
			}

			// Initial focus goes to Cancel, so pressing Space activates Cancel rather than a
			// saving button.
			btnCancel.Focus();
		}

		/// <summary>
		/// Caption text of the form.
		/// </summary>
		public string Title
		{
			get
			{
				return Text;
			}
			set
			{
				Text = value;
			}
		}
		/// <summary>
		/// Caption of the line item group box.
		/// </summary>
		public string FormDescription
		{
			get
			{
				return groupBoxLI.Text;
			}
			set
			{
				groupBoxLI.Text = value;
			}
		}
		/// <summary>
		/// Text of the ID label; it also serves as the caption of this form's message boxes.
		/// </summary>
		public string IDNumber
		{
			get
			{
				return labelIDNumber.Text;
			}
			set
			{
				labelIDNumber.Text = value;
			}
		}

		/// <summary>
		/// The target quote; after an OK result it holds the saved lines, because SaveData changes
		/// it in place.
		/// </summary>
		public clsQuotation SelQuote 
		{
			get
			{
                return oSelQuote;
			}
		}
		/// <summary>
		/// The source quote, or the empty quote created for it when none was given.
		/// </summary>
		public clsQuotation UnselQuote
		{
			get
			{
				return oUnselQuote;
			}
		}

        /// <summary>
        /// Visibility of the SQDColSelected column, matched by exact type. The getter reports the
        /// first such entry and returns false when there is none; the setter applies to every such
        /// entry.
        /// </summary>
        public bool ShowSelectedCheckBox
        {
            get
            {
                foreach (SelectedQuoteData sqd in alSQD)
                {
                    if (sqd.GetType() == typeof(SQDColSelected))
                    {
                        return sqd.DataFieldColumn.Visible;
                    }
                }
                return false;
            }
            set
            {
                foreach (SelectedQuoteData sqd in alSQD)
                {
                    if (sqd.GetType() == typeof(SQDColSelected))
                    {
                        sqd.DataFieldColumn.Visible = value;
                    }
                }
            }
        }

        /// <summary>
        /// These visibility properties map directly onto the designer buttons; the last two toggle
        /// the panels that hold their buttons.
        /// </summary>
        public bool ShowAddButton
		{
			get
			{
				return btnAdd.Visible;
			}
			set
			{
				btnAdd.Visible = value;
			}
		}
        public bool ShowRemoveButton
        {
            get
            {
                return btnRemove.Visible;
            }
            set
            {
                btnRemove.Visible = value;
            }
        }
        public bool ShowEditButton
		{
			get
			{
				return btnEdit.Visible;
			}
			set
			{
				btnEdit.Visible = value;
			}
		}
		public bool ShowQuoteName
		{
			get
			{
				return panelQuoteName.Visible;
			}
			set
			{
				panelQuoteName.Visible = value;
			}
		}
		public bool ShowOrderButton
		{
			get
			{
				return btnOrder.Visible;
			}
			set
			{
				btnOrder.Visible = value;
			}
        }
        public bool ShowAddBlankReturnLineButton
        {
            get
            {
                return pnlAddBlankReturnLine.Visible;
            }
            set
            {
                pnlAddBlankReturnLine.Visible = value;
            }
        }

        public bool ShowTemplateOptionsButton
        {
            get
            {
                return pnlTemplateOptions.Visible;
            }
            set
            {
                pnlTemplateOptions.Visible = value;
            }
        }
        /// <summary>
        /// Setting true disables Add, Edit, Remove, Accept and Order and makes Cancel skip its
        /// prompt. Setting false afterwards records the flag but leaves the buttons disabled.
        /// </summary>
        public bool ReadOnly
        {
			get
			{
				return bReadOnly;
			}
			set
			{
				bReadOnly = value;
				if(bReadOnly)
				{
					btnAdd.Enabled = false;
                    btnEdit.Enabled = false;
                    btnRemove.Enabled = false;
					btnAccept.Enabled = false;
					btnOrder.Enabled = false;
				}
			}
		}

		/// <summary>
		/// True only after the Order button closed the dialog.
		/// </summary>
		public bool Completed
		{
			get
			{
				return bCompleted;
			}
		}
		
		// ----- Handle Buttons -----
		private void btnCancel_Click(object sender, System.EventArgs e)
		{
			// Asks before discarding only on editable forms with pending changes, and answering No
			// leaves the dialog open. Because LoadData leaves bDirty set, the question appears on
			// every cancel until a save has run, for example a save made by an Order attempt that
			// then failed its quantity check.
			if((bDirty || bNewItemCount) && !bReadOnly)
			{
				if(ZALDETIABox.Show(CenterpointResources.Strings.YourChangesWillBeDiscardedContinue, IDNumber, MessageBoxButtons.YesNo) == DialogResult.Yes)
				{
					DialogResult = DialogResult.Cancel;
				}
			}
			else
			{
				DialogResult = DialogResult.Cancel;
			}
		}
		/// <summary>
		/// Runs the configurator through NewItem to add masters to the working quote. Every working
		/// master that has no row yet then gets a new row tagged CUSTOMLINE, filled and validated
		/// by all SQD entries.
		/// </summary>
		private void btnAdd_Click(object sender, System.EventArgs e)
		{
			if(NewItem(oListedItems))
			{
				bNewItemCount = true;
				Cursor.Current = Cursors.WaitCursor;
				foreach(clsLineItemMaster oLineItemMaster in oListedItems.LineItemMasters)
				{
					// A null master ends the whole handler here, before the grid is restyled and
					// the cursor restored.
					if(oLineItemMaster == null)
						return;
					// Masters that already have a row, matched by master ID or parent master ID,
					// are left untouched, so only newly configured ones get rows.
					if(FindRowLIM(oLineItemMaster.LineItemMasterID) == null)
					{
						// The status callback sees the master first and then each line, before any
						// row values are read from them.
						m_dItemStatus(oLineItemMaster, null);
						foreach(clsLineItem oLineItem in oLineItemMaster.LineItems)
						{
							m_dItemStatus(null, oLineItem);
						}

						bDirty = true;

						// WILL BECOME THIS!
						oLineItemMaster.SourceLineItemMaster = Guid.Empty;

						// CREATE NEW GRID STYLE
						int iCellNumber = this.dataGridViewLI.Rows.Add();
						DataGridViewRow dgvCells = dataGridViewLI.Rows[iCellNumber];
						// The CUSTOMLINE tag marks a row created in this dialog rather than loaded
						// from oSelQuote; SaveData's edit path tests the tag.
						dgvCells.Tag = SelectedQuoteDatLineTypes.CUSTOMLINE;

						// FILL GRID STYLE
						foreach(SelectedQuoteData oSQD in alSQD)
						{
							// Each entry loads the master and then each line into the same row;
							// each line's SourceLineItem is cleared first, so it has no source
							// line either.
							oSQD.LoadData(dgvCells, oLineItemMaster, oLineItemMaster, SQDLoadCondition.FORNEWLINES);

							foreach(clsLineItem oLineItem in oLineItemMaster.LineItems)
							{
								oLineItem.SourceLineItem = Guid.Empty;
								oSQD.LoadData(dgvCells, oLineItem, oLineItem, SQDLoadCondition.FORNEWLINES);
							}
						}

						// RECALCULATE ITEMS AFTER ALL DATA LOADED
						foreach(SelectedQuoteData oSQD in alSQD)
						{
							// Failures here are ignored. The row is revalidated once per line of
							// the master, and then every entry validates the whole grid, so totals
							// include the new row.
							bool bTemp = false;
							foreach(Object o in oLineItemMaster.LineItems)
							{
								oSQD.ValidData(dgvCells, null, ref bTemp, false);
							}
							oSQD.ValidData(dataGridViewLI, null, ref bTemp, false);
						}
					}
				}

				// Restyles all rows so the new ones follow the visible-row alternation.
				UpdateGridView();

				Cursor.Current = Cursors.Default;
			}
		}

        /// <summary>
        /// Same steps as Add, for a return line without a source. The master is marked ReturnAll,
        /// and each line's reference item and order numbers are set to the text 0 instead of the
        /// source references that LoadData builds.
        /// </summary>
        private void btnAddBlankReturnLine_Click(object sender, EventArgs e)
        {
            if (NewItem(oListedItems))
            {
                bNewItemCount = true;
                Cursor.Current = Cursors.WaitCursor;
                foreach (clsLineItemMaster oLineItemMaster in oListedItems.LineItemMasters)
                {
                    if (oLineItemMaster == null)
                        return;
                    if (FindRowLIM(oLineItemMaster.LineItemMasterID) == null)
                    {
                        m_dItemStatus(oLineItemMaster, null);
                        foreach (clsLineItem oLineItem in oLineItemMaster.LineItems)
                        {
                            m_dItemStatus(null, oLineItem);
                        }

                        bDirty = true;

                        // WILL BECOME THIS!
                        oLineItemMaster.SourceLineItemMaster = Guid.Empty;
                        // ReturnAll sets the new master's return type; plain Add leaves it as the
                        // configurator set it.
                        oLineItemMaster.ReturnLIM = ReturnLIMTypes.ReturnAll ;
                        // CREATE NEW GRID STYLE
                        int iCellNumber = this.dataGridViewLI.Rows.Add();
                        DataGridViewRow dgvCells = dataGridViewLI.Rows[iCellNumber];
                        dgvCells.Tag = SelectedQuoteDatLineTypes.CUSTOMLINE;

                        // FILL GRID STYLE
                        foreach (SelectedQuoteData oSQD in alSQD)
                        {
                            oSQD.LoadData(dgvCells, oLineItemMaster, oLineItemMaster, SQDLoadCondition.FORNEWLINES);

                            foreach (clsLineItem oLineItem in oLineItemMaster.LineItems)
                            {
                                oLineItem.SourceLineItem = Guid.Empty;
                                // The reference numbers get 0 because there is no source line to
                                // take them from.
                                oLineItem.RefItemNum = "0";
                                oLineItem.RefOrderNum = "0";
                                oSQD.LoadData(dgvCells, oLineItem, oLineItem, SQDLoadCondition.FORNEWLINES);
                            }
                        }

                        // RECALCULATE ITEMS AFTER ALL DATA LOADED
                        foreach (SelectedQuoteData oSQD in alSQD)
                        {
                            bool bTemp = false;
                            foreach (Object o in oLineItemMaster.LineItems)
                            {
                                oSQD.ValidData(dgvCells, null, ref bTemp, false);
                            }
                            oSQD.ValidData(dataGridViewLI, null, ref bTemp, false);
                        }
                        //It is a new item, refreshing the props isn't needed, since we just defaulted them.
                    }
                }
                UpdateGridView();
                Cursor.Current = Cursors.Default;
            }
        }

        /// <summary>
        /// For each selected cell, finds the row that contains it, removes the row's line from the
        /// working quote, records the ID pair for SaveData and drops the row. It then refreshes
        /// line numbers and revalidates the grid.
        /// </summary>
        private void btnRemove_Click(object sender, System.EventArgs e)
        {
            foreach (DataGridViewCell dgvCell in dataGridViewLI.SelectedCells)
            {
                // Both flags are set once per selected cell, so any selection sends the next save
                // down the add path, which rewrites all listed masters and lines.
                bDirty = true;
                bNewItemCount = true;
                foreach (DataGridViewRow dvrRow in dataGridViewLI.Rows)
                {
                    foreach (DataGridViewCell dgvCellB in dvrRow.Cells)
                    {
                        // Cells are compared with Equals to find the owning row; the row's master
                        // and line ID cells must hold Guid values.
                        if (dgvCell.Equals(dgvCellB))
                        {
                            Guid LIMGuid = (Guid)dvrRow.Cells["columnLIMGuid"].Value;
                            Guid LIGuid = (Guid)dvrRow.Cells["columnLIGuid"].Value;
                            // Removing from oListedItems now keeps later lookups in step with the
                            // grid; oSelQuote changes only when SaveData replays m_DeletedLines.
                            DeleteLine(oListedItems, LIMGuid, LIGuid);
                            GuidGuid gg = new GuidGuid();
                            gg.Guid1 = LIMGuid;
                            gg.Guid2 = LIGuid;
                            m_DeletedLines.Add(gg);
                            dataGridViewLI.Rows.Remove(dvrRow);
                        }
                    }
                }
            }

            // ----- Recalculate numbers -----
            foreach (SelectedQuoteData sqd in alSQD)
            {
                // Only entries of exactly type SQDColLineNumber reload, with ONLYUPDATESAVAILABLE,
                // so the remaining rows show the numbers that ResetLineItemMasterNumber gave their
                // masters after a whole master was removed.
                if (sqd.GetType() == typeof(SQDColLineNumber))
                {
                    foreach (DataGridViewRow dvrRow in dataGridViewLI.Rows)
                    {
                        clsLineItemMaster oLIM = FindLIM(oListedItems, (Guid)dvrRow.Cells["columnLIMGuid"].Value);
                        clsLineItem oLI = FindLI(oListedItems, (Guid)dvrRow.Cells["columnLIGuid"].Value);

                        sqd.LoadData(dvrRow, oLIM, oLIM, SQDLoadCondition.ONLYUPDATESAVAILABLE);
                        sqd.LoadData(dvrRow, oLI, oLI, SQDLoadCondition.ONLYUPDATESAVAILABLE);
                    }
                }
            }

            // Grid-level validation runs afterwards so totals drop the removed rows; its results
            // are ignored.
            foreach (SelectedQuoteData sqd in alSQD)
            {
                bool bOut = false;
                sqd.ValidData(dataGridViewLI, null, ref bOut, false);
            }

            UpdateGridView();
        }

		/// <summary>
		/// Removes one line from a quote by IDs. Empty IDs, a null quote or an unknown master do
		/// nothing. A master with fewer than two lines is removed whole and the quote's masters are
		/// renumbered: removing from a master with one line drops the master, while a master with
		/// three lines keeps two. An unknown line in a larger master is ignored.
		/// </summary>
		private void DeleteLine(clsQuotation oQuote, Guid gLIM, Guid gLI)
		{
			if(oQuote == null || gLIM == Guid.Empty || gLI == Guid.Empty)
				return;

			clsLineItemMaster oLIM = FindLIM(oQuote, gLIM);
			if(oLIM == null) 
				return;

			if(oLIM.LineItemCount() < 2)
			{
				oQuote.LineItemMasters.Remove(oLIM);
                oQuote.ResetLineItemMasterNumber();
			}
			else
			{
				clsLineItem oLI = FindLI(oLIM, gLI);
				if(oLI != null)
				{
					oLIM.LineItems.Remove(oLI);
				}
			}
		}

		/// <summary>
		/// Edits the line of the single row that holds every selected cell. The configurator
		/// changes it in the working quote through EditItem, then the row is marked edited and
		/// refreshed from the master and its lines. Nothing happens without a selection, and cells
		/// from two rows show a message instead.
		/// </summary>
		private void btnEdit_Click(object sender, System.EventArgs e)
		{
			DataGridViewSelectedCellCollection cCheck = dataGridViewLI.SelectedCells;
			DataGridViewCell dgvFirst;
			if(cCheck.Count > 0)
			{
				dgvFirst = cCheck[0];
			}
			else
			{
				return;
			}

			// Every selected cell must share the first cell's row; the first mismatch shows the
			// message and stops.
			for(int i = 0; i < cCheck.Count; i++)
			{
				if(dgvFirst.RowIndex != cCheck[i].RowIndex)
				{
					ZALDETIABox.Show(CenterpointResources.Strings.OnlyOneItemCanBeChangedAtATime,
						IDNumber, MessageBoxButtons.OK);
					return;
				}
			}		

			Guid gLIM = (Guid) dataGridViewLI.Rows[dgvFirst.RowIndex].Cells["columnLIMGuid"].Value;
            Guid gLI = (Guid)dataGridViewLI.Rows[dgvFirst.RowIndex].Cells["columnLIGuid"].Value;
		
			clsLineItemMaster oLIM = null;
			clsLineItem oLI = null;
			oLIM = FindLIM(oListedItems, gLIM);
			if(oLIM != null)
			{
				// FindLI on the quote searches all masters, so the line is found even when it sits
				// under a different master than the row's.
				oLI = FindLI(oListedItems, gLI);
				if(oLI != null)
				{
                    // The IDs are captured before EditItem and written back after it, so the
                    // objects keep the IDs that the row and oSelQuote use even if the edit
                    // assigned new ones.
                    Guid gLIMOldID = oLIM.LineItemMasterID;
                    Guid gLIOldID = oLI.LineItemID;

					if(EditItem(oListedItems, oLIM, oLI))
					{
                        oLIM.LineItemMasterID = gLIMOldID;
                        oLI.LineItemID = gLIOldID;

						// Looked up again so the refresh uses whatever master and line the working
						// quote now holds under the original IDs.
						oLIM = FindLIM(oListedItems, gLIM);
						oLI = FindLI(oListedItems, gLI);

		                bDirty = true;
						// Sending the next save down the add path copies the edited lines into
						// oSelQuote.
						bNewItemCount = true;

		                DataGridViewRow dvrTemp = dataGridViewLI.Rows[dgvFirst.RowIndex];
                        // THE PRICE MAY HAVE CHANGED!
                        foreach (SelectedQuoteData sqd in alSQD)
		                {
		                    // The edited flag tells SaveData to apply its quantity rule to this
		                    // row.
		                    if (sqd.GetType() == typeof (SQDColEdited))
		                    {
		                        dvrTemp.Cells[sqd.DataFieldColumn.Name].Value = true;
		                    }
		                    // Every entry except the available quantity reloads from the master
		                    // and each of its lines with ONLYUPDATESAVAILABLE, so the available
		                    // quantity keeps its earlier value.
		                    if (sqd.GetType() != typeof (SQDColAvailableQuantity))
		                    {
		                        sqd.LoadData(dvrTemp, oLIM, oLIM, SQDLoadCondition.ONLYUPDATESAVAILABLE);
		                        //aka UpdateSetableFields

		                        
		                        foreach (clsLineItem oTempLI in oLIM)
		                        {
		                            sqd.LoadData(dvrTemp, oTempLI, oTempLI, SQDLoadCondition.ONLYUPDATESAVAILABLE);
		                        }
		                    }

		                    // Row and grid revalidation after the reload; the results are ignored.
		                    bool bTemp = false;
		                    sqd.ValidData(dvrTemp, null, ref bTemp, false);
		                    sqd.ValidData(dataGridViewLI, null, ref bTemp, false);
		                }
		            }
				}
				else
				{
					return;
				}
			}
			else
			{
				return;
			}
		}

		/// <summary>
		/// Saves when there are unsaved changes and closes with OK only when the save succeeded; a
		/// failed save leaves the dialog open after its message. A save on a Bid quote also sets
		/// ChildQuoteIsDirty.
		/// </summary>
		private void btnAccept_Click(object sender, System.EventArgs e)
		{
			Cursor.Current = Cursors.WaitCursor;

			bool bRetVal = true;
			if(bDirty)
			{
				bRetVal = SaveData();
				if (oSelQuote.Status == QuoteStatus.Bid)
				{
					m_bQuoteIsDirty = true;
				}
			}

			Cursor.Current = Cursors.Default;

			if(bRetVal)
			{
				DialogResult = DialogResult.OK;
			}
		}

		/// <summary>
		/// Completing requires a successful save, at least one master after saving, and a nonzero
		/// sum of line quantities. Quantities of 2 and -2 sum to 0 and are rejected.
		/// </summary>
		private void btnOrder_Click(object sender, System.EventArgs e)
		{
			// The save below runs regardless of bDirty; a failed save returns without any further
			// message.
			bool bQuickOrderSuccess = true;
			// SAVE ANY DATA THAT HAS CHANGED
			if(SaveData() == false)
			{
				return;
			}
			if(oSelQuote.LineItemMasters.Count == 0)
			{
				bQuickOrderSuccess = false;
			}
			// VERIFY QUANTITIES MORE THAN ZERO
			float f = 0;
			// Sums the quantities of every line of every master of the saved target; for example,
			// lines of 1, 2 and 0 give 3 and pass.
			foreach(Object o in oSelQuote.LineItemMasters)
			{
				foreach (clsLineItem oLI in (clsLineItemMaster)o)
				{
					f += oLI.Quantity;
				}
			}
			if(f == 0)
			{
				bQuickOrderSuccess = false;
			}
			
			if(bQuickOrderSuccess)
			{
				// On success every line is flagged not to be sent to manufacturing before the
				// dialog closes with Completed true.
				foreach(Object oLIM in oSelQuote.LineItemMasters)
				{
					foreach(clsLineItem LI in ((clsLineItemMaster) oLIM).LineItems)
					{
						LI.SendToManufacturing = false;
					}
				}
				
				bCompleted = true;
				DialogResult = DialogResult.OK;

			}
			else
			{
				MessageBox.Show(CenterpointResources.Strings.SelectAtLeastOneLineBeforeCompleting,
				                CenterpointResources.Strings.Error, MessageBoxButtons.OK);
			}
		}

		/// <summary>
		/// Checks the columnSelected cell of every row, hidden rows included. Each assignment
		/// raises CellValueChanged, which revalidates the row when that column sits at index
		/// SELECTEDCHECKBOX.
		/// </summary>
		private void btnSelectAll_Click(object sender, System.EventArgs e)
		{
			foreach(DataGridViewRow dvrRow in dataGridViewLI.Rows)
			{
				dvrRow.Cells["columnSelected"].Value = true;
			}
		}

		/// <summary>
		/// Clears the same cells, with the same per-row revalidation.
		/// </summary>
		private void btnSelectNone_Click(object sender, System.EventArgs e)
		{
			foreach(DataGridViewRow dvrRow in dataGridViewLI.Rows)
			{
				dvrRow.Cells["columnSelected"].Value = false;
			}
		}

		// ----- Handle Datagrid -----
		private void dataGridViewLI_CellBeginEdit(object sender, DataGridViewCellCancelEventArgs e)
		{
			// Remembers the cell's value before editing so that CellEndEdit can hand it to
			// ValidData.
			oPreviousData = dataGridViewLI.Rows[e.RowIndex].Cells[e.ColumnIndex].Value;
		}
		private void dataGridViewLI_CellEndEdit(object sender, DataGridViewCellEventArgs e)
		{

            // The edited cell is validated by the entry whose column's DisplayIndex equals the
            // edited column index. Valid input marks the form dirty, and invalid input reselects
            // the cell. Quote-level entries then revalidate against the whole grid, after the
            // line-level change is in place.
            DataGridViewRow dvrTemp = dataGridViewLI.Rows[e.RowIndex];
			List<SelectedQuoteData> alTemp = new List<SelectedQuoteData>();

            foreach (SelectedQuoteData sqd in alSQD)
		    {
		        if (sqd.DataFieldColumn != null && sqd.DataFieldColumn.DisplayIndex == e.ColumnIndex)
		        {
		            bool bSuccess = false;
		            if (sqd.ValidData(dvrTemp, oPreviousData, ref bSuccess, false))
		            {
		                bDirty = true;
		            }
		            else
		            {
                        dataGridViewLI.Rows[e.RowIndex].Cells[e.ColumnIndex].Selected = true;
		            }
		        }
		        else if (sqd.Level == SelectedQuoteLevel.Quote)
		        {
		            // Put this off untill so the data has a ChangeCounter
		            alTemp.Add(sqd);
		        }
		    }
		    foreach(SelectedQuoteData oSQD in alTemp)
		    {
		        bool bTemp = false;
		        oSQD.ValidData(dataGridViewLI, null, ref bTemp, false);
		    }
		}

        private void dataGridViewLI_CellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            // Only the selection column, and not the header row at index -1, triggers revalidation
            // of that row by every entry.
            if (e.ColumnIndex == SELECTEDCHECKBOX && e.RowIndex >= 0)
            {
                foreach (SelectedQuoteData sqd in alSQD)
                {
                    bool bTemp = false;
                    sqd.ValidData(dataGridViewLI.Rows[e.RowIndex], null, ref bTemp, false);
                }
            }         
        }

        // ----- Handle MouseClick ------
        // THIS ONLY HANDLES HEADERS - RE(VALIDATION) IS EXPENSIVE
        private void Panel_Enter(object sender, EventArgs e)
        {
            // Header fields have no single cell value, so the entered control's text is kept as
            // the previous value.
            oPreviousData = sender.ToString(); // JUST FOR REF!
        }
        private void Panel_Leave(object sender, EventArgs e)
        {
            // Leaving any header control revalidates each entry that owns a panel against the
            // whole grid and marks the form dirty.
            foreach (SelectedQuoteData sqd in alSQD)
            {
                if (sqd.DataFieldPanel != null)
                {
                    bool bTemp = false;
                    sqd.ValidData(dataGridViewLI, oPreviousData, ref bTemp, false);
                    bDirty = true; // HEADER HAVE CHANGED
                }
            }
        }

        private void dataGridViewLI_CellClick(object sender, DataGridViewCellEventArgs e)
		{
			// Clicks on the header row, index -1, are ignored.
			if(e.RowIndex < 0)
			{
				return;
			}
			DataGridViewRow dvrTemp = dataGridViewLI.Rows[e.RowIndex];
			
			foreach(SelectedQuoteData sqd in alSQD)
			{
			    // The entry whose column is displayed at the clicked index gets the click,
			    // together with both quotes.
			    if (sqd.DataFieldColumn != null && sqd.DataFieldColumn.DisplayIndex == e.ColumnIndex)
			    {
			        sqd.IsClicked(this, dvrTemp, UnselQuote,SelQuote);
			    }
			}
		}

		// Occs when we click out of a column
		private void RecursiveControlEvent(Control control)
		{
			// Depth first: the control and each of its descendants get both handlers.
			control.Enter += new EventHandler(Panel_Enter);
			control.Leave += new EventHandler(Panel_Leave);
			foreach(Control ctlChildControl in control.Controls)
			{
				RecursiveControlEvent(ctlChildControl);
			}
		}

		/// <summary>
		/// Validates every row and then the grid, and writes the grid into oSelQuote: quantities of
		/// edited rows, recorded deletions, then either every listed master and line (add path) or
		/// each existing row (edit path), and finally the quote-level fields. When validation fails
		/// it returns false before writing, with a message unless the failing entry already
		/// reported.
		/// </summary>
		private bool SaveData()
		{
			// Refuses an empty grid unless bSaveWithNoRows allows it.
			if(!bSaveWithNoRows && dataGridViewLI.Rows.Count == 0)
			{
				ZALDETIABox.Show(CenterpointResources.Strings.YouMustHaveAtLeastOneLineItemInOrderToSave,
					CenterpointResources.Strings.NothingToSave, MessageBoxButtons.OK);
				return false;
			}

			// VALIDATE
			bool bTemp = false;

            // bValid stops both loops at the first failure.
            bool bValid = true;
			int k = 0;
            for (int j = 0; bValid && j < dataGridViewLI.Rows.Count; j++)
            {
                for (k = 0; bValid && k < alSQD.Count; k++)
                {
                    bValid = bValid && alSQD[k].ValidData(dataGridViewLI.Rows[j], null, ref bTemp, true);
                }
                // The inner loop has already moved k past the failing entry, so k-1 names it: if
                // entry 3 fails, the loop leaves with k at 4 and the message uses alSQD[3]. On
                // success k goes back to 0.
                k = bValid ? 0 : k - 1;
            }
            if (!bValid)
            {
                // bTemp true means the entry has already told the user; otherwise a generic
                // required message names the entry, with asterisks stripped.
                if (!bTemp)
                {
                    ZALDETIABox.Show(CenterpointResources.Strings.Column + alSQD[k].Name.Replace("*", "") +
                                CenterpointResources.Strings.IsRequired, IDNumber, MessageBoxButtons.OK);
                }
				return false;
			}

            // We just want to send the last break to the user.
            for (k = 0; bValid && k < alSQD.Count; k++)
                bValid = bValid && alSQD[k].ValidData(dataGridViewLI, null, ref bTemp, true);

            // Same index recovery for the grid-level pass.
            k = bValid ? 0 : k - 1;
            if (!bValid)
            {
                if (!bTemp)
                {
                    ZALDETIABox.Show(CenterpointResources.Strings.SomeInformationRequiredIn + alSQD[k].Name +
                                CenterpointResources.Strings.IsInvalid, IDNumber, MessageBoxButtons.OK);
                }
                return false;
            }

			// THE FORLOOP IS TO SEE IF THE NUMBER IN NEW ITEM COUNT HAS CHANGED.
			// THIS DOESN'T WORK WITH DELETED ITEMS BECAUSE #'S GET JUMBLED.
			
			#region Update Local Quote Prices From Unselected Quote
			foreach(DataGridViewRow dvrRow in dataGridViewLI.Rows)
			{
				// For rows marked edited, the listed line and its master take the quantity that
				// the same master and line IDs hold in oUnselQuote, and then in oSelQuote, so the
				// target's quantity wins when both hold the line. SetLineItemQuantity forces the
				// line itself and passes the value to its screen child lines.
				if((bool)dvrRow.Cells["columnEdited"].Value)
				{
					clsLineItemMaster oLIM = FindLIM(oListedItems, (Guid)dvrRow.Cells["columnLIMGuid"].Value);//Selected item's LIM.						
					clsLineItem oLI = FindLI(oListedItems, (Guid)dvrRow.Cells["columnLIGuid"].Value);
					clsLineItemMaster oSourceLIM = FindLIM(oUnselQuote, (Guid)dvrRow.Cells["columnLIMGuid"].Value);//Source LIM.
					clsLineItem oSourceLI = null; //Source LI
					if(oSourceLIM != null)
					{
						oSourceLI = FindLI(oSourceLIM, (Guid)dvrRow.Cells["columnLIGuid"].Value);
						if(oSourceLI != null && oLI != null)
						{
							oLI = FindLI(oListedItems, (Guid)dvrRow.Cells["columnLIGuid"].Value);
							SetLineItemQuantity(oLI, oSourceLI.Quantity, true);
							oSourceLI = oLI;
						}
						if(oSourceLI != null) oLIM.Quantity = oSourceLI.Quantity;
						oSourceLIM = oLIM;
					}
					oLIM = FindLIM(oListedItems, (Guid)dvrRow.Cells["columnLIMGuid"].Value);//Selected item's LIM.						
					oSourceLIM = FindLIM(oSelQuote, (Guid)dvrRow.Cells["columnLIMGuid"].Value);//Source LIM.
					if(oSourceLIM != null)
					{
						oSourceLI = FindLI(oSourceLIM, (Guid)dvrRow.Cells["columnLIGuid"].Value);
						if(oSourceLI != null && oLI != null)
						{
							oLI = FindLI(oListedItems, (Guid)dvrRow.Cells["columnLIGuid"].Value);
							SetLineItemQuantity(oLI, oSourceLI.Quantity, true);
							oSourceLI = oLI;
						}
						if(oSourceLI != null) oLIM.Quantity = oSourceLI.Quantity;
						oSourceLIM = oLIM;
					}
				}
			}
			#endregion

			#region Delete Items from oQuote

			// Deletions recorded by Remove now reach the target; pairs whose master is not in
			// oSelQuote, such as lines added and removed in this session, do nothing.
			foreach(GuidGuid gg in m_DeletedLines)
            {
                DeleteLine(oSelQuote, gg.Guid1, gg.Guid2);
            }
			#endregion

            // ADD
			if(bNewItemCount)
			{
				// Add path: every working master is matched in oSelQuote by ID, or added as a new
				// master built from it with the same ID, and its source master is looked up in
				// oUnselQuote by SourceLineItemMaster.
				foreach(clsLineItemMaster oLIM in oListedItems)
				{
					// SAVE ALL NEW LINE ITEM MASTERS TO oQuote (STILL)
					clsLineItemMaster oTempLIM = FindLIM(oSelQuote, oLIM.LineItemMasterID);
					if(oTempLIM == null)
					{
						oTempLIM = new clsLineItemMaster(oLIM);
                        oTempLIM.LineItemMasterID = oLIM.LineItemMasterID;                        
						oSelQuote.LineItemMasters.Add(oTempLIM);
					}
					// SAVE ALL NEW LINE ITEMS TO oQuote'S LINE ITEM MASTER
					clsLineItemMaster oSourceLIM = null;
					if(oUnselQuote != null)
					{
						oSourceLIM = FindLIM(oUnselQuote, oTempLIM.SourceLineItemMaster);
					}
					foreach(clsLineItem oLI in oLIM.LineItems)
					{
						// Every listed line that is not hidden must have a grid row. A missing one throws.
						DataGridViewRow dvrRow = FindRowLI(oLI.LineItemID);

						// A line with a row gets a matching line in the target, built from it with
						// the same ID when missing, and each entry saves first the master level
						// and then the line level from that row.
						if(dvrRow != null)
						{
							clsLineItem oTempLI = FindLI(oTempLIM, oLI.LineItemID);
							if(oTempLI == null)
							{
								oTempLI = new clsLineItem(oLI);
                                oTempLI.LineItemID = oLI.LineItemID;
								oTempLIM.AddLineItem(oTempLI);
							}

							clsLineItem oSourceLI = null;
							if(oSourceLIM != null)
							{
                                oSourceLI = FindLI(oSourceLIM, oTempLI.SourceLineItem);
							}
							foreach(SelectedQuoteData sqd in alSQD)
							{
								sqd.SaveData(dvrRow, oSourceLIM, oTempLIM);

								// SAVE ALL NEW LINE ITEMS TO oQuote
								sqd.SaveData(dvrRow, oSourceLI, oTempLI);
							}
						}
						else if(!m_HiddenLineIDs.Contains(oLI.SourceLineItem))
						{
							// INVALID DataGridView
							throw new NoNullAllowedException("Corrupted Quote Table.");
						}
					}
				}

			}
			// EDIT
			else
			{
				
				// Edit path: each row writes back into the existing target master that has the
				// row's master ID; a missing master throws.
				foreach(DataGridViewRow dvrRow in dataGridViewLI.Rows)
				{
					clsLineItemMaster oLIM = FindLIM(oSelQuote, (Guid) dvrRow.Cells["columnLIMGuid"].Value);
					clsLineItemMaster oSourceLIM = FindLIM(oUnselQuote, oLIM.SourceLineItemMaster);
					if(oLIM == null)
					{
						throw new NoNullAllowedException("Corrupted Item List");
					}

					// With master headers shown, only header rows and untagged rows are written,
					// since the line rows under them are read-only (both settings come from the
					// same setup value).
					if(!m_bShowLineItemMaster || dvrRow.Tag == null ||  (SelectedQuoteDatLineTypes)dvrRow.Tag == SelectedQuoteDatLineTypes.LineItemMaster)
					{
						clsLineItem oLI = null;
						clsLineItem oSourceLI = null;
	
						// Tagged line rows also write their line, found by the row's line ID in
						// the target master; a tagged row whose line is missing throws.
						if(dvrRow.Tag != null && (SelectedQuoteDatLineTypes)dvrRow.Tag != SelectedQuoteDatLineTypes.LineItemMaster)
	                    {
	                    	oLI = FindLI(oLIM, (Guid) dvrRow.Cells["columnLIGuid"].Value);
	                    	oSourceLI = FindLI(oSourceLIM, oLI.SourceLineItem);
	                    }

	                    if(dvrRow.Tag != null && (SelectedQuoteDatLineTypes)dvrRow.Tag != SelectedQuoteDatLineTypes.LineItemMaster && oLI == null)
		                {
		                    throw new NoNullAllowedException("Corrupted Item List");
		                }

		                foreach(SelectedQuoteData sqd in alSQD)
		                {
		                    sqd.SaveData(dvrRow, oSourceLIM, oLIM);
		                    if(oLI != null)
		                    {
		                        sqd.SaveData(dvrRow, oSourceLI, oLI);
		                    }	                    
		                }
		            }
				}
			}

			// Quote-level entries copy their header values from the source quote to the target
			// last, after the lines are in place.
			foreach(SelectedQuoteData sqd in alSQD)
			{
				if(sqd.Level == SelectedQuoteLevel.Quote)
				{
					sqd.SaveData(oUnselQuote, oSelQuote);
				}
			}

			// Success clears both flags, so Accept skips saving until something changes and Cancel
			// closes without asking.
			bDirty = false;
			bNewItemCount = false;
			return true;

		}

        /// <summary>
        /// Fills the grid from oSelQuote with one row per line, plus an optional header row per
        /// master, each loaded and validated by every entry. It then lets every entry load from the
        /// grid and both quotes, adds oSelQuote's masters and lines to oListedItems by ID and hides
        /// rows of hidden lines. It always returns true and leaves the form dirty.
        /// </summary>
        private bool LoadData()
        {
            if (oSelQuote != null)
            {
                // SELECTED QUOAE DATA W/ LINEITEMMASTERS
                foreach (clsLineItemMaster oLIM in oSelQuote)
                {
                    bool bRowUsed = false;

                    DataGridViewRow dvrLIM = null;

                    // THESECODE BLOCKS = SPECIAL CASE. DON'T USE IT TO LOAD LINES.
                    if (m_bShowLineItemMaster)
                    {
                        // Header row for the master, styled as an even row and tagged
                        // LineItemMaster; its source master comes from oUnselQuote when the master
                        // records one.
                        clsLineItemMaster oSourceLIM = null;
                        if (oLIM.SourceLineItemMaster != Guid.Empty)
                        {
                            oSourceLIM = FindLIM(oUnselQuote, oLIM.SourceLineItemMaster);
                        }
                        int iCellNumber = this.dataGridViewLI.Rows.Add();
                        dvrLIM = dataGridViewLI.Rows[iCellNumber];
                        dvrLIM.DefaultCellStyle = csEven;
                        dvrLIM.Tag = SelectedQuoteDatLineTypes.LineItemMaster;

                        if (oLIM != null)
                        {
                            foreach (SelectedQuoteData sqd in alSQD)
                            {
                                sqd.LoadData(dvrLIM, oSourceLIM, oLIM, SQDLoadCondition.FORNEWLINES);
                                //aka InitializeNewForm
                            }
                            // The selection column entry loads a second time, after all the
                            // others.
                            foreach (SelectedQuoteData sqd in alSQD)
                            {
                                if (sqd.DataFieldColumn != null
                                    && sqd.DataFieldColumn.Name.Equals("columnSelected"))
                                {
                                    sqd.LoadData(dvrLIM, oSourceLIM, oLIM, SQDLoadCondition.FORNEWLINES);
                                    //aka UpdateSetableFields
                                }
                            }
                            foreach (SelectedQuoteData sqd in alSQD)
                            {
                                sqd.ValidData(dvrLIM, null);
                            }
                        }
                    }
                    // Source master and line are looked up only when the master records a source;
                    // otherwise both stay null and the line always gets a row.
                    foreach (clsLineItem oLI in oLIM)
                    {
                        clsLineItemMaster oSourceLIM = null;
                        clsLineItem oSourceLI = null;
                        if (oLIM.SourceLineItemMaster != Guid.Empty)
                        {
                            oSourceLIM = FindLIM(oUnselQuote, oLIM.SourceLineItemMaster);
                            oSourceLI = FindLI(oSourceLIM, oLI.SourceLineItem);
                        }

                        // A line whose source line is in the hidden list gets no row at all.
                        if (oSourceLI == null || !m_HiddenLineIDs.Contains(oSourceLI.LineItemID))
                        {
                            bRowUsed = true;

                            int iCellNumber = this.dataGridViewLI.Rows.Add();
                            DataGridViewRow dgvCells = dataGridViewLI.Rows[iCellNumber];
                            dgvCells.ReadOnly = m_bLineItemsAreReadOnly;
                            // SOURCELINE marks rows loaded from oSelQuote, including lines without
                            // a source.
                            dgvCells.Tag = SelectedQuoteDatLineTypes.SOURCELINE;

                            if (m_bShowLineItemMaster)
                            {
                                dgvCells.DefaultCellStyle = csReadOnly;
                            }
                            else
                            {
                                // Without headers, rows alternate by index: index 0 white, index 1
                                // pale green, index 2 white.
                                if (iCellNumber%2 == 1)
                                {
                                    dgvCells.DefaultCellStyle = csEven;
                                }
                                else
                                {
                                    dgvCells.DefaultCellStyle = csOdd;
                                }
                            }

                            // FILL GRID STYLE
                            if (oLIM != null || oLI != null)
                            {
                                // For example, a source master displayed as 4 and a source line
                                // numbered 2 give RefItemNum 4-2, with RefOrderNum set to the
                                // source quote's number; both are written onto the target's own
                                // line.
                                if (oSourceLIM != null && oSourceLI != null && oUnselQuote != null)
                                {
                                    // THIS IS THE REF NUMBER - IF THE CUSTOMER SUBSEQUENTLY DISCOUNTINUES ITEM, THE INFORMATION IS STORED IN THE ARCHIVED QUOTE
                                    oLI.RefItemNum = oSourceLIM.NumberForDisplay + "-" + oSourceLI.Number;
                                    oLI.RefOrderNum = oUnselQuote.QuoteNumber;
                                }
                                foreach (SelectedQuoteData sqd in alSQD)
                                {
                                    // For an entry named WOPricing and a manufacturer user, the
                                    // line's adjusted work order pricing is fetched from the
                                    // server before that entry loads.
                                    if (sqd.Name == "WOPricing")
                                    {
                                        if (oAppObject.User.Manufacturer)
                                        {
                                            oLI.WorkOrderPricingAdjusted = GetWOPricingAdjusted(oLI);
                                        }
                                    }
                                    // Each entry loads the master level and then the line level
                                    // into the same row.
                                    sqd.LoadData(dgvCells, oSourceLIM, oLIM, SQDLoadCondition.FORNEWLINES);
                                    sqd.LoadData(dgvCells, oSourceLI, oLI, SQDLoadCondition.FORNEWLINES);
                                    //aka InitializeNewForm
                                }
                                foreach (SelectedQuoteData sqd in alSQD)
                                {
                                    if (sqd.DataFieldColumn != null && sqd.DataFieldColumn.Name.Equals("columnSelected"))
                                    {
                                        sqd.LoadData(dgvCells, oSourceLIM, oLIM, SQDLoadCondition.FORNEWLINES);
                                        sqd.LoadData(dgvCells, oSourceLI, oLI, SQDLoadCondition.FORNEWLINES);
                                        //aka UpdateSetableFields
                                    }
                                }
                                // Each entry then validates the fully loaded row.
                                foreach (SelectedQuoteData sqd in alSQD)
                                {
                                    sqd.ValidData(dgvCells, null);
                                }
                            }

                            // Flat-fee locked lines become read-only rows when the setup asks for
                            // it, overriding the ReadOnly value set above.
                            if (m_bLockLinesWithLockType && oLI.LockType == LineItemLockType.LockedFromFlatFee)
                            {
                                dgvCells.ReadOnly = true;
                            }
                        }
                    }
                    // A header row whose lines were all hidden, or whose master has no lines, is
                    // removed again.
                    if (!bRowUsed && dvrLIM != null)
                    {
                        dataGridViewLI.Rows.Remove(dvrLIM);
                    }
                }

            }
			// NON LINE ITEM
			foreach(SelectedQuoteData sqdTemp in alSQD)
			{
				// Each entry then loads from the grid and both quotes.
				sqdTemp.LoadData(dataGridViewLI, oUnselQuote, oSelQuote, SQDLoadCondition.FORNEWLINES);
				//aka InitializeNewForm
			}

			// SAVE ALL LINE ITEM MASTERS TO LISTED ITEMS
			if(oSelQuote != null)
			{
				foreach(clsLineItemMaster oLIM in oSelQuote.LineItemMasters)
				{
					// Masters already in the working quote under the same ID are kept. Missing
					// ones are added as new objects built from the target's, with the ID set
					// explicitly so ID lookups match between the two quotes.
					clsLineItemMaster oTempLIM = FindLIM(oListedItems, oLIM.LineItemMasterID);
					if(oTempLIM == null)
					{
						oTempLIM = new clsLineItemMaster(oLIM);
						oTempLIM.LineItemMasterID = oLIM.LineItemMasterID;						
						oListedItems.AddLineItemMaster(oTempLIM);
					}
					foreach(clsLineItem oLI in oLIM.LineItems)
					{
						// Lines follow the same rule inside each master.
						clsLineItem oTempLI = FindLI(oTempLIM, oLI.LineItemID);

						if(oTempLI == null)
						{
							oTempLI = new clsLineItem(oLI);
							oTempLI.LineItemID = oLI.LineItemID;						
							oTempLIM.AddLineItem(oTempLI);

						}
					}
				}
			}
			// Existing rows of listed hidden IDs, matched by line ID or parent line ID, are hidden
			// rather than removed, so they still take part in SaveData.
			foreach(Guid g in m_HiddenLineIDs)
			{
				DataGridViewRow dvrTemp = FindRowLI(g);
				if(dvrTemp != null)
				{
					dvrTemp.Visible = false;
				}
			}

			// Marks the form dirty so Accept always saves at least once.
			bDirty = true;
			return true;
		}

		// Does not Check To See If Item Was Ordered...
		// Either Accepted, or Ordered
		public void GenerateFilter(Func<clsLineItemMaster, clsLineItem, bool> f)
		{
			// Adds to the hidden list the ID of each source line for which the filter returns
			// true. Nothing happens without a source quote or when the filter is a delegate to
			// FormLISelectSetup.NoFilter. Delegate equality compares method and target, so a
			// separate lambda with the same body still runs the loop.
			if(oUnselQuote == null)
				return;
			if(f == new Func<clsLineItemMaster, clsLineItem, bool>(FormLISelectSetup.NoFilter))
				return;

			foreach(clsLineItemMaster oLIM in oUnselQuote.LineItemMasters)
			{
				foreach(clsLineItem oLI in oLIM.LineItems)
				{
					// IDs already in the list are not added twice.
					if(!m_HiddenLineIDs.Contains(oLI.LineItemID) && f(oLIM, oLI))
					{
						m_HiddenLineIDs.Add(oLI.LineItemID);
					}
				}
			}
		}
		/// <summary>
		/// Stores the callback that the add handlers invoke; it must be non-null before they run.
		/// </summary>
		public void SetNewItemStatus(Action<clsLineItemMaster, clsLineItem> s)
		{
			m_dItemStatus = s;
		}

        // ----- Helper Functions ----
        private void UpdateGridView()
        {
            // Alternates styles by visible position: the counter advances only on visible rows, so
            // hidden rows do not break the pattern. For rows A visible, B hidden and C visible, A
            // gets white at 1, B gets pale green at 2 without advancing, and C also gets pale
            // green at 2. This also replaces the header and light-gray styles that LoadData gave.
            int iRowLocNum = 1;
            foreach (DataGridViewRow dvrTemp in dataGridViewLI.Rows)
            {
                if (iRowLocNum % 2 == 1)
                {
                    dvrTemp.DefaultCellStyle = csOdd;
                }
                else
                {
                    dvrTemp.DefaultCellStyle = csEven;
                }
                if (dvrTemp.Visible)
                {
                    ++iRowLocNum;
                }

            }
        }

        /// <summary>
        /// Sets the quantity on the given line when forced or when it is a screen line, then
        /// recurses into its child lines without forcing. For a forced 4 on a line with a screen
        /// child and a non-screen child, the line and the screen child get 4 and the other child
        /// keeps its quantity, though its own screen children still get 4.
        /// </summary>
        void SetLineItemQuantity(clsLineItem oLI, float fQuantity, bool ForceUpdateQuantity)
		{
			if(ForceUpdateQuantity || oLI.IsScreen)
			{
				oLI.Quantity = fQuantity;
			}

			if(oLI.LineItems != null)
			{
				foreach(clsLineItem loopLI in oLI.LineItems)
				{
					SetLineItemQuantity(loopLI, fQuantity, false);
				}
			}
		}

		#region Find Items
		/// <summary>
		/// Linear search of a quote's masters by ID; a null quote or no match returns null, and the
		/// first match wins.
		/// </summary>
		private clsLineItemMaster FindLIM(clsQuotation oQuote, Guid id)
		{
			if(oQuote == null)
				return null;
			foreach(clsLineItemMaster oLIM in oQuote)
			{
				if(id == oLIM.LineItemMasterID)
				{
					return oLIM;
				}
			}
			return null;
		}
		/// <summary>
		/// Searches every master of the quote for the line ID and returns the first match.
		/// </summary>
		private clsLineItem FindLI(clsQuotation oQuote, Guid id)
		{
			if(oQuote == null)
				return null;
			foreach(clsLineItemMaster oLIM in oQuote)
			{
				foreach(clsLineItem oLI in oLIM)
				{
					if(id == oLI.LineItemID)
					{
						return oLI;
					}
				}
			}
			return null;
		}
		/// <summary>
		/// Line search within one master; a null master gives null.
		/// </summary>
		private clsLineItem FindLI(clsLineItemMaster oLIM, Guid id)
		{
			if(oLIM == null)
				return null;
			foreach(clsLineItem oLI in oLIM)
			{
				if(id == oLI.LineItemID)
				{
					return oLI;
				}
			}
			return null;
		}

		/// <summary>
		/// Finds the first row, in row order, whose line ID or parent line ID equals the given ID;
		/// Guid.Empty never matches. Every row's two cells must hold Guid values, since the
		/// unboxing cast fails on anything else.
		/// </summary>
		private DataGridViewRow FindRowLI(Guid idLI)
		{
			if(idLI == Guid.Empty)
				return null;
			foreach(DataGridViewRow dvrRow in dataGridViewLI.Rows)
			{
				// By both of these keys. If it is a new item, then SourceLineItem will
				// be empty, but LineItemID will not.
				if((Guid) dvrRow.Cells["columnLIGuid"].Value == idLI)
				{
					return dvrRow;
				}
				if((Guid) dvrRow.Cells["columnLIGuidParent"].Value == idLI)
				{
					return dvrRow;
				}
			}
			return null;
		}
		/// <summary>
		/// Same search on the master ID columns; the add handlers use it to skip masters that
		/// already have a row.
		/// </summary>
		private DataGridViewRow FindRowLIM(Guid idLIM)
		{
			if(idLIM == Guid.Empty)
				return null;
			foreach(DataGridViewRow dvrRow in dataGridViewLI.Rows)
			{
				// By both of these keys. If it is a new item, then SourceLineItemMaster will
				// be empty, but LineItemMasterID will not.
				if((Guid) dvrRow.Cells["columnLIMGuid"].Value == idLIM)
				{
					return dvrRow;
				}
				if((Guid) dvrRow.Cells["columnLIMGuidParent"].Value == idLIM)
				{
					return dvrRow;
				}
			}
			return null;
		}
		#endregion


		/// <summary>
		/// Asks the server whether work order pricing was adjusted, passing the dealer price for
		/// remote on-site users and the customer price for everyone else.
		/// </summary>
		private bool GetWOPricingAdjusted(clsLineItem oLI)
		{
			if(oAppObject.User.UserContext == UserContexts.REMOTE_ON_SITE)
			{
				return oAppObject.RemoteDataAccessSQL.WorkOrderPricingAdjusted(oLI.LineItemID, oLI.DealerPrice);
			}
			else
			{
				return oAppObject.RemoteDataAccessSQL.WorkOrderPricingAdjusted(oLI.LineItemID, oLI.CustomerPrice);
			}
		}

        #region Move code from LineItemForm
        // ADD CODE
        private bool NewItem(clsQuotation oQuote)
        {
            // Adds one or more new masters to oQuote through a configurator the user picks. The
            // programming point can veto before anything is shown. Without configurators, or when
            // the chooser yields no configurator, nothing is added and false comes back;
            // AfterNewLineItemAttempt runs on every path past the veto.
            oAppObject.GetQuoteDirtyData(oQuote);
            if (!m_oProgrammingPoints.BeforeNewLineItem(new BeforeNewLineItemParam(oAppObject, oQuote)))
            {
                return false;
            }
            // Configurators are indexed by ID for the configurator call; Hashtable.Add throws if
            // two share an ID.
            ConfiguratorStructList ConfiguratorList = oAppObject.LocalDataAccess.GetAllConfigurators(true, false);
            Hashtable htConfigurators = new Hashtable();
            foreach (ConfiguratorStruct cs in ConfiguratorList)
            {
                htConfigurators.Add(cs.ConfiguratorID, cs);
            }

            bool bSuccess = false;
            bool SpecialOrder = false;
            string QuickCode = null;
            ConfiguratorStruct configurator = new ConfiguratorStruct();

            // The new master takes the quote's next master number and the configured
            // quantity-change behavior.
            clsLineItemMaster newLineItemMaster = new clsLineItemMaster(oQuote.NextLineItemMasterNumber);

            newLineItemMaster.CallConfiguratorOnQtyChange = oAppObject.AppConfig.CallConfiguratorOnQtyChange;

            if (ConfiguratorList.Count > 0)
            {
                ChooseConfigurator chooseConfigurator =
                    new ChooseConfigurator(oAppObject.LocalDataAccess.GetAllConfigurators(true, false), oAppObject.User,
                                           oAppObject.AppConfig, oAppObject, m_oProgrammingPoints, oQuote, false, false);

                // The chooser supplies the configurator, the special order flag, the quick code
                // and the brand; if it is cancelled, configurator stays as created above.
                if (chooseConfigurator.ShowDialog(this) == DialogResult.OK)
                {
                    configurator = chooseConfigurator.Configurator;
                    SpecialOrder = chooseConfigurator.SpecialOrder;
                    QuickCode = chooseConfigurator.QuickCode;

                    newLineItemMaster.BrandID = chooseConfigurator.BrandID;
                    newLineItemMaster.ConfiguratorClass = configurator.ClassToLoad;
                }

                if (configurator.ConfiguratorID != Guid.Empty)
                {
                    // default to creating new

                    clsQuotation Quote = oSelQuote ?? oQuote;
                    // The configurator works against the target quote when one exists, while
                    // AfterNewItem or AfterNewItems adds the result to oQuote.
                    CallConfigurator callConfigurator = new CallConfigurator(configurator, oAppObject, m_oProgrammingPoints,
                                                                             Quote, htConfigurators);
                    callConfigurator.ParentWindowHandle = this.Handle;
                    if (configurator.ConfiguratorType == 0)
                    {
                        callConfigurator.UseLatestPK = false;
                    }
                    // A quick code creates a single master without the interactive configurator;
                    // an invalid code shows a message and returns false.
                    if (!string.IsNullOrEmpty(QuickCode))
                    {
                        String ErrorString = "";
                        CallConfiguratorNewParams quickCodeParameters = new CallConfiguratorNewParams
                                                                            {
                                                                                ErrorMessage = ErrorString,
                                                                                IsDealerQuoteLine = false,
                                                                                LineItemMaster = newLineItemMaster,
                                                                                QuickCode = QuickCode,
                                                                                SpecialOrder = SpecialOrder
                                                                            };
                        bSuccess = callConfigurator.NewLineItemMasterFromQuickCode(quickCodeParameters);
                        newLineItemMaster = quickCodeParameters.LineItemMaster;
                        if (bSuccess)
                        {
                            bSuccess = AfterNewItem(newLineItemMaster, oQuote, configurator);
                        }
                        else
                        {
                            ZALDETIABox.Show(CenterpointResources.Strings.InvalidQuickCode,
                                        CenterpointResources.Strings.Error);
                        }
                    }
                    else
                    {
                        // Otherwise the configurator may create several masters at once, and
                        // success needs both the configurator and AfterNewItems to succeed.
                        LineItemMasterList newLineItemMasterList = new LineItemMasterList(oQuote);
                        CallConfiguratorNewParams parameters = new CallConfiguratorNewParams
                                                                   {
                                                                       AllowMultiSelect = true,
                                                                       IsDealerQuoteLine = false,
                                                                       LineItemMaster = newLineItemMaster,
                                                                       LineItemMasterList = newLineItemMasterList,
                                                                       SpecialOrder = SpecialOrder
                                                                   };
                        bSuccess = callConfigurator.NewLineItemMasterMulti(parameters);
                        newLineItemMasterList = parameters.LineItemMasterList;
                        newLineItemMaster = parameters.LineItemMaster;
                        bSuccess = bSuccess &&
                                   AfterNewItems(newLineItemMasterList, oQuote, configurator);
                    }
                }
            }
            m_oProgrammingPoints.AfterNewLineItemAttempt(oQuote, oAppObject);
            return bSuccess;
        }

        /// <summary>
        /// Prepares each new master's lines, runs the margin programming points and pricing, and
        /// adds to oQuote each master that the AfterNewLineItem point accepts. Returns true when at
        /// least one master was added; an empty list gives false.
        /// </summary>
        private bool AfterNewItems(LineItemMasterList oLIML, clsQuotation oQuote, ConfiguratorStruct oCS)
        {
            bool bUseCustomerListPriceCodes = oAppObject.UseCustomerListPriceCodes(oQuote.ClientID);

            ConfiguratorTypes ct = (ConfiguratorTypes)oCS.ConfiguratorType;
            bool bSuccess = false;
            foreach (clsLineItemMaster oLIM in oLIML)
            {
                foreach (clsLineItem li in oLIM.LineItems)
                {
                    // Each line takes the quote's price adjustment factor, the window-and-door
                    // unit for that configurator type, the creator flag and prefinishing when the
                    // quote defaults to it; manual lines lose Discountable when customer markup is
                    // disallowed for them.
                    li.PriceAdjustmentFactor = oQuote.PriceAdjustmentFactor;
                    if (ct == ConfiguratorTypes.WindowAndDoor)
                    {
                        // Set unit of measure on double door
                        li.SetWindowAndDoorConfiguratorUnitOfMeasure();
                    }
                    li.CreatedByInternalUser = oAppObject.User.Manufacturer;
                    if (oQuote.PrefinishDefaulted)
                    {
                        li.PreFinished = true; // if the quote is prefinished the line should be also, but defaults to no.
                    }

                    if (oAppObject.AppConfig.DisallowCustomerMarkupForManualLines)
                    {
                        if (li.ConfiguratorType == ConfiguratorTypes.ManualLineType)
                        {
                            li.Discountable = false;
                        }
                    }
                }

                // Margin preferences are set before BeforeUpdateMargin and the margin update, and
                // AfterUpdateMargin follows them.
                SetMarginPreferences(oQuote, oLIM);

                BeforeUpdateMarginParameters bumps = new BeforeUpdateMarginParameters(
                    BeforeUpdateMarginParametersTypes.NEWITEM,
                    oQuote,
                    oLIM,
                    null,
                    oAppObject
                    );
                m_oProgrammingPoints.BeforeUpdateMargin(bumps);

                oAppObject.UpdateMarginFromQuote(oLIM, oQuote, true, bUseCustomerListPriceCodes);

                // end programming point
                AfterUpdateMarginParameters aumps = new AfterUpdateMarginParameters(
                    AfterUpdateMarginParametersTypes.NEWITEM,
                    oQuote,
                    oLIM,
                    null,
                    oAppObject
                    );
                m_oProgrammingPoints.AfterUpdateMargin(aumps);

                // Only masters that the AfterNewLineItem point accepts are added, get default
                // taxes and trigger AfterNewLineItemForReal.
                if (m_oProgrammingPoints.AfterNewLineItem(oQuote, oLIM, oAppObject))
                {
                    oQuote.AddLineItemMaster(oLIM);
                    bSuccess = true;

                    PricingShared.SetDefaultTaxes(oAppObject, oQuote, oLIM.LineItemMasterID);

                    m_oProgrammingPoints.AfterNewLineItemForReal(new NewLineItemInfo(oAppObject, oQuote));

                }
            }

            // After all masters, tiered promotions are applied across the whole quote.
            HelperClasses.PricingHelper.UpdateMarginWithTieredPromotion(m_oProgrammingPoints, oQuote,
                                                                        oAppObject, bUseCustomerListPriceCodes);

            //If the customer hasn't ordered yet and we added lines, re-number the quote.
            if (bSuccess && oQuote.FirstOrderDate == DateTime.MinValue && oQuote.Status != QuoteStatus.Ordered)
            {
                oQuote.ResetLineItemMasterNumber();
            }

            return bSuccess;
        }
        /// <summary>
        /// Wraps a single master in a list so one code path handles both quick-code and multi
        /// results.
        /// </summary>
        private bool AfterNewItem(clsLineItemMaster oLIM, clsQuotation oQuote, ConfiguratorStruct oCS)
        {
            LineItemMasterList Items = new LineItemMasterList();
            Items.Add(oLIM);
            return AfterNewItems(Items, oQuote, oCS);
        }

        /// <summary>
        /// Applies margin preferences to each line of the master, using the master's brand.
        /// </summary>
        private  void SetMarginPreferences(clsQuotation oQuote, clsLineItemMaster oLIM)
        {
            SetMarginPreferences(oQuote, oLIM.LineItems, oLIM.BrandID);
        }

        private void SetMarginPreferences(clsQuotation oQuote, ArrayList oLIs, int LIMBrandID)
        {
            foreach (clsLineItem li in oLIs)
            {
                PricingShared.SetMarginPreferences(oQuote, li, false, oAppObject, LIMBrandID);
            }
        }

        /// <summary>
        /// Edits one master in oQuote through a special order form or its configurator, after
        /// permission and lock checks, and returns true when the edit was applied. Reassigning oLIM
        /// here does not change the caller's variable; results reach the quote through
        /// EditLineItemMaster, which is why btnEdit looks the master up again.
        /// </summary>
        private bool EditItem(clsQuotation oQuote, clsLineItemMaster oLIM, clsLineItem oSelectedLI)
        {
            bool bSuccess = false;

            // Save prior line number so item doesn't jump to the end after editing
            int lineItemNumber = oLIM.Number;
            float oldPriceAdjustmentFactor = -1;


            // Dirty data is loaded before the programming point may veto; a veto returns false
            // without AfterEditLineItemAttempt.
            oAppObject.GetQuoteDirtyData(oQuote);
            if (!m_oProgrammingPoints.BeforeEditLineItem(oQuote, oLIM, oAppObject))
            {
                return false;
            }
            // True for non-manufacturer users holding DisplayPOLineItems on an Ordered or Bid
            // quote whose master quantity is positive; with version permission this turns on
            // bHandlingSpecialOrders below.
            bool AllowAccessoryReadOnly =
                oAppObject.User
                .ValidateSecurity("DisplayPOLineItems") &&
                (oQuote.Status == QuoteStatus.Ordered || oQuote.Status == QuoteStatus.Bid) && oLIM.Quantity > 0 &&
                !oAppObject.User.Manufacturer;
            ConfiguratorStructList ConfiguratorList = oAppObject.LocalDataAccess.GetAllConfigurators(true, false);
            Hashtable htConfigurators = new Hashtable();
            foreach (ConfiguratorStruct cs in ConfiguratorList)
            {
                htConfigurators.Add(cs.ConfiguratorID, cs);
            }
            int iLineNumber = 0;
            bool bNotAccMode = false;

            bool bLinesWereApproved = false;
            bool bHandlingSpecialOrders = false;

            ConfiguratorStruct configurator = new ConfiguratorStruct();
            iLineNumber = oQuote.FindLineItemMasterIndex(oLIM);

            // ----- Perform Locking ------

            bool bAllowFor = true;
            // Locked lines, and lines missing their product knowledge, need that version to be
            // available for the master's brand.
            if (oLIM.IsLocked || oLIM.MissingPK)
            {
                List<int> brandId = new List<int>();
                brandId.Add(oLIM.BrandID);
                bAllowFor = oAppObject.LocalDataAccess.CheckForPKVersion(oLIM.ConfiguratorID, oLIM.ProductKnowledgeVer,
                                                                       false, false, brandId);
            }


            //
            // If line is locked or MissingPK (CC version not found)
            // then we need to check the ability to use the version the line is locked at
            //
            if ((oLIM.IsLocked || oLIM.MissingPK) || AllowAccessoryReadOnly)
            {
                // two scenarios, we're upgrading a line - allow it, 
                //  or we have the right to use the version the former version is locked at.
                if (bAllowFor && ICanEditThisLine(oLIM.ConfiguratorVersion))
                {
                    // bHandlingSpecialOrders makes the editors below receive clones of the master
                    // (and, for special orders, of the quote); the user is warned first.
                    bHandlingSpecialOrders = true;
                    ZALDETIABox.Show(CenterpointResources.Strings.ThisLineIsLockedNoChangesWillBeSaved,
                        CenterpointResources.Strings.Warning);
                }
            }

            //
            // If line is locked or MissingPK (CC version not found)
            // but we don't have the right view or use the version the line is locked at
            //
            if ((oLIM.IsLocked || oLIM.MissingPK) && (!bAllowFor || !ICanEditThisLine(oLIM.ConfiguratorVersion)))
            {
                // Locked or missing-PK lines are refused outright when the version is unavailable
                // or the user lacks permission to use it.
                bSuccess = false;
                ZALDETIABox.Show(HelperClassesResources.Strings.PermissionDeniedYouDoNotHaveThisPKVersion,
                        CenterpointResources.Strings.Error);
            }
                //
                // lastly - find out if we have edit rights to this type of part
                //
            else if (((clsLineItem)oLIM.LineItems[0]).ConfiguratorType == ConfiguratorTypes.Custom &&
                    !oAppObject.User.ValidateSecurity("CustomLineItem"))
            {
                // Custom lines without the CustomLineItem right are refused, and the checks below
                // refuse accessory, French door accessory, cabinet, stone and cancellation fee
                // lines. All of these read the first line's configurator type, so the master must
                // have at least one line.
                bSuccess = false;
                ZALDETIABox.Show(HelperClassesResources.Strings.PermissionDenied, CenterpointResources.Strings.Error);
            }
            else if (((clsLineItem)oLIM.LineItems[0]).ConfiguratorType == ConfiguratorTypes.Accessory ||
                    ((clsLineItem)oLIM.LineItems[0]).ConfiguratorType == ConfiguratorTypes.AccessoryFrenchDoor ||
                    ((clsLineItem)oLIM.LineItems[0]).ConfiguratorType == ConfiguratorTypes.Cabinets)
            {
                ZALDETIABox.Show(HelperClassesResources.Strings.PermissionDenied, CenterpointResources.Strings.Error);
                bSuccess = false;
            }
            else if (((clsLineItem)oLIM.LineItems[0]).ConfiguratorType == ConfiguratorTypes.Stone)
            {
                ZALDETIABox.Show(HelperClassesResources.Strings.PermissionDenied, CenterpointResources.Strings.Error);
                bSuccess = false;
            }
            else if (((clsLineItem)oLIM.LineItems[0]).ConfiguratorType == ConfiguratorTypes.CancellationFee)
            {
                ZALDETIABox.Show(CenterpointResources.Strings.YouCanNotEditCancellationFees, CenterpointResources.Strings.Error);
                bSuccess = false;
            }
            else
            {

                // ----- load in Config and windoor stuff

                if (IsSpecialOrderUnit(oLIM))
                {
                    #region ----- Handle Special Order Unit -----
                    // Special order lines open only for manufacturers and engineers, or for lines
                    // already approved or already failed approval; anyone else gets no editor and
                    // false.
                    if (oAppObject.User.Manufacturer ||
                        IsLineApproved(oLIM, oSelectedLI) ||
                        IsLineApprovalFailed(oLIM, oSelectedLI) ||
                        oAppObject.User.ValidateSecurity("Engineer"))
                    {
                        // Manufacturers and users allowed to edit special orders get the editable
                        // form; everyone else gets the read-only form.
                        if (CanEditSpecialOrderUnit() || oAppObject.User.Manufacturer)
                        {
                            clsLineItem oTemp;

                            // The edited line is the first line when the master has one special
                            // order line or nothing was selected; otherwise it is the selected
                            // line.
                            if (oLIM.SpecialOrderLineCount() == 1 || oSelectedLI == null)
                            {
                                oTemp = (clsLineItem)oLIM.LineItems[0]; // THERE SHOULD ONLY BE ONE...
                            }
                            else
                            {
                                oTemp = oSelectedLI;
                            }

                            // A separate line built from it, with cloned customer pricing
                            // modifiers when customer list prices are used, is passed to the form
                            // when no line was selected.
                            clsLineItem temp = new clsLineItem(oTemp);
                            
                            if (oAppObject.AppConfig.UseCustomerListPrice == true)
                            {
                                foreach (var cnv in oTemp.PricingModifiersCustomer)
                                {
                                    temp.PricingModifiersCustomer.Add(cnv.Clone() as clsNameValueVisible);
                                }
                            }
                            // A lock held by another user or by processing stops here with a
                            // message and false; otherwise the line is marked as opened on the
                            // server.
                            if (CheckLocking(oQuote.QuotationID))
                            {
                                oAppObject.RemoteDataAccessSQL.UpdateSpecialOrderOpened(oTemp.LineItemID, true);
                                temp.LineItemID = oTemp.LineItemID;

                                CustomProcessConfiguration cpc;
                                ArrayList alSteps = new ArrayList();

                                CustomProcessStep cps = null;
                                CustomProcessStepDynamic cpsd = null;
                                // The form gets the first step the user may act on, from the
                                // dynamic or the static step set depending on configuration; when
                                // there is none, both stay null.
                                if (oAppObject.AppConfig.UseDynamicSpecialOrderStatus)
                                {
                                    cpc = new CustomProcessConfiguration(null, true);
                                    GetStepsDynamic(alSteps, cpc);
                                    if(alSteps.Count > 0)
                                    {
                                        cps = null;
                                        cpsd = ((StatusDataDynamic)alSteps[0]).Step;
                                    }
                                }
                                else
                                {
                                    cpc = new CustomProcessConfiguration();
                                    GetSteps(alSteps, cpc);
                                    if(alSteps.Count > 0)
                                    {
                                        cps = ((StatusData)alSteps[0]).Step;
                                        cpsd = null;
                                    }
                                }

                                ICustomProcess fso = CreateCustomForm();

                                Form frmSpecialOrder = (Form)fso;

								// The four initializations differ in whether the user may edit
								// special orders (step passed and the flag before the master set
								// to false) or not (no step and the flag set to true), whether
								// clones are passed, and whether the selected line or the built
								// line is used.
								if (CanEditSpecialOrderUnit())
								{
									if(bHandlingSpecialOrders)
									{
										clsLineItemMaster oLIMTemp = oLIM.SmartClone(oLIM.Number);
										clsQuotation oQuoteTemp = oQuote.SmartClone();

                                        if (oSelectedLI != null)
                                        {
                                            fso.Initialize(oAppObject, oSelectedLI, oLIM.LineItemMasterID, oTemp.Number.ToString(),
                                                       oQuote.UserQuoteNumber, oQuote.ClientID, oQuote.QuotationID,
                                                       oAppObject.User.UserID, cps, cpc, false,
                                                       ref oLIMTemp, oQuoteTemp, cpsd, m_oProgrammingPoints);
                                        }
                                        else
                                        {
                                            fso.Initialize(oAppObject, temp, oLIM.LineItemMasterID, oTemp.Number.ToString(),
                                                       oQuote.UserQuoteNumber, oQuote.ClientID, oQuote.QuotationID,
                                                       oAppObject.User.UserID, cps, cpc, false,
                                                       ref oLIMTemp, oQuoteTemp, cpsd, m_oProgrammingPoints);
                                        }
									}
                                    else
                                    {
                                        if (oSelectedLI != null)
                                        {
                                            fso.Initialize(oAppObject, oSelectedLI, oLIM.LineItemMasterID, oTemp.Number.ToString(),
                                                       oQuote.UserQuoteNumber, oQuote.ClientID, oQuote.QuotationID,
                                                       oAppObject.User.UserID, cps, cpc, false,
                                                       ref oLIM, oQuote, cpsd, m_oProgrammingPoints);
                                        }
                                        else
                                        {
                                            fso.Initialize(oAppObject, temp, oLIM.LineItemMasterID, oTemp.Number.ToString(),
                                                       oQuote.UserQuoteNumber, oQuote.ClientID, oQuote.QuotationID,
                                                       oAppObject.User.UserID, cps, cpc, false,
                                                       ref oLIM, oQuote, cpsd, m_oProgrammingPoints);
                                        }
									}
								}
								else
								{
									if(bHandlingSpecialOrders)
									{
										clsLineItemMaster oLIMTemp = oLIM.SmartClone(oLIM.Number);
										clsQuotation oQuoteTemp = oQuote.SmartClone();

                                        if (oSelectedLI != null)
                                        {
                                            fso.Initialize(oAppObject, oSelectedLI, oLIM.LineItemMasterID, oTemp.Number.ToString(),
                                                       oQuote.UserQuoteNumber, oQuote.ClientID, oQuote.QuotationID,
                                                       oAppObject.User.UserID, null, cpc, true, ref oLIMTemp,
                                                       oQuoteTemp, null, m_oProgrammingPoints);
                                        }
                                        else
                                        {
                                            fso.Initialize(oAppObject, temp, oLIM.LineItemMasterID, oTemp.Number.ToString(),
                                                       oQuote.UserQuoteNumber, oQuote.ClientID, oQuote.QuotationID,
                                                       oAppObject.User.UserID, null, cpc, true, ref oLIMTemp,
                                                       oQuoteTemp, null, m_oProgrammingPoints);
                                        }
									}
									else
									{
                                        if (oSelectedLI != null)
                                        {
                                            fso.Initialize(oAppObject, oSelectedLI, oLIM.LineItemMasterID, oTemp.Number.ToString(),
                                                       oQuote.UserQuoteNumber, oQuote.ClientID, oQuote.QuotationID,
                                                       oAppObject.User.UserID, null, cpc, true, ref oLIM, oQuote, null,
                                                       m_oProgrammingPoints);
                                        }
                                        else
                                        {
                                            fso.Initialize(oAppObject, temp, oLIM.LineItemMasterID, oTemp.Number.ToString(),
                                                       oQuote.UserQuoteNumber, oQuote.ClientID, oQuote.QuotationID,
                                                       oAppObject.User.UserID, null, cpc, true, ref oLIM, oQuote, null,
                                                       m_oProgrammingPoints);
                                        }
                                    }
								}

								// Execute custom form
								if (frmSpecialOrder.ShowDialog(this) == DialogResult.OK)
								{
									// A master that is locked or missing its product knowledge
									// returns false at once, which skips AfterEditLineItemAttempt.
									if (oLIM.IsLocked || oLIM.MissingPK)
									{
										return false;
									}
									Cursor.Current = Cursors.WaitCursor;
									bSuccess = true;

									// The form may ask for the quote status to be updated after
									// engineering.
									if(fso.UpdateQuoteStatus)
									{
										SpecialOrderHelper.UpdateQuoteAfterEngineering(oQuote, oAppObject);
									}

									// The form's master replaces oLIM before repricing and
									// EditLineItemMaster.
									oLIM = fso.LineItemMaster;

                                    if (HelperClasses.PricingHelper.CanUpdateQuoteDiscount(
                                        oldPriceAdjustmentFactor, oQuote, oAppObject, bLinesWereApproved))
                                    {
                                        Pricing.UpdatePricing(oLIM, oldPriceAdjustmentFactor, oAppObject.AppConfig.DiscountUserEnteredParts);
                                    }

                                    bool bUseCustomerListPriceCodes = oAppObject.UseCustomerListPriceCodes(oQuote.ClientID);
                                    LineItemMasterList lineItemMasterList = oQuote.GetLineItemMastersToReprice(oLIM.BrandID);
                                    HelperClasses.PricingHelper.UpdateMarginWithTieredPromotion(
                                        m_oProgrammingPoints, oQuote, oAppObject, bUseCustomerListPriceCodes,
                                        lineItemMasterList, oLIM.BrandID, true);

									oQuote.EditLineItemMaster(oLIM);
	
									// In every branch a quote never ordered, with no first order
									// date and a status other than Ordered, gets all masters
									// renumbered; otherwise lineItemNumber is restored on the
									// edited master.
									if((oQuote.Status == QuoteStatus.Prospect || oQuote.Status == QuoteStatus.None 
										|| oQuote.Status == QuoteStatus.Memo) )
                                    {
                                        if (bNotAccMode || oQuote.FirstOrderDate == DateTime.MinValue && oQuote.Status != QuoteStatus.Ordered)
                                        {
                                            oQuote.ResetLineItemMasterNumber();
                                        }
                                        else
                                        {
                                            oLIM.Number = lineItemNumber;
                                        }
									}
									else if(oQuote.FirstOrderDate == DateTime.MinValue && oQuote.Status != QuoteStatus.Ordered)
                                    {
                                        oQuote.ResetLineItemMasterNumber();
                                    }
                                    else
                                    {
                                        oLIM.Number = lineItemNumber;
                                    }
								
                                    Cursor.Current = Cursors.Default;

                                }
                            }

                        }
                        else
                        {
                            // Read-only special order form: the same line choice, a clone of the
                            // master when bHandlingSpecialOrders is set, and the same repricing,
                            // EditLineItemMaster and numbering after OK.
                            ICustomProcessReadOnly formSpecialOrder = CreateCustomFormReadOnly();
                            Form frmSpecialOrderReadOnly = (Form)formSpecialOrder;

                            clsLineItem temp;
                            if (oLIM.SpecialOrderLineCount() == 1 || oSelectedLI == null)
                            {
                                temp = (clsLineItem)oLIM.LineItems[0]; // THERE SHOULD ONLY BE ONE...
                            }
                            else
                            {
                                temp = oSelectedLI;
                            }

                            CustomProcessConfiguration cpc = new CustomProcessConfiguration(null, oAppObject.AppConfig.UseDynamicSpecialOrderStatus);
                            if (bHandlingSpecialOrders)
                            {
                                clsLineItemMaster oLIMTemp = oLIM.SmartClone(oLIM.Number);
                                formSpecialOrder.Initialize(oQuote, temp, ref oLIMTemp, oAppObject, m_oProgrammingPoints, cpc);
                            }
                            else
                            {
                                formSpecialOrder.Initialize(oQuote, temp, ref oLIM, oAppObject, m_oProgrammingPoints, cpc);
                            }

                            if (frmSpecialOrderReadOnly.ShowDialog(this) == DialogResult.OK)
                            {
                                if (oLIM.IsLocked || oLIM.MissingPK)
                                {
                                    return false;
                                }
                                Cursor.Current = Cursors.WaitCursor;

                                bSuccess = true;
                                oLIM = formSpecialOrder.LineItemMaster;
                                

                                if (HelperClasses.PricingHelper.CanUpdateQuoteDiscount(
                                    oldPriceAdjustmentFactor, oQuote, oAppObject, bLinesWereApproved))
                                {
                                    Pricing.UpdatePricing(oLIM, oldPriceAdjustmentFactor, oAppObject.AppConfig.DiscountUserEnteredParts);
                                }

                                bool bUseCustomerListPriceCodes = oAppObject.UseCustomerListPriceCodes(oQuote.ClientID);
                                LineItemMasterList lineItemMasterList = oQuote.GetLineItemMastersToReprice(oLIM.BrandID);
                                HelperClasses.PricingHelper.UpdateMarginWithTieredPromotion(
                                    m_oProgrammingPoints, oQuote, oAppObject, bUseCustomerListPriceCodes,
                                    lineItemMasterList, oLIM.BrandID, true);

                                
                                oQuote.EditLineItemMaster(oLIM);

                                if ((oQuote.Status == QuoteStatus.Prospect || oQuote.Status == QuoteStatus.None)
                                    && (bNotAccMode || oQuote.FirstOrderDate == DateTime.MinValue && oQuote.Status != QuoteStatus.Ordered))
                                {
                                    oQuote.ResetLineItemMasterNumber();
                                }
                                else if (oQuote.FirstOrderDate == DateTime.MinValue && oQuote.Status != QuoteStatus.Ordered)
                                {
                                    oQuote.ResetLineItemMasterNumber();
                                }
                                else
                                {
                                    oLIM.Number = lineItemNumber;
                                }

                                Cursor.Current = Cursors.Default;

                            }

                        }
                    }
                    #endregion
                }
                else if (ConfiguratorList.Count > 0)
                {
                    // Finds the line's configurator by ID; with duplicates the last match wins,
                    // and no match leaves an empty ID that leads to the error below.
                    foreach (ConfiguratorStruct loopConfigurator in ConfiguratorList)
                    {
                        if (loopConfigurator.ConfiguratorID == oLIM.ConfiguratorID)
                        {
                            configurator = loopConfigurator;
                        }
                    }
                    if (configurator.ConfiguratorID != Guid.Empty)
                    {
                        SaveLineItemID(oLIM);

                        // mfg could say no to clearing pricing overrides
                        bool bMfgPriceMod = oAppObject.User.ValidateSecurity("EditDlrPrice") || oAppObject.User.ValidateSecurity("EditCustomPriceMods");

                        // Users allowed to edit dealer prices or custom price modifiers may choose
                        // to keep price overrides.
                        bool bClearPricingOverrides;
                        bool bChangedPartQuantity;

                        // The override dialog decides whether overrides are cleared and whether
                        // part quantities changed; any result other than OK abandons the edit.
                        if (ZALDETIA.ApplicationPrefs.FormPriceOverRide.DetermineIfKeepOverridePricesLine(oLIM,
                            oAppObject.User.ApplicationPreferences,
                            oAppObject.AppConfig,
                            bMfgPriceMod, this, false, out bClearPricingOverrides, out bChangedPartQuantity) == DialogResult.OK)
                        {

                            CallConfigurator callConfigurator = new CallConfigurator(configurator, oAppObject, m_oProgrammingPoints, oQuote, htConfigurators);
                            callConfigurator.ParentWindowHandle = this.Handle;

                            bool bLocalReadOnly = false;
                            // Read-only when the quote is read-only and the user lacks
                            // ModifyReadOnlyQuotes, or whenever the master's configurator is
                            // read-only.
                            if (oQuote.ReadOnly && !oAppObject.User.ValidateSecurity("ModifyReadOnlyQuotes") || oLIM.ConfiguratorReadOnly)
                            {
                                bLocalReadOnly = true;
                            }
                            bool bEditNoError = false;
                            // With bHandlingSpecialOrders set, a clone is edited in read-only mode
                            // and oLIM itself is not passed.
                            if(bHandlingSpecialOrders)
                            {
                                clsLineItemMaster oLIMTemp = oLIM.SmartClone(oLIM.Number);
                                bEditNoError = callConfigurator.CallConfiguratorEditLineItemMaster(
                                                    ref oLIMTemp, bClearPricingOverrides, true, false, bChangedPartQuantity);
                            }
                            else
                            {
                                bEditNoError = callConfigurator.CallConfiguratorEditLineItemMaster(
                                                    ref oLIM, bClearPricingOverrides, bLocalReadOnly, false, bChangedPartQuantity);
                            }
                            // Success needs an error-free configurator call and a master that is
                            // neither locked nor missing product knowledge. Then come, in order,
                            // discounts, missing margin preferences, tiered promotions, the
                            // AfterEditLineItem point, managed accessories, the UpdateCustomColor
                            // point, EditLineItemMaster and numbering.
                            if (bEditNoError && oLIM.IsLocked == false && !oLIM.MissingPK)
                            {
                                bSuccess = true;
                                if (HelperClasses.PricingHelper.CanUpdateQuoteDiscount(
                                    oldPriceAdjustmentFactor, oQuote, oAppObject, bLinesWereApproved))
                                {
                                    Pricing.UpdatePricing(oLIM, oldPriceAdjustmentFactor, oAppObject.AppConfig.DiscountUserEnteredParts);
                                }

                                // if the mfg didn't clear pricing overrides on a driect block, this will always be
                                // true anyway
                                foreach (clsLineItem oTempLI in oLIM.LineItems)
                                {
                                    if (!oTempLI.MarginPreferencesSet)
                                    {
                                        PricingShared.SetMarginPreferences(oQuote, oTempLI, false, oAppObject, oLIM.BrandID);
                                    }
                                }

                                bool bUseCustomerListPriceCodes = oAppObject.UseCustomerListPriceCodes(oQuote.ClientID);
                                LineItemMasterList lineItemMasterList = oQuote.GetLineItemMastersToReprice(oLIM.BrandID);

                                HelperClasses.PricingHelper.UpdateMarginWithTieredPromotion(
                                    m_oProgrammingPoints, oQuote, oAppObject, bUseCustomerListPriceCodes,
                                    lineItemMasterList, oLIM.BrandID, true);

                                AfterEditLineItemParameters aelps = new AfterEditLineItemParameters(oAppObject, oQuote, oLIM,
                                                                                                    bClearPricingOverrides,
                                                                                                    bChangedPartQuantity);

                                // Either programming point can fail the edit after pricing has
                                // run; in that case the quote does not receive the master through
                                // EditLineItemMaster.
                                if (!m_oProgrammingPoints.AfterEditLineItem(aelps))
                                {
                                    bSuccess = false;
                                }
                                else
                                {
                                    // this is to update the managed accessories
                                    if (oAppObject.AppConfig.EnableManagedAccessories)
                                    {
                                        ManagedAccessoryHelpers.SetMangedAccessories(oLIM, oQuote.ManagedAccessories, oQuote);
                                    }

                                    UpdateCustomColorInfo uccp = new UpdateCustomColorInfo(oAppObject,oQuote);
                                    if(!m_oProgrammingPoints.UpdateCustomColor(uccp))
                                    {
                                        bSuccess = false;
                                    }
                                    else
                                    {
									    oQuote.EditLineItemMaster(oLIM);

									    if((oQuote.Status == QuoteStatus.Prospect || oQuote.Status == QuoteStatus.None)
                                            && (bNotAccMode || oQuote.FirstOrderDate == DateTime.MinValue && oQuote.Status != QuoteStatus.Ordered))
                                        {
                                            oQuote.ResetLineItemMasterNumber();
                                        }
									    else if(oQuote.FirstOrderDate == DateTime.MinValue && oQuote.Status != QuoteStatus.Ordered)
                                        {
                                            oQuote.ResetLineItemMasterNumber();
                                        }
                                        else
                                        {
                                            oLIM.Number = lineItemNumber;
                                        }

                                        // if the call is performance enabled, it's possible to get a display of the 
										// call times -- because we are mfg, we are throwing this to the screen
										if (callConfigurator.PreformanceData != null && callConfigurator.PreformanceData.Trim().Length > 0)
										{
											// Configurator call timings, when reported, are shown
											// in a viewer dialog.
											PerformanceListViewer displayPLV = new PerformanceListViewer(callConfigurator.PreformanceData);
											displayPLV.ShowDialog(this);
										}
                                    }
								}
							}
							else
							{
								// Revert back to unedited version!
								bSuccess = false;
							}
						}
						else
						{
							// Revert back to unedited version!
							bSuccess = false;
						}
					}
					else
					{
						bSuccess = false;
						ZALDETIABox.Show(CenterpointResources.Strings.CanTFindConfiguratorEntryForThisLineItems,
							CenterpointResources.Strings.Error);
					}
				}
			}
			// done!
			m_oProgrammingPoints.AfterEditLineItemAttempt(oQuote, oLIM, oAppObject, bSuccess);
			// Reached on every path except the veto and the locked-after-dialog returns.
			return bSuccess;
		}

        /// <summary>
        /// Asks the copy-line helper whether the user may use the given product knowledge version.
        /// </summary>
        private bool ICanEditThisLine(Guid VersionID)
        {
            return CopyLineHelper.IHavePermissionToUsePK(oAppObject, VersionID, false);
        }

        /// <summary>
        /// A master is a special order unit when its first line, or that line's first child line,
        /// is flagged; the master must have at least one line.
        /// </summary>
        private bool IsSpecialOrderUnit(clsLineItemMaster oLIM)
        {
            clsLineItem oLI = (clsLineItem)oLIM.LineItems[0];


            if (oLI != null && oLI.SpecialOrderUnit == true)
            {
                return (true);
            }

            if (oLI.LineItems.Count > 0 && oLI.LineItems[0] != null && oLI.LineItems[0].SpecialOrderUnit == true)
            {
                return true;
            }

            return (false);
        }
        /// <summary>
        /// Editing needs all three: the special order feature, a manufacturer user and the Engineer
        /// right.
        /// </summary>
        private bool CanEditSpecialOrderUnit()
        {
            bool bCanEdit = true;
            bCanEdit = bCanEdit && oAppObject.AppConfig.SpecialOrder && 
                                   oAppObject.User.Manufacturer &&
                                   oAppObject.User.ValidateSecurity("Engineer");

            return bCanEdit;
        }

        /// <summary>
        /// Only NotLocked and LockedByCurrentUser allow editing. A lock by another user shows who
        /// holds it and since when, and processing locks show a retry notice. A value the switch
        /// does not handle leaves the result true.
        /// </summary>
        private bool CheckLocking(Guid QuoteID)
        {
            bool bEditNoError = true;
            switch (oAppObject.RemoteDataAccessSQL.QuoteLocked(QuoteID))
            {
                case LockReason.NotLocked:
                    break;
                case LockReason.LockedByCurrentUser:
                    break;
                case LockReason.LockedByAnotherUser:
                    bEditNoError = false;
                    String lockUser = oAppObject.RemoteDataAccessSQL.GetLockUserName(QuoteID);
                    DateTime lockTime = oAppObject.RemoteDataAccessSQL.GetLockTime(QuoteID);
                    ZALDETIABox.Show(CenterpointResources.Strings.ThisQuoteIsBeingEditedBy + lockUser + ".\n It was locked at " + lockTime + ".\n",
                                CenterpointResources.Strings.Locked);
                    break;
                case LockReason.LockedForProcessing:
                    bEditNoError = false;
                    ZALDETIABox.Show(
                        CenterpointResources.Strings.TheQuoteIsBeingProcessedOrHasBeenQueuedForProcessingPleaseTryAgainInAFewMoments,
                        CenterpointResources.Strings.Notification);
                    break;
                case LockReason.Locked:
                    bEditNoError = false;
                    ZALDETIABox.Show(
                        CenterpointResources.Strings.TheQuoteIsBeingProcessedOrHasBeenQueuedForProcessingPleaseTryAgainInAFewMoments,
                        CenterpointResources.Strings.Notification);
                    break;
            }
            return bEditNoError;
        }

        /// <summary>
        /// Decides approval failure for the chosen line, which is the first line when the master
        /// has one special order line or none was selected. Without special order quotes, failure
        /// means a non-empty SpecialOrderChangesNotApproved; with them, it means a completed
        /// process that was not approved.
        /// </summary>
        private bool IsLineApprovalFailed(clsLineItemMaster oLIM, clsLineItem oLI)
        {
            bool b = false;

            if (!oAppObject.AppConfig.SpecialOrderQuotes)
            {
                if (oLIM.SpecialOrderLineCount() == 1 || oLI == null)
                {
                    if ((clsLineItem)oLIM.LineItems[0] != null &&
                        ((clsLineItem)oLIM.LineItems[0]).SpecialOrderChangesNotApproved != null &&
                        ((clsLineItem)oLIM.LineItems[0]).SpecialOrderChangesNotApproved.Length > 0)
                    {
                        b = true;
                    }
                }
                else
                {
                    if (oLI.SpecialOrderChangesNotApproved != null && oLI.SpecialOrderChangesNotApproved.Length > 0)
                    {
                        b = true;
                    }
                }
            }
            else
            {
                if (oLIM.SpecialOrderLineCount() == 1 || oLI == null)
                {
                    if ((clsLineItem)oLIM.LineItems[0] != null &&
                        ((clsLineItem)oLIM.LineItems[0]).SpecialOrderProcessComplete &&
                        !((clsLineItem)oLIM.LineItems[0]).SpecialOrderApproval)
                    {
                        b = true;
                    }
                }
                else
                {
                    if (oLI.SpecialOrderProcessComplete && !oLI.SpecialOrderApproval)
                    {
                        b = true;
                    }
                }
            }

            return b;
        }
        /// <summary>
        /// Returns the chosen line's SpecialOrderApproval, using the same line choice; false when
        /// the first line is null.
        /// </summary>
        private bool IsLineApproved(clsLineItemMaster oLIM, clsLineItem oLI)
        {
            bool b = false;

            if (oLIM.SpecialOrderLineCount() == 1 || oLI == null)
            {
                if ((clsLineItem)oLIM.LineItems[0] != null)
                {
                    b = ((clsLineItem)oLIM.LineItems[0]).SpecialOrderApproval;
                }
            }
            else
            {
                b = oLI.SpecialOrderApproval;
            }

            return b;
        }

        // SaveLineItemID must be called before calling CallConfigurator (implictly going through AnswerPK) which updates LineItemID to
        // connect new pricing factors with the existing lineItem
        private NameGUIDList SaveLineItemID(clsLineItemMaster lineItemMaster)
        {
            // Collects the ID and product code of each line, in line order.
            NameGUIDList NameGUIDList = new NameGUIDList();
            for (int i = 0; i < lineItemMaster.LineItems.Count; i++)
            {
                NameGUID g = new NameGUID();
                clsLineItem li = (clsLineItem)lineItemMaster.LineItems[i];
                g.ID = li.LineItemID;
                g.Name = li.ProductCode;
                NameGUIDList.Add(g);
            }
            return NameGUIDList;
        } 

        /// <summary>
        /// Adds a StatusData entry for every step the user may act on: steps that use the engineer
        /// group when the user has the Engineer right, or steps whose Users set contains the hash
        /// code of the lowercased user name. Entries follow the collection's enumeration order, and
        /// EditItem uses the first.
        /// </summary>
        private void GetSteps(ArrayList alSteps, CustomProcessConfiguration cpc)
        {
            foreach (DictionaryEntry entry in cpc.Steps)
            {
                CustomProcessStep cps = (CustomProcessStep) entry.Value;
                if ((
                        cps.UseEngineerGroupForSecurity &&
                        oAppObject.User.ValidateSecurity("Engineer"))
                    || cps.Users.Contains(oAppObject.User.UserName.ToLower().GetHashCode()))
                {
                    StatusData sd = new StatusData();
                    sd.status = cps.WaitingStatus;
                    sd.name = cps.WaitingName;
                    sd.Step = cps;
                    alSteps.Add(sd);
                }
            }
        }
        /// <summary>
        /// Same selection over the dynamic steps, which are keyed by integer.
        /// </summary>
        private void GetStepsDynamic(ArrayList alSteps, CustomProcessConfiguration cpc)
        {
            foreach (KeyValuePair<int, CustomProcessStepDynamic> kvp in cpc.DynamicSteps)
            {
                CustomProcessStepDynamic cps = kvp.Value;
                if ((
                        cps.UseEngineerGroupForSecurity &&
                        oAppObject.User.ValidateSecurity("Engineer"))
                    || cps.Users.Contains(oAppObject.User.UserName.ToLower().GetHashCode()))
                {
                    StatusDataDynamic sd = new StatusDataDynamic();
                    sd.status = cps.WaitingStatus;
                    sd.name = cps.WaitingName;
                    sd.Step = cps;
                    alSteps.Add(sd);
                }
            }
        }


        /// <summary>
        /// Creates the editable special order form from the configured assembly and class, with the
        /// class name matched without regard to case. An empty setting, a failed load, a missing
        /// type or a type that is not ICustomProcess falls back to the built-in FormSpecialOrder.
        /// The result is cast to Form, so a custom class must derive from Form.
        /// </summary>
        private ICustomProcess CreateCustomForm()
        {
            ICustomProcess custom = null;

            if(oAppObject.AppConfig.SpecialOrderAssembly.Length > 0 && 
                oAppObject.AppConfig.SpecialOrderClass.Length > 0)
            {
                try
                {
                    string s_Assembly = oAppObject.AppConfig.SpecialOrderAssembly;
                    string s_class = oAppObject.AppConfig.SpecialOrderClass;

                    Assembly Asm = Assembly.Load(s_Assembly);
                    if(Asm != null)
                    {
                        custom = (ICustomProcess) Asm.CreateInstance(s_class, true, BindingFlags.Default, null, null, null, null);
                    }
                }
                catch
                {
                    // Use default SpecialOrder
                }
            }
            if(custom != null)
            {
                return custom;
            }

            return new WeltaRia.SpecialOrder.FormSpecialOrder();
        }
        /// <summary>
        /// Same for the read-only form, using SpecialOrderReadOnlyClass and falling back to
        /// FormSpecialOrderReadOnly.
        /// </summary>
        private ICustomProcessReadOnly CreateCustomFormReadOnly()
        {
            ICustomProcessReadOnly custom = null;

            if (oAppObject.AppConfig.SpecialOrderAssembly.Length > 0 &&
                oAppObject.AppConfig.SpecialOrderReadOnlyClass.Length > 0)
            {
                try
                {
                    string s_Assembly = oAppObject.AppConfig.SpecialOrderAssembly;
                    string s_class = oAppObject.AppConfig.SpecialOrderReadOnlyClass;

                    Assembly Asm = Assembly.Load(s_Assembly);
                    if (Asm != null)
                    {
                        custom = (WeltaRia.SpecialOrder.ICustomProcessReadOnly)Asm.CreateInstance(s_class, true, BindingFlags.Default, null, null, null, null);
                    }
                }
                catch
                {
                    // Use default SpecialOrder
                }
            }
            if (custom != null)
            {
                return custom;
            }

            return new WeltaRia.SpecialOrder.FormSpecialOrderReadOnly();
        }

        #endregion

        #region Template Options

        /// <summary>
        /// Edits a clone of the target's template settings, so cancelling leaves the quote
        /// unchanged; accepted changes are applied to oSelQuote and the dialog closes with OK. This
        /// path does not call SaveData, so unsaved grid changes are not written into oSelQuote.
        /// </summary>
        private void btnTemplateOptions_Click(object sender, EventArgs e)
        {
            TemplateInfo templateSelected = oSelQuote.TemplateInfo.Clone();
            FormSelectTemplateOptions dlg = new FormSelectTemplateOptions(templateSelected, oAppObject, true);
            if (dlg.ShowDialog() == DialogResult.OK)
            {
                if (CreateFromTemplateShared.MakeTemplateChanges(oSelQuote, templateSelected, oAppObject, oUnselQuote,
                                                                 m_oProgrammingPoints, this) != DialogResult.Cancel)
                {
                    DialogResult = DialogResult.OK;
                }
                else
                {
                    // A cancelled template change shows an error captioned with the button text
                    // and keeps the dialog open.
                    ZALDETIABox.Show(CenterpointResources.Strings.ErrorChanging + oAppObject.AppConfig.SystemNameTemplateSingular + CenterpointResources.Strings.Options, btnTemplateOptions.Text);
                }
            }
        }
        #endregion
    }
}
