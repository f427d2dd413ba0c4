/*
 * Lets the user reorder workflow statuses on a working copy, then writes the new order back to the
 * caller's list on OK. ReorderList renumbers the copy so Default comes first, then FirstStep, then
 * the None statuses, then Final, and records the range the None statuses occupy. LoadStatusGrid
 * calls it and redraws the grid, where only None rows have an editable Order cell. Orders change
 * either by typing a number, which CellEndEdit applies by shifting the statuses in between, or by
 * dragging one None row onto another; btnOk_Click then numbers the statuses by row position.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;

namespace ZALDETIA.CenterpointUI
{
    public partial class FormEditWorkflowStatusOrder : Form
    {
        HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

        /// <summary>
        /// The caller's list, received by ref; it is cleared and refilled in btnOk_Click and
        /// CopyTempElements, so Cancel leaves it unchanged.
        /// </summary>
        private WorkflowStatusList m_alWSL;
        private WorkflowStatusList m_alTemp;
        /// <summary>
        /// CellBeginEdit returns early while LoadStatusGrid is filling the grid.
        /// </summary>
        private bool m_bIsLoading;
        /// <summary>
        /// Cell value at the start of an edit; CellEndEdit compares against it and restores it on
        /// bad input.
        /// </summary>
        private object m_OldValue;
        /// <summary>
        /// Lowest and highest order a None status may take, set by ReorderList and enforced in
        /// CellEndEdit.
        /// </summary>
        private int m_iMinOrder;
        private int m_iMaxOrder;

        #region Drag n Drop Orders

        /// <summary>
        /// Row under the left-button press, the DragSize box around that point that the cursor must
        /// leave to start a drag, and the row under the drop point.
        /// </summary>
        private int m_iDragRowIndex;
        private int m_iDropRowIndex;
        private Rectangle m_dragBox;

        #endregion

        public FormEditWorkflowStatusOrder(ref WorkflowStatusList wsl, Icon appIcon)
        {
            InitializeComponent();
            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            m_alWSL = wsl;
            this.Icon = appIcon;
            m_alTemp = m_alWSL.Clone();

            LoadStatusGrid();

            dataGridViewStatusOrder.AllowDrop = true;
        }

        #region Event Handlers

        private void dataGridViewStatusOrder_CellBeginEdit(object sender, DataGridViewCellCancelEventArgs e)
        {
            if (m_bIsLoading)
                return;

            if (e.RowIndex < 0)
                return;

            DataGridViewRow dgRow = dataGridViewStatusOrder.Rows[e.RowIndex];
            m_OldValue = dgRow.Cells[e.ColumnIndex].Value;
        }

        private void dataGridViewStatusOrder_CellEndEdit(object sender, DataGridViewCellEventArgs e)
        {
            if (e.RowIndex < 0)
                return;

            DataGridViewRow dgRow = dataGridViewStatusOrder.Rows[e.RowIndex];

            // Leaving an unchanged cell does nothing; even if this check is passed with iNew equal
            // to iOld, the shift loop below changes no order.
            if (m_OldValue != null && dgRow.Cells[e.ColumnIndex].Value != null)
            {
                if (m_OldValue.Equals(dgRow.Cells[e.ColumnIndex].Value))
                    return;
            }

            if (dgRow.Cells[ColumnStatusOrder.Index].Value == null)
            {
                ZALDETIABox.Show(CenterpointUIResources.Strings.ThisOrderCellMustContainANumericalValue, CenterpointUIResources.Strings.UpdateOrder);

                dgRow.Cells[ColumnStatusOrder.Index].Value = m_OldValue;
                return;
            }

            int iOld = Convert.ToInt32(m_OldValue);
            int iNew = 0;
            // Text that is not an integer leaves iNew at 0, which is below m_iMinOrder (always at
            // least 1) and so fails the bounds check.
            int.TryParse(dgRow.Cells[ColumnStatusOrder.Index].Value.ToString(), out iNew);

            bool b = false;

            if (iNew < m_iMinOrder || iNew > m_iMaxOrder)
            {
                ZALDETIABox.Show(CenterpointUIResources.Strings.OrderValueMustBeBetween + m_iMinOrder.ToString() + CenterpointUIResources.Strings.And + m_iMaxOrder.ToString() + ".", CenterpointUIResources.Strings.StatusOrderOutOfBounds);
                dgRow.Cells[e.ColumnIndex].Value = iOld;
                return;
            }

            // Moves the edited status from iOld to iNew and closes the gap: when moving later,
            // orders in (iOld, iNew] drop by one; when moving earlier, orders in [iNew, iOld) rise
            // by one. The flag b keeps the moved status out of the shift. Example: A=3, B=4, C=5;
            // moving A to 5 gives A=5, B=3, C=4.
            foreach (WorkflowStatus ws in m_alTemp)
            {
                b = false;
                if (ws.StatusOrder == iOld)
                {
                    ws.StatusOrder = iNew;
                    b = true;
                }

                if (!b)
                {
                    if (iNew > iOld)
                    {
                        if (ws.StatusOrder > iOld && ws.StatusOrder <= iNew)
                            ws.StatusOrder -= 1;
                    }
                    else if (ws.StatusOrder < iOld && ws.StatusOrder >= iNew)
                        ws.StatusOrder += 1;
                }
            }

            LoadStatusGrid();
        }

        private void btnOk_Click(object sender, EventArgs e)
        {
            m_alWSL.Clear();
            // Rows.Count equals the number of statuses because AllowUserToAddRows is false, so
            // there is no blank new row. Each status gets its 1-based row position as its order,
            // which is how drag moves take effect; the Order cells are not read.
            for (int i = 1; i <= dataGridViewStatusOrder.Rows.Count; i++)
            {
                WorkflowStatus ws = (WorkflowStatus)dataGridViewStatusOrder.Rows[i - 1].Tag;
                ws.StatusOrder = i;
                m_alWSL.Add(ws);
            }

            this.DialogResult = DialogResult.OK;
        }

        #region Drag n Drop dataGridViewStatusOrder

        private void dataGridViewStatusOrder_MouseDown(object sender, MouseEventArgs e)
        {
            // HitTest gives -1 outside a data row; m_dragBox is then empty, so MouseMove starts no
            // drag.
            int iRow = dataGridViewStatusOrder.HitTest(e.X, e.Y).RowIndex;

            if (e.Button == MouseButtons.Left)
            {
                // If the mouse moves outside the rectangle, start the drag.
                m_iDragRowIndex = iRow;
                if (m_iDragRowIndex >= 0) 
                {
                    Size dragSize = SystemInformation.DragSize;
                    m_dragBox = new Rectangle(new Point(e.X - (dragSize.Width / 2), e.Y - (dragSize.Height / 2)), dragSize);
                }
                else
                    m_dragBox = Rectangle.Empty;
            }
        }

        private void dataGridViewStatusOrder_MouseMove(object sender, MouseEventArgs e)
        {
            if ((e.Button & MouseButtons.Left) == MouseButtons.Left)
            {
                // A drag begins only after the cursor leaves the box around the press point, so a
                // plain click does not start one; the row itself is the drag data.
                if (m_dragBox != Rectangle.Empty && !m_dragBox.Contains(e.X, e.Y))
                    this.dataGridViewStatusOrder.DoDragDrop(dataGridViewStatusOrder.Rows[m_iDragRowIndex], DragDropEffects.Move);
            }
        }

        private void dataGridViewStatusOrder_DragDrop(object sender, DragEventArgs e)
        {
            // Drop coordinates arrive in screen space and must be converted before hit-testing.
            Point clientPoint = this.dataGridViewStatusOrder.PointToClient(new Point(e.X, e.Y));

            m_iDropRowIndex = this.dataGridViewStatusOrder.HitTest(clientPoint.X, clientPoint.Y).RowIndex;
            if (m_iDropRowIndex < 0)
                return;
            WorkflowStatus wsDrop = (WorkflowStatus)dataGridViewStatusOrder.Rows[m_iDropRowIndex].Tag;
            WorkflowStatus wsDrag = (WorkflowStatus)dataGridViewStatusOrder.Rows[m_iDragRowIndex].Tag;
            // Both the dragged and target rows must be of type None, so fixed-position statuses
            // are neither moved nor displaced. The move changes grid rows only, not m_alTemp or
            // the Order cells.
            if (wsDrop.StatusType == (int)WorkflowStatusType.None && wsDrag.StatusType == (int)WorkflowStatusType.None)
            {
                if (e.Effect == DragDropEffects.Move)
                {
                    DataGridViewRow rowToMove = e.Data.GetData(typeof(DataGridViewRow)) as DataGridViewRow;

                    this.dataGridViewStatusOrder.Rows.RemoveAt(m_iDragRowIndex);
                    this.dataGridViewStatusOrder.Rows.Insert(m_iDropRowIndex, rowToMove);
                }
            }
            else
            {
                ZALDETIABox.Show(CenterpointUIResources.Strings.YouCanOnlyReOrderWorkflowStatusesOfTypeNone, CenterpointUIResources.Strings.WorkflowStatusOrder);
            }
        }

        private void dataGridViewStatusOrder_DragOver(object sender, DragEventArgs e)
        {
            // Always offering Move gives DragDrop the effect it checks for.
            e.Effect = DragDropEffects.Move;
        }

        #endregion

        #endregion

        #region Helper Functions

        private void LoadStatusGrid()
        {
            // Renumbering first keeps the Order cells and m_iMinOrder/m_iMaxOrder in step with the
            // rows shown.
            ReorderList();
            m_bIsLoading = true;
            dataGridViewStatusOrder.Rows.Clear();

            foreach (WorkflowStatus ws in m_alTemp)
            {
                int iRow = dataGridViewStatusOrder.Rows.Add();
                DataGridViewRow row = dataGridViewStatusOrder.Rows[iRow];

                DataGridViewCellStyle cellStyle = new DataGridViewCellStyle();
                row.DefaultCellStyle = cellStyle;

                row.Cells[ColumnStatusName.Index].Value = ws.StatusName.Trim();
                row.Cells[ColumnStatusType.Index].Value = (WorkflowStatusType)ws.StatusType;
                row.Cells[ColumnStatusOrder.Index].Value = ws.StatusOrder;

                if (ws.StatusType != (int)WorkflowStatusType.None)
                {
                    row.Cells[ColumnStatusOrder.Index].Style.BackColor = Color.Gray;
                }

                // Non-None statuses are greyed and locked at the positions ReorderList gives them.
                row.Cells[ColumnStatusOrder.Index].ReadOnly = ws.StatusType != (int)WorkflowStatusType.None;

                // The tag is how btnOk_Click and DragDrop get back to the status behind a row.
                row.Tag = ws;
            }
            m_bIsLoading = false;
        }

        /// <summary>
        /// Builds the ordered list: the first Default status gets 1, the first FirstStep the next
        /// number, each None status the following numbers in the order the list enumerates them,
        /// and the first Final the number after those. Example: Default, FirstStep, three None and
        /// Final give 1, 2, 3–5, 6, with m_iMinOrder 3 and m_iMaxOrder 5; without FirstStep the
        /// None range is 2–4.
        /// </summary>
        private void ReorderList()
        {
            WorkflowStatusList alTemp = new WorkflowStatusList();

            int iCount = 1;
            foreach (WorkflowStatus ws in m_alTemp)
            {
                if (ws.StatusType == (int)WorkflowStatusType.Default)
                {
                    ws.StatusOrder = 1;
                    iCount++;
                    alTemp.Add(ws);
                    break;
                }
            }
            
            foreach (WorkflowStatus ws in m_alTemp)
            {
                if (ws.StatusType == (int)WorkflowStatusType.FirstStep)
                {
                    ws.StatusOrder = iCount;
                    iCount++;
                    alTemp.Add(ws);
                    break;
                }
            }

            m_iMinOrder = iCount;
            foreach (WorkflowStatus ws in m_alTemp)
            {
                if (ws.StatusType == (int)WorkflowStatusType.None)
                {
                    ws.StatusOrder = iCount;
                    alTemp.Add(ws);
                    iCount++;
                }
            }
            // With no None statuses this ends one below m_iMinOrder, so every typed order is out
            // of bounds.
            m_iMaxOrder = iCount - 1;

            foreach (WorkflowStatus ws in m_alTemp)
            {
                if (ws.StatusType == (int)WorkflowStatusType.Final)
                {
                    ws.StatusOrder = iCount;
                    alTemp.Add(ws);
                    break;
                }
            }

            m_alTemp = alTemp.Clone();
        }

        /// <summary>
        /// Copies the working list into the caller's list in its current order, without the
        /// row-position renumbering done by btnOk_Click.
        /// </summary>
        public void CopyTempElements()
        {
            m_alWSL.Clear();
            foreach (WorkflowStatus ws in m_alTemp)
            {
                m_alWSL.Add(ws);
            }
        }
        #endregion
    }
}
