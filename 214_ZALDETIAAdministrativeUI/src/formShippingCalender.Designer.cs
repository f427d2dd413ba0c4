namespace ZALDETIA.AdministrativeUI
{
    partial class formShippingCalender
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private global::System.ComponentModel.Container components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ZALDETIA.AdministrativeUI.formShippingCalender));
            this.panel1 = new System.Windows.Forms.Panel();
            this.btn_Cancel = new System.Windows.Forms.Button();
            this.btn_Submit = new System.Windows.Forms.Button();
            this.panel2 = new System.Windows.Forms.Panel();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.checkSunday = new System.Windows.Forms.CheckBox();
            this.checkSaturday = new System.Windows.Forms.CheckBox();
            this.checkFriday = new System.Windows.Forms.CheckBox();
            this.checkThursday = new System.Windows.Forms.CheckBox();
            this.checkWenesday = new System.Windows.Forms.CheckBox();
            this.checkTuesday = new System.Windows.Forms.CheckBox();
            this.checkMonday = new System.Windows.Forms.CheckBox();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.comboSunday = new System.Windows.Forms.ComboBox();
            this.comboSaturday = new System.Windows.Forms.ComboBox();
            this.comboFriday = new System.Windows.Forms.ComboBox();
            this.comboThursday = new System.Windows.Forms.ComboBox();
            this.comboWenesday = new System.Windows.Forms.ComboBox();
            this.comboTuesday = new System.Windows.Forms.ComboBox();
            this.comboMonday = new System.Windows.Forms.ComboBox();
            this.panel1.SuspendLayout();
            this.panel2.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.btn_Cancel);
            this.panel1.Controls.Add(this.btn_Submit);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // btn_Cancel
            // 
            resources.ApplyResources(this.btn_Cancel, "btn_Cancel");
            this.btn_Cancel.CausesValidation = false;
            this.btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btn_Cancel.Name = "btn_Cancel";
            // 
            // btn_Submit
            // 
            resources.ApplyResources(this.btn_Submit, "btn_Submit");
            this.btn_Submit.Name = "btn_Submit";
            this.btn_Submit.Click += new System.EventHandler(this.btn_Submit_Click);
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.groupBox2);
            this.panel2.Controls.Add(this.groupBox1);
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Name = "panel2";
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.checkSunday);
            this.groupBox2.Controls.Add(this.checkSaturday);
            this.groupBox2.Controls.Add(this.checkFriday);
            this.groupBox2.Controls.Add(this.checkThursday);
            this.groupBox2.Controls.Add(this.checkWenesday);
            this.groupBox2.Controls.Add(this.checkTuesday);
            this.groupBox2.Controls.Add(this.checkMonday);
            resources.ApplyResources(this.groupBox2, "groupBox2");
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.TabStop = false;
            // 
            // checkSunday
            // 
            resources.ApplyResources(this.checkSunday, "checkSunday");
            this.checkSunday.Name = "checkSunday";
            this.checkSunday.CheckedChanged += new System.EventHandler(this.checkSunday_CheckedChanged);
            // 
            // checkSaturday
            // 
            resources.ApplyResources(this.checkSaturday, "checkSaturday");
            this.checkSaturday.Name = "checkSaturday";
            this.checkSaturday.CheckedChanged += new System.EventHandler(this.checkSaturday_CheckedChanged);
            // 
            // checkFriday
            // 
            resources.ApplyResources(this.checkFriday, "checkFriday");
            this.checkFriday.Name = "checkFriday";
            this.checkFriday.CheckedChanged += new System.EventHandler(this.checkFriday_CheckedChanged);
            // 
            // checkThursday
            // 
            resources.ApplyResources(this.checkThursday, "checkThursday");
            this.checkThursday.Name = "checkThursday";
            this.checkThursday.CheckedChanged += new System.EventHandler(this.checkThursday_CheckedChanged);
            // 
            // checkWenesday
            // 
            resources.ApplyResources(this.checkWenesday, "checkWenesday");
            this.checkWenesday.Name = "checkWenesday";
            this.checkWenesday.CheckedChanged += new System.EventHandler(this.checkWenesday_CheckedChanged);
            // 
            // checkTuesday
            // 
            resources.ApplyResources(this.checkTuesday, "checkTuesday");
            this.checkTuesday.Name = "checkTuesday";
            this.checkTuesday.CheckedChanged += new System.EventHandler(this.checkTuesday_CheckedChanged);
            // 
            // checkMonday
            // 
            resources.ApplyResources(this.checkMonday, "checkMonday");
            this.checkMonday.Name = "checkMonday";
            this.checkMonday.CheckedChanged += new System.EventHandler(this.checkMonday_CheckedChanged);
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.comboSunday);
            this.groupBox1.Controls.Add(this.comboSaturday);
            this.groupBox1.Controls.Add(this.comboFriday);
            this.groupBox1.Controls.Add(this.comboThursday);
            this.groupBox1.Controls.Add(this.comboWenesday);
            this.groupBox1.Controls.Add(this.comboTuesday);
            this.groupBox1.Controls.Add(this.comboMonday);
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // comboSunday
            // 
            this.comboSunday.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.comboSunday, "comboSunday");
            this.comboSunday.Name = "comboSunday";
            // 
            // comboSaturday
            // 
            this.comboSaturday.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.comboSaturday, "comboSaturday");
            this.comboSaturday.Name = "comboSaturday";
            // 
            // comboFriday
            // 
            this.comboFriday.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.comboFriday, "comboFriday");
            this.comboFriday.Name = "comboFriday";
            // 
            // comboThursday
            // 
            this.comboThursday.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.comboThursday, "comboThursday");
            this.comboThursday.Name = "comboThursday";
            // 
            // comboWenesday
            // 
            this.comboWenesday.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.comboWenesday, "comboWenesday");
            this.comboWenesday.Name = "comboWenesday";
            // 
            // comboTuesday
            // 
            this.comboTuesday.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.comboTuesday, "comboTuesday");
            this.comboTuesday.Name = "comboTuesday";
            // 
            // comboMonday
            // 
            this.comboMonday.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.comboMonday, "comboMonday");
            this.comboMonday.Name = "comboMonday";
            // 
            // formShippingCalender
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.panel1);
            this.Name = "formShippingCalender";
            this.panel1.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.groupBox2.ResumeLayout(false);
            this.groupBox1.ResumeLayout(false);
            this.ResumeLayout(false);
        }
        #endregion
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Button btn_Cancel;
        private System.Windows.Forms.Button btn_Submit;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.ComboBox comboSunday;
        private System.Windows.Forms.ComboBox comboSaturday;
        private System.Windows.Forms.ComboBox comboFriday;
        private System.Windows.Forms.ComboBox comboThursday;
        private System.Windows.Forms.ComboBox comboWenesday;
        private System.Windows.Forms.ComboBox comboTuesday;
        private System.Windows.Forms.ComboBox comboMonday;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.CheckBox checkTuesday;
        private System.Windows.Forms.CheckBox checkMonday;
        private System.Windows.Forms.CheckBox checkSunday;
        private System.Windows.Forms.CheckBox checkSaturday;
        private System.Windows.Forms.CheckBox checkFriday;
        private System.Windows.Forms.CheckBox checkThursday;
        private System.Windows.Forms.CheckBox checkWenesday;
    }
}
