// FormViewNotifications, used by WorkflowHelper's notification and preview views, its texts held in its resources:
// lists the effects a task change has on the quote's other tasks (task, change, old and new date). The user may remove
// effects; accepting hands the ones left to Accept. Read-only (a preview) only shows them.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.WorkflowProject
{
    public class FormViewNotifications : Form
    {
        private readonly ListView lvNotifications = new ListView();
        private readonly QuoteWFInfo m_oQuote;
        private readonly clsApplicationObject m_oAppObject;

        public event NotificationActionHandler Accept;

        public FormViewNotifications(QuoteWFInfo quote, NotificationList notifications, bool readOnly, clsApplicationObject appObject)
        {
            m_oQuote = quote;
            m_oAppObject = appObject;
            RemovedNotifications = new List<Notification>();

            Text = readOnly ? WorkflowProjectResource.Strings.Preview : WorkflowProjectResource.Strings.TaskChange;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(560, 320);

            lvNotifications.SetBounds(10, 10, 540, 265);
            lvNotifications.View = View.Details;
            lvNotifications.FullRowSelect = true;
            lvNotifications.Columns.Add("Task", 180);
            lvNotifications.Columns.Add("Change", 160);
            lvNotifications.Columns.Add("From", 95);
            lvNotifications.Columns.Add("To", 95);
            foreach (Notification note in notifications)
            {
                ListViewItem item = new ListViewItem(new string[] { note.TaskName, note.ActionString,
                    note.OldDate.ToShortDateString(), note.TargetDate.ToShortDateString() });
                item.Tag = note;
                lvNotifications.Items.Add(item);
            }
            Controls.Add(lvNotifications);

            if (readOnly)
            {
                Button btnClose = new Button { Text = WorkflowProjectResource.Strings.Close, DialogResult = DialogResult.Cancel };
                btnClose.SetBounds(475, 285, 75, 25);
                Controls.Add(btnClose);
                CancelButton = btnClose;
            }
            else
            {
                Button btnRemove = new Button { Text = "Remove" };
                btnRemove.SetBounds(10, 285, 75, 25);
                btnRemove.Click += btnRemove_Click;
                Button btnAccept = new Button { Text = "OK" };
                btnAccept.SetBounds(390, 285, 75, 25);
                btnAccept.Click += btnAccept_Click;
                Button btnCancel = new Button { Text = WorkflowProjectResource.Strings.Cancel, DialogResult = DialogResult.Cancel };
                btnCancel.SetBounds(475, 285, 75, 25);
                Controls.AddRange(new Control[] { btnRemove, btnAccept, btnCancel });
                CancelButton = btnCancel;
            }
        }

        /// <summary>The notifications the user removed from the list.</summary>
        public List<Notification> RemovedNotifications { get; private set; }

        private void btnRemove_Click(object sender, EventArgs e)
        {
            foreach (ListViewItem item in lvNotifications.SelectedItems)
            {
                RemovedNotifications.Add((Notification)item.Tag);
                lvNotifications.Items.Remove(item);
            }
        }

        private void btnAccept_Click(object sender, EventArgs e)
        {
            NotificationList remaining = new NotificationList();
            foreach (ListViewItem item in lvNotifications.Items)
                remaining.Add((Notification)item.Tag);
            if (Accept != null)
                Accept(m_oQuote, remaining, m_oAppObject);
            DialogResult = DialogResult.OK;
        }
    }
}
