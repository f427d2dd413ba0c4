/*
 * Displays one IntegrityError as an icon and three labels, and on double-click passes that error's
 * type and data to the helper it was built with. Setting AssignedError stores the error and
 * refreshes the labels at once, so an error must be assigned before the control is double-clicked.
 */
using System;
using System.Windows.Forms;
using ZALDETIA.BOMGenerator.Logic.DataObjects.Other;
using ZALDETIA.BOMGenerator.Logic.Properties;

namespace ZALDETIA.BOMGenerator.Logic
{
	public class IntegrityErrorItem : UserControl
	{
		public IntegrityErrorItem(AdvancedHelperClass NewAHC)
		{
			InitializeComponent();
			AHC = NewAHC;
		}

		public void RefreshErrorAttributes()
		{
			// Every error gets the same HardError icon; only the ID, type and description change.
			// All three labels read members of oAssignedError, so this needs a non-null error.
			pbxIcon.Image = Resources.HardError.ToBitmap();
			lblErrorID.Text = oAssignedError.ID;
			lblErrorType.Text = oAssignedError.ErrorType.ToString();
			lblDescription.Text = oAssignedError.Description;
		}

		public IntegrityError AssignedError
		{
			get
			{
				return oAssignedError;
			}
			set
			{
				oAssignedError = value;
				RefreshErrorAttributes();
			}
		}

		private void IntegrityErrorItem_DoubleClick(Object sender, EventArgs e)
		{
			AHC.HandleIntegrityError(oAssignedError.ErrorType, oAssignedError.ErrorData);
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			this.lblErrorID = new System.Windows.Forms.Label();
			this.lblErrorType = new System.Windows.Forms.Label();
			this.pbxIcon = new System.Windows.Forms.PictureBox();
			this.lblDescription = new System.Windows.Forms.Label();
			((System.ComponentModel.ISupportInitialize)(this.pbxIcon)).BeginInit();
			this.SuspendLayout();
			// 
			// lblErrorID
			// 
			this.lblErrorID.AutoSize = true;
			this.lblErrorID.Location = new System.Drawing.Point(66, 3);
			this.lblErrorID.Name = "lblErrorID";
			this.lblErrorID.Size = new System.Drawing.Size(18, 13);
			this.lblErrorID.TabIndex = 0;
			this.lblErrorID.Text = "ID";
			// 
			// lblErrorType
			// 
			this.lblErrorType.AutoSize = true;
			this.lblErrorType.Location = new System.Drawing.Point(66, 16);
			this.lblErrorType.Name = "lblErrorType";
			this.lblErrorType.Size = new System.Drawing.Size(31, 13);
			this.lblErrorType.TabIndex = 1;
			this.lblErrorType.Text = "Type";
			// 
			// pbxIcon
			// 
			this.pbxIcon.Location = new System.Drawing.Point(3, 3);
			this.pbxIcon.Name = "pbxIcon";
			this.pbxIcon.Size = new System.Drawing.Size(52, 57);
			this.pbxIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
			this.pbxIcon.TabIndex = 2;
			this.pbxIcon.TabStop = false;
			// 
			// lblDescription
			// 
			this.lblDescription.AutoSize = true;
			this.lblDescription.Location = new System.Drawing.Point(66, 29);
			this.lblDescription.Name = "lblDescription";
			this.lblDescription.Size = new System.Drawing.Size(60, 13);
			this.lblDescription.TabIndex = 3;
			this.lblDescription.Text = "Description";
			// 
			// IntegrityErrorItem
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.Controls.Add(this.lblDescription);
			this.Controls.Add(this.pbxIcon);
			this.Controls.Add(this.lblErrorType);
			this.Controls.Add(this.lblErrorID);
			this.Name = "IntegrityErrorItem";
			this.Size = new System.Drawing.Size(379, 63);
			this.DoubleClick += new System.EventHandler(this.IntegrityErrorItem_DoubleClick);
			((System.ComponentModel.ISupportInitialize)(this.pbxIcon)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		private AdvancedHelperClass AHC;
		private IntegrityError oAssignedError;

		private System.ComponentModel.IContainer components = null;
		private System.Windows.Forms.Label lblErrorID;
		private System.Windows.Forms.Label lblErrorType;
		private System.Windows.Forms.PictureBox pbxIcon;
		private System.Windows.Forms.Label lblDescription;
	}
}
