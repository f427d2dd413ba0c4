using System;
using System.Windows.Forms;

namespace WeltaRia
{
	/// <summary>
	/// A custom control to provide a larger edit area for users to edit a lineitem description
	/// </summary>
	public class TextEditPopup : UserControl
	{

		#region Events

		public event EventHandler AcceptButtonClicked;
		public event EventHandler EditCanceled;

		protected void OnAcceptButtonClicked()
		{
			if (AcceptButtonClicked != null)
			{
				AcceptButtonClicked.Invoke(this, new EventArgs());
			}
		}

		protected void OnCanceled()
		{
			if (EditCanceled != null)
			{
				EditCanceled.Invoke(this, new EventArgs());
			}
		}

		#endregion Events

		#region Properties

		/// <summary>
		/// Setting the text moves the caret to the end, so typing continues after the existing
		/// description.
		/// </summary>
		public string Text
		{
			get { return textBox1.Text; }
			set
			{
				textBox1.Text = value;
				textBox1.SelectionStart = textBox1.TextLength;
			}
		}

		#endregion Properties
		/// <summary>
		/// ctor
		/// </summary>
		public TextEditPopup()
		{
			InitializeComponent();
			textBox1.KeyDown += new KeyEventHandler(textBox1_KeyDown);
			textBox1.Enter += new System.EventHandler(textBox1_Enter);
		}

		private void textBox1_Enter(object sender, EventArgs e)
		{
			//Select the current cursor position to set it to the end of the text.
			textBox1.Select(textBox1.TextLength, 0);
		}

		private void textBox1_KeyDown(object sender, KeyEventArgs e)
		{
			// Plain Enter inserts a new line because the box accepts Return. Accepting therefore
			// needs Shift, Alt or Ctrl with Enter, and SuppressKeyPress keeps that new line out of
			// the text.
			if (e.Shift || e.Alt || e.Control)
			{
				if (e.KeyCode == Keys.Return)
				{
					e.SuppressKeyPress = true;
					btnAccept.PerformClick();
				}
			}

			// Escape raises EditCanceled whatever modifiers are held. The text is left as it is,
			// and the subscriber decides what to do with it.
			if (e.KeyCode == Keys.Escape)
			{
				OnCanceled();
			}
		}

		private void btnAccept_Click(object sender, EventArgs e)
		{
			OnAcceptButtonClicked();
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
		private System.ComponentModel.IContainer components = null;

		private TextBox textBox1;
		private Button btnAccept;
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TextEditPopup));
			textBox1 = new TextBox();
			btnAccept = new Button();
			SuspendLayout();
			// 
			// textBox1
			// 
			textBox1.AcceptsReturn = true;
			textBox1.AcceptsTab = true;
			resources.ApplyResources(textBox1, "textBox1");
			textBox1.Name = "textBox1";
			// 
			// btnAccept
			// 
			resources.ApplyResources(btnAccept, "btnAccept");
			btnAccept.Name = "btnAccept";
			btnAccept.UseVisualStyleBackColor = true;
			btnAccept.Click += new EventHandler(btnAccept_Click);
			// 
			// TextEditPopup
			// 
			resources.ApplyResources(this, "$this");
			AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			Controls.Add(btnAccept);
			Controls.Add(textBox1);
			DoubleBuffered = true;
			Name = "TextEditPopup";
			ResumeLayout(false);
			PerformLayout();
		}
		#endregion Generated Code
	}
}
