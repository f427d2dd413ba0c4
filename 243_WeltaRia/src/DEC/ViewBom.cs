using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace WeltaRia.DEC
{
	/// <summary>
	/// Summary description for ViewBom.
	/// </summary>
	public class ViewBom : System.Windows.Forms.Form
	{
		private System.Windows.Forms.RichTextBox richTextBox1;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Window_and_Door_Configurator/The_Window_and_Door_Configurator_Form.htm";

		/// <summary>
		/// Shows DisplayData unchanged in the rich text box. A null or empty Title keeps the
		/// caption that the resources set.
		/// </summary>
		public ViewBom(string DisplayData, string Title)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
            // F1 and the help button open this topic from the compiled help file, which is looked
            // up by file name only.
            hpHelpProvider = new HelpProvider();
            HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

			richTextBox1.Text = DisplayData;
			if ((Title != null) && (Title.Length > 0))
				this.Text = Title;
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Only designer components are disposed here. Child controls are released by the base
			// Form.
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ViewBom));
            richTextBox1 = new System.Windows.Forms.RichTextBox();
            SuspendLayout();

            resources.ApplyResources(richTextBox1, "richTextBox1");
            richTextBox1.Name = "richTextBox1";

            resources.ApplyResources(this, "$this");
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            Controls.Add(richTextBox1);
            Name = "ViewBom";
            ResumeLayout(false);
        }
		#endregion
	}
}
