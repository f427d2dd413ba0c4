/*
 * Hosts the admin list of client groupings, with add, copy, edit and delete, plus XML export and
 * import of clients, grouping hierarchies and groupings, either through local files or through an
 * FTP dialog. The constructors choose the data source. Normal mode uses
 * m_oAppObject.RemoteDataAccessSQL. PK mode (m_bForPK) lists and deletes through the public
 * delegate fields and hands the other handlers to FormEditClientGrouping. Dialogs, deletes and
 * completed imports end in refreshCustomClientList, which rebuilds the rows whose Tags hold the
 * grouping Guids. FTP work runs on a worker thread that Invokes the export or import on the UI
 * thread, and m_FTPProcessForm is shared by both threads.
 */
using System;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using System.Xml;
using System.Collections.Generic;
using System.Text.RegularExpressions;
using ZALDETIA.Errorhandler;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;
using ZALDETIA.IDataAccess;
using ZALDETIA.User;
using WeltaRia.ProgrammingPoints;
using WeltaRia.WebCommon;

namespace ZALDETIA.AdministrativeUI
{
    public partial class CtrlClientGroupingManagement : UserControl
    {
        #region Attributes and Properties
        /// <summary>
        /// Holds configuration, data access and the current user. The first constructor builds it,
        /// and the other constructors receive it from the caller.
        /// </summary>
        private clsApplicationObject m_oAppObject;
        /// <summary>
        /// When true, the list shows the ID column, list and delete go through the PK delegate
        /// fields instead of RemoteDataAccessSQL, and the import/export drop-down is hidden.
        /// </summary>
        private bool m_bForPK;
        /// <summary>
        /// Only passed on to FormEditClientGrouping. The delegate-taking constructor never sets it,
        /// so there it keeps its default of false.
        /// </summary>
        private bool m_bFromCMT;
        /// <summary>
        /// Index of the column last clicked for sorting. It starts at 0, so a first click on column
        /// 0 takes the same-column branch in lvwGroupings_ColumnClick.
        /// </summary>
        private int m_iCol;
        /// <summary>
        /// Current sort direction for m_iCol. It starts as SortOrder.None, which the toggle treats
        /// like Descending, so the next click turns it into Ascending.
        /// </summary>
        private SortOrder m_eSortOrder;
        /// <summary>
        /// Filled by the out parameters of UserHasNewRecordsToView and handed unchanged to
        /// FormClientGroupingHistory.
        /// </summary>
        private int iLastChngRecordViewed, iTotalNumberOfChanges, iLatestChange;
        /// <summary>
        /// The FTP dialog of the current transfer, created anew for each upload or download. The
        /// worker thread reads it, and so do the export and import methods. Those methods check it
        /// for null because the local-file paths never create it.
        /// </summary>
        private FormFTPUploadDownloadFile m_FTPProcessForm;
        /// <summary>
        /// Only passed to FormEditClientGrouping. It stays null unless the host sets it through
        /// ProgrammingPoints.
        /// </summary>
        private AProgrammingPoints m_oProgrammingPoints;

        /// <summary>
        /// Icon of the hosting form, given to each dialog this control opens. It is null while the
        /// control has no parent form, for example during construction.
        /// </summary>
        private System.Drawing.Icon Icon
        {
            get
            {
                if (ParentForm == null)
                    return null;

                return ParentForm.Icon;
            }
        }

        #endregion Attributes and Properties

        #region Constructors
        /// <summary>
        /// Builds its own clsApplicationObject from the given parts and runs in non-PK mode. The
        /// delegate fields set to null below are therefore never invoked by the list or delete
        /// code.
        /// </summary>
        public CtrlClientGroupingManagement(clsApplicationConfiguration appConfig, ARemoteDataAccessSQL remoteDataAccessSQL, clsUser user)
        {
            m_oAppObject = new clsApplicationObject(true);
            m_oAppObject.AppConfig = appConfig;
            m_oAppObject.RemoteDataAccessSQL = remoteDataAccessSQL;
            m_oAppObject.User = user;

            // Must run before InitData, which reads and changes the designer-created list and menu
            // items.
            InitializeComponent ();
            m_bForPK = false;	//<-- this is not used by Uploader, so just set it to false
            m_bFromCMT = true;	//<-- this is not used by Uploader, so just set it to true

            // Cleared explicitly so that FormEditClientGrouping receives null PK handlers in this
            // mode.
            GetAllPKClientGroupings = null;
            SavePKClientGrouping = null;
            GetAllPKClientGroupingTypes = null;
            GetPKClientGrouping = null;
            DeletePKClientGrouping = null;
            DoesPKClientGroupingExist = null;
            InitData();
        }

        /// <summary>
        /// Non-PK mode on a caller-supplied application object. It chains to the full constructor
        /// with every handler null.
        /// </summary>
        public CtrlClientGroupingManagement(clsApplicationObject appObj)
            : this(appObj, false, null, null, null, null, null, null)
        {
        }
        
        /// <summary>
        /// With forPK true the caller must supply the handlers. refreshCustomClientList and
        /// DeletePKClientGrouping's caller invoke GetAllPKClientGroupings and
        /// DeletePKClientGrouping with no null check, and the other four handlers go to
        /// FormEditClientGrouping.
        /// </summary>
        public CtrlClientGroupingManagement(clsApplicationObject appObj, bool forPK, GetAllPKClientGroupingsHandler getAllHandler, GetAllPKClientGroupingTypesHandler typesHandler,
            GetPKClientGroupingHandler loadHandler, SavePKClientGroupingHandler saveHandler, DeletePKClientGroupingHandler deleteHandler, DoesPKClientGroupingExistHandler PKClientGroupingExistHandler)
        {
            m_oAppObject = appObj;

            InitializeComponent ();
            m_bForPK = forPK;

            GetAllPKClientGroupings = getAllHandler;
            SavePKClientGrouping = saveHandler;
            GetAllPKClientGroupingTypes = typesHandler;
            GetPKClientGrouping = loadHandler;
            DeletePKClientGrouping = deleteHandler;
            DoesPKClientGroupingExist = PKClientGroupingExistHandler;
            // InitData runs last so the handlers are already assigned when refreshCustomClientList
            // may call GetAllPKClientGroupings.
            InitData();
        }

        /// <summary>
        /// Read each time an edit form opens, so a value set after construction applies to the next
        /// dialog.
        /// </summary>
        public AProgrammingPoints ProgrammingPoints
        {
            get { return m_oProgrammingPoints; }

            set { m_oProgrammingPoints = value; }
        }
        
        #endregion Constructors

