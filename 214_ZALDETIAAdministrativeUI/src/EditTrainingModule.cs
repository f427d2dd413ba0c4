/*
 * Shows the custom training areas in a one-column list, and lets the user add, edit, reorder and
 * toggle them. Changes are written back through the application object's remote data access. On
 * load the areas are fetched, sorted, and turned into list items, each holding its TrainingArea in
 * Tag. The item's ForeColor is the shared state: matching the list's own ForeColor means Selected,
 * anything else means Unselected, and SaveData reads status back from that colour alone. Accept
 * and Save share one handler: Save reloads the list after writing, while Accept closes with OK.
 */
namespace ZALDETIA.AdministrativeUI
{
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;

    using ZALDETIA.ApplicationObject;
    using ZALDETIA.CommonLibrary;

    public class EditTrainingModule : Form
    {
        #region vars
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/The_Tools_Menu/Creating_Customized_Training.htm";
        #endregion
        // The app object has informatoin we need
        private clsApplicationObject m_oAppObject = null;
        private Button btnClose;
        private MenuStrip mnuOptions;
        private ToolStripMenuItem tsmiAdd;
        private ToolStripMenuItem tsmiEdit;
        private GroupBox gbxAreas;
        private Button btnMoveUp;
        private Button btnMoveDown;
        private Button btnAccept;
        private ListView lvAreas;
        private ColumnHeader colName;
        private Button btnRemove;
        private Button btnSave;
        private ToolTip ttpTraining;
        // This is the container that holds objects that we don't directly see.
        private IContainer components = null;

        public EditTrainingModule(clsApplicationObject AppObject)
        {
            this.InitializeComponent();
            this.hpHelpProvider = new HelpProvider();

            //Set help parameters on the form
            this.HelpButton = true;
            // Pressing help on the form opens this topic inside the compiled help file.
            this.hpHelpProvider.HelpNamespace = EditTrainingModule.HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, EditTrainingModule.HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);

            // Get the app object
            m_oAppObject = AppObject;
        }

        #region Initialize
        private void Initialize()
        {
            // Runs on Load and again after Save, so the list is always rebuilt from a fresh server
            // fetch rather than from the items on screen.
            LoadTrainingAreas(m_oAppObject.RemoteDataAccessSQL.GetTrainingAreas());
        }

        private void LoadTrainingAreas(TrainingAreaList Areas)
        {
            TrainingAreaList tlstAreas = Areas;
            tlstAreas.Sort();
            // Repainting is held off while the list is cleared and refilled, and resumes at
            // EndUpdate.
            lvAreas.BeginUpdate();
            lvAreas.Items.Clear();
            foreach (TrainingArea Area in tlstAreas)
            {
                this.AddListViewItem(Area);
            }
            lvAreas.EndUpdate();
        }

        private void AddListViewItem(TrainingArea Area)
        {
            ListViewItem lviNew = new ListViewItem();
            lviNew.Text = Area.CustomName;
            // Status is shown only as the item's colours, and every later status check compares
            // ForeColor with lvAreas.ForeColor.
            TrainingHelper.UpdateListViewItemStatus(lvAreas, lviNew, Area.CustomStatus);
            // EditItem and SaveData cast Tag back and change this same TrainingArea object.
            lviNew.Tag = Area;
            lvAreas.Items.Add(lviNew);
        }
        #endregion

        private void EditTrainingAreas_Load(object sender, EventArgs e)
        {
            this.Initialize();
        }

        private void tsmiAdd_Click(object sender, EventArgs e)
        {
            TrainingArea Area = new TrainingArea();
            EditTrainingArea frmTrain = new EditTrainingArea(m_oAppObject, Area);
            frmTrain.Icon = this.Icon;
            // Dirty lets changes the dialog already stored still show up even when the dialog was
            // not closed with OK.
            if ((frmTrain.ShowDialog(this) == DialogResult.OK) || frmTrain.Dirty)
            {
                // Only an area that came back with a positive CustomAreaID gets a row. The row is
                // appended at the end rather than in sorted position, and then selected.
                if (Area.CustomAreaID > 0)
                {
                    this.AddListViewItem(Area);
                    lvAreas.Items[lvAreas.Items.Count - 1].Selected = true;
                }
            }
        }

