// ManageCenterpointViews: the list of saved Centerpoint views, where a view is added or edited (in SetupCenterpointView
// beside it) or deleted (with the delete question this part's strings keep for it). The main window's Centerpoint views
// menu item opens it with its icon and the application object.
using System;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.AdministrativeUI
{
    public class ManageCenterpointViews : Form
    {
        private readonly clsApplicationObject m_oAppObject;
        private readonly ListView lvViews = new ListView { View = View.Details, FullRowSelect = true, HideSelection = false, MultiSelect = false, Width = 460, Height = 260 };

        public ManageCenterpointViews(Icon icon, clsApplicationObject appObject)
        {
            m_oAppObject = appObject;
            Icon = icon;
            Text = AdministrativeUIresources.Strings.SetupView;
            MinimizeBox = ShowInTaskbar = false;
            AutoSize = true;
            AutoSizeMode = AutoSizeMode.GrowAndShrink;

            lvViews.Columns.Add(AdministrativeUIresources.Strings.Name, 160);
            lvViews.Columns.Add(string.Empty, 200);
            lvViews.Columns.Add(string.Empty, 90);
            lvViews.MouseDoubleClick += (s, e) => EditView();

            var butAdd = new Button { Text = "Add" };
            var butEdit = new Button { Text = "Edit" };
            var butDelete = new Button { Text = AdministrativeUIresources.Strings.Delete };
            var butClose = new Button { Text = "Close", DialogResult = DialogResult.Cancel };
            butAdd.Click += (s, e) => ShowSetup(null);
            butEdit.Click += (s, e) => EditView();
            butDelete.Click += (s, e) => DeleteView();
            var buttons = new FlowLayoutPanel { AutoSize = true, FlowDirection = FlowDirection.TopDown };
            buttons.Controls.AddRange(new Control[] { butAdd, butEdit, butDelete, butClose });
            var layout = new FlowLayoutPanel { AutoSize = true, Padding = new Padding(8) };
            layout.Controls.Add(lvViews);
            layout.Controls.Add(buttons);
            Controls.Add(layout);
            CancelButton = butClose;
            Load += (s, e) => LoadViews();
        }

        /// <summary>Lists every saved view (without its definition), selecting the one with that ID if given.</summary>
        private void LoadViews(int selectID = -1)
        {
            lvViews.BeginUpdate();
            lvViews.Items.Clear();
            CenterpointViewDBList views = m_oAppObject.RemoteDataAccessSQL.GetAllCenterpointViews(false);
            if (views != null)
            {
                foreach (CenterpointViewDB view in views)
                {
                    ListViewItem item = new ListViewItem(new[] { view.Name, view.Description, view.CenterpointViewType.ToString() });
                    item.Tag = view.ViewID;
                    item.Selected = view.ViewID == selectID;
                    lvViews.Items.Add(item);
                }
            }
            lvViews.EndUpdate();
        }

        private void EditView()
        {
            if (lvViews.SelectedItems.Count > 0)
            {
                ShowSetup(m_oAppObject.RemoteDataAccessSQL.GetCenterpointView((int)lvViews.SelectedItems[0].Tag));
            }
        }

        /// <summary>A null view adds a new one. The list is read again after the setup dialog saves.</summary>
        private void ShowSetup(CenterpointViewDB view)
        {
            using (SetupCenterpointView setup = new SetupCenterpointView(Icon, m_oAppObject, view))
            {
                if (setup.ShowDialog(this) == DialogResult.OK)
                {
                    LoadViews(view == null ? -1 : view.ViewID);
                }
            }
        }

        private void DeleteView()
        {
            if ((lvViews.SelectedItems.Count > 0) &&
                (MessageBox.Show(this, AdministrativeUIresources.Strings.Areyousureyouwanttodeletetheselectedview, Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes))
            {
                m_oAppObject.RemoteDataAccessSQL.DeleteCenterpointview((int)lvViews.SelectedItems[0].Tag);
                LoadViews();
            }
        }
    }
}
