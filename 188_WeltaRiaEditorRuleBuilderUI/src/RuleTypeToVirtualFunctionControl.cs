/*
 * Two-pane picker: the left grid allows one rule type at a time, and the right grid allows many
 * virtual functions, since MultiSelect is left at its default. Both read-only grids are bound to
 * BindingLists exposed as properties. Callers fill those lists, and the grids show the new rows
 * without any other call. Each grid's SelectionChanged is raised again as the control's own event.
 * The getters and setters read and write the selection by casting each row's DataBoundItem back to
 * its KeyValuePair.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.ComponentModel;
using WeltaRiaEditor.PKScriptGenerator;

namespace WeltaRiaEditor.RuleBuilder.UI
{
    public class RuleTypeToVirtualFunctionControl : UserControl
    {
        private System.ComponentModel.IContainer components = null;
        private DataGridView dgvRuleTypes;
        private DataGridView dgvVirtualFunctions;
        private SplitContainer splitContainer1;
        private DataGridViewTextBoxColumn colmUnassignedParameterName;
        private DataGridViewTextBoxColumn colmAssignedParameterName;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code
        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.dgvRuleTypes = new System.Windows.Forms.DataGridView();
            this.colmUnassignedParameterName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dgvVirtualFunctions = new System.Windows.Forms.DataGridView();
            this.colmAssignedParameterName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            ((System.ComponentModel.ISupportInitialize)(this.dgvRuleTypes)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dgvVirtualFunctions)).BeginInit();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.SuspendLayout();
            // 
            // dgvRuleTypes
            // 
            this.dgvRuleTypes.AllowUserToAddRows = false;
            this.dgvRuleTypes.AllowUserToDeleteRows = false;
            this.dgvRuleTypes.AllowUserToResizeRows = false;
            this.dgvRuleTypes.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
            this.dgvRuleTypes.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvRuleTypes.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.colmUnassignedParameterName});
            this.dgvRuleTypes.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dgvRuleTypes.Location = new System.Drawing.Point(0, 0);
            this.dgvRuleTypes.MultiSelect = false;
            this.dgvRuleTypes.Name = "dgvRuleTypes";
            this.dgvRuleTypes.ReadOnly = true;
            this.dgvRuleTypes.RowHeadersVisible = false;
            this.dgvRuleTypes.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvRuleTypes.Size = new System.Drawing.Size(234, 337);
            this.dgvRuleTypes.TabIndex = 0;
            this.dgvRuleTypes.SelectionChanged += new System.EventHandler(this.dgvRuleTypes_SelectionChanged);
            // 
            // colmUnassignedParameterName
            // 
            this.colmUnassignedParameterName.DataPropertyName = "Key";
            this.colmUnassignedParameterName.HeaderText = "Rule Type";
            this.colmUnassignedParameterName.Name = "colmUnassignedParameterName";
            this.colmUnassignedParameterName.ReadOnly = true;
            // 
            // dgvVirtualFunctions
            // 
            this.dgvVirtualFunctions.AllowUserToAddRows = false;
            this.dgvVirtualFunctions.AllowUserToDeleteRows = false;
            this.dgvVirtualFunctions.AllowUserToResizeRows = false;
            this.dgvVirtualFunctions.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
            this.dgvVirtualFunctions.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvVirtualFunctions.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.colmAssignedParameterName});
            this.dgvVirtualFunctions.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dgvVirtualFunctions.Location = new System.Drawing.Point(0, 0);
            this.dgvVirtualFunctions.Name = "dgvVirtualFunctions";
            this.dgvVirtualFunctions.ReadOnly = true;
            this.dgvVirtualFunctions.RowHeadersVisible = false;
            this.dgvVirtualFunctions.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvVirtualFunctions.Size = new System.Drawing.Size(262, 337);
            this.dgvVirtualFunctions.TabIndex = 1;
            this.dgvVirtualFunctions.SelectionChanged += new System.EventHandler(this.dgvVirtualFunctions_SelectionChanged);
            // 
            // colmAssignedParameterName
            // 
            this.colmAssignedParameterName.DataPropertyName = "Key";
            this.colmAssignedParameterName.HeaderText = "Virtual Function";
            this.colmAssignedParameterName.Name = "colmAssignedParameterName";
            this.colmAssignedParameterName.ReadOnly = true;
            // 
            // splitContainer1
            // 
            this.splitContainer1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splitContainer1.Location = new System.Drawing.Point(0, 0);
            this.splitContainer1.Name = "splitContainer1";
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.dgvRuleTypes);
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.dgvVirtualFunctions);
            this.splitContainer1.Size = new System.Drawing.Size(500, 337);
            this.splitContainer1.SplitterDistance = 234;
            this.splitContainer1.TabIndex = 1;
            // 
            // RuleTypeToVirtualFunctionControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.splitContainer1);
            this.Name = "RuleTypeToVirtualFunctionControl";
            this.Size = new System.Drawing.Size(500, 337);
            ((System.ComponentModel.ISupportInitialize)(this.dgvRuleTypes)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dgvVirtualFunctions)).EndInit();
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel2.ResumeLayout(false);
            this.splitContainer1.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion

        /// <summary>
        /// Raised on every SelectionChanged of the left grid, including programmatic ones. A single
        /// SetSelectedRuleType call can therefore raise it more than once: once for ClearSelection
        /// and once for the matched row.
        /// </summary>
        public event EventHandler RuleTypeSelectionChanged;
        public event EventHandler VirtualFunctionSelectionChanged;

        /// <summary>
        /// Field initializers run before the constructor body, so both lists exist by the time they
        /// are bound as DataSource.
        /// </summary>
        private BindingList<KeyValuePair<string, SimpleRuleTypes>> oAvailableRuleTypes = new BindingList<KeyValuePair<string, SimpleRuleTypes>>();
        private BindingList<KeyValuePair<string, string>> oAvailableVirtualFunctions = new BindingList<KeyValuePair<string, string>>();

        public RuleTypeToVirtualFunctionControl()
        {
            InitializeComponent();
            // With AutoGenerateColumns turned off, each grid keeps only its designer column bound
            // to "Key". Otherwise binding would add extra columns for the pair's properties.
            this.dgvRuleTypes.AutoGenerateColumns = false;
            this.dgvVirtualFunctions.AutoGenerateColumns = false;
            this.dgvRuleTypes.DataSource = this.AvailableRuleTypes;
            this.dgvVirtualFunctions.DataSource = this.AvailableVirtualFunctions;
        }

        public BindingList<KeyValuePair<string, SimpleRuleTypes>> AvailableRuleTypes
        {
            get { return oAvailableRuleTypes; }
        }
        public BindingList<KeyValuePair<string, string>> AvailableVirtualFunctions
        {
            get { return oAvailableVirtualFunctions; }
        }

        /// <summary>
        /// Walks every row rather than SelectedRows, so the result comes out in grid order, and is
        /// empty when nothing is selected.
        /// </summary>
        public KeyValuePair<string, string>[] GetSelectedVirtualFunctions()
        {
            List<KeyValuePair<string, string>> oVirtualFunctions = new List<KeyValuePair<string, string>>();
            foreach (DataGridViewRow oRow in this.dgvVirtualFunctions.Rows)
            {
                if (oRow.Selected)
                {
                    oVirtualFunctions.Add((KeyValuePair<string, string>)oRow.DataBoundItem);
                }
            }

            return oVirtualFunctions.ToArray();
        }
        /// <summary>
        /// Equals on the boxed pairs compares both Key and Value. Every matching row is changed, so
        /// duplicate entries all change together.
        /// </summary>
        public void SetVirtualFunctionSelectedState(KeyValuePair<string, string> TargetVirtualFunction, bool Selected)
        {
            foreach (DataGridViewRow oRow in this.dgvVirtualFunctions.Rows)
            {
                if (oRow.DataBoundItem.Equals(TargetVirtualFunction))
                {
                    oRow.Selected = Selected;
                }
            }
        }
        /// <summary>
        /// Matches on Key alone using string content equality, so two rows that share a key both
        /// change.
        /// </summary>
        public void SetVirtualFunctionSelectedState(string TargetVirtualFunctionID, bool Selected)
        {
            foreach (DataGridViewRow oRow in this.dgvVirtualFunctions.Rows)
            {
                if (((KeyValuePair<string, string>)oRow.DataBoundItem).Key == TargetVirtualFunctionID)
                {
                    oRow.Selected = Selected;
                }
            }
        }
        public void ClearVirtualFunctionSelection()
        {
            this.dgvVirtualFunctions.ClearSelection();
        }

        /// <summary>
        /// MultiSelect is false on this grid, so at most one row is selected. With none selected,
        /// the empty Key of the returned pair is how callers can tell.
        /// </summary>
        public KeyValuePair<string, SimpleRuleTypes> GetSelectedRuleType()
        {
            if (this.dgvRuleTypes.SelectedRows.Count > 0)
            {
                return (KeyValuePair<string, SimpleRuleTypes>)this.dgvRuleTypes.SelectedRows[0].DataBoundItem;
            }
            return new KeyValuePair<string, SimpleRuleTypes>(string.Empty, default(SimpleRuleTypes));
        }
        public void SetSelectedRuleType(SimpleRuleTypes SourceRuleType)
        {
            // Clears first so that only rows matching SourceRuleType stay selected; if none match,
            // the grid is left with no selection.
            this.dgvRuleTypes.ClearSelection();
            foreach (DataGridViewRow oRow in this.dgvRuleTypes.Rows)
            {
                if (((KeyValuePair<string, SimpleRuleTypes>)oRow.DataBoundItem).Value == SourceRuleType)
                {
                    oRow.Selected = true;
                }
            }
        }

        /// <summary>
        /// Raises the event only when a handler is attached, using EventArgs with no data.
        /// </summary>
        protected virtual void OnRuleTypeSelectionChanged()
        {
            if (this.RuleTypeSelectionChanged != null)
            {
                this.RuleTypeSelectionChanged(this, new EventArgs());
            }
        }
        protected virtual void OnVirtualFunctionSelectionChanged()
        {
            if (this.VirtualFunctionSelectionChanged != null)
            {
                this.VirtualFunctionSelectionChanged(this, new EventArgs());
            }
        }

        private void dgvRuleTypes_SelectionChanged(object sender, EventArgs e)
        {
            this.OnRuleTypeSelectionChanged();
        }
        private void dgvVirtualFunctions_SelectionChanged(object sender, EventArgs e)
        {
            this.OnVirtualFunctionSelectionChanged();
        }
    }
}
