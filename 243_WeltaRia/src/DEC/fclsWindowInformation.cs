/*
 * Shows a read-only tree of the window sets in a window group, with each set's window IDs as child
 * nodes. The group is stored by the constructor, and the tree is built in the Load handler, so
 * every node reflects the group's contents when the form is first shown.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

using WeltaRia;

namespace WeltaRia.DEC
{
public class fclsWindowInformation : System.Windows.Forms.Form
{
  private System.Windows.Forms.HelpProvider hpHelpProvider;
  private const string HELP_FILE_NAME = "CenterPoint.chm";
  private const string HELP_FILE_TOPIC = "CenterPoint/Window_and_Door_Configurator/The_Window_and_Door_Configurator_Form.htm";

#region Windows Form Designer generated code
  public fclsWindowInformation(WeltaRia.AWindowGroup oWG)
  {
    //
    // Required for Windows Form Designer support
    //
    InitializeComponent();
    hpHelpProvider = new HelpProvider();
    this.HelpButton = true;
    hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
    hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
    hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
    hpHelpProvider.SetShowHelp(this, true);
	// Kept until Load fires, which is when the tree is filled.
	m_oWindowGroup = oWG;
  }

  /// <summary>
  /// Clean up any resources being used.
  /// </summary>
  protected override void Dispose(bool disposing)
  {
    if(disposing)
    {
      if (components != null) 
      {
        components.Dispose();
      }
    }
    base.Dispose(disposing);
  }

  /// <summary>
  /// Required method for Designer support - do not modify
  /// the contents of this method with the code editor.
  /// </summary>
  private void InitializeComponent()
  {
    System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(fclsWindowInformation));
    this.btnOK = new System.Windows.Forms.Button();
    this.tvWindowInformation = new System.Windows.Forms.TreeView();
    this.SuspendLayout();
    // 
    // btnOK
    // 
    resources.ApplyResources(this.btnOK, "btnOK");
    this.btnOK.Name = "btnOK";
    this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
    // 
    // tvWindowInformation
    // 
    resources.ApplyResources(this.tvWindowInformation, "tvWindowInformation");
    this.tvWindowInformation.Name = "tvWindowInformation";
    // 
    // fclsWindowInformation
    // 
    this.AcceptButton = this.btnOK;
    resources.ApplyResources(this, "$this");
    this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
    this.Controls.Add(this.tvWindowInformation);
    this.Controls.Add(this.btnOK);
    this.Name = "fclsWindowInformation";
    this.Load += new System.EventHandler(this.fclsWindowInformation_Load);
    this.ResumeLayout(false);
}
  #endregion

  private System.Windows.Forms.Button btnOK;
  private System.Windows.Forms.TreeView tvWindowInformation;
  private System.ComponentModel.Container components;

  private void btnOK_Click(object sender, System.EventArgs e)
  {
    this.Close();
  }

  private void fclsWindowInformation_Load(object sender, System.EventArgs e)
  {
	// Throws if the constructor was given a null group, because WindowSets is read here.
	foreach(WeltaRia.AWindowset awindowset in m_oWindowGroup.WindowSets)
	{
	  TreeNode WindowsetNode = new TreeNode("WSID: " + awindowset.WSID + " - " + awindowset.Name);
      // Inserting at index 0 puts each set above the earlier ones, so the sets appear in reverse
      // order. If WindowSets holds A then B, B is shown on top.
      tvWindowInformation.Nodes.Insert(0, WindowsetNode);
	 foreach(WeltaRia.AWindow oWin in awindowset.Windows)
	 {
	   // Windows are appended, so they keep the order of the set's Windows collection.
	   WindowsetNode.Nodes.Add("WID: " + oWin.WID);
	 }
	}
    // Expands every set so all window IDs are visible without clicking.
    tvWindowInformation.ExpandAll();
  }
  private WeltaRia.AWindowGroup m_oWindowGroup;
}
}
