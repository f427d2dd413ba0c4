/*
 * Dialog for marking calendar days as unavailable for one license's workflow. Initialize loads the
 * stored dates into m_alDates, the list that every handler reads and edits, and SetDateStyles
 * highlights each listed day on the calendar. A selection change runs SetAvailableButton, which
 * labels and enables the toggle button. btnAvailability_Click and btnSetMultiple_Click add or
 * remove dates and then repaint. Changes are written only by btnAccept_Click, and Initialize must
 * run before the form is used because the handlers depend on m_oAppObject.
 */
namespace ZALDETIA.WorkflowProject
{
	using System;
	using System.Drawing;
	using System.Collections.Generic;
	using System.ComponentModel;
	using System.Windows.Forms;
	using MindFusion.Drawing;
	using MindFusion.Scheduling.WinForms;

	public class FormSetupUnavailableDates : System.Windows.Forms.Form
	{
		private HelpProvider	hpHelpProvider;
		private const string	HELP_FILE_NAME = "CenterPoint.chm";
		private const string	HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";	
		private ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject = null;
		private int m_iLicenseID;
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.Panel pnlButtons;
		private System.Windows.Forms.Button btnAccept;
		private System.Windows.Forms.Button btnCancel;
		private System.Windows.Forms.SplitContainer splitPnlMain;
		private System.Windows.Forms.GroupBox gbxCalendar;
		private System.Windows.Forms.Button btnAvailability;
		private System.Windows.Forms.Button btnSetMultiple;
		private MindFusion.Scheduling.WinForms.Calendar mfAvailability;
		/// <summary>
		/// Working set of unavailable days, replaced wholesale in Initialize. Lookups use DateTime
		/// equality, which compares ticks, so the time part of a date matters.
		/// </summary>
		private List<DateTime> m_alDates = new List<DateTime>();

		public FormSetupUnavailableDates()
		{
			InitializeComponent();

			hpHelpProvider = new HelpProvider();

			// WinForms shows the caption help button only when MaximizeBox and MinimizeBox are
			// false, which InitializeComponent sets.
			HelpButton = true;
			hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
			hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
			hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
			hpHelpProvider.SetShowHelp(this, true);
		}

		/// <summary>
		/// Clean-up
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
		

		//--------------------------------------------------------------------------------
		public void Initialize(ZALDETIA.ApplicationObject.clsApplicationObject appObject, int licenseID)
		{
			m_oAppObject = appObject;
			m_iLicenseID = licenseID;

			// The loaded list becomes the working list; the edits below change it until Accept
			// saves it.
			m_alDates = m_oAppObject.DataAccess.GetWorkflowUnavailableDates(m_iLicenseID);

			mfAvailability.ApplyTheme(new ResourceSchedulingThemes.BlueTheme());

			mfAvailability.Date = DateTime.Today;
			mfAvailability.Selection.Changed += new EventHandler(mfAvailabilitySelection_Changed);

			SetDateStyles();

			mfAvailability.Culture = System.Threading.Thread.CurrentThread.CurrentUICulture;

		}


		//--------------------------------------------------------------------------------
		private void btnAccept_Click(object sender, System.EventArgs e)
		{
            // The local store is written first. The remote copy is written too unless the user is
            // a manufacturer. Setting DialogResult then closes the modal dialog.
            m_oAppObject.DataAccess.SaveWorkflowUnavailableDates(m_alDates, m_iLicenseID);

            if (!m_oAppObject.User.Manufacturer)
            {
                m_oAppObject.RemoteDataAccess.SaveWorkflowUnavailableDates(m_alDates, m_iLicenseID);
            }

            this.DialogResult = DialogResult.OK;
		}


		//--------------------------------------------------------------------------------
		private void SetDateStyles()
		{
			DateStyle ds = null;

			// The styles are cleared before rebuilding so that days removed from the list lose
			// their highlight; one single-day style is added per listed date.
			mfAvailability.DayStyles.Clear();
			foreach(DateTime dtDate in m_alDates)
			{
				ds = new MindFusion.Scheduling.WinForms.DateStyle();
				ds.Style.Brush = (MindFusion.Drawing.Brush)MindFusion.Drawing.GraphicObject.Deserialize("l:270;#FFF08080;#FFFFFFFF;0;0;0;0;");
				ds.From = dtDate;
				ds.To = dtDate;
				mfAvailability.DayStyles.Add(ds);
			}

			// Forces a repaint so the new styles show at once.
			mfAvailability.Invalidate();
		}