        #region Private Methods
        /// <summary>
        /// Called once from each constructor. It sets the caption, loads the list, decides which
        /// import/export menu items show, and may ask the user about unseen grouping changes.
        /// </summary>
        private void InitData()
        {
            // Text is also used as the caption of the later message boxes in this control.
            this.Text = string.Format(AdministrativeUIresources.Strings.ClientGroupingManagementFormTitle, m_oAppObject.AppConfig.SystemNameClientSingular);

            // Copy, edit and delete need a selected row, so they start disabled until
            // lvwGroupings_SelectedIndexChanged sees one.
            toolStripButtonCopyGrouping.Enabled = false;
            toolStripButtonEditGrouping.Enabled = false;
            toolStripButtonDeleteGrouping.Enabled = false;
            // The list is still empty when this runs from a constructor, so this block loads it
            // here.
            if (lvwGroupings.Items.Count == 0)
            {
                refreshCustomClientList();
                foreach (ColumnHeader ch in lvwGroupings.Columns)
                {
                    if (ch.Text == "Type")
                    {
                        // Width -2 makes WinForms size the column to its header, and for the last
                        // column fill the remaining width. The match is on the header's resource
                        // text, so a different text leaves the width unchanged.
                        ch.Width = -2;
                        break;
                    }
                }
            }

            // With no distributor name configured, this install can import from a distributor but
            // not export to vendors. With a name configured, it is the reverse.
            if (string.IsNullOrEmpty(m_oAppObject.AppConfig.DistributorNameForClientExport))
            {
                exportToVendorsToolStripMenuItem.Visible = false;
                importFromADistributorToolStripMenuItem.Visible = true;
            }
            else
            {
                exportToVendorsToolStripMenuItem.Visible = true;
                importFromADistributorToolStripMenuItem.Visible = false;
            }

            // The FTP entries of both submenus follow this single setting, independent of the
            // distributor choice above.
            if (m_oAppObject.AppConfig.UseVendorExportHierarchicalCustomGroups)
            {
                uploadToFTPServerToolStripMenuItem.Visible = true;
                downloadFromFTPServerToolStripMenuItem.Visible = true;
            }
            else
            {
                uploadToFTPServerToolStripMenuItem.Visible = false;
                downloadFromFTPServerToolStripMenuItem.Visible = false;
            }

            // The permission checks come after the configuration checks because they can only hide
            // an item, never show it again.
            if (!m_oAppObject.User.ValidateSecurity("ExportClientsToVendors"))
            {
                exportToVendorsToolStripMenuItem.Visible = false;
            }

            if (!m_oAppObject.User.ValidateSecurity("ImportClientsFromDistributors"))
            {
                importFromADistributorToolStripMenuItem.Visible = false;
            }

            // PK mode hides the whole import/export drop-down, whatever the checks above decided.
            if (m_bForPK)
            {
                cboImportExport.Visible = false;
                toolStripSeparatorImportExport.Visible = false;
            }

            // Start Reporting View Change History project

            if (m_oAppObject.User.ValidateSecurity("ReceiveClientGroupingChangeAlerts"))
            {                
                // The view-history button and its separator show for any user with the alert
                // permission.
                toolStripButtonViewChngHistory.Visible = true;
                toolStripViewChngHistory.Visible = true;

                // The prompt needs remote data access. Without it the button still shows, but no
                // check for new records is made here.
                if (m_oAppObject.RemoteDataAccessSQL != null)
                {
                    // The out values are kept in fields, so the prompt's history form uses the
                    // same counters the query returned.
                    if (m_oAppObject.RemoteDataAccessSQL.UserHasNewRecordsToView(m_oAppObject.User.UserID,
                                out iLastChngRecordViewed, out iTotalNumberOfChanges, out iLatestChange))
                    {
                        string messageBoxText = string.Format(AdministrativeUIresources.Strings.ClientGroupingChangeMessageBoxText, m_oAppObject.AppConfig.SystemNameClientPlural.ToLower());
                        string caption = AdministrativeUIresources.Strings.ClientGroupingChangeMessageBoxCaption;

                        // Answering No skips the history form. The button handler reloads the
                        // counters itself before opening the form later.
                        if (MessageBox.Show(this, messageBoxText, caption,
                            MessageBoxButtons.YesNo).Equals(System.Windows.Forms.DialogResult.Yes))

                        {
                            FormClientGroupingHistory oFormClientGroupHistory = new FormClientGroupingHistory(Icon, m_oAppObject, iLastChngRecordViewed,
                                                                                iTotalNumberOfChanges, iLatestChange);

                            // Opened without an owner, unlike the other dialogs in this control.
                            oFormClientGroupHistory.ShowDialog();
                        }
                    }
                }
            }

            // End Reporting View Change History project
        }

        /// <summary>
        /// Enables the three selection buttons exactly when at least one row is selected. It acts
        /// only when the sender's runtime type name is exactly ListView.
        /// </summary>
        private void lvwGroupings_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (sender.GetType().Name == "ListView")
            {
                bool bSelected = false;
                if (((ListView)sender).SelectedItems.Count > 0)
                {
                    bSelected = true;
                }
                toolStripButtonCopyGrouping.Enabled = bSelected;
                toolStripButtonEditGrouping.Enabled = bSelected;
                toolStripButtonDeleteGrouping.Enabled = bSelected;

                // Start Reporting View Change History project
                if (m_oAppObject.User.ValidateSecurity("ReceiveClientGroupingChangeAlerts"))
                {
                    // Reapplies the history button visibility on each selection change for users
                    // with the alert permission.
                    toolStripButtonViewChngHistory.Visible = true;
                    toolStripViewChngHistory.Visible = true;
                }
                // End Reporting View Change History project
            }
        }

        /// <summary>
        /// Clicking a new column sorts it ascending, and clicking the same column again flips the
        /// order. Example: clicking column 1 gives (1, Ascending), again gives Descending, a third
        /// time Ascending, then clicking column 0 gives (0, Ascending).
        /// </summary>
        private void lvwGroupings_ColumnClick(object sender, ColumnClickEventArgs e)
        {
            if (e.Column != m_iCol)
            {
                m_iCol = e.Column;
                m_eSortOrder = SortOrder.Ascending;
            }
            else if (m_eSortOrder == SortOrder.Ascending)
            {
                m_eSortOrder = SortOrder.Descending;
            }
            else
            {
                m_eSortOrder = SortOrder.Ascending;
            }
            // Assigning a new sorter makes the ListView re-sort its items at once.
            lvwGroupings.ListViewItemSorter = new ListViewItemComparer(e.Column, m_eSortOrder, e.Column.GetType());
        }

        /// <summary>
        /// Does the same as the edit button, including the check that a tagged row is selected.
        /// </summary>
        private void lvwGroupings_DoubleClick(object sender, EventArgs e)
        {
            EditCustomGroup();
        }

