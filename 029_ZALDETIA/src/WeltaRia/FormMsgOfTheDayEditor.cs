/*
 * Lists every stored message of the day and lets the user add, edit, delete and preview them, each
 * change going straight to the remote database. The constructor loads the messages with their
 * application associations into m_alMsgOfTheDay. LoadMsgOfTheDay rebuilds the list view from that
 * list after each change, keeping each message object in its row's Tag. Add and edit both open
 * FormMsgOfTheDayAddOrEdit on a message object and act only when it returns OK. Any change sets
 * m_bDirty, and closing the form then calls UpdateLastMsgOfTheDayUpdated once.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.MessageOfTheDay;

namespace WeltaRia
{
    public partial class FormMsgOfTheDayEditor : Form
    {
        //Members
        private bool m_bDirty;
        private const string HELP_FILE_NAME = "CalnoVio.chm";
        private const string HELP_FILE_TOPIC = "CalnoVio/Intro_to_CalnoVio/Introduction_to_CalnoVio.htm";
        private clsApplicationObject m_AO;
        /// <summary>
        /// In-memory list of the messages; add and delete update it alongside the database so the
        /// view can be rebuilt without reloading.
        /// </summary>
        private clsMessageOfTheDayList m_alMsgOfTheDay;

        //Constructor
        public FormMsgOfTheDayEditor(clsApplicationObject AO)
        {
            InitializeComponent();

            // Setup context-sensitive help
            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;            
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            // Starts clean; only AddMessage, EditMessage and DeleteMessage set it.
            m_bDirty = false;
            m_AO = AO;
            if (m_AO.AppConfig.ApplicationIconActual != null)
                this.Icon = m_AO.AppConfig.ApplicationIconActual;

            //Load the Message of the Day
            m_alMsgOfTheDay = m_AO.RemoteDataAccessSQL.GetAllMessageOfTheDay();
            // Fills in the application associations of the messages just loaded, so edits start
            // from the stored links.
            m_AO.RemoteDataAccessSQL.GetMessageOfTheDayToApplications(m_alMsgOfTheDay);
            // The priority column is removed before loading, so each row has four columns
            // (created, last updated, title, contents), matching the subitems added in
            // LoadMsgOfTheDay.
            lvMessages.Columns.Remove(colPriority);
            LoadMsgOfTheDay();
        }

        #region Private methods
        /// <summary>
        /// Loads the Message of the Day from the system array to the list box
        /// </summary>
        private void LoadMsgOfTheDay()
        {
            //Load the Message of the Day
            if (m_alMsgOfTheDay == null)
                return;

            // Rebuilds from scratch on each call, so the rows always match m_alMsgOfTheDay.
            lvMessages.Items.Clear();

            for (int n = 0; n < m_alMsgOfTheDay.Count; n++)
            {
                clsMessageOfTheDay message = (clsMessageOfTheDay)m_alMsgOfTheDay[n];

                ListViewItem itmLV = new ListViewItem();
                // The row keeps the message object so edit and delete can reach it directly.
                itmLV.Tag = message;
                itmLV.Text = message.DateCreated.ToString();
                itmLV.SubItems.Add(message.LastUpdated.ToString());
                itmLV.SubItems.Add(message.Title.ToString());
                itmLV.SubItems.Add(message.Contents.ToString());

                lvMessages.Items.Add(itmLV);
            }
        }

        /// <summary>
        /// Deletes the message of the day from the database
        /// </summary>
        /// <param name="ID">The ID of the message</param>
        private void DeleteMessage(Guid ID)
        {            
            m_AO.RemoteDataAccessSQL.DeleteMessageOfTheDay(ID);
            // Each database change marks the form dirty so CloseForm records an update on close.
            m_bDirty = true;
        }

        /// <summary>
        /// Edits the message of the day in the database
        /// </summary>
        /// <param name="message">The message to update in the database</param>
        private void EditMessage(clsMessageOfTheDay message)
        {
            // A null message is ignored and leaves the dirty flag unchanged.
            if (message != null)
            {
                m_AO.RemoteDataAccessSQL.AddEditMessageOfTheDay(message);
                m_bDirty = true;
            }
        }

        /// <summary>
        /// Adds the new message of the day to the database
        /// </summary>
        /// <param name="message">The message to add to the database</param>
        private void AddMessage(clsMessageOfTheDay message)
        {
            if (message != null)
            {
                m_AO.RemoteDataAccessSQL.AddEditMessageOfTheDay(message);
                m_bDirty = true;
            }
        }

        /// <summary>
        /// Updates the last of the message of the day
        /// </summary>
        private void UpdateLastMsgOfTheDayUpdated()
        {
            m_AO.RemoteDataAccessSQL.UpdateLastMsgOfTheDayUpdated();
        }
        #endregion

        #region Event handlers
        private void btnAdd_Click(object sender, EventArgs e)
        {
            clsMessageOfTheDay message = new clsMessageOfTheDay();

            FormMsgOfTheDayAddOrEdit frmEditor = new FormMsgOfTheDayAddOrEdit(m_AO, message, false);
            frmEditor.Icon = this.Icon;
            frmEditor.ShowDialog();

            if (frmEditor.DialogResult == DialogResult.OK)
            {
                // The ID is assigned only after OK; associations the dialog stored under
                // Guid.Empty are moved to the new ID so they point at this message.
                message.ID = Guid.NewGuid();
                if (message.MessagesToApplications.ContainsKey(Guid.Empty))
                {
                    Dictionary<Guid, string> appValue = message.MessagesToApplications[Guid.Empty];
                    message.MessagesToApplications.Remove(Guid.Empty);
                    message.MessagesToApplications.Add(message.ID, appValue);
                }

                // Added to the local list, then saved to the database, then the view is rebuilt.
                m_alMsgOfTheDay.Add(message);
                AddMessage(message);  
                LoadMsgOfTheDay();
            }
        }

        private void btnEdit_Click(object sender, EventArgs e)
        {
            EditSelectedItem();
        }

        private void EditSelectedItem()
        {
            // Only the first selected row is edited.
            if (lvMessages.SelectedItems.Count == 0)
                return;

            ListViewItem itmLV = lvMessages.SelectedItems[0];
            if (itmLV != null)
            {
                clsMessageOfTheDay message = (clsMessageOfTheDay)itmLV.Tag;
                FormMsgOfTheDayAddOrEdit frmEditor = new FormMsgOfTheDayAddOrEdit(m_AO, message, true);
                frmEditor.Icon = this.Icon;
                frmEditor.ShowDialog();

                // The dialog has already written its changes into the row's message object, so
                // saving that object and rebuilding the view is enough; on cancel nothing is
                // written.
                if (frmEditor.DialogResult == DialogResult.OK)
                {
                    EditMessage(message);

                    LoadMsgOfTheDay();
                }                
            }
        }

        private void btnDelete_Click(object sender, EventArgs e)
        {
            if (lvMessages.SelectedItems.Count == 0)
                return;

            ListViewItem itmLV = lvMessages.SelectedItems[0];
            if (itmLV != null)
            {
                // Matching by ID removes only the first message with that ID, from both the local
                // list and the database.
                Guid ID = ((clsMessageOfTheDay)itmLV.Tag).ID;

                for (int i = 0; i < m_alMsgOfTheDay.Count; i++)
                {
                    clsMessageOfTheDay msg = (clsMessageOfTheDay)m_alMsgOfTheDay[i];
                    if (msg.ID == ID)
                    {
                        m_alMsgOfTheDay.RemoveAt(i);
                        DeleteMessage(msg.ID);

                        LoadMsgOfTheDay();

                        break;
                    }
                }
            }
        }

        private void btnPreview_Click(object sender, EventArgs e)
        {
            FormMessageOfTheDay frmMOTD = new FormMessageOfTheDay();
            bool bHasMessage = false;

            // Preview passes an empty list and the application type's name, and shows the window
            // only if Initialize reports a message to display.
            frmMOTD.Initialize(m_AO, this.Icon, new List<Guid>(), ((ApplicationTypes)ApplicationTypes.ePMPlusUI).ToString(), true, out bHasMessage);
            if(bHasMessage)
                frmMOTD.ShowDialog();
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // Close raises FormClosing, which runs CloseForm; closing the window any other way
            // goes the same route.
            this.Close();
        }

        private void listView1_DoubleClick(object sender, EventArgs e)
        {
            EditSelectedItem();
        }

        private void FormMsgOfTheDayEditor_FormClosing(object sender, FormClosingEventArgs e)
        {
            CloseForm();            
        }

        /// <summary>
        /// Updates the last message of the day update if anything was changed.
        /// </summary>        
        private void CloseForm()
        {
            // The update runs only when something changed, and the flag is then cleared so a
            // repeated closing event does not run it again.
            if (m_bDirty)
            {
                UpdateLastMsgOfTheDayUpdated();
                m_bDirty = false;
            }
        }
        #endregion

    }
}
