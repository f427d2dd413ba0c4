/*
 * Dialog that collects rework details for an assembly sequence: a rework code, a comment, a cause,
 * two notes, an employee and two check boxes. The constructor fills the code list from the
 * ReworkCodeList it is given and the employee list from the data-access object. When seq is null
 * it sets up the reuse-part box for a new rework; otherwise it copies that sequence's values into
 * the controls and hides both check boxes. OK closes the dialog with DialogResult.OK only when the
 * comment is not blank, and the entries are then read back through the read-only properties.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using ZALDETIA.SchedulerNET;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.SchedulerNET
{
	/// <summary>
	/// Form for entering a comment
	/// </summary>
	public class FormReworkAssemblySeq : System.Windows.Forms.Form
	{
		/// <summary>
		/// The help file and topic are attached to the form in the constructor helper, so pressing
		/// F1 or using the title-bar help button opens this topic.
		/// </summary>
		private const string		HELP_FILE_NAME		= "CalnoVio.chm";
		private const string 		HELP_FILE_TOPIC		= "CalnoVio/The_Tools_Menu/Rework_Assembly_Form.htm";
        private System.Windows.Forms.HelpProvider   hpHelpProvider;
        /// <summary>
        /// Data-access object used by LoadAllEmployees and by the schema check in EmployeeID; it
        /// must be assigned before LoadAllEmployees runs.
        /// </summary>
        private WorkOrderEditDataAccess oDA;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.TextBox textComment;
        private System.Windows.Forms.ComboBox comboCodes;
        private System.Windows.Forms.CheckBox checkChildren;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Button buttonCancel;
        private System.Windows.Forms.Button buttonOK;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.TextBox textCause;
        private System.Windows.Forms.TextBox textNote1;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.TextBox textNote2;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.CheckBox checkReusedPart;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.ComboBox cbxEmployee;
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;

        #region Class Constructors
        /// <summary>
        /// status, reusePart and rework only matter when seq is null; a non-null seq switches the
        /// form to editing that sequence.
        /// </summary>
        public FormReworkAssemblySeq(System.Drawing.Icon icon,
            WorkOrderEditDataAccess DA,
            int status,
            bool reusePart,
            bool rework,
            ZALDETIAAssemblySeq seq,
            ReworkCodeList oReworkCodeList)
		{
			FormReworkAssemblySeqConstructor( DA, status,
                        reusePart, rework,seq,oReworkCodeList);
            this.Icon=icon;
		}
        #endregion

        #region Helper Functions ( Constructors )

        #region  void FormReworkAssemblySeqConstructor(int status, bool reusePart, bool rework,ZALDETIAAssemblySeq seq)
        /// <summary>
        /// Order matters here: InitializeComponent creates every control the later steps touch, and
        /// oDA is assigned before LoadAllEmployees, which calls it.
        /// </summary>
        private void FormReworkAssemblySeqConstructor(
            WorkOrderEditDataAccess DA,
            int status, 
            bool reusePart,
            bool rework,
            ZALDETIAAssemblySeq seq,
            ReworkCodeList oReworkCodeList)
        {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();

            //  Integrate Help System
            hpHelpProvider = new HelpProvider();
            // The question-mark button can show in the title bar because the designer turns off
            // both the minimize and maximize boxes.
            HelpButton = true;
            
            // Points the provider at the help file so that requesting help for this form opens the
            // given topic page.
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this , HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

			oDA					= DA;
            LoadAllCodes(oReworkCodeList);
            LoadAllEmployees();

            // if the seq is null, its called from the "Assembles" page
            // if not - its called from the AssemblyProperties form
            if (seq == null)
            {
                // The reuse-part box is cleared and locked when the status is 0 and the item is
                // not already rework, or when the status is 999; for example, status 0 with rework
                // true leaves it enabled and preset from reusePart, while status 999 disables it
                // whatever the flags say.
                if ((status == 0 && !rework) || status == 999)
                {
                    checkReusedPart.Checked = false;
                    checkReusedPart.Enabled = false;
                }
                else
                {
                    checkReusedPart.Checked = reusePart ;
                    checkReusedPart.Enabled = true;
                }
            }
            else
            {

                //There will be no children processed - don't give user a chance to do it
                checkChildren.Visible=false;
                // In edit mode both check boxes are hidden and never set, so ProcessChildren and
                // ReusePart report unchecked.
                checkReusedPart.Visible=false;
                this.Text = "Edit AssemblySequence";
				
				// Existing values are copied in so the user edits them rather than retyping them.
				textComment.Text     = seq.ReworkComment;
				textCause.Text       = seq.ReworkCause;
				textNote1.Text       = seq.Note1;
				textNote2.Text       = seq.Note2;
				if(comboCodes.Items.Count > 0)
				{
					// Looks for the entry whose ID equals the stored code; if none matches, the
					// first code that LoadAllCodes preselected stays selected.
					for(int i=0; i< comboCodes.Items.Count; i++)
					{
						ReworkCode currentCode = (ReworkCode) comboCodes.Items[i];
						if(currentCode.ID == seq.ReworkCode)
						{
							comboCodes.SelectedIndex = i;
							break;
						}
					}
				}
                if (cbxEmployee.Items.Count > 0)
                {
                    // Selects by value, matched against the EmployeeID member that
                    // LoadAllEmployees set as ValueMember.
                    cbxEmployee.SelectedValue = seq.ReworkEmployeeID;
                }


            }
        }
        #endregion
        #endregion

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Owned components are released only on an explicit Dispose, not on the finalizer
			// path.
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}


		public string Comment
		{
			get 
			{
				return	textComment.Text;
			}
		}

        public string Cause
        {
            get
            {
                return  textCause.Text;
            }
        }

		/// <summary>
		/// Casts the selected item back to ReworkCode, which relies on LoadAllCodes having
		/// preselected an entry; it does this whenever the list has codes, and with no codes OK
		/// stays disabled.
		/// </summary>
		public int ReworkCode
		{
			get 
			{
				return ((ReworkCode)comboCodes.SelectedItem).ID;
			}
		}

        public bool ProcessChildren
        {
            get 
            {
                return checkChildren.Checked;
            }
        }

        public string Note1
        {
            get
            { 
                return textNote1.Text;
            }
        }

        public string EmployeeID
        {
            get
            {
                // With no employee chosen, the fallback depends on the schema: "0" for the FENMERO
                // schema, otherwise the empty Guid as text.
                if (cbxEmployee.SelectedIndex == -1)
                {
                    if (oDA.SchedulerConfiguration.UseFENMEROSchema)
                    {
                        return "0";
                    }
                    else
                    {
                        return Guid.Empty.ToString();
                    }

                }
                else
                {
                    // The cast assumes that the employee list's EmployeeID values are strings.
                    return (string)cbxEmployee.SelectedValue;
                }
            }
        }

        public string Note2
        {
            get
            {
                return textNote2.Text;
            }
        }

        public bool ReusePart
        {
            get
            {
                return checkReusedPart.Checked;
            }
        }

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            this.panel1 = new System.Windows.Forms.Panel();
            this.buttonCancel = new System.Windows.Forms.Button();
            this.buttonOK = new System.Windows.Forms.Button();
            this.panel2 = new System.Windows.Forms.Panel();
            this.cbxEmployee = new System.Windows.Forms.ComboBox();
            this.label6 = new System.Windows.Forms.Label();
            this.checkReusedPart = new System.Windows.Forms.CheckBox();
            this.textNote2 = new System.Windows.Forms.TextBox();
            this.label5 = new System.Windows.Forms.Label();
            this.textNote1 = new System.Windows.Forms.TextBox();
            this.label4 = new System.Windows.Forms.Label();
            this.textCause = new System.Windows.Forms.TextBox();
            this.label3 = new System.Windows.Forms.Label();
            this.textComment = new System.Windows.Forms.TextBox();
            this.comboCodes = new System.Windows.Forms.ComboBox();
            this.checkChildren = new System.Windows.Forms.CheckBox();
            this.label2 = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.panel1.SuspendLayout();
            this.panel2.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Controls.AddRange(new System.Windows.Forms.Control[] {
            this.buttonCancel,
            this.buttonOK});
            this.panel1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panel1.Location = new System.Drawing.Point(0, 311);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(432, 40);
            this.panel1.TabIndex = 0;
            // 
            // buttonCancel
            // 
            this.buttonCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.buttonCancel.Location = new System.Drawing.Point(352, 8);
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.TabIndex = 8;
            this.buttonCancel.Text = "Cancel";
            // 
            // buttonOK
            // 
            this.buttonOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonOK.Location = new System.Drawing.Point(272, 8);
            this.buttonOK.Name = "buttonOK";
            this.buttonOK.TabIndex = 7;
            this.buttonOK.Text = "OK";
            this.buttonOK.Click += new System.EventHandler(this.buttonOK_Click);
            // 
            // panel2
            // 
            this.panel2.Controls.AddRange(new System.Windows.Forms.Control[] {
            this.cbxEmployee,
            this.label6,
            this.checkReusedPart,
            this.textNote2,
            this.label5,
            this.textNote1,
            this.label4,
            this.textCause,
            this.label3,
            this.textComment,
            this.comboCodes,
            this.checkChildren,
            this.label2,
            this.label1});
            this.panel2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(432, 311);
            this.panel2.TabIndex = 1;
            // 
            // cbxEmployee
            // 
            this.cbxEmployee.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxEmployee.Location = new System.Drawing.Point(112, 230);
            this.cbxEmployee.Name = "cbxEmployee";
            this.cbxEmployee.Size = new System.Drawing.Size(312, 21);
            this.cbxEmployee.TabIndex = 18;
            // 
            // label6
            // 
            this.label6.Location = new System.Drawing.Point(8, 233);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(96, 16);
            this.label6.TabIndex = 17;
            this.label6.Text = "Employee";
            this.label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // checkReusedPart
            // 
            this.checkReusedPart.Location = new System.Drawing.Point(112, 282);
            this.checkReusedPart.Name = "checkReusedPart";
            this.checkReusedPart.Size = new System.Drawing.Size(312, 16);
            this.checkReusedPart.TabIndex = 16;
            this.checkReusedPart.Text = "Reuse Part";
            // 
            // textNote2
            // 
            this.textNote2.Location = new System.Drawing.Point(112, 200);
            this.textNote2.MaxLength = 100;
            this.textNote2.Multiline = true;
            this.textNote2.Name = "textNote2";
            this.textNote2.Size = new System.Drawing.Size(312, 24);
            this.textNote2.TabIndex = 15;
            this.textNote2.Text = "";
            // 
            // label5
            // 
            this.label5.Location = new System.Drawing.Point(8, 200);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(96, 16);
            this.label5.TabIndex = 14;
            this.label5.Text = "Note 2";
            this.label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // textNote1
            // 
            this.textNote1.Location = new System.Drawing.Point(112, 168);
            this.textNote1.MaxLength = 100;
            this.textNote1.Multiline = true;
            this.textNote1.Name = "textNote1";
            this.textNote1.Size = new System.Drawing.Size(312, 24);
            this.textNote1.TabIndex = 13;
            this.textNote1.Text = "";
            // 
            // label4
            // 
            this.label4.Location = new System.Drawing.Point(8, 168);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(96, 16);
            this.label4.TabIndex = 12;
            this.label4.Text = "Note 1";
            this.label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // textCause
            // 
            this.textCause.Location = new System.Drawing.Point(112, 104);
            this.textCause.MaxLength = 100;
            this.textCause.Multiline = true;
            this.textCause.Name = "textCause";
            this.textCause.Size = new System.Drawing.Size(312, 56);
            this.textCause.TabIndex = 11;
            this.textCause.Text = "";
            // 
            // label3
            // 
            this.label3.Location = new System.Drawing.Point(8, 104);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(96, 16);
            this.label3.TabIndex = 10;
            this.label3.Text = "Rework Cause";
            this.label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // textComment
            // 
            this.textComment.Location = new System.Drawing.Point(112, 40);
            this.textComment.MaxLength = 100;
            this.textComment.Multiline = true;
            this.textComment.Name = "textComment";
            this.textComment.Size = new System.Drawing.Size(312, 56);
            this.textComment.TabIndex = 9;
            this.textComment.Text = "";
            // 
            // comboCodes
            // 
            this.comboCodes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboCodes.Location = new System.Drawing.Point(112, 8);
            this.comboCodes.Name = "comboCodes";
            this.comboCodes.Size = new System.Drawing.Size(312, 21);
            this.comboCodes.TabIndex = 8;
            // 
            // checkChildren
            // 
            this.checkChildren.Location = new System.Drawing.Point(112, 258);
            this.checkChildren.Name = "checkChildren";
            this.checkChildren.Size = new System.Drawing.Size(312, 16);
            this.checkChildren.TabIndex = 7;
            this.checkChildren.Text = "Include Child Assemblies";
            // 
            // label2
            // 
            this.label2.Location = new System.Drawing.Point(8, 40);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(96, 16);
            this.label2.TabIndex = 6;
            this.label2.Text = "Rework Comment";
            this.label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(8, 8);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(96, 16);
            this.label1.TabIndex = 5;
            this.label1.Text = "Rework Code";
            this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // FormReworkAssemblySeq
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(432, 351);
            this.Controls.AddRange(new System.Windows.Forms.Control[] {
            this.panel2,
            this.panel1});
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormReworkAssemblySeq";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Rework Assembly";
            this.panel1.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.ResumeLayout(false);
        }
		#endregion


        /// <summary>
        /// Binds the combo to the whole employee list, so each Name is shown and the matching
        /// EmployeeID comes back as SelectedValue.
        /// </summary>
        private void LoadAllEmployees()
        {
            EmployeeList elist = oDA.GetAllEmployees();
            cbxEmployee.DataSource = elist;
            cbxEmployee.DisplayMember = "Name";
            cbxEmployee.ValueMember = "EmployeeID";
        }

		/// <summary>
		/// Adds the ReworkCode objects themselves, so each entry shows its ToString text and can be
		/// cast back to ReworkCode by the getter and the constructor.
		/// </summary>
		private void LoadAllCodes(ReworkCodeList oReworkCodeList)
		{
			// Listbox handling
			comboCodes.Items.Clear();
			
			foreach (ReworkCode oReworkCode in oReworkCodeList)
			{
				comboCodes.Items.Add(oReworkCode);
			}

			comboCodes.EndUpdate();

			// With at least one code the first is preselected; with none, OK is disabled so the
			// dialog can only be cancelled, which keeps the ReworkCode getter from reading an
			// empty selection.
			if (oReworkCodeList.Count > 0)
			{
				if (comboCodes.SelectedIndex == -1)
				{
					comboCodes.SelectedIndex = 0;
				}
			}
			else
			{
				buttonOK.Enabled = false;
			}
		}
		
		#region Event Handlers
		/// <summary>
		/// buttonOK has no DialogResult of its own, so the dialog closes only when this handler
		/// sets OK after validation passes; a failed check leaves it open.
		/// </summary>
		private void buttonOK_Click(object sender, System.EventArgs e)
		{
			if (EditData())
			{
				DialogResult = DialogResult.OK;
			}
		}
		#endregion

		#region Helper Functions
		/// <summary>
		/// Only the comment is checked: a comment of three spaces trims to length 0, shows the
		/// warning and returns false, and the other fields may be left empty.
		/// </summary>
		private bool EditData()
		{
			bool success = true;
			//make sure user entered comment
			if (textComment.Text.Trim().Length == 0)
			{
				ZALDETIABox.Show("A comment is required !", "Warning");
				success = false;
				return success;
			}
			return success;
		}
		#endregion
	}
	



}
