/*
 * Wraps a single WorkSheet in a user control and passes the grid's style, size, cell and selection
 * members straight through to it. The sheet's AfterSelected is re-raised as the grid's own event,
 * while the lock and drag events are raised through methods visible only inside the assembly.
 * InitializeComponent builds the sheet with 10 rows, 6 columns and the default cell style.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace ZALDETIA
{
    public class ZALDETIAGrid : UserControl
    {
        private WorkSheet workSheet1;
        private System.ComponentModel.Container components = null;

        public ZALDETIAGrid()
        {
            // Must run first: it creates workSheet1, which the next line subscribes to.
            InitializeComponent();

            this.workSheet1.AfterSelected += new EventHandler(workSheet_AfterSelected);
        }

        public event CellEventHandler AfterLocked;

        public event CellEventHandler AfterUnlocked;

        public event EventHandler AfterSelected;

        [Category("Grid Properties"), Browsable(true),
        TypeConverter(typeof(ExpandableObjectConverter)),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public CellFormat CellStyle
        {
            get { return this.workSheet1.CellStyle; }
            set { this.workSheet1.CellStyle = value; }
        }

        /// <summary>
        /// Hidden from designer serialization, so cell contents are not written into form code.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Cell[,] Cells
        {
            get { return this.workSheet1.Cells; }
            set { this.workSheet1.Cells = value; }
        }

        [Category("Grid Properties"), Browsable(true)]
        public int Rows
        {
            get { return this.workSheet1.Rows; }
            set { this.workSheet1.Rows = value; }
        }

        [Category("Grid Properties"), Browsable(true)]
        public int Cols
        {
            get { return this.workSheet1.Cols; }
            set { this.workSheet1.Cols = value; }
        }

        public CellCollection SelectedCells
        {
            get { return this.workSheet1.SelectedCells; }
        }

        public bool AddImageMenuOptionVisible
        {
            get { return this.workSheet1.AddImageMenuOptionVisible; }
            set { this.workSheet1.AddImageMenuOptionVisible = value; }
        }

        public void Clear()
        {
            this.workSheet1.Clear();
        }

        public void ClearSelectedItems()
        {
            this.workSheet1.ClearSelectedItems();
        }

        public Cell GetCellAt(int x, int y)
        {
            return workSheet1.GetCellAtPosition(x, y);
        }

        public void LockCells(CellCollection lockCells, bool locked)
        {
            // Same as the three-argument overload with a null cellText.
            this.workSheet1.LockCells(lockCells, locked, null);
        }

        public void LockCells(CellCollection lockCells, bool locked, string cellText)
        {
            this.workSheet1.LockCells(lockCells, locked, cellText);
        }

        public void AddImageToCell(Cell cell, string fileName)
        {
            this.workSheet1.AddImage(cell, fileName);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }

            base.Dispose(disposing);
        }

        /// <summary>
        /// Also gives the sheet a style whose values equal CellFormat's defaults and turns
        /// SelectMode off; ApplyResources then loads the sheet's and the grid's layout from the
        /// resource file.
        /// </summary>
        private void InitializeComponent()
        {
            CellFormat cellFormat1 = new CellFormat();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ZALDETIAGrid));
            this.workSheet1 = new WorkSheet();
            this.SuspendLayout();
            // 
            // workSheet1
            // 
            this.workSheet1.AddImageMenuOptionVisible = true;
            cellFormat1.BackColor = System.Drawing.Color.AliceBlue;
            cellFormat1.BorderColor = System.Drawing.Color.Blue;
            cellFormat1.Font = new System.Drawing.Font("Arial", 8F);
            cellFormat1.ForeColor = System.Drawing.Color.Black;
            cellFormat1.GroupColor = System.Drawing.Color.SkyBlue;
            cellFormat1.LockAndSelectedColor = System.Drawing.Color.DarkBlue;
            cellFormat1.LockAndSelectedForeColor = System.Drawing.Color.White;
            cellFormat1.LockCellBackColor = System.Drawing.Color.LightGray;
            cellFormat1.LockCellForeColor = System.Drawing.Color.White;
            cellFormat1.SelectionBackColor = System.Drawing.Color.SteelBlue;
            cellFormat1.SelectionForeColor = System.Drawing.Color.White;
            cellFormat1.TextAlignment = System.Drawing.ContentAlignment.MiddleCenter;
            this.workSheet1.CellStyle = cellFormat1;
            this.workSheet1.Cols = 6;
            resources.ApplyResources(this.workSheet1, "workSheet1");
            this.workSheet1.Name = "workSheet1";
            this.workSheet1.Rows = 10;
            this.workSheet1.SelectMode = false;
            // 
            // ZALDETIAGrid
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.workSheet1);
            this.Name = "ZALDETIAGrid";
            this.ResumeLayout(false);

        }

        internal void RaiseCellDragDrop(DragEventArgs e)
        {
            // Runs OnDragDrop, whose base call raises the grid's standard DragDrop event, so a
            // form can handle cell drops on the grid itself.
            OnDragDrop(e);
        }

        protected override void OnDragDrop(DragEventArgs e)
        {
            base.OnDragDrop(e);
        }

        internal void RaiseCellDragEnter(DragEventArgs e)
        {
            // Drag-enter takes the same route: the grid's DragEnter event fires with the cell's
            // arguments.
            OnDragEnter(e);
        }

        protected override void OnDragEnter(DragEventArgs e)
        {
            base.OnDragEnter(e);
        }

        private void workSheet_AfterSelected(object sender, EventArgs e)
        {
            if (this.AfterSelected != null)
            {
                // The original sender is passed on, not the grid, so handlers receive whatever
                // object the sheet reported.
                this.AfterSelected(sender, e);
            }
        }

        internal void RaiseAfterLocked(object sender, CellEventArgs e)
        {
            if (AfterLocked != null)
            {
                // Sender and CellEventArgs pass through unchanged; nothing happens when no handler
                // is attached.
                AfterLocked(sender, e);
            }
        }

        internal void RaiseAfterUnlocked(object sender, CellEventArgs e)
        {
            if (AfterUnlocked != null)
            {
                AfterUnlocked(sender, e);
            }
        }
    }
}
