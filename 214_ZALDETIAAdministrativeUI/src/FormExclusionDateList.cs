/*
 * Shows every stored exclusion date in a list box and lets the user add, edit or delete them. Each
 * read and write goes through RemoteDataAccessSQL on the application object passed to the
 * constructor. Every successful change is followed by LoadDates, which clears the list and refills
 * it from GetAllExcludedDates, so the list is re-read after each change. Add and edit both open
 * FormAddExclusionDate as a modal dialog and write only when it returns OK.
 */
using System;
using System.Drawing;
using System.Collections.Generic;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.AdministrativeUI.AdministrativeUIresources;

namespace ZALDETIA.AdministrativeUI
{
	/// <summary>
	/// Summary description for FormExclusionDateList.
	/// </summary>
	public class FormExclusionDateList : System.Windows.Forms.Form
	{
    /// <summary>
    /// Created in the constructor rather than by the designer. When help is requested on this form,
    /// it opens HELP_FILE_TOPIC inside HELP_FILE_NAME.
    /// </summary>
    private System.Windows.Forms.HelpProvider hpHelpProvider;
    private const string HELP_FILE_NAME = "CenterPoint.chm";
    private const string HELP_FILE_TOPIC = @"CenterPoint/The_Tools_Menu/Setup_Exclusion_Dates.htm";
    /// <summary>
    /// Supplies RemoteDataAccessSQL for every read and write. It is set once in the constructor and
    /// must be set before Load fires.
    /// </summary>
    private ZALDETIA.ApplicationObject.clsApplicationObject oAppObject;
    private System.Windows.Forms.Panel panel2;
    private System.Windows.Forms.ListBox listItems;
    private System.Windows.Forms.Panel panel1;
    private System.Windows.Forms.Button butEdit;
    private System.Windows.Forms.Button butDelete;
    private System.Windows.Forms.Button butAdd;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		/// <summary>
		/// Icon is put on the form and passed on to each FormAddExclusionDate this form opens.
		/// AppObject must not be null, because the Load handler uses it straight away.
		/// </summary>
		public FormExclusionDateList(Icon icon, ZALDETIA.ApplicationObject.clsApplicationObject AppObject)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
      this.hpHelpProvider = new HelpProvider();
      // Turns on the title-bar help button; the settings below tie it, and F1, to a single help
      // page.
      this.HelpButton = true;
      this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
      this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
      // Topic navigation makes the keyword act as a page path inside the help file.
      this.hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
      this.hpHelpProvider.SetShowHelp(this, true);

