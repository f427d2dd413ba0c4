/*
 * A dialog that hosts a ProjectControl listing quotes with errors and re-raises that control's
 * select, delete-error and download events as its own public events. The constructor attaches the
 * relays before it initialises the control. It then formats the captions with the configured quote
 * names and lets any non-empty translation text replace each caption. Selecting a quote closes the
 * dialog with OK only when something handles SelectedQuote.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using WeltaRia.ProgrammingPoints;

namespace WeltaRia
{
  public class FormQuoteErrors : Form
  {
    private HelpProvider hpHelpProvider;

    private const string HELP_FILE_NAME = @"CenterPoint.chm";
    private const string HELP_FILE_TOPIC = @"CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

    private System.Windows.Forms.GroupBox groupBox1;
    private ProjectControl projectControl1;
    private System.Windows.Forms.Panel panel1;
    private System.Windows.Forms.Label label1;

    /// <summary>
    /// Required designer variable.
    /// </summary>
    private System.ComponentModel.Container components = null;

    public event OnSelectedQuoteHandler SelectedQuote;
    public event OnDeleteQuoteErrorHandler DeleteQuoteError;
    public event OnDownloadQuoteHandler DownloadQuote;

    public FormQuoteErrors(clsApplicationObject oAO, SimpleQuoteOperations oSQO, Icon icon, AProgrammingPoints programmingPoints)
    {
      InitializeComponent();
      this.hpHelpProvider = new HelpProvider();

      this.HelpButton = true;

      this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;

      this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
      this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
      this.hpHelpProvider.SetShowHelp(this, true);

      this.Icon = icon;

      // The control's three events are routed to the relay methods below, each of which forwards
      // to the matching event of this form.
      this.projectControl1.SelectedQuote += new ProjectControl.OnSelectedQuoteHandler(OnSelectedQuote);
      this.projectControl1.DeleteQuoteError += new ProjectControl.OnDeleteQuoteErrorHandler(OnDeleteQuote);
      this.projectControl1.DownloadQuote += new ProjectControl.OnDownloadQuoteHandler(OnDownloadQuote);
      this.projectControl1.Initialize(oAO, oSQO, false, true, programmingPoints);

      // Each designer caption is a format string: the title and group box take a capitalised name,
      // and label1 takes the plural name as {0} and the singular name as {1}.
      this.Text = string.Format(this.Text, oAO.AppConfig.SystemNameRetailQuoteSingularCaps);
      this.groupBox1.Text = string.Format(this.groupBox1.Text, oAO.AppConfig.SystemNameRetailQuotePluralCaps);
      this.label1.Text = string.Format(this.label1.Text, oAO.AppConfig.SystemNameRetailQuotePlural, oAO.AppConfig.SystemNameRetailQuoteSingular);

      //Translations override the default texts
      if (!String.IsNullOrEmpty(oAO.TranslationConfig.QuotesErrors))
      {
        this.Text = oAO.TranslationConfig.QuotesErrors;
      }
      if (!String.IsNullOrEmpty(oAO.TranslationConfig.QuotesWithErrors))
      {
        this.groupBox1.Text = oAO.TranslationConfig.QuotesWithErrors;
      }
      if (!String.IsNullOrEmpty(oAO.TranslationConfig.TheAboveQuotesHaveErrorsYouCanViewAndClearTheErrorsByRightClickingOnTheQuote))
      {
        this.label1.Text = oAO.TranslationConfig.TheAboveQuotesHaveErrorsYouCanViewAndClearTheErrorsByRightClickingOnTheQuote;
      }
    }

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

    /// <summary>
    /// With a subscriber, it forwards the ID, sets DialogResult to OK, which closes the modal form,
    /// and returns true. Without one it returns false and the dialog stays open.
    /// </summary>
    public bool OnSelectedQuote(Guid gQuoteID)
    {
      if (SelectedQuote != null)
      {
        SelectedQuote(gQuoteID);
        this.DialogResult = DialogResult.OK;
        return true;
      }
      return false;
    }

    /// <summary>
    /// The control is refreshed with UpdateMe only after a subscriber has handled the deletion;
    /// with no subscriber nothing happens at all.
    /// </summary>
    public void OnDeleteQuote(Guid gQuoteID)
    {
      if (DeleteQuoteError != null)
      {
        DeleteQuoteError(gQuoteID);
        this.projectControl1.UpdateMe();
      }
    }

    /// <summary>
    /// Passes all five arguments on unchanged, and does nothing if no subscriber is attached.
    /// </summary>
    public void OnDownloadQuote(Guid quoteID, bool suppressMessage, bool loadAllLines, bool useQuoteCache, bool suppressErrorMessage)
    {
      if (DownloadQuote != null)
      {
        DownloadQuote(quoteID, suppressMessage, loadAllLines, useQuoteCache, suppressErrorMessage);
      }
    }

    #region Windows Form Designer generated code
    /// <summary>
    /// Required method for Designer support - do not modify
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent()
    {
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormQuoteErrors));
      this.groupBox1 = new System.Windows.Forms.GroupBox();
      this.projectControl1 = new ProjectControl();
      this.panel1 = new System.Windows.Forms.Panel();
      this.label1 = new System.Windows.Forms.Label();
      this.groupBox1.SuspendLayout();
      this.panel1.SuspendLayout();
      this.SuspendLayout();
      // 
      // groupBox1
      // 
      this.groupBox1.Controls.Add(this.projectControl1);
      resources.ApplyResources(this.groupBox1, "groupBox1");
      this.groupBox1.Name = "groupBox1";
      this.groupBox1.TabStop = false;
      // 
      // projectControl1
      // 
      resources.ApplyResources(this.projectControl1, "projectControl1");
      this.projectControl1.Name = "projectControl1";
      // 
      // panel1
      // 
      this.panel1.Controls.Add(this.label1);
      resources.ApplyResources(this.panel1, "panel1");
      this.panel1.Name = "panel1";
      // 
      // label1
      // 
      resources.ApplyResources(this.label1, "label1");
      this.label1.Name = "label1";
      // 
      // FormQuoteErrors
      // 
      resources.ApplyResources(this, "$this");
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.Controls.Add(this.panel1);
      this.Controls.Add(this.groupBox1);
      this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
      this.MaximizeBox = false;
      this.MinimizeBox = false;
      this.Name = "FormQuoteErrors";
      this.groupBox1.ResumeLayout(false);
      this.panel1.ResumeLayout(false);
      this.ResumeLayout(false);

    }
    #endregion

    /// <summary>
    /// These delegate types define the signatures of this form's public events.
    /// </summary>
    public delegate bool OnSelectedQuoteHandler(System.Guid gQuoteID);
    public delegate void OnDeleteQuoteErrorHandler(System.Guid gQuoteID);
    public delegate void OnDownloadQuoteHandler(System.Guid gQuoteID, bool SuppressMessage, bool LoadAllLines, bool UseQuoteCache, bool SuppressErrrorMessage);
  }
}
