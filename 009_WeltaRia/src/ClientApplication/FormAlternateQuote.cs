/*
 * Collects the options for creating an alternate of an existing quotation: a name, a comment, a
 * change type and which line item masters to copy. On Load it fills in a default name and lists
 * each master, followed by its lines, in a checkable list view. It enables the change-type radio
 * buttons from the first configurator of type 0 and reshapes the dialog according to the
 * FullAlternateForm setting. OK rejects a blank name; otherwise SaveData builds a
 * CreateAlternateOptions into ChosenOptions and closes the dialog with OK. PreSelectedLIMs must be
 * set before Load for it to affect which masters start checked.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;
using ZALDETIA.HelperClasses;

using System;
using System.Collections.Generic;
using System.Windows.Forms;
using WeltaRia.CenterpointResources;

namespace WeltaRia.ClientApplication
{
  /// <summary>
  /// Dialog for creating an alternate quote.
  /// </summary>
  internal class FormAlternateQuote : System.Windows.Forms.Form
  {
    private const string HELP_FILE_NAME    = "CenterPoint.chm";
    private const string HELP_FILE_TOPIC   = "CenterPoint/The_Home_Screen/Create_Alternate_Quote_Form.htm";

    #region Private Member Variables
    /// <summary>
    /// Quote whose masters fill the list and are tested for deleted or canceled lines when deciding
    /// what may be checked and copied.
    /// </summary>
    private ZALDETIA.CommonLibrary.Quotation.clsQuotation m_oParentQuote;
    /// <summary>
    /// Supplies the configuration flags, user security and local data access that drive layout,
    /// defaults and filtering.
    /// </summary>
    private ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject;

    private System.ComponentModel.Container components;
    private System.Windows.Forms.Panel panel1;
    private System.Windows.Forms.Panel panel2;
    private System.Windows.Forms.Button BtnCancel;
    private System.Windows.Forms.Button BtnOK;
    private System.Windows.Forms.ListView listViewLines;
    private System.Windows.Forms.ColumnHeader columnHeader1;
    private System.Windows.Forms.ColumnHeader columnHeader2;
    #endregion

    #region Contructors and Destructors
		public FormAlternateQuote( System.Drawing.Icon icon, ZALDETIA.CommonLibrary.Quotation.clsQuotation parentQuote, ZALDETIA.ApplicationObject.clsApplicationObject appObject )
		{
			InitializeComponent();

      // The help provider is created here rather than in InitializeComponent; the help button and
      // F1 open the topic constant in the help file.
      this.hpHelpProvider = new System.Windows.Forms.HelpProvider();
      this.HelpButton = true;
      this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
      this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
      this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
      this.hpHelpProvider.SetShowHelp(this, true);
      

      this.textComment.MaxLength = 250;
      // Starts empty, so unless a caller replaces it before Load, every listed master that has no
      // deleted or canceled line is checked by default.
      this.PreSelectedLIMs = new List<System.Guid>();
      this.Icon = icon;
      this.m_oParentQuote = parentQuote;
      this.m_oAppObject = appObject;
      bool displayCopyLines = false;


      if (m_oAppObject.AppConfig.DisplayCopyLinesCheckBox)
      {
        displayCopyLines = true;
      }

      chkCopyCanceledLines.Visible = displayCopyLines;

      // Wired after InitializeComponent; from then on every attempt to check a row passes through
      // listViewLines_ItemCheck, which may veto it.
      this.listViewLines.ItemCheck += new ItemCheckEventHandler(this.listViewLines_ItemCheck);
		}

    /// <summary>
    /// Clean up any resources being used.
    /// </summary>
    protected override void Dispose( bool disposing )
    {
      if( disposing )
      {
        if(components != null)
        {
          components.Dispose();
        }
      }
      base.Dispose( disposing );
    }
    #endregion

    /// <summary>
    /// Stays null unless OK passes validation, because SaveData is its only setter.
    /// </summary>
    public CreateAlternateOptions ChosenOptions
    {
      get;
      private set;
    }
    
    /// <summary>
    /// In the short form this always yields None, even though HideShowOptions checks the global
    /// radio there. Otherwise, if neither None nor Global is checked, it falls through to
    /// GlobalChangesSeries.
    /// </summary>
    private CreateAlternateOptions.AlternateChangeTypes OptionChanges
    {
      get
      {
        if (!m_oAppObject.AppConfig.FullAlternateForm)
        {
          return CreateAlternateOptions.AlternateChangeTypes.None;
        }
        if (radioButtonNone.Checked)
        {
          return CreateAlternateOptions.AlternateChangeTypes.None;
        }
        else if (radioButtonGlobalChanges.Checked)
        {
          return CreateAlternateOptions.AlternateChangeTypes.GlobalChanges;
        }
        return CreateAlternateOptions.AlternateChangeTypes.GlobalChangesSeries;
      }
    }

    /// <summary>
    /// Guids are matched against LineItemMasterID or OriginalLineItemMasterID, but only when the
    /// list holds more than one entry.
    /// </summary>
    public List<Guid> PreSelectedLIMs
    {
      get;
      set;
    }


		#region Windows Form Designer generated code
    private System.Windows.Forms.Panel panel7;
    private System.Windows.Forms.Label label1;
    private System.Windows.Forms.TextBox textQuoteName;
    private System.Windows.Forms.RadioButton radioButtonNone;
    private System.Windows.Forms.RadioButton radioButtonGlobalChanges;
    private System.Windows.Forms.ColumnHeader columnHeader3;
    private System.Windows.Forms.ColumnHeader columnHeader4;
    private System.Windows.Forms.RadioButton radioSeriesChanges;
    private System.Windows.Forms.Button butUnCheckAll;
    private System.Windows.Forms.Label label2;
    private System.Windows.Forms.TextBox textComment;
    private System.Windows.Forms.CheckBox chkCopyCanceledLines;
    private Panel panelSelectLines;
    private Panel panelAltChanges;
    private GroupBox groupBoxAltChanges;
    private Panel panelButtons;
    private Panel PanelAltChanges2;
    private Panel PanelAltChanges3;
    private GroupBox groupBoxSelectLines;
    private HelpProvider hpHelpProvider;
    private Button butCheckAll;
    

		#endregion  // Windows Form Designer generated code

		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormAlternateQuote));
            this.panel1 = new System.Windows.Forms.Panel();
            this.BtnCancel = new System.Windows.Forms.Button();
            this.BtnOK = new System.Windows.Forms.Button();
            this.panel2 = new System.Windows.Forms.Panel();
            this.PanelAltChanges3 = new System.Windows.Forms.Panel();
            this.groupBoxSelectLines = new System.Windows.Forms.GroupBox();
            this.panelSelectLines = new System.Windows.Forms.Panel();
            this.listViewLines = new System.Windows.Forms.ListView();
            this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader3 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader4 = new System.Windows.Forms.ColumnHeader();
            this.panelButtons = new System.Windows.Forms.Panel();
            this.chkCopyCanceledLines = new System.Windows.Forms.CheckBox();
            this.butUnCheckAll = new System.Windows.Forms.Button();
            this.butCheckAll = new System.Windows.Forms.Button();
            this.PanelAltChanges2 = new System.Windows.Forms.Panel();
            this.panelAltChanges = new System.Windows.Forms.Panel();
            this.groupBoxAltChanges = new System.Windows.Forms.GroupBox();
            this.radioSeriesChanges = new System.Windows.Forms.RadioButton();
            this.radioButtonGlobalChanges = new System.Windows.Forms.RadioButton();
            this.radioButtonNone = new System.Windows.Forms.RadioButton();
            this.panel7 = new System.Windows.Forms.Panel();
            this.label2 = new System.Windows.Forms.Label();
            this.textComment = new System.Windows.Forms.TextBox();
            this.label1 = new System.Windows.Forms.Label();
            this.textQuoteName = new System.Windows.Forms.TextBox();
            this.panel1.SuspendLayout();
            this.panel2.SuspendLayout();
            this.PanelAltChanges3.SuspendLayout();
            this.groupBoxSelectLines.SuspendLayout();
            this.panelSelectLines.SuspendLayout();
            this.panelButtons.SuspendLayout();
            this.PanelAltChanges2.SuspendLayout();
            this.panelAltChanges.SuspendLayout();
            this.groupBoxAltChanges.SuspendLayout();
            this.panel7.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.BtnCancel);
            this.panel1.Controls.Add(this.BtnOK);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // BtnCancel
            // 
            resources.ApplyResources(this.BtnCancel, "BtnCancel");
            this.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.BtnCancel.Name = "BtnCancel";
            // 
            // BtnOK
            // 
            resources.ApplyResources(this.BtnOK, "BtnOK");
            this.BtnOK.Name = "BtnOK";
            this.BtnOK.Click += new System.EventHandler(this.BtnOK_Click);
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.PanelAltChanges3);
            this.panel2.Controls.Add(this.PanelAltChanges2);
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Name = "panel2";
            // 
            // PanelAltChanges3
            // 
            this.PanelAltChanges3.Controls.Add(this.groupBoxSelectLines);
            resources.ApplyResources(this.PanelAltChanges3, "PanelAltChanges3");
            this.PanelAltChanges3.Name = "PanelAltChanges3";
            // 
            // groupBoxSelectLines
            // 
            this.groupBoxSelectLines.Controls.Add(this.panelSelectLines);
            this.groupBoxSelectLines.Controls.Add(this.panelButtons);
            resources.ApplyResources(this.groupBoxSelectLines, "groupBoxSelectLines");
            this.groupBoxSelectLines.Name = "groupBoxSelectLines";
            this.groupBoxSelectLines.TabStop = false;
            // 
            // panelSelectLines
            // 
            this.panelSelectLines.Controls.Add(this.listViewLines);
            resources.ApplyResources(this.panelSelectLines, "panelSelectLines");
            this.panelSelectLines.Name = "panelSelectLines";
            // 
            // listViewLines
            // 
            this.listViewLines.CheckBoxes = true;
            this.listViewLines.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1,
            this.columnHeader2,
            this.columnHeader3,
            this.columnHeader4});
            resources.ApplyResources(this.listViewLines, "listViewLines");
            this.listViewLines.FullRowSelect = true;
            this.listViewLines.Name = "listViewLines";
            this.listViewLines.UseCompatibleStateImageBehavior = false;
            this.listViewLines.View = System.Windows.Forms.View.Details;
            // 
            // columnHeader1
            // 
            resources.ApplyResources(this.columnHeader1, "columnHeader1");
            // 
            // columnHeader2
            // 
            resources.ApplyResources(this.columnHeader2, "columnHeader2");
            // 
            // columnHeader3
            // 
            resources.ApplyResources(this.columnHeader3, "columnHeader3");
            // 
            // columnHeader4
            // 
            resources.ApplyResources(this.columnHeader4, "columnHeader4");
            // 
            // panelButtons
            // 
            this.panelButtons.Controls.Add(this.chkCopyCanceledLines);
            this.panelButtons.Controls.Add(this.butUnCheckAll);
            this.panelButtons.Controls.Add(this.butCheckAll);
            resources.ApplyResources(this.panelButtons, "panelButtons");
            this.panelButtons.Name = "panelButtons";
            // 
            // chkCopyCanceledLines
            // 
            resources.ApplyResources(this.chkCopyCanceledLines, "chkCopyCanceledLines");
            this.chkCopyCanceledLines.Name = "chkCopyCanceledLines";
            this.chkCopyCanceledLines.UseVisualStyleBackColor = true;
            this.chkCopyCanceledLines.CheckedChanged += new System.EventHandler(this.chkCopyCanceledLines_CheckedChanged);
            // 
            // butUnCheckAll
            // 
            resources.ApplyResources(this.butUnCheckAll, "butUnCheckAll");
            this.butUnCheckAll.Name = "butUnCheckAll";
            this.butUnCheckAll.Click += new System.EventHandler(this.button1_Click);
            // 
            // butCheckAll
            // 
            resources.ApplyResources(this.butCheckAll, "butCheckAll");
            this.butCheckAll.Name = "butCheckAll";
            this.butCheckAll.Click += new System.EventHandler(this.butCheckAll_Click);
            // 
            // PanelAltChanges2
            // 
            this.PanelAltChanges2.Controls.Add(this.panelAltChanges);
            this.PanelAltChanges2.Controls.Add(this.panel7);
            resources.ApplyResources(this.PanelAltChanges2, "PanelAltChanges2");
            this.PanelAltChanges2.Name = "PanelAltChanges2";
            // 
            // panelAltChanges
            // 
            this.panelAltChanges.Controls.Add(this.groupBoxAltChanges);
            resources.ApplyResources(this.panelAltChanges, "panelAltChanges");
            this.panelAltChanges.Name = "panelAltChanges";
            // 
            // groupBoxAltChanges
            // 
            this.groupBoxAltChanges.Controls.Add(this.radioSeriesChanges);
            this.groupBoxAltChanges.Controls.Add(this.radioButtonGlobalChanges);
            this.groupBoxAltChanges.Controls.Add(this.radioButtonNone);
            resources.ApplyResources(this.groupBoxAltChanges, "groupBoxAltChanges");
            this.groupBoxAltChanges.Name = "groupBoxAltChanges";
            this.groupBoxAltChanges.TabStop = false;
            // 
            // radioSeriesChanges
            // 
            resources.ApplyResources(this.radioSeriesChanges, "radioSeriesChanges");
            this.radioSeriesChanges.Name = "radioSeriesChanges";
            // 
            // radioButtonGlobalChanges
            // 
            resources.ApplyResources(this.radioButtonGlobalChanges, "radioButtonGlobalChanges");
            this.radioButtonGlobalChanges.Name = "radioButtonGlobalChanges";
            // 
            // radioButtonNone
            // 
            resources.ApplyResources(this.radioButtonNone, "radioButtonNone");
            this.radioButtonNone.Checked = true;
            this.radioButtonNone.Name = "radioButtonNone";
            this.radioButtonNone.TabStop = true;
            // 
            // panel7
            // 
            this.panel7.Controls.Add(this.label2);
            this.panel7.Controls.Add(this.textComment);
            this.panel7.Controls.Add(this.label1);
            this.panel7.Controls.Add(this.textQuoteName);
            resources.ApplyResources(this.panel7, "panel7");
            this.panel7.Name = "panel7";
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // textComment
            // 
            resources.ApplyResources(this.textComment, "textComment");
            this.textComment.Name = "textComment";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // textQuoteName
            // 
            resources.ApplyResources(this.textQuoteName, "textQuoteName");
            this.textQuoteName.Name = "textQuoteName";
            // 
            // FormAlternateQuote
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.panel1);
            this.Name = "FormAlternateQuote";
            this.Load += new System.EventHandler(this.FormAlternateQuote_Load);
            this.panel1.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.PanelAltChanges3.ResumeLayout(false);
            this.groupBoxSelectLines.ResumeLayout(false);
            this.panelSelectLines.ResumeLayout(false);
            this.panelButtons.ResumeLayout(false);
            this.panelButtons.PerformLayout();
            this.PanelAltChanges2.ResumeLayout(false);
            this.panelAltChanges.ResumeLayout(false);
            this.groupBoxAltChanges.ResumeLayout(false);
            this.groupBoxAltChanges.PerformLayout();
            this.panel7.ResumeLayout(false);
            this.panel7.PerformLayout();
            this.ResumeLayout(false);

		}

    private void butCheckAll_Click(object sender, EventArgs e)
    {
      CheckAll();
    }

    /// <summary>
    /// Only rows with a Tag, that is master rows, are checked; line rows carry no Tag. ItemCheck
    /// can still leave a master unchecked.
    /// </summary>
    private void CheckAll()
    { 
      this.listViewLines.BeginUpdate();
      foreach (ListViewItem lvi in this.listViewLines.Items)
      {
        if (lvi.Tag != null)
        {
          lvi.Checked = true;
        }
      }
      this.listViewLines.EndUpdate();
    }

    /// <summary>
    /// Unlike CheckAll, this clears every row, including untagged line rows.
    /// </summary>
    private void button1_Click(object sender, EventArgs e)
    {
      this.listViewLines.BeginUpdate();
      foreach(ListViewItem lvi in this.listViewLines.Items)
        lvi.Checked = false;
      this.listViewLines.EndUpdate();
    }

    private void FormAlternateQuote_Load(object sender, EventArgs e)
    {
      this.Initialize();
    }

    /// <summary>
    /// Order matters: the list is filled before HideShowOptions may hide it, and CheckOptions sets
    /// Enabled before visibility is adjusted.
    /// </summary>
    private void Initialize()
    {
      this.textQuoteName.Text = CreateAlternateStatic.GetDefaultQuotationName(m_oAppObject, m_oParentQuote);

      this.LoadLineItems();
      this.CheckOptions();

      this.HideShowOptions();
      
      this.butCheckAll.Text = m_oAppObject.AppConfig.AlternateQuoteFormCheckAllButtonCaption;
      this.butUnCheckAll.Text = m_oAppObject.AppConfig.AlternateQuoteFormUnCheckAllButtonCaption;
      // Lays the buttons out left to right with a 2-pixel gap, e.g. Check All at Left 10 and Width
      // 80 puts Uncheck All at 92.
      this.butUnCheckAll.Left = this.butCheckAll.Left + this.butCheckAll.Width + 2;
      chkCopyCanceledLines.Left = this.butUnCheckAll.Left + this.butUnCheckAll.Width + 2;
      if (m_oAppObject.AppConfig.DisplayCopyLinesCheckBox)
      {
        chkCopyCanceledLines.Text = m_oAppObject.AppConfig.CopyLinesCheckBoxText;
      }

      this.textQuoteName.MaxLength = CreateAlternateStatic.GetQuotationNameMaxLength(m_oAppObject);

      // The resource texts act as format strings taking the singular quote name, so this
      // substitution works only once per form instance.
      this.Text = string.Format(this.Text, m_oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps);
      this.label1.Text = String.Format(this.label1.Text, m_oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps);
    }

    /// <summary>
    /// Each master becomes a tagged parent row, followed by untagged child rows numbered
    /// "master-line", e.g. "3-2". SaveData reads only tagged rows.
    /// </summary>
    private void LoadLineItems()
    {
      this.listViewLines.BeginUpdate();

      foreach (clsLineItemMaster lim in m_oParentQuote.LineItemMasters)
      {
        // Masters flagged Deleted are listed only when the copy-lines checkbox is displayed.
        if ((m_oAppObject.AppConfig.DisplayCopyLinesCheckBox || lim.Deleted == false))
        {
          bool hasDeletedOrCanceledLine = CopyQuoteHelper.HasDeletedOrCanceledLine(m_oParentQuote, lim);
          // A master with a deleted or canceled line is skipped only when
          // RemoveCanceledAndDeletedLinesForCreateAlternate is on; otherwise it is shown grayed.
          if (hasDeletedOrCanceledLine == false || !m_oAppObject.AppConfig.RemoveCanceledAndDeletedLinesForCreateAlternate)
          {
            // With zero or one preselected Guid every master defaults to checked; with, say,
            // three, only masters matching one of them do.
            bool blnIsCheckedByDefault = this.PreSelectedLIMs.Count <= 1;
            if (this.PreSelectedLIMs.Count > 1)
            {
              foreach (Guid g in this.PreSelectedLIMs)
              {
                if (g == lim.LineItemMasterID || g == lim.OriginalLineItemMasterID)
                {
                  blnIsCheckedByDefault = true;
                  break;
                }
              }
            }

            ListViewItem parent = new ListViewItem();

            parent.Text = lim.NumberForDisplay.ToString();
            parent.SubItems.Add(lim.Quantity.ToString());

            parent.Tag = lim;

            parent.Checked = blnIsCheckedByDefault;
            // Gray marks the master and unchecks it, overriding any preselection.
            if (hasDeletedOrCanceledLine == true)
            {
              parent.BackColor = System.Drawing.Color.Gray;
              parent.Checked = false;
            }

            this.listViewLines.Items.Add(parent);

            foreach (clsLineItem li in lim.LineItems)
            {
              ListViewItem child = new ListViewItem();

              if (hasDeletedOrCanceledLine == true)
              {
                child.BackColor = System.Drawing.Color.Gray;
              }
              else
              {
                child.BackColor = System.Drawing.Color.Beige;
              }

              child.Text = lim.NumberForDisplay.ToString() + "-" + li.Number.ToString();
              child.SubItems.Add(li.Quantity.ToString());
              child.SubItems.Add(this.ConvertString(li.Description));
              child.SubItems.Add(this.ConvertString(li.Room));

              this.listViewLines.Items.Add(child);
            }
          }
        }
      }

      this.listViewLines.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent);
      this.listViewLines.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize);

      this.listViewLines.EndUpdate();

      // Load Deleted Line items
      if (m_oAppObject.AppConfig.DisplayCopyLinesCheckBox) this.LoadDeletedLineItems();
    }

    /// <summary>
    /// Masters pending deletion are appended after the live ones, always gray and unchecked; the
    /// copy-lines checkbox can later toggle those flagged Deleted.
    /// </summary>
    private void LoadDeletedLineItems()
    {
      this.listViewLines.BeginUpdate();

      foreach (clsLineItemMaster lim in m_oParentQuote.LineItemMasterListToDelete)
      {
        ListViewItem parent = new ListViewItem();

        parent.Text = lim.NumberForDisplay.ToString();
        parent.SubItems.Add(lim.Quantity.ToString());

        parent.Tag = lim;

        parent.BackColor = System.Drawing.Color.Gray;
        parent.Checked = false;

        this.listViewLines.Items.Add(parent);

        foreach (clsLineItem li in lim.LineItems)
        {
          ListViewItem child = new ListViewItem();

          child.BackColor = System.Drawing.Color.Gray;

          child.Text = lim.NumberForDisplay.ToString() + "-" + li.Number.ToString();
          child.SubItems.Add(li.Quantity.ToString());
          child.SubItems.Add(this.ConvertString(li.Description));
          child.SubItems.Add(this.ConvertString(li.Room));

          this.listViewLines.Items.Add(child);
        }

      }

      this.listViewLines.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent);
      this.listViewLines.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize);

      this.listViewLines.EndUpdate();
    }

    /// <summary>
    /// Flattens multi-line text for a single list cell. Environment.NewLine is replaced first, so
    /// on Windows "a\r\nb" becomes "a b" with one space, not two.
    /// </summary>
    private string ConvertString(string input)
    {
      return input.Replace(Environment.NewLine, " ").Replace("\n", " ").Replace("\r", " ");
    }

    /// <summary>
    /// The full form shows the line list; a user passing the DisableXMLDrivenGlobalChangeOptions
    /// security check loses the global option, and series moves into its place.
    /// </summary>
    private void HideShowOptions()
    {
      if (m_oAppObject.AppConfig.FullAlternateForm)
      {
        this.panelSelectLines.Visible = true;

        if (m_oAppObject.User.ValidateSecurity("DisableXMLDrivenGlobalChangeOptions"))
        {
          this.radioButtonGlobalChanges.Visible = false;
          this.radioSeriesChanges.Left = this.radioButtonGlobalChanges.Left;
        }
      }
      else
      {
        // The short form hides the line list and series option, relabels the global radio as "all
        // lines", preselects it and shrinks the height to 184. SaveData then reads radioButtonNone
        // to choose between copying no lines and copying all eligible ones.
        this.panelSelectLines.Visible = false;
        this.radioSeriesChanges.Visible = false;

        this.radioButtonGlobalChanges.Text = Strings.AllLinesOptionButtonCaption;
        this.groupBoxAltChanges.Text = Strings.SelectLinesGroupBoxCaption;
        this.groupBoxSelectLines.Visible = false;

        this.radioButtonGlobalChanges.Checked = true;

        this.Height =                 184;

      }
    }

    /// <summary>
    /// BtnOK has no DialogResult of its own, so the dialog stays open when validation fails; only a
    /// successful save sets OK and closes it.
    /// </summary>
    private void BtnOK_Click(object sender, EventArgs e)
    {
      if (this.EditData())
      {
        this.SaveData();
        this.DialogResult = DialogResult.OK;
      }
    }

    /// <summary>
    /// A name made only of spaces counts as empty and is rejected with an error box.
    /// </summary>
    private bool EditData()
    {
      bool blnReturn = true;

      if (this.textQuoteName.Text.Trim().Length == 0)
      {
        blnReturn = false;
        ZALDETIABox.Show(Strings.AQuoteNameIsRequired, Strings.Error);
      }
      
      return blnReturn;
    }

    /// <summary>
    /// Unchecking is never blocked. Checking is vetoed for untagged line rows and, when the
    /// copy-lines checkbox is hidden, for masters with deleted or canceled lines.
    /// </summary>
    private void listViewLines_ItemCheck(object sender, System.Windows.Forms.ItemCheckEventArgs e)
    {
      if (e.NewValue == System.Windows.Forms.CheckState.Checked)
      {
        if (this.listViewLines.Items[e.Index].Tag == null)
        {
          e.NewValue = CheckState.Unchecked;
          return;
        }

        if (!m_oAppObject.AppConfig.DisplayCopyLinesCheckBox)
        {
          clsLineItemMaster lim = (clsLineItemMaster)this.listViewLines.Items[e.Index].Tag;
          if (CopyQuoteHelper.HasDeletedOrCanceledLine(m_oParentQuote, lim))
          {
            e.NewValue = CheckState.Unchecked;
          }
        }
      }
    }

    /// <summary>
    /// Only the first configurator of type 0 decides. If there is none, both radio buttons keep
    /// their designer Enabled state.
    /// </summary>
    private void CheckOptions()
    {
      List<ConfiguratorStruct> configs = m_oAppObject.LocalDataAccess.GetAllConfigurators(false, false);
      foreach (ConfiguratorStruct config in configs)
      {
        if (config.ConfiguratorType == 0)
        {
          if (config.GlobalChanges != null && config.GlobalChanges.Length > 0)
          {
            this.radioButtonGlobalChanges.Enabled = true;
          }
          else
          {
            this.radioButtonGlobalChanges.Enabled = false;
          }

          if (config.GlobalChangesSeries != null && config.GlobalChangesSeries.Length > 0)
          {
            this.radioSeriesChanges.Enabled = true;
          }
          else
          {
            this.radioSeriesChanges.Enabled = false;
          }
          break;
        }
      }
    }

    private void SaveData()
    {
      CreateAlternateOptions chosenOptions = new CreateAlternateOptions();
      chosenOptions.ChangeType = this.OptionChanges;
      chosenOptions.QuotationName = this.textQuoteName.Text.Trim();
      chosenOptions.Comment = this.textComment.Text.Trim();

      // Masters with deleted or canceled lines are copied only if the box is checked, the helper
      // allows them and the full form is in use.
      bool isCanceledLinesVisibleAndChecked = this.chkCopyCanceledLines.Checked && CreateAlternateStatic.AllowDeletedOrCanceledLinesOnAlternates(m_oAppObject)
                                              && m_oAppObject.AppConfig.FullAlternateForm; 

      List<Guid> lims = new List<Guid>();
      if (m_oAppObject.AppConfig.FullAlternateForm)
      {
        // Full form: the IDs of checked master rows are collected in list order, skipping masters
        // with deleted or canceled lines unless the flag above allows them.
        foreach (ListViewItem lvi in this.listViewLines.Items)
        {
          if (lvi.Checked == true && lvi.Tag != null)
          {
            clsLineItemMaster lim = (clsLineItemMaster)lvi.Tag;

            if (isCanceledLinesVisibleAndChecked || !CopyQuoteHelper.HasDeletedOrCanceledLine(m_oParentQuote, lim))
            {
              lims.Add(lim.LineItemMasterID);
            }
          }
        }
      }
      else
      {
        // Short form: "None" copies no masters; otherwise every master in LineItemMasters without
        // a deleted or canceled line is copied, and the pending-delete list is not consulted.
        if (this.radioButtonNone.Checked)
        { 
          
        }
        else
        { 
          foreach(clsLineItemMaster lim in m_oParentQuote.LineItemMasters)
          {
            if (!CopyQuoteHelper.HasDeletedOrCanceledLine(m_oParentQuote, lim))
            {
              lims.Add(lim.LineItemMasterID);
            }
          }
        }
      }

      // Always a non-null array, empty when nothing qualifies.
      chosenOptions.LineItemMastersToCopy = lims.ToArray();
      this.ChosenOptions = chosenOptions;
    }

    /// <summary>
    /// Only masters whose Deleted flag is set follow the checkbox; masters with canceled lines that
    /// are not flagged Deleted keep their state.
    /// </summary>
    private void chkCopyCanceledLines_CheckedChanged(object sender, EventArgs e)
    {
      foreach (ListViewItem lvi in this.listViewLines.Items)
      {
        if (lvi.Tag != null && lvi.Tag is clsLineItemMaster && ((clsLineItemMaster)lvi.Tag).Deleted)
        {
          lvi.Checked = this.chkCopyCanceledLines.Checked;
        }
      }
    }

  }
}
