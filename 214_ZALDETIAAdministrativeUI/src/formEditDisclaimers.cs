// formEditDisclaimers: the client's quote disclaimers, each a title and a text, added, edited, deleted and marked
// default here, each change stored at once, with the questions this part's strings keep for it (delete a disclaimer,
// make it or stop it being the default). The main window's disclaimer menu opens it for one client, then syncs that
// client's disclaimers.
using System;
using System.Drawing;
using System.Windows.Forms;
using WeltaRia.WebCommon;
using ZALDETIA.ApplicationObject;

namespace ZALDETIA.AdministrativeUI
{
    public class formEditDisclaimers : Form
    {
        private readonly clsApplicationObject m_oAppObject;
        private readonly Guid m_gClientID;
        private readonly ListView lvDisclaimers = new ListView { View = View.Details, FullRowSelect = true, HideSelection = false, MultiSelect = false, Width = 300, Height = 260 };
        private readonly TextBox txtTitle = new TextBox { Width = 320 };
        private readonly TextBox txtDisclaimer = new TextBox { Width = 320, Height = 200, Multiline = true, ScrollBars = ScrollBars.Vertical };

        public formEditDisclaimers(Icon icon, clsApplicationObject appObject, Guid clientID)
        {
            m_oAppObject = appObject;
            m_gClientID = clientID;
            Icon = icon;
            Text = "Disclaimers";
            MinimizeBox = ShowInTaskbar = false;
            AutoSize = true;
            AutoSizeMode = AutoSizeMode.GrowAndShrink;

            lvDisclaimers.Columns.Add(AdministrativeUIresources.Strings.Name, 220);
            lvDisclaimers.Columns.Add(string.Empty, 60);
            lvDisclaimers.SelectedIndexChanged += (s, e) => ShowSelected();

            var butNew = new Button { Text = "New" };
            var butSave = new Button { Text = "Save" };
            var butDelete = new Button { Text = AdministrativeUIresources.Strings.Delete };
            var butDefault = new Button { Text = "Default", AutoSize = true };
            var butClose = new Button { Text = "Close", DialogResult = DialogResult.Cancel };
            butNew.Click += (s, e) => { lvDisclaimers.SelectedItems.Clear(); txtTitle.Text = txtDisclaimer.Text = string.Empty; };
            butSave.Click += (s, e) => SaveDisclaimer();
            butDelete.Click += (s, e) => DeleteDisclaimer();
            butDefault.Click += (s, e) => ToggleDefault();

            var edit = new FlowLayoutPanel { AutoSize = true, FlowDirection = FlowDirection.TopDown };
            edit.Controls.AddRange(new Control[] { txtTitle, txtDisclaimer });
            var buttons = new FlowLayoutPanel { AutoSize = true, FlowDirection = FlowDirection.TopDown };
            buttons.Controls.AddRange(new Control[] { butNew, butSave, butDelete, butDefault, butClose });
            var layout = new FlowLayoutPanel { AutoSize = true, Padding = new Padding(8) };
            layout.Controls.AddRange(new Control[] { lvDisclaimers, edit, buttons });
            Controls.Add(layout);
            CancelButton = butClose;
            Load += (s, e) => LoadDisclaimers(-1);
        }

        private ClientDisclaimer Selected
        {
            get { return lvDisclaimers.SelectedItems.Count > 0 ? (ClientDisclaimer)lvDisclaimers.SelectedItems[0].Tag : null; }
        }

        private void LoadDisclaimers(int selectID)
        {
            lvDisclaimers.BeginUpdate();
            lvDisclaimers.Items.Clear();
            ClientDisclaimerList list = m_oAppObject.RemoteDataAccessSQL.GetDisclaimersForClient(m_gClientID);
            if (list != null)
            {
                foreach (ClientDisclaimer disclaimer in list)
                {
                    ListViewItem item = new ListViewItem(new[] { disclaimer.Title, disclaimer.IsDefault ? "*" : string.Empty });
                    item.Tag = disclaimer;
                    lvDisclaimers.Items.Add(item);
                    item.Selected = disclaimer.ID == selectID;
                }
            }
            lvDisclaimers.EndUpdate();
        }

        /// <summary>The list holds titles only; the text is read when a disclaimer is picked.</summary>
        private void ShowSelected()
        {
            ClientDisclaimer disclaimer = Selected;
            if (disclaimer != null)
            {
                txtTitle.Text = disclaimer.Title;
                txtDisclaimer.Text = string.IsNullOrEmpty(disclaimer.Disclaimer) ? m_oAppObject.RemoteDataAccessSQL.GetClientDisclaimer(disclaimer.ID) : disclaimer.Disclaimer;
            }
        }

        /// <summary>Stores the shown title and text: over the selected disclaimer, or as a new one when none is selected.</summary>
        private void SaveDisclaimer()
        {
            if (txtTitle.Text.Trim().Length == 0)
            {
                MessageBox.Show(this, AdministrativeUIresources.Strings.ANameIsRequired, Text);
                return;
            }
            ClientDisclaimer disclaimer = Selected ?? new ClientDisclaimer { ClientID = m_gClientID };
            disclaimer.Title = txtTitle.Text.Trim();
            disclaimer.Disclaimer = txtDisclaimer.Text;
            m_oAppObject.RemoteDataAccessSQL.SaveClientDisclaimer(disclaimer);
            LoadDisclaimers(disclaimer.ID);
        }

        private void DeleteDisclaimer()
        {
            ClientDisclaimer disclaimer = Selected;
            if ((disclaimer != null) &&
                (MessageBox.Show(this, AdministrativeUIresources.Strings.DeleteThisDisclaimer, Text, MessageBoxButtons.YesNo) == DialogResult.Yes))
            {
                m_oAppObject.RemoteDataAccessSQL.DeleteClientDisclaimer(disclaimer.ID);
                txtTitle.Text = txtDisclaimer.Text = string.Empty;
                LoadDisclaimers(-1);
            }
        }

        /// <summary>Makes the selected disclaimer the default, or stops it being the default, after asking.</summary>
        private void ToggleDefault()
        {
            ClientDisclaimer disclaimer = Selected;
            if (disclaimer == null)
            {
                return;
            }
            string question = disclaimer.IsDefault ? AdministrativeUIresources.Strings.SetThisDisclaimerToNoLongerBeTheDefault : AdministrativeUIresources.Strings.SetThisDisclaimerAsTheDefault;
            if (MessageBox.Show(this, question, Text, MessageBoxButtons.YesNo) == DialogResult.Yes)
            {
                m_oAppObject.RemoteDataAccessSQL.SetClientDisclaimerAsDefault(disclaimer.ID, disclaimer.IsDefault ? 0 : 1);
                LoadDisclaimers(disclaimer.ID);
            }
        }
    }
}
