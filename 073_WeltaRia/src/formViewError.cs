using System.ComponentModel;
using System.Windows.Forms;

namespace WeltaRia
{
	public class formViewError : System.Windows.Forms.Form
	{
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";
        private System.Windows.Forms.HelpProvider hpHelpProvider;
		private System.Windows.Forms.TextBox textBox1;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		/// <summary>
		/// Shows sError in the text box. F1 or the caption Help button opens HELP_FILE_TOPIC in
		/// CenterPoint.chm.
		/// </summary>
		public formViewError(string sError)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

            hpHelpProvider = new System.Windows.Forms.HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

			// sError is shown as given; a null leaves the box empty.
			textBox1.Text = sError;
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
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(formViewError));
            this.textBox1 = new System.Windows.Forms.TextBox();
            this.SuspendLayout();
			// 
			// textBox1
			// 
			resources.ApplyResources(this.textBox1, "textBox1");
            this.textBox1.Name = "textBox1";
			// 
			// formViewError
			// 
			resources.ApplyResources(this, "$this");
			this.Controls.Add(this.textBox1);
            this.Name = "formViewError";
            this.ResumeLayout(false);
            this.PerformLayout();

		}
		#endregion
	}
}
