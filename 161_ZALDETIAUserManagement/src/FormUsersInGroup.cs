using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace ZALDETIA.UserManagement
{
    /// <summary>
    /// This dialog shows a read-only list of user names, with a caption help button that opens the
    /// help file's introduction topic.
    /// </summary>
    public class FormUsersInGroup : System.Windows.Forms.Form
    {
        // ---------------------------------------------- Fields --------------------------------------------------
        private System.Windows.Forms.HelpProvider hpHelpProvider;
        
        // ---------------------------------------------- Controls --------------------------------------------------
        private System.Windows.Forms.RichTextBox richTextBox1;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.ListBox lstUsers;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";
        private System.ComponentModel.IContainer components;

        // ---------------------------------------------- Methods --------------------------------------------------
        public FormUsersInGroup(System.Collections.Generic.List<string> users)
        {
            InitializeComponent();

            // The help provider is created in code, not by the designer, so it is not added to
            // components.
            hpHelpProvider = new System.Windows.Forms.HelpProvider();
            // The caption help button is shown only while the form's minimize and maximize boxes
            // are turned off.
            this.HelpButton = true;

            //Get the help file basic information first.
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;

            //Assigning a help file(s) to your form controls by the Topic ID or comma-separated Locator keywords .
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);

            //Specify the help navigator you want to show the help file in. The default option is help navigator topic.
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);

            //Control the display of a form controls help information. 
            //The SetShowHelp method indicates whether the associated Help file should be displayed by the help provider.
            hpHelpProvider.SetShowHelp(this, true);

            // The users list must not be null. Names are shown in the order given, and an empty
            // list gives an empty box.
            for (int i = 0; i < users.Count; i++)
            {
                this.lstUsers.Items.Add(users[i]);
            }
        }

        //Description         : Method used when the OK button is clicked.  It closes the users window and
        //                       returns the focus to the main window.
        //Arguments           : sender - contains reference to button in the form.
        //                      e - event arguments.
        //Return Type         : N/A
        private void btnOK_Click(object sender, System.EventArgs e)
        {
            this.Close();
        }

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ZALDETIA.UserManagement.FormUsersInGroup));
            this.richTextBox1 = new System.Windows.Forms.RichTextBox();
            this.panel1 = new System.Windows.Forms.Panel();
            this.btnOK = new System.Windows.Forms.Button();
            this.lstUsers = new System.Windows.Forms.ListBox();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // richTextBox1
            // 
            this.richTextBox1.BackColor = System.Drawing.SystemColors.Control;
            this.richTextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None;
            resources.ApplyResources(this.richTextBox1, "richTextBox1");
            this.richTextBox1.Name = "richTextBox1";
            this.richTextBox1.TabStop = false;
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.btnOK);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // btnOK
            // 
            resources.ApplyResources(this.btnOK, "btnOK");
            this.btnOK.Name = "btnOK";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // lstUsers
            // 
            resources.ApplyResources(this.lstUsers, "lstUsers");
            this.lstUsers.FormattingEnabled = true;
            this.lstUsers.Name = "lstUsers";
            this.lstUsers.TabStop = false;
            // 
            // FormUsersInGroup
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.lstUsers);
            this.Controls.Add(this.panel1);
            this.Controls.Add(this.richTextBox1);
            this.Name = "FormUsersInGroup";
            this.ShowIcon = false;
            this.panel1.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion
    }
}