        private void tsmiEdit_Click(object sender, EventArgs e)
        {
            this.EditItem();
        }

        private void lvAreas_MouseDoubleClick(object sender, MouseEventArgs e)
        {
            this.EditItem();
        }

        private void EditItem()
        {
            // MultiSelect is off, so index 0 is the single selected item.
            if ((lvAreas.SelectedItems.Count > 0) && (lvAreas.SelectedItems[0].Tag != null))
            {
                TrainingArea Area = (TrainingArea)lvAreas.SelectedItems[0].Tag;
                EditTrainingArea frmTrain = new EditTrainingArea(m_oAppObject, Area);
                frmTrain.Icon = this.Icon;
                if ((frmTrain.ShowDialog(this) == DialogResult.OK) || frmTrain.Dirty)
                {
                    // Only the caption needs refreshing, because Tag already refers to the edited
                    // Area.
                    lvAreas.SelectedItems[0].Text = Area.CustomName;
                }
            }
        }

        private void SaveData()
        {
            TrainingStatus tsCustom;
            TrainingArea taxArea;
            // Walking backwards lets RemoveAt drop an item without shifting the indices still to
            // be visited. The index doubles as the new sort order: the third row from the top gets
            // CustomSortOrder 2.
            for (int lpX = lvAreas.Items.Count - 1; lpX >= 0; lpX--)
            {
                // Status is derived from colour, so a row drawn in the list's ForeColor is saved
                // as Selected.
                tsCustom = lvAreas.Items[lpX].ForeColor == lvAreas.ForeColor ? TrainingStatus.Selected : TrainingStatus.Unselected;
                taxArea = (TrainingArea)lvAreas.Items[lpX].Tag;
                // Only rows whose position or status changed are sent to the server.
                if (taxArea.CustomSortOrder != lpX || taxArea.CustomStatus != tsCustom)
                {
                    taxArea.CustomSortOrder = lpX;
                    taxArea.CustomStatus = tsCustom;
                    // The server call's result is handed to UpdateCustomID.
                    taxArea.UpdateCustomID(m_oAppObject.RemoteDataAccessSQL.UpdateCustomTrainingArea(taxArea.Customization));
                    // If both IDs are zero after the update, the row is taken out of the list.
                    if ((taxArea.AreaID == 0) && (taxArea.CustomAreaID == 0))
                    {
                        lvAreas.Items.RemoveAt(lpX);
                    }
                }
            }
            // When removals leave nothing selected, the first row is selected. If the list is
            // empty, the Remove button falls back to its delete icon.
            if (lvAreas.SelectedItems.Count == 0)
            {
                if (lvAreas.Items.Count > 0)
                {
                    lvAreas.Items[0].Selected = true;
                }
                else
                {
                    btnRemove.Image = global::ZALDETIA.AdministrativeUI.Properties.Resources.XPDelete;
                }
            }
        }

        private void btnMoveUp_Click(object sender, EventArgs e)
        {
            TrainingHelper.MoveListViewItem(lvAreas, true);
        }

        private void btnMoveDown_Click(object sender, EventArgs e)
        {
            TrainingHelper.MoveListViewItem(lvAreas, false);
        }

        private void btnRemove_Click(object sender, EventArgs e)
        {
            if (lvAreas.SelectedItems.Count > 0)
            {
                // The button toggles: a Selected row becomes Unselected and shows the enable icon,
                // and an Unselected row goes back to Selected with the delete icon.
                if (lvAreas.SelectedItems[0].ForeColor == lvAreas.ForeColor)
                {
                    TrainingHelper.UpdateListViewItemStatus(lvAreas, lvAreas.SelectedItems[0], TrainingStatus.Unselected);
                    btnRemove.Image = global::ZALDETIA.AdministrativeUI.Properties.Resources.XPEnable;
                }
                else
                {
                    TrainingHelper.UpdateListViewItemStatus(lvAreas, lvAreas.SelectedItems[0], TrainingStatus.Selected);
                    btnRemove.Image = global::ZALDETIA.AdministrativeUI.Properties.Resources.XPDelete;
                }
            }
        }