		//--------------------------------------------------------------------------------
		private bool DatesInPast()
		{
			if(mfAvailability.Selection.IsEmpty == false && mfAvailability.Selection.Ranges.Count >= 2)
			{
				// Ranges[0] is the inclusive start and Ranges[1] the exclusive end. For example, a
				// start of the 3rd and an end of the 5th checks the 3rd and 4th. The method
				// returns true with a message at the first day before today.
				for(DateTime dtDate = mfAvailability.Selection.Ranges[0]; dtDate.CompareTo(mfAvailability.Selection.Ranges[1]) < 0; dtDate = dtDate.AddDays(1))
				{
					if(dtDate.Date < DateTime.Today.Date)
					{
						MessageBox.Show(ZALDETIA.WorkflowProject.WorkflowProjectResource.Strings.AtLeastOneOfTheSelectedDaysIsInThePast, ZALDETIA.WorkflowProject.WorkflowProjectResource.Strings.CannotSetAvailability, MessageBoxButtons.OK, MessageBoxIcon.Error);
						return(true);
					}
				}
			}

			return(false);
		}
		//--------------------------------------------------------------------------------
		private void SetAvailableButton()
		{
			if(mfAvailability.Selection.IsEmpty || mfAvailability.Selection.Ranges.Count < 2)
			{
				btnAvailability.Enabled = false;
				return;
			}

			// bAdd means some selected day is not yet listed, and bRemove means some already is.
			// If all days are unlisted, the label is MarkAsUnavailable; if all are listed, it is
			// MarkAsAvailable. A mix disables the button because no single action fits.
			bool bAdd = false;
			bool bRemove = false;
			for(DateTime dtDate = mfAvailability.Selection.Ranges[0]; dtDate.CompareTo(mfAvailability.Selection.Ranges[1]) < 0; dtDate = dtDate.AddDays(1))
			{
				if(m_alDates.Contains(dtDate) == false)
				{
					bAdd = true;
				}
				else
				{
					bRemove = true;
				}
			}

			if(bAdd == true)
			{
				btnAvailability.Text = ZALDETIA.WorkflowProject.WorkflowProjectResource.Strings.MarkAsUnavailable;
			}
			else if(bRemove == true)
			{
				btnAvailability.Text = ZALDETIA.WorkflowProject.WorkflowProjectResource.Strings.MarkAsAvailable;
			}

			if((bRemove == true) && (bAdd == true))
			{
				btnAvailability.Enabled = false;
			}
			else
			{
				btnAvailability.Enabled = true;
			}
		}


		//--------------------------------------------------------------------------------
		private void btnAvailability_Click(object sender, EventArgs e)
		{
			if(DatesInPast() == true)
				return;

			if(mfAvailability.Selection.Ranges.Count < 2)
				return;

			for(DateTime dtDate = mfAvailability.Selection.Ranges[0]; dtDate.CompareTo(mfAvailability.Selection.Ranges[1]) < 0; dtDate = dtDate.AddDays(1))
			{
				// The button label decides whether days are added or removed, so this depends on
				// SetAvailableButton having labelled it for the current selection. Adding cannot
				// duplicate a day, because that label only appears when no selected day is listed.
				if(btnAvailability.Text == ZALDETIA.WorkflowProject.WorkflowProjectResource.Strings.MarkAsUnavailable)
				{
					m_alDates.Add(dtDate);
				}
				else
				{
					m_alDates.Remove(dtDate);
				}
			}

			// This recomputes the label while the range is still selected, so it now offers the
			// opposite action, before the selection is cleared.
			SetAvailableButton();
			SetDateStyles();

			mfAvailability.Selection.Reset();
		}


		//--------------------------------------------------------------------------------
		private void btnSetMultiple_Click(object sender, System.EventArgs e)
		{
			DateTime dtMonth = DateTime.Today;

			if(this.mfAvailability.Selection.Ranges.Count > 0)
			{
				dtMonth = this.mfAvailability.Selection.Ranges[this.mfAvailability.Selection.Ranges.Count - 1].AddDays(-1); // avoid advancing to next month in case the last day is the first day of the month
			}
			else
			{
				// With no selection, the month shown first on the calendar seeds the advanced
				// form.
				dtMonth = mfAvailability.GetFirstDate();
			}

			ResourceScheduling.AdvancedAvailabilityForm frmAA = new ResourceScheduling.AdvancedAvailabilityForm(dtMonth);
			frmAA.Icon = this.Icon;
			frmAA.ShowDialog();
			// On OK, only dates not already listed are added, so the list stays free of
			// duplicates; otherwise the returned dates are removed.
			if(frmAA.DialogResult == DialogResult.OK)
			{
				if(frmAA.SetAsUnavailable == true)
				{
					foreach(DateTime dtDate in frmAA.Dates)
					{
						if(m_alDates.Contains(dtDate) == false)
						{
							m_alDates.Add(dtDate);
						}
					}
				}
				else
				{
					foreach(DateTime dtDate in frmAA.Dates)
					{
						m_alDates.Remove(dtDate);
					}
				}
			}

			// This runs even when the advanced form is cancelled; the list is then unchanged, so
			// it only redraws.
			SetDateStyles();
		}

