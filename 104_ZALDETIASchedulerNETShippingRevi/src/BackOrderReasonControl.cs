// BackOrderReasonControl, used by FormBackOrderReason, RemoveWorkOrders and frmShipmentComplete: the back order's reason,
// picked from the reasons its host hands it, and a comment.
using System.Collections.Generic;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.SchedulerNET.ShippingRevised
{
    public class BackOrderReasonControl : UserControl
    {
        private BaseDataAccess m_oDataAccess;
        private Label lblReason;
        private ComboBox cbxReason;
        private Label lblComment;
        private TextBox txtComment;

        public BackOrderReasonControl()
        {
            lblReason = new Label { Text = "Reason:", Left = 3, Top = 6, Width = 70 };
            cbxReason = new ComboBox { Name = "cbxReason", DropDownStyle = ComboBoxStyle.DropDownList, Left = 76, Top = 3, Width = 240, Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right };
            lblComment = new Label { Text = "Comment:", Left = 3, Top = 33, Width = 70 };
            txtComment = new TextBox { Name = "txtComment", Multiline = true, Left = 76, Top = 30, Width = 240, Height = 56, Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right };
            Controls.AddRange(new Control[] { lblReason, cbxReason, lblComment, txtComment });
        }

        /// <summary>The data access of the host; the reasons themselves come through SetReasons.</summary>
        public void Initialize(BaseDataAccess dataAccess)
        {
            m_oDataAccess = dataAccess;
        }

        public void SetReasons(List<BackOrderReason> reasons)
        {
            cbxReason.BeginUpdate();
            cbxReason.Items.Clear();
            foreach (BackOrderReason reason in reasons)
            {
                cbxReason.Items.Add(reason);
            }
            cbxReason.EndUpdate();
        }

        /// <summary>The chosen reason's ID; 0 when none is chosen.</summary>
        public int BackOrderReasonID
        {
            get { return cbxReason.SelectedItem is BackOrderReason reason ? reason.BackOrderReasonID : 0; }
        }

        public string BackOrderComment
        {
            get { return txtComment.Text; }
        }

        /// <summary>Whether the reason and comment can be entered.</summary>
        public bool Enable
        {
            get { return cbxReason.Enabled; }
            set { cbxReason.Enabled = value; txtComment.Enabled = value; }
        }
    }
}