        private void btnAccept_Click(object sender, EventArgs e)
        {
            SaveData();
            // btnSave's Click is wired to this handler too, so sender tells the two buttons apart.
            // Save stays open and reloads from the server.
            if (sender == this.btnAccept)
            {
                this.DialogResult = DialogResult.OK;
            }
            else
            {
                this.Initialize();
            }
        }

        private void lvAreas_ItemSelectionChanged(object sender, ListViewItemSelectionChangedEventArgs e)
        {
            // Keeps the Remove button's icon in step with the status of the item whose selection
            // changed.
            if (e.Item.ForeColor == lvAreas.ForeColor)
                btnRemove.Image = global::ZALDETIA.AdministrativeUI.Properties.Resources.XPDelete;
            else
                btnRemove.Image = global::ZALDETIA.AdministrativeUI.Properties.Resources.XPEnable;
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // components owns the tooltip, so disposing it releases the tooltip as well.
            if (disposing)
            {
                if (this.components != null) this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// This is the user-defined sub that is called by the .NET environment.
        /// This is the code that was provided by the editor.  Do  not modify it.
        /// Instead, use the Windows Forms Designer.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new ComponentResourceManager(typeof(EditTrainingModule));
            this.btnClose = new System.Windows.Forms.Button();
            this.mnuOptions = new System.Windows.Forms.MenuStrip();
            this.tsmiAdd = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiEdit = new System.Windows.Forms.ToolStripMenuItem();
            this.gbxAreas = new System.Windows.Forms.GroupBox();
            this.btnRemove = new System.Windows.Forms.Button();
            this.lvAreas = new System.Windows.Forms.ListView();
            this.colName = new System.Windows.Forms.ColumnHeader();
            this.btnMoveDown = new System.Windows.Forms.Button();
            this.btnMoveUp = new System.Windows.Forms.Button();
            this.btnAccept = new System.Windows.Forms.Button();
            this.btnSave = new System.Windows.Forms.Button();
            this.ttpTraining = new System.Windows.Forms.ToolTip(this.components);
            this.mnuOptions.SuspendLayout();
            this.gbxAreas.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnClose
            // 
            resources.ApplyResources(this.btnClose, "btnClose");
            this.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnClose.Name = "btnClose";
            this.ttpTraining.SetToolTip(this.btnClose, resources.GetString("btnClose.ToolTip"));
            this.btnClose.UseVisualStyleBackColor = true;
            // 
            // mnuOptions
            // 
            this.mnuOptions.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsmiAdd,
            this.tsmiEdit});
            resources.ApplyResources(this.mnuOptions, "mnuOptions");
            this.mnuOptions.Name = "mnuOptions";
            // 
            // tsmiAdd
            // 
            resources.ApplyResources(this.tsmiAdd, "tsmiAdd");
            this.tsmiAdd.Name = "tsmiAdd";
            this.tsmiAdd.Click += new System.EventHandler(this.tsmiAdd_Click);
            // 
            // tsmiEdit
            // 
            resources.ApplyResources(this.tsmiEdit, "tsmiEdit");
            this.tsmiEdit.Name = "tsmiEdit";
            this.tsmiEdit.Click += new System.EventHandler(this.tsmiEdit_Click);
            // 
            // gbxAreas
            // 
            resources.ApplyResources(this.gbxAreas, "gbxAreas");
            this.gbxAreas.Controls.Add(this.btnRemove);
            this.gbxAreas.Controls.Add(this.lvAreas);
            this.gbxAreas.Controls.Add(this.btnMoveDown);
            this.gbxAreas.Controls.Add(this.btnMoveUp);
            this.gbxAreas.Controls.Add(this.mnuOptions);
            this.gbxAreas.Name = "gbxAreas";
            this.gbxAreas.TabStop = false;
            // 
            // btnRemove
            // 
            resources.ApplyResources(this.btnRemove, "btnRemove");
            this.btnRemove.Image = global::ZALDETIA.AdministrativeUI.Properties.Resources.XPDelete;
            this.btnRemove.Name = "btnRemove";
            this.ttpTraining.SetToolTip(this.btnRemove, resources.GetString("btnRemove.ToolTip"));
            this.btnRemove.UseVisualStyleBackColor = true;
            this.btnRemove.Click += new System.EventHandler(this.btnRemove_Click);
            // 
            // lvAreas
            // 
            resources.ApplyResources(this.lvAreas, "lvAreas");
            this.lvAreas.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colName});
            this.lvAreas.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None;
            this.lvAreas.MultiSelect = false;
            this.lvAreas.Name = "lvAreas";
            this.lvAreas.UseCompatibleStateImageBehavior = false;
            this.lvAreas.View = System.Windows.Forms.View.Details;
            this.lvAreas.MouseDoubleClick += new System.Windows.Forms.MouseEventHandler(this.lvAreas_MouseDoubleClick);
            this.lvAreas.ItemSelectionChanged += new System.Windows.Forms.ListViewItemSelectionChangedEventHandler(this.lvAreas_ItemSelectionChanged);
            // 
            // colName
            // 
            resources.ApplyResources(this.colName, "colName");
            // 
            // btnMoveDown
            // 
            resources.ApplyResources(this.btnMoveDown, "btnMoveDown");
            this.btnMoveDown.Name = "btnMoveDown";
            this.ttpTraining.SetToolTip(this.btnMoveDown, resources.GetString("btnMoveDown.ToolTip"));
            this.btnMoveDown.UseVisualStyleBackColor = true;
            this.btnMoveDown.Click += new System.EventHandler(this.btnMoveDown_Click);
            // 
            // btnMoveUp
            // 
            resources.ApplyResources(this.btnMoveUp, "btnMoveUp");
            this.btnMoveUp.Name = "btnMoveUp";
            this.ttpTraining.SetToolTip(this.btnMoveUp, resources.GetString("btnMoveUp.ToolTip"));
            this.btnMoveUp.UseVisualStyleBackColor = true;
            this.btnMoveUp.Click += new System.EventHandler(this.btnMoveUp_Click);
            // 
            // btnAccept
            // 
            resources.ApplyResources(this.btnAccept, "btnAccept");
            this.btnAccept.Name = "btnAccept";
            this.ttpTraining.SetToolTip(this.btnAccept, resources.GetString("btnAccept.ToolTip"));
            this.btnAccept.UseVisualStyleBackColor = true;
            this.btnAccept.Click += new System.EventHandler(this.btnAccept_Click);
            // 
            // btnSave
            // 
            resources.ApplyResources(this.btnSave, "btnSave");
            this.btnSave.Name = "btnSave";
            this.ttpTraining.SetToolTip(this.btnSave, resources.GetString("btnSave.ToolTip"));
            this.btnSave.UseVisualStyleBackColor = true;
            this.btnSave.Click += new System.EventHandler(this.btnAccept_Click);
            // 
            // EditTrainingModule
            // 
            this.AcceptButton = this.btnAccept;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnClose;
            this.Controls.Add(this.btnSave);
            this.Controls.Add(this.btnAccept);
            this.Controls.Add(this.btnClose);
            this.Controls.Add(this.gbxAreas);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "EditTrainingModule";
            this.ShowInTaskbar = false;
            this.Load += new System.EventHandler(this.EditTrainingAreas_Load);
            this.mnuOptions.ResumeLayout(false);
            this.mnuOptions.PerformLayout();
            this.gbxAreas.ResumeLayout(false);
            this.gbxAreas.PerformLayout();
            this.ResumeLayout(false);

        }
    }
}