		//--------------------------------------------------------------------------------
		private void mfAvailabilitySelection_Changed(object sender, EventArgs e)
		{
			SetAvailableButton();
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// The calendar dates set here are replaced by Initialize with today. Cancel closes through
		/// DialogResult.Cancel without saving anything.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormSetupUnavailableDates));
			this.pnlButtons = new System.Windows.Forms.Panel();
			this.btnAccept = new System.Windows.Forms.Button();
			this.btnCancel = new System.Windows.Forms.Button();
			this.splitPnlMain = new System.Windows.Forms.SplitContainer();
			this.gbxCalendar = new System.Windows.Forms.GroupBox();
			this.mfAvailability = new MindFusion.Scheduling.WinForms.Calendar();
			this.btnAvailability = new System.Windows.Forms.Button();
			this.btnSetMultiple = new System.Windows.Forms.Button();
			this.pnlButtons.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.splitPnlMain)).BeginInit();
			this.splitPnlMain.Panel1.SuspendLayout();
			this.splitPnlMain.Panel2.SuspendLayout();
			this.splitPnlMain.SuspendLayout();
			this.gbxCalendar.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.mfAvailability)).BeginInit();
			this.SuspendLayout();
			// 
			// pnlButtons
			// 
			this.pnlButtons.Controls.Add(this.btnAccept);
			this.pnlButtons.Controls.Add(this.btnCancel);
			resources.ApplyResources(this.pnlButtons, "pnlButtons");
			this.pnlButtons.Name = "pnlButtons";
			// 
			// btnAccept
			// 
			resources.ApplyResources(this.btnAccept, "btnAccept");
			this.btnAccept.Name = "btnAccept";
			this.btnAccept.UseVisualStyleBackColor = true;
			this.btnAccept.Click += new System.EventHandler(this.btnAccept_Click);
			// 
			// btnCancel
			// 
			resources.ApplyResources(this.btnCancel, "btnCancel");
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.UseVisualStyleBackColor = true;
			// 
			// splitPnlMain
			// 
			resources.ApplyResources(this.splitPnlMain, "splitPnlMain");
			this.splitPnlMain.Name = "splitPnlMain";
			// 
			// splitPnlMain.Panel1
			// 
			this.splitPnlMain.Panel1.Controls.Add(this.gbxCalendar);
			// 
			// splitPnlMain.Panel2
			// 
			this.splitPnlMain.Panel2.Controls.Add(this.btnAvailability);
			this.splitPnlMain.Panel2.Controls.Add(this.btnSetMultiple);
			// 
			// gbxCalendar
			// 
			resources.ApplyResources(this.gbxCalendar, "gbxCalendar");
			this.gbxCalendar.Controls.Add(this.mfAvailability);
			this.gbxCalendar.Name = "gbxCalendar";
			this.gbxCalendar.TabStop = false;
			// 
			// mfAvailability
			// 
			this.mfAvailability.CurrentTime = new System.DateTime(2008, 11, 18, 0, 0, 0, 0);
			this.mfAvailability.Date = new System.DateTime(2008, 11, 18, 0, 0, 0, 0);
			this.mfAvailability.DateTimeFormat = ((System.Globalization.DateTimeFormatInfo)(resources.GetObject("mfAvailability.DateTimeFormat")));
			resources.ApplyResources(this.mfAvailability, "mfAvailability");
			this.mfAvailability.EndDate = new System.DateTime(2008, 8, 27, 0, 0, 0, 0);
			this.mfAvailability.MonthRangeSettings.MonthsPerRow = 1;
			this.mfAvailability.MonthRangeSettings.NumberOfMonths = 2;
			this.mfAvailability.MonthRangeSettings.ScrollInterval = 1;
			this.mfAvailability.MonthRangeSettings.VisibleRows = 2;
			this.mfAvailability.Name = "mfAvailability";
			this.mfAvailability.Selection.Continuous = MindFusion.Scheduling.WinForms.State.Auto;
			this.mfAvailability.ShowToolTips = true;
			this.mfAvailability.Theme = MindFusion.Scheduling.WinForms.ThemeType.Custom;
			// 
			// btnAvailability
			// 
			resources.ApplyResources(this.btnAvailability, "btnAvailability");
			this.btnAvailability.Name = "btnAvailability";
			this.btnAvailability.UseVisualStyleBackColor = true;
			this.btnAvailability.Click += new System.EventHandler(this.btnAvailability_Click);
			// 
			// btnSetMultiple
			// 
			resources.ApplyResources(this.btnSetMultiple, "btnSetMultiple");
			this.btnSetMultiple.Name = "btnSetMultiple";
			this.btnSetMultiple.UseVisualStyleBackColor = true;
			this.btnSetMultiple.Click += new System.EventHandler(this.btnSetMultiple_Click);
			// 
			// FormSetupUnavailableDates
			// 
			this.AcceptButton = this.btnAccept;
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.btnCancel;
			this.Controls.Add(this.splitPnlMain);
			this.Controls.Add(this.pnlButtons);
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "FormSetupUnavailableDates";
			this.pnlButtons.ResumeLayout(false);
			this.splitPnlMain.Panel1.ResumeLayout(false);
			this.splitPnlMain.Panel1.PerformLayout();
			this.splitPnlMain.Panel2.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.splitPnlMain)).EndInit();
			this.splitPnlMain.ResumeLayout(false);
			this.gbxCalendar.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.mfAvailability)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion
	}
}
