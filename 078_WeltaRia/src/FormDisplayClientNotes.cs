/*
 * Shows a client's notes as a stack of note controls in a form with help attached. The constructor
 * only stores the icon and the note list. The notes become controls when the Load event fires:
 * each one is a ClientNoteControl docked to the top of panel2 and filled from the note's type and
 * text.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace WeltaRia
{
  public class FormDisplayClientNotes : System.Windows.Forms.Form
  {
    private HelpProvider hpHelpProvider;
    private readonly string HELP_FILE_NAME = "CenterPoint.chm";
    private readonly string HELP_FILE_TOPIC = "CenterPoint/The_CenterPoint_Toolbar/New_Quote_Form.htm";
    private ZALDETIA.CommonLibrary.ClientNoteList alList;
    private Panel panel1;
    private Panel panel2;
    /// <summary>
    /// Required designer variable
    /// </summary>
    private System.ComponentModel.Container components = null;



    public FormDisplayClientNotes(Icon icon, ZALDETIA.CommonLibrary.ClientNoteList List)
    {
      // InitializeComponent has to run first because it creates the panels and hooks up
      // FormDisplayClientNotes_Load.
      InitializeComponent();

      //
      // Setup the help provider
      //
      hpHelpProvider = new HelpProvider();
      this.HelpButton = true;
      hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
      // The help provider is keyed to the form itself, so asking for help on the form opens
      // HELP_FILE_TOPIC inside HELP_FILE_NAME as a topic.
      hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
      hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
      hpHelpProvider.SetShowHelp(this, true);


      Icon = icon;
      alList = List;
    }

    /// <summary>
    /// Clean up any resources being used.
    /// </summary>
    protected override void Dispose(bool disposing)
    {
      if (disposing)
      {
        if (components != null)
        {
          components.Dispose();
        }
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
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormDisplayClientNotes));
      this.panel1 = new System.Windows.Forms.Panel();
      this.panel2 = new System.Windows.Forms.Panel();
      this.SuspendLayout();
      //
      // panel1
      //
      resources.ApplyResources(this.panel1, "panel1");
      this.panel1.Name = "panel1";
      //
      // panel2
      //
      resources.ApplyResources(this.panel2, "panel2");
      this.panel2.Name = "panel2";
      //
      // FormDisplayClientNotes
      //
      resources.ApplyResources(this, "$this");
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.Controls.Add(this.panel2);
      this.Controls.Add(this.panel1);
      this.MaximizeBox = false;
      this.Name = "FormDisplayClientNotes";
      this.Load += new System.EventHandler(this.FormDisplayClientNotes_Load);
      this.ResumeLayout(false);
    }
    #endregion

    private void FormDisplayClientNotes_Load(object sender, System.EventArgs e)
    {
      ClientNoteControl oCtrl;

      // A null list makes this foreach throw, and an empty list leaves panel2 with no controls.
      foreach (ZALDETIA.CommonLibrary.ClientNote oCN in alList)
      {
        oCtrl = new ClientNoteControl();
        oCtrl.Dock = DockStyle.Top;
        oCtrl.Location = this.panel2.Location;
        oCtrl.Initialize(oCN.NoteType, oCN.Note);
        panel2.Controls.AddRange(new System.Windows.Forms.Control[]{oCtrl});
      }		
    }


  }
}
