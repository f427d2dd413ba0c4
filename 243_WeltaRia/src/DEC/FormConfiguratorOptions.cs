/*
 * Shows a modal options dialog whose controls start from values the caller passes to the
 * constructor, and whose user choices are read back through the read-only properties once the
 * dialog closes. The OK and Cancel buttons end the dialog only through their DialogResult values,
 * so the caller must check the result before trusting the properties. Each accept-action radio
 * button carries its DECAcceptActions value in Tag, and both the constructor and the
 * DECAcceptAction getter find the chosen action by scanning the group box for that tag. Optional
 * panels are hidden by flags, and the form height shrinks by each hidden panel's height.
 */
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

using WeltaRia;

namespace WeltaRia.DEC
{
  public class FormConfiguratorOptions : System.Windows.Forms.Form
  {
    private System.Windows.Forms.HelpProvider hpHelpProvider;
    private const string HELP_FILE_NAME = "CenterPoint.chm";
    private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

    private bool m_bDisplayDECAcceptAction;

#region Windows Form Designer generated code

    /// <summary>
    /// Fills the controls and sizes the form from the caller's flags. DisplayDECAcceptAction,
    /// IsCombinedProductSelectionAndDEC, AlwaysMaximizeConfigurator and
    /// ShowUpdatePreferencesOnFinish decide which panels stay visible; the other flags and the
    /// action give the starting check states.
    /// </summary>
    public FormConfiguratorOptions(
      ApplicationPrefs.DECAcceptActions DECAcceptAction,
	  bool DisplayDECAcceptAction,
	  bool ShowSimpleUnitDimensions,
	  bool AlwaysMaximizeConfigurator,
	  bool PreserveConfiguratorSize,
	  bool IsCombinedProductSelectionAndDEC,
      bool UpdatePreferencesOnFinish,
	  bool ShowUpdatePreferencesOnFinish)
    {
      //
      // Required for Windows Form Designer support
      //
      this.InitializeComponent();
      hpHelpProvider = new HelpProvider();
      this.HelpButton = true;
      hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
      hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
      hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
      hpHelpProvider.SetShowHelp(this, true);
	  // The tags must be set before the matching loop below and before the DECAcceptAction getter
	  // runs, since both cast Tag back to the enum.
	  this.radAcceptAndClose.Tag = ApplicationPrefs.DECAcceptActions.AcceptClose;
	  this.radAcceptAndNew.Tag = ApplicationPrefs.DECAcceptActions.AcceptNew;
	  this.radAcceptAndCopy.Tag = ApplicationPrefs.DECAcceptActions.AcceptCopy;
	  
	  m_bDisplayDECAcceptAction = DisplayDECAcceptAction;
	  // Starts from the designer height, and each hidden panel's height is subtracted from it. For
	  // example, with a 300-pixel form and a 120-pixel accept panel, hiding only that panel leaves
	  // 180.
	  int iHeight = this.Height;
	  if(DisplayDECAcceptAction)
	  {
	    // The foreach cast requires every control in the group box to be a RadioButton. If no tag
	    // equals DECAcceptAction, for example Unknown, no button is checked.
	    foreach(RadioButton rb in this.grpDefaultAcceptAction.Controls)
	    {
	      if((ApplicationPrefs.DECAcceptActions)rb.Tag == DECAcceptAction)
	      {
	        rb.Checked = true; 
	        break;
	      }
	    }
	  }
	  else
	  {
	    //Ajust the form height to account for the missing accept action radio buttons
	    iHeight = iHeight - this.pnlAcceptAction.Height;
	    this.pnlAcceptAction.Visible = false;
	  }
  	  
      this.chkShowDimensionsForSimpleUnits.Checked = ShowSimpleUnitDimensions;
      this.chkKeepResizingOfConfigurator.Checked = PreserveConfiguratorSize;
	  // The resize option is shown only for the combined product-selection form when the
	  // configurator is not forced to maximize.
	  if (!IsCombinedProductSelectionAndDEC || AlwaysMaximizeConfigurator)
	  {
	    pnlKeepResizingOfConfigurator.Visible = false;
	    //Ajust the form height to account for the missing "Keep resizing of configurator" checkbox
	    iHeight = iHeight - this.pnlKeepResizingOfConfigurator.Height;
	  }
      this.chkUpdatePreferencesOnFinish.Checked = UpdatePreferencesOnFinish;
	  if (!ShowUpdatePreferencesOnFinish)
	  {
	    pnlUpdatePreferencesOnFinish.Visible = false;
	    //Ajust the form height to account for the missing "Update preferences on finish" checkbox
	    iHeight = iHeight - this.pnlUpdatePreferencesOnFinish.Height;
	  }

	  // The height is applied once, after all the subtractions, so the form is resized a single
	  // time.
	  this.Height = iHeight;
    }

    public bool PreserveConfiguratorSize
    { get { return this.chkKeepResizingOfConfigurator.Checked; } }

    public bool UpdatePreferencesOnFinish
    { get { return this.chkUpdatePreferencesOnFinish.Checked; } }

