/*
 * Handles the toolbar buttons, paste-manager callbacks and grid mouse and keyboard events for the
 * conditions grid, where data rows are grouped into cases by their Case cell. Moving a row or a
 * whole case rewrites Case values and then regroups the grid, keeping collapse state and
 * placeholder rows in step. Copy and paste route through DoCopy and DoPaste; during a paste the
 * manager asks for a target row, found by walking tvAvailableFields along the copied row-type
 * path, and each committed Case cell is then forced to m_iPasteIntoCase.
 */
using System;
using System.Windows.Forms;
using WeltaRiaEditor.PKScriptGenerator;
using WeltaRiaEditor.RuleBuilder.UI.Forms;
using WeltaRiaEditor.TemplatesLogicCore;
using TenTec.Windows.iGridLib;

namespace WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.ConditionControls
{
    public partial class StandardConditionControl : BaseControl
    {
        /// <summary>
        /// Moves the current data row into the next case, or swaps a whole case with the one after
        /// it when a group row is current; neither moves anything once the case has reached
        /// m_iCurrentCase.
        /// </summary>
        private void tsbMoveDown_Click(object sender, EventArgs e)
        {
            // Placeholder rows, identified by their Tag, are never moved.
            if ((iGridConditions.CurRow != null) && (iGridConditions.CurRow.Type == iGRowType.DataRow) && 
                (iGridConditions.CurRow.Tag.ToString() != "PlaceHolderRow") && ((int) iGridConditions.CurRow.Cells["Case"].Value < m_iCurrentCase))
            {
                // Grouping is rebuilt below, so the expanded or collapsed state of each case is
                // saved first and restored afterwards.
                SaveCollapseState();
                iGridConditions.CurRow.Cells["Case"].Value = (int) iGridConditions.CurRow.Cells["Case"].Value + 1;
                // Example: a row moving from case 2 to 3 may leave case 2 empty, so a placeholder
                // is added there, while case 3 now holds a real row and its placeholder can go.
                AddPlaceHolderIfNeeded((int) iGridConditions.CurRow.Cells["Case"].Value - 1);
                RemovePlaceHolderIfNeeded((int) iGridConditions.CurRow.Cells["Case"].Value);
                iGridConditions.Group();
                RestoreCollapseState();
            }
            else if ((iGridConditions.CurRow != null) && (iGridConditions.CurRow.Type != iGRowType.DataRow)) 
            {
                // Reads the case number from the group row's text, taking everything after the
                // colon and the character that follows it.
                int iCurrentGroupBy = Convert.ToInt32(iGridConditions.CurRow.Cells[-1].Value.ToString().Substring(iGridConditions.CurRow.Cells[-1].Value.ToString().IndexOf(':') + 2));

                if (iCurrentGroupBy < m_iCurrentCase)
                {
                    // Swaps the two cases: with case 2 current, rows in case 2 become 3 and rows
                    // in case 3 become 2.
                    foreach (iGRow oRow in iGridConditions.Rows)
                    {
                        if (oRow.Type == iGRowType.DataRow)
                        {
                            if ((int) oRow.Cells["Case"].Value == iCurrentGroupBy)
                            {
                                oRow.Cells["Case"].Value = iCurrentGroupBy + 1;
                            }
                            else if ((int)oRow.Cells["Case"].Value == iCurrentGroupBy + 1)
                            {
                                oRow.Cells["Case"].Value = iCurrentGroupBy;
                            }
                        }
                    }
                    GroupAndKeepCollapseState();

                    // After regrouping, the group row for the case's new number is made current so
                    // repeated clicks keep moving the same case.
                    foreach (iGRow oRow in iGridConditions.Rows)
                    {
                        if ((oRow.Type != iGRowType.DataRow) && (Convert.ToInt32(oRow.Cells[-1].Value.ToString().Substring(oRow.Cells[-1].Value.ToString().IndexOf(':') + 2)) == iCurrentGroupBy + 1))
                        {
                            oRow.Cells[-1].Selected = true;
                            iGridConditions.CurRow = oRow;
                            break;
                        }
                    }
                }
            }
        }

        private void tsbDelete_Click(object sender, EventArgs e)
        {
            RemoveSelectedRow();
        }

        private void tsbExpandAll_Click(object sender, EventArgs e)
        {
            // Only group rows can expand or collapse; data rows are skipped.
            foreach (iGRow oRow in iGridConditions.Rows)
            {
                if (oRow.Type != iGRowType.DataRow)
                {
                    oRow.Expanded = true;
                }
            }
        }

        private void tsbCollapseAll_Click(object sender, EventArgs e)
        {
            foreach (iGRow oRow in iGridConditions.Rows)
            {
                if (oRow.Type != iGRowType.DataRow)
                {
                    oRow.Expanded = false;
                }
            }
        }

        private void tsbCopy_Click(object sender, EventArgs e)
        {
            DoCopy();
        }

        private void tsbPaste_Click(object sender, EventArgs e)
        {
            DoPaste(false);
        }

        private void oPasteMgr_AfterCommitPaste(object sender, iGAfterCommitEditEventArgs e)
        {
            // Whatever Case value was copied, a pasted row's Case cell is overwritten with
            // m_iPasteIntoCase so it lands in the target case.
            if (e.ColIndex == iGridConditions.Cols["Case"].Index)
            {
                iGridConditions.Cells[e.RowIndex, e.ColIndex].Value = m_iPasteIntoCase;
            }
       }

        private void oPasteMgr_BeforeCommitPaste(object sender, iGBeforeCommitEditEventArgs e)
        {
      
        }

        private void tsbInsert_Click(object sender, EventArgs e)
        {
            // Insert differs from Paste only by passing true to DoPaste.
            DoPaste(true);
        }

