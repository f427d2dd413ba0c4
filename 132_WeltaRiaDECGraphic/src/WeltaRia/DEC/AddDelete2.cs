/*
 * A Windows Forms toolbar of five buttons that turns clicks into events. Add, change and delete
 * clicks go through the strip's ItemClicked handler and raise AddUnit, ChooseUnit and DeleteUnit.
 * Select-all and combine-grille-bars clicks have their own Click handlers, which raise
 * SelectAllUnits and GrillesUnit. Each event is raised only when it has subscribers. The button
 * properties let a host reach and replace the buttons that ItemClicked compares against.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using WeltaRia.DECGraphic;

namespace WeltaRia.DEC
{
    public class AddDelete2 : UserControl
    {
        private ToolStrip toolStrip1;
        private ToolStripButton toolStripButtonAdd;
        private ToolStripButton toolStripButtonChange;
        private ToolStripButton toolStripButtonDelete;
        private ToolStripButton toolStripButtonSelectAllUnits;
        private ToolStripButton toolStripButtonCombineGrilleBars;

        public event EventHandler AddUnit;
        public event EventHandler DeleteUnit;
        public event EventHandler ChooseUnit;
        public event EventHandler GrillesUnit;
        public event EventHandler SelectAllUnits;

        public AddDelete2()
        {
            InitializeComponent();
        }

        protected override void Dispose(bool disposing)
        {
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources =
                new System.ComponentModel.ComponentResourceManager(typeof(AddDelete2));
            this.toolStrip1 = new System.Windows.Forms.ToolStrip();
            this.toolStripButtonAdd = new System.Windows.Forms.ToolStripButton();
            this.toolStripButtonChange = new System.Windows.Forms.ToolStripButton();
            this.toolStripButtonDelete = new System.Windows.Forms.ToolStripButton();
            this.toolStripButtonSelectAllUnits = new System.Windows.Forms.ToolStripButton();
            this.toolStripButtonCombineGrilleBars = new System.Windows.Forms.ToolStripButton();
            this.toolStrip1.SuspendLayout();
            this.SuspendLayout();
            this.toolStrip1.Items.AddRange(
                new System.Windows.Forms.ToolStripItem[]
                {
                    this.toolStripButtonAdd, this.toolStripButtonChange, this.toolStripButtonDelete,
                    this.toolStripButtonSelectAllUnits, this.toolStripButtonCombineGrilleBars
                });
            resources.ApplyResources(this.toolStrip1, "toolStrip1");
            this.toolStrip1.Name = "toolStrip1";
            this.toolStrip1.ItemClicked +=
                new System.Windows.Forms.ToolStripItemClickedEventHandler(this.toolStrip1_ItemClicked);
            // 
            // toolStripButtonAdd
            // 
            resources.ApplyResources(this.toolStripButtonAdd, "toolStripButtonAdd");
            this.toolStripButtonAdd.Name = "toolStripButtonAdd";
            // 
            // toolStripButtonChange
            // 
            resources.ApplyResources(this.toolStripButtonChange, "toolStripButtonChange");
            this.toolStripButtonChange.Name = "toolStripButtonChange";
            // 
            // toolStripButtonDelete
            // 
            resources.ApplyResources(this.toolStripButtonDelete, "toolStripButtonDelete");
            this.toolStripButtonDelete.Name = "toolStripButtonDelete";
            // 
            // toolStripButtonSelectAllUnits
            // 
            resources.ApplyResources(this.toolStripButtonSelectAllUnits, "toolStripButtonSelectAllUnits");
            this.toolStripButtonSelectAllUnits.Name = "toolStripButtonSelectAllUnits";
            this.toolStripButtonSelectAllUnits.Click += new System.EventHandler(this.toolStripButtonSelectAllUnits_Click);
            // 
            // toolStripButtonCombineGrilleBars
            // 
            toolStripButtonCombineGrilleBars.DisplayStyle = ToolStripItemDisplayStyle.Text;
            resources.ApplyResources(this.toolStripButtonCombineGrilleBars, "toolStripButtonCombineGrilleBars");
            this.toolStripButtonCombineGrilleBars.Name = "toolStripButtonCombineGrilleBars";
            this.toolStripButtonCombineGrilleBars.Click +=
                new System.EventHandler(this.combineGrilleBarsToolStripMenuItem_Click);
            // 
            // AddDelete2
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.toolStrip1);
            this.Name = "AddDelete2";
            this.toolStrip1.ResumeLayout(false);
            this.toolStrip1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        /// <summary>
        /// ItemClicked compares the clicked item against this field, as it does for the delete and
        /// change properties. Assigning another button here changes which click raises AddUnit, and
        /// the assigned button is not placed on the strip.
        /// </summary>
        public ToolStripButton AddButton
        {
            get { return this.toolStripButtonAdd; }
            set { this.toolStripButtonAdd = value; }
        }

        public ToolStripButton DeleteButton
        {
            get { return this.toolStripButtonDelete; }
            set { this.toolStripButtonDelete = value; }
        }

        public ToolStripButton ChangeButton
        {
            get { return this.toolStripButtonChange; }
            set { this.toolStripButtonChange = value; }
        }

        /// <summary>
        /// Returns the combine-grille-bars button, whose Click raises GrillesUnit.
        /// </summary>
        public ToolStripButton DeleteGrilles
        {
            get { return this.toolStripButtonCombineGrilleBars; }
            set { this.toolStripButtonCombineGrilleBars = value; }
        }

        #region Control Event Handlers

        /// <summary>
        /// Select-all and combine-grille-bars clicks also reach this handler but match no branch.
        /// Those events therefore fire only from their own Click handlers, once per click.
        /// </summary>
        private void toolStrip1_ItemClicked(object sender, ToolStripItemClickedEventArgs e)
        {
            if (e.ClickedItem.Equals(this.toolStripButtonAdd))
            {
                if (AddUnit != null)
                {
                    AddUnit(this, EventArgs.Empty);
                }
            }
            else if (e.ClickedItem.Equals(this.toolStripButtonChange))
            {
                if (ChooseUnit != null)
                {
                    ChooseUnit(this, EventArgs.Empty);
                }
            }
            else if (e.ClickedItem.Equals(this.toolStripButtonDelete))
            {
                if (DeleteUnit != null)
                {
                    DeleteUnit(this, EventArgs.Empty);
                }
            }
        }

        private void combineGrilleBarsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (GrillesUnit != null)
            {
                GrillesUnit(this, EventArgs.Empty);
            }
        }

        private void toolStripButtonSelectAllUnits_Click(object sender, EventArgs e)
        {
            if (SelectAllUnits != null)
            {
                SelectAllUnits(this, EventArgs.Empty);
            }
        }

        #endregion
    }
}
