/*
 * Shows sizing calculations as name/value rows, one tab per unit. After construction, the caller
 * must call Initialize with one list per unit. LoadData then adds a tab for every list beyond the
 * first, copying the designer-built first tab, and fills the list view in the tab at the same
 * index as each list. OK only closes the form.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;

using WeltaRia;

namespace WeltaRia.DEC
{
  public class FormSizingCalculations : System.Windows.Forms.Form
  {
    private System.Windows.Forms.HelpProvider hpHelpProvider;
    private const string HELP_FILE_NAME = "CenterPoint.chm";
    private const string HELP_FILE_TOPIC = "CenterPoint/Window_and_Door_Configurator/The_Window_and_Door_Configurator_Form.htm";

    public FormSizingCalculations()
    {
      InitializeComponent();
      hpHelpProvider = new HelpProvider();
      this.HelpButton = true;
      hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
      hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
      hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
      hpHelpProvider.SetShowHelp(this, true);
	}

    /// <summary>
    /// Must be called before the form is shown, because it builds the tabs. A null WindowLists
    /// makes LoadData throw on Count.
    /// </summary>
    public void Initialize(Icon oIcon, List<List<NameValue>> WindowLists)
    {
      this.Icon = oIcon;
      m_oWindowLists = WindowLists;
      LoadData();
	}

    private void LoadData()
    {
      int iLists = m_oWindowLists.Count;
      if (iLists > 1)
      {
        // The designer already supplies tab 1, so numbering starts at 2. For three lists, this
        // adds "Unit 2" and "Unit 3" after the existing tab.
        for (int iList = 2; iList <= iLists; iList++)
        {
          TabPage UnitTab = new TabPage("Unit " + iList.ToString());
          UnitTab.Padding = this.tbPg1.Padding;
          ListView lvwUnit = new ListView();
          lvwUnit.Name = "lvwUnit" + iList.ToString();
          UnitTab.Controls.Add(lvwUnit);
          // Copies the template list view's docking and view mode so that every unit tab looks
          // like the first.
          lvwUnit.Dock = this.lvwUnit1.Dock;
          lvwUnit.View = this.lvwUnit1.View;
          for (int i = 0; i < this.lvwUnit1.Columns.Count; i++)
          {
            // Clone gives each new list view its own ColumnHeader objects with the template's
            // settings, instead of sharing lvwUnit1's headers.
            ColumnHeader tmpColumnHeader = (ColumnHeader)this.lvwUnit1.Columns[i].Clone();
            lvwUnit.Columns.Add(tmpColumnHeader);
          }
          this.tabControl1.TabPages.Add(UnitTab);
        }
      }
      for (int i = 0; i < m_oWindowLists.Count; i++)
      {
        try
        {
          // Relies on the list view being the first control of each tab, which holds for the
          // designer tab and for each tab built above.
          ListView lvwUnit = (ListView)(this.tabControl1.TabPages[i].Controls[0]);
          foreach (NameValue nv in m_oWindowLists[i])
          {
            ListViewItem lvwUnit1Item = new ListViewItem(nv.Name);
            // The name fills the first column and the value becomes a subitem in the second
            // column.
            lvwUnit1Item.SubItems.Add(new ListViewItem.ListViewSubItem(lvwUnit1Item, nv.Value));
		    lvwUnit.Items.Add(lvwUnit1Item);
		  }
        }
        catch (Exception ex)
        {
          MessageBox.Show(DECResources.Strings.ThereWasAnErrorLoadingTheSizingCalculationsForm + ex.Message + DECResources.Strings.IfTheProblemPersistsPleaseContactYourSystemAdministrator, DECResources.Strings.SizingCalculationsError, MessageBoxButtons.OK, MessageBoxIcon.Error);
          // After an error, break stops filling the remaining tabs. Tabs filled before the failing
          // list keep their rows.
          break;
        }
      }
	}

    private void btnOK_Click(object sender, System.EventArgs e)
    {
      this.Close();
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
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormSizingCalculations));
      this.tabControl1 = new System.Windows.Forms.TabControl();
      this.tbPg1 = new System.Windows.Forms.TabPage();
      this.lvwUnit1 = new System.Windows.Forms.ListView();
      this.clmUnit1Description = new System.Windows.Forms.ColumnHeader();
      this.clmUnit1Calculation = new System.Windows.Forms.ColumnHeader();
      this.btnOK = new System.Windows.Forms.Button();
      this.tabControl1.SuspendLayout();
      this.tbPg1.SuspendLayout();
      this.SuspendLayout();
      // 
      // tabControl1
      // 
      resources.ApplyResources(this.tabControl1, "tabControl1");
      this.tabControl1.Controls.Add(this.tbPg1);
      this.tabControl1.Name = "tabControl1";
      this.tabControl1.SelectedIndex = 0;
      // 
      // tbPg1
      // 
      this.tbPg1.Controls.Add(this.lvwUnit1);
      resources.ApplyResources(this.tbPg1, "tbPg1");
      this.tbPg1.Name = "tbPg1";
      this.tbPg1.UseVisualStyleBackColor = true;
      // 
      // lvwUnit1
      // 
      this.lvwUnit1.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.clmUnit1Description,
            this.clmUnit1Calculation});
      resources.ApplyResources(this.lvwUnit1, "lvwUnit1");
      this.lvwUnit1.Name = "lvwUnit1";
      this.lvwUnit1.UseCompatibleStateImageBehavior = false;
      this.lvwUnit1.View = System.Windows.Forms.View.Details;
      // 
      // clmUnit1Description
      // 
      resources.ApplyResources(this.clmUnit1Description, "clmUnit1Description");
      // 
      // clmUnit1Calculation
      // 
      resources.ApplyResources(this.clmUnit1Calculation, "clmUnit1Calculation");
      // 
      // btnOK
      // 
      resources.ApplyResources(this.btnOK, "btnOK");
      this.btnOK.Name = "btnOK";
      this.btnOK.UseVisualStyleBackColor = true;
      this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
      // 
      // FormSizingCalculations
      // 
      resources.ApplyResources(this, "$this");
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.Controls.Add(this.btnOK);
      this.Controls.Add(this.tabControl1);
      this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
      this.Name = "FormSizingCalculations";
      this.tabControl1.ResumeLayout(false);
      this.tbPg1.ResumeLayout(false);
      this.ResumeLayout(false);
    }
#endregion

    /// <summary>
    /// Set by Initialize and read only by LoadData; list i feeds tab i.
    /// </summary>
    private System.Collections.Generic.List<List<NameValue>> m_oWindowLists;
    private System.ComponentModel.IContainer components;
    private System.Windows.Forms.TabControl tabControl1;
    private System.Windows.Forms.TabPage tbPg1;
    private System.Windows.Forms.Button btnOK;
    private System.Windows.Forms.ListView lvwUnit1;
    private System.Windows.Forms.ColumnHeader clmUnit1Description;
    private System.Windows.Forms.ColumnHeader clmUnit1Calculation;
  }
}
