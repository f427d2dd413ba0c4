/*
 * Lets the user choose, for each client shipping address, whether to e-mail or fax a shipment ETA,
 * then queues one PDF report for each group of work-order rows that share a destination. The
 * constructor takes copies of the client-shipping table and the per-WOG table. InitializeForm adds
 * two contact columns to the per-WOG copy and binds the grid to the client copy. On Send,
 * SyncDataTables copies each address's chosen method and target onto the matching per-WOG rows.
 * GroupByShipmentAndAddress then splits those rows into tables in m_dsShipmentInfo. For each group
 * whose method is not "None", GenerateReport writes an XML file and SendDocument turns it into a
 * PDF and saves a fax-queue record.
 */
using System;
using System.Collections;
using System.Data;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using System.Xml;

using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.RemoteDataAccessSQL;
using ZALDETIA.IDataAccess;
using ZALDETIA.Reporting;

namespace ZALDETIA.SchedulerNET.ShippingRevised
{
    public class frmSendETA : Form
    {
        #region Member Variables
        /// <summary>
        /// Copy of the client shipping rows bound to dgvClients; the user edits its chkEmail and
        /// chkFax values through the grid, and SyncDataTables reads them back from here.
        /// </summary>
        DataTable m_dtClientShipping = new DataTable();
        /// <summary>
        /// Copy of the per-WOG rows; InitializeForm gives it WOGContactMethod and WOGContactInfo
        /// columns, which SyncDataTables fills.
        /// </summary>
        DataTable m_dtDataPerWOG = new DataTable();
        /// <summary>
        /// Holds one table per destination group, named Table1, Table2 and so on, in the order
        /// GroupByShipmentAndAddress creates them.
        /// </summary>
        DataSet m_dsShipmentInfo = new DataSet();

        private const string HELP_FILE_NAME = "CalnoVio.chm";
        private const string HELP_FILE_TOPIC = "CalnoVio/Shipping_Module/E-mail_Fax_Shipment_ETA_Form.htm";
        private HelpProvider hpHelpProvider;

        private BaseDataAccess m_oDataAccess;
        private SchedulerConfiguration m_oSchedulerConfig;
        private clsApplicationObject m_oAppObject;

        private System.ComponentModel.IContainer components = null;
        private DataGridView dgvClients;
        private SplitContainer splitContainer1;
        private Button btnCancel;
        private Button btnSend;
        private DataGridViewTextBoxColumn ClientName;
        private DataGridViewCheckBoxColumn chkEmail;
        private DataGridViewTextBoxColumn EmailAddress;
        private DataGridViewCheckBoxColumn chkFax;
        private DataGridViewTextBoxColumn FaxNumber;

        #endregion

        #region Constructor/Destructor

