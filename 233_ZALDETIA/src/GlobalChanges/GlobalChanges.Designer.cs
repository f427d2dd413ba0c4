namespace ZALDETIA.GlobalChanges
{
    partial class GlobalChanges
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if(propControl1 != null)
                {
                    propControl1.PropertyChanged -= new DorroTo.PropControl.PropControl.OnPropertyChangeHandler(OnPropChanged);
                    this.butCancel.Click -= new System.EventHandler(this.butCancel_Click);
                    this.butApply.Click -= new System.EventHandler(this.butApply_Click);
                    this.checkBox1.CheckedChanged -= new System.EventHandler(this.checkBox1_CheckedChanged);
                    Load -= new System.EventHandler(this.GlobalChanges_Load);

                    Quote = null;
                    propControl1.Dispose();
                }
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
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(GlobalChanges));
            this.panel1 = new System.Windows.Forms.Panel();
            this.butCancel = new System.Windows.Forms.Button();
            this.butApply = new System.Windows.Forms.Button();
            this.listBox1 = new System.Windows.Forms.ListBox();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.lblHover = new System.Windows.Forms.Label();
            this.checkBox1 = new System.Windows.Forms.CheckBox();
            this.tcGlobalChanges = new System.Windows.Forms.TabControl();
            this.tabPage1 = new System.Windows.Forms.TabPage();
            this.propControl1 = new DorroTo.PropControl.PropControl();
            this.ttpDescription = new System.Windows.Forms.ToolTip(this.components);
            this.panel1.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.tcGlobalChanges.SuspendLayout();
            this.tabPage1.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.butCancel);
            this.panel1.Controls.Add(this.butApply);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // butCancel
            // 
            resources.ApplyResources(this.butCancel, "butCancel");
            this.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.butCancel.Name = "butCancel";
            this.butCancel.Click += new System.EventHandler(this.butCancel_Click);
            // 
            // butApply
            // 
            resources.ApplyResources(this.butApply, "butApply");
            this.butApply.Name = "butApply";
            this.butApply.Click += new System.EventHandler(this.butApply_Click);
            // 
            // listBox1
            // 
            resources.ApplyResources(this.listBox1, "listBox1");
            this.listBox1.Name = "listBox1";
            this.listBox1.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended;
            this.listBox1.MouseMove += new System.Windows.Forms.MouseEventHandler(this.listBox1_MouseMove);
            // 
            // groupBox1
            // 
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Controls.Add(this.lblHover);
            this.groupBox1.Controls.Add(this.checkBox1);
            this.groupBox1.Controls.Add(this.listBox1);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // lblHover
            // 
            resources.ApplyResources(this.lblHover, "lblHover");
            this.lblHover.Name = "lblHover";
            // 
            // checkBox1
            // 
            resources.ApplyResources(this.checkBox1, "checkBox1");
            this.checkBox1.Name = "checkBox1";
            this.checkBox1.CheckedChanged += new System.EventHandler(this.checkBox1_CheckedChanged);
            // 
            // tcGlobalChanges
            // 
            resources.ApplyResources(this.tcGlobalChanges, "tcGlobalChanges");
            this.tcGlobalChanges.Controls.Add(this.tabPage1);
            this.tcGlobalChanges.Name = "tcGlobalChanges";
            this.tcGlobalChanges.SelectedIndex = 0;
            this.tcGlobalChanges.SelectedIndexChanged += new System.EventHandler(this.tcGlobalChanges_SelectedIndexChanged);
            // 
            // tabPage1
            // 
            this.tabPage1.Controls.Add(this.propControl1);
            resources.ApplyResources(this.tabPage1, "tabPage1");
            this.tabPage1.Name = "tabPage1";
            // 
            // propControl1
            // 
            this.propControl1.AutoAdvanceToAnyProperty = false;
            this.propControl1.BackColor = System.Drawing.SystemColors.ControlLightLight;
            resources.ApplyResources(this.propControl1, "propControl1");
            this.propControl1.EnableAutoAdvance = false;
            this.propControl1.HelpDisabled = false;
            this.propControl1.HideSelection = true;
            this.propControl1.Name = "propControl1";
            this.propControl1.SelectedID = new System.Guid("00000000-0000-0000-0000-000000000000");
            // 
            // GlobalChanges
            // 
            this.AcceptButton = this.butApply;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.butCancel;
            this.ControlBox = false;
            this.Controls.Add(this.tcGlobalChanges);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.panel1);
            this.Name = "GlobalChanges";
            this.ShowInTaskbar = false;
            this.Load += new System.EventHandler(this.GlobalChanges_Load);
            this.panel1.ResumeLayout(false);
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.tcGlobalChanges.ResumeLayout(false);
            this.tabPage1.ResumeLayout(false);
            this.ResumeLayout(false);

        }



        #endregion

        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Button butCancel;
        private System.Windows.Forms.Button butApply;
        private System.Windows.Forms.ListBox listBox1;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.CheckBox checkBox1;
        private System.Windows.Forms.TabControl tcGlobalChanges;
        private System.Windows.Forms.TabPage tabPage1;
        private DorroTo.PropControl.PropControl propControl1;
        private System.Windows.Forms.ToolTip ttpDescription;
        private System.Windows.Forms.Label lblHover;
    }
}
