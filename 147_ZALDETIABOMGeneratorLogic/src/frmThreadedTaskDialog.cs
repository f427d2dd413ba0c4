/*
 * Shows a status window with one to four stacked message-and-progress-bar rows that other threads
 * can update. Setting DetailLevel builds the rows and sizes the window. UpdateStatus then finds a
 * row by its control names and writes to it, marshalling onto the form's thread through Invoke
 * when called from elsewhere. ShowTaskDialog and CloseTaskDialog marshal the same way. DetailLevel
 * has to be set before updates, or UpdateStatus finds no row to change.
 */
using System;
using System.Windows.Forms;

namespace ZALDETIA.BOMGenerator.Logic
{
	public class frmThreadedTaskDialog : Form
	{
		delegate void UpdateProgressDelegate(Int32 MinValue, Int32 MaxValue, Int32 CurrentValue, String Message, StatusLevel TargetStatusLevel);
		public delegate void UpdateStatusDelegate(Int32 MinValue, Int32 MaxValue, Int32 CurrentValue, String Message, StatusLevel TargetStatusLevel);
		delegate void ShowDialogDelegate();
		delegate void CloseDialogDelegate();

		public frmThreadedTaskDialog()
		{
			InitializeComponent();
		}

		/// <summary>
		/// Adds one label and one progress bar per row, each row 60 pixels tall: the label is 30
		/// high at Y and its bar sits at Y+30. The conditions cascade, so each higher level also
		/// builds every lower row; for example ThreeStatusDetails builds the first, second and
		/// third pairs.
		/// </summary>
		private void UpdateStatusControls()
		{
			Label lblNewLabel = null;
			ProgressBar pbNewStatusBar = null;
			int iStartLocX = 0;
			int iStartLocY = 0;

			//Decide what statusbars to build based on the DetailLevel property
			if (oDetailLevel == TaskDialogDetail.OneStatusDetail
				|| oDetailLevel == TaskDialogDetail.TwoStatusDetails
				|| oDetailLevel == TaskDialogDetail.ThreeStatusDetails
				|| oDetailLevel == TaskDialogDetail.FourStatusDetails)
			{
				lblNewLabel = new Label();
				lblNewLabel.Name = "FirstStatusMessage";
				lblNewLabel.Location = new System.Drawing.Point(iStartLocX, iStartLocY);
				lblNewLabel.Size = new System.Drawing.Size(300, 30);
				this.Controls.Add(lblNewLabel);

				pbNewStatusBar = new ProgressBar();
				pbNewStatusBar.Name = "FirstStatusBar";
				// The bar goes directly under its label; a label at Y=0 with height 30 puts the
				// bar at Y=30.
				pbNewStatusBar.Location = new System.Drawing.Point(lblNewLabel.Location.X, lblNewLabel.Location.Y + lblNewLabel.Height);
				pbNewStatusBar.Size = new System.Drawing.Size(300, 30);
				this.Controls.Add(pbNewStatusBar);
			}

			if (oDetailLevel == TaskDialogDetail.TwoStatusDetails
				|| oDetailLevel == TaskDialogDetail.ThreeStatusDetails
				|| oDetailLevel == TaskDialogDetail.FourStatusDetails)
			{
				lblNewLabel = new Label();
				lblNewLabel.Name = "SecondStatusMessage";
				lblNewLabel.Location = new System.Drawing.Point(iStartLocX, iStartLocY+60);
				lblNewLabel.Size = new System.Drawing.Size(300, 30);
				this.Controls.Add(lblNewLabel);

				pbNewStatusBar = new ProgressBar();
				pbNewStatusBar.Name = "SecondStatusBar";
				pbNewStatusBar.Location = new System.Drawing.Point(lblNewLabel.Location.X, lblNewLabel.Location.Y + lblNewLabel.Height);
				pbNewStatusBar.Size = new System.Drawing.Size(300, 30);
				this.Controls.Add(pbNewStatusBar);
			}

			if (oDetailLevel == TaskDialogDetail.ThreeStatusDetails
				|| oDetailLevel == TaskDialogDetail.FourStatusDetails)
			{
				lblNewLabel = new Label();
				lblNewLabel.Name = "ThirdStatusMessage";
				lblNewLabel.Location = new System.Drawing.Point(iStartLocX, iStartLocY+120);
				lblNewLabel.Size = new System.Drawing.Size(300, 30);
				this.Controls.Add(lblNewLabel);

				pbNewStatusBar = new ProgressBar();
				pbNewStatusBar.Name = "ThirdStatusBar";
				pbNewStatusBar.Location = new System.Drawing.Point(lblNewLabel.Location.X, lblNewLabel.Location.Y + lblNewLabel.Height);
				pbNewStatusBar.Size = new System.Drawing.Size(300, 30);
				this.Controls.Add(pbNewStatusBar);
			}

			if (oDetailLevel == TaskDialogDetail.FourStatusDetails)
			{
				lblNewLabel = new Label();
				lblNewLabel.Name = "FourthStatusMessage";
				lblNewLabel.Location = new System.Drawing.Point(iStartLocX, iStartLocY+180);
				lblNewLabel.Size = new System.Drawing.Size(300, 30);
				this.Controls.Add(lblNewLabel);

				pbNewStatusBar = new ProgressBar();
				pbNewStatusBar.Name = "FourthStatusBar";
				pbNewStatusBar.Location = new System.Drawing.Point(lblNewLabel.Location.X, lblNewLabel.Location.Y + lblNewLabel.Height);
				pbNewStatusBar.Size = new System.Drawing.Size(300, 30);
				this.Controls.Add(pbNewStatusBar);
			}

			//Resize the window based on the number of controls we added previously
			if (HelperRoutines.ObjectExists(lblNewLabel) && HelperRoutines.ObjectExists(pbNewStatusBar))
			{
				// After the blocks, lblNewLabel and pbNewStatusBar refer to the last row built, so
				// the size follows the lowest bar. Width is 300+20=320. For TwoStatusDetails the
				// second bar is at Y=90, giving height 90+30+40=160. If no level matched, both
				// stay null and the size is left alone.
				this.Width = pbNewStatusBar.Width + 20;
				this.Height = pbNewStatusBar.Location.Y + pbNewStatusBar.Height + 40;
			}
		}

