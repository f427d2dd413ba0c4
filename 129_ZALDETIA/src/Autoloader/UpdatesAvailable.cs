/*
 * Shows a top-most dialog saying updates are required, with Yes, No and Cancel buttons whose
 * DialogResult values report the choice. When built with a positive countdown, a one-second timer
 * counts down on the Yes button's caption and presses Yes itself when it reaches zero. The timer
 * fires on a worker thread, so the caption change and the click are marshalled back to the
 * button's UI thread.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using ZALDETIA.AutoloaderLib.Resources;
using System.Timers;

namespace ZALDETIA.Autoloader
{
	/// <summary>
	/// Flow:  This form is displayed from Autoloader form when updates are detected.  
	/// </summary>
	public class UpdatesAvailable : System.Windows.Forms.Form
	{
		#region Variables

		private System.Windows.Forms.Button btnYes;
		private System.Windows.Forms.Button btnNo;
		private System.Windows.Forms.Label lblMessage;
		private System.Windows.Forms.PictureBox pictureBoxLogo;
		private System.Windows.Forms.Button btnCancel;
		private System.ComponentModel.Container components = null;

		/// <summary>
		/// Stays null unless a positive countdown was given; the base Yes text is saved so each
		/// tick can rebuild the caption from it.
		/// </summary>
		private System.Timers.Timer m_oTimer = null;
		int m_iCountdownSeconds;
		string m_sCountdownButtonText;

		#endregion

		public UpdatesAvailable()
		{
			InitializeComponent();
		}

		public UpdatesAvailable(int countdownSeconds)
		{
			InitializeComponent();

			if (countdownSeconds > 0)
			{
				m_sCountdownButtonText = btnYes.Text;
				m_iCountdownSeconds = countdownSeconds;
				// With a countdown of 5, the caption becomes the Yes text followed by two spaces
				// and (5).
				btnYes.Text += "  (" + countdownSeconds.ToString() + ")";
				m_oTimer = new System.Timers.Timer(1000);
				m_oTimer.Elapsed += new ElapsedEventHandler(UpdatesAvailableTimerEvent);
				m_oTimer.Enabled = true;
			}
		}

		// Called when our timer goes off
		private void UpdatesAvailableTimerEvent(object source, ElapsedEventArgs e)
		{
			--m_iCountdownSeconds;
			SetYesButtonText(m_sCountdownButtonText + "  (" + m_iCountdownSeconds.ToString() + ")");

			// Five ticks later the count reaches 0; the timer stops before the click so no further
			// tick follows.
			if (m_iCountdownSeconds <= 0)
			{
				m_oTimer.Stop();
				ClickYesButton();
			}
		}

		// Cross thread call inorder to alter the button text from the timer
		private void SetYesButtonText(string text)
		{
			// Invoke runs this same method again on the UI thread, where InvokeRequired is false
			// and the text is set directly.
			if (this.btnYes.InvokeRequired)
				this.btnYes.Invoke(new Action<string>(SetYesButtonText), text);
			else
				this.btnYes.Text = text;
		}

		// Cross thread call inorder to click the yes buttton from the timer
		private void ClickYesButton()
		{
			// PerformClick on the UI thread sets the form's DialogResult to OK through the
			// button's DialogResult.
			if (this.btnYes.InvokeRequired)
				this.btnYes.Invoke(new Action(ClickYesButton));
			else
				this.btnYes.PerformClick();
		}

		protected override void Dispose( bool disposing )
		{
			if( disposing )
				if (components != null)
					components.Dispose();

			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UpdatesAvailable));
			this.btnYes = new System.Windows.Forms.Button();
			this.btnNo = new System.Windows.Forms.Button();
			this.lblMessage = new System.Windows.Forms.Label();
			this.pictureBoxLogo = new System.Windows.Forms.PictureBox();
			this.btnCancel = new System.Windows.Forms.Button();
			((System.ComponentModel.ISupportInitialize)(this.pictureBoxLogo)).BeginInit();
			this.SuspendLayout();
			// 
			// btnYes
			// 
			this.btnYes.DialogResult = System.Windows.Forms.DialogResult.OK;
			resources.ApplyResources(this.btnYes, "btnYes");
			this.btnYes.Name = "btnYes";
			// 
			// btnNo
			// 
			this.btnNo.DialogResult = System.Windows.Forms.DialogResult.No;
			resources.ApplyResources(this.btnNo, "btnNo");
			this.btnNo.Name = "btnNo";
			// 
			// lblMessage
			// 
			resources.ApplyResources(this.lblMessage, "lblMessage");
			this.lblMessage.Name = "lblMessage";
			// 
			// pictureBoxLogo
			// 
			resources.ApplyResources(this.pictureBoxLogo, "pictureBoxLogo");
			this.pictureBoxLogo.Name = "pictureBoxLogo";
			this.pictureBoxLogo.TabStop = false;
			// 
			// btnCancel
			// 
			this.btnCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.ScrollBar;
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			resources.ApplyResources(this.btnCancel, "btnCancel");
			this.btnCancel.Name = "btnCancel";
			// 
			// UpdatesAvailable
			// 
			this.AcceptButton = this.btnYes;
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.btnNo;
			this.ControlBox = false;
			this.Controls.Add(this.btnCancel);
			this.Controls.Add(this.pictureBoxLogo);
			this.Controls.Add(this.lblMessage);
			this.Controls.Add(this.btnNo);
			this.Controls.Add(this.btnYes);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "UpdatesAvailable";
			this.TopMost = true;
			this.Load += new System.EventHandler(this.UpdatesAvailable_Load);
			((System.ComponentModel.ISupportInitialize)(this.pictureBoxLogo)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion

		/// <summary>
		/// Message text and information icon are set at load time, replacing whatever the resources
		/// supplied.
		/// </summary>
		private void UpdatesAvailable_Load(object sender, System.EventArgs e)
		{
			lblMessage.Text = Strings.TheApplicationHasDeterminedThatUpdatesAreRequired;
			pictureBoxLogo.Image = SystemIcons.Information.ToBitmap();
		}
	}
}
