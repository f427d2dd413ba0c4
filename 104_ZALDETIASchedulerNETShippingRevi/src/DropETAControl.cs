/*
 * Shows shipping drop numbers and ETAs for work order groups in a date range, and lets the user
 * edit and save them. Rows come from a stored procedure into a per-work-order-group table. A
 * per-drop table is built from it by folding together rows of the same shipment that share an
 * address, and the grid is bound to whichever table the view button selects. Before a view switch
 * or a save, SyncDataTables copies drop numbers and ETAs from the visible table into the other
 * one; saving writes only the per-work-order-group table. Initialize must run before the control's
 * Load event, because Load reorders columns that exist only once InitializeDGV has bound the grid.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.Errorhandler;

namespace ZALDETIA.SchedulerNET.ShippingRevised
{
    public partial class DropETAControl : UserControl
    {
        /// <summary>
        /// Source of the scheduler configuration read in Initialize; it is also handed on to the
        /// send form.
        /// </summary>
        private BaseDataAccess m_oDataAccess;
        /// <summary>
        /// Supplies the connection string, the alternate row color and the report ID that is
        /// checked before sending.
        /// </summary>
        private SchedulerConfiguration m_oSchedulerConfig;
        /// <summary>
        /// Kept only to pass on to the send form, together with m_Icon.
        /// </summary>
        private clsApplicationObject m_clsAppObject;
        private Icon m_Icon;

        /// <summary>
        /// One row per work order group, as returned by the query; this is the table that gets
        /// saved. It starts empty with no columns, and GetETADataPerWOG checks for that case when a
        /// query fails.
        /// </summary>
        private DataTable m_oDataPerWOG = new DataTable();
        /// <summary>
        /// Derived from m_oDataPerWOG by GetETADataPerDrop, so it has to be rebuilt whenever that
        /// table is replaced.
        /// </summary>
        private DataTable m_oDataPerDrop = new DataTable();

        /// <summary>
        /// Backs IsDirty. It is set when the user edits a drop number or ETA and cleared only by a
        /// successful save.
        /// </summary>
        private Boolean m_IsDirty = false;
        /// <summary>
        /// Set when the user enters an editable cell and used up by the next value change. Only
        /// changes that follow such an entry mark the control dirty.
        /// </summary>
        private Boolean m_UserEntered = false;


        public DropETAControl()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Stores the dependencies, sets the search range and loads the grid. InitializeDGV runs
        /// the queries right away, so the data access object and its configuration must be usable
        /// when this is called.
        /// </summary>
        public void Initialize(clsApplicationObject ClsAppObject, BaseDataAccess dataAccess, Icon Icon)
        {
            m_clsAppObject = ClsAppObject;
            m_oDataAccess = dataAccess;
            m_oSchedulerConfig = m_oDataAccess.SchedulerConfiguration;
            m_Icon = Icon;

            // The range runs from midnight to 23:59:59 today, so the first search covers exactly
            // the current day.
            dtpFrom.Value = new DateTime(DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day, 00, 00, 00);
            dtpTo.Value = new DateTime(DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day, 23, 59, 59);

            // Both pickers use the same format that CellFormatting applies to ETA cells.
            dtpFrom.CustomFormat = "MM/dd/yyyy hh:mm tt";
            dtpTo.CustomFormat = "MM/dd/yyyy hh:mm tt";

            InitializeDGV();
        }

        /// <summary>
        /// Sets a fixed display order for the visible columns. Columns are looked up by name, so
        /// this works only after InitializeDGV has bound the grid; before that the lookups return
        /// null and setting DisplayIndex throws.
        /// </summary>
        private void DropETAControl_Load(object sender, EventArgs e)
        {
            //Make sure the columns are arranged correctly
            dgvETA.Columns["WOGDropNumber"].DisplayIndex = 0;
            // This name now refers to the calendar column added by InitializeDGV, which reuses the
            // original column's name.
            dgvETA.Columns["WOGShippingETA"].DisplayIndex = 1;
            dgvETA.Columns["WOGShipmentNumber"].DisplayIndex = 2;
            dgvETA.Columns["WOGWONumber"].DisplayIndex = 3;
            dgvETA.Columns["WOGSONumber"].DisplayIndex = 4;
            dgvETA.Columns["WOGLineNumber"].DisplayIndex = 5;
            dgvETA.Columns["WOGStatusString"].DisplayIndex = 6;
            dgvETA.Columns["WOGQtyLoaded"].DisplayIndex = 7;
            dgvETA.Columns["WOGQty"].DisplayIndex = 8;
            dgvETA.Columns["WOGWindowCount"].DisplayIndex = 9;
            dgvETA.Columns["WOGShippingName"].DisplayIndex = 10;            
            dgvETA.Columns["WOGAddress1"].DisplayIndex = 11;
            dgvETA.Columns["WOGAddress2"].DisplayIndex = 12;
            dgvETA.Columns["WOGAddress3"].DisplayIndex = 13;
            dgvETA.Columns["WOGCity"].DisplayIndex = 14;
            dgvETA.Columns["WOGState"].DisplayIndex = 15;
            dgvETA.Columns["WOGShipZone"].DisplayIndex = 16;
            dgvETA.Columns["WOGShipMethod"].DisplayIndex = 17;
        }

        /// <summary>
        /// Loads both tables and binds the per-work-order-group one. It then hides the key columns,
        /// sets header texts and widths, and swaps the ETA column for a date and time editor.
        /// </summary>
        private void InitializeDGV()
        {
            Cursor.Current = Cursors.WaitCursor;

            dgvETA.Rows.Clear();
            dgvETA.AlternatingRowsDefaultCellStyle.BackColor = m_oSchedulerConfig.AlternateRowColor;

            // The order matters: GetETADataPerDrop reads m_oDataPerWOG, so the per-group table
            // must be assigned first.
            m_oDataPerWOG = GetETADataPerWOG();
            m_oDataPerDrop = GetETADataPerDrop();

            // Binding generates the grid columns from the table's columns, and every lookup by
            // name below depends on that.
            dgvETA.DataSource = m_oDataPerWOG;

            // These keys and flags stay in the table for matching and saving, but the user does
            // not see them.
            dgvETA.Columns["WOGShipmentID"].Visible = false;
            dgvETA.Columns["WOGWorkOrderGroupID"].Visible = false;
            dgvETA.Columns["WOGClientID"].Visible = false;
            dgvETA.Columns["WOGQuoteShippingID"].Visible = false;
            dgvETA.Columns["WOGClientShippingID"].Visible = false;
            dgvETA.Columns["WOGAddressOverride"].Visible = false;
            dgvETA.Columns["WOGStatus"].Visible = false;

            dgvETA.Columns["WOGShipmentNumber"].HeaderText = "Shipment#";
            dgvETA.Columns["WOGWONumber"].HeaderText = "WO#";
            dgvETA.Columns["WOGSONumber"].HeaderText = "SO#";
            dgvETA.Columns["WOGLineNumber"].HeaderText = "Line#";
            dgvETA.Columns["WOGStatusString"].HeaderText = "Status";
            dgvETA.Columns["WOGQtyLoaded"].HeaderText = "Qty Loaded";
            dgvETA.Columns["WOGQty"].HeaderText = "Qty";
            dgvETA.Columns["WOGWindowCount"].HeaderText = "Window Count";
            dgvETA.Columns["WOGShippingName"].HeaderText = "Shipping Name";            
            dgvETA.Columns["WOGAddress1"].HeaderText = "Address 1";
            dgvETA.Columns["WOGAddress2"].HeaderText = "Address 2";
            dgvETA.Columns["WOGAddress3"].HeaderText = "Address 3";
            dgvETA.Columns["WOGCity"].HeaderText = "City";
            dgvETA.Columns["WOGState"].HeaderText = "State";
            dgvETA.Columns["WOGShipZone"].HeaderText = "Ship Zone";
            dgvETA.Columns["WOGShipMethod"].HeaderText = "Ship Method";
            dgvETA.Columns["WOGDropNumber"].HeaderText = "Drop#";
            dgvETA.Columns["WOGShippingETA"].HeaderText = "ETA";

            dgvETA.Columns["WOGShipmentNumber"].Width = 70;
            dgvETA.Columns["WOGWONumber"].Width = 50;
            dgvETA.Columns["WOGSONumber"].Width = 50;
            dgvETA.Columns["WOGLineNumber"].Width = 50;
            dgvETA.Columns["WOGStatusString"].Width = 60;
            dgvETA.Columns["WOGQtyLoaded"].Width = 50;
            dgvETA.Columns["WOGQty"].Width = 40;
            dgvETA.Columns["WOGWindowCount"].Width = 50;
            dgvETA.Columns["WOGShippingName"].Width = 120;            
            dgvETA.Columns["WOGAddress1"].Width = 120;
            dgvETA.Columns["WOGAddress2"].Width = 120;
            dgvETA.Columns["WOGAddress3"].Width = 120;
            dgvETA.Columns["WOGCity"].Width = 120;
            dgvETA.Columns["WOGState"].Width = 50;
            dgvETA.Columns["WOGShipZone"].Width = 100;
            dgvETA.Columns["WOGShipMethod"].Width = 100;
            dgvETA.Columns["WOGDropNumber"].Width = 50;
            dgvETA.Columns["WOGShippingETA"].Width = 160;


            // The generated column is replaced by a CalendarWithTimeColumn bound to the same data
            // property, so ETA cells edit as date and time. Column1 keeps its property values
            // after removal and passes them to the new column.
            DataGridViewColumn Column1 = dgvETA.Columns["WOGShippingETA"];
            dgvETA.Columns.Remove(dgvETA.Columns["WOGShippingETA"]);
            CalendarWithTimeColumn TheColumn1 = new CalendarWithTimeColumn();
            TheColumn1.Name = Column1.Name;
            TheColumn1.DataPropertyName = Column1.DataPropertyName;
            TheColumn1.DisplayIndex = Column1.DisplayIndex;
            TheColumn1.HeaderText = Column1.HeaderText;
            TheColumn1.Width = 160;
            // The new column is added at the end of the collection; Load later moves it to second
            // place in the display order.
            dgvETA.Columns.Add(TheColumn1);

            Cursor.Current = Cursors.Default;
        }

        private void PopulateDGV()
        {
            // Only the grid's DataSource changes here. The two tables are not synchronized here.
            if (btnAlternateView.Checked == true)
            {
                // Checked already names the view being switched to, because the click handler
                // flips it before calling here.
                dgvETA.DataSource = m_oDataPerDrop;
            }
            else
            {
                dgvETA.DataSource = m_oDataPerWOG;
            }
        }

        /// <summary>
        /// Runs GetDropETAPerWOG for the range in the two date pickers and post-processes each row:
        /// the work order number is cut at its first space, and a readable status name is added.
        /// </summary>
        private DataTable GetETADataPerWOG()
        {
            SqlDataAdapter sqlDA;
            DataSet dsCalendar = new DataSet();
            SqlConnection oFENMEROConn = null;
            SqlCommand oSQLCmd = null;
            // The connection is opened before the try block, so a failure to open it does not
            // reach the error dialog below and goes to the caller.
            oFENMEROConn = GetFENMEROConn();

            {
                try
                {
                    oSQLCmd = new SqlCommand("GetDropETAPerWOG", oFENMEROConn);
                    oSQLCmd.CommandType = CommandType.StoredProcedure;
                    oSQLCmd.Parameters.Add("@StartDate", SqlDbType.DateTime);
                    oSQLCmd.Parameters["@StartDate"].Value = dtpFrom.Value;
                    oSQLCmd.Parameters.Add("@EndDate", SqlDbType.DateTime);
                    oSQLCmd.Parameters["@EndDate"].Value = dtpTo.Value;
                    
                    sqlDA = new SqlDataAdapter(oSQLCmd);
                    // Fill creates the GetDropETA table only when it succeeds. After an exception
                    // the dialog has been shown and the table does not exist.
                    sqlDA.Fill(dsCalendar, "GetDropETA");
                }

                catch (Exception ex)
                {
                    ErrorHandler err = new ErrorHandler(ex);
                    err.ShowDialog();
                    err.Dispose();
                }

                finally
                {
                    if (oFENMEROConn != null)
                    {
                        oFENMEROConn.Close();
                        oFENMEROConn.Dispose();
                        oFENMEROConn = null;
                    }
                }
            }

            // After a failed query, the previously loaded table is kept if it has columns. On the
            // first load it has none, and GetETADataPerDrop returns a table with all the expected
            // column names but no rows, so the name lookups in InitializeDGV still succeed.
            if (dsCalendar.Tables["GetDropETA"] == null)
            {
                return m_oDataPerWOG.Columns.Count > 0 ? m_oDataPerWOG : GetETADataPerDrop();
            }

            // Added after the fill as an extra column that the query does not return.
            dsCalendar.Tables["GetDropETA"].Columns.Add("WOGStatusString");

            foreach (DataRow dr in dsCalendar.Tables["GetDropETA"].Rows)
            {
                string sWONum = Convert.ToString(dr["WOGWONumber"]);
                // Example: a work order number of "1234 A" is stored back as "1234". Values
                // without a space are left unchanged.
                if (sWONum.IndexOf(" ") >= 0)
                {
                    dr["WOGWONumber"] = sWONum.Substring(0, sWONum.IndexOf(" ")); 
                }

                // The integer status is cast to ScheduledStatus and stored as the enum's name; a
                // value with no named member is stored as its number.
                dr["WOGStatusString"] = Convert.ToString((ScheduledStatus)Convert.ToInt32(dr["WOGStatus"]));
            }

            return dsCalendar.Tables["GetDropETA"];
        }

        /// <summary>
        /// Builds the per-drop view from m_oDataPerWOG, with every column left at the default
        /// string type. Each group row is compared with the drop rows built so far: a match adds it
        /// into them, and otherwise it starts a new drop row.
        /// </summary>
        private DataTable GetETADataPerDrop()
        {
            DataTable dtETA = new DataTable(); 
            dtETA.Columns.Add("WOGShipmentNumber");
            dtETA.Columns.Add("WOGWONumber");
            dtETA.Columns.Add("WOGSONumber");
            dtETA.Columns.Add("WOGLineNumber");
            dtETA.Columns.Add("WOGStatus");
            dtETA.Columns.Add("WOGStatusString");
            dtETA.Columns.Add("WOGQty");
            dtETA.Columns.Add("WOGQtyLoaded");
            dtETA.Columns.Add("WOGWindowCount");
            dtETA.Columns.Add("WOGShippingName");            
            dtETA.Columns.Add("WOGAddress1");
            dtETA.Columns.Add("WOGAddress2");
            dtETA.Columns.Add("WOGAddress3");
            dtETA.Columns.Add("WOGCity");
            dtETA.Columns.Add("WOGState");
            dtETA.Columns.Add("WOGShipZone");
            dtETA.Columns.Add("WOGShipMethod");
            dtETA.Columns.Add("WOGDropNumber");
            dtETA.Columns.Add("WOGShippingETA");

            // Key columns kept for matching and saving; InitializeDGV hides them.
            dtETA.Columns.Add("WOGShipmentID");
            dtETA.Columns.Add("WOGWorkOrderGroupID");
            dtETA.Columns.Add("WOGClientID");
            dtETA.Columns.Add("WOGQuoteShippingID");
            dtETA.Columns.Add("WOGClientShippingID");
            dtETA.Columns.Add("WOGAddressOverride");

            foreach (DataRow rowETAWOG in m_oDataPerWOG.Rows)
            {
                Boolean blAddRow = true;
                foreach (DataRow rowETADrop in dtETA.Rows)
                {
                    // Rows merge only within the same shipment. Within it they merge when all five
                    // address fields are equal, or when neither row has WOGAddressOverride "1" and
                    // both carry the same client shipping ID.
                    if (Convert.ToString(rowETAWOG["WOGShipmentID"]) == Convert.ToString(rowETADrop["WOGShipmentID"]))
                    {
                        if ((Convert.ToString(rowETAWOG["WOGAddress1"]) == Convert.ToString(rowETADrop["WOGAddress1"])
                             && Convert.ToString(rowETAWOG["WOGAddress2"]) == Convert.ToString(rowETADrop["WOGAddress2"])
                             && Convert.ToString(rowETAWOG["WOGAddress3"]) == Convert.ToString(rowETADrop["WOGAddress3"])
                             && Convert.ToString(rowETAWOG["WOGCity"]) == Convert.ToString(rowETADrop["WOGCity"])
                             && Convert.ToString(rowETAWOG["WOGState"]) == Convert.ToString(rowETADrop["WOGState"]))
                             || (Convert.ToString(rowETAWOG["WOGAddressOverride"]) != "1" && Convert.ToString(rowETADrop["WOGAddressOverride"]) != "1"
                                 && Convert.ToString(rowETAWOG["WOGClientShippingID"]) == Convert.ToString(rowETADrop["WOGClientShippingID"])))
                        {
                            // A match means no new drop row is created for this group row.
                            blAddRow = false;
                            // Worked example: a drop row with WO "1001", Qty 3, Qty Loaded 1 and
                            // Window Count 6, plus a matching group row with WO "1002", Qty 2, Qty
                            // Loaded 2 and Window Count 4, gives "1001, 1002", 5, 3 and 10. The
                            // loop does not stop at the first match, so a group row adds into
                            // every drop row it matches.
                            rowETADrop["WOGWONumber"] = Convert.ToString(rowETADrop["WOGWONumber"]) + ", " + Convert.ToString(rowETAWOG["WOGWONumber"]);
                            rowETADrop["WOGQtyLoaded"] = Convert.ToString(Convert.ToInt32(rowETADrop["WOGQtyLoaded"]) + Convert.ToInt32(rowETAWOG["WOGQtyLoaded"]));
                            rowETADrop["WOGQty"] = Convert.ToString(Convert.ToInt32(rowETADrop["WOGQty"]) + Convert.ToInt32(rowETAWOG["WOGQty"]));
                            rowETADrop["WOGWindowCount"] = Convert.ToString(Convert.ToInt32(rowETADrop["WOGWindowCount"]) + Convert.ToInt32(rowETAWOG["WOGWindowCount"]));
                        }
                    }
                }
                if (blAddRow == true)
                {
                    // The first group row of each drop supplies the text fields, the drop number
                    // and the ETA. Rows merged in later change only the work order list and the
                    // three counts.
                    DataRow newRow = dtETA.NewRow();

                    newRow["WOGShipmentNumber"] = Convert.ToString(rowETAWOG["WOGShipmentNumber"]);
                    newRow["WOGWONumber"] = Convert.ToString(rowETAWOG["WOGWONumber"]);
                    newRow["WOGSONumber"] = Convert.ToString(rowETAWOG["WOGSONumber"]);
                    newRow["WOGLineNumber"] = Convert.ToString(rowETAWOG["WOGLineNumber"]);
                    newRow["WOGStatus"] = Convert.ToString(rowETAWOG["WOGStatus"]);
                    newRow["WOGStatusString"] = Convert.ToString(rowETAWOG["WOGStatusString"]);
                    newRow["WOGQtyLoaded"] = Convert.ToString(rowETAWOG["WOGQtyLoaded"]);
                    newRow["WOGQty"] = Convert.ToString(rowETAWOG["WOGQty"]);
                    newRow["WOGWindowCount"] = Convert.ToString(rowETAWOG["WOGWindowCount"]);
                    newRow["WOGShippingName"] = Convert.ToString(rowETAWOG["WOGShippingName"]);                    
                    newRow["WOGAddress1"] = Convert.ToString(rowETAWOG["WOGAddress1"]);
                    newRow["WOGAddress2"] = Convert.ToString(rowETAWOG["WOGAddress2"]);
                    newRow["WOGAddress3"] = Convert.ToString(rowETAWOG["WOGAddress3"]);
                    newRow["WOGCity"] = Convert.ToString(rowETAWOG["WOGCity"]);
                    newRow["WOGState"] = Convert.ToString(rowETAWOG["WOGState"]);
                    newRow["WOGShipZone"] = Convert.ToString(rowETAWOG["WOGShipZone"]);
                    newRow["WOGShipMethod"] = Convert.ToString(rowETAWOG["WOGShipMethod"]);
                    newRow["WOGDropNumber"] = Convert.ToString(rowETAWOG["WOGDropNumber"]);
                    // A null ETA leaves the new row's ETA as DBNull.
                    if (rowETAWOG["WOGShippingETA"] != DBNull.Value)
                    {
                        newRow["WOGShippingETA"] = Convert.ToDateTime(rowETAWOG["WOGShippingETA"]);
                    }
                    newRow["WOGShipmentID"] = Convert.ToString(rowETAWOG["WOGShipmentID"]);
                    newRow["WOGWorkOrderGroupID"] = Convert.ToString(rowETAWOG["WOGWorkOrderGroupID"]);
                    newRow["WOGClientID"] = Convert.ToString(rowETAWOG["WOGClientID"]);
                    newRow["WOGQuoteShippingID"] = Convert.ToString(rowETAWOG["WOGQuoteShippingID"]);                    
                    dtETA.Rows.Add(newRow);
                }
            }
            return dtETA; 
        }

        /// <summary>
        /// Copies drop numbers and ETAs from the table on screen to the matching rows of the other
        /// table. The view currently checked decides which table is the source. A null ETA in the
        /// source leaves the target's ETA as it was, but the drop number is always copied.
        /// Switching views and Save both run this.
        /// </summary>
        public void SyncDataTables()
        {
            // In the per-drop view the drop rows are the source. Every group row that matches a
            // drop row receives its drop number and, when set, its ETA, so all groups folded into
            // one drop end up with the same values.
            if (btnAlternateView.Checked == true)
            {
                foreach (DataRow rowETADrop in m_oDataPerDrop.Rows)
                {
                    foreach (DataRow rowETAWOG in m_oDataPerWOG.Rows)
                    {
                        // Same matching rule as in GetETADataPerDrop: same shipment, then either
                        // an equal full address or equal client shipping IDs with no override on
                        // either side.
                        if (Convert.ToString(rowETADrop["WOGShipmentID"]) == Convert.ToString(rowETAWOG["WOGShipmentID"]))
                        {
                            if ((Convert.ToString(rowETADrop["WOGAddress1"]) == Convert.ToString(rowETAWOG["WOGAddress1"])
                                 && Convert.ToString(rowETADrop["WOGAddress2"]) == Convert.ToString(rowETAWOG["WOGAddress2"])
                                 && Convert.ToString(rowETADrop["WOGAddress3"]) == Convert.ToString(rowETAWOG["WOGAddress3"])
                                 && Convert.ToString(rowETADrop["WOGCity"]) == Convert.ToString(rowETAWOG["WOGCity"])
                                 && Convert.ToString(rowETADrop["WOGState"]) == Convert.ToString(rowETAWOG["WOGState"]))
                                 || (Convert.ToString(rowETADrop["WOGAddressOverride"]) != "1" && Convert.ToString(rowETAWOG["WOGAddressOverride"]) != "1"
                                     && Convert.ToString(rowETADrop["WOGClientShippingID"]) == Convert.ToString(rowETAWOG["WOGClientShippingID"])))
                            {
                                rowETAWOG["WOGDropNumber"] = Convert.ToString(rowETADrop["WOGDropNumber"]);
                                if (rowETADrop["WOGShippingETA"] != DBNull.Value)
                                {
                                    rowETAWOG["WOGShippingETA"] = Convert.ToDateTime(rowETADrop["WOGShippingETA"]);
                                }
                            }
                        }
                    }
                }
            }
            else
            {
                // In the per-group view each group row writes into every drop row it matches. When
                // several groups match one drop row, the last one in m_oDataPerWOG order decides
                // its values.
                foreach (DataRow rowETAWOG in m_oDataPerWOG.Rows)
                {
                    foreach (DataRow rowETADrop in m_oDataPerDrop.Rows)
                    {
                        if (Convert.ToString(rowETAWOG["WOGShipmentID"]) == Convert.ToString(rowETADrop["WOGShipmentID"]))
                        {
                            if ((Convert.ToString(rowETAWOG["WOGAddress1"]) == Convert.ToString(rowETADrop["WOGAddress1"])
                                 && Convert.ToString(rowETAWOG["WOGAddress2"]) == Convert.ToString(rowETADrop["WOGAddress2"])
                                 && Convert.ToString(rowETAWOG["WOGAddress3"]) == Convert.ToString(rowETADrop["WOGAddress3"])
                                 && Convert.ToString(rowETAWOG["WOGCity"]) == Convert.ToString(rowETADrop["WOGCity"])
                                 && Convert.ToString(rowETAWOG["WOGState"]) == Convert.ToString(rowETADrop["WOGState"]))
                                 || (Convert.ToString(rowETAWOG["WOGAddressOverride"]) != "1" && Convert.ToString(rowETADrop["WOGAddressOverride"]) != "1"
                                     && Convert.ToString(rowETAWOG["WOGClientShippingID"]) == Convert.ToString(rowETADrop["WOGClientShippingID"])))
                            {
                                rowETADrop["WOGDropNumber"] = Convert.ToString(rowETAWOG["WOGDropNumber"]);
                                if (rowETAWOG["WOGShippingETA"] != DBNull.Value)
                                {
                                    rowETADrop["WOGShippingETA"] = Convert.ToDateTime(rowETAWOG["WOGShippingETA"]);
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Builds the recipient list for sending: one row per distinct client and address among the
        /// group rows. It uses the same address rule as the drop grouping, but keyed on client ID
        /// instead of shipment ID.
        /// </summary>
        private DataTable GetClientShippingTable()
        {
            DataTable dtClientShipping = new DataTable();
            bool blAddRow = true;

            dtClientShipping.Columns.Add("ClientID");
            dtClientShipping.Columns.Add("ClientName");
            dtClientShipping.Columns.Add("chkEmail");
            // The two check columns are typed Boolean; all other columns keep the default string
            // type.
            dtClientShipping.Columns["chkEmail"].DataType = Type.GetType("System.Boolean");
            dtClientShipping.Columns.Add("EmailAddress");
            dtClientShipping.Columns.Add("chkFax");
            dtClientShipping.Columns["chkFax"].DataType = Type.GetType("System.Boolean");
            dtClientShipping.Columns.Add("FaxNumber");
            dtClientShipping.Columns.Add("Address1");
            dtClientShipping.Columns.Add("Address2");
            dtClientShipping.Columns.Add("Address3");
            dtClientShipping.Columns.Add("City");
            dtClientShipping.Columns.Add("State");
            dtClientShipping.Columns.Add("ClientShippingID");
            dtClientShipping.Columns.Add("AddressOverride");

            foreach (DataRow WOGRow in m_oDataPerWOG.Rows)
            {
                blAddRow = true;
                foreach (DataRow CSRow in dtClientShipping.Rows)
                {
                    if (Convert.ToString(WOGRow["WOGClientID"]) == Convert.ToString(CSRow["ClientID"]))
                    {
                        if ((Convert.ToString(WOGRow["WOGAddress1"]) == Convert.ToString(CSRow["Address1"])
                            && Convert.ToString(WOGRow["WOGAddress2"]) == Convert.ToString(CSRow["Address2"])
                            && Convert.ToString(WOGRow["WOGAddress3"]) == Convert.ToString(CSRow["Address3"])
                            && Convert.ToString(WOGRow["WOGCity"]) == Convert.ToString(CSRow["City"])
                            && Convert.ToString(WOGRow["WOGState"]) == Convert.ToString(CSRow["State"]))
                            ||(Convert.ToString(WOGRow["WOGAddressOverride"]) != "1" && Convert.ToString(CSRow["AddressOverride"]) != "1"
                                && Convert.ToString(WOGRow["WOGClientShippingID"]) == Convert.ToString(CSRow["ClientShippingID"]))) 
                        {
                            // Once any existing row matches, this group row adds nothing; unlike
                            // the drop grouping, nothing is summed here.
                            blAddRow = false;
                        }
                    }
                }
                if (blAddRow == true)
                {
                    DataRow newRow = dtClientShipping.NewRow();
                    // Each new recipient row costs one database call, and the duplicates found
                    // above skip it.
                    DataRow EmailRow = GetShippingEmailFax(Convert.ToString(WOGRow["WOGClientID"]), Convert.ToString(WOGRow["WOGClientShippingID"]), Convert.ToString(WOGRow["WOGQuoteShippingID"]));

                    newRow["ClientID"] = Convert.ToString(WOGRow["WOGClientID"]);
                    newRow["ClientName"] = Convert.ToString(EmailRow["ClientName"]);
                    // Email is checked by default; chkFax is left as DBNull.
                    newRow["chkEmail"] = true;
                    newRow["EmailAddress"] = Convert.ToString(EmailRow["ShipEmail"]);
                    // The shipping email falls back to the billing email when it is empty or null,
                    // and the fax number below follows the same rule.
                    if (Convert.ToString(newRow["EmailAddress"]).Length == 0)
                    {
                        newRow["EmailAddress"] = Convert.ToString(EmailRow["BillEmail"]);
                    }
                    newRow["FaxNumber"] = Convert.ToString(EmailRow["ShipFax"]);
                    if (Convert.ToString(newRow["FaxNumber"]).Length == 0)
                    {
                        newRow["FaxNumber"] = Convert.ToString(EmailRow["BillFax"]);
                    }
                    newRow["Address1"] = Convert.ToString(WOGRow["WOGAddress1"]);
                    newRow["Address2"] = Convert.ToString(WOGRow["WOGAddress2"]);
                    newRow["Address3"] = Convert.ToString(WOGRow["WOGAddress3"]);
                    newRow["City"] = Convert.ToString(WOGRow["WOGCity"]);
                    newRow["State"] = Convert.ToString(WOGRow["WOGState"]);
                    newRow["ClientShippingID"] = Convert.ToString(WOGRow["WOGClientShippingID"]);
                    newRow["AddressOverride"] = Convert.ToString(WOGRow["WOGAddressOverride"]);
                    dtClientShipping.Rows.Add(newRow);
                }
            }
            return dtClientShipping;
        }

        /// <summary>
        /// Looks up the client name and the shipping and billing email and fax through
        /// GetClientEmailFaxByAddressAndID, keyed by the quote shipping ID, and returns the first
        /// row.
        /// </summary>
        private DataRow GetShippingEmailFax(string sClientID, string sClientShippingID, string sQuoteShippingID)
        {
            SqlDataAdapter sqlDA;
            DataSet dsEmailFax = new DataSet();
            SqlConnection oFENMEROConn = null;
            SqlCommand oSQLCmd = null;
            oFENMEROConn = GetFENMEROConn();

            {
                try
                {
                    oSQLCmd = new SqlCommand("GetClientEmailFaxByAddressAndID", oFENMEROConn);
                    oSQLCmd.CommandType = CommandType.StoredProcedure;
                    oSQLCmd.Parameters.Add("@QuoteShipID", SqlDbType.VarChar);
                    oSQLCmd.Parameters["@QuoteShipID"].Value = sQuoteShippingID;

                    sqlDA = new SqlDataAdapter(oSQLCmd);
                    sqlDA.Fill(dsEmailFax, "ShipEmailFax");
                }

                catch (Exception ex)
                {
                    ErrorHandler err = new ErrorHandler(ex);
                    err.ShowDialog();
                    err.Dispose();
                }

                finally
                {
                    if (oFENMEROConn != null)
                    {
                        oFENMEROConn.Close();
                        oFENMEROConn.Dispose();
                        oFENMEROConn = null;
                    }
                }
            }

            // When the query failed, an empty table is created with exactly the columns that
            // GetClientShippingTable reads, so those reads give empty strings instead of failing.
            if (dsEmailFax.Tables["ShipEmailFax"] == null)
            {
                DataTable dtEmailFax = dsEmailFax.Tables.Add("ShipEmailFax");
                dtEmailFax.Columns.Add("ClientName");
                dtEmailFax.Columns.Add("ShipEmail");
                dtEmailFax.Columns.Add("BillEmail");
                dtEmailFax.Columns.Add("ShipFax");
                dtEmailFax.Columns.Add("BillFax");
            }

            // This is also the result when the query returns no rows: a detached blank row whose
            // fields are all DBNull.
            DataRow drEmailFax = dsEmailFax.Tables["ShipEmailFax"].NewRow();

            if (dsEmailFax.Tables["ShipEmailFax"].Rows.Count > 0)
            {
                drEmailFax = dsEmailFax.Tables["ShipEmailFax"].Rows[0];
            }

            return drEmailFax;
        }

        /// <summary>
        /// Returns false when the save failed; the error has then been shown in the error dialog.
        /// </summary>
        public bool SaveETADataPerWOG()
        {
            // Writes each group's drop number and ETA into SessionValues under one new batch GUID,
            // then has SaveDropETAPerWOG apply that batch.
            SqlConnection oFENMEROConn = null;
            SqlCommand oSQLCmd = null;
            string strSQL = "INSERT INTO SessionValues (SessionID, GenericGUID, IntValue, DateTimeValue) VALUES(@SessionID, @GenericGUID, @IntValue, @DateTimeValue)";
            List<SqlCommand> lstInsertCmds = new List<SqlCommand>();
            oFENMEROConn = GetFENMEROConn();

            // The GUID ties all inserted rows of this save together and is the only parameter
            // passed to the stored procedure.
            Guid BatchID = Guid.NewGuid();

            foreach (DataRow dr in m_oDataPerWOG.Rows)
            {
                string strWorkOrderGroupID = Convert.ToString(dr["WOGWorkOrderGroupID"]);
                int? intDropID = null;
                // A null drop number is sent as 0. Any other value must convert to an integer, and
                // this conversion runs outside the try block.
                if (dr["WOGDropNumber"] != DBNull.Value)
                {
                    intDropID = Convert.ToInt32(dr["WOGDropNumber"]);
                }

                oSQLCmd = new SqlCommand(strSQL, oFENMEROConn);
                oSQLCmd.Parameters.Add("@SessionID", SqlDbType.UniqueIdentifier).Value = BatchID;
                // The work order group ID is sent as text in the GenericGUID column.
                oSQLCmd.Parameters.Add("@GenericGUID", SqlDbType.VarChar).Value = strWorkOrderGroupID;
                oSQLCmd.Parameters.Add("@IntValue", SqlDbType.Int).Value = intDropID ?? 0;
                
                // A null ETA is sent as SQL NULL rather than skipped, so every group row gets an
                // insert.
                if (dr["WOGShippingETA"] != DBNull.Value)
                {
                    DateTime dtShippingETA = Convert.ToDateTime(dr["WOGShippingETA"]);
                    oSQLCmd.Parameters.Add("@DateTimeValue", SqlDbType.DateTime).Value = dtShippingETA;
                }
                else
                {
                    oSQLCmd.Parameters.Add("@DateTimeValue", SqlDbType.DateTime).Value = DBNull.Value;
                }

                lstInsertCmds.Add(oSQLCmd);
            }

            {
                try
                {
                    // All inserts share the one connection opened above. If one fails, the later
                    // inserts and the procedure call do not run, and the method returns false.
                    foreach (SqlCommand oInsertCmd in lstInsertCmds)
                    {
                        oInsertCmd.ExecuteNonQuery();
                    }

                    // Reached only after every insert has succeeded.
                    oSQLCmd = new SqlCommand("SaveDropETAPerWOG", oFENMEROConn);
                    oSQLCmd.CommandType = CommandType.StoredProcedure;
                    oSQLCmd.Parameters.Add("@SessionID", SqlDbType.UniqueIdentifier);
                    oSQLCmd.Parameters["@SessionID"].Value = BatchID;
                    oSQLCmd.ExecuteNonQuery();
                }

                catch (Exception ex)
                {
                    ErrorHandler err = new ErrorHandler(ex);
                    err.ShowDialog();
                    err.Dispose();
                    return false;
                }

                finally
                {
                    if (oFENMEROConn != null)
                    {
                        oFENMEROConn.Close();
                        oFENMEROConn.Dispose();
                        oFENMEROConn = null;
                    }
                }
            }

            return true;
        }

        /// <summary>
        /// Opens a new connection on each call; every caller closes and disposes it in its finally
        /// block. A failure to open throws to the caller.
        /// </summary>
        private SqlConnection GetFENMEROConn()
        {
            SqlConnection oFENMEROConn;
            oFENMEROConn = new SqlConnection();
            oFENMEROConn.ConnectionString = m_oSchedulerConfig.FENMEROConnectionString;
            oFENMEROConn.Open();
            return oFENMEROConn;
        }

        #region UI Event Handlers

        /// <summary>
        /// Re-queries with the current date range and replaces both tables, dropping edits that
        /// were not saved; IsDirty is left unchanged. The per-group table must be loaded before the
        /// per-drop table is rebuilt from it.
        /// </summary>
        private void btnRefresh_Click(object sender, EventArgs e)
        {
            Cursor.Current = Cursors.WaitCursor;

            m_oDataPerWOG = GetETADataPerWOG();
            m_oDataPerDrop = GetETADataPerDrop();
            PopulateDGV();

            Cursor.Current = Cursors.Default;
        }

        private void chkAlternateView_CheckedChanged(object sender, EventArgs e)
        {
            Cursor.Current = Cursors.WaitCursor;
            
            // Edits in the view on screen are copied to the other table before switching.
            SyncDataTables();

            // SyncDataTables must run while Checked still names the view on screen, because it
            // uses Checked to pick the source table. Flipping first would copy the other table's
            // values over the edits. The button's state is flipped here by hand.
            if (btnAlternateView.Checked == true)
            {
                btnAlternateView.Checked = false;
            }
            else
            {
                btnAlternateView.Checked = true;
            }

            PopulateDGV();
            
            Cursor.Current = Cursors.Default;
        }

        /// <summary>
        /// Ends user editing: the grid goes back to programmatic editing, so cells stay closed
        /// until the enter handler opens one of the two editable columns again.
        /// </summary>
        private void dgvETA_CellEndEdit(object sender, DataGridViewCellEventArgs e)
        {
            m_UserEntered = false;
            dgvETA.EditMode = DataGridViewEditMode.EditProgrammatically; 
        }

        private void btnSave_Click(object sender, EventArgs e)
        {
            Cursor.Current = Cursors.WaitCursor;

            // Edits made in the per-drop view reach m_oDataPerWOG only through this sync, since
            // the save reads only that table.
            SyncDataTables();
            // SaveETADataPerWOG shows its own error dialog and does not rethrow, so the flag is
            // cleared only when the save succeeded.
            if (SaveETADataPerWOG())
            {
                IsDirty = false; 
            }
            
            Cursor.Current = Cursors.Default;
        }

        private void btnFax_Click(object sender, EventArgs e)
        {
            // A configured report ID is required; without one the handler shows an error and
            // stops.
            if (m_oSchedulerConfig.ShippingETAEmailFaxReportID.Length < 1)
            {
                MessageBox.Show("A report must be configured in order to send E-mail or fax messages for the shipping ETA", "Shipping",
                    MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }

            DataTable dtClientShipping = new DataTable();
            dtClientShipping = GetClientShippingTable();

            // The send form gets the recipient table and the per-group table. It is shown modally,
            // so this handler waits until it closes.
            frmSendETA frmSEta = new frmSendETA(dtClientShipping, m_oDataAccess, m_oDataPerWOG, m_clsAppObject, m_Icon); 
            frmSEta.ShowDialog();
        }

        /// <summary>
        /// Only the ETA column is formatted. A non-empty value is turned into text, parsed back
        /// into a DateTime and shown as MM/dd/yyyy hh:mm tt; for example, a time of 14:05 shows as
        /// 02:05 PM. Null or empty values, including DBNull, are shown as an empty string.
        /// </summary>
        private void dgvETA_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
            // The ETA column is looked up by name, which finds the calendar column swapped in by
            // InitializeDGV.
            if (e.ColumnIndex == this.dgvETA.Columns["WOGShippingETA"].Index && e.Value != null && e.Value != DBNull.Value && e.Value.ToString() != "")
            {
                DateTime SAValue = DateTime.Parse(Convert.ToString(e.Value));
                e.Value = string.Format("{0:MM/dd/yyyy hh:mm tt}", SAValue);
            }
            else if (e.ColumnIndex == this.dgvETA.Columns["WOGShippingETA"].Index)
            {
                if (e.Value == null || e.Value.ToString() == "")
                {
                    e.Value = "";
                }
            }
        }        

        /// <summary>
        /// Wired to CellEnter despite its name. Entering a data row's Drop# or ETA cell switches to
        /// edit-on-enter and sets m_UserEntered; other columns leave the edit mode as it was.
        /// </summary>
        private void dgvETA_CellClick(object sender, DataGridViewCellEventArgs e)
        {
            // Header cells report row index -1 and are ignored.
            if (e.RowIndex > -1)
            {
                if (e.ColumnIndex == dgvETA.Columns["WOGDropNumber"].Index || e.ColumnIndex == dgvETA.Columns["WOGShippingETA"].Index)
                {
                    dgvETA.EditMode = DataGridViewEditMode.EditOnEnter;
                    m_UserEntered = true;
                }
            }
        }

        /// <summary>
        /// Marks the control dirty only for the first change after the user entered an editable
        /// cell, then clears the flag. Changes made while the flag is clear are not counted.
        /// </summary>
        private void dgvETA_CellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            if (m_UserEntered == true)
            {
                IsDirty = true;
                m_UserEntered = false;
            }
        }

        #endregion 
    
        /// <summary>
        /// Exposes m_IsDirty outside the control. The value-change handler sets it, and a
        /// successful save clears it.
        /// </summary>
        public bool IsDirty
        {
            get
            {
                return m_IsDirty;
            }

            set
            {
                m_IsDirty = value;
            }
        }
    }
}
