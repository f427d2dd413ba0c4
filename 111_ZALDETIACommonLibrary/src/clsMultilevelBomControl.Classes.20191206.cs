/*
 * Provides two modal dialogs and three helpers for a multilevel bill-of-materials screen.
 * FormAddEditParts takes a FormAddEditPartsParameters object and prefills its fields from an
 * existing MultilevelBomPart or from blank defaults. It loads description suggestions from the
 * BOM_Parts table, and on a valid Accept builds a new part into newPart, sets DialogResult to OK
 * and hides. FormAddEditRouting lists workstations from a scheduler database, leaving out the IDs
 * the caller marks unavailable, and on Save re-reads the chosen row into newWorkstation; in edit
 * mode it first checks that the old workstation still exists. ListViewItemComparer orders ListView
 * rows by one sub-item column, ListViewItemGuid pairs a row with a Guid, and FontFixer swaps two
 * named fonts on a control tree for the system message box font.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Collections;
using System.Data;
using System.Data.SqlClient;
using SortOrder = System.Windows.Forms.SortOrder;
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace ZALDETIA.CommonLibrary
{
   /// <summary>
   /// The caller reads the outcome from DialogResult and newPart; Accept only hides the form, so
   /// both stay readable after the dialog returns.
   /// </summary>
   public class FormAddEditParts : System.Windows.Forms.Form
   {
      /// <summary>
      /// Help file and topic wired into hpHelpProvider in the constructor, so the title-bar help
      /// button and F1 open this topic of the compiled help file.
      /// </summary>
      private const string HELP_FILE_NAME = "CenterPoint.chm";
      System.Windows.Forms.HelpProvider hpHelpProvider;
      private const string HELP_FILE_TOPIC = "CenterPoint/Order_Tracking/Add_New_Part_Form.htm";
      System.Windows.Forms.Label label5;
      /// <summary>
      /// Search protocol: btnSearchName_Click raises this event, and once the handlers return it
      /// copies SearchPartNamesResult into the ID box if a handler filled it, then clears it.
      /// </summary>
      public event System.EventHandler SearchPartNamesButtonClick;
      public string SearchPartNamesResult;
      System.Windows.Forms.Label label3;
      System.Windows.Forms.ErrorProvider errorProvider1;
      System.Windows.Forms.Label label2;
      System.Windows.Forms.Label label1;
      private System.ComponentModel.IContainer components;
      private System.Windows.Forms.Label label4;
      private System.Windows.Forms.TextBox txtID;
      private System.Windows.Forms.TextBox txtValue;
      private System.Windows.Forms.TextBox txtWarehouse;
      private System.Windows.Forms.TextBox txtMachine;
      private System.Windows.Forms.CheckBox chkPurchased;
      private System.Windows.Forms.CheckBox chkSpecialOrder;
      private System.Windows.Forms.Button btnAccept;
      private System.Windows.Forms.Button btnCancel;
      private System.Windows.Forms.Button btnSearchName;
      private System.Windows.Forms.ComboBox cboDescription;
      /// <summary>
      /// Connection string for the BOM_Parts description query; it must be set from the parameters
      /// before LoadDescriptionComboOptions runs.
      /// </summary>
      private string m_sParadigmPlusConnString;
      /// <summary>
      /// In edit mode this starts as the caller's part so ValidateForm can see its original
      /// machine; a valid Accept replaces it with a newly built MultilevelBomPart and does not
      /// modify the caller's object. In add mode it stays null until Accept succeeds.
      /// </summary>
      public MultilevelBomPart newPart;

      public FormAddEditParts(FormAddEditPartsParameters parameters)
      {
         this.InitializeComponent();
         hpHelpProvider = new System.Windows.Forms.HelpProvider();
         this.HelpButton = true;

         hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
         hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
         hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
         hpHelpProvider.SetShowHelp(this, true);

         // The title is more than a label: ValidateForm detects edit mode by comparing Text with
         // "Edit Part", so a Mode other than "Edit" or "Add" keeps the designer title and skips
         // the machine check.
         if(parameters.Mode == "Edit")
         {
            this.Text = parameters.Mode + " Part";
         }
         else if(parameters.Mode == "Add")
			{
            this.Text = parameters.Mode + " New Part";
			}

         // A supplied part prefills every field; when its Machine is null the machine box is left
         // as the designer set it.
         if(parameters.Part != null)
         {
            this.txtID.Text = parameters.Part.ID;
            this.txtValue.Text = parameters.Part.Value.ToString();
            this.cboDescription.Text = parameters.Part.Description;						   
            this.txtWarehouse.Text = parameters.Part.WarehouseLocation;

            if(parameters.Part.Machine != null)
            {
               this.txtMachine.Text = parameters.Part.Machine.GroupName;
            }

            this.chkSpecialOrder.Checked = parameters.Part.SpecialOrder;
            this.chkPurchased.Checked = parameters.Part.Purchased;
            this.newPart = parameters.Part;
         }
         else
         {
            this.txtID.Text = "";
            // Without a part the value box starts at "0.0", which ValidateForm rejects as zero, so
            // the user must enter a non-zero value before Accept succeeds.
            this.txtValue.Text = "0.0";
            this.cboDescription.Text = "";
            this.txtWarehouse.Text = "";
            this.txtMachine.Text = "";
            this.chkSpecialOrder.Checked = false;
            this.chkPurchased.Checked = false;
         }

         this.txtID.Select();

         this.ResetErrorProvider();
         // Must be assigned before LoadDescriptionComboOptions on the next step, which queries
         // with this string.
         this.m_sParadigmPlusConnString = parameters.ParadigmPlusConnString;

         this.LoadDescriptionComboOptions();

         // The search button shows only when the caller reports a CalnoVio connection.
         btnSearchName.Visible = parameters.HasCalnoVioConnection;
      }

      protected override void Dispose( bool disposing )
      {
         if( disposing && components != null )
         {
            components.Dispose();
         }
         base.Dispose( disposing );
      }

      #region Windows Code
      private void InitializeComponent()
      {
         this.components = new System.ComponentModel.Container();
         System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormAddEditParts));
         this.label3 = new System.Windows.Forms.Label();
         this.errorProvider1 = new System.Windows.Forms.ErrorProvider(this.components);
         this.label2 = new System.Windows.Forms.Label();
         this.label1 = new System.Windows.Forms.Label();
         this.label4 = new System.Windows.Forms.Label();
         this.label5 = new System.Windows.Forms.Label();
         this.txtID = new System.Windows.Forms.TextBox();
         this.txtValue = new System.Windows.Forms.TextBox();
         this.txtWarehouse = new System.Windows.Forms.TextBox();
         this.txtMachine = new System.Windows.Forms.TextBox();
         this.chkPurchased = new System.Windows.Forms.CheckBox();
         this.chkSpecialOrder = new System.Windows.Forms.CheckBox();
         this.btnAccept = new System.Windows.Forms.Button();
         this.btnCancel = new System.Windows.Forms.Button();
         this.btnSearchName = new System.Windows.Forms.Button();
         this.cboDescription = new System.Windows.Forms.ComboBox();
         ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).BeginInit();
         this.SuspendLayout();
         // 
         // label3
         // 
         resources.ApplyResources(this.label3, "label3");
         this.label3.Name = "label3";
         // 
         // errorProvider1
         // 
         this.errorProvider1.ContainerControl = this;
         // 
         // label2
         // 
         resources.ApplyResources(this.label2, "label2");
         this.label2.Name = "label2";
         // 
         // label1
         // 
         resources.ApplyResources(this.label1, "label1");
         this.label1.Name = "label1";
         // 
         // label4
         // 
         resources.ApplyResources(this.label4, "label4");
         this.label4.Name = "label4";
         // 
         // label5
         // 
         resources.ApplyResources(this.label5, "label5");
         this.label5.Name = "label5";
         // 
         // txtID
         // 
         resources.ApplyResources(this.txtID, "txtID");
         this.txtID.Name = "txtID";
         // 
         // txtValue
         // 
         resources.ApplyResources(this.txtValue, "txtValue");
         this.txtValue.Name = "txtValue";
         this.txtValue.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtValue_KeyPress);
         // 
         // txtWarehouse
         // 
         resources.ApplyResources(this.txtWarehouse, "txtWarehouse");
         this.txtWarehouse.Name = "txtWarehouse";
         // 
         // txtMachine
         // 
         resources.ApplyResources(this.txtMachine, "txtMachine");
         this.txtMachine.Name = "txtMachine";
         // 
         // chkPurchased
         // 
         resources.ApplyResources(this.chkPurchased, "chkPurchased");
         this.chkPurchased.Name = "chkPurchased";
         // 
         // chkSpecialOrder
         // 
         resources.ApplyResources(this.chkSpecialOrder, "chkSpecialOrder");
         this.chkSpecialOrder.Name = "chkSpecialOrder";
         // 
         // btnAccept
         // 
         resources.ApplyResources(this.btnAccept, "btnSave");
         this.btnAccept.Name = "btnSave";
         this.btnAccept.Click += new System.EventHandler(this.btnAccept_Click);
         // 
         // btnCancel
         // 
         resources.ApplyResources(this.btnCancel, "btnCancel");
         this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
         this.btnCancel.Name = "btnCancel";
         // 
         // btnSearchName
         // 
         resources.ApplyResources(this.btnSearchName, "btnSearchName");
         this.btnSearchName.Name = "btnSearchName";
         this.btnSearchName.UseVisualStyleBackColor = true;
         this.btnSearchName.Click += new System.EventHandler(this.btnSearchName_Click);
         // 
         // cboDescription
         // 
         resources.ApplyResources(this.cboDescription, "cboDescription");
         this.cboDescription.FormattingEnabled = true;
         this.cboDescription.Name = "cboDescription";
         // 
         // FormAddEditParts
         // 
         this.AcceptButton = this.btnAccept;
         resources.ApplyResources(this, "$this");
         this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
         this.CancelButton = this.btnCancel;
         this.Controls.Add(this.cboDescription);
         this.Controls.Add(this.btnSearchName);
         this.Controls.Add(this.btnCancel);
         this.Controls.Add(this.btnAccept);
         this.Controls.Add(this.chkSpecialOrder);
         this.Controls.Add(this.chkPurchased);
         this.Controls.Add(this.txtMachine);
         this.Controls.Add(this.txtWarehouse);
         this.Controls.Add(this.txtValue);
         this.Controls.Add(this.txtID);
         this.Controls.Add(this.label5);
         this.Controls.Add(this.label4);
         this.Controls.Add(this.label3);
         this.Controls.Add(this.label2);
         this.Controls.Add(this.label1);
         this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
         this.MaximizeBox = false;
         this.MinimizeBox = false;
         this.Name = "FormAddEditParts";
         this.ShowInTaskbar = false;
         ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).EndInit();
         this.ResumeLayout(false);
         this.PerformLayout();

      }
      #endregion

      #region Event handling methods
      /// <summary>
      /// Event handling method for the btnSave.Click event
      /// </summary>
      /// <param name="sender">The object who sent the event</param>
      /// <param name="e">The event arguments</param>
      private void btnAccept_Click(object sender, System.EventArgs e)
      {
         // On failure ValidateForm has already placed error icons beside the bad fields, so the
         // handler just returns and the dialog stays open.
         if(this.ValidateForm())
         {
            // A fresh part is built from the fields instead of editing the one passed in;
            // properties the form does not show are whatever the MultilevelBomPart constructor
            // leaves on the new object.
            newPart = new MultilevelBomPart();
            newPart.ID = this.txtID.Text.Trim();
             // float.Parse receives the same trimmed text that ValidateForm already accepted with
             // float.TryParse, so it parses here.
             newPart.Value = float.Parse(this.txtValue.Text.Trim());
            newPart.SpecialOrder = this.chkSpecialOrder.Checked;
            newPart.Purchased = this.chkPurchased.Checked;
            newPart.Description = this.cboDescription.Text.Trim();
            newPart.WarehouseLocation = this.txtWarehouse.Text.Trim();
            
            // A blank machine box leaves Machine as the new part's default instead of creating an
            // empty MachineGroup.
            if(this.txtMachine.Text.Trim() != "")
            {
               newPart.Machine = new ZALDETIA.CommonLibrary.Scheduling.MachineGroup();
               newPart.Machine.GroupName = this.txtMachine.Text.Trim();
            }

            // Setting DialogResult ends a modal ShowDialog call; Hide also takes the form off
            // screen when it was shown modelessly.
            this.DialogResult = DialogResult.OK;
            this.Hide();
         }
         else
         {
            return;
         }
      }
      #endregion

      #region Other may events
      /// <summary>
      /// This method will validate the entire form
      /// </summary>
      /// <returns>Returns true if the entire form is valid, false otherwise </returns>
      private bool ValidateForm()
      {
         // Every check runs even after one fails, so all invalid fields get their error icon in
         // one pass.
         bool bRetValue = true;

         // Old icons are cleared first so a field corrected since the last attempt loses its error
         // mark.
         this.ResetErrorProvider();

         if(this.txtID.Text.Trim() == "")
         {
            this.errorProvider1.SetError(this.txtID, "ID must be filled");
            bRetValue = false;
         }

         float fValue;
         // Rejects empty text, a lone ".", anything float.TryParse refuses, and zero; for example
         // "0.0" and "0" fail while "2.5" passes.
         if(this.txtValue.Text.Trim() == "" || this.txtValue.Text.Trim() == "." || !float.TryParse(this.txtValue.Text.Trim(), out fValue) || fValue == 0)
         {
            this.errorProvider1.SetError(this.txtValue, "Value must be filled with number");
            bRetValue = false;
         }

         // Only in edit mode, and only when the part being edited had a machine group name, is a
         // blank machine box an error; a part that had no machine may stay without one.
         if((this.Text == "Edit Part") && newPart != null && newPart.Machine != null && newPart.Machine.GroupName != ""
            && this.txtMachine.Text.Trim() == ""
            )
         {
            this.errorProvider1.SetError(this.txtMachine, "Machine must be filled");
            bRetValue = false;
         }

         return bRetValue; 
      }

      /// <summary>
      /// This method will reset the error providers.  It should be called 
      /// before a new validation run is executed.
      /// </summary>
      private void ResetErrorProvider()
      {
         // An empty string removes the ErrorProvider icon for that control; these three are the
         // only controls ValidateForm marks.
         this.errorProvider1.SetError(this.txtID, System.String.Empty);
         this.errorProvider1.SetError(this.txtValue, System.String.Empty);
         this.errorProvider1.SetError(this.txtMachine, System.String.Empty);
      }
      #endregion

      #region Validation fuction
      /// <summary>
      /// Event handler for the txtValue.KeyPress event
      /// </summary>
      /// <param name="sender">The object who sent the event</param>
      /// <param name="e">The event arguments</param>
      private void txtValue_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
      {	
         // IsNumber returns true for characters to reject, and setting Handled to true stops the
         // TextBox from inserting them.
         e.Handled = this.IsNumber(e.KeyChar, this.txtValue.Text);			
      }

      /// <summary>
      /// Check that the character entered is numeric
      /// </summary>
      /// <param name="pChr">Keypress event character</param>
      /// <param name="pTxt">TextBox control text</param>
      /// <returns>Returns false if the character is accepted, true if it must be rejected</returns>
      private bool IsNumber(char pChr, string pTxt)
      {
         // test for backspace
         if ((int)pChr == 08)
         {
            return false;
         }

         // test for numeric
         if (pChr < '0' || pChr > '9')
         {
            // test for period
            if (pChr == '.' && (pTxt.IndexOf(".", 0)) == -1)
            {						
               // A period is accepted only while the text has none yet, so typing "." into "12"
               // gives "12." but typing it into "12.5" is refused.
               return false;
            }
            // Any other non-digit, such as a minus sign or a comma, is refused, so a negative
            // value cannot be typed.
            return true;
         }
         return false;
      }
      #endregion

      #region Search Button
      private void btnSearchName_Click(object sender, EventArgs e)
      {
         // With no subscriber attached the click does nothing.
         if (SearchPartNamesButtonClick != null)
         {
            SearchPartNamesButtonClick(sender, e);
            // Handlers run synchronously, so any result they set is already here; it is cleared
            // after use so a later click whose handler sets nothing does not reapply an old ID.
            if (!string.IsNullOrEmpty(this.SearchPartNamesResult))
            {
               this.txtID.Text = this.SearchPartNamesResult;
               this.SearchPartNamesResult = string.Empty;
            }
         }
      }

      /// <summary>
      /// Fills the description combo with every prt_Description in BOM_Parts, sorted with the
      /// default string comparer; duplicates are kept and a NULL value becomes an empty entry
      /// through DBNull's empty ToString. If the query fails or returns no rows the list is empty.
      /// </summary>
      private void LoadDescriptionComboOptions()
      {
         cboDescription.BeginUpdate();
         cboDescription.Items.Clear();
         DataSet ds = null;
          ds = GetDataSet("SELECT prt_Description FROM BOM_Parts", m_sParadigmPlusConnString);

         List<string> sOptions = new List<string>();
         if (ds != null && ds.Tables.Count > 0 && ds.Tables[0].Rows.Count > 0)
         {
            foreach (DataRow dr in ds.Tables[0].Rows)
            {
               sOptions.Add(dr["prt_Description"].ToString());
            }
         }
         sOptions.Sort();
         this.cboDescription.Items.AddRange(sOptions.ToArray());
         cboDescription.EndUpdate();
      }

      /// <summary>
      /// Runs cmdText on a new connection and returns the filled DataSet. Exceptions are caught and
      /// discarded: a failure before the DataSet is created returns null, and a failure inside Fill
      /// returns the DataSet created before it, so callers test for tables and rows. The finally
      /// block disposes the command, adapter and connection on every path.
      /// </summary>
      private DataSet GetDataSet(string cmdText, string connectionString)
      {
         SqlConnection sqlConnection = null;
         SqlCommand sqlCommand = null;
         SqlDataAdapter sqlDataAdapter = null;
         DataSet dataSet = null;
         try
         {
            sqlConnection = new SqlConnection(connectionString);
            sqlConnection.Open();
            sqlCommand = new SqlCommand(cmdText, sqlConnection);
            sqlCommand.CommandType = CommandType.Text;
            sqlDataAdapter = new SqlDataAdapter(sqlCommand);
            dataSet = new DataSet();
            sqlDataAdapter.Fill(dataSet);
            sqlConnection.Close();
         }
         catch 
         {
         }
         finally
         {
            if (null != sqlCommand)
            {
               sqlCommand.Dispose();
               sqlCommand = null;
            }
            if (null != sqlDataAdapter)
            {
               sqlDataAdapter.Dispose();
               sqlDataAdapter = null;
            }
            if (null != sqlConnection)
            {
               sqlConnection.Close();
               sqlConnection.Dispose();
               sqlConnection = null;
            }
         }
         return dataSet;
      }
      #endregion
   }

   #region FormAddEditPartsValues
   /// <summary>
   /// Input for FormAddEditParts: Mode picks the title ("Edit" or "Add"), Part prefills the fields
   /// when non-null, the connection string feeds the description query, and HasCalnoVioConnection
   /// controls whether the search button is visible.
   /// </summary>
   public class FormAddEditPartsParameters
   {
      public string Mode { get; set; }
      public MultilevelBomPart Part { get; set; }
      public string ParadigmPlusConnString {get;set;}
      /// <summary>
      /// The attribute only informs designers and serializers; the property reads false when unset
      /// because a bool starts as false.
      /// </summary>
      [System.ComponentModel.DefaultValue(false)]
      public bool HasCalnoVioConnection { get; set; }
   }
   #endregion

   #region FormAddEditRouting
   /// <summary>
   /// Lets the user pick one workstation for a routing step; after it closes the caller reads
   /// newWorkstation, and in edit mode isContinue tells whether the user chose to go on after the
   /// old workstation was found missing.
   /// </summary>
   public class FormAddEditRouting : System.Windows.Forms.Form
	{
      private const string HELP_FILE_NAME = "CenterPoint.chm";
      private System.Windows.Forms.HelpProvider hpHelpProvider;
      private const string HELP_FILE_TOPIC = "CenterPoint/Order_Tracking/Add_New_Routing_Form.htm";
		private System.Windows.Forms.Button btnSave;
		private System.Windows.Forms.Button btnCancel;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components;
      private System.Windows.Forms.ErrorProvider errorProvider1;
      private System.Windows.Forms.Label label1;
      private System.Windows.Forms.ComboBox cmbWorkCenter;
      /// <summary>
      /// Set only by btnSave_Click when the chosen workstation's row is found; otherwise it keeps
      /// its earlier value, null at first.
      /// </summary>
      public ZALDETIA.CommonLibrary.Scheduling.Workstation newWorkstation;
      /// <summary>
      /// The workstation being edited; it stays null when the three-argument constructor is used,
      /// which skips the existence check.
      /// </summary>
      public ZALDETIA.CommonLibrary.Scheduling.Workstation oldWorkstation;
      /// <summary>
      /// Turned false only when the old workstation no longer exists and the user answers anything
      /// but Yes; LoadComboboxWorkcenter then adds no workstations.
      /// </summary>
      public bool isContinue = true;
      /// <summary>
      /// Comma separated IDs to leave out of the list; it passes through SanitizeIdList before it
      /// is placed in SQL.
      /// </summary>
      private string unAvailableWorkstation = "";
      private string s_SchedulerConnString = "";

      public FormAddEditRouting(string Mode, string unAvailableWs, string SchedulerConnString)
      {
         //
         // Required for Windows Form Designer support
         //
         this.InitializeComponent();
         hpHelpProvider = new System.Windows.Forms.HelpProvider();
         this.HelpButton = true;

         hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
         hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
         hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
         hpHelpProvider.SetShowHelp(this, true);

         if(Mode == "Edit")
         {
            this.Text = Mode + " Routing";
         }
         else if(Mode == "Add")
         {
            this.Text = Mode + " New Routing";
         }
         unAvailableWorkstation = unAvailableWs;
         s_SchedulerConnString = SchedulerConnString;

         this.LoadComboboxWorkcenter();
      }

      /// <summary>
      /// Pops the form form EditRouting button
      /// </summary>
      /// <param name="Mode"></param>
      /// <param name="unAvailableWs">The workcenters already added to the routeing</param>
      /// <param name="pworkStation">The currently selected station</param>
      public FormAddEditRouting(string Mode, string unAvailableWs, ZALDETIA.CommonLibrary.Scheduling.Workstation pworkStation, string SchedulerConnString)
      {
         //
         // Required for Windows Form Designer support
         //
         this.InitializeComponent();
         hpHelpProvider = new System.Windows.Forms.HelpProvider();
         this.HelpButton = true;

         hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
         hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
         hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
         hpHelpProvider.SetShowHelp(this, true);

         if(Mode == "Edit")
         {
            this.Text = Mode + " Routing";
         }
         else if(Mode == "Add")
         {
            this.Text = Mode + " New Routing";
         } 
         unAvailableWorkstation = unAvailableWs;
         s_SchedulerConnString = SchedulerConnString;
         // oldWorkstation must be set before LoadComboboxWorkcenter, which reads it to decide
         // whether to run the existence check.
         this.oldWorkstation = pworkStation;

         this.LoadComboboxWorkcenter();
      }

      /// <summary>
      /// Clean up any resources being used.
      /// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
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
         this.components = new System.ComponentModel.Container();
         System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormAddEditRouting));
         this.label1 = new System.Windows.Forms.Label();
         this.btnSave = new System.Windows.Forms.Button();
         this.btnCancel = new System.Windows.Forms.Button();
         this.errorProvider1 = new System.Windows.Forms.ErrorProvider(this.components);
         this.cmbWorkCenter = new System.Windows.Forms.ComboBox();
         ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).BeginInit();
         this.SuspendLayout();
         // 
         // label1
         // 
         resources.ApplyResources(this.label1, "label1");
         this.label1.Name = "label1";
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
         // errorProvider1
         // 
         this.errorProvider1.ContainerControl = this;
         this.errorProvider1.DataMember = "";
         // 
         // cmbWorkCenter
         // 
         this.cmbWorkCenter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
         resources.ApplyResources(this.cmbWorkCenter, "cmbWorkCenter");
         this.cmbWorkCenter.Name = "cmbWorkCenter";
         // 
         // FormAddEditRouting
         // 
         this.AcceptButton = this.btnSave;
         resources.ApplyResources(this, "$this");
         this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
         this.CancelButton = this.btnCancel;
         this.Controls.Add(this.cmbWorkCenter);
         this.Controls.Add(this.btnCancel);
         this.Controls.Add(this.btnSave);
         this.Controls.Add(this.label1);
         this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
         this.MaximizeBox = false;
         this.MinimizeBox = false;
         this.Name = "FormAddEditRouting";
         this.ShowInTaskbar = false;
         ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).EndInit();
         this.ResumeLayout(false);
      }
		#endregion

      #region Workcenter Region
      /// <summary>
      /// Builds the combo: in edit mode the old workstation goes first if its ID still exists in
      /// Workstations, then every workstation whose ID is not in the unavailable list, ordered by
      /// Name. The first item is selected, so in edit mode the old workstation is preselected.
      /// </summary>
      private void LoadComboboxWorkcenter()
      {
          string sQuery;
          DataSet ds = null;
         this.cmbWorkCenter.BeginUpdate();
         this.cmbWorkCenter.Items.Clear();
         this.cmbWorkCenter.DisplayMember = "Name";
         this.cmbWorkCenter.ValueMember = "ID";

         string tableName = "Workstations";

         if(this.oldWorkstation != null)
         {
            // This query only tests that the row exists; the item added is the caller's
            // oldWorkstation object itself, not one built from the row.
            sQuery = "select * from " + tableName + " where ID=" + this.oldWorkstation.ID;
             ds = this.GetDataSet(sQuery);
            if(ds != null && ds.Tables != null && ds.Tables.Count > 0 
               && ds.Tables[0].Rows.Count > 0)
            {
               cmbWorkCenter.Items.Add(this.oldWorkstation);
            }
            else
            {
               // A missing workstation prompts the user with a message built from resource strings
               // around the old name; any answer but Yes stops the list from being filled.
               if(ZALDETIABox.Show(CommonLibraryResources.Strings.WorkCenter
                        + this.oldWorkstation.Name 
                        + CommonLibraryResources.Strings.HasBeenRemovedFromTheSystem
                        + CommonLibraryResources.Strings.DoYouStillWantToContinueEditingTheRouting,
                        CommonLibraryResources.Strings.Warning, 
                        MessageBoxButtons.YesNo) 
                        != DialogResult.Yes)
               {
                  this.isContinue = false;
               }
            }
         }
         if(this.isContinue)	
         {
            // With IDs to exclude, the list is reduced to integers first; for example "3, 7,x"
            // becomes "3,7" and the query gets "where ID not in (3,7)".
            if(this.unAvailableWorkstation != "")
            {
               sQuery = "select * from " + tableName + " where ID not in (" + SanitizeIdList(unAvailableWorkstation) + ") order by Name";
            }
            else
            {
                sQuery = "select * from Workstations order by Name";
            }
             ds = this.GetDataSet(sQuery);
            if(ds != null && ds.Tables != null && ds.Tables.Count > 0)
            {
               foreach(DataRow dr in ds.Tables[0].Rows)
               {
                  // Each row becomes a Workstation; nullable columns are copied only when not
                  // DBNull, so missing values keep the Workstation defaults, and the Capacity
                  // column goes to CapacityUsed.
                  ZALDETIA.CommonLibrary.Scheduling.Workstation ws = new ZALDETIA.CommonLibrary.Scheduling.Workstation();
                  ws.ID = int.Parse(dr["ID"].ToString());
                  if(dr["Name"] != DBNull.Value)
                  {
                     ws.Name = dr["Name"].ToString();
                  }
                  if(dr["Description"] != DBNull.Value)
                  {
                     ws.Description = dr["Description"].ToString();
                  }
                  if(dr["Capacity"] != DBNull.Value)
                  {
                     ws.CapacityUsed = float.Parse(dr["Capacity"].ToString());
                  }

                  if(dr["UseAssemblyCount"] != DBNull.Value)
                  {
                     ws.UseAssemblyCount = Convert.ToBoolean(dr["UseAssemblyCount"]);
                  }

                  cmbWorkCenter.Items.Add(ws);
               }
            }
         }
         this.cmbWorkCenter.EndUpdate();
         // Index 0 is selected only when items exist, because setting SelectedIndex 0 on an empty
         // combo throws.
         if(this.cmbWorkCenter.Items.Count > 0)
         {
            this.cmbWorkCenter.SelectedIndex = 0;
         }
      }

      /// <summary>
      /// Keeps only the integer IDs of a comma separated ID list.
      /// </summary>
      /// <param name="idList">Comma separated list of IDs</param>
      /// <returns>Comma separated list holding only valid integer IDs</returns>
      private static string SanitizeIdList(string idList)
      {
         // Splits on commas, trims each piece and keeps only pieces int.TryParse accepts, written
         // back from the parsed int, so " 007" becomes "7"; null or fully invalid input gives an
         // empty string.
         List<string> ids = new List<string>();
         if(idList != null)
         {
            foreach(string part in idList.Split(','))
            {
               int id;
               if(int.TryParse(part.Trim(), out id))
               {
                  ids.Add(id.ToString());
               }
            }
         }
         return string.Join(",", ids.ToArray());
      }
      
      /// <summary>
      /// This method will execute a SELECT Statement for a given SQL string and return
      /// the resulting DataSet after filling it with the results of executing the 
      /// SQL SELECT statement.
      /// </summary>
      /// <param name="cmdText">SQL Text String</param>
      /// <returns>DataSet after executing the SQL Statement</returns>
      private DataSet GetDataSet(string cmdText)
      {
         // Works like the parts form's query helper but always connects with
         // s_SchedulerConnString; exceptions are caught and discarded, so the result may be null
         // or empty and callers test tables and rows.
         SqlConnection sqlConnection = null;
         SqlCommand sqlCommand = null;
         SqlDataAdapter sqlDataAdapter = null;
         DataSet dataSet = null;
         try
         {
            sqlConnection = new SqlConnection(this.s_SchedulerConnString);
            sqlConnection.Open();
            sqlCommand = new SqlCommand(cmdText,sqlConnection);
            sqlCommand.CommandType = CommandType.Text;
            sqlDataAdapter = new SqlDataAdapter(sqlCommand);		
            dataSet = new DataSet();
            sqlDataAdapter.Fill(dataSet);
            sqlConnection.Close();
         }
         catch  
         {
            
         }
         finally
         {
            if (null != sqlCommand)
            {
               sqlCommand.Dispose();
               sqlCommand = null;
            }
            if (null != sqlDataAdapter)
            {
               sqlDataAdapter.Dispose();
               sqlDataAdapter = null;
            }
            if (null != sqlConnection)
            {
               sqlConnection.Close();
               sqlConnection.Dispose();
               sqlConnection = null;
            }
         }
         return dataSet;
      }

      private void btnSave_Click(object sender, System.EventArgs e)
      {
         // DialogResult is OK even when nothing is selected or the row is gone; in those cases
         // newWorkstation is not assigned, so the caller has to test it for null.
         this.DialogResult = DialogResult.OK;
          string tableName = "Workstations";
         DataRow oDataRow = null;
         DataSet ds = null;
         if(cmbWorkCenter.SelectedIndex > -1)
         {
            // The selected item is read again from the database so newWorkstation carries the
            // current row values, not the ones loaded into the combo.
            ds = this.GetDataSet("select * from " + tableName + " where ID=" 
               + ((ZALDETIA.CommonLibrary.Scheduling.Workstation)cmbWorkCenter.Items[cmbWorkCenter.SelectedIndex]).ID.ToString());
         }
         if(ds != null && ds.Tables !=null && ds.Tables.Count > 0 && ds.Tables[0].Rows != null && ds.Tables[0].Rows.Count > 0)
         {
            oDataRow = ds.Tables[0].Rows[0];
         }
         if(oDataRow != null)
         {
            // Same column mapping as LoadComboboxWorkcenter; the two need to change together if
            // the Workstations columns change.
            this.newWorkstation = new ZALDETIA.CommonLibrary.Scheduling.Workstation();
            this.newWorkstation.ID = int.Parse(oDataRow["ID"].ToString());
            if(oDataRow["Name"] != DBNull.Value)
            {
               this.newWorkstation.Name = oDataRow["Name"].ToString();
            }
            if(oDataRow["Description"] != DBNull.Value)
            {
               this.newWorkstation.Description = oDataRow["Description"].ToString();
            }
            if(oDataRow["Capacity"] != DBNull.Value)
            {
               this.newWorkstation.CapacityUsed = float.Parse(oDataRow["Capacity"].ToString());
            }

            if(oDataRow["UseAssemblyCount"] != DBNull.Value)
            {
               this.newWorkstation.UseAssemblyCount = Convert.ToBoolean(oDataRow["UseAssemblyCount"]);
            }
         }
         // The form is hidden, not disposed, so the caller can still read newWorkstation and
         // isContinue.
         this.Hide();
      }
      #endregion
   }
   #endregion

   /// <summary>
   /// IComparer for a ListView's ListViewItemSorter: both arguments must be ListViewItems with at
   /// least Column + 1 sub-items, otherwise the cast or the SubItems index throws.
   /// </summary>
   public class ListViewItemComparer : System.Collections.IComparer 
   {
      private int m_iCol;
      private SortOrder m_eSortOrder;
      private System.Type m_oType;

      /// <summary>
      /// Default ordering: column 0, ascending, plain culture-sensitive string comparison.
      /// </summary>
      public ListViewItemComparer()
      {
         this.m_iCol = 0;
         this.m_eSortOrder = SortOrder.Ascending;
         this.m_oType = null;
      }

      public ListViewItemComparer(int Column, SortOrder Order)
      {
         this.m_iCol = Column;
         this.m_eSortOrder = Order;
         this.m_oType = null;
      }

      public ListViewItemComparer(int Column, SortOrder Order, System.Type DataType)
      {
         this.m_iCol = Column;
         this.m_eSortOrder = Order;
         this.m_oType = DataType;
      }

      public int Column
      {
         get
         {
            return this.m_iCol;
         }
         set
         {
            this.m_iCol = value;
         }
      }

      public SortOrder Order
      {
         get
         {
            return this.m_eSortOrder;
         }
         set
         {
            this.m_eSortOrder = value;
         }
      }

      public System.Type DataType
      {
         get
         {
            return this.m_oType;
         }
         set
         {
            this.m_oType = value;
         }
      }

      // Compare two items in a ListView control
      public int Compare(object o1, object o2)
      {
         int iCompareResult;

         // With a DataType set, the comparison is passed to ZALDETIAComparer. Otherwise a
         // culture-sensitive string compare is used.
         if(this.m_oType != null)
         {
            string xTxt = ((ListViewItem)o1).SubItems[this.m_iCol].Text;
            string yTxt = ((ListViewItem)o2).SubItems[this.m_iCol].Text;
            iCompareResult = ZALDETIAComparer.Compare(xTxt, yTxt, this.m_oType);
         }
         else
         {
            string xTxt = ((ListViewItem)o1).SubItems[this.m_iCol].Text;
            string yTxt = ((ListViewItem)o2).SubItems[this.m_iCol].Text;
            // Without a DataType numbers compare as text, so "10" sorts before "9" because their
            // first characters differ.
            iCompareResult = String.Compare(xTxt, yTxt);
         }

         // Only Descending flips the sign, so SortOrder.None sorts like Ascending; for example -1
         // becomes 1.
         if(this.m_eSortOrder == SortOrder.Descending)
         {
            iCompareResult *= -1;
         }
         return iCompareResult;
      }
   }

   #region ListViewItemGuid
   /// <summary>
   /// Pairs a ListViewItem with a parent client Guid; both are fixed at construction and exposed
   /// read-only.
   /// </summary>
   public class ListViewItemGuid
   {
      private ListViewItem m_oLVI;
      public ListViewItemGuid(ListViewItem Item, Guid ParentClientID)
      {
         this.m_oLVI = Item;
         this.m_gParentClientID = ParentClientID;
      }
      private Guid m_gParentClientID;

      public ListViewItem LVI
      {
         get
         {
            return this.m_oLVI;
         }
      }

      public Guid ParentClientID
      {
         get
         {
            return this.m_gParentClientID;
         }
      }
   }
   #endregion

   #region FontFixer
   public static class FontFixer
   {
      //
      // This is the list of fonts that should be replaced
      //
      static readonly List<string> FontReplaceList = new List<string>( new[] { "Microsoft Sans Serif", "Tahoma" } );

      //
      // This is the new default font - the system message box font
      //
      private static Font m_fDefaultFont;
      /// <summary>
      /// While false every Fix call returns at once; it is set once by the static constructor.
      /// </summary>
      private static bool m_bCanFixFonts;

      /// <summary>
      /// Decides once per process whether fonts can be replaced: the Windows 9x platform and NT
      /// versions below 5 cannot, and every later version uses SystemFonts.MessageBoxFont. The
      /// version 5 branch and the final branch set the same values.
      /// </summary>
      static FontFixer()
      {
         //
         // If you are pre-win9X or NT3X there are no message box fonts
         //
         if (Environment.OSVersion.Platform == PlatformID.Win32Windows)
         {
            m_bCanFixFonts = false;
            return;
         }

         //
         // If you are pre-WinXP there are no message box fonts
         //
         if (Environment.OSVersion.Version.Major < 5)
         {
            m_bCanFixFonts = false;
            return;
         }

         //
         // Win XP is version 5.1
         //
         if (Environment.OSVersion.Version.Major < 6)
         {
            m_bCanFixFonts = true;
            //
            // On XP, we get the message box font from the system.
            //
            m_fDefaultFont = SystemFonts.MessageBoxFont;
            return;
         }

         m_bCanFixFonts = true;

         //
         // On Vista+ Microsoft give us a new font, so we use this.
         //
         m_fDefaultFont = SystemFonts.MessageBoxFont;
      }

      /// <summary>
      /// Replaces this control's font only when its name exactly matches an entry in
      /// FontReplaceList, then recurses into every child whether or not this control changed.
      /// </summary>
      public static void Fix(Control control)
      {
         if (!m_bCanFixFonts) { return; }

         if (FontReplaceList.IndexOf(control.Font.Name) > -1)
         {
            //
            // A font needs replacing. Some fonts we
            // want to keep their size - so a label that used
            // bold 12 point Microsoft Sans Serif will become
            // bold 12 point MessageBoxFont/
            //

            bool fontSizeIs8Or9Pt = true;
            // The size test just below counts as 8/9 point only sizes strictly between 8 and 9,
            // such as 8.25; a font of exactly 8 or 9 points is treated as a special case and keeps
            // its own size.
            bool fontHasNoMods = true;

            //
            // Check if the font is one of the "weird" types. If it is,
            // we ignore the 8/9 point font rules.
            //
            if (control.Font.Size <= 8f || control.Font.Size >= 9f) { fontSizeIs8Or9Pt = false; }
            if (control.Font.Italic || control.Font.Strikeout || 
                control.Font.Underline || control.Font.Bold ) { fontHasNoMods = false; }

            //
            // If this is not one of our special cases, use the
            // default definition and return.
            //
            if (fontSizeIs8Or9Pt && fontHasNoMods)
            {
               // Plain 8.25 point text takes the shared default Font object as is, including its
               // size.
               control.Font = m_fDefaultFont;
            }
            else
            {
               //
               // One of our special cases - break it apart depending
               // on our rules.
               //
               FontStyle fontStyle = FontStyle.Regular; // Assume no style

               //
               // If it's not an italic/strikeout etc, keep it.
               //
               if (fontHasNoMods == false)
               {
                  if (control.Font.Italic) { fontStyle |= FontStyle.Italic; }
                  if (control.Font.Strikeout) { fontStyle |= FontStyle.Strikeout; }
                  if (control.Font.Underline) { fontStyle |= FontStyle.Underline; }
                  if (control.Font.Bold) { fontStyle |= FontStyle.Bold; }
               }

               //
               // If it's not an 8/9 point font, keep it.
               //
               float fontSize = m_fDefaultFont.SizeInPoints;
               // Example: 12 point bold Tahoma becomes 12 point bold in the message box face, and
               // 8.25 point italic becomes italic at the message box size.
               if (fontSizeIs8Or9Pt == false) { fontSize = control.Font.SizeInPoints; }

               // Each special case gets its own Font instance, built from the message box face
               // name, the chosen size and the kept styles.
               Font newFont = new Font(m_fDefaultFont.Name, fontSize, fontStyle, GraphicsUnit.Point);

               control.Font = newFont;
            }            
         }

         //
         // Recursively call us to fix the fonts for controls on controls
         // e.g. a panel containing another panel, or a group box containing
         // controls.
         //
         foreach (Control c in control.Controls)
         {
            // Children are visited after the parent, so nested panels and group boxes are fixed at
            // every depth.
            Fix(c);
         }
      }

      public static void Fix(Form form)
      {
         if (!m_bCanFixFonts) { return; }

         // Only the form's child controls are fixed; the form's own Font is left unchanged.
         foreach (Control c in form.Controls)
         {
            Fix(c);
         }
      }
   }
   #endregion
}