        /// <summary>
        /// Reloads all groupings from the PK delegate or from RemoteDataAccessSQL, orders them and
        /// rebuilds the rows. Adds, copies, edits, deletes and completed imports all end here.
        /// </summary>
        private void refreshCustomClientList()
        {
            ClientGroupingForAdminList list;
            if (m_bForPK)
            {
                // In PK mode the handler must be set, since it is called without a null check.
                list = GetAllPKClientGroupings();
            }
            else
            {
                list = m_oAppObject.RemoteDataAccessSQL.GetAllClientGroupings(false, false, false, -1);

                // Over a copy of the columns: under Mono the collection refuses a removal while it is enumerated.
                foreach (ColumnHeader ch in lvwGroupings.Columns.Cast<ColumnHeader>().ToList())
                {
                    // Outside PK mode the ID column is removed by its header text, so rows carry
                    // only name and type. Once it is gone, later refreshes find nothing to remove.
                    if (ch.Text == "ID")
                    {
                        lvwGroupings.Columns.Remove(ch);
                    }
                }
            }

            // Orders by GroupType, then by GroupBackendName within one type. A grouping whose type
            // is null sorts before any typed one. Example: types (null, "B", "A") come out null,
            // A, B, and two type-A rows named "y" and "x" come out x, y.
            list.Sort((x, y) =>
            {
                if (x.GroupType != y.GroupType)
                {
                    return x.GroupType == null ? -1 : x.GroupType.CompareTo(y.GroupType);
                }
                else
                {
                    return x.GroupBackendName.CompareTo(y.GroupBackendName);
                }
            });

            // BeginUpdate and EndUpdate keep the ListView from repainting after each added row.
            lvwGroupings.BeginUpdate();
            lvwGroupings.Items.Clear();
            foreach (ClientGroupingForAdmin cg in list)
            {
                ListViewItem lvi;
                if (m_bForPK)
                {
                    // PK mode fills three columns with the PK ID first. Otherwise only two are
                    // filled, matching the columns left after the ID header was removed.
                    lvi = new ListViewItem(new string[] { cg.PKClientGroupID.ToString(), cg.GroupBackendName, cg.GroupType });
                }
                else
                {
                    lvi = new ListViewItem(new string[] { cg.GroupBackendName, cg.GroupType });
                }
                // The Tag holds the grouping ID, which the copy, edit and delete actions unbox as
                // a Guid. It is shown in no column.
                lvi.Tag = cg.ClientGroupingID;
                lvwGroupings.Items.Add(lvi);
            }
            lvwGroupings.EndUpdate();

            // The rebuilt rows are all unselected, so the selection buttons switch off until the
            // user picks a row again.
            if (lvwGroupings.SelectedItems.Count == 0)
            {
                toolStripButtonCopyGrouping.Enabled = false;
                toolStripButtonEditGrouping.Enabled = false;
                toolStripButtonDeleteGrouping.Enabled = false;
            }
        }

        /// <summary>
        /// Deletes the selected grouping after a Yes/No confirmation, then reloads the list. The
        /// click handler has already checked that a row with a Tag is selected.
        /// </summary>
        private void DeleteCustomGroup()
        {
            // The prompt names the row by the text of its first column.
            string groupName = lvwGroupings.SelectedItems[0].Text;
            if (MessageBox.Show(this, string.Format(AdministrativeUIresources.Strings.DeleteCustomGroupConf, groupName), AdministrativeUIresources.Strings.DeleteGroup, MessageBoxButtons.YesNo) == DialogResult.Yes)
            {
                Guid groupID = (Guid)lvwGroupings.SelectedItems[0].Tag;
                if (m_bForPK)
                {
                    // PK mode hands the whole delete to the caller's handler.
                    DeletePKClientGrouping(groupID);
                }
                else
                {
                    // Delete the mappings of clients and custom groupings.
                    m_oAppObject.RemoteDataAccessSQL.DeleteClientToCustomGroup(groupID);
                    // Delete all the grouping to grouping mappings.
                    m_oAppObject.RemoteDataAccessSQL.DeleteClientGroupingToCustomGroup(groupID);
                    // The grouping itself is removed only after its client mappings and
                    // grouping-to-grouping mappings have been deleted.
                    m_oAppObject.RemoteDataAccessSQL.DeleteCustomClientGroup(groupID);

                    // Records the current user as last updater for this grouping ID.
                    m_oAppObject.RemoteDataAccessSQL.UpdateUserLastUpdatedForClientGrouping(groupID);
    
                }
                // Reloads only when the user confirmed. A No leaves the list as it was.
                refreshCustomClientList();
            }
        }

        /// <summary>
        /// Opens the edit form for the selected row. It does nothing when no row is selected or the
        /// row's Tag is null.
        /// </summary>
        private void EditCustomGroup()
        {
            if (lvwGroupings.SelectedItems.Count > 0 && lvwGroupings.SelectedItems[0].Tag != null)
            {
                Guid groupID = (Guid)lvwGroupings.SelectedItems[0].Tag;
                LaunchEditForm(groupID, FormActions.Edit, string.Format(AdministrativeUIresources.Strings.EditClientGrouping, m_oAppObject.AppConfig.SystemNameClientSingular));
            }
        }

        private void toolStripButtonAddGrouping_Click(object sender, EventArgs e)
        {
            // Add passes Guid.Empty because there is no existing grouping to load.
            LaunchEditForm(Guid.Empty, FormActions.Add, string.Format(AdministrativeUIresources.Strings.NewClientGrouping, m_oAppObject.AppConfig.SystemNameClientSingular));
        }

        private void toolStripButtonCopyGrouping_Click(object sender, EventArgs e)
        {
            if (lvwGroupings.SelectedItems.Count > 0 && lvwGroupings.SelectedItems[0].Tag != null)
            {
                Guid groupID = (Guid)lvwGroupings.SelectedItems[0].Tag;
                // Copy loads the selected grouping but uses the new-grouping title, so the form
                // starts from an existing grouping while being titled as a new one.
                LaunchEditForm(groupID, FormActions.Copy, string.Format(AdministrativeUIresources.Strings.NewClientGrouping, m_oAppObject.AppConfig.SystemNameClientSingular));
            }
        }

        private void toolStripButtonEditGrouping_Click(object sender, EventArgs e)
        {
            EditCustomGroup();
        }

        /// <summary>
        /// Opens FormEditClientGrouping modally with this control's mode, PK handlers, flags and
        /// programming points. It reloads the list after the dialog closes, whatever the dialog's
        /// result.
        /// </summary>
        private void LaunchEditForm(Guid groupID, FormActions action, string title)
        {
            FormEditClientGrouping formEditCustom = new FormEditClientGrouping(m_oAppObject, groupID, action, m_bForPK,
                GetAllPKClientGroupingTypes, GetPKClientGrouping, SavePKClientGrouping, DoesPKClientGroupingExist,m_bFromCMT ,m_oProgrammingPoints);
            // Icon and title are set after construction but before ShowDialog, so they are in
            // place when the dialog appears.
            formEditCustom.Icon = Icon;
            formEditCustom.Text = title;
            formEditCustom.ShowDialog(this);
            refreshCustomClientList();

            // Start Reporting View Change History project
            if (m_oAppObject.User.ValidateSecurity("ReceiveClientGroupingChangeAlerts"))
            {
                // Same visibility rule as in InitData, reapplied after the dialog closes.
                toolStripButtonViewChngHistory.Visible = true;
                toolStripViewChngHistory.Visible = true;
            }
            // End Reporting View Change History project
        }        

        /// <summary>
        /// Guards DeleteCustomGroup, which reads SelectedItems[0] and unboxes its Tag without
        /// checks of its own.
        /// </summary>
        private void toolStripButtonDeleteGrouping_Click(object sender, EventArgs e)
        {
            if (lvwGroupings.SelectedItems.Count > 0 && lvwGroupings.SelectedItems[0].Tag != null)
            {
                DeleteCustomGroup();
            }
        }