        /// <summary>
        /// Supplies the row to paste into: finds the field in tvAvailableFields that the copied row
        /// came from, selects it, calls AssignSelectedNode, then hands back whatever row is current
        /// afterwards.
        /// </summary>
        private void oPasteMgr_RequestRowForPaste(object sender, iGridCopyPasteManager.RequestRowForPasteEventArgs ea)
        {
            if (ea.Halt == false)
            {
                // figure out the row type.
                // this works if it is a datarow that has no cells
                // or if it is a row type that has a "lookup" cell type
                string[] strRowType = ea.RowType.ToString().Split("^".ToCharArray());
                // The first '^' field is a backslash-separated path of node texts; for example A\B
                // means top-level node A, then its child B.
                string[] strTemp = strRowType[0].Split("\\".ToCharArray());

                // Halt is set first so every exit that finds no matching node cancels the paste.
                ea.Halt = true;

                if (strTemp.Length > 0)
                {
                    TreeNode oTargetNode = null;

                    foreach (TreeNode oNode in tvAvailableFields.Nodes)
                    {
                        if (oNode.Text == strTemp[0])
                        {
                            oTargetNode = oNode;
                            break;
                        }
                    }

                    if (oTargetNode != null)
                    {
                        // Walks one level per path segment; a missing segment clears oTargetNode
                        // so the paste stays halted.
                        for (int iNodeIndex = 1; iNodeIndex < strTemp.Length; iNodeIndex++)
                        {
                            bool bFoundSection = false;
                            foreach (TreeNode oNode in oTargetNode.Nodes)
                            {
                                if (oNode.Text == strTemp[iNodeIndex])
                                {
                                    oTargetNode = oNode;
                                    bFoundSection = true;
                                    break;
                                }
                            }

                            if (!bFoundSection)
                            {
                                oTargetNode = null;
                                break;
                            }
                        }
                    }

                    if (oTargetNode == null)
                    {
                        ea.Halt = true;
                    }
                    else if (oTargetNode != null)
                    {
                        tvAvailableFields.SelectedNode = oTargetNode;

                        // The node's Tag must be a BOMLookupColumn or null; any other type makes
                        // this cast throw.
                        BOMLookupColumn oSelectedBOMLookupColumn = (BOMLookupColumn)tvAvailableFields.SelectedNode.Tag;

                        if (oSelectedBOMLookupColumn != null)
                        {
                            switch (oSelectedBOMLookupColumn.ColumnType)
                            {
                                case BOMLookupColumnTypes.Question:
                                    // Question rows carry their condition type in the seventh '^'
                                    // field and multi-select rows in the sixth; shorter strings
                                    // leave the type unchanged.
                                    if (strRowType.Length >= 7)
                                    {
                                        m_oInsertQuestionConditionType = (QuestionConditionTypes)Convert.ToInt32(strRowType[6]);
                                    }
                                    break;
                                case BOMLookupColumnTypes.MultiSelect:
                                    if (strRowType.Length >= 6)
                                    {
                                        m_oInsertQuestionConditionType = (QuestionConditionTypes)Convert.ToInt32(strRowType[5]);
                                    }
                                    break;
                            }
                        }

                        AssignSelectedNode();
                        // Reset straight after use so later inserts that do not come from a paste
                        // do not inherit the pasted condition type.
                        m_oInsertQuestionConditionType = QuestionConditionTypes.NotSpecified;

                        // Halt is cleared only when a current row exists to receive the data.
                        if (iGridConditions.CurRow != null)
                        {
                            ea.Halt = false;
                            ea.RowIndex = iGridConditions.CurRow.Index;
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Mimics single-row selection: every selected row is cleared, the clicked row becomes
        /// current, and on a group row only the clicked cell stays selected.
        /// </summary>
        private void iGridConditions_CellClick(object sender, iGCellClickEventArgs e)
        {
            // this code will just work around the grid control's "feature"
            // of not allowing single row selections
            for (int iIndex = iGridConditions.SelectedRows.Count - 1; iIndex >= 0; iIndex--)
            {
                // Iterating backwards keeps the remaining indexes valid if deselecting removes
                // rows from SelectedRows.
                iGridConditions.SelectedRows[iIndex].Selected = false;
            }

            iGridConditions.CurRow = iGridConditions.Rows[e.RowIndex];

            if (iGridConditions.Rows[e.RowIndex].Type != iGRowType.DataRow)
            {
                for (int iIndex = iGridConditions.SelectedCells.Count - 1; iIndex >= 0; iIndex--)
                {
                    iGridConditions.SelectedCells[iIndex].Selected = false;
                }

                iGridConditions.Rows[e.RowIndex].Cells[e.ColIndex].Selected = true;
            }
        }

        /// <summary>
        /// Clicking a row header clears any cell selection and makes that row current.
        /// </summary>
        private void iGridConditions_RowHdrClick(object sender, iGRowHdrClickEventArgs e)
        {
            // this code will just work around the grid control's "feature"
            // of not allowing single row totaly selections
            for (int iIndex = iGridConditions.SelectedCells.Count - 1; iIndex >= 0; iIndex--)
            {
                iGridConditions.SelectedCells[iIndex].Selected = false;
            }

            iGridConditions.CurRow = iGridConditions.Rows[e.RowIndex];
        }

        private void iGridConditions_KeyDown(object sender, KeyEventArgs e)
        {
            // Modifiers must equal Control exactly, so Ctrl+Shift+C or Ctrl+Shift+V is not handled
            // here.
            if (e.Modifiers == Keys.Control && e.KeyCode == Keys.C)
            {
                DoCopy();
            }
            else if (e.Modifiers == Keys.Control && e.KeyCode == Keys.V)
            {
                DoPaste(false);
            }
        }
    }
}
