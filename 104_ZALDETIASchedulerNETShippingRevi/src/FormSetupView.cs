// FormSetupView, used by BaseShippingControl's Edit Filter: the view's fields with their filters ("op value", several
// split by ';'); OK puts the filters on the view and stores it.
using System;
using System.Collections;
using System.Windows.Forms;

using ZALDETIA.View;

namespace ZALDETIA.SchedulerNET.ShippingRevised
{
    public class FormSetupView : Form
    {
        private readonly DataGridView gridFields = new DataGridView();
        /// <summary>
        /// Edited in place by SaveView: each field's filter list is replaced, then the view is
        /// stored.
        /// </summary>
        private readonly IView m_oView;
        private readonly BaseDataAccess m_oDataAccess;

        public FormSetupView(IView view, BaseDataAccess dataAccess, ZALDETIA.User.clsUser user, ViewTypes viewType)
        {
            m_oView = view;
            m_oDataAccess = dataAccess;
            this.ClientSize = new System.Drawing.Size(420, 360);
            this.StartPosition = FormStartPosition.CenterParent;
            gridFields.Dock = DockStyle.Fill;
            // Without the new-row line the grid has exactly one row per view field, which lets
            // SaveView pair row i with field i.
            gridFields.AllowUserToAddRows = false;
            gridFields.Columns.Add("Field", "Field");
            gridFields.Columns.Add("Filter", "Filter");
            // Field names are fixed; only the filter text can change.
            gridFields.Columns[0].ReadOnly = true;
            gridFields.Columns[1].AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            foreach (ViewField field in view.Fields)
                gridFields.Rows.Add(field.Name, string.Join("; ", (string[])field.Filters.ToArray(typeof(string))));
            Panel panelButtons = new Panel();
            panelButtons.Dock = DockStyle.Bottom;
            panelButtons.Height = 32;
            Button btnOK = new Button();
            btnOK.Text = "OK";
            btnOK.SetBounds(256, 4, 75, 23);
            btnOK.Click += delegate { SaveView(); };
            Button btnCancel = new Button();
            btnCancel.Text = "Cancel";
            btnCancel.DialogResult = DialogResult.Cancel;
            btnCancel.SetBounds(337, 4, 75, 23);
            panelButtons.Controls.AddRange(new Control[] { btnOK, btnCancel });
            this.Controls.Add(gridFields);
            this.Controls.Add(panelButtons);
            this.CancelButton = btnCancel;
        }

        private void SaveView()
        {
            // Commits a cell still being edited so its text is read.
            gridFields.EndEdit();
            for (int i = 0; i < m_oView.Fields.Count; i++)
            {
                ViewField field = (ViewField)m_oView.Fields[i];
                field.Filters = new ArrayList();
                // An empty cell reads as an empty string and clears the field's filters. Parts are
                // trimmed and blank ones dropped, so "= 5;; > 3 " gives "= 5" and "> 3".
                foreach (string filter in Convert.ToString(gridFields.Rows[i].Cells[1].Value).Split(';'))
                {
                    if (filter.Trim().Length > 0)
                        field.Filters.Add(filter.Trim());
                }
            }
            // The dialog returns OK only after the view was stored.
            m_oDataAccess.UpdateView(m_oView);
            this.DialogResult = DialogResult.OK;
        }
    }
}
