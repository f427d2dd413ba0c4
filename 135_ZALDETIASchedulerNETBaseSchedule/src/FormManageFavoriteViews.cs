// The favourite views of a schedule (opened by the list's Manage Favorite Views): the views of the schedule's node of
// the preference file (View elements, their ViewName), which the user removes from the node; the caller saves the file.
using System.Drawing;
using System.Windows.Forms;
using System.Xml;

namespace ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised
{
    public class FormManageFavoriteViews : System.Windows.Forms.Form
    {
        private readonly ListBox lstViews = new ListBox();
        private XmlNode m_oScheduleNode;

        public FormManageFavoriteViews()
        {
            Text = "Manage Favorite Views";
            Size = new Size(360, 320);
            StartPosition = FormStartPosition.CenterParent;
            lstViews.Name = "lstViews";
            lstViews.Dock = DockStyle.Fill;
            Panel pnlButtons = new Panel { Dock = DockStyle.Bottom, Height = 34 };
            Button btnRemove = new Button { Text = "Remove", Name = "btnRemove", Left = 8, Top = 5 };
            btnRemove.Click += delegate
            {
                XmlNode view = lstViews.SelectedItem == null ? null : ((FavoriteView)lstViews.SelectedItem).Node;
                if (view == null)
                    return;
                m_oScheduleNode.RemoveChild(view);
                lstViews.Items.Remove(lstViews.SelectedItem);
            };
            Button btnClose = new Button { Text = "Close", DialogResult = DialogResult.OK, Left = 264, Top = 5 };
            pnlButtons.Controls.Add(btnRemove);
            pnlButtons.Controls.Add(btnClose);
            Controls.Add(lstViews);
            Controls.Add(pnlButtons);
        }

        /// <summary>Lists the favourite views of the schedule's node; null (no favourites yet) lists none.</summary>
        public void Initialize(XmlNode scheduleNode)
        {
            m_oScheduleNode = scheduleNode;
            lstViews.Items.Clear();
            if (scheduleNode == null)
                return;
            foreach (XmlNode view in scheduleNode.SelectNodes("View"))
                lstViews.Items.Add(new FavoriteView { Node = view });
        }

        private class FavoriteView
        {
            public XmlNode Node;

            public override string ToString()
            {
                XmlNode name = Node.SelectSingleNode("ViewName");
                return name == null ? Node.Attributes["ViewID"].Value : name.InnerText;
            }
        }
    }
}
