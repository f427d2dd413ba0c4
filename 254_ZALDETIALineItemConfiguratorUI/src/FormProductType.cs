/*
 * Dialog that lists product types from a data access object and lets the user add, rename or
 * delete one, reloading the list after each successful save or delete. The list box holds the
 * ProductType objects themselves and shows their ProductTypeName, so Save edits the selected
 * object in place. The bAdd flag decides whether Save creates a new record or renames the
 * selection. Add sets it; Save and any selection change clear it.
 */
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;


namespace ZALDETIA.LineItemConfigurator.UI
{
	/// <summary>
	/// Summary description for FormProductType.
	/// </summary>
	public class FormProductType : System.Windows.Forms.Form
	{
		/// <summary>
		/// Created in the constructor rather than in InitializeComponent, and points the form's
		/// help at HELP_FILE_TOPIC inside HELP_FILE_NAME.
		/// </summary>
		private System.Windows.Forms.HelpProvider hpHelpProvider;
		private const string HELP_FILE_NAME = "CenterPoint.chm";
		private const string HELP_FILE_TOPIC = @"CenterPoint/Custom_Line_Item_Configurator/Add_Edit_Template_Form.htm";

		#region private data members
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.TextBox txtProductType;
		private System.Windows.Forms.ListBox lstProductType;
		private System.Windows.Forms.Button btnDelete;
		private System.Windows.Forms.Button btnAdd;
		private System.Windows.Forms.Button btnSave;
		private System.Windows.Forms.Button btnCancel;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
		private DataAccess da;
		/// <summary>
		/// True between a click on Add and the next Save or selection change, so that Save builds a
		/// new ProductType instead of renaming the selected one.
		/// </summary>
		private bool		bAdd;

		#endregion


		#region public methods

		public FormProductType( DataAccess pDA )
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			this.hpHelpProvider = new HelpProvider();
			this.HelpButton = true;
			this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
			this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
			this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
			this.hpHelpProvider.SetShowHelp(this, true);
			// pDA may be null; the list then stays empty and neither Save nor Delete reaches
			// storage.
			this.da = pDA;

			// Runs after InitializeComponent has attached SelectedIndexChanged, so selecting index
			// 0 also copies the first name into the text box.
			PopulateProductType();
		}

