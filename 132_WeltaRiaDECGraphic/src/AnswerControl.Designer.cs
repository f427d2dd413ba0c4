namespace WeltaRia.DECGraphic
{
    partial class AnswerControl
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Panel panelTop;
        private System.Windows.Forms.TextBox textBoxAnswer;
        private System.Windows.Forms.ComboBox comboBoxAnswer;
        private System.Windows.Forms.ImageList imageListPictures;
        private AnswerImageControl answerImageControl1;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                textBoxAnswer.Leave -= new System.EventHandler(textBoxAnswer_Leave);
                answerImageControl1.AnswerChanged -= answerImageControl1_AnswerChanged;
                answerImageControl1.GrilleAppChanged -= answerImageControl1_GrilleAppChanged;
                answerImageControl1.GrillePatternChanged -= answerImageControl1_GrillePatternChanged;
                answerImageControl1.StartXOverRideChanged -= answerImageControl1_StartXOverRideChanged;
                answerImageControl1.StartYOverRideChanged -= answerImageControl1_StartYOverRideChanged;
                answerImageControl1.FacingChanged -= answerImageControl1_FacingChanged;
                answerImageControl1.GrowSizeChanged -= answerImageControl1_GrowSizeChanged;
                answerImageControl1.UserKeyDown -= answerImageControl1_UserKeyDown;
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
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AnswerControl));
            this.panelTop = new System.Windows.Forms.Panel();
            this.textBoxAnswer = new System.Windows.Forms.TextBox();
            this.comboBoxAnswer = new System.Windows.Forms.ComboBox();
            this.imageListPictures = new System.Windows.Forms.ImageList(this.components);
            this.answerImageControl1 = new AnswerImageControl();
            this.panelTop.SuspendLayout();
            this.SuspendLayout();
            // 
            // panelTop
            // 
            this.panelTop.Controls.Add(this.textBoxAnswer);
            this.panelTop.Controls.Add(this.comboBoxAnswer);
            resources.ApplyResources(this.panelTop, "panelTop");
            this.panelTop.Name = "panelTop";
            // 
            // textBoxAnswer
            // 
            resources.ApplyResources(this.textBoxAnswer, "textBoxAnswer");
            this.textBoxAnswer.Name = "textBoxAnswer";
            // 
            // comboBoxAnswer
            // 
            resources.ApplyResources(this.comboBoxAnswer, "comboBoxAnswer");
            this.comboBoxAnswer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxAnswer.FormattingEnabled = true;
            this.comboBoxAnswer.Name = "comboBoxAnswer";
            this.comboBoxAnswer.SelectedIndexChanged += new System.EventHandler(this.comboBoxAnswer_SelectedIndexChanged);
            // 
            // imageListPictures
            // 
            this.imageListPictures.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageListPictures.ImageStream")));
            this.imageListPictures.TransparentColor = System.Drawing.Color.Transparent;
            this.imageListPictures.Images.SetKeyName(0, "Empty.JPG");
            this.imageListPictures.Images.SetKeyName(1, "Brown.jpg");
            // 
            // answerImageControl1
            // 
            this.answerImageControl1.BackColor = System.Drawing.SystemColors.Window;
            this.answerImageControl1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            resources.ApplyResources(this.answerImageControl1, "answerImageControl1");
            this.answerImageControl1.Name = "answerImageControl1";
            // 
            // AnswerControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.answerImageControl1);
            this.Controls.Add(this.panelTop);
            this.Name = "AnswerControl";
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.AnswerControl_KeyDown);
            this.panelTop.ResumeLayout(false);
            this.panelTop.PerformLayout();
            this.ResumeLayout(false);
        }

        #endregion
    }
}
