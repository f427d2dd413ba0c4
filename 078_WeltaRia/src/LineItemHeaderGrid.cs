/*
 * A user control that shows, for each line item of a quotation, extra fields supplied by
 * programming points and lets the editable ones be changed in the grid. Initialize supplies the
 * application object, programming points and quote, and must come before UpdateData or any edit,
 * since both use all three. UpdateData rebuilds the columns from GetLineItemAdditionalInfoColumns
 * and the rows from GetLineItemAdditionalInfoForLine, keying each row by line item ID and keeping
 * the line items in a dictionary under the same key. When a cell edit is committed, the handler
 * finds the line item through that key, passes the new value to SaveLineItemAdditionalInfo, and
 * raises LineItemAdditionalInfoUpdated unless the save was cancelled.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.ProgrammingPoints;
using TenTec.Windows.iGridLib;

namespace WeltaRia {
    public partial class LineItemHeaderGrid : UserControl {
        public LineItemHeaderGrid() {
            InitializeComponent();
        }

        private clsApplicationObject m_oAppObject;
        /// <summary>
        /// Starts empty and is replaced by the programming point's column list on each
        /// PopulateColumns call.
        /// </summary>
        private IEnumerable<LineItemAdditionalInfoColumn> m_oColumns = new LineItemAdditionalInfoColumn[0];
        private AProgrammingPoints m_oProgrammingPoints;
        private clsQuotation m_oQuote;
        public event System.EventHandler LineItemAdditionalInfoUpdated;

        /// <summary>
        /// Maps line item ID text to its line item; filled by UpdateData and read by
        /// iGrid1_BeforeCommitEdit to find the item behind an edited row.
        /// </summary>
        private Dictionary<string, clsLineItem> m_oLoadedLims = new Dictionary<string, clsLineItem>();

        public clsQuotation Quote {
            get { return m_oQuote; }
            set {
                m_oQuote = value;
                // Update is Control.Update, which only redraws invalidated areas; rows keep the
                // previous quote's data until UpdateData runs.
                if (Visible == true) {
                    this.Update();
                }
            }
        }

        public void Initialize(clsApplicationObject appObject, AProgrammingPoints programmingPoints, clsQuotation quote) {
            m_oQuote = quote;
            m_oAppObject = appObject;
            m_oProgrammingPoints = programmingPoints;
            // Reads AppConfig here, so appObject must not be null.
            iGrid1.BackColorOddRows = m_oAppObject.AppConfig.AlternateRowColor;

        }

        /// <summary>
        /// Clears rows, the line-item map and columns before reloading. Every line item goes into
        /// the map, but a row is added only when its additional info has data; a LineItemID
        /// repeated across masters makes Dictionary.Add throw.
        /// </summary>
        public void UpdateData() {
            iGrid1.Rows.Clear();

            m_oLoadedLims.Clear();
            this.PopulateColumns();

            foreach (clsLineItemMaster oLim in m_oQuote.LineItemMasters) {
                foreach (clsLineItem oLineItem in oLim.LineItems) {
                    m_oLoadedLims.Add(oLineItem.LineItemID.ToString(), oLineItem);

                    var oAlii = new LineItemAdditionalInfoDataParam(m_oAppObject, m_oQuote, oLineItem);

                    m_oProgrammingPoints.GetLineItemAdditionalInfoForLine(oAlii);

                    if (oAlii.HasData) {
                        var oRow = iGrid1.Rows.Add();
                        oRow.Key = oLineItem.LineItemID.ToString();

                        oRow.Cells[0].Value = string.Format("{0}-{1}", oLim.Number, oLineItem.Number);

                        // Values fill columns 1 onward in order; with two configured columns the
                        // row has 3 cells, so a third value reaches iCol 3, hits 3 <= 3 and stops.
                        int iCol = 0;
                        foreach (LineItemAdditionalInfoValue oValue in oAlii.Data) {
                            iCol++;
                            if (oRow.Cells.Count <= iCol) {
                                break;
                            }
                            oRow.Cells[iCol].Value = oValue.Value;

                            // Marks a single cell read-only on top of its column's setting.
                            if (oValue.ReadOnly == true) {
                                oRow.Cells[iCol].ReadOnly = TenTec.Windows.iGridLib.iGBool.True;
                            }

                        }
                    }

                }
            }

            iGrid1.Cols.AutoWidth();
        }

        protected void OnLineItemAdditionalInfoUpdated() {
            if (LineItemAdditionalInfoUpdated != null) {
                LineItemAdditionalInfoUpdated(this, new System.EventArgs());
            }
        }

        /// <summary>
        /// Cancels the edit when the row or column key is empty, or when the programming point sets
        /// Cancel; otherwise it raises LineItemAdditionalInfoUpdated and lets the edit commit.
        /// </summary>
        private void iGrid1_BeforeCommitEdit(object sender, iGBeforeCommitEditEventArgs e) {
            string strLineItemId = iGrid1.Rows[e.RowIndex].Key;
            string strColKey = iGrid1.Cols[e.ColIndex].Key;
            if (string.IsNullOrEmpty(strLineItemId) == false && string.IsNullOrEmpty(strColKey) == false) {
                // Row keys and map entries come from the same UpdateData run, so the lookup finds
                // the item.
                var oParam = new LineItemAdditionalInfoSaveFieldParam(m_oAppObject, m_oQuote, m_oLoadedLims[strLineItemId], strColKey, e.NewValue);
                m_oProgrammingPoints.SaveLineItemAdditionalInfo(oParam);

                if (oParam.Cancel == true) {
                    e.Result = iGEditResult.Cancel;
                    return;
                }

                OnLineItemAdditionalInfoUpdated();

            } else {
                e.Result = iGEditResult.Cancel;
            }
        }

         private void PopulateColumns() {
            iGrid1.Cols.Clear();
            var oParam = new LineItemAdditionalInfoColumnsParam(m_oAppObject, m_oQuote);
            m_oProgrammingPoints.GetLineItemAdditionalInfoColumns(oParam);
            m_oColumns = oParam.Columns;

            // Fixed, read-only first column that stays visible when the grid is grouped.
            iGCol  oCol = iGrid1.Cols.Add("FENMERO_LINE", "Line");
            oCol.CellStyle.ReadOnly = iGBool.True;
            oCol.ShowWhenGrouped = true;

            foreach (LineItemAdditionalInfoColumn oColInfo in m_oColumns) {
                oCol = iGrid1.Cols.Add(oColInfo.Key,  oColInfo.Header);
                oCol.CellStyle.ReadOnly = oColInfo.Editable ? iGBool.False : iGBool.True;
                oCol.ShowWhenGrouped = true;

                // A FormatProvider takes precedence; FormatString is applied only when no provider
                // is given.
                if (oColInfo.FormatProvider != null) {
                    oCol.CellStyle.FormatProvider = oColInfo.FormatProvider;
                } else if(string.IsNullOrEmpty(oColInfo.FormatString) == false) {
                    oCol.CellStyle.FormatString = oColInfo.FormatString;
                }

                // Non-editable columns are shown in gray italic to mark them read-only.
                if (oColInfo.Editable == false) {
                    oCol.CellStyle.Font = new System.Drawing.Font(iGrid1.Font, System.Drawing.FontStyle.Italic);
                    oCol.CellStyle.ForeColor = System.Drawing.Color.Gray;
                }

                oCol.CellStyle.ValueType = oColInfo.DataType;

                // Editor choice runs in order: DateTime columns always get the calendar even if
                // PopupTextEdit is set, then the text popup, then the list box, which omits
                // EditEnabled unlike the other two. Other editable columns keep the grid's default
                // editor.
                if (oColInfo.Editable == true) {
                    if (oColInfo.DataType == typeof(System.DateTime)) {
                        oCol.CellStyle.DropDownControl = new LineItemHeaderGrid.DropDownCalendar();
                        oCol.CellStyle.TypeFlags = iGCellTypeFlags.DisplayStringCollection | iGCellTypeFlags.DropDownControl |iGCellTypeFlags.EditEnabled;
                    } else if (oColInfo.PopupTextEdit) {
                        oCol.CellStyle.DropDownControl = new LineItemHeaderGrid.TextPopup();
                        oCol.CellStyle.TypeFlags = iGCellTypeFlags.DisplayStringCollection | iGCellTypeFlags.DropDownControl |iGCellTypeFlags.EditEnabled;
                    } else if (oColInfo.ListBoxEdit == true) {
                        var oLB = new iGDropDownList();
                        oLB.AutoSubstitution = true;
                        foreach (var oItem in oColInfo.ListBoxItems) oLB.Items.Add(oItem);
                        oCol.CellStyle.DropDownControl = oLB;
                        oCol.CellStyle.TypeFlags = iGCellTypeFlags.DisplayStringCollection | iGCellTypeFlags.DropDownControl;
                    }
                }
            }
        }
    }
}
