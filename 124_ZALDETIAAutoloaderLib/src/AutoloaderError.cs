/*
 * Shows a fixed-size modal error dialog with the system error icon, a message label, an OK button
 * and a button that opens Autoloader.log. The static Show method builds the form and returns the
 * result of ShowDialog.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using ZALDETIA.AutoloaderLib.Resources;

namespace ZALDETIA.AutoloaderLib
{
	/// <summary>
	/// Summary description for AutoloaderError.
	/// </summary>
	public class AutoloaderError : System.Windows.Forms.Form
	{
		#region Component Designer
		private System.ComponentModel.IContainer components;
		#endregion
		private System.Windows.Forms.PictureBox pctError;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Button btnOK;
		private System.Windows.Forms.Button btnShowLog;

		public AutoloaderError()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			// Runs after InitializeComponent, so this icon replaces any image applied from
			// resources.
			this.pctError.Image = SystemIcons.Error.ToBitmap();
		}

		#region Event Handlers

		private void btnShowLog_Click(object sender, EventArgs e)
		{
			try
			{
				// The relative name is resolved against the process's current directory.
				System.Diagnostics.Process.Start(new System.Diagnostics.ProcessStartInfo ("Autoloader.log"));
			}
			catch
			{
				// Any failure, such as a missing file or no program to open it, ends in this
				// message rather than an exception.
				MessageBox.Show(Strings.TheAutoloaderLogFileCouldNotBeOpened, "Autoloader", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}
		#endregion

		public static DialogResult Show()
		{
			AutoloaderError errorForm = new AutoloaderError();
			// ShowDialog blocks until closed; btnOK's DialogResult of OK closes the dialog and is
			// returned.
			return errorForm.ShowDialog();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			// InitializeComponent never assigns components, so the null check is needed.
			if (disposing && components != null) 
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
			ComponentResourceManager resources = new ComponentResourceManager(typeof(AutoloaderError));
			this.pctError = new System.Windows.Forms.PictureBox();
			this.label1 = new System.Windows.Forms.Label();
			this.btnOK = new System.Windows.Forms.Button();
			this.btnShowLog = new System.Windows.Forms.Button();
			((System.ComponentModel.ISupportInitialize)(this.pctError)).BeginInit();
			this.SuspendLayout();
			// 
			// pctError
			// 
			resources.ApplyResources(this.pctError, "pctError");
			this.pctError.Name = "pctError";
			this.pctError.TabStop = false;
			// 
			// label1
			// 
			resources.ApplyResources(this.label1, "label1");
			this.label1.Name = "label1";
			// 
			// btnOK
			// 
			this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			resources.ApplyResources(this.btnOK, "btnOK");
			this.btnOK.Name = "btnOK";
			this.btnOK.UseVisualStyleBackColor = true;
			// 
			// btnShowLog
			// 
			resources.ApplyResources(this.btnShowLog, "btnShowLog");
			this.btnShowLog.Name = "btnShowLog";
			this.btnShowLog.UseVisualStyleBackColor = true;
			this.btnShowLog.Click += new System.EventHandler(this.btnShowLog_Click);
			// 
			// AutoloaderError
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = AutoScaleMode.Font;
			this.Controls.Add(this.btnShowLog);
			this.Controls.Add(this.btnOK);
			this.Controls.Add(this.label1);
			this.Controls.Add(this.pctError);
			this.FormBorderStyle = FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "AutoloaderError";
			((System.ComponentModel.ISupportInitialize)(this.pctError)).EndInit();
			this.ResumeLayout(false);
		}
		#endregion
	}
}