		/// <summary>
		/// Updates the row for TargetStatusLevel. The checks below return with no change when that
		/// row was not built for the current DetailLevel, for example StatusLevel.Third under
		/// TwoStatusDetails.
		/// </summary>
		public void UpdateStatus(Int32 MinValue, Int32 MaxValue, Int32 CurrentValue, String Message, StatusLevel TargetStatusLevel)
		{
			Label lblTextBox = new Label();
			ProgressBar pbStatusBar = new ProgressBar();

			//Don't do anything if the target control does not exist.
			if (TargetStatusLevel == StatusLevel.First)
			{
				if (oDetailLevel != TaskDialogDetail.OneStatusDetail && oDetailLevel != TaskDialogDetail.TwoStatusDetails
					&& oDetailLevel != TaskDialogDetail.ThreeStatusDetails && oDetailLevel != TaskDialogDetail.FourStatusDetails)
				{
					return;
				}
			}
			else if (TargetStatusLevel == StatusLevel.Second)
			{
				if (oDetailLevel != TaskDialogDetail.TwoStatusDetails
					&& oDetailLevel != TaskDialogDetail.ThreeStatusDetails && oDetailLevel != TaskDialogDetail.FourStatusDetails)
				{
					return;
				}
			}
			else if (TargetStatusLevel == StatusLevel.Third)
			{
				if (oDetailLevel != TaskDialogDetail.ThreeStatusDetails && oDetailLevel != TaskDialogDetail.FourStatusDetails)
				{
					return;
				}
			}
			else if (TargetStatusLevel == StatusLevel.Fourth)
			{
				if (oDetailLevel != TaskDialogDetail.FourStatusDetails)
				{
					return;
				}
			}

			// Rows are found by the names UpdateStatusControls gave them. ControlCollection's
			// string indexer returns null when no control has that name, and the null check below
			// catches that.
			switch (TargetStatusLevel)
			{
				case StatusLevel.First:
					lblTextBox = (Label)this.Controls["FirstStatusMessage"];
					pbStatusBar = (ProgressBar)this.Controls["FirstStatusBar"];
					break;
				case StatusLevel.Second:
					lblTextBox = (Label)this.Controls["SecondStatusMessage"];
					pbStatusBar = (ProgressBar)this.Controls["SecondStatusBar"];
					break;
				case StatusLevel.Third:
					lblTextBox = (Label)this.Controls["ThirdStatusMessage"];
					pbStatusBar = (ProgressBar)this.Controls["ThirdStatusBar"];
					break;
				case StatusLevel.Fourth:
					lblTextBox = (Label)this.Controls["FourthStatusMessage"];
					pbStatusBar = (ProgressBar)this.Controls["FourthStatusBar"];
					break;
			}

			if (lblTextBox == null || pbStatusBar == null)
			{
				return;
			}

			//Check to see if the method must be marshaled.
			if (pbStatusBar.InvokeRequired || lblTextBox.InvokeRequired)
			{
				// From another thread, the call is re-entered through Invoke with the same
				// arguments and blocks until the form's thread has run it. On that thread
				// InvokeRequired is false, so the else branch does the update.
				UpdateProgressDelegate UpdateProgress = new UpdateProgressDelegate(this.UpdateStatus);
				object[] args = { MinValue, MaxValue, CurrentValue, Message, TargetStatusLevel };
				this.Invoke(UpdateProgress, args);
			}
			else
			{
				lblTextBox.Text = Message;
				// CurrentValue must lie between MinValue and MaxValue, because ProgressBar.Value
				// throws ArgumentOutOfRangeException otherwise. Minimum and Maximum are set first
				// so Value is checked against the new range.
				pbStatusBar.Minimum = MinValue;
				pbStatusBar.Maximum = MaxValue;
				pbStatusBar.Value = CurrentValue;
				// Refresh repaints the form right away instead of waiting for a queued paint
				// message.
				this.Refresh();
			}
		}

