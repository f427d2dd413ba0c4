// FormUpdateSpecialOrderComments, used by FormSpecialOrderList: edits the comment of special order lines; the lines
// listed (checked: the ones to update) come from the list's items, and OK gives the checked lines' indexes in
// UpdatedItems.
using System.Collections.Generic;
using System.Windows.Forms;

namespace WeltaRia.SpecialOrder
{
    public class FormUpdateSpecialOrderComments : Form
    {
        private readonly TextBox m_txtComments = new TextBox { Multiline = true, Dock = DockStyle.Top, Height = 80, ScrollBars = ScrollBars.Vertical };
        private readonly CheckedListBox m_lstItems = new CheckedListBox { Dock = DockStyle.Fill, CheckOnClick = true };

        public FormUpdateSpecialOrderComments(ZALDETIA.ApplicationObject.clsApplicationObject AppObject)
        {
            Text = "Comments";
            StartPosition = FormStartPosition.CenterParent;
            Size = new System.Drawing.Size(480, 360);
            FlowLayoutPanel buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, Height = 36 };
            Button btnCancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
            Button btnOK = new Button { Text = "OK", DialogResult = DialogResult.OK };
            buttons.Controls.Add(btnCancel);
            buttons.Controls.Add(btnOK);
            Controls.Add(m_lstItems);
            Controls.Add(m_txtComments);
            Controls.Add(buttons);
            AcceptButton = btnOK;
            CancelButton = btnCancel;
        }

        public string Comments
        {
            get { return m_txtComments.Text; }
            set { m_txtComments.Text = value; }
        }

        /// <summary>Indexes (in the list given to Initialize) of the lines to get the comment.</summary>
        public List<int> UpdatedItems
        {
            get
            {
                List<int> items = new List<int>();
                foreach (int index in m_lstItems.CheckedIndices)
                    items.Add(index);
                return items;
            }
        }

        /// <summary>Lists the lines by their text; the selected ones start checked.</summary>
        public void Initialize(ListView.ListViewItemCollection Items)
        {
            m_lstItems.Items.Clear();
            foreach (ListViewItem item in Items)
                m_lstItems.Items.Add(item.Text, item.Selected);
        }
    }
}
