/*
 * A dialog that looks up one quote, either by quote number or by order (integration) number, and
 * hands the result back to the caller through read-only properties once it closes with OK. Both
 * Find buttons and Submit go through SearchForOurQuotes. It resets the per-search state, puts the
 * typed number into one field of a search object built by CreateSearchObject, runs the search and
 * reads the first result's first field as the quote GUID. Depending on its ImportQuoteLater
 * argument, it then either only flags the quote for a later import, or downloads it and lists its
 * line items in the combo box. Submit closes at once after a successful Find; otherwise it retries
 * the search and, on failure, shows a message chosen by the configured search type.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using ZALDETIA.AdvancedSearch;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.AdvancedSearch;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.ProgrammingPoints;
using WeltaRia.CenterpointResources;
using ZALDETIA.QuoteManagement;

namespace WeltaRia
{
  public class FormQuickFind : Form
  {
    #region Class Variables / Properties

    /// <summary>
    /// Chooses which search field receives the typed text: Order fills the "IntegrationID" field,
    /// Quote fills the "QuoteNumber" field.
    /// </summary>
    private enum SearchType
    {
      Quote = 1,
      Order = 2
    };

    private HelpProvider hpHelpProvider;

    private const string HELP_FILE_NAME = @"CenterPoint.chm";
    private const string HELP_FILE_TOPIC = @"CenterPoint/The_CenterPoint_Toolbar/Quick_Maintenance_Form.htm";
    private clsApplicationObject m_oAppObject;
    /// <summary>
    /// Set only when a search downloads the quote immediately; a search that defers the import does
    /// not assign it.
    /// </summary>
    private clsQuotation m_oQuote;
    /// <summary>
    /// Reset to Guid.Empty at the start of every search and then taken from the first result row,
    /// so it reflects only the latest search.
    /// </summary>
    private Guid m_gQuoteID;
    private bool m_bNeedToImportQuote;
    private bool m_bNeedToSaveQuote;
    /// <summary>
    /// Becomes true whenever a search yields a non-empty quote ID, even if the download that
    /// follows returns null; Submit closes straight away while it is true.
    /// </summary>
    private bool m_bValidQuote;
    /// <summary>
    /// These two flags are set when a search fills its field and are not reset by later searches.
    /// Only Submit's not-found message clears them, and they decide which message is shown.
    /// </summary>
    private bool m_bOrderNumberEntered;
    private bool m_bQuoteNumberEntered;

    /// <summary>
    /// Required designer variable.
    /// </summary>
    private System.ComponentModel.IContainer components = null;
    private System.Windows.Forms.Button butCancel;
    private System.Windows.Forms.Button butSubmit;
    private System.Windows.Forms.Label lblLineNumber;
    private System.Windows.Forms.ComboBox cmbLineNumbers;
    private System.Windows.Forms.Panel pnlQuote;
    private System.Windows.Forms.Button butFindQuote;
    private System.Windows.Forms.TextBox txtQuoteNumber;
    private System.Windows.Forms.Label lblQuote;
    private System.Windows.Forms.Panel pnlOrder;
    private System.Windows.Forms.Button butFindOrder;
    private System.Windows.Forms.TextBox txtOrderNumber;
    private System.Windows.Forms.Label lblOrder;
    private System.Windows.Forms.Panel pnlLineNumber;
    private System.Windows.Forms.Panel pnlButtons;
    private System.Windows.Forms.Label lblSizingLabel;

    public FormQuickFind(Icon icon, clsApplicationObject AppObject)
    {
      InitializeComponent();
      this.hpHelpProvider = new HelpProvider();

      this.HelpButton = true;

      this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;

      this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
      this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
      this.hpHelpProvider.SetShowHelp(this, true);
      this.Icon = icon;
      this.m_oAppObject = AppObject;

      this.AcceptButton = butSubmit;

      // Shows the quote panel, the order panel or both, following the configured search type; any
      // other value keeps the designer's visibility.
      switch (m_oAppObject.AppConfig.QFSearchType)
      {
        case ZALDETIA.CommonLibrary.QuickFindSearchType.Both:
          {
            this.pnlQuote.Visible = true;
            this.pnlOrder.Visible = true;
            break;
          }
        case ZALDETIA.CommonLibrary.QuickFindSearchType.Order:
          {
            this.pnlQuote.Visible = false;
            this.pnlOrder.Visible = true;
            break;
          }
        case ZALDETIA.CommonLibrary.QuickFindSearchType.Quote:
          {
            this.pnlQuote.Visible = true;
            this.pnlOrder.Visible = false;
            break;
          }
        default:
          break;
      }

      // The designer text of lblQuote is a format string, and its placeholder receives the
      // configured capitalised singular name for a quote.
      this.lblQuote.Text = string.Format(this.lblQuote.Text, m_oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps);
    }

    public clsQuotation Quote
    {
      get { return this.m_oQuote; }
    }

    public Guid QuoteID
    {
      get { return this.m_gQuoteID; }
    }

    public bool NeedToImportQuote
    {
      get
      {
        return this.m_bNeedToImportQuote;
      }
    }

    public bool NeedToSaveQuote
    {
      get
      {
        return this.m_bNeedToSaveQuote;
      }
    }

    /// <summary>
    /// Casts the selected combo item back to the NameGUID that LoadLineItems stored. Returns
    /// Guid.Empty when nothing is selected, for example when the quote was only flagged for import
    /// and the list stayed empty.
    /// </summary>
    public Guid LineItemMasterID
    {
      get
      {
        if (cmbLineNumbers.SelectedItem != null)
        {
          return ((NameGUID)cmbLineNumbers.SelectedItem).ID;
        }
        else
        {
          return Guid.Empty;
        }
      }
    }

    #endregion
    #region Class Functions

    /// <summary>
    /// LoadLines is passed on to DownloadQuote, eType picks the field to fill, and ImportQuoteLater
    /// skips the download so that only NeedToImportQuote is raised.
    /// </summary>
    private void SearchForOurQuotes(bool LoadLines, SearchType eType, bool ImportQuoteLater)
    {
      m_bNeedToImportQuote = false;
      m_bNeedToSaveQuote = false;
      m_bValidQuote = false;
      ClearList();
      m_gQuoteID = Guid.Empty;

      BaseAdvancedSearch search = CreateSearchObject();
      var liFields = search.SearchObject.FieldsList;

      // Stops at the first matching field. If no field has the expected name, the search runs
      // without a criterion and the entered flag keeps its old value.
      for (int i = 0; i < liFields.Count; i++)
      {
        Field fld = liFields[i];

        if (eType == SearchType.Order && fld.FieldName == "IntegrationID")
        {
          fld.Value = this.txtOrderNumber.Text;
          m_bOrderNumberEntered = true;
          break;
        }
        else if (eType == SearchType.Quote && fld.FieldName == "QuoteNumber")
        {
          fld.Value = this.txtQuoteNumber.Text;
          m_bQuoteNumberEntered = true;
          break;
        }
      }

      // Non-manufacturer users only query the web service search
      // when the network is available
      if (!m_oAppObject.User.Manufacturer)
      {
        if (this.m_oAppObject.NetworkIsAvailable)
        {
          search.UseWebService = true;
        }
        else
        {
          search.UseWebService = false;
        }
      }

      Cursor.Current = Cursors.WaitCursor;
      SearchResult results = search.DoSearch();
      Cursor.Current = Cursors.Default;

      // Only the first result row is used, and its first field must hold GUID text, because the
      // Guid constructor throws on anything else.
      if (results.SearchResultList.Count > 0)
      {
        FieldCollection Fields = results.SearchResultList[0];
        m_gQuoteID = new Guid(Fields.FieldsList[0].Value);
      }

      // For example, a found quote with ImportQuoteLater false and a non-manufacturer user sets
      // NeedToSaveQuote, downloads through QuoteImport and then fills the combo box.
      if (m_gQuoteID != System.Guid.Empty)
      {
        if (ImportQuoteLater)
        {
          this.m_bNeedToImportQuote = true;
        }
        else
        {
          if (!m_oAppObject.User.Manufacturer)
          {
            this.m_bNeedToSaveQuote = true;
          }
          m_oQuote = DownloadQuote(m_gQuoteID, LoadLines);
          if (m_oQuote != null)
          {
            LoadLineItems(m_oQuote);
          }
        }
        m_bValidQuote = true;
      }
      else
      {
        ClearList();
      }
    }

    /// <summary>
    /// BeginUpdate and EndUpdate stop the combo box from repainting while its items are removed.
    /// </summary>
    private void ClearList()
    {
      cmbLineNumbers.BeginUpdate();
      cmbLineNumbers.Items.Clear();
      cmbLineNumbers.EndUpdate();
    }

    /// <summary>
    /// Each line item master becomes a NameGUID whose Name is its display number and whose ID is
    /// its master ID; LineItemMasterID reads that ID back.
    /// </summary>
    private void LoadLineItems(clsQuotation oQuote)
    {
      foreach (clsLineItemMaster oLine in oQuote.LineItemMasters)
      {
        NameGUID ngLineMasterID = new NameGUID();
        ngLineMasterID.ID = oLine.LineItemMasterID;
        ngLineMasterID.Name = oLine.NumberForDisplay.ToString();
        cmbLineNumbers.Items.Add(ngLineMasterID);
      }
    }

    /// <summary>
    /// Manufacturer users load the quote from the application's data access; all other users import
    /// it through QuoteImport.
    /// </summary>
    private clsQuotation DownloadQuote(System.Guid gQuoteID, bool LoadLines)
    {
      if ((bool)m_oAppObject.User.Manufacturer)
      {
        return DownloadQuoteInternal(gQuoteID, LoadLines);
      }
      return DownloadQuoteExternal(gQuoteID, LoadLines);
    }

    private clsQuotation DownloadQuoteExternal(Guid quoteID, bool loadLines)
    {
      QuoteImport import = new QuoteImport(this.m_oAppObject);
      // The boolean arguments are passed to the importer as they stand; the loadLines argument is
      // not forwarded here.
      return import.DoImportQuoteAndLoadQuote(quoteID, false, true, false, false, false);
    }

    private clsQuotation DownloadQuoteInternal(Guid gQuoteID, bool LoadLines)
    {
      // Whatever LoadQuote returns is passed back, including null, and the line items are added
      // only to a non-null quote.
      clsQuotation oQuote = m_oAppObject.DataAccess.LoadQuote(gQuoteID);
      // Quote list must load line item masters to load the lines in the combo box; otherwise the lines aren't found
      // inside the Quote.QuoteLineItemPotentialGroupingStructures.
      if (LoadLines && oQuote != null)
      {
        ArrayList li = m_oAppObject.RemoteDataAccessSQL.GetAllLineItemMasters(oQuote.QuotationID);
        foreach (clsLineItemMaster oItemMaster in li)
        {
          oQuote.AddLineItemMaster(oItemMaster);
        }
      }
      return oQuote;
    }

    /// <summary>
    /// Builds a search whose manufacturer and web-service arguments are opposites, both taken from
    /// the user's Manufacturer flag. It is given the four configured remote servers, in order, plus
    /// the quote service before Initialize is called.
    /// </summary>
    private BaseAdvancedSearch CreateSearchObject()
    {
      BaseAdvancedSearch search = new BaseAdvancedSearch(m_oAppObject.User.UserID, m_oAppObject.User.Manufacturer, !m_oAppObject.User.Manufacturer, m_oAppObject.DataAccess, m_oAppObject);
      ArrayList liArray = new ArrayList();
      liArray.Add(m_oAppObject.AppConfig.RemoteServer1);
      liArray.Add(m_oAppObject.AppConfig.RemoteServer2);
      liArray.Add(m_oAppObject.AppConfig.RemoteServer3);
      liArray.Add(m_oAppObject.AppConfig.RemoteServer4);
      search.InitializeWebService(liArray, m_oAppObject.AppConfig.QuoteService);
      search.Initialize();
      return search;
    }

    /// <summary>
    /// An empty box does nothing. Otherwise the order box is cleared so that only one criterion
    /// remains, and the quote is downloaded with its lines loaded for the combo box.
    /// </summary>
    private void butFindQuote_Click(object sender, EventArgs e)
    {
      if (this.txtQuoteNumber.Text.Length > 0)
      {
        this.txtOrderNumber.Text = "";
        SearchForOurQuotes(true, SearchType.Quote, false);
      }
    }

    private void butFindOrder_Click(object sender, EventArgs e)
    {
      if (this.txtOrderNumber.Text.Length > 0)
      {
        this.txtQuoteNumber.Text = "";
        SearchForOurQuotes(true, SearchType.Order, false);
      }
    }

    /// <summary>
    /// When no Find has succeeded yet, Submit searches again without loading the extra line items.
    /// Quote text is tried before order text. Non-manufacturer users only get the import flag,
    /// while manufacturers download the quote directly.
    /// </summary>
    private void butSubmit_Click(object sender, EventArgs e)
    {
      if (!m_bValidQuote)
      {
        if (this.txtQuoteNumber.Text.Length > 0)
        {
          SearchForOurQuotes(false, SearchType.Quote, !m_oAppObject.User.Manufacturer);
        }
        else if (this.txtOrderNumber.Text.Length > 0)
        {
          SearchForOurQuotes(false, SearchType.Order, !m_oAppObject.User.Manufacturer);
        }


        // In Both mode an order not found takes precedence over a quote not found, and with
        // neither flag set the missing-criteria message appears. The flag used is cleared, so the
        // next failure with empty boxes asks for criteria again. Under an unknown search type no
        // message is shown and the dialog stays open.
        if (!m_bValidQuote)
        {
          string strMessage = "";
          string strTitle = "";
          switch (m_oAppObject.AppConfig.QFSearchType)
          {
            case QuickFindSearchType.Both:
              {
                strMessage = Strings.AQuoteOrOrderMustBeSelected;
                strTitle = Strings.MissingSearchCriteria;
                if (m_bOrderNumberEntered)
                {
                  strMessage = Strings.TheOrderCouldNotBeFound;
                  strTitle = Strings.OrderNotFound;
                  m_bOrderNumberEntered = false;
                  MessageBox.Show(this, strMessage, strTitle);
                }
                else if (m_bQuoteNumberEntered)
                {
                  strMessage = string.Format(Strings.TheQuoteCouldNotBeFound, m_oAppObject.AppConfig.SystemNameRetailQuoteSingular);
                  strTitle = string.Format(Strings.QuoteNotFound, m_oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps);
                  m_bQuoteNumberEntered = false;
                  MessageBox.Show(this, strMessage, strTitle);
                }
                else
                {
                  MessageBox.Show(this, strMessage, strTitle);
                }
                break;
              }
            case QuickFindSearchType.Order:
              {
                strMessage = Strings.AnOrderMustBeSelected;
                strTitle = Strings.SelectAnOrder;
                if (m_bOrderNumberEntered)
                {
                  strMessage = Strings.TheOrderCouldNotBeFound;
                  strTitle = Strings.OrderNotFound;
                  m_bOrderNumberEntered = false;
                }
                MessageBox.Show(this, strMessage, strTitle);
                break;
              }
            case QuickFindSearchType.Quote:
              {
                strMessage = Strings.AQuoteMustBeSelected;
                strTitle = Strings.SelectAQuote;
                if (m_bQuoteNumberEntered)
                {
                  strMessage = string.Format(Strings.TheQuoteCouldNotBeFound, m_oAppObject.AppConfig.SystemNameRetailQuoteSingular);
                  strTitle = string.Format(Strings.QuoteNotFound, m_oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps);
                  m_bQuoteNumberEntered = false;
                }
                MessageBox.Show(this, strMessage, strTitle);
                break;
              }
            default:
              break;

          }

        }
        else
        {
          // Setting DialogResult closes the modal dialog, after which the caller reads the quote
          // properties.
          this.DialogResult = DialogResult.OK;
        }
      }
      else
      {
        this.DialogResult = DialogResult.OK;
      }
    }

    #endregion

    /// <summary>
    /// Clean up any resources being used.
    /// </summary>
    protected override void Dispose(bool disposing)
    {
      if (disposing && (components != null))
      {
        components.Dispose();
      }
      base.Dispose(disposing);
    }

    #region Windows Form Designer generated code
    /// <summary>
    /// Required method for Designer support - do not modify
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent()
    {
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormQuickFind));
      this.butCancel = new System.Windows.Forms.Button();
      this.butSubmit = new System.Windows.Forms.Button();
      this.lblLineNumber = new System.Windows.Forms.Label();
      this.cmbLineNumbers = new System.Windows.Forms.ComboBox();
      this.pnlQuote = new System.Windows.Forms.Panel();
      this.butFindQuote = new System.Windows.Forms.Button();
      this.txtQuoteNumber = new System.Windows.Forms.TextBox();
      this.lblQuote = new System.Windows.Forms.Label();
      this.pnlOrder = new System.Windows.Forms.Panel();
      this.butFindOrder = new System.Windows.Forms.Button();
      this.txtOrderNumber = new System.Windows.Forms.TextBox();
      this.lblOrder = new System.Windows.Forms.Label();
      this.pnlLineNumber = new System.Windows.Forms.Panel();
      this.pnlButtons = new System.Windows.Forms.Panel();
      this.lblSizingLabel = new System.Windows.Forms.Label();
      this.pnlQuote.SuspendLayout();
      this.pnlOrder.SuspendLayout();
      this.pnlLineNumber.SuspendLayout();
      this.pnlButtons.SuspendLayout();
      this.SuspendLayout();
      // 
      // butCancel
      // 
      resources.ApplyResources(this.butCancel, "butCancel");
      this.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
      this.butCancel.Name = "butCancel";
      // 
      // butSubmit
      // 
      resources.ApplyResources(this.butSubmit, "butSubmit");
      this.butSubmit.Name = "butSubmit";
      this.butSubmit.Click += new System.EventHandler(this.butSubmit_Click);
      // 
      // lblLineNumber
      // 
      resources.ApplyResources(this.lblLineNumber, "lblLineNumber");
      this.lblLineNumber.Name = "lblLineNumber";
      // 
      // cmbLineNumbers
      // 
      resources.ApplyResources(this.cmbLineNumbers, "cmbLineNumbers");
      this.cmbLineNumbers.FormattingEnabled = true;
      this.cmbLineNumbers.Name = "cmbLineNumbers";
      // 
      // pnlQuote
      // 
      resources.ApplyResources(this.pnlQuote, "pnlQuote");
      this.pnlQuote.Controls.Add(this.butFindQuote);
      this.pnlQuote.Controls.Add(this.txtQuoteNumber);
      this.pnlQuote.Controls.Add(this.lblQuote);
      this.pnlQuote.Name = "pnlQuote";
      // 
      // butFindQuote
      // 
      resources.ApplyResources(this.butFindQuote, "butFindQuote");
      this.butFindQuote.Name = "butFindQuote";
      this.butFindQuote.Click += new System.EventHandler(this.butFindQuote_Click);
      // 
      // txtQuoteNumber
      // 
      resources.ApplyResources(this.txtQuoteNumber, "txtQuoteNumber");
      this.txtQuoteNumber.Name = "txtQuoteNumber";
      // 
      // lblQuote
      // 
      resources.ApplyResources(this.lblQuote, "lblQuote");
      this.lblQuote.Name = "lblQuote";
      // 
      // pnlOrder
      // 
      resources.ApplyResources(this.pnlOrder, "pnlOrder");
      this.pnlOrder.Controls.Add(this.butFindOrder);
      this.pnlOrder.Controls.Add(this.txtOrderNumber);
      this.pnlOrder.Controls.Add(this.lblOrder);
      this.pnlOrder.Name = "pnlOrder";
      // 
      // butFindOrder
      // 
      resources.ApplyResources(this.butFindOrder, "butFindOrder");
      this.butFindOrder.Name = "butFindOrder";
      this.butFindOrder.Click += new System.EventHandler(this.butFindOrder_Click);
      // 
      // txtOrderNumber
      // 
      resources.ApplyResources(this.txtOrderNumber, "txtOrderNumber");
      this.txtOrderNumber.Name = "txtOrderNumber";
      // 
      // lblOrder
      // 
      resources.ApplyResources(this.lblOrder, "lblOrder");
      this.lblOrder.Name = "lblOrder";
      // 
      // pnlLineNumber
      // 
      resources.ApplyResources(this.pnlLineNumber, "pnlLineNumber");
      this.pnlLineNumber.Controls.Add(this.cmbLineNumbers);
      this.pnlLineNumber.Controls.Add(this.lblLineNumber);
      this.pnlLineNumber.Name = "pnlLineNumber";
      // 
      // pnlButtons
      // 
      resources.ApplyResources(this.pnlButtons, "pnlButtons");
      this.pnlButtons.Controls.Add(this.butCancel);
      this.pnlButtons.Controls.Add(this.butSubmit);
      this.pnlButtons.Name = "pnlButtons";
      // 
      // lblSizingLabel
      // 
      this.lblSizingLabel.BackColor = System.Drawing.SystemColors.Control;
      resources.ApplyResources(this.lblSizingLabel, "lblSizingLabel");
      this.lblSizingLabel.Name = "lblSizingLabel";
      // 
      // FormQuickFind
      // 
      resources.ApplyResources(this, "$this");
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.Controls.Add(this.pnlButtons);
      this.Controls.Add(this.pnlLineNumber);
      this.Controls.Add(this.pnlOrder);
      this.Controls.Add(this.pnlQuote);
      this.Controls.Add(this.lblSizingLabel);
      this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
      this.MaximizeBox = false;
      this.MinimizeBox = false;
      this.Name = "FormQuickFind";
      this.pnlQuote.ResumeLayout(false);
      this.pnlQuote.PerformLayout();
      this.pnlOrder.ResumeLayout(false);
      this.pnlOrder.PerformLayout();
      this.pnlLineNumber.ResumeLayout(false);
      this.pnlButtons.ResumeLayout(false);
      this.ResumeLayout(false);
      this.PerformLayout();

    }
    #endregion
  }
}
