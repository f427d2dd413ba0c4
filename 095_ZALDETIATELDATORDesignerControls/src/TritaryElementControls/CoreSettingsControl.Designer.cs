namespace ZALDETIA.TELDATORDesigner.Controls.TritaryElementControls
{
    partial class CoreSettingsControl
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
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.panel1 = new System.Windows.Forms.Panel();
            this.tbxParadigmPlusConnectionString = new System.Windows.Forms.TextBox();
            this.label1 = new System.Windows.Forms.Label();
            this.panel2 = new System.Windows.Forms.Panel();
            this.tbxTELDATORScriptFilePath = new System.Windows.Forms.TextBox();
            this.btnTELDATORScriptFilePathBrowse = new System.Windows.Forms.Button();
            this.label2 = new System.Windows.Forms.Label();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.cbxImportToLocalFile = new System.Windows.Forms.CheckBox();
            this.cbxImportToDatabase = new System.Windows.Forms.CheckBox();
            this.ofdTELDATORClassesScript = new System.Windows.Forms.OpenFileDialog();
            this.panel1.SuspendLayout();
            this.panel2.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.AutoSize = true;
            this.panel1.Controls.Add(this.tbxParadigmPlusConnectionString);
            this.panel1.Controls.Add(this.label1);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel1.Location = new System.Drawing.Point(0, 0);
            this.panel1.Name = "panel1";
            this.panel1.Padding = new System.Windows.Forms.Padding(0, 3, 0, 3);
            this.panel1.Size = new System.Drawing.Size(530, 26);
            this.panel1.TabIndex = 0;
            // 
            // tbxParadigmPlusConnectionString
            // 
            this.tbxParadigmPlusConnectionString.Dock = System.Windows.Forms.DockStyle.Top;
            this.tbxParadigmPlusConnectionString.Location = new System.Drawing.Point(164, 3);
            this.tbxParadigmPlusConnectionString.Name = "tbxParadigmPlusConnectionString";
            this.tbxParadigmPlusConnectionString.Size = new System.Drawing.Size(366, 20);
            this.tbxParadigmPlusConnectionString.TabIndex = 1;
            this.tbxParadigmPlusConnectionString.TextChanged += new System.EventHandler(this.tbxParadigmPlusConnectionString_TextChanged);
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Dock = System.Windows.Forms.DockStyle.Left;
            this.label1.Location = new System.Drawing.Point(0, 3);
            this.label1.Name = "label1";
            this.label1.Padding = new System.Windows.Forms.Padding(0, 4, 0, 0);
            this.label1.Size = new System.Drawing.Size(164, 17);
            this.label1.TabIndex = 0;
            this.label1.Text = "Paradigm Plus Connection String:";
            // 
            // panel2
            // 
            this.panel2.AutoSize = true;
            this.panel2.Controls.Add(this.tbxTELDATORScriptFilePath);
            this.panel2.Controls.Add(this.btnTELDATORScriptFilePathBrowse);
            this.panel2.Controls.Add(this.label2);
            this.panel2.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel2.Location = new System.Drawing.Point(0, 26);
            this.panel2.Name = "panel2";
            this.panel2.Padding = new System.Windows.Forms.Padding(0, 3, 0, 3);
            this.panel2.Size = new System.Drawing.Size(530, 26);
            this.panel2.TabIndex = 1;
            // 
            // tbxTELDATORScriptFilePath
            // 
            this.tbxTELDATORScriptFilePath.Dock = System.Windows.Forms.DockStyle.Top;
            this.tbxTELDATORScriptFilePath.Location = new System.Drawing.Point(153, 3);
            this.tbxTELDATORScriptFilePath.Name = "tbxTELDATORScriptFilePath";
            this.tbxTELDATORScriptFilePath.Size = new System.Drawing.Size(302, 20);
            this.tbxTELDATORScriptFilePath.TabIndex = 1;
            this.tbxTELDATORScriptFilePath.TextChanged += new System.EventHandler(this.tbxTELDATORScriptFilePath_TextChanged);
            // 
            // btnTELDATORScriptFilePathBrowse
            // 
            this.btnTELDATORScriptFilePathBrowse.Dock = System.Windows.Forms.DockStyle.Right;
            this.btnTELDATORScriptFilePathBrowse.Location = new System.Drawing.Point(455, 3);
            this.btnTELDATORScriptFilePathBrowse.Name = "btnTELDATORScriptFilePathBrowse";
            this.btnTELDATORScriptFilePathBrowse.Size = new System.Drawing.Size(75, 20);
            this.btnTELDATORScriptFilePathBrowse.TabIndex = 2;
            this.btnTELDATORScriptFilePathBrowse.Text = "Browse";
            this.btnTELDATORScriptFilePathBrowse.UseVisualStyleBackColor = true;
            this.btnTELDATORScriptFilePathBrowse.Click += new System.EventHandler(this.btnTELDATORScriptFilePathBrowse_Click);
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Dock = System.Windows.Forms.DockStyle.Left;
            this.label2.Location = new System.Drawing.Point(0, 3);
            this.label2.Name = "label2";
            this.label2.Padding = new System.Windows.Forms.Padding(0, 4, 0, 0);
            this.label2.Size = new System.Drawing.Size(153, 17);
            this.label2.TabIndex = 0;
            this.label2.Text = "TELDATOR Classes Script File Path:";
            // 
            // groupBox1
            // 
            this.groupBox1.AutoSize = true;
            this.groupBox1.Controls.Add(this.cbxImportToLocalFile);
            this.groupBox1.Controls.Add(this.cbxImportToDatabase);
            this.groupBox1.Dock = System.Windows.Forms.DockStyle.Top;
            this.groupBox1.Location = new System.Drawing.Point(0, 52);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Padding = new System.Windows.Forms.Padding(3, 5, 3, 5);
            this.groupBox1.Size = new System.Drawing.Size(530, 62);
            this.groupBox1.TabIndex = 2;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Script Import Options";
            // 
            // cbxImportToLocalFile
            // 
            this.cbxImportToLocalFile.AutoSize = true;
            this.cbxImportToLocalFile.Dock = System.Windows.Forms.DockStyle.Top;
            this.cbxImportToLocalFile.Location = new System.Drawing.Point(3, 40);
            this.cbxImportToLocalFile.Name = "cbxImportToLocalFile";
            this.cbxImportToLocalFile.Size = new System.Drawing.Size(524, 17);
            this.cbxImportToLocalFile.TabIndex = 1;
            this.cbxImportToLocalFile.Text = "Import To Local File";
            this.cbxImportToLocalFile.UseVisualStyleBackColor = true;
            this.cbxImportToLocalFile.CheckedChanged += new System.EventHandler(this.cbxImportToLocalFile_CheckedChanged);
            // 
            // cbxImportToDatabase
            // 
            this.cbxImportToDatabase.AutoSize = true;
            this.cbxImportToDatabase.Dock = System.Windows.Forms.DockStyle.Top;
            this.cbxImportToDatabase.Location = new System.Drawing.Point(3, 18);
            this.cbxImportToDatabase.Name = "cbxImportToDatabase";
            this.cbxImportToDatabase.Padding = new System.Windows.Forms.Padding(0, 0, 0, 5);
            this.cbxImportToDatabase.Size = new System.Drawing.Size(524, 22);
            this.cbxImportToDatabase.TabIndex = 0;
            this.cbxImportToDatabase.Text = "Import To Database";
            this.cbxImportToDatabase.UseVisualStyleBackColor = true;
            this.cbxImportToDatabase.CheckedChanged += new System.EventHandler(this.cbxImportToDatabase_CheckedChanged);
            // 
            // ofdTELDATORClassesScript
            // 
            this.ofdTELDATORClassesScript.FileName = "openFileDialog1";
            this.ofdTELDATORClassesScript.Filter = "VB files|*.vb";
            // 
            // CoreSettingsControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.panel1);
            this.Name = "CoreSettingsControl";
            this.Size = new System.Drawing.Size(530, 157);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.panel2.ResumeLayout(false);
            this.panel2.PerformLayout();
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.TextBox tbxParadigmPlusConnectionString;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.TextBox tbxTELDATORScriptFilePath;
        private System.Windows.Forms.Button btnTELDATORScriptFilePathBrowse;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.CheckBox cbxImportToLocalFile;
        private System.Windows.Forms.CheckBox cbxImportToDatabase;
        private System.Windows.Forms.OpenFileDialog ofdTELDATORClassesScript;
    }
}