    public bool ShowSimpleUnitDimensions
    { get { return this.chkShowDimensionsForSimpleUnits.Checked; } }
    /// <summary>
    /// Returns the Tag of the first checked radio button, or Unknown when none is checked. This
    /// also happens when the accept panel was hidden and nothing was preselected.
    /// </summary>
    public ApplicationPrefs.DECAcceptActions DECAcceptAction
    { 
      get 
      {
        ApplicationPrefs.DECAcceptActions DECAcceptAction = ApplicationPrefs.DECAcceptActions.Unknown;
        foreach(RadioButton rb in this.grpDefaultAcceptAction.Controls)
        {
          if(rb.Checked)
          {
            DECAcceptAction = (ApplicationPrefs.DECAcceptActions)rb.Tag;
            break;
          }
        }
	    return DECAcceptAction;
	  } 
	}

    /// <summary>
    /// Clean up any resources being used.
    /// </summary>
  protected override void Dispose( bool disposing )
  {
	  // Managed components are released only on an explicit Dispose, not from the finalizer path.
	  if( disposing )
	  {
	    if(components != null)
	    {
		    components.Dispose();
	    }
	  }
	  base.Dispose( disposing );
  }

    /// <summary>
    /// Required method for Designer support - do not modify
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent()
    {
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormConfiguratorOptions));
      this.butCancel = new System.Windows.Forms.Button();
      this.butOK = new System.Windows.Forms.Button();
      this.grpDefaultAcceptAction = new System.Windows.Forms.GroupBox();
      this.radAcceptAndCopy = new System.Windows.Forms.RadioButton();
      this.radAcceptAndNew = new System.Windows.Forms.RadioButton();
      this.radAcceptAndClose = new System.Windows.Forms.RadioButton();
      this.chkShowDimensionsForSimpleUnits = new System.Windows.Forms.CheckBox();
      this.chkKeepResizingOfConfigurator = new System.Windows.Forms.CheckBox();
      this.chkUpdatePreferencesOnFinish = new System.Windows.Forms.CheckBox();
      this.pnlAcceptAction = new System.Windows.Forms.Panel();
      this.pnlUpdatePreferencesOnFinish = new System.Windows.Forms.Panel();
      this.pnlShowDimensionsForSimpleUnits = new System.Windows.Forms.Panel();
      this.pnlKeepResizingOfConfigurator = new System.Windows.Forms.Panel();
      this.grpDefaultAcceptAction.SuspendLayout();
      this.pnlAcceptAction.SuspendLayout();
      this.pnlUpdatePreferencesOnFinish.SuspendLayout();
      this.pnlShowDimensionsForSimpleUnits.SuspendLayout();
      this.pnlKeepResizingOfConfigurator.SuspendLayout();
      this.SuspendLayout();
      // 
      // butCancel
      // 
      resources.ApplyResources(this.butCancel, "butCancel");
      this.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
      this.butCancel.Name = "butCancel";
      this.butCancel.UseVisualStyleBackColor = true;
      // 
      // butOK
      // 
      resources.ApplyResources(this.butOK, "butOK");
      this.butOK.DialogResult = System.Windows.Forms.DialogResult.OK;
      this.butOK.Name = "butOK";
      this.butOK.UseVisualStyleBackColor = true;
      // 
      // grpDefaultAcceptAction
      // 
      this.grpDefaultAcceptAction.Controls.Add(this.radAcceptAndCopy);
      this.grpDefaultAcceptAction.Controls.Add(this.radAcceptAndNew);
      this.grpDefaultAcceptAction.Controls.Add(this.radAcceptAndClose);
      resources.ApplyResources(this.grpDefaultAcceptAction, "grpDefaultAcceptAction");
      this.grpDefaultAcceptAction.Name = "grpDefaultAcceptAction";
      this.grpDefaultAcceptAction.TabStop = false;
      // 
      // radAcceptAndCopy
      // 
      resources.ApplyResources(this.radAcceptAndCopy, "radAcceptAndCopy");
      this.radAcceptAndCopy.Name = "radAcceptAndCopy";
      this.radAcceptAndCopy.TabStop = true;
      this.radAcceptAndCopy.UseVisualStyleBackColor = true;
      // 
      // radAcceptAndNew
      // 
      resources.ApplyResources(this.radAcceptAndNew, "radAcceptAndNew");
      this.radAcceptAndNew.Name = "radAcceptAndNew";
      this.radAcceptAndNew.TabStop = true;
      this.radAcceptAndNew.UseVisualStyleBackColor = true;
      // 
      // radAcceptAndClose
      // 
      resources.ApplyResources(this.radAcceptAndClose, "radAcceptAndClose");
      this.radAcceptAndClose.Name = "radAcceptAndClose";
      this.radAcceptAndClose.TabStop = true;
      this.radAcceptAndClose.UseVisualStyleBackColor = true;
      // 
      // chkShowDimensionsForSimpleUnits
      // 
      resources.ApplyResources(this.chkShowDimensionsForSimpleUnits, "chkShowDimensionsForSimpleUnits");
      this.chkShowDimensionsForSimpleUnits.Name = "chkShowDimensionsForSimpleUnits";
      this.chkShowDimensionsForSimpleUnits.UseVisualStyleBackColor = true;
      // 
      // chkKeepResizingOfConfigurator
      // 
      resources.ApplyResources(this.chkKeepResizingOfConfigurator, "chkKeepResizingOfConfigurator");
      this.chkKeepResizingOfConfigurator.Name = "chkKeepResizingOfConfigurator";
      this.chkKeepResizingOfConfigurator.UseVisualStyleBackColor = true;
      // 
      // chkUpdatePreferencesOnFinish
      // 
      resources.ApplyResources(this.chkUpdatePreferencesOnFinish, "chkUpdatePreferencesOnFinish");
      this.chkUpdatePreferencesOnFinish.Name = "chkUpdatePreferencesOnFinish";
      this.chkUpdatePreferencesOnFinish.UseVisualStyleBackColor = true;
      // 
      // pnlAcceptAction
      // 
      this.pnlAcceptAction.Controls.Add(this.grpDefaultAcceptAction);
      resources.ApplyResources(this.pnlAcceptAction, "pnlAcceptAction");
      this.pnlAcceptAction.Name = "pnlAcceptAction";
      // 
      // pnlUpdatePreferencesOnFinish
      // 
      this.pnlUpdatePreferencesOnFinish.Controls.Add(this.chkUpdatePreferencesOnFinish);
      resources.ApplyResources(this.pnlUpdatePreferencesOnFinish, "pnlUpdatePreferencesOnFinish");
      this.pnlUpdatePreferencesOnFinish.Name = "pnlUpdatePreferencesOnFinish";
      // 
      // pnlShowDimensionsForSimpleUnits
      // 
      this.pnlShowDimensionsForSimpleUnits.Controls.Add(this.chkShowDimensionsForSimpleUnits);
      resources.ApplyResources(this.pnlShowDimensionsForSimpleUnits, "pnlShowDimensionsForSimpleUnits");
      this.pnlShowDimensionsForSimpleUnits.Name = "pnlShowDimensionsForSimpleUnits";
      // 
      // pnlKeepResizingOfConfigurator
      // 
      this.pnlKeepResizingOfConfigurator.Controls.Add(this.chkKeepResizingOfConfigurator);
      resources.ApplyResources(this.pnlKeepResizingOfConfigurator, "pnlKeepResizingOfConfigurator");
      this.pnlKeepResizingOfConfigurator.Name = "pnlKeepResizingOfConfigurator";
      // 
      // FormConfiguratorOptions
      // 
      this.AcceptButton = this.butOK;
      resources.ApplyResources(this, "$this");
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.CancelButton = this.butCancel;
      this.Controls.Add(this.pnlUpdatePreferencesOnFinish);
      this.Controls.Add(this.pnlKeepResizingOfConfigurator);
      this.Controls.Add(this.pnlShowDimensionsForSimpleUnits);
      this.Controls.Add(this.pnlAcceptAction);
      this.Controls.Add(this.butOK);
      this.Controls.Add(this.butCancel);
      this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
      this.MaximizeBox = false;
      this.MinimizeBox = false;
      this.Name = "FormConfiguratorOptions";
      this.ShowInTaskbar = false;
      this.grpDefaultAcceptAction.ResumeLayout(false);
      this.grpDefaultAcceptAction.PerformLayout();
      this.pnlAcceptAction.ResumeLayout(false);
      this.pnlUpdatePreferencesOnFinish.ResumeLayout(false);
      this.pnlUpdatePreferencesOnFinish.PerformLayout();
      this.pnlShowDimensionsForSimpleUnits.ResumeLayout(false);
      this.pnlShowDimensionsForSimpleUnits.PerformLayout();
      this.pnlKeepResizingOfConfigurator.ResumeLayout(false);
      this.pnlKeepResizingOfConfigurator.PerformLayout();
      this.ResumeLayout(false);
}
#endregion

    private System.ComponentModel.IContainer components;

    private System.Windows.Forms.Button butCancel;
    private System.Windows.Forms.Button butOK;
    private System.Windows.Forms.GroupBox grpDefaultAcceptAction;
    private System.Windows.Forms.RadioButton radAcceptAndCopy;
    private System.Windows.Forms.RadioButton radAcceptAndNew;
    private System.Windows.Forms.RadioButton radAcceptAndClose;
    private System.Windows.Forms.CheckBox chkShowDimensionsForSimpleUnits;
    private System.Windows.Forms.CheckBox chkKeepResizingOfConfigurator;
    private System.Windows.Forms.CheckBox chkUpdatePreferencesOnFinish;
    private System.Windows.Forms.Panel pnlAcceptAction;
    private System.Windows.Forms.Panel pnlUpdatePreferencesOnFinish;
    private System.Windows.Forms.Panel pnlShowDimensionsForSimpleUnits;
    private System.Windows.Forms.Panel pnlKeepResizingOfConfigurator;
  }
}