        /// <summary>
        /// InitializeComponent must run before InitializeForm, because InitializeForm uses
        /// dgvClients. Both tables are copied with DataTable.Copy, so the added columns and the
        /// contact values written later stay off the caller's tables. The Icon parameter is
        /// assigned to the form's Icon property.
        /// </summary>
        public frmSendETA(DataTable dtClientShipping, BaseDataAccess oDataAccess, DataTable dtDataPerWOG, clsApplicationObject oAppObject, System.Drawing.Icon Icon)
        {
            //Required for Windows Form Designer support
            InitializeComponent();

            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;

            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            m_oDataAccess = oDataAccess;
            // The configuration supplies the alternate row colour in InitializeForm and the report
            // ID in SendDocument.
            m_oSchedulerConfig = m_oDataAccess.SchedulerConfiguration;
            m_dtClientShipping = dtClientShipping.Copy();
            m_dtDataPerWOG = dtDataPerWOG.Copy();
            m_oAppObject = oAppObject;
            this.Icon = Icon;

            InitializeForm();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #endregion

        #region Windows Form Designer generated code

        /// <summary>
        /// The grid columns bind by DataPropertyName, so the client table must have ClientName,
        /// chkEmail, EmailAddress, chkFax and FaxNumber columns. Both content click events go to
        /// one handler. Send and Cancel also carry OK and Cancel dialog results.
        /// </summary>
        private void InitializeComponent()
        {
            this.dgvClients = new System.Windows.Forms.DataGridView();
            this.ClientName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chkEmail = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.EmailAddress = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chkFax = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.FaxNumber = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnSend = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.dgvClients)).BeginInit();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.SuspendLayout();
            // 
            // dgvClients
            // 
            this.dgvClients.AllowUserToAddRows = false;
            this.dgvClients.AllowUserToDeleteRows = false;
            this.dgvClients.AllowUserToResizeRows = false;
            this.dgvClients.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
            this.dgvClients.BackgroundColor = System.Drawing.SystemColors.Control;
            this.dgvClients.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvClients.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.ClientName,
            this.chkEmail,
            this.EmailAddress,
            this.chkFax,
            this.FaxNumber});
            this.dgvClients.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dgvClients.Location = new System.Drawing.Point(0, 0);
            this.dgvClients.Name = "dgvClients";
            this.dgvClients.RowHeadersVisible = false;
            this.dgvClients.Size = new System.Drawing.Size(727, 315);
            this.dgvClients.TabIndex = 0;
            this.dgvClients.CellContentDoubleClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvClients_CellContentClick);
            this.dgvClients.CellContentClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvClients_CellContentClick);
            // 
            // ClientName
            // 
            this.ClientName.DataPropertyName = "ClientName";
            this.ClientName.HeaderText = "Client";
            this.ClientName.Name = "ClientName";
            this.ClientName.ReadOnly = true;
            // 
            // chkEmail
            // 
            this.chkEmail.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells;
            this.chkEmail.DataPropertyName = "chkEmail";
            this.chkEmail.HeaderText = "";
            this.chkEmail.Name = "chkEmail";
            this.chkEmail.Width = 5;
            // 
            // EmailAddress
            // 
            this.EmailAddress.DataPropertyName = "EmailAddress";
            this.EmailAddress.HeaderText = "Email-Address";
            this.EmailAddress.Name = "EmailAddress";
            this.EmailAddress.ReadOnly = true;
            // 
            // chkFax
            // 
            this.chkFax.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells;
            this.chkFax.DataPropertyName = "chkFax";
            this.chkFax.HeaderText = "";
            this.chkFax.Name = "chkFax";
            this.chkFax.Resizable = System.Windows.Forms.DataGridViewTriState.False;
            this.chkFax.Width = 5;
            // 
            // FaxNumber
            // 
            this.FaxNumber.DataPropertyName = "FaxNumber";
            this.FaxNumber.HeaderText = "Fax Number";
            this.FaxNumber.Name = "FaxNumber";
            this.FaxNumber.ReadOnly = true;
            // 
            // splitContainer1
            // 
            this.splitContainer1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splitContainer1.Location = new System.Drawing.Point(0, 0);
            this.splitContainer1.Name = "splitContainer1";
            this.splitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal;
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.dgvClients);
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.btnCancel);
            this.splitContainer1.Panel2.Controls.Add(this.btnSend);
            this.splitContainer1.Size = new System.Drawing.Size(727, 367);
            this.splitContainer1.SplitterDistance = 315;
            this.splitContainer1.TabIndex = 1;
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(640, 13);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 2;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnSend
            // 
            this.btnSend.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnSend.Location = new System.Drawing.Point(559, 13);
            this.btnSend.Name = "btnSend";
            this.btnSend.Size = new System.Drawing.Size(75, 23);
            this.btnSend.TabIndex = 1;
            this.btnSend.Text = "Send";
            this.btnSend.UseVisualStyleBackColor = true;
            this.btnSend.Click += new System.EventHandler(this.btnSend_Click);
            // 
            // frmSendETA
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(727, 367);
            this.Controls.Add(this.splitContainer1);
            this.Name = "frmSendETA";
            this.Text = "E-mail/Fax Shipment ETA";
            ((System.ComponentModel.ISupportInitialize)(this.dgvClients)).EndInit();
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel2.ResumeLayout(false);
            this.splitContainer1.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion

        #region Methods

        /// <summary>
        /// Columns.Add with only a name creates string columns. The grid auto-generates columns for
        /// the remaining data fields, and the block below hides them by name. If a named column is
        /// absent, the indexer returns null and setting Visible throws.
        /// </summary>
        public void InitializeForm()
        {
            m_dtDataPerWOG.Columns.Add("WOGContactMethod");
            m_dtDataPerWOG.Columns.Add("WOGContactInfo");
            
            dgvClients.DataSource = m_dtClientShipping;
            dgvClients.AlternatingRowsDefaultCellStyle.BackColor = m_oSchedulerConfig.AlternateRowColor;

            //hide data columns
            dgvClients.Columns["ClientID"].Visible = false;
            // These columns stay in m_dtClientShipping while hidden, because SyncDataTables
            // matches on them.
            dgvClients.Columns["Address1"].Visible = false;
            dgvClients.Columns["Address2"].Visible = false;
            dgvClients.Columns["Address3"].Visible = false;
            dgvClients.Columns["City"].Visible = false;
            dgvClients.Columns["State"].Visible = false;
            dgvClients.Columns["ClientShippingID"].Visible = false;
            dgvClients.Columns["AddressOverride"].Visible = false;
            
        }

        /// <summary>
        /// For every per-WOG row, scans the client rows and takes the first that matches. A match
        /// is either the same client ID with all five address fields equal as strings, or, when
        /// neither side has an override flag of "1", the same ClientShippingID. Convert.ToString
        /// turns DBNull into "", so null and empty fields count as equal. Example: a WOG row with
        /// override "0" and shipping ID 7 matches a client row with override "0" and ID 7 even if
        /// the addresses differ. A WOG row that matches nothing keeps DBNull in both contact
        /// columns.
        /// </summary>
        private void SyncDataTables()
        {
            foreach (DataRow dr in m_dtDataPerWOG.Rows)
            {
                foreach (DataRow drCS in m_dtClientShipping.Rows)
                {
                    if ((Convert.ToString(dr["WOGClientID"]) == Convert.ToString(drCS["ClientID"]) &&
                        Convert.ToString(dr["WOGAddress1"]) == Convert.ToString(drCS["Address1"]) &&
                        Convert.ToString(dr["WOGAddress2"]) == Convert.ToString(drCS["Address2"]) &&
                        Convert.ToString(dr["WOGAddress3"]) == Convert.ToString(drCS["Address3"]) &&
                        Convert.ToString(dr["WOGCity"]) == Convert.ToString(drCS["City"]) &&
                        Convert.ToString(dr["WOGState"]) == Convert.ToString(drCS["State"])) 
                        || 
                        (Convert.ToString(dr["WOGAddressOverride"]) != "1" &&
                        Convert.ToString(drCS["AddressOverride"]) != "1" &&
                        Convert.ToString(dr["WOGClientShippingID"]) == Convert.ToString(drCS["ClientShippingID"])))
                    {
                        // Email is checked first, so it wins if both boxes are true. chkEmail and
                        // chkFax must hold booleans here, since Convert.ToBoolean throws on
                        // DBNull. Each branch breaks, so only the first matching client row
                        // decides.
                        if (Convert.ToBoolean(drCS["chkEmail"]))
                        {
                            dr["WOGContactMethod"] = "Email";
                            dr["WOGContactInfo"] = Convert.ToString(drCS["EmailAddress"]);
                            break;
                        }
                        else if (Convert.ToBoolean(drCS["chkFax"]))
                        {
                            dr["WOGContactMethod"] = "Fax";
                            dr["WOGContactInfo"] = Convert.ToString(drCS["FaxNumber"]);
                            break;
                        }
                        else
                        {
                            // WOGContactInfo is left unset for "None"; btnSend_Click skips such
                            // groups.
                            dr["WOGContactMethod"] = "None";
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Uses the same match test as SyncDataTables, but compares a row against the rows already
        /// placed in each group table. The row joins the first table holding any matching row;
        /// otherwise it starts a new table. Example: rows A (client 1, address X), B (client 1,
        /// address X) and C (client 2) give Table1 = {A, B} and Table2 = {C}. The shipment number
        /// is not compared. A table can gather rows that match different members of it.
        /// </summary>
        private void GroupByShipmentAndAddress()
        {
            bool AddTable;
            int iTableIndex = 0;

            foreach (DataRow dr in m_dtDataPerWOG.Rows)
            {
                AddTable = true;

                foreach (DataTable dt in m_dsShipmentInfo.Tables)
                {
                    foreach (DataRow drCCI in dt.Rows)
                    {
                        if ((Convert.ToString(dr["WOGClientID"]) == Convert.ToString(drCCI["WOGClientID"]) &&
                            Convert.ToString(dr["WOGAddress1"]) == Convert.ToString(drCCI["WOGAddress1"]) &&
                            Convert.ToString(dr["WOGAddress2"]) == Convert.ToString(drCCI["WOGAddress2"]) &&
                            Convert.ToString(dr["WOGAddress3"]) == Convert.ToString(drCCI["WOGAddress3"]) &&
                            Convert.ToString(dr["WOGCity"]) == Convert.ToString(drCCI["WOGCity"]) &&
                            Convert.ToString(dr["WOGState"]) == Convert.ToString(drCCI["WOGState"])) 
                            || 
                            (Convert.ToString(dr["WOGAddressOverride"]) != "1" &&
                            Convert.ToString(drCCI["WOGAddressOverride"]) != "1" &&
                            Convert.ToString(dr["WOGClientShippingID"]) == Convert.ToString(drCCI["WOGClientShippingID"])))
                        {
                            // ImportRow copies the whole row, including the contact columns, so
                            // SyncDataTables must run before this method or the groups carry no
                            // contact data.
                            dt.ImportRow(dr);
                            AddTable = false;
                            break;
                        }
                    }
                    // Leaves the table loop once the row is placed, so a row is imported at most
                    // once.
                    if (!AddTable) break;
                }

                if (AddTable)
                {
                    iTableIndex+=1;
                    // The counter gives unique names such as "Table3" for the third new group; the
                    // lookup below depends on this name.
                    string sTableName = "Table" + Convert.ToString(iTableIndex);
                    DataTable dt = new DataTable();
                    // The schema clone is cloned again when added; the ImportRow below finds the
                    // added table by name, so it relies on Clone keeping TableName.
                    dt = m_dtDataPerWOG.Clone();
                    dt.TableName = sTableName;
                    m_dsShipmentInfo.Tables.Add(dt.Clone());
                    m_dsShipmentInfo.Tables[sTableName].ImportRow(dr);
                }
            }
        }

        /// <summary>
        /// Builds an ETAReport document with one ShippingInfo block and one WOGS list. Each DBNull
        /// field becomes an empty element. Returns the path of a GUID-named .xml file in the
        /// assembly's folder. The group table must have at least one row, which
        /// GroupByShipmentAndAddress ensures for each table it creates.
        /// </summary>
        private string GenerateReport(DataTable dt)
        {
            //create a xml file
            StringBuilder sb = new StringBuilder();
            XmlWriter wrtrXML = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            wrtrXML.WriteStartElement("ETAReport");

            // Header fields come from the first row only; the other rows in the group are assumed
            // to share them.
            wrtrXML.WriteStartElement("ShippingInfo");
            
            wrtrXML.WriteStartElement("ShipmentNumber");
            if (dt.Rows[0]["WOGShipmentNumber"] != DBNull.Value)
                wrtrXML.WriteString(Convert.ToString(dt.Rows[0]["WOGShipmentNumber"]));
            wrtrXML.WriteEndElement();
            
            wrtrXML.WriteStartElement("ShippingName");
            if (dt.Rows[0]["WOGShippingName"] != DBNull.Value)
                wrtrXML.WriteString(Convert.ToString(dt.Rows[0]["WOGShippingName"]));
            wrtrXML.WriteEndElement();
            
            wrtrXML.WriteStartElement("Address1");
            if (dt.Rows[0]["WOGAddress1"] != DBNull.Value)
                wrtrXML.WriteString(Convert.ToString(dt.Rows[0]["WOGAddress1"]));
            wrtrXML.WriteEndElement();
            
            wrtrXML.WriteStartElement("Address2");
            if (dt.Rows[0]["WOGAddress2"] != DBNull.Value)
                wrtrXML.WriteString(Convert.ToString(dt.Rows[0]["WOGAddress2"]));
            wrtrXML.WriteEndElement();
            
            wrtrXML.WriteStartElement("Address3");
            if (dt.Rows[0]["WOGAddress3"] != DBNull.Value)
                wrtrXML.WriteString(Convert.ToString(dt.Rows[0]["WOGAddress3"]));
            wrtrXML.WriteEndElement();
            
            wrtrXML.WriteStartElement("City");
            if (dt.Rows[0]["WOGCity"] != DBNull.Value)
                wrtrXML.WriteString(Convert.ToString(dt.Rows[0]["WOGCity"]));
            wrtrXML.WriteEndElement();
            
            wrtrXML.WriteStartElement("State");
            if (dt.Rows[0]["WOGState"] != DBNull.Value)
                wrtrXML.WriteString(Convert.ToString(dt.Rows[0]["WOGState"]));
            wrtrXML.WriteEndElement();
            
            wrtrXML.WriteStartElement("ShipZone");
            if (dt.Rows[0]["WOGShipZone"] != DBNull.Value)
                wrtrXML.WriteString(Convert.ToString(dt.Rows[0]["WOGShipZone"]));
            wrtrXML.WriteEndElement();
            
            wrtrXML.WriteStartElement("ShipMethod");
            if (dt.Rows[0]["WOGShipMethod"] != DBNull.Value)
                wrtrXML.WriteString(Convert.ToString(dt.Rows[0]["WOGShipMethod"]));
            wrtrXML.WriteEndElement();
            
            wrtrXML.WriteStartElement("DropNumber");
            if (dt.Rows[0]["WOGDropNumber"] != DBNull.Value)
                wrtrXML.WriteString(Convert.ToString(dt.Rows[0]["WOGDropNumber"]));
            wrtrXML.WriteEndElement();
            
            wrtrXML.WriteStartElement("ShippingETA");
            if (dt.Rows[0]["WOGShippingETA"] != DBNull.Value)
                wrtrXML.WriteString(Convert.ToString(dt.Rows[0]["WOGShippingETA"]));
            wrtrXML.WriteEndElement();

            wrtrXML.WriteEndElement();


            // Writes one WOG element per row in the group, including the first row.
            wrtrXML.WriteStartElement("WOGS");
            foreach (DataRow dr in dt.Rows)
            {
                wrtrXML.WriteStartElement("WOG");

                wrtrXML.WriteStartElement("WOGWONumber");
                if (dr["WOGWONumber"] != DBNull.Value)
                    wrtrXML.WriteString(Convert.ToString(dr["WOGWONumber"]));
                wrtrXML.WriteEndElement();

                wrtrXML.WriteStartElement("WOGSONumber");
                if (dr["WOGSONumber"] != DBNull.Value)
                    wrtrXML.WriteString(Convert.ToString(dr["WOGSONumber"]));
                wrtrXML.WriteEndElement();

                wrtrXML.WriteStartElement("WOGLineNumber");
                if (dr["WOGLineNumber"] != DBNull.Value)
                    wrtrXML.WriteString(Convert.ToString(dr["WOGLineNumber"]));
                wrtrXML.WriteEndElement();

                wrtrXML.WriteStartElement("WOGStatus");
                if (dr["WOGStatus"] != DBNull.Value)
                    wrtrXML.WriteString(Convert.ToString(dr["WOGStatus"]));
                wrtrXML.WriteEndElement();

                wrtrXML.WriteStartElement("WOGQtyLoaded");
                if (dr["WOGQtyLoaded"] != DBNull.Value)
                    wrtrXML.WriteString(Convert.ToString(dr["WOGQtyLoaded"]));
                wrtrXML.WriteEndElement();

                wrtrXML.WriteStartElement("WOGQty");
                if (dr["WOGQty"] != DBNull.Value)
                    wrtrXML.WriteString(Convert.ToString(dr["WOGQty"]));
                wrtrXML.WriteEndElement();

                wrtrXML.WriteStartElement("WOGWindowCount");
                if (dr["WOGWindowCount"] != DBNull.Value)
                    wrtrXML.WriteString(Convert.ToString(dr["WOGWindowCount"]));
                wrtrXML.WriteEndElement();

                wrtrXML.WriteEndElement();
            }
            wrtrXML.WriteEndElement();

            wrtrXML.WriteEndElement();

            // The writer is flushed and closed before sb is written out, so the buffered output
            // reaches the builder first.
            wrtrXML.Flush();
            wrtrXML.Close();

            //save file
            string str_ExePath = typeof(frmSendETA).Assembly.Location;
            str_ExePath = System.IO.Path.GetDirectoryName(str_ExePath);
            // The GUID file name is reused by SendDocument as the PDF name and as the queue record
            // ID.
            string FileName = Guid.NewGuid().ToString();
            string FileAndPath = str_ExePath + "\\" + FileName + ".xml";
            
            // The false argument overwrites rather than appends.
            System.IO.StreamWriter sw = new System.IO.StreamWriter(FileAndPath, false);
            sw.Write(sb);
            sw.Flush();
            sw.Close();
            sw = null;
            
            return FileAndPath;
        }

        /// <summary>
        /// Reads the XML back into a string and deletes it. Then it renders a PDF with the
        /// configured ETA report, loads the PDF bytes into a queue record addressed by the contact
        /// method, saves the record, and deletes the PDF.
        /// </summary>
        private void SendDocument(string sFileAndPathXML, string sContactMethod, string sContactInfo)
        {
            string FileAndPathPDF;
            string guid;

            //grab file from cache and remove xml
            System.IO.FileInfo fileInfo;
            fileInfo = new System.IO.FileInfo(sFileAndPathXML);
            System.IO.StreamReader stramReader = new System.IO.StreamReader(sFileAndPathXML);
            string sDefinition = stramReader.ReadToEnd();
            stramReader.Close();
            stramReader = null;
            // Drops the four characters of ".xml" to recover the GUID text; new Guid parses it
            // later, so the file name must stay a bare GUID.
            guid = fileInfo.Name.Remove(fileInfo.Name.Length - 4);
            // The file is deleted after its text is held in sDefinition; fileInfo still supplies
            // DirectoryName for the PDF path.
            fileInfo.Delete();
            
            //create pdf
            FileAndPathPDF = fileInfo.DirectoryName + "\\" + guid + ".pdf";
            SchedulerActiveReport oSchedActiveReport = new SchedulerActiveReport();
            // The report is chosen by ShippingETAEmailFaxReportID. Its name, definition and
            // record-set pattern go to SavePDF together with the XML and the list of all active
            // reports.
            oSchedActiveReport = m_oDataAccess.GetSchedulerActiveReport(m_oSchedulerConfig.ShippingETAEmailFaxReportID, true);
            System.Collections.ArrayList oSchedActiveReports = m_oDataAccess.GetAllActiveReports();
            ZALDETIA.CommonLibrary.ActiveReport[] oActiveReportArray0 = (ZALDETIA.CommonLibrary.ActiveReport[])oSchedActiveReports.ToArray(typeof(ZALDETIA.CommonLibrary.ActiveReport));
            ActiveReportList oActiveReportArray = new ActiveReportList(oActiveReportArray0);
            CreatePDF oCreatePDF = new CreatePDF();
            oCreatePDF.SavePDF(sDefinition, Convert.ToString(oSchedActiveReport.Name), Convert.ToString(oSchedActiveReport.Definition), Convert.ToString(oSchedActiveReport.RecordSetPattern), oActiveReportArray, FileAndPathPDF);

            //save to FaxQueue
            FaxQueueData oFaxQueueData = new FaxQueueData();
            // The PDF bytes are read into the record before the file is deleted at the end.
            oFaxQueueData.FaxData = GetFaxData(FileAndPathPDF);
            oFaxQueueData.FaxDataSource = FaxDataSources.Database;
            // Only "Email" and "Fax" set a target. A group whose rows matched no client arrives
            // with an empty method, and neither branch runs.
            if (sContactMethod == "Email")
            {
                oFaxQueueData.Email = sContactInfo;
                oFaxQueueData.Header = "ETA information for your shipment";
                oFaxQueueData.FaxEmailMethod = FaxEmailMethods.Email;
            }
            else if (sContactMethod == "Fax")
            {
                oFaxQueueData.FaxNumber = sContactInfo;
                oFaxQueueData.FaxEmailMethod = FaxEmailMethods.Fax;
            }
            oFaxQueueData.FaxDataType = FaxDataTypes.PDF;
            oFaxQueueData.FaxStatus = FaxStatuses.Pending;
            // The queue ID matches the GUID used for the XML and PDF file names.
            oFaxQueueData.ID = new Guid(guid);

            // A new remote data access object is initialised and stored on the shared application
            // object, replacing any earlier one, before it is used below.
            RemoteDataAccessSQL.RemoteDataAccessSQL remoteDataAccessSQL = new RemoteDataAccessSQL.RemoteDataAccessSQL();
            remoteDataAccessSQL.Initialize(m_oAppObject.AppConfig.SQLServerConnectionString, m_oAppObject.AppConfig);
            m_oAppObject.RemoteDataAccessSQL = remoteDataAccessSQL;
            // The queue date comes from the server clock, not the local machine.
            oFaxQueueData.QueueDate = m_oAppObject.RemoteDataAccessSQL.GetServerTime();
            oFaxQueueData.TryCount = 0;

            //save it to FaxQueue
            m_oAppObject.RemoteDataAccessSQL.SaveFaxQueueData(oFaxQueueData);
            
            //clean up
            System.IO.FileInfo oFileInfo2;
            oFileInfo2 = new System.IO.FileInfo(FileAndPathPDF);
            oFileInfo2.Delete();
        }

        /// <summary>
        /// Sizes the buffer to the file length and fills it with a single Read call.
        /// </summary>
        private byte[] GetFaxData(string PathAndFile)
        {
            System.IO.FileStream oFileStream = new System.IO.FileStream(PathAndFile, System.IO.FileMode.Open, System.IO.FileAccess.Read);
            byte[] buffer = new byte[oFileStream.Length];
            oFileStream.Read(buffer,0,buffer.Length);
            oFileStream.Close();
            return buffer;
        }

        #endregion

        #region Events

        /// <summary>
        /// This handler is wired to both single and double content clicks. It clears the e-mail
        /// box when the fax box is clicked, and the fax box when the e-mail box is clicked, in the
        /// current row. The columns are found by name, as binding may change their indexes.
        /// </summary>
        private void dgvClients_CellContentClick(object sender, DataGridViewCellEventArgs e)
        {
            // The cleared value goes into the bound cell, so it reaches m_dtClientShipping, which
            // SyncDataTables reads.
            if (dgvClients.CurrentCell.OwningColumn.Name == "chkFax")
                dgvClients["chkEmail", dgvClients.CurrentCell.RowIndex].Value = false;
            else if (dgvClients.CurrentCell.OwningColumn.Name == "chkEmail")
                dgvClients["chkFax", dgvClients.CurrentCell.RowIndex].Value = false;
        }

        /// <summary>
        /// The order of steps is required: syncing sets the contact columns, grouping copies them
        /// into the group tables, and sending reads them from each group's first row.
        /// </summary>
        private void btnSend_Click(object sender, EventArgs e)
        {
            Cursor.Current = Cursors.WaitCursor;

            //sync datatables
            SyncDataTables();

            //group
            GroupByShipmentAndAddress();

            //send
            foreach (DataTable dt in m_dsShipmentInfo.Tables)
            {
                string FileAndPathToXML;
                string sCM;
                string sCI;

                // The method and target for a whole group come from its first row.
                sCM = Convert.ToString(dt.Rows[0]["WOGContactMethod"]);
                sCI = Convert.ToString(dt.Rows[0]["WOGContactInfo"]);

                // Groups whose method is "None" get no report and no queue record.
                if (sCM != "None")
                {
                    FileAndPathToXML = GenerateReport(dt);
                    SendDocument(FileAndPathToXML, sCM, sCI);
                }
            }

            Cursor.Current = Cursors.Default;
            // The form closes once every group has been processed; the button's OK dialog result
            // is also set.
            this.Close();
        }

        /// <summary>
        /// Closes without syncing or sending; the button also carries the Cancel dialog result.
        /// </summary>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.Close();
        }
        #endregion

    }
}