		/// <summary>
		/// Clears and refills the list from da, then selects the first entry and enables Delete, or
		/// disables Delete when nothing was loaded. After a reload the selection always returns to
		/// the first item.
		/// </summary>
		private void PopulateProductType()
		{
			if( da != null )
			{
				ArrayList types = da.GetAllProductType();
				this.lstProductType.Items.Clear();
				for( int i=0; i<types.Count; i++ )
				{
					this.lstProductType.Items.Add((ProductType)types[i]);
				}
			}
			if( this.lstProductType.Items.Count > 0 )
			{
				this.lstProductType.SelectedIndex = 0;
				this.btnDelete.Enabled = true;
			}
			else
			{
				this.btnDelete.Enabled = false;
			}
		}
		#endregion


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
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormProductType));
			this.lstProductType = new System.Windows.Forms.ListBox();
			this.btnDelete = new System.Windows.Forms.Button();
			this.btnAdd = new System.Windows.Forms.Button();
			this.label1 = new System.Windows.Forms.Label();
			this.txtProductType = new System.Windows.Forms.TextBox();
			this.btnSave = new System.Windows.Forms.Button();
			this.btnCancel = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// lstProductType
			// 
			this.lstProductType.DisplayMember = "ProductTypeName";
			resources.ApplyResources(this.lstProductType, "lstProductType");
			this.lstProductType.Name = "lstProductType";
			this.lstProductType.SelectedIndexChanged += new System.EventHandler(this.lstProductType_SelectedIndexChanged);
			// 
			// btnDelete
			// 
			resources.ApplyResources(this.btnDelete, "btnDelete");
			this.btnDelete.Name = "btnDelete";
			this.btnDelete.Click += new System.EventHandler(this.btnDelete_Click);
			// 
			// btnAdd
			// 
			resources.ApplyResources(this.btnAdd, "btnAdd");
			this.btnAdd.Name = "btnAdd";
			this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
			// 
			// label1
			// 
			resources.ApplyResources(this.label1, "label1");
			this.label1.Name = "label1";
			// 
			// txtProductType
			// 
			resources.ApplyResources(this.txtProductType, "txtProductType");
			this.txtProductType.Name = "txtProductType";
			// 
			// btnSave
			// 
			resources.ApplyResources(this.btnSave, "btnSave");
			this.btnSave.Name = "btnSave";
			this.btnSave.Click += new System.EventHandler(this.btnSave_Click);
			// 
			// btnCancel
			// 
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			resources.ApplyResources(this.btnCancel, "btnCancel");
			this.btnCancel.Name = "btnCancel";
			// 
			// FormProductType
			// 
			this.AcceptButton = this.btnSave;
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.btnCancel;
			this.Controls.Add(this.btnCancel);
			this.Controls.Add(this.btnSave);
			this.Controls.Add(this.txtProductType);
			this.Controls.Add(this.label1);
			this.Controls.Add(this.btnDelete);
			this.Controls.Add(this.btnAdd);
			this.Controls.Add(this.lstProductType);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "FormProductType";
			this.ShowInTaskbar = false;
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion
		private void btnSave_Click(object sender, System.EventArgs e)
		{
			if( this.txtProductType.Text.Trim() != String.Empty )
			{
				ProductType pt = null;
				// An empty list also forces a new record, since there is no selected item to
				// rename.
				if( bAdd || this.lstProductType.Items.Count == 0 )
				{
					pt = new ProductType();
					// New records get a fresh Guid here; existing ones keep their ID.
					pt.ID = Guid.NewGuid();
					pt.ProductTypeName = this.txtProductType.Text.Trim();
				}
				else
				{
					// Renames the selected object itself; the list shows the new text after
					// PopulateProductType reloads it.
					pt = (ProductType)this.lstProductType.SelectedItem;
					pt.ProductTypeName = this.txtProductType.Text.Trim();
				}

				if( pt != null && da != null && da.SaveProductType(pt) )
				{
					PopulateProductType();
				}

				// Cleared whether or not the save succeeded.
				bAdd = false;
			}
			else
			{
				// A blank or whitespace-only name changes nothing; the user is told and focus
				// returns to the text box.
				ZALDETIABox.Show(LineItemConfigurator.UI.resources.Strings.PleaseFillProductTypeName, LineItemConfigurator.UI.resources.Strings.ProductType, MessageBoxButtons.OK);
				this.txtProductType.Focus();
				return;
			}
		}

		private void lstProductType_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// Picking any item cancels a pending Add.
			bAdd = false;
			if( this.lstProductType.SelectedItem == null )
				return;
			this.txtProductType.Text = ((ProductType)this.lstProductType.SelectedItem).ProductTypeName;
		}

		private void btnAdd_Click(object sender, System.EventArgs e)
		{
			bAdd = true;
			this.txtProductType.Text = "";
			this.txtProductType.Focus();
		}

		private void btnDelete_Click(object sender, System.EventArgs e)
		{
			// The && short-circuits, so no prompt appears when nothing is selected; the prompt
			// appends the selected name and " ?".
			if( this.lstProductType.SelectedItem != null && ZALDETIABox.Show(LineItemConfigurator.UI.resources.Strings.DoYouWantToDelete + ((ProductType)this.lstProductType.SelectedItem).ProductTypeName + " ?", LineItemConfigurator.UI.resources.Strings.ProductType, MessageBoxButtons.YesNo) == DialogResult.Yes )
			{
				if( da != null && da.DeleteProductType((ProductType)this.lstProductType.SelectedItem) )
				{
					PopulateProductType();
				}
			}
		}
	}
}
