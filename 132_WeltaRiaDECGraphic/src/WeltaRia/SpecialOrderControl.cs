/*
 * Wraps one rich text box and exposes its text as Document. FormSpecialOrder places one of these
 * on each tab to show and collect a line item's special order text.
 */
namespace WeltaRia
{
	using System.Drawing;
	using System.Windows.Forms;

	public class SpecialOrderControl : System.Windows.Forms.UserControl
	{
		#region Member Variables

		private System.Windows.Forms.RichTextBox textDocument;
		private System.ComponentModel.Container components;

		#endregion

		#region Class Constructor/Descructor

		public SpecialOrderControl()
		{
			InitializeComponent();
		}

		#region Dispose

		protected override void Dispose(bool disposing)
		{
			if(disposing)
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			
			base.Dispose(disposing);
		}

		#endregion

		#endregion

		#region Public Properties

		/// <summary>
		/// Reads and writes the box's Text, so only plain text passes through; RTF formatting is
		/// not kept.
		/// </summary>
		public string Document
		{
			get
			{
				return this.textDocument.Text;
			}
			set
			{
				this.textDocument.Text = value;
			}
		}

		#endregion

		#region Component Designer generated code

		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SpecialOrderControl));
            this.textDocument = new System.Windows.Forms.RichTextBox();
            this.SuspendLayout();
            // 
            // textDocument
            // 
            resources.ApplyResources(this.textDocument, "textDocument");
            this.textDocument.Name = "textDocument";
            // 
            // SpecialOrderControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.textDocument);
            this.Name = "SpecialOrderControl";
            this.ResumeLayout(false);

		}
		#endregion
	}
}