        /// <summary>
        /// Writes a full export of every client, every grouping hierarchy and every grouping to
        /// fileLocation. When exportToFTPServer is true, the file also gets FTPVersion and the
        /// running version text, and the versions are copied to the FTP form if one exists. IO
        /// errors show their message, and other errors go to ErrorHandler.
        /// </summary>
        private void ExportHierarchyXMLFile(string fileLocation, bool exportToFTPServer, int FTPVersion)
        {
            try
            {
                // The wait cursor is reset in the finally block on every path, including errors.
                Cursor.Current = Cursors.WaitCursor;

                string filePath = fileLocation;
               
                XmlWriterSettings oWriterSettings = new XmlWriterSettings();
                oWriterSettings.Indent = true;
                oWriterSettings.ConformanceLevel = ConformanceLevel.Auto;
                using (XmlWriter xmlWriter = XmlWriter.Create(filePath, oWriterSettings))
                {
                    // Root element. The import reads its direct children by name, so their order
                    // in the file does not matter.
                    xmlWriter.WriteStartElement("ClientGroupingExport");
                    // FullExport True marks a distributor file, which ImportHierarchyXMLFile
                    // accepts only on the distributor path.
                    xmlWriter.WriteElementString("FullExport", "True");
                    xmlWriter.WriteElementString("DistributorBackendName", m_oAppObject.AppConfig.DistributorNameForClientExport);
                    if (exportToFTPServer)
                    {
                        // Built as "V{version at index 0} - CV{version at index 1}", the same
                        // format the FTP import compares with CompareVersionText.
                        string cVersion = string.Format("V{0} - CV{1}", m_oAppObject.ApplicationVersions[0].Version.ToString(), m_oAppObject.ApplicationVersions[1].Version.ToString());
                        xmlWriter.WriteElementString("FTPVersion", FTPVersion.ToString());
                        xmlWriter.WriteElementString("ApplicationandCustomVersion", cVersion);
                        if (m_FTPProcessForm != null)
                        {
                            m_FTPProcessForm.ApplicationVersion = m_oAppObject.ApplicationVersions[0].Version.ToString();
                            m_FTPProcessForm.CustomVersion = m_oAppObject.ApplicationVersions[1].Version.ToString();
                        }
                    }
                    xmlWriter.WriteStartElement("Clients");


                    // A row with a DBNull column omits that element, and the import then leaves
                    // the matching property unset.
                    using (DataSet clientsDS = m_oAppObject.RemoteDataAccessSQL.GetAllClients(true, ClientFilter.None, false))
                    {
                        foreach (DataRow dr in clientsDS.Tables[0].Rows)
                        {
                            xmlWriter.WriteStartElement("Client");
                            object value = dr["ClientID"];
                            if (value != DBNull.Value)
                            {
                                xmlWriter.WriteElementString("ClientID", value.ToString());
                            }
                            value = dr["ClientName"];
                            if (value != DBNull.Value)
                            {
                                xmlWriter.WriteElementString("ClientName", value.ToString());
                            }
                            value = dr["IntegrationID"];
                            if (value != DBNull.Value)
                            {
                                xmlWriter.WriteElementString("IntegrationID", value.ToString());
                            }
                            value = dr["IntegrationID2"];
                            if (value != DBNull.Value)
                            {
                                xmlWriter.WriteElementString("IntegrationID2", value.ToString());
                            }
                            value = dr["Status"];
                            if (value != DBNull.Value)
                            {
                                xmlWriter.WriteElementString("Status", value.ToString());
                            }
                            value = dr["BillName"];
                            if (value != DBNull.Value)
                            {
                                xmlWriter.WriteElementString("BillName", value.ToString());
                            }
                            xmlWriter.WriteEndElement();
                        }
                    }
                    xmlWriter.WriteEndElement();


                    // Hierarchy and grouping lists write their own XML. Nothing is written for an
                    // empty list, and the import then skips that section.
                    ClientGroupingHierarchyList hierarchies = m_oAppObject.RemoteDataAccessSQL.GetAllClientGroupingHierarchies();
                    if (hierarchies.Count != 0)
                    {
                        hierarchies.GetSerialization(xmlWriter);
                    }
                    hierarchies = null;

                    ClientGroupingForAdminList groupings = m_oAppObject.RemoteDataAccessSQL.GetAllClientGroupings(true, true, true, 0);
                    if (groupings.Count != 0)
                    {
                        groupings.GetSerialization(xmlWriter);
                    }
                    groupings = null;

                    xmlWriter.WriteEndElement();
                    xmlWriter.Flush();
                    xmlWriter.Close();
                }
                // With exportToFTPServer true no success box appears. That covers the FTP upload
                // and also the vendor local save, which passes true as well.
                if (!exportToFTPServer)
                {
                    MessageBox.Show(this, AdministrativeUIresources.Strings.ExportSuccess, Text, MessageBoxButtons.OK);
                }
            }
            catch (System.IO.IOException ioex)
            {
                MessageBox.Show(this, ioex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            catch (Exception error)
            {
                using (ErrorHandler errorHandler = new ErrorHandler(error))
                {
                    errorHandler.ShowDialog(this);
                }
            }
            finally
            {
                Cursor.Current = Cursors.Default;
            }
        }

        /// <summary>
        /// Plain import of a selection file picked from the local disk.
        /// </summary>
        private void importSelectGroupsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            DoImport(false);
        }

        /// <summary>
        /// Reads an export file and writes its clients, then hierarchies, then groupings through
        /// RemoteDataAccessSQL. The file's IDs are translated to the IDs the database returns, so
        /// later sections point at the stored rows. The first failed item stops the import with a
        /// message, and this method does not revert what earlier sections already sent. On success
        /// the list is reloaded and the result is reported.
        /// </summary>
        private void ImportHierarchyXMLFile(bool fromDistributor, string fileLocaton, bool isImportFromFTP)
        {
            try
            {
                Cursor.Current = Cursors.WaitCursor;

                XmlDocument xmlDoc = new XmlDocument();
                // A null XmlResolver stops Load from fetching external DTDs or entities that the
                // file references.
                xmlDoc.XmlResolver = null;
                xmlDoc.Load(fileLocaton);

                XmlNode clientNodes = null;
                XmlNode hierarchyNodes = null;
                XmlNode groupingNodes = null;

                bool fullExport = false;
                string distributor = null;
                int FTPVersion = -1;
                string appAndCusVersion = null;

                // Only direct children of the root are read. Unknown names are ignored, and a
                // repeated name keeps its last occurrence.
                foreach (XmlNode node in xmlDoc.DocumentElement.ChildNodes)
                {
                    switch (node.Name)
                    {
                        case "FullExport":
                            // Boolean.Parse accepts True or False in any letter case. Other text
                            // throws and ends in the ErrorHandler dialog.
                            fullExport = Boolean.Parse(node.InnerText);
                            break;
                        case "DistributorBackendName":
                            distributor = node.InnerText;
                            break;
                        case "Clients":
                            clientNodes = node;
                            break;
                        case "ClientGroupingHierarchies":
                            hierarchyNodes = node;
                            break;
                        case "ClientGroupings":
                            groupingNodes = node;
                            break;
                        case "FTPVersion":
                            // Stays -1 when the file has no FTPVersion element. Text that is not
                            // an integer throws into the ErrorHandler path.
                            FTPVersion = System.Convert.ToInt32(node.InnerText);
                            break;
                        case "ApplicationandCustomVersion":
                            appAndCusVersion = node.InnerText;
                            break;
                    }
                }

                // Warns once, about the first grouping whose GroupBackendName is over 100
                // characters. Cancel stops before anything is imported, and OK skips checking the
                // rest.
                if (groupingNodes != null)
                {
                    foreach (var child in groupingNodes.ChildNodes)
                    {
                        XmlNode nameNode = ((XmlNode)child).SelectSingleNode("GroupBackendName");
                        if (nameNode != null && nameNode.InnerText.Length > 100)
                        {
                            if (MessageBox.Show(this, "The name of your " + m_oAppObject.AppConfig.SystemNameClientSingular.ToLower()
                                + " grouping exceeds 100 characters and will be automatically shortened.  Do you wish to continue?",
                                    AdministrativeUIresources.Strings.Error, System.Windows.Forms.MessageBoxButtons.OKCancel) != System.Windows.Forms.DialogResult.OK)
                                return;
                            else
                                break;
                        }
                    }
                }
                // Refuses the file when its "V{app} - CV{custom}" version is higher than the running
                // one, comparing the numeric parts in order. This is checked before anything is
                // written. An FTP file must carry ApplicationandCustomVersion, because the value
                // is lowercased without a null check.
                if (isImportFromFTP)
                {
                    string cVersion = string.Format("V{0} - CV{1}", m_oAppObject.ApplicationVersions[0].Version.ToString(), m_oAppObject.ApplicationVersions[1].Version.ToString());
                    if (CompareVersionText(appAndCusVersion, cVersion) > 0)
                    {
                        MessageBox.Show(this, AdministrativeUIresources.Strings.Thisfilecannotbeimportedbecauseitwasbuiltforanapplicationversionhigherthantheapplicationversionyouarecurrentlyrunning, Text, MessageBoxButtons.OK);
                        return;
                    }
                }

                // A distributor import needs a full export that names its distributor. The plain
                // import refuses a file that has either one, so each kind of file loads only on
                // its own path. Example: FullExport False with no name passes only the plain path.
                if (fromDistributor)
                {
                    if (string.IsNullOrEmpty(distributor) || !fullExport)
                    {
                        MessageBox.Show(this, AdministrativeUIresources.Strings.NotAFullExportCannotImport, Text, MessageBoxButtons.OK);
                        return;
                    }
                }
                else if (!string.IsNullOrEmpty(distributor) | fullExport)
                {
                    MessageBox.Show(this, AdministrativeUIresources.Strings.FromDistributorCannotImport, Text, MessageBoxButtons.OK);
                    return;
                }
                // Plain imports keep -1. A distributor import registers the distributor first, and
                // every later import call uses the returned ID.
                int distributorID = -1;
                if (fromDistributor)
                {
                    distributorID = m_oAppObject.RemoteDataAccessSQL.ImportClientDistributor(distributor, FTPVersion, isImportFromFTP);
                }

                // Maps each ClientID from the file to the ID returned by ImportClients. Groupings
                // use it later to rewrite their client lists.
                Dictionary<Guid, Guid> mapCustomCMTConvertedClients = new Dictionary<Guid, Guid>();

                Guid[] actualIDs = null;

                if (clientNodes != null)
                {
                    ClientsList clients = new ClientsList();

                    // Each child of Clients is one client. Unknown child elements are ignored, and
                    // missing ones leave the property at its default.
                    foreach (XmlNode clientsNode in clientNodes.ChildNodes)
                    {
                        Clients client = new Clients();
                        foreach (XmlNode clientNode in clientsNode.ChildNodes)
                        {
                            switch (clientNode.Name)
                            {
                                case "ClientID":
                                    // new Guid throws on text that is not a GUID, which ends in
                                    // the ErrorHandler dialog.
                                    client.ClientID = new Guid(clientNode.InnerText);
                                    break;
                                case "ClientName":
                                    client.ClientName = clientNode.InnerText;
                                    break;
                                case "IntegrationID":
                                    client.IntegrationID = clientNode.InnerText;
                                    break;
                                case "IntegrationID2":
                                    client.IntegrationID2 = clientNode.InnerText;
                                    break;
                                case "BillName":
                                    client.BillName = clientNode.InnerText;
                                    break;
                                case "Status":
                                    client.Status = (StatusTypes)System.Convert.ToInt32(clientNode.InnerText);
                                    break;
                            }
                        }
                        clients.Add(client);
                    }

                    // The returned array is read by position, one ID per entry of clients in the
                    // same order. The last argument is true for partial imports.
                    actualIDs = m_oAppObject.RemoteDataAccessSQL.ImportClients(clients, distributorID, !fullExport);

                    for (int i = 0; i < actualIDs.Length; i++)
                    {
                        mapCustomCMTConvertedClients[clients[i].ClientID] = actualIDs[i];
                        // Guid.Empty marks a client the database could not import. The import
                        // stops at the first such client, before any hierarchy or grouping is
                        // sent.
                        if (actualIDs[i] == Guid.Empty)
                        {
                            string messageBoxText = AdministrativeUIresources.Strings.CannotImportRecreateClient;
                            MessageBox.Show(this, string.Format(messageBoxText, clients[i].ClientName, clients[i].IntegrationID, m_oAppObject.AppConfig.SystemNameClientSingular,
                                m_oAppObject.AppConfig.SystemNameClientSingular.ToLower()), Text);
                            return;
                        }
                    }
                }

                // Maps file hierarchy IDs to the IDs returned by the import, filled like the
                // client map, with 0 marking a failure.
                Dictionary<int, int> mapHierarchyIDs = new Dictionary<int, int>();

                if (hierarchyNodes != null)
                {
                    ClientGroupingHierarchyList hierarchies = new ClientGroupingHierarchyList();
                    hierarchies.LoadSerialization(hierarchyNodes);

                    int[] actualHierarchyIDs = m_oAppObject.RemoteDataAccessSQL.ImportClientGroupingHierarchies(hierarchies, distributorID, !fullExport);

                    for (int i = 0; i < actualHierarchyIDs.Length; i++)
                    {
                        mapHierarchyIDs[hierarchies[i].ID] = actualHierarchyIDs[i];
                        if (actualHierarchyIDs[i] == 0)
                        {
                            string messageBoxText = AdministrativeUIresources.Strings.CannotImportRecreateHierarchy;
                            MessageBox.Show(this, string.Format(messageBoxText, hierarchies[i].Name), Text);
                            return;
                        }
                    }
                }

                if (groupingNodes != null)
                {

                    ClientGroupingForAdminList groupings = new ClientGroupingForAdminList();
                    groupings.LoadSerialization(groupingNodes);

                    // The sorted list replaces the loaded one. Every later index, as in
                    // groupings[i] and groupingIDs[i], refers to this sorted order.
                    groupings = groupings.SortForImport();

                    foreach (ClientGroupingForAdmin grouping in groupings)
                    {
                        // A full export imports every grouping, whatever its stored selection
                        // flag.
                        if (fullExport)
                        {
                            grouping.SelectedForExport = true;
                        }

                        // Only selected groupings get their hierarchy references rewritten, and an
                        // ID missing from the map becomes 0. Example: with the map {5→12},
                        // HierarchyID 5 becomes 12 and 7 becomes 0, while 0 or a negative value is
                        // left alone.
                        if (grouping.SelectedForExport && grouping.HierarchyID > 0)
                        {
                            int val;
                            if (!mapHierarchyIDs.TryGetValue(grouping.HierarchyID, out val))
                            {
                                val = 0;
                            }
                            grouping.HierarchyID = val;
                        }
                        if (grouping.SelectedForExport && grouping.GroupHierarchyID > 0)
                        {
                            int val;
                            if (!mapHierarchyIDs.TryGetValue(grouping.GroupHierarchyID, out val))
                            {
                                val = 0;
                            }
                            grouping.GroupHierarchyID = val;
                        }

                        // Client IDs not found in this file's Clients section are dropped, and the
                        // HashSet removes duplicates. A file without a Clients section therefore
                        // leaves every grouping with no clients.
                        HashSet<Guid> groupingClientIDs = new HashSet<Guid>();

                        foreach (Guid guid in grouping.ClientIDs)
                        {
                            Guid newGuid;
                            if (mapCustomCMTConvertedClients.TryGetValue(guid, out newGuid))
                            {
                                groupingClientIDs.Add(newGuid);
                            }
                        }
                        grouping.ClientIDs = groupingClientIDs;
                    }

                    //Check if the grouping version chosen to be imported already exist
                    ClientGroupingForAdminList lUntickedClientGrouping = CheckExistingVersions(groupings);

                    // Groupings whose Version already exists are deselected rather than removed,
                    // so their indexes still line up with the IDs the import returns.
                    foreach (ClientGroupingForAdmin oClient in lUntickedClientGrouping)
                    {
                        oClient.SelectedForExport = false;
                    }

                    // If nothing is left selected, the import reports that all versions exist and
                    // returns. That return also skips the brand and last-updated steps for clients
                    // already imported above.
                    if (groupings.Exists(x => x.SelectedForExport))
                    {
                        ClientGroupingChangeUserDetails userDetails = new ClientGroupingChangeUserDetails();
                        userDetails.UserID = m_oAppObject.User.UserID;
                        // The full name is used when it is set, and the user name when it is null
                        // or empty.
                        userDetails.UserName = !string.IsNullOrEmpty(m_oAppObject.User.UserFullName) ? m_oAppObject.User.UserFullName : m_oAppObject.User.UserName;

                        // The whole list is sent, selected or not, and groupingIDs is read by the
                        // same index as groupings.
                        Guid[] groupingIDs = m_oAppObject.RemoteDataAccessSQL.ImportClientGroupings(groupings, distributorID, !fullExport, userDetails);

                        //add the versioning information of each client grouping where aplicable
                        for (int i = 0; i < groupings.Count; i++)
                        {
                            // Version rows are added only for selected groupings that carry a
                            // Version.
                            if (groupings[i].Version != null && groupings[i].SelectedForExport)
                                m_oAppObject.RemoteDataAccessSQL.ImportClientGroupingVersion(groupingIDs[i], groupings[i].Version);
                        }

                        for (int i = 0; i < groupingIDs.Length; i++)
                        {
                            // Guid.Empty counts as an error only for a selected grouping that is
                            // not marked Deleted. Unselected or deleted groupings may come back
                            // empty without stopping the import.
                            if (groupingIDs[i] == Guid.Empty && groupings[i].SelectedForExport && !groupings[i].Deleted)
                            {
                                MessageBox.Show(this, string.Format(AdministrativeUIresources.Strings.CannotImportClientGrouping,
                                    groupings[i].GroupBackendName, groupings[i].GroupType), Text);
                                return;
                            }
                        }
                    }
                    else
                    {
                        MessageBox.Show(this, AdministrativeUIresources.Strings.NoClientGroupsImportedDueToAllVersionsExistingMessage, Text, MessageBoxButtons.OK);
                        return;
                    }

                }

                // Only full exports with at least one imported client update the brand mapping
                // records and the last-updated user for those clients.
                if (fullExport && actualIDs != null && actualIDs.Length > 0)
                {
                    // Update Clients to brand mapping records
                    if (m_oAppObject.AppConfig.UseBrandFilteringByClient)
                        m_oAppObject.RemoteDataAccessSQL.GenerateClientsToBrandRecords(actualIDs.ToList());

                    // save user info for changed clients
                    m_oAppObject.RemoteDataAccessSQL.UpdateUserLastUpdatedForClients(actualIDs);

                }

                // Reached only after a completed import, so each early return above leaves the
                // list as it was.
                refreshCustomClientList();
                if (!isImportFromFTP)
                {
                    MessageBox.Show(this, AdministrativeUIresources.Strings.ImportSuccess, Text, MessageBoxButtons.OK);
                }
                else
                {
                    if (m_FTPProcessForm != null)
                    {
                        // FTP imports report on the FTP form's label instead of in a message box,
                        // because that form is still open at this point.
                        m_FTPProcessForm.SetLabelText(AdministrativeUIresources.Strings.ImportSuccess.ToString());
                    }
                }
            }
            catch (System.IO.IOException ioex)
            {
                MessageBox.Show(this, ioex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            catch (Exception error)
            {
                using (ErrorHandler errorHandler = new ErrorHandler(error))
                {
                    errorHandler.ShowDialog(this);
                }
            }
            finally
            {
                Cursor.Current = Cursors.Default;
            }
        }

        /// <summary>
        /// Compares two version texts of the form "V... - CV..." and returns a negative, zero or
        /// positive value. Both texts are lowercased and split at " - cv", and the parts are
        /// compared pairwise, with extra parts ignored. Within a part, digit runs are compared in
        /// order after removing leading zeros, and a shorter run is smaller, so any size of number
        /// compares without parsing. Example: "V2.10.3 - CV1.4" against "V2.9.12 - CV1.4" gives
        /// 2=2, then 10 beats 9 by length, so the result is positive.
        /// </summary>
        private static int CompareVersionText(string left, string right)
        {
            string[] l = left.ToLower().Split(new string[] { " - cv" }, StringSplitOptions.None);
            string[] r = right.ToLower().Split(new string[] { " - cv" }, StringSplitOptions.None);
            for (int p = 0; p < Math.Min(l.Length, r.Length); p++)
            {
                string[] ln = Regex.Split(l[p], @"\D+").Where(s => s.Length > 0).ToArray();
                string[] rn = Regex.Split(r[p], @"\D+").Where(s => s.Length > 0).ToArray();
                for (int i = 0; i < Math.Max(ln.Length, rn.Length); i++)
                {
                    // A missing run counts as empty, and "0" also trims to empty. So "1.4" equals
                    // "1.4.0", while "1.4" is below "1.4.1".
                    string a = i < ln.Length ? ln[i].TrimStart('0') : "";
                    string b = i < rn.Length ? rn[i].TrimStart('0') : "";
                    int c = a.Length != b.Length ? a.Length.CompareTo(b.Length) : string.CompareOrdinal(a, b);
                    if (c != 0)
                        return c;
                }
            }
            return 0;
        }

        /// <summary>
        /// Picks an XML file and imports it from the local disk. fromDistributor decides which kind
        /// of file is accepted.
        /// </summary>
        private void DoImport(bool fromDistributor)
        {
            string fileName = null;
            using (OpenFileDialog openFileDialog = new OpenFileDialog())
            {
                openFileDialog.AddExtension = true;
                openFileDialog.AutoUpgradeEnabled = true;
                openFileDialog.CheckFileExists = true;
                openFileDialog.DefaultExt = ".xml";
                openFileDialog.Filter = AdministrativeUIresources.Strings.XMLFilesFilter + "|*.xml|" + AdministrativeUIresources.Strings.AllFilesFilter + "|*.*";
                openFileDialog.Multiselect = false;
                openFileDialog.RestoreDirectory = true;

                if (openFileDialog.ShowDialog(this) == DialogResult.OK)
                {
                    fileName = openFileDialog.FileName;
                }
            }

            // A cancelled dialog leaves fileName null, and nothing is imported.
            if (string.IsNullOrEmpty(fileName))
            {
                return;
            }

            ImportHierarchyXMLFile(fromDistributor, fileName, false);

        }

        /// <summary>
        /// This method will check if the selected grouping versions already exist in the database
        /// If they exist the files will be unchecked so that wont be imported with the rest of the files
        /// </summary>
        /// <param name="oGroups">List of client groupings selected for import</param>
        /// <returns>List of client groupings with existing versions</returns>
        private ClientGroupingForAdminList CheckExistingVersions(ClientGroupingForAdminList oGroups)
        {
            ClientGroupingForAdminList lClientUntickedClientGrouping = new ClientGroupingForAdminList();

            foreach (ClientGroupingForAdmin oClientGroupingForAdmin in oGroups)
            {
                // Groupings without a Version are never returned, so they stay selected. Each one
                // with a Version costs one query to RemoteDataAccessSQL.
                if (oClientGroupingForAdmin.Version != null && m_oAppObject.RemoteDataAccessSQL.ClientGroupingVersionExists(oClientGroupingForAdmin))
                {
                    lClientUntickedClientGrouping.Add(oClientGroupingForAdmin);
                }
            }

            return lClientUntickedClientGrouping;
        }

        /// <summary>
        /// Lets the user pick groupings, then writes a partial export with FullExport False and no
        /// distributor name. It contains all hierarchies, the chosen groupings, and only the
        /// clients those groupings reference.
        /// </summary>
        private void exportSelectGroupsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            Guid[] selectedIDs;
            using (FormSelectClientGroupings formSelectHierachies = new FormSelectClientGroupings())
            {
                ClientGroupingForAdminList groups = m_oAppObject.RemoteDataAccessSQL.GetAllClientGroupings(false, false, false, -1);
                formSelectHierachies.Initialize(groups);
                formSelectHierachies.Icon = Icon;
                // Cancelling the selection ends here, before the save dialog appears.
                if (DialogResult.OK != formSelectHierachies.ShowDialog(this))
                {
                    return;
                }
                selectedIDs = formSelectHierachies.SelectedIDs.ToArray();
            }
 
            string fileName = null;
            using (SaveFileDialog saveFileDialog = new SaveFileDialog())
            {
                saveFileDialog.AddExtension = true;
                saveFileDialog.AutoUpgradeEnabled = true;
                saveFileDialog.CheckPathExists = true;
                saveFileDialog.DefaultExt = ".xml";
                saveFileDialog.FileName = string.Format(AdministrativeUIresources.Strings.DefaultClientGroupingExportFile, m_oAppObject.AppConfig.SystemNameClientSingular);
                saveFileDialog.Filter = AdministrativeUIresources.Strings.XMLFilesFilter + "|*.xml|" + AdministrativeUIresources.Strings.AllFilesFilter + "|*.*";
                saveFileDialog.OverwritePrompt = true;
                saveFileDialog.RestoreDirectory = true;
                saveFileDialog.ValidateNames = true;

                if (saveFileDialog.ShowDialog(this) == DialogResult.OK)
                {
                    fileName = saveFileDialog.FileName;
                }
            }

            if (string.IsNullOrEmpty(fileName))
            {
                return;
            }

            try
            {
                Cursor.Current = Cursors.WaitCursor;

                string filePath = fileName;

                
                XmlWriterSettings oWriterSettings = new XmlWriterSettings();
                oWriterSettings.Indent = true;
                oWriterSettings.ConformanceLevel = ConformanceLevel.Auto;
                using (XmlWriter xmlWriter = XmlWriter.Create(filePath, oWriterSettings))
                {
                    xmlWriter.WriteStartElement("ClientGroupingExport");
                    xmlWriter.WriteElementString("FullExport", "False");

                    // All hierarchies are written, not only those the chosen groupings use.
                    ClientGroupingHierarchyList hierarchies = m_oAppObject.RemoteDataAccessSQL.GetAllClientGroupingHierarchies();
                    if (hierarchies.Count != 0)
                    {
                        hierarchies.GetSerialization(xmlWriter);
                    }
                    hierarchies = null;

                    ClientGroupingForAdminList groupings = m_oAppObject.RemoteDataAccessSQL.GetClientGroupingsForExport(selectedIDs);
                    if (groupings.Count != 0)
                    {
                        groupings.GetSerialization(xmlWriter);
                    }

                    // A HashSet, so a client that belongs to several chosen groupings is written
                    // only once.
                    HashSet<Guid> clients = new HashSet<Guid>();
                    foreach (ClientGroupingForAdmin group in groupings)
                    {
                        clients.UnionWith(group.ClientIDs);
                    }

                    // Clients come after the groupings in this file. ImportHierarchyXMLFile
                    // collects all root children before using any of them, so this order makes no
                    // difference.
                    if (clients.Count != 0)
                    {
                        xmlWriter.WriteStartElement("Clients");

                        foreach (Guid clientID in clients)
                        {
                            Clients c = m_oAppObject.RemoteDataAccessSQL.GetClientBilling(clientID);
                            // A client is skipped when its billing lookup returns null or a
                            // different ID. Its groupings then keep an ID that the import drops.
                            if (c != null && c.ClientID == clientID)
                            {
                                xmlWriter.WriteStartElement("Client");
                                xmlWriter.WriteElementString("ClientID", clientID.ToString());
                                if (!string.IsNullOrEmpty(c.ClientName))
                                {
                                    xmlWriter.WriteElementString("ClientName", c.ClientName);
                                }
                                if (!string.IsNullOrEmpty(c.IntegrationID))
                                {
                                    xmlWriter.WriteElementString("IntegrationID", c.IntegrationID);
                                }
                                if (!string.IsNullOrEmpty(c.IntegrationID2))
                                {
                                    xmlWriter.WriteElementString("IntegrationID2", c.IntegrationID2);
                                }
                                // Status is written only when it is not the enum default, and this
                                // export writes no BillName. The import leaves both at their
                                // defaults when the elements are missing.
                                if (c.Status != default(StatusTypes))
                                {
                                    xmlWriter.WriteElementString("Status", Convert.ToInt32(c.Status).ToString());
                                }
                                xmlWriter.WriteEndElement();
                            }
                        }

                        xmlWriter.WriteEndElement();
                    }

                    xmlWriter.WriteEndElement();
                    xmlWriter.Flush();
                    xmlWriter.Close();
                }
                MessageBox.Show(this, AdministrativeUIresources.Strings.ExportSuccess, Text, MessageBoxButtons.OK);
            }
            catch (System.IO.IOException ioex)
            {
                MessageBox.Show(this, ioex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            catch (Exception error)
            {
                using (ErrorHandler errorHandler = new ErrorHandler(error))
                {
                    errorHandler.ShowDialog(this);
                }
            }
            finally
            {
                Cursor.Current = Cursors.Default;
            }
        }

        /// <summary>
        /// Runs on a worker thread while the FTP dialog is shown modally on the UI thread. IsCancel
        /// is checked between steps. UploadFile is reached whenever the connection succeeded and no
        /// cancel was seen before SetPathAndVersion. The export itself runs on the UI thread.
        /// </summary>
        private void UploadFileThread()
        {
            if (m_FTPProcessForm.Connect())
            {
                if (!m_FTPProcessForm.IsCancel)
                {
                    m_FTPProcessForm.SetPathAndVersion();
                    if (!m_FTPProcessForm.IsCancel)
                    {
                        // Invoke waits until the export has finished on the UI thread, so
                        // UploadFile reads a completely written file.
                        Invoke(new MethodInvoker(() => ExportHierarchyXMLFile(m_FTPProcessForm.LocalFilePath, true, m_FTPProcessForm.Version)));
                    }
                    m_FTPProcessForm.UploadFile();
                }
            }
        }

        private void uploadToFTPServerToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // A new FTP form for each upload. The second argument is false here and true in the
            // download handler.
            m_FTPProcessForm = new FormFTPUploadDownloadFile(m_oAppObject, false);
            m_FTPProcessForm.Icon = Icon;
            System.Threading.Thread oFTPProcessThread = new System.Threading.Thread(new System.Threading.ThreadStart(this.UploadFileThread));
            // The worker starts before ShowDialog. The dialog's modal message loop is what lets
            // the worker's Invoke calls run on the UI thread.
            oFTPProcessThread.Start();
            m_FTPProcessForm.ShowDialog(this);
        }

        /// <summary>
        /// Exports the full distributor file to a local path the user chooses. The default file
        /// name is built from the client term and the distributor name.
        /// </summary>
        private void saveToLocalFileToolStripMenuItem_Click(object sender, EventArgs e)
        {
            string fileName = null;
            using (SaveFileDialog saveFileDialog = new SaveFileDialog())
            {
                saveFileDialog.AddExtension = true;
                saveFileDialog.AutoUpgradeEnabled = true;
                saveFileDialog.CheckPathExists = true;
                saveFileDialog.DefaultExt = ".xml";
                saveFileDialog.FileName = string.Format(AdministrativeUIresources.Strings.DefaultClientGroupingExportToVendorFile, m_oAppObject.AppConfig.SystemNameClientSingular, m_oAppObject.AppConfig.DistributorNameForClientExport);
                saveFileDialog.Filter = AdministrativeUIresources.Strings.XMLFilesFilter + "|*.xml|" + AdministrativeUIresources.Strings.AllFilesFilter + "|*.*";
                saveFileDialog.OverwritePrompt = true;
                saveFileDialog.RestoreDirectory = true;
                saveFileDialog.ValidateNames = true;

                if (saveFileDialog.ShowDialog(this) == DialogResult.OK)
                {
                    fileName = saveFileDialog.FileName;
                }
            }

            if (string.IsNullOrEmpty(fileName))
            {
                return;
            }

            // With true, the file also carries FTPVersion -1 and the running version text, and
            // ExportHierarchyXMLFile shows no success box.
            ExportHierarchyXMLFile(fileName, true, -1);

        }

        /// <summary>
        /// The import runs on the UI thread as a distributor import from FTP. SetDefaultSetting runs after every
        /// attempt, and the local file is deleted only when not cancelled.
        /// </summary>
        private void DownloadFileThread()
        {
            // When the connection fails or the user has cancelled, the worker ends without
            // downloading or touching the local file.
            if (m_FTPProcessForm.Connect() && !m_FTPProcessForm.IsCancel)
            {
                m_FTPProcessForm.DownlaodProcess();
                if (!m_FTPProcessForm.IsCancel)
                {
                    // Invoke waits for the import to finish, so SetDefaultSetting and the delete
                    // below run only afterwards.
                    Invoke(new MethodInvoker(() => ImportHierarchyXMLFile(true, m_FTPProcessForm.LocalFilePath, true)));
                }
                m_FTPProcessForm.SetDefaultSetting();
                if (!m_FTPProcessForm.IsCancel)
                {
                    // Removes the downloaded copy at LocalFilePath after the import attempt.
                    System.IO.File.Delete(m_FTPProcessForm.LocalFilePath);
                }
            }
        }

        /// <summary>
        /// Counterpart of the upload handler, running DownloadFileThread while the FTP dialog is
        /// shown.
        /// </summary>
        private void downloadFromFTPServerToolStripMenuItem_Click(object sender, EventArgs e)
        {
            m_FTPProcessForm = new FormFTPUploadDownloadFile(m_oAppObject, true);
            m_FTPProcessForm.Icon = Icon;
            System.Threading.Thread oFTPProcessThread = new System.Threading.Thread(new System.Threading.ThreadStart(this.DownloadFileThread));
            oFTPProcessThread.Start();
            m_FTPProcessForm.ShowDialog(this);
        }

        private void loadFromLocalFileToolStripMenuItem_Click(object sender, EventArgs e)
        {
            DoImport(true);
        }

        /// <summary>
        /// Reloads the change counters and opens the history form whether or not there are new
        /// records, because the return value is ignored.
        /// </summary>
        private void toolStripButtonViewChngHistory_Click(object sender, EventArgs e)
        {
            m_oAppObject.RemoteDataAccessSQL.UserHasNewRecordsToView(m_oAppObject.User.UserID,
                                out iLastChngRecordViewed, out iTotalNumberOfChanges, out iLatestChange);

            FormClientGroupingHistory oFormClientGroupHistory = new FormClientGroupingHistory(Icon, m_oAppObject, iLastChngRecordViewed,
                                                                iTotalNumberOfChanges, iLatestChange);


            oFormClientGroupHistory.ShowDialog();
        }
       
        #endregion Private Methods

        #region Enums, Interfaces, etc
        /// <summary>
        /// Mode passed to FormEditClientGrouping. Add starts from Guid.Empty, while Edit and Copy
        /// start from the selected grouping.
        /// </summary>
        public enum FormActions
        {
            Add,
            Edit,
            Copy
        }
        #endregion

        #region Delegates
        /// <summary>
        /// Public delegate fields that supply PK mode's data. This control calls
        /// GetAllPKClientGroupings and DeletePKClientGrouping itself and passes the other four to
        /// FormEditClientGrouping. The constructors assign all six.
        /// </summary>
        public GetAllPKClientGroupingsHandler GetAllPKClientGroupings;
        public delegate ClientGroupingForAdminList GetAllPKClientGroupingsHandler();
        public SavePKClientGroupingHandler SavePKClientGrouping;
        public delegate void SavePKClientGroupingHandler(ClientGroupingForAdmin grouping, ClientGroupingForAdminList childGroups, List<Clients> childClients);
        public GetAllPKClientGroupingTypesHandler GetAllPKClientGroupingTypes;
        public delegate string[] GetAllPKClientGroupingTypesHandler();
        public GetPKClientGroupingHandler GetPKClientGrouping;
        /// <summary>
        /// Returns the grouping and, through out parameters, its child groupings and child clients.
        /// </summary>
        public delegate ClientGroupingForAdmin GetPKClientGroupingHandler(Guid clientGroupingID, out ClientGroupingList childGroups, out ClientGroupingList childClients);
        public DeletePKClientGroupingHandler DeletePKClientGrouping;
        public delegate void DeletePKClientGroupingHandler(Guid clientGroupingID);
        public DoesPKClientGroupingExistHandler DoesPKClientGroupingExist;
        /// <summary>
        /// Takes a grouping name, a type and the ID of the grouping being edited.
        /// </summary>
        public delegate bool DoesPKClientGroupingExistHandler(string ClientGroupingName, string GroupType, Guid EditedGroupID);
        #endregion
    }
}
