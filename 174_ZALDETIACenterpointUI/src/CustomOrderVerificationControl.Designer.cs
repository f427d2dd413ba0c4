namespace ZALDETIA.CenterpointUI
{
	partial class CustomOrderVerificationControl
	{
		private System.ComponentModel.IContainer components = null;

		#region Component Designer generated code

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CustomOrderVerificationControl));
			this.gbVerificationFields = new System.Windows.Forms.GroupBox();
			this.pnlVerificationDateNameAndCustom = new System.Windows.Forms.Panel();
			this.pnlVerificationCustom = new System.Windows.Forms.Panel();
			this.pnlVerificationCompleteAndVerifierName = new System.Windows.Forms.Panel();
			this.lblVerifierName = new System.Windows.Forms.Label();
			this.txtVerifierName = new System.Windows.Forms.TextBox();
			this.lblVerificationComplete = new System.Windows.Forms.Label();
			this.chkVerified = new System.Windows.Forms.CheckBox();
			this.txtVerifiedDate = new System.Windows.Forms.TextBox();
			this.pnlVerificationStatusAndEventNumber = new System.Windows.Forms.Panel();
			this.pnlIncidentNumber = new System.Windows.Forms.Panel();
			this.lblCustEventNum = new System.Windows.Forms.Label();
			this.txtCustomerEventNum = new System.Windows.Forms.TextBox();
			this.pnlVerificationStatus = new System.Windows.Forms.Panel();
			this.lblVerificationStatus = new System.Windows.Forms.Label();
			this.txtVerificationStatus = new System.Windows.Forms.TextBox();
			this.pnlOVDateAndSchedule = new System.Windows.Forms.Panel();
			this.pnlOVDateSelectable = new System.Windows.Forms.Panel();
			this.lblOrderVerificationDate = new System.Windows.Forms.Label();
			this.dtpOrderVerificationDate = new DorroTo.ZALDETIACalendarControl.DatePicker();
			this.pnlScheduleOV = new System.Windows.Forms.Panel();
			this.pnlOVNotificationLabel = new System.Windows.Forms.Panel();
			this.lblNotifications = new System.Windows.Forms.Label();
			this.pnlScheduleOVButton = new System.Windows.Forms.Panel();
			this.btnScheduleOV = new System.Windows.Forms.Button();
			this.pnlOVDateDisplayOnly = new System.Windows.Forms.Panel();
			this.lblOVDateNonEdit = new System.Windows.Forms.Label();
			this.txtOVDateNonEdit = new System.Windows.Forms.TextBox();
			this.ttOrderVerification = new System.Windows.Forms.ToolTip(this.components);
			this.pnlInstallationInformation = new System.Windows.Forms.Panel();
			this.gbInstallation = new System.Windows.Forms.GroupBox();
			this.pnlInstallationCustom = new System.Windows.Forms.Panel();
			this.txtInstallCrew = new System.Windows.Forms.TextBox();
			this.lblInstallationCrew = new System.Windows.Forms.Label();
			this.txtInstallDuration = new System.Windows.Forms.TextBox();
			this.lblInstallationDuration = new System.Windows.Forms.Label();
			this.txtInstallationStatus = new System.Windows.Forms.TextBox();
			this.lblInstallationStatus = new System.Windows.Forms.Label();
			this.txtInstallationDate = new System.Windows.Forms.TextBox();
			this.lblInstallationDate = new System.Windows.Forms.Label();
			this.gbNotes = new System.Windows.Forms.GroupBox();
			this.ctrlNotes = new WeltaRia.NotesControl();
			this.gbVerificationFields.SuspendLayout();
			this.pnlVerificationDateNameAndCustom.SuspendLayout();
			this.pnlVerificationCompleteAndVerifierName.SuspendLayout();
			this.pnlVerificationStatusAndEventNumber.SuspendLayout();
			this.pnlIncidentNumber.SuspendLayout();
			this.pnlVerificationStatus.SuspendLayout();
			this.pnlOVDateAndSchedule.SuspendLayout();
			this.pnlOVDateSelectable.SuspendLayout();
			this.pnlScheduleOV.SuspendLayout();
			this.pnlOVNotificationLabel.SuspendLayout();
			this.pnlScheduleOVButton.SuspendLayout();
			this.pnlOVDateDisplayOnly.SuspendLayout();
			this.pnlInstallationInformation.SuspendLayout();
			this.gbInstallation.SuspendLayout();
			this.gbNotes.SuspendLayout();
			this.SuspendLayout();
			// 
			// gbVerificationFields
			// 
			this.gbVerificationFields.Controls.Add(this.pnlVerificationDateNameAndCustom);
			this.gbVerificationFields.Controls.Add(this.pnlVerificationStatusAndEventNumber);
			this.gbVerificationFields.Controls.Add(this.pnlOVDateAndSchedule);
			resources.ApplyResources(this.gbVerificationFields, "gbVerificationFields");
			this.gbVerificationFields.Name = "gbVerificationFields";
			this.gbVerificationFields.TabStop = false;
			// 
			// pnlVerificationDateNameAndCustom
			// 
			this.pnlVerificationDateNameAndCustom.Controls.Add(this.pnlVerificationCustom);
			this.pnlVerificationDateNameAndCustom.Controls.Add(this.pnlVerificationCompleteAndVerifierName);
			resources.ApplyResources(this.pnlVerificationDateNameAndCustom, "pnlVerificationDateNameAndCustom");
			this.pnlVerificationDateNameAndCustom.Name = "pnlVerificationDateNameAndCustom";
			// 
			// pnlVerificationCustom
			// 
			resources.ApplyResources(this.pnlVerificationCustom, "pnlVerificationCustom");
			this.pnlVerificationCustom.Name = "pnlVerificationCustom";
			// 
			// pnlVerificationCompleteAndVerifierName
			// 
			this.pnlVerificationCompleteAndVerifierName.Controls.Add(this.lblVerifierName);
			this.pnlVerificationCompleteAndVerifierName.Controls.Add(this.txtVerifierName);
			this.pnlVerificationCompleteAndVerifierName.Controls.Add(this.lblVerificationComplete);
			this.pnlVerificationCompleteAndVerifierName.Controls.Add(this.chkVerified);
			this.pnlVerificationCompleteAndVerifierName.Controls.Add(this.txtVerifiedDate);
			resources.ApplyResources(this.pnlVerificationCompleteAndVerifierName, "pnlVerificationCompleteAndVerifierName");
			this.pnlVerificationCompleteAndVerifierName.Name = "pnlVerificationCompleteAndVerifierName";
			// 
			// lblVerifierName
			// 
			resources.ApplyResources(this.lblVerifierName, "lblVerifierName");
			this.lblVerifierName.Name = "lblVerifierName";
			// 
			// txtVerifierName
			// 
			resources.ApplyResources(this.txtVerifierName, "txtVerifierName");
			this.txtVerifierName.Name = "txtVerifierName";
			this.txtVerifierName.TextChanged += new System.EventHandler(this.txtVerifierName_TextChanged);
			// 
			// lblVerificationComplete
			// 
			resources.ApplyResources(this.lblVerificationComplete, "lblVerificationComplete");
			this.lblVerificationComplete.Name = "lblVerificationComplete";
			// 
			// chkVerified
			// 
			resources.ApplyResources(this.chkVerified, "chkVerified");
			this.chkVerified.Name = "chkVerified";
			this.chkVerified.UseVisualStyleBackColor = true;
			this.chkVerified.CheckedChanged += new System.EventHandler(this.chkVerified_CheckedChanged);
			// 
			// txtVerifiedDate
			// 
			resources.ApplyResources(this.txtVerifiedDate, "txtVerifiedDate");
			this.txtVerifiedDate.Name = "txtVerifiedDate";
			this.txtVerifiedDate.ReadOnly = true;
			// 
			// pnlVerificationStatusAndEventNumber
			// 
			this.pnlVerificationStatusAndEventNumber.Controls.Add(this.pnlIncidentNumber);
			this.pnlVerificationStatusAndEventNumber.Controls.Add(this.pnlVerificationStatus);
			resources.ApplyResources(this.pnlVerificationStatusAndEventNumber, "pnlVerificationStatusAndEventNumber");
			this.pnlVerificationStatusAndEventNumber.Name = "pnlVerificationStatusAndEventNumber";
			// 
			// pnlIncidentNumber
			// 
			this.pnlIncidentNumber.Controls.Add(this.lblCustEventNum);
			this.pnlIncidentNumber.Controls.Add(this.txtCustomerEventNum);
			resources.ApplyResources(this.pnlIncidentNumber, "pnlIncidentNumber");
			this.pnlIncidentNumber.Name = "pnlIncidentNumber";
			// 
			// lblCustEventNum
			// 
			resources.ApplyResources(this.lblCustEventNum, "lblCustEventNum");
			this.lblCustEventNum.Name = "lblCustEventNum";
			// 
			// txtCustomerEventNum
			// 
			resources.ApplyResources(this.txtCustomerEventNum, "txtCustomerEventNum");
			this.txtCustomerEventNum.Name = "txtCustomerEventNum";
			this.txtCustomerEventNum.ReadOnly = true;
			// 
			// pnlVerificationStatus
			// 
			this.pnlVerificationStatus.Controls.Add(this.lblVerificationStatus);
			this.pnlVerificationStatus.Controls.Add(this.txtVerificationStatus);
			resources.ApplyResources(this.pnlVerificationStatus, "pnlVerificationStatus");
			this.pnlVerificationStatus.Name = "pnlVerificationStatus";
			// 
			// lblVerificationStatus
			// 
			resources.ApplyResources(this.lblVerificationStatus, "lblVerificationStatus");
			this.lblVerificationStatus.Name = "lblVerificationStatus";
			// 
			// txtVerificationStatus
			// 
			resources.ApplyResources(this.txtVerificationStatus, "txtVerificationStatus");
			this.txtVerificationStatus.Name = "txtVerificationStatus";
			this.txtVerificationStatus.ReadOnly = true;
			// 
			// pnlOVDateAndSchedule
			// 
			this.pnlOVDateAndSchedule.Controls.Add(this.pnlOVDateSelectable);
			this.pnlOVDateAndSchedule.Controls.Add(this.pnlScheduleOV);
			this.pnlOVDateAndSchedule.Controls.Add(this.pnlOVDateDisplayOnly);
			resources.ApplyResources(this.pnlOVDateAndSchedule, "pnlOVDateAndSchedule");
			this.pnlOVDateAndSchedule.Name = "pnlOVDateAndSchedule";
			// 
			// pnlOVDateSelectable
			// 
			this.pnlOVDateSelectable.Controls.Add(this.lblOrderVerificationDate);
			this.pnlOVDateSelectable.Controls.Add(this.dtpOrderVerificationDate);
			resources.ApplyResources(this.pnlOVDateSelectable, "pnlOVDateSelectable");
			this.pnlOVDateSelectable.Name = "pnlOVDateSelectable";
			// 
			// lblOrderVerificationDate
			// 
			resources.ApplyResources(this.lblOrderVerificationDate, "lblOrderVerificationDate");
			this.lblOrderVerificationDate.Name = "lblOrderVerificationDate";
			// 
			// dtpOrderVerificationDate
			// 
			resources.ApplyResources(this.dtpOrderVerificationDate, "dtpOrderVerificationDate");
			this.dtpOrderVerificationDate.LockExcludedDays = true;
			this.dtpOrderVerificationDate.Name = "dtpOrderVerificationDate";
			this.dtpOrderVerificationDate.Value = new System.DateTime(2010, 12, 8, 0, 0, 0, 0);
			this.dtpOrderVerificationDate.DateChanged += new System.EventHandler(this.dtpOrderVerificationDate_DateChanged);
			// 
			// pnlScheduleOV
			// 
			this.pnlScheduleOV.Controls.Add(this.pnlOVNotificationLabel);
			this.pnlScheduleOV.Controls.Add(this.pnlScheduleOVButton);
			resources.ApplyResources(this.pnlScheduleOV, "pnlScheduleOV");
			this.pnlScheduleOV.Name = "pnlScheduleOV";
			// 
			// pnlOVNotificationLabel
			// 
			this.pnlOVNotificationLabel.Controls.Add(this.lblNotifications);
			resources.ApplyResources(this.pnlOVNotificationLabel, "pnlOVNotificationLabel");
			this.pnlOVNotificationLabel.Name = "pnlOVNotificationLabel";
			// 
			// lblNotifications
			// 
			this.lblNotifications.AutoEllipsis = true;
			resources.ApplyResources(this.lblNotifications, "lblNotifications");
			this.lblNotifications.Name = "lblNotifications";
			// 
			// pnlScheduleOVButton
			// 
			this.pnlScheduleOVButton.Controls.Add(this.btnScheduleOV);
			resources.ApplyResources(this.pnlScheduleOVButton, "pnlScheduleOVButton");
			this.pnlScheduleOVButton.Name = "pnlScheduleOVButton";
			// 
			// btnScheduleOV
			// 
			resources.ApplyResources(this.btnScheduleOV, "btnScheduleOV");
			this.btnScheduleOV.Name = "btnScheduleOV";
			this.btnScheduleOV.UseVisualStyleBackColor = true;
			this.btnScheduleOV.Click += new System.EventHandler(this.btnScheduleOV_Click);
			// 
			// pnlOVDateDisplayOnly
			// 
			this.pnlOVDateDisplayOnly.Controls.Add(this.lblOVDateNonEdit);
			this.pnlOVDateDisplayOnly.Controls.Add(this.txtOVDateNonEdit);
			resources.ApplyResources(this.pnlOVDateDisplayOnly, "pnlOVDateDisplayOnly");
			this.pnlOVDateDisplayOnly.Name = "pnlOVDateDisplayOnly";
			// 
			// lblOVDateNonEdit
			// 
			resources.ApplyResources(this.lblOVDateNonEdit, "lblOVDateNonEdit");
			this.lblOVDateNonEdit.Name = "lblOVDateNonEdit";
			// 
			// txtOVDateNonEdit
			// 
			resources.ApplyResources(this.txtOVDateNonEdit, "txtOVDateNonEdit");
			this.txtOVDateNonEdit.Name = "txtOVDateNonEdit";
			this.txtOVDateNonEdit.ReadOnly = true;
			// 
			// pnlInstallationInformation
			// 
			resources.ApplyResources(this.pnlInstallationInformation, "pnlInstallationInformation");
			this.pnlInstallationInformation.Controls.Add(this.gbInstallation);
			this.pnlInstallationInformation.Name = "pnlInstallationInformation";
			// 
			// gbInstallation
			// 
			resources.ApplyResources(this.gbInstallation, "gbInstallation");
			this.gbInstallation.Controls.Add(this.pnlInstallationCustom);
			this.gbInstallation.Controls.Add(this.txtInstallCrew);
			this.gbInstallation.Controls.Add(this.lblInstallationCrew);
			this.gbInstallation.Controls.Add(this.txtInstallDuration);
			this.gbInstallation.Controls.Add(this.lblInstallationDuration);
			this.gbInstallation.Controls.Add(this.txtInstallationStatus);
			this.gbInstallation.Controls.Add(this.lblInstallationStatus);
			this.gbInstallation.Controls.Add(this.txtInstallationDate);
			this.gbInstallation.Controls.Add(this.lblInstallationDate);
			this.gbInstallation.Name = "gbInstallation";
			this.gbInstallation.TabStop = false;
			// 
			// pnlInstallationCustom
			// 
			resources.ApplyResources(this.pnlInstallationCustom, "pnlInstallationCustom");
			this.pnlInstallationCustom.Name = "pnlInstallationCustom";
			// 
			// txtInstallCrew
			// 
			resources.ApplyResources(this.txtInstallCrew, "txtInstallCrew");
			this.txtInstallCrew.Name = "txtInstallCrew";
			this.txtInstallCrew.ReadOnly = true;
			// 
			// lblInstallationCrew
			// 
			resources.ApplyResources(this.lblInstallationCrew, "lblInstallationCrew");
			this.lblInstallationCrew.Name = "lblInstallationCrew";
			// 
			// txtInstallDuration
			// 
			resources.ApplyResources(this.txtInstallDuration, "txtInstallDuration");
			this.txtInstallDuration.Name = "txtInstallDuration";
			this.txtInstallDuration.ReadOnly = true;
			// 
			// lblInstallationDuration
			// 
			resources.ApplyResources(this.lblInstallationDuration, "lblInstallationDuration");
			this.lblInstallationDuration.Name = "lblInstallationDuration";
			// 
			// txtInstallationStatus
			// 
			resources.ApplyResources(this.txtInstallationStatus, "txtInstallationStatus");
			this.txtInstallationStatus.Name = "txtInstallationStatus";
			this.txtInstallationStatus.ReadOnly = true;
			// 
			// lblInstallationStatus
			// 
			resources.ApplyResources(this.lblInstallationStatus, "lblInstallationStatus");
			this.lblInstallationStatus.Name = "lblInstallationStatus";
			// 
			// txtInstallationDate
			// 
			resources.ApplyResources(this.txtInstallationDate, "txtInstallationDate");
			this.txtInstallationDate.Name = "txtInstallationDate";
			this.txtInstallationDate.ReadOnly = true;
			// 
			// lblInstallationDate
			// 
			resources.ApplyResources(this.lblInstallationDate, "lblInstallationDate");
			this.lblInstallationDate.Name = "lblInstallationDate";
			// 
			// gbNotes
			// 
			this.gbNotes.Controls.Add(this.ctrlNotes);
			resources.ApplyResources(this.gbNotes, "gbNotes");
			this.gbNotes.Name = "gbNotes";
			this.gbNotes.TabStop = false;
			// 
			// ctrlNotes
			// 
			resources.ApplyResources(this.ctrlNotes, "ctrlNotes");
			this.ctrlNotes.Name = "ctrlNotes";
			this.ctrlNotes.NoteLocation = ZALDETIA.CommonLibrary.QuoteNoteControlLocation.QuoteNotes;
			// 
			// CustomOrderVerificationControl
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.gbNotes);
			this.Controls.Add(this.pnlInstallationInformation);
			this.Controls.Add(this.gbVerificationFields);
			this.Name = "CustomOrderVerificationControl";
			this.gbVerificationFields.ResumeLayout(false);
			this.pnlVerificationDateNameAndCustom.ResumeLayout(false);
			this.pnlVerificationCompleteAndVerifierName.ResumeLayout(false);
			this.pnlVerificationCompleteAndVerifierName.PerformLayout();
			this.pnlVerificationStatusAndEventNumber.ResumeLayout(false);
			this.pnlIncidentNumber.ResumeLayout(false);
			this.pnlIncidentNumber.PerformLayout();
			this.pnlVerificationStatus.ResumeLayout(false);
			this.pnlVerificationStatus.PerformLayout();
			this.pnlOVDateAndSchedule.ResumeLayout(false);
			this.pnlOVDateSelectable.ResumeLayout(false);
			this.pnlOVDateSelectable.PerformLayout();
			this.pnlScheduleOV.ResumeLayout(false);
			this.pnlOVNotificationLabel.ResumeLayout(false);
			this.pnlOVNotificationLabel.PerformLayout();
			this.pnlScheduleOVButton.ResumeLayout(false);
			this.pnlOVDateDisplayOnly.ResumeLayout(false);
			this.pnlOVDateDisplayOnly.PerformLayout();
			this.pnlInstallationInformation.ResumeLayout(false);
			this.pnlInstallationInformation.PerformLayout();
			this.gbInstallation.ResumeLayout(false);
			this.gbInstallation.PerformLayout();
			this.gbNotes.ResumeLayout(false);
			this.ResumeLayout(false);
			this.PerformLayout();

		}

		#endregion
		private System.Windows.Forms.GroupBox gbVerificationFields;
		private DorroTo.ZALDETIACalendarControl.DatePicker dtpOrderVerificationDate;
		private System.Windows.Forms.Label lblOrderVerificationDate;
		private System.Windows.Forms.ToolTip ttOrderVerification;
		private System.Windows.Forms.Panel pnlVerificationStatusAndEventNumber;
		private System.Windows.Forms.Panel pnlOVDateAndSchedule;
		private System.Windows.Forms.Panel pnlOVDateDisplayOnly;
		private System.Windows.Forms.Label lblOVDateNonEdit;
		private System.Windows.Forms.TextBox txtOVDateNonEdit;
		private System.Windows.Forms.Panel pnlOVDateSelectable;
		private System.Windows.Forms.Panel pnlScheduleOV;
		private System.Windows.Forms.Label lblNotifications;
		private System.Windows.Forms.Button btnScheduleOV;
		private System.Windows.Forms.Panel pnlScheduleOVButton;
		private System.Windows.Forms.Panel pnlOVNotificationLabel;
		private System.Windows.Forms.Panel pnlIncidentNumber;
		private System.Windows.Forms.Label lblCustEventNum;
		private System.Windows.Forms.TextBox txtCustomerEventNum;
		private System.Windows.Forms.Panel pnlVerificationStatus;
		private System.Windows.Forms.Label lblVerificationStatus;
		private System.Windows.Forms.TextBox txtVerificationStatus;
		private System.Windows.Forms.Panel pnlInstallationInformation;
		private System.Windows.Forms.GroupBox gbInstallation;
		private System.Windows.Forms.TextBox txtInstallCrew;
		private System.Windows.Forms.Label lblInstallationCrew;
		private System.Windows.Forms.TextBox txtInstallDuration;
		private System.Windows.Forms.Label lblInstallationDuration;
		private System.Windows.Forms.TextBox txtInstallationStatus;
		private System.Windows.Forms.Label lblInstallationStatus;
		private System.Windows.Forms.TextBox txtInstallationDate;
		private System.Windows.Forms.Label lblInstallationDate;
		private System.Windows.Forms.GroupBox gbNotes;
		WeltaRia.NotesControl ctrlNotes;
		private System.Windows.Forms.Panel pnlInstallationCustom;
		private System.Windows.Forms.Panel pnlVerificationDateNameAndCustom;
		private System.Windows.Forms.Panel pnlVerificationCustom;
		private System.Windows.Forms.Panel pnlVerificationCompleteAndVerifierName;
		private System.Windows.Forms.Label lblVerifierName;
		private System.Windows.Forms.TextBox txtVerifierName;
		private System.Windows.Forms.Label lblVerificationComplete;
		private System.Windows.Forms.CheckBox chkVerified;
		private System.Windows.Forms.TextBox txtVerifiedDate;
		
	}
}
