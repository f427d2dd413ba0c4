/*
 * A fixed-size dialog that lets the user pick a back-order reason and add a comment. The caller
 * constructs it, calls Initialize with a data-access object so the reason list gets filled, shows
 * it, and then reads BackOrderReasonID and BackOrderComment. Accept closes it with DialogResult.OK
 * and Cancel closes it with DialogResult.Cancel, through the buttons' DialogResult values and the
 * AcceptButton and CancelButton settings.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

namespace ZALDETIA.SchedulerNET.ShippingRevised
{
    public class FormBackOrderReason : System.Windows.Forms.Form
    {
        #region Class attributes

        private const string HELP_FILE_NAME = "CalnoVio.chm";
        private const string HELP_FILE_TOPIC = "CalnoVio/Shipping_Module/Back_Order_Reason_Form.htm";
        private HelpProvider hpHelpProvider;
        private BaseDataAccess m_oDataAccess;
                #endregion
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormBackOrderReason));
            this.backOrderReasonControl1 = new BackOrderReasonControl();
            this.btnAccept = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // backOrderReasonControl1
            // 
            this.backOrderReasonControl1.Location = new System.Drawing.Point(4, 4);
            this.backOrderReasonControl1.Name = "backOrderReasonControl1";
            this.backOrderReasonControl1.Size = new System.Drawing.Size(330, 92);
            this.backOrderReasonControl1.TabIndex = 0;
            // 
            // btnAccept
            // 
            this.btnAccept.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnAccept.Location = new System.Drawing.Point(176, 96);
            this.btnAccept.Name = "btnAccept";
            this.btnAccept.Size = new System.Drawing.Size(75, 23);
            this.btnAccept.TabIndex = 1;
            this.btnAccept.Text = "Accept";
            this.btnAccept.UseVisualStyleBackColor = true;
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(256, 96);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 2;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // FormBackOrderReason
            // 
            this.AcceptButton = this.btnAccept;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(340, 128);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnAccept);
            this.Controls.Add(this.backOrderReasonControl1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "FormBackOrderReason";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Back Order Reason";
            this.ResumeLayout(false);

        }

        private System.ComponentModel.IContainer components;
        private BackOrderReasonControl backOrderReasonControl1;
        private System.Windows.Forms.Button btnAccept;
        private System.Windows.Forms.Button btnCancel;
        #endregion

        /// <summary>
        /// Constructor
        /// </summary>
        public FormBackOrderReason()
        {
            InitializeComponent();
            // The help provider ties the whole form to one topic of the compiled help file, so the
            // title-bar Help button and F1 both open that page.
            hpHelpProvider = new HelpProvider();

            HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);
        }

        /// <summary>
        /// Call this before the dialog is shown; otherwise the reason control is never initialized
        /// and holds no reasons.
        /// </summary>
        public void Initialize(BaseDataAccess oDataAccess)
        {
            m_oDataAccess = oDataAccess;
            LoadReasons();
        }

        /// <summary>
        /// Returns 0 instead of failing when the control is null; otherwise it passes on whatever
        /// the control reports.
        /// </summary>
        public int BackOrderReasonID
        {
            get
            {
                if (backOrderReasonControl1 != null)
                {
                    return backOrderReasonControl1.BackOrderReasonID;
                }
                return 0;
            }
        }

        /// <summary>
        /// Falls back to an empty string on the same null check as BackOrderReasonID.
        /// </summary>
        public string BackOrderComment
        {
            get
            {
                if (backOrderReasonControl1 != null)
                {
                    return backOrderReasonControl1.BackOrderComment;
                }
                return "";
            }
        }

        /// <summary>
        /// Loads the back order reasons into the reason control
        /// </summary>
        private void LoadReasons()
        {
            // The control receives the data-access object first, and only then the list built
            // below.
            backOrderReasonControl1.Initialize(m_oDataAccess);

            DataSet ds = null;
            List<ZALDETIA.CommonLibrary.Scheduling.BackOrderReason> list = new List<ZALDETIA.CommonLibrary.Scheduling.BackOrderReason>();
            ZALDETIA.CommonLibrary.Scheduling.BackOrderReason oReason;

            ds = m_oDataAccess.LoadAllBackOrderReasons();
            // If the data set or its BackOrderReasons table is missing, SetReasons is skipped and
            // this method leaves the control without a list.
            if ((ds != null) && (ds.Tables["BackOrderReasons"] != null))
            {
                foreach (DataRow dr in ds.Tables["BackOrderReasons"].Rows)
                {
                    oReason = new ZALDETIA.CommonLibrary.Scheduling.BackOrderReason();
                    // Each row needs a BackOrderReasonID that converts to int and a Reason column;
                    // the reason is kept as its string form.
                    oReason.BackOrderReasonID = Convert.ToInt32(dr["BackOrderReasonID"]);
                    oReason.Reason = dr["Reason"].ToString();
                    list.Add(oReason);
                }
                backOrderReasonControl1.SetReasons(list);
            }
        }
    }
}
