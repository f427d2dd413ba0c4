/*
 * Displays the saved result BOM and the one or two price key result BOMs from a ResultData, two at
 * a time, and compares a chosen pair. LoadData stores the data and fills both combo boxes with the
 * BOM kinds. Selecting an entry in the left or right combo loads that BOM into the matching
 * BOMControl. The Compare button maps both selections to their byte arrays, loads and sorts them
 * as multi-level or flat BOMs, and hands the two serialized strings to FormXmlDiffViewer. LoadData
 * must run before any selection, because the handlers read the stored data.
 */
using System;
using System.Text;
using System.Collections.Generic;
using System.Windows.Forms;
using System.ComponentModel;
using System.Data.SqlClient;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.PKTesting 
{
	/// <summary>
	/// BOMResultsControl; Used by Price Key Testing to turn the saved result BOM and executed result BOM's into 
	/// displayable grids.
	/// 
	/// -BOMResultsControl itself contains two BOMControl.cs instances and all this class is really doing
	///  is loading the two BOMControl instances with data.
	/// </summary>
	public class BOMResultsControl : System.Windows.Forms.UserControl  
	{
		#region private enums

		/// <summary>
		/// Combo entries are these enum values in declaration order, so index 0 is Saved and index
		/// 1 is PK1.
		/// </summary>
		private enum BomTypes { Saved, PK1, PK2 }

		#endregion

		#region	control instancing and data declarations

		private System.Windows.Forms.Panel panel1;
		private System.Windows.Forms.ComboBox comboBom;
		private System.Windows.Forms.Panel panel2;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.ComboBox comboCompare;
		private System.Windows.Forms.Button butCompare;
		private ZALDETIA.PKTesting.BOMControl bomControl1;
		private ZALDETIA.PKTesting.BOMControl bomControl2;
		private System.Windows.Forms.Panel panel3;
		private System.Windows.Forms.Splitter splitter1;
		private System.Windows.Forms.Panel panelLeftBOM;

		/// <summary>
		/// Set by LoadData and read by every selection and compare handler.
		/// </summary>
		private ResultData oData;
		private string sAppPath;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
				
		/// <summary>
		/// Default constructor.
		/// </summary>
		public BOMResultsControl()
		{
			InitializeComponent();

			// we need to use a reflection-based techinque to get the path to this assembly
			sAppPath = typeof(BOMResultsControl).Assembly.Location ;
			// Keeps only the folder part of the assembly path.
			sAppPath = System.IO.Path.GetDirectoryName(sAppPath);
			bomControl1.ShowOverride = false;
			bomControl2.ShowOverride = false;
		}
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
					components.Dispose();
			}
			base.Dispose( disposing );
		}
		#endregion

		#region	API: Public methods

		public void Clear() {}		

		public void LoadData(ResultData data, PkTestingClass oTest) 
		{
			oData = data;
			LoadComboBoxes(oTest);

			// set the default values for the combo boxes
			if (comboBom.Items.Count == 2) 
			{
				// With two entries (PK2 removed), Saved goes on the left and PK1 on the right;
				// with three, only the left is set and the right stays empty until chosen. Setting
				// SelectedIndex raises SelectedIndexChanged, which loads the grid.
				comboBom.SelectedIndex = 0;
				comboCompare.SelectedIndex = 1;
			}
			else 
				comboBom.SelectedIndex = 0;
		}

		#endregion

		#region	Component Designer generated code

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// NOTE NOTE NOTE!!!!: Any changes to this method body must be made through the CODE GENERATION designer!!!!
		/// </summary>
		private void InitializeComponent()
		{
				System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(BOMResultsControl));
                panel1 = new System.Windows.Forms.Panel();
                this.butCompare = new System.Windows.Forms.Button();
                this.comboCompare = new System.Windows.Forms.ComboBox();
                this.label1 = new System.Windows.Forms.Label();
                this.comboBom = new System.Windows.Forms.ComboBox();
                panel2 = new System.Windows.Forms.Panel();
                this.panel3 = new System.Windows.Forms.Panel();
                this.bomControl2 = new ZALDETIA.PKTesting.BOMControl();
                this.splitter1 = new System.Windows.Forms.Splitter();
                this.panelLeftBOM = new System.Windows.Forms.Panel();
                this.bomControl1 = new ZALDETIA.PKTesting.BOMControl();
                panel1.SuspendLayout();
                panel2.SuspendLayout();
                this.panel3.SuspendLayout();
                this.panelLeftBOM.SuspendLayout();
                this.SuspendLayout();
                // 
                // panel1
                // 
                panel1.Controls.Add(this.butCompare);
                panel1.Controls.Add(this.comboCompare);
                panel1.Controls.Add(this.label1);
                panel1.Controls.Add(this.comboBom);
                resources.ApplyResources(panel1, "panel1");
                panel1.Name = "panel1";
                // 
                // butCompare
                // 
                resources.ApplyResources(this.butCompare, "butCompare");
                this.butCompare.Name = "butCompare";
                this.butCompare.Click += new System.EventHandler(this.butCompare_Click);
                // 
                // comboCompare
                // 
                this.comboCompare.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
                resources.ApplyResources(this.comboCompare, "comboCompare");
                this.comboCompare.Name = "comboCompare";
                this.comboCompare.SelectedIndexChanged += new System.EventHandler(this.comboCompare_SelectedIndexChanged);
                // 
                // label1
                // 
                resources.ApplyResources(this.label1, "label1");
                this.label1.Name = "label1";
                // 
                // comboBom
                // 
                this.comboBom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
                resources.ApplyResources(this.comboBom, "comboBom");
                this.comboBom.Name = "comboBom";
                this.comboBom.SelectedIndexChanged += new System.EventHandler(this.comboBom_SelectedIndexChanged);
                // 
                // panel2
                // 
                panel2.Controls.Add(this.panel3);
                panel2.Controls.Add(this.splitter1);
                panel2.Controls.Add(this.panelLeftBOM);
                resources.ApplyResources(panel2, "panel2");
                panel2.Name = "panel2";
                // 
                // panel3
                // 
                this.panel3.Controls.Add(this.bomControl2);
                resources.ApplyResources(this.panel3, "panel3");
                this.panel3.Name = "panel3";
                // 
                // bomControl2
                // 
                resources.ApplyResources(this.bomControl2, "bomControl2");
                this.bomControl2.Name = "bomControl2";
                // 
                // splitter1
                // 
                resources.ApplyResources(this.splitter1, "splitter1");
                this.splitter1.Name = "splitter1";
                this.splitter1.TabStop = false;
                // 
                // panelLeftBOM
                // 
                this.panelLeftBOM.Controls.Add(this.bomControl1);
                resources.ApplyResources(this.panelLeftBOM, "panelLeftBOM");
                this.panelLeftBOM.Name = "panelLeftBOM";
                // 
                // bomControl1
                // 
                resources.ApplyResources(this.bomControl1, "bomControl1");
                this.bomControl1.Name = "bomControl1";
                // 
                // BOMResultsControl
                // 
                resources.ApplyResources(this, "$this");
                this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
                this.Controls.Add(panel2);
                this.Controls.Add(panel1);
                this.Name = "BOMResultsControl";
                panel1.ResumeLayout(false);
                panel2.ResumeLayout(false);
                this.panel3.ResumeLayout(false);
                this.panelLeftBOM.ResumeLayout(false);
                this.ResumeLayout(false);

		}
		#endregion

		#region	utility methods

		private void LoadComboBoxes(PkTestingClass oTest)
		{
			comboBom.Items.Clear();
			comboCompare.Items.Clear();
			// Both lists receive every BomTypes value in declaration order before PK2 is removed,
			// so the remaining indexes still follow the enum order.
			foreach (BomTypes t in Enum.GetValues(typeof(BomTypes)))
			{
				comboBom.Items.Add(t);
				comboCompare.Items.Add(t);
			}

			// remove PK2 bom type if not comparing PK versions
			if(false == oTest.ComparePKVersions)
			{
				// Without PK version comparison, PK2 is offered in neither list.
				comboBom.Items.Remove(BomTypes.PK2);
				comboCompare.Items.Remove(BomTypes.PK2);
			}
		}

		#endregion 

		#region	event methods

		private void comboBom_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// Maps the selected kind to its stored byte array and loads it into the left grid.
			switch ((BomTypes)comboBom.SelectedItem)
			{
				case BomTypes.Saved:
					bomControl1.LoadData(oData.BomSavedResult, false);
					break;
				case BomTypes.PK1:
					bomControl1.LoadData(oData.BomPKResult1, false);
					break;
				case BomTypes.PK2:
					bomControl1.LoadData(oData.BomPKResult2, false);
					break;
			}
			
		}

		private void butCompare_Click(object sender, System.EventArgs e)
		{
			// Both combos need a selection; otherwise the click does nothing.
			if (comboBom.SelectedIndex > -1 && comboCompare.SelectedIndex > -1) 
			{
				byte[] bom1 = null;
				byte[] bom2 = null;
				switch ((BomTypes)comboBom.SelectedItem)
				{
					case BomTypes.Saved:
						bom1 = oData.BomSavedResult;
						break;
					case BomTypes.PK1:
						bom1 = oData.BomPKResult1;
						break;
					case BomTypes.PK2:
						bom1 = oData.BomPKResult2;
						break;
				}

				switch ((BomTypes)comboCompare.SelectedItem)
				{
					case BomTypes.Saved:
						bom2 = oData.BomSavedResult;
						break;
					case BomTypes.PK1:
						bom2 = oData.BomPKResult1;
						break;
					case BomTypes.PK2:
						bom2 = oData.BomPKResult2;
						break;
				}

				RunCompare(bom1, bom2);
			}
		}

		private void RunCompare(byte[] bom1, byte[] bom2)
		{
			// If either selected result has no BOM bytes, the user gets a message instead of a
			// diff.
			if (bom1 != null && bom2 != null)
			{
				string s1 = null;
				string s2 = null;

				// As in BomHelpers.CompareDataBOM, the first BOM alone decides the format, and
				// both lists are sorted before serializing so order differences are ignored.
				if (BomHelpers.IsMultiLevelBom(bom1))
				{
					MultilevelBomList alBOM1 = BomHelpers.LoadBomList(bom1);
					MultilevelBomList alBOM2 = BomHelpers.LoadBomList(bom2);
					alBOM1.Sort();
					alBOM2.Sort();

					s1 = GetBomString(alBOM1);
					s2 = GetBomString(alBOM2);
				}
				else
				{
					BOMGroupList alBOM1 = BomHelpers.LoadFlatBomList(bom1);
					BOMGroupList alBOM2 = BomHelpers.LoadFlatBomList(bom2);
					alBOM1.SortMe();
					alBOM2.SortMe();

					s1 = GetBomString(alBOM1);
					s2 = GetBomString(alBOM2);
				}

				// The viewer receives the localized ResultsMatch text along with both strings.
				FormXmlDiffViewer.CompareStringsAndShowResults(this.ParentForm, PKTestingResources.Strings.ResultsMatch, s1, s2);
			}
			else
				MessageBox.Show(this, PKTestingResources.Strings.NoBOMInformationForOneOrMoreResults);
		}

		private string GetBomString(MultilevelBomList alBOM)
		{
			StringBuilder sb = new StringBuilder();
			// Unlike BomHelpers.GetBomString, the TopLevel envelope is written even for an empty
			// list.
			sb.Append("<TopLevel>");
			sb.Append(Environment.NewLine);

			foreach(MultilevelBom oBom in alBOM)
				sb.Append(oBom.GetSerialization());

			sb.Append("</TopLevel>");
			sb.Append(Environment.NewLine);
			return sb.ToString();
		}

		private string GetBomString(BOMGroupList alBOM)
		{
			StringBuilder sb = new StringBuilder();
			sb.Append("<TopLevel>");
			sb.Append(Environment.NewLine);
			foreach(BOMGroup bom in alBOM)
				sb.Append(bom.GetSerialization());
			sb.Append("</TopLevel>");
			sb.Append(Environment.NewLine);
			return sb.ToString();
		}

		private void comboCompare_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// Same mapping as comboBom_SelectedIndexChanged, but it loads the right grid.
			switch ((BomTypes)comboCompare.SelectedItem)
			{
				case BomTypes.Saved:
					bomControl2.LoadData(oData.BomSavedResult, false);
					break;
				case BomTypes.PK1:
					bomControl2.LoadData(oData.BomPKResult1, false);
					break;
				case BomTypes.PK2:
					bomControl2.LoadData(oData.BomPKResult2, false);
					break;
			}		
		}


		#endregion 
	}
}