		/// <summary>
		/// Closes the form from any thread by running Close on the form's thread when needed.
		/// </summary>
		public  void CloseTaskDialog()
		{
			if (this.InvokeRequired)
			{
				CloseDialogDelegate oCloseDialog = new CloseDialogDelegate(this.Close);
				this.Invoke(oCloseDialog);
			}
			else
			{
				this.Close();
			}
		}

		/// <summary>
		/// Shows the form without blocking the caller, using Show rather than ShowDialog, and
		/// marshals the same way as closing.
		/// </summary>
		public void ShowTaskDialog()
		{
			if (this.InvokeRequired)
			{
				ShowDialogDelegate oShowDialog = new ShowDialogDelegate(this.Show);
				this.Invoke(oShowDialog);
			}
			else
			{
				this.Show();
			}
		}

		/// <summary>
		/// Unlike UpdateStatus, this always goes through Invoke, even on the form's thread, where
		/// Invoke runs the delegate directly.
		/// </summary>
		public void DoUpdateStatus(Int32 MinValue, Int32 MaxValue, Int32 CurrentValue, String Message,
			StatusLevel TargetStatusLevel)
		{
			UpdateStatusDelegate DoUpdateStatus
			= new UpdateStatusDelegate(this.UpdateStatus);
			this.Invoke(DoUpdateStatus,
				new object[] { MinValue, MaxValue, CurrentValue, Message, TargetStatusLevel });
		}

		/// <summary>
		/// Setting this builds the status rows through UpdateStatusControls, so UpdateStatus can
		/// only reach rows that exist after it is set.
		/// </summary>
		public TaskDialogDetail DetailLevel
		{
			get
			{
				return oDetailLevel;
			}
			set
			{
				oDetailLevel = value;

				//Update the controls shown on this dialog based on the new DetailLevel
				UpdateStatusControls();
			}
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// The client height starts at 0 and ControlBox is off. The window therefore has no close
		/// button and gets its real height only from UpdateStatusControls.
		/// </summary>
		private void InitializeComponent()
		{
			this.SuspendLayout();
			// 
			// frmThreadedTaskDialog
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(359, 0);
			this.ControlBox = false;
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "frmThreadedTaskDialog";
			this.ShowIcon = false;
			this.ShowInTaskbar = false;
			this.Text = "Status";
			this.ResumeLayout(false);
		}

		/// <summary>
		/// The chosen level, read both when building rows and when deciding whether an update
		/// target exists.
		/// </summary>
		private TaskDialogDetail oDetailLevel;

		private System.ComponentModel.IContainer components = null;
	}
}