      this.Icon = icon;
      oAppObject = AppObject;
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

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormExclusionDateList));
			this.panel2 = new System.Windows.Forms.Panel();
			this.listItems = new System.Windows.Forms.ListBox();
			this.panel1 = new System.Windows.Forms.Panel();
			this.butEdit = new System.Windows.Forms.Button();
			this.butDelete = new System.Windows.Forms.Button();
			this.butAdd = new System.Windows.Forms.Button();
			this.panel2.SuspendLayout();
			this.panel1.SuspendLayout();
			this.SuspendLayout();
			// 
			// panel2
			// 
			this.panel2.Controls.Add(this.listItems);
			resources.ApplyResources(this.panel2, "panel2");
			this.panel2.Name = "panel2";
			// 
			// listItems
			// 
			resources.ApplyResources(this.listItems, "listItems");
			this.listItems.Name = "listItems";
			this.listItems.DoubleClick += new System.EventHandler(this.listItems_DoubleClick);
			// 
			// panel1
			// 
			this.panel1.Controls.Add(this.butEdit);
			this.panel1.Controls.Add(this.butDelete);
			this.panel1.Controls.Add(this.butAdd);
			resources.ApplyResources(this.panel1, "panel1");
			this.panel1.Name = "panel1";
			// 
			// butEdit
			// 
			resources.ApplyResources(this.butEdit, "butEdit");
			this.butEdit.Name = "butEdit";
			this.butEdit.Click += new System.EventHandler(this.butEdit_Click);
			// 
			// butDelete
			// 
			resources.ApplyResources(this.butDelete, "butDelete");
			this.butDelete.Name = "butDelete";
			this.butDelete.Click += new System.EventHandler(this.butDelete_Click);
			// 
			// butAdd
			// 
			resources.ApplyResources(this.butAdd, "butAdd");
			this.butAdd.Name = "butAdd";
			this.butAdd.Click += new System.EventHandler(this.butAdd_Click);
			// 
			// FormExclusionDateList
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.panel2);
			this.Controls.Add(this.panel1);
			this.Name = "FormExclusionDateList";
			this.Load += new System.EventHandler(this.FormExclusionDateList_Load);
			this.panel2.ResumeLayout(false);
			this.panel1.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

    private void FormExclusionDateList_Load(object sender, System.EventArgs e)
    {
      // The list is filled on Load, after the constructor has stored the application object it
      // reads from.
      this.LoadDates();
    }

    /// <summary>
    /// Stores the ExcludedDates objects themselves in the list, so the handlers can cast
    /// SelectedItem back to ExcludedDates. The text shown for each item comes from its ToString.
    /// </summary>
    private void LoadDates()
    {
      // BeginUpdate and EndUpdate hold off repainting until every item is in, so a long list
      // redraws once instead of once per Add.
      this.listItems.BeginUpdate();
      // Clearing first keeps repeated reloads from adding the same dates twice.
      this.listItems.Items.Clear();

      System.Collections.Generic.List<ExcludedDates> exDates = this.oAppObject.RemoteDataAccessSQL.GetAllExcludedDates();
      foreach (ExcludedDates date in exDates)
      {
        listItems.Items.Add(date);
      }

      this.listItems.EndUpdate();
    }

    private void butAdd_Click(object sender, System.EventArgs e)
    {
      // DateTime.MinValue is the date handed to the dialog when no existing date is being edited.
      FormAddExclusionDate frmEx = new FormAddExclusionDate(this.Icon, System.DateTime.MinValue);
      System.Windows.Forms.DialogResult res = frmEx.ShowDialog(this);
      if  (res == DialogResult.OK)
      {
        int iRetVal;
        // -1 is passed in place of an item ID; the edit handlers pass the selected item's ID to
        // the same method.
        oAppObject.RemoteDataAccessSQL.AddExclusionDate(frmEx.ExcludedDate, -1);
        this.LoadDates();
      }
    }

    private void butDelete_Click(object sender, System.EventArgs e)
    {
      // SelectedIndex is -1 when nothing is selected, and in that case the button does nothing.
      if (listItems.SelectedIndex > -1)
      {
        // The date is deleted only when the user answers Yes.
        if (MessageBox.Show(this, AdministrativeUIresources.Strings.AreYouSureYouWantToDeleteThis, AdministrativeUIresources.Strings.Delete, MessageBoxButtons.YesNo) == DialogResult.Yes)
        {
          int iRetVal;
          // The record is removed by its ID, not by its date.
          oAppObject.RemoteDataAccessSQL.DeleteExclusionDate(((ExcludedDates)listItems.SelectedItem).ID);
          this.LoadDates();
        }
      }
    }

    /// <summary>
    /// Opens the dialog primed with the selected date and, on OK, writes the new date back under
    /// the same ID.
    /// </summary>
    private void butEdit_Click(object sender, System.EventArgs e)
    {
      if (listItems.SelectedIndex > -1)
      {
        ExcludedDates excludedDate = (ExcludedDates)listItems.SelectedItem;
        FormAddExclusionDate frmEx = new FormAddExclusionDate(this.Icon, excludedDate.ExcludedDay);
        System.Windows.Forms.DialogResult res = frmEx.ShowDialog(this);
        if  (res == DialogResult.OK)
        {
          int iRetVal;
          // Passing excludedDate.ID ties the change to the existing record, where butAdd_Click
          // passes -1.
          oAppObject.RemoteDataAccessSQL.AddExclusionDate(frmEx.ExcludedDate, excludedDate.ID);
          this.LoadDates();
        }
      }
    }

    /// <summary>
    /// Double-clicking an item does the same as the Edit button: the same dialog, the same write
    /// and the same reload.
    /// </summary>
    private void listItems_DoubleClick(object sender, System.EventArgs e)
    {
      if (listItems.SelectedIndex > -1)
      {
        ExcludedDates excludedDate = (ExcludedDates)listItems.SelectedItem;
        FormAddExclusionDate frmEx = new FormAddExclusionDate(this.Icon, excludedDate.ExcludedDay);
        System.Windows.Forms.DialogResult res = frmEx.ShowDialog(this);
        if  (res == DialogResult.OK)
        {
          int iRetVal;
          oAppObject.RemoteDataAccessSQL.AddExclusionDate(frmEx.ExcludedDate, excludedDate.ID);
          this.LoadDates();
        }
      }
    }
	}
}
