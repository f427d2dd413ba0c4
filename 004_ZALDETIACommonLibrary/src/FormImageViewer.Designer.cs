namespace ZALDETIA.CommonLibrary
{
	using System.ComponentModel;
	using System.Windows.Forms;

	/// <summary> 		  
	/// Summary description for FormImageViewer. 		  
	/// </summary> 		  
	public partial class FormImageViewer : Form
	{
		/// <summary> 		 
		/// Required designer variable. 		 
		/// </summary> 		 
		private IContainer components;

		/// <summary> 		 
		/// Clean up any resources being used. 		 
		/// </summary> 		 
		/// <param name="disposing"> 		 
		/// A boolean indicating whether the 		 
		/// managed resources should be disposed. When the  		 
		/// disposing paramter is false, only the  		 
		/// unmanaged resources held will be disposed 		 
		/// of.        
		/// </param> 		 
		protected override void Dispose( bool disposing )
		{
			if( disposing && (components != null) )
			{
				components.Dispose();
			}

			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary> 		 
		/// Required method for Designer support - do not modify 		 
		/// the contents of this method with the code editor. 		 
		/// </summary> 		 
		private void InitializeComponent( )
		{
			ComponentResourceManager resources = new ComponentResourceManager( typeof( FormImageViewer ) );
			this.ehImageViewer = new System.Windows.Forms.Integration.ElementHost();
			this.imageViewer = new ZALDETIA.CommonLibrary.ImageViewer();
			this.SuspendLayout();
			// 			 
			// ehImageViewer 			 
			// 			 
			resources.ApplyResources(this.ehImageViewer, "ehImageViewer");
			this.ehImageViewer.Name = "ehImageViewer";
			this.ehImageViewer.Child = this.imageViewer;
			// 			 
			// FormImageViewer 			 
			// 			 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.
				Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.ehImageViewer);
			this.Name = "FormImageViewer";
			this.ResumeLayout(false);
		}
		#endregion
		private System.Windows.Forms.Integration.ElementHost
			ehImageViewer;
		private System.Windows.Forms.HelpProvider hpHelpProvider;
		private const string HELP_FILE_NAME = "Product Knowledge.chm";
		private const string HELP_FILE_TOPIC =
			"Product_Knowledge/The_Tools_Menu/The_Tools_Menu.htm";
		private ImageViewer imageViewer;
	}
}
