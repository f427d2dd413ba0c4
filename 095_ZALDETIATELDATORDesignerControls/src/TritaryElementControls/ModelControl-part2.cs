/*
 * Lays out the editor and wires its events. A top strip holds the name, inherited type and family
 * rows; below it the point lists sit on the left and the component renderer fills the right.
 * Several parts start hidden or collapsed: the properties, anchor point and component list panels,
 * the property, anchor and component toolbars, and the inherited type and family rows. By default
 * only the name field, the connection point list and the renderer are shown.
 */
namespace ZALDETIA.TELDATORDesigner.Controls.TritaryElementControls
{
    partial class ModelControl
    {
        /// <summary>
        /// Holds non-visual components; Dispose releases them.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Disposes the container only on the explicit path, then lets the base class dispose the
        /// child controls.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && this.components != null)
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Creates every child, suspends layout while it sets properties and nests the panels, then
        /// resumes layout. It also attaches the ModelControl handlers, for example lbComponents'
        /// SelectedValueChanged to oComponentList_SelectionChanged.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ModelControl));
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.splitContainer4 = new System.Windows.Forms.SplitContainer();
            this.toolStrip1 = new System.Windows.Forms.ToolStrip();
            this.btnAddProperty = new System.Windows.Forms.ToolStripButton();
            this.btnEditProperty = new System.Windows.Forms.ToolStripButton();
            this.btnRemoveProperty = new System.Windows.Forms.ToolStripButton();
            this.toolStripDropDownButton3 = new System.Windows.Forms.ToolStripDropDownButton();
            this.btnImportProperties = new System.Windows.Forms.ToolStripMenuItem();
            this.exportToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.label3 = new System.Windows.Forms.Label();
            this.splitContainer5 = new System.Windows.Forms.SplitContainer();
            this.toolStrip3 = new System.Windows.Forms.ToolStrip();
            this.btnAddAnchorPoint = new System.Windows.Forms.ToolStripButton();
            this.btnEditAnchorPoint = new System.Windows.Forms.ToolStripButton();
            this.btnRemoveAnchorPoint = new System.Windows.Forms.ToolStripButton();
            this.label4 = new System.Windows.Forms.Label();
            this.toolStrip4 = new System.Windows.Forms.ToolStrip();
            this.btnAddConnectionPoint = new System.Windows.Forms.ToolStripButton();
            this.btnEditConnectionPoint = new System.Windows.Forms.ToolStripButton();
            this.btnRemoveConnectionPoint = new System.Windows.Forms.ToolStripButton();
            this.label5 = new System.Windows.Forms.Label();
            this.splitContainer2 = new System.Windows.Forms.SplitContainer();
            this.lbComponents = new System.Windows.Forms.ListBox();
            this.toolStrip2 = new System.Windows.Forms.ToolStrip();
            this.btnRemoveComponent = new System.Windows.Forms.ToolStripButton();
            this.btnEditComponentDetails = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripDropDownButton1 = new System.Windows.Forms.ToolStripDropDownButton();
            this.lineToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.btnAddSPEPLine = new System.Windows.Forms.ToolStripMenuItem();
            this.btnAddSPALLine = new System.Windows.Forms.ToolStripMenuItem();
            this.btnAddLPALLine = new System.Windows.Forms.ToolStripMenuItem();
            this.radiusToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.btnAddCPRSAEARadiusLine = new System.Windows.Forms.ToolStripMenuItem();
            this.btnAddSPREPRadiusComponent = new System.Windows.Forms.ToolStripMenuItem();
            this.btnAddLPREPRadiusComponent = new System.Windows.Forms.ToolStripMenuItem();
            this.label6 = new System.Windows.Forms.Label();
            this.scMain = new System.Windows.Forms.SplitContainer();
            this.panel3 = new System.Windows.Forms.Panel();
            this.panel4 = new System.Windows.Forms.Panel();
            this.pnlDefaultFamilyType = new System.Windows.Forms.Panel();
            this.tbxDefaultFamilyType = new System.Windows.Forms.TextBox();
            this.label7 = new System.Windows.Forms.Label();
            this.cbxFamilyModel = new System.Windows.Forms.CheckBox();
            this.panel2 = new System.Windows.Forms.Panel();
            this.tbxInheritedType = new System.Windows.Forms.TextBox();
            this.label2 = new System.Windows.Forms.Label();
            this.panel1 = new System.Windows.Forms.Panel();
            this.tbxID = new System.Windows.Forms.TextBox();
            this.label1 = new System.Windows.Forms.Label();
            this.oPropertyList = new ZALDETIA.TELDATORDesigner.Controls.TritaryElementControls.PropertyListControl();
            this.oComponentRenderer = new TELDATORRenderControl.ComponentRenderControl();
            this.oAnchorPointList = new ZALDETIA.TELDATORDesigner.Controls.ConnectionPointListControl();
            this.oConnectionPointList = new ZALDETIA.TELDATORDesigner.Controls.ConnectionPointListControl();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.splitContainer4.Panel1.SuspendLayout();
            this.splitContainer4.Panel2.SuspendLayout();
            this.splitContainer4.SuspendLayout();
            this.toolStrip1.SuspendLayout();
            this.splitContainer5.Panel1.SuspendLayout();
            this.splitContainer5.Panel2.SuspendLayout();
            this.splitContainer5.SuspendLayout();
            this.toolStrip3.SuspendLayout();
            this.toolStrip4.SuspendLayout();
            this.splitContainer2.Panel1.SuspendLayout();
            this.splitContainer2.Panel2.SuspendLayout();
            this.splitContainer2.SuspendLayout();
            this.toolStrip2.SuspendLayout();
            this.scMain.Panel1.SuspendLayout();
            this.scMain.Panel2.SuspendLayout();
            this.scMain.SuspendLayout();
            this.panel3.SuspendLayout();
            this.panel4.SuspendLayout();
            this.pnlDefaultFamilyType.SuspendLayout();
            this.panel2.SuspendLayout();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // splitContainer1
            // 
            this.splitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.splitContainer1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1;
            this.splitContainer1.Location = new System.Drawing.Point(0, 0);
            this.splitContainer1.Name = "splitContainer1";
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.splitContainer4);
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.splitContainer2);
            this.splitContainer1.Panel2.Controls.Add(this.toolStrip2);
            this.splitContainer1.Panel2.Controls.Add(this.label6);
            this.splitContainer1.Size = new System.Drawing.Size(880, 555);
            this.splitContainer1.SplitterDistance = 243;
            this.splitContainer1.TabIndex = 0;
            // 
            // splitContainer4
            // 
            this.splitContainer4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.splitContainer4.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splitContainer4.Location = new System.Drawing.Point(0, 0);
            this.splitContainer4.Name = "splitContainer4";
            this.splitContainer4.Orientation = System.Windows.Forms.Orientation.Horizontal;
            // 
            // splitContainer4.Panel1
            // 
            this.splitContainer4.Panel1.Controls.Add(this.oPropertyList);
            this.splitContainer4.Panel1.Controls.Add(this.toolStrip1);
            this.splitContainer4.Panel1.Controls.Add(this.label3);
            this.splitContainer4.Panel1Collapsed = true;
            // 
            // splitContainer4.Panel2
            // 
            this.splitContainer4.Panel2.Controls.Add(this.splitContainer5);
            this.splitContainer4.Size = new System.Drawing.Size(243, 555);
            this.splitContainer4.SplitterDistance = 246;
            this.splitContainer4.TabIndex = 2;
            // 
            // toolStrip1
            // 
            this.toolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.btnAddProperty,
            this.btnEditProperty,
            this.btnRemoveProperty,
            this.toolStripDropDownButton3});
            this.toolStrip1.Location = new System.Drawing.Point(0, 15);
            this.toolStrip1.Name = "toolStrip1";
            this.toolStrip1.Size = new System.Drawing.Size(239, 25);
            this.toolStrip1.TabIndex = 1;
            this.toolStrip1.Text = "toolStrip1";
            this.toolStrip1.Visible = false;
            // 
            // btnAddProperty
            // 
            this.btnAddProperty.Image = global::TELDATORDesigner.Controls.Properties.Resources.XPNew;
            this.btnAddProperty.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnAddProperty.Name = "btnAddProperty";
            this.btnAddProperty.Size = new System.Drawing.Size(49, 22);
            this.btnAddProperty.Text = "Add";
            this.btnAddProperty.Click += new System.EventHandler(this.btnAddProperty_Click);
            // 
            // btnEditProperty
            // 
            this.btnEditProperty.Image = global::TELDATORDesigner.Controls.Properties.Resources.XPEdit;
            this.btnEditProperty.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnEditProperty.Name = "btnEditProperty";
            this.btnEditProperty.Size = new System.Drawing.Size(47, 22);
            this.btnEditProperty.Text = "Edit";
            this.btnEditProperty.Click += new System.EventHandler(this.btnEditProperty_Click);
            // 
            // btnRemoveProperty
            // 
            this.btnRemoveProperty.Image = global::TELDATORDesigner.Controls.Properties.Resources.XPDelete;
            this.btnRemoveProperty.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnRemoveProperty.Name = "btnRemoveProperty";
            this.btnRemoveProperty.Size = new System.Drawing.Size(70, 22);
            this.btnRemoveProperty.Text = "Remove";
            this.btnRemoveProperty.Click += new System.EventHandler(this.btnRemoveProperty_Click);
            // 
            // toolStripDropDownButton3
            // 
            this.toolStripDropDownButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.toolStripDropDownButton3.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.btnImportProperties,
            this.exportToolStripMenuItem});
            this.toolStripDropDownButton3.Image = ((System.Drawing.Image)(resources.GetObject("toolStripDropDownButton3.Image")));
            this.toolStripDropDownButton3.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolStripDropDownButton3.Name = "toolStripDropDownButton3";
            this.toolStripDropDownButton3.Size = new System.Drawing.Size(94, 19);
            this.toolStripDropDownButton3.Text = "Import/Export";
            this.toolStripDropDownButton3.Visible = false;
            // 
            // btnImportProperties
            // 
            this.btnImportProperties.Name = "btnImportProperties";
            this.btnImportProperties.Size = new System.Drawing.Size(166, 22);
            this.btnImportProperties.Text = "Import Properties";
            this.btnImportProperties.Click += new System.EventHandler(this.btnImportProperties_Click);
            // 
            // exportToolStripMenuItem
            // 
            this.exportToolStripMenuItem.Name = "exportToolStripMenuItem";
            this.exportToolStripMenuItem.Size = new System.Drawing.Size(166, 22);
            this.exportToolStripMenuItem.Text = "Export Properties";
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Dock = System.Windows.Forms.DockStyle.Top;
            this.label3.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label3.Location = new System.Drawing.Point(0, 0);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(73, 15);
            this.label3.TabIndex = 2;
            this.label3.Text = "Properties";
            // 
            // splitContainer5
            // 
            this.splitContainer5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.splitContainer5.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splitContainer5.Location = new System.Drawing.Point(0, 0);
            this.splitContainer5.Name = "splitContainer5";
            this.splitContainer5.Orientation = System.Windows.Forms.Orientation.Horizontal;
            // 
            // splitContainer5.Panel1
            // 
            this.splitContainer5.Panel1.Controls.Add(this.oAnchorPointList);
            this.splitContainer5.Panel1.Controls.Add(this.toolStrip3);
            this.splitContainer5.Panel1.Controls.Add(this.label4);
            this.splitContainer5.Panel1Collapsed = true;
            // 
            // splitContainer5.Panel2
            // 
            this.splitContainer5.Panel2.Controls.Add(this.oConnectionPointList);
            this.splitContainer5.Panel2.Controls.Add(this.toolStrip4);
            this.splitContainer5.Panel2.Controls.Add(this.label5);
            this.splitContainer5.Size = new System.Drawing.Size(243, 555);
            this.splitContainer5.SplitterDistance = 130;
            this.splitContainer5.TabIndex = 4;
            // 
            // toolStrip3
            // 
            this.toolStrip3.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStrip3.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.btnAddAnchorPoint,
            this.btnEditAnchorPoint,
            this.btnRemoveAnchorPoint});
            this.toolStrip3.Location = new System.Drawing.Point(0, 13);
            this.toolStrip3.Name = "toolStrip3";
            this.toolStrip3.Size = new System.Drawing.Size(146, 25);
            this.toolStrip3.TabIndex = 2;
            this.toolStrip3.Text = "toolStrip3";
            this.toolStrip3.Visible = false;
            // 
            // btnAddAnchorPoint
            // 
            this.btnAddAnchorPoint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.btnAddAnchorPoint.Image = ((System.Drawing.Image)(resources.GetObject("btnAddAnchorPoint.Image")));
            this.btnAddAnchorPoint.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnAddAnchorPoint.Name = "btnAddAnchorPoint";
            this.btnAddAnchorPoint.Size = new System.Drawing.Size(33, 22);
            this.btnAddAnchorPoint.Text = "Add";
            this.btnAddAnchorPoint.Click += new System.EventHandler(this.btnAddAnchorPoint_Click);
            // 
            // btnEditAnchorPoint
            // 
            this.btnEditAnchorPoint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.btnEditAnchorPoint.Image = ((System.Drawing.Image)(resources.GetObject("btnEditAnchorPoint.Image")));
            this.btnEditAnchorPoint.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnEditAnchorPoint.Name = "btnEditAnchorPoint";
            this.btnEditAnchorPoint.Size = new System.Drawing.Size(31, 22);
            this.btnEditAnchorPoint.Text = "Edit";
            this.btnEditAnchorPoint.Click += new System.EventHandler(this.btnEditAnchorPoint_Click);
            // 
            // btnRemoveAnchorPoint
            // 
            this.btnRemoveAnchorPoint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.btnRemoveAnchorPoint.Image = ((System.Drawing.Image)(resources.GetObject("btnRemoveAnchorPoint.Image")));
            this.btnRemoveAnchorPoint.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnRemoveAnchorPoint.Name = "btnRemoveAnchorPoint";
            this.btnRemoveAnchorPoint.Size = new System.Drawing.Size(54, 22);
            this.btnRemoveAnchorPoint.Text = "Remove";
            this.btnRemoveAnchorPoint.Click += new System.EventHandler(this.btnRemoveAnchorPoint_Click);
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Dock = System.Windows.Forms.DockStyle.Top;
            this.label4.Location = new System.Drawing.Point(0, 0);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(73, 13);
            this.label4.TabIndex = 4;
            this.label4.Text = "Anchor Points";
            // 
            // toolStrip4
            // 
            this.toolStrip4.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStrip4.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.btnAddConnectionPoint,
            this.btnEditConnectionPoint,
            this.btnRemoveConnectionPoint});
            this.toolStrip4.Location = new System.Drawing.Point(0, 15);
            this.toolStrip4.Name = "toolStrip4";
            this.toolStrip4.Size = new System.Drawing.Size(239, 25);
            this.toolStrip4.TabIndex = 3;
            this.toolStrip4.Text = "toolStrip4";
            // 
            // btnAddConnectionPoint
            // 
            this.btnAddConnectionPoint.Image = global::TELDATORDesigner.Controls.Properties.Resources.XPNew;
            this.btnAddConnectionPoint.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnAddConnectionPoint.Name = "btnAddConnectionPoint";
            this.btnAddConnectionPoint.Size = new System.Drawing.Size(49, 22);
            this.btnAddConnectionPoint.Text = "Add";
            this.btnAddConnectionPoint.Click += new System.EventHandler(this.btnAddConnectionPoint_Click);
            // 
            // btnEditConnectionPoint
            // 
            this.btnEditConnectionPoint.Image = global::TELDATORDesigner.Controls.Properties.Resources.XPEdit;
            this.btnEditConnectionPoint.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnEditConnectionPoint.Name = "btnEditConnectionPoint";
            this.btnEditConnectionPoint.Size = new System.Drawing.Size(47, 22);
            this.btnEditConnectionPoint.Text = "Edit";
            this.btnEditConnectionPoint.EnabledChanged += new System.EventHandler(this.btnEditConnectionPoint_EnabledChanged);
            this.btnEditConnectionPoint.Click += new System.EventHandler(this.btnEditConnectionPoint_Click);
            // 
            // btnRemoveConnectionPoint
            // 
            this.btnRemoveConnectionPoint.Image = global::TELDATORDesigner.Controls.Properties.Resources.XPDelete;
            this.btnRemoveConnectionPoint.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnRemoveConnectionPoint.Name = "btnRemoveConnectionPoint";
            this.btnRemoveConnectionPoint.Size = new System.Drawing.Size(70, 22);
            this.btnRemoveConnectionPoint.Text = "Remove";
            this.btnRemoveConnectionPoint.Click += new System.EventHandler(this.btnRemoveConnectionPoint_Click);
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Dock = System.Windows.Forms.DockStyle.Top;
            this.label5.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label5.Location = new System.Drawing.Point(0, 0);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(123, 15);
            this.label5.TabIndex = 5;
            this.label5.Text = "Connection Points";
            // 
            // splitContainer2
            // 
            this.splitContainer2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel2;
            this.splitContainer2.Location = new System.Drawing.Point(0, 15);
            this.splitContainer2.Name = "splitContainer2";
            // 
            // splitContainer2.Panel1
            // 
            this.splitContainer2.Panel1.Controls.Add(this.oComponentRenderer);
            // 
            // splitContainer2.Panel2
            // 
            this.splitContainer2.Panel2.Controls.Add(this.lbComponents);
            this.splitContainer2.Panel2Collapsed = true;
            this.splitContainer2.Size = new System.Drawing.Size(629, 536);
            this.splitContainer2.SplitterDistance = 430;
            this.splitContainer2.TabIndex = 4;
            // 
            // lbComponents
            // 
            this.lbComponents.DisplayMember = "ID";
            this.lbComponents.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lbComponents.FormattingEnabled = true;
            this.lbComponents.Location = new System.Drawing.Point(0, 0);
            this.lbComponents.Name = "lbComponents";
            this.lbComponents.Size = new System.Drawing.Size(96, 95);
            this.lbComponents.TabIndex = 0;
            this.lbComponents.SelectedValueChanged += new System.EventHandler(this.oComponentList_SelectionChanged);
            // 
            // toolStrip2
            // 
            this.toolStrip2.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStrip2.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.btnRemoveComponent,
            this.btnEditComponentDetails,
            this.toolStripDropDownButton1});
            this.toolStrip2.Location = new System.Drawing.Point(0, 15);
            this.toolStrip2.Name = "toolStrip2";
            this.toolStrip2.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
            this.toolStrip2.Size = new System.Drawing.Size(629, 25);
            this.toolStrip2.TabIndex = 2;
            this.toolStrip2.Text = "toolStrip2";
            this.toolStrip2.Visible = false;
            // 
            // btnRemoveComponent
            // 
            this.btnRemoveComponent.Image = global::TELDATORDesigner.Controls.Properties.Resources.XPDelete;
            this.btnRemoveComponent.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnRemoveComponent.Name = "btnRemoveComponent";
            this.btnRemoveComponent.Size = new System.Drawing.Size(70, 22);
            this.btnRemoveComponent.Text = "Remove";
            this.btnRemoveComponent.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage;
            this.btnRemoveComponent.Click += new System.EventHandler(this.btnRemoveComponent_Click);
            // 
            // btnEditComponentDetails
            // 
            this.btnEditComponentDetails.Image = global::TELDATORDesigner.Controls.Properties.Resources.XPEdit;
            this.btnEditComponentDetails.Name = "btnEditComponentDetails";
            this.btnEditComponentDetails.Size = new System.Drawing.Size(55, 25);
            this.btnEditComponentDetails.Text = "Edit";
            this.btnEditComponentDetails.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage;
            this.btnEditComponentDetails.Click += new System.EventHandler(this.btnEditComponentDetails_Click);
            // 
            // toolStripDropDownButton1
            // 
            this.toolStripDropDownButton1.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.lineToolStripMenuItem,
            this.radiusToolStripMenuItem});
            this.toolStripDropDownButton1.Image = global::TELDATORDesigner.Controls.Properties.Resources.XPNew;
            this.toolStripDropDownButton1.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolStripDropDownButton1.Name = "toolStripDropDownButton1";
            this.toolStripDropDownButton1.Size = new System.Drawing.Size(58, 22);
            this.toolStripDropDownButton1.Text = "Add";
            this.toolStripDropDownButton1.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage;
            // 
            // lineToolStripMenuItem
            // 
            this.lineToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.btnAddSPEPLine,
            this.btnAddSPALLine,
            this.btnAddLPALLine});
            this.lineToolStripMenuItem.Name = "lineToolStripMenuItem";
            this.lineToolStripMenuItem.Size = new System.Drawing.Size(140, 22);
            this.lineToolStripMenuItem.Text = "Straight Line";
            // 
            // btnAddSPEPLine
            // 
            this.btnAddSPEPLine.Name = "btnAddSPEPLine";
            this.btnAddSPEPLine.Size = new System.Drawing.Size(250, 22);
            this.btnAddSPEPLine.Text = "From Start Point / End Point";
            this.btnAddSPEPLine.Click += new System.EventHandler(this.btnAddSPEPLine_Click);
            // 
            // btnAddSPALLine
            // 
            this.btnAddSPALLine.Name = "btnAddSPALLine";
            this.btnAddSPALLine.Size = new System.Drawing.Size(250, 22);
            this.btnAddSPALLine.Text = "From Start Point / Angle / Length";
            this.btnAddSPALLine.Click += new System.EventHandler(this.btnAddSPALLine_Click);
            // 
            // btnAddLPALLine
            // 
            this.btnAddLPALLine.Name = "btnAddLPALLine";
            this.btnAddLPALLine.Size = new System.Drawing.Size(250, 22);
            this.btnAddLPALLine.Text = "From Last Point / Angle / Length";
            this.btnAddLPALLine.Click += new System.EventHandler(this.btnAddLPALLine_Click);
            // 
            // radiusToolStripMenuItem
            // 
            this.radiusToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.btnAddCPRSAEARadiusLine,
            this.btnAddSPREPRadiusComponent,
            this.btnAddLPREPRadiusComponent});
            this.radiusToolStripMenuItem.Name = "radiusToolStripMenuItem";
            this.radiusToolStripMenuItem.Size = new System.Drawing.Size(140, 22);
            this.radiusToolStripMenuItem.Text = "Radius Line";
            // 
            // btnAddCPRSAEARadiusLine
            // 
            this.btnAddCPRSAEARadiusLine.Name = "btnAddCPRSAEARadiusLine";
            this.btnAddCPRSAEARadiusLine.Size = new System.Drawing.Size(351, 22);
            this.btnAddCPRSAEARadiusLine.Text = "From Center Point / Radius / Start Angle / End Angle";
            this.btnAddCPRSAEARadiusLine.Click += new System.EventHandler(this.btnAddCPRSAEARadiusLine_Click);
            // 
            // btnAddSPREPRadiusComponent
            // 
            this.btnAddSPREPRadiusComponent.Name = "btnAddSPREPRadiusComponent";
            this.btnAddSPREPRadiusComponent.Size = new System.Drawing.Size(351, 22);
            this.btnAddSPREPRadiusComponent.Text = "From Start Point / Radius / End Point";
            this.btnAddSPREPRadiusComponent.Click += new System.EventHandler(this.btnAddSPREPRadiusComponent_Click);
            // 
            // btnAddLPREPRadiusComponent
            // 
            this.btnAddLPREPRadiusComponent.Name = "btnAddLPREPRadiusComponent";
            this.btnAddLPREPRadiusComponent.Size = new System.Drawing.Size(351, 22);
            this.btnAddLPREPRadiusComponent.Text = "From Last Point / Radius / End Point";
            this.btnAddLPREPRadiusComponent.Click += new System.EventHandler(this.btnAddLPREPRadiusComponent_Click);
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Dock = System.Windows.Forms.DockStyle.Top;
            this.label6.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label6.Location = new System.Drawing.Point(0, 0);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(87, 15);
            this.label6.TabIndex = 5;
            this.label6.Text = "Components";
            // 
            // scMain
            // 
            this.scMain.Dock = System.Windows.Forms.DockStyle.Fill;
            this.scMain.FixedPanel = System.Windows.Forms.FixedPanel.Panel1;
            this.scMain.Location = new System.Drawing.Point(0, 0);
            this.scMain.Name = "scMain";
            this.scMain.Orientation = System.Windows.Forms.Orientation.Horizontal;
            // 
            // scMain.Panel1
            // 
            this.scMain.Panel1.Controls.Add(this.panel3);
            this.scMain.Panel1.Controls.Add(this.panel2);
            this.scMain.Panel1.Controls.Add(this.panel1);
            // 
            // scMain.Panel2
            // 
            this.scMain.Panel2.Controls.Add(this.splitContainer1);
            this.scMain.Size = new System.Drawing.Size(880, 584);
            this.scMain.SplitterDistance = 25;
            this.scMain.TabIndex = 1;
            // 
            // panel3
            // 
            this.panel3.AutoSize = true;
            this.panel3.Controls.Add(this.panel4);
            this.panel3.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel3.Location = new System.Drawing.Point(0, 52);
            this.panel3.Name = "panel3";
            this.panel3.Padding = new System.Windows.Forms.Padding(0, 3, 0, 3);
            this.panel3.Size = new System.Drawing.Size(880, 28);
            this.panel3.TabIndex = 5;
            // 
            // panel4
            // 
            this.panel4.Controls.Add(this.pnlDefaultFamilyType);
            this.panel4.Controls.Add(this.cbxFamilyModel);
            this.panel4.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panel4.Location = new System.Drawing.Point(0, 3);
            this.panel4.Name = "panel4";
            this.panel4.Size = new System.Drawing.Size(880, 22);
            this.panel4.TabIndex = 6;
            this.panel4.Visible = false;
            // 
            // pnlDefaultFamilyType
            // 
            this.pnlDefaultFamilyType.AutoSize = true;
            this.pnlDefaultFamilyType.Controls.Add(this.tbxDefaultFamilyType);
            this.pnlDefaultFamilyType.Controls.Add(this.label7);
            this.pnlDefaultFamilyType.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlDefaultFamilyType.Location = new System.Drawing.Point(87, 0);
            this.pnlDefaultFamilyType.Name = "pnlDefaultFamilyType";
            this.pnlDefaultFamilyType.Size = new System.Drawing.Size(793, 20);
            this.pnlDefaultFamilyType.TabIndex = 5;
            this.pnlDefaultFamilyType.Visible = false;
            // 
            // tbxDefaultFamilyType
            // 
            this.tbxDefaultFamilyType.Dock = System.Windows.Forms.DockStyle.Top;
            this.tbxDefaultFamilyType.Location = new System.Drawing.Point(119, 0);
            this.tbxDefaultFamilyType.Name = "tbxDefaultFamilyType";
            this.tbxDefaultFamilyType.Size = new System.Drawing.Size(674, 20);
            this.tbxDefaultFamilyType.TabIndex = 1;
            this.tbxDefaultFamilyType.Validated += new System.EventHandler(this.tbxDefaultFamilyType_Validated);
            // 
            // label7
            // 
            this.label7.AutoSize = true;
            this.label7.Dock = System.Windows.Forms.DockStyle.Left;
            this.label7.Location = new System.Drawing.Point(0, 0);
            this.label7.Name = "label7";
            this.label7.Padding = new System.Windows.Forms.Padding(16, 4, 0, 0);
            this.label7.Size = new System.Drawing.Size(119, 17);
            this.label7.TabIndex = 0;
            this.label7.Text = "Default Family Type:";
            // 
            // cbxFamilyModel
            // 
            this.cbxFamilyModel.AutoSize = true;
            this.cbxFamilyModel.Dock = System.Windows.Forms.DockStyle.Left;
            this.cbxFamilyModel.Location = new System.Drawing.Point(0, 0);
            this.cbxFamilyModel.Name = "cbxFamilyModel";
            this.cbxFamilyModel.Size = new System.Drawing.Size(87, 22);
            this.cbxFamilyModel.TabIndex = 4;
            this.cbxFamilyModel.Text = "Family Model";
            this.cbxFamilyModel.UseVisualStyleBackColor = true;
            this.cbxFamilyModel.CheckedChanged += new System.EventHandler(this.cbxFamilyModel_CheckedChanged);
            // 
            // panel2
            // 
            this.panel2.AutoSize = true;
            this.panel2.Controls.Add(this.tbxInheritedType);
            this.panel2.Controls.Add(this.label2);
            this.panel2.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel2.Location = new System.Drawing.Point(0, 26);
            this.panel2.Name = "panel2";
            this.panel2.Padding = new System.Windows.Forms.Padding(0, 3, 0, 3);
            this.panel2.Size = new System.Drawing.Size(880, 26);
            this.panel2.TabIndex = 3;
            this.panel2.Visible = false;
            // 
            // tbxInheritedType
            // 
            this.tbxInheritedType.Dock = System.Windows.Forms.DockStyle.Top;
            this.tbxInheritedType.Location = new System.Drawing.Point(78, 3);
            this.tbxInheritedType.Name = "tbxInheritedType";
            this.tbxInheritedType.Size = new System.Drawing.Size(802, 20);
            this.tbxInheritedType.TabIndex = 1;
            this.tbxInheritedType.Validated += new System.EventHandler(this.tbxInheritedType_Validated);
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Dock = System.Windows.Forms.DockStyle.Left;
            this.label2.Location = new System.Drawing.Point(0, 3);
            this.label2.Name = "label2";
            this.label2.Padding = new System.Windows.Forms.Padding(0, 4, 0, 0);
            this.label2.Size = new System.Drawing.Size(78, 17);
            this.label2.TabIndex = 0;
            this.label2.Text = "Inherited Type:";
            // 
            // panel1
            // 
            this.panel1.AutoSize = true;
            this.panel1.Controls.Add(this.tbxID);
            this.panel1.Controls.Add(this.label1);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel1.Location = new System.Drawing.Point(0, 0);
            this.panel1.Name = "panel1";
            this.panel1.Padding = new System.Windows.Forms.Padding(0, 3, 0, 3);
            this.panel1.Size = new System.Drawing.Size(880, 26);
            this.panel1.TabIndex = 2;
            // 
            // tbxID
            // 
            this.tbxID.Dock = System.Windows.Forms.DockStyle.Top;
            this.tbxID.Location = new System.Drawing.Point(38, 3);
            this.tbxID.Name = "tbxID";
            this.tbxID.Size = new System.Drawing.Size(842, 20);
            this.tbxID.TabIndex = 1;
            this.tbxID.Validated += new System.EventHandler(this.tbxID_Validated);
            this.tbxID.Validating += new System.ComponentModel.CancelEventHandler(this.tbxID_Validating);
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Dock = System.Windows.Forms.DockStyle.Left;
            this.label1.Location = new System.Drawing.Point(0, 3);
            this.label1.Name = "label1";
            this.label1.Padding = new System.Windows.Forms.Padding(0, 4, 0, 0);
            this.label1.Size = new System.Drawing.Size(38, 17);
            this.label1.TabIndex = 0;
            this.label1.Text = "Name:";
            // 
            // oPropertyList
            // 
            this.oPropertyList.AllowMultiSelect = false;
            this.oPropertyList.Dock = System.Windows.Forms.DockStyle.Fill;
            this.oPropertyList.Location = new System.Drawing.Point(0, 15);
            this.oPropertyList.Name = "oPropertyList";
            this.oPropertyList.Size = new System.Drawing.Size(146, 227);
            this.oPropertyList.TabIndex = 0;
            this.oPropertyList.PropertyValueChanged += new ZALDETIA.TELDATORDesigner.Controls.TritaryElementControls.PropertyListControl.PropertyValueChangedHandler(this.oPropertyList_PropertyValueChanged);
            // 
            // oComponentRenderer
            // 
            this.oComponentRenderer.AutoFocus = true;
            this.oComponentRenderer.AutoFocusMargin = 2F;
            this.oComponentRenderer.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(64)))), ((int)(((byte)(64)))), ((int)(((byte)(64)))));
            this.oComponentRenderer.Dock = System.Windows.Forms.DockStyle.Fill;
            this.oComponentRenderer.LastClickedPoint = ((System.Drawing.PointF)(resources.GetObject("oComponentRenderer.LastClickedPoint")));
            this.oComponentRenderer.Location = new System.Drawing.Point(0, 0);
            this.oComponentRenderer.Name = "oComponentRenderer";
            this.oComponentRenderer.RedrawInterval = 25;
            this.oComponentRenderer.ShowGuide = false;
            this.oComponentRenderer.Size = new System.Drawing.Size(629, 536);
            this.oComponentRenderer.TabIndex = 3;
            this.oComponentRenderer.ZoomFactor = 1F;
            this.oComponentRenderer.SelectionChanged += new TELDATORRenderControl.ComponentRenderControl.SelectionChangedHandler(this.oComponentRenderer_SelectionChanged);
            this.oComponentRenderer.DrawRegionClicked += new TELDATORRenderControl.ComponentRenderControl.DrawRegionClickedHandler(this.oComponentRenderer_DrawRegionClicked);
            this.oComponentRenderer.PointMoved += new System.EventHandler<ZALDETIA.TELDATORDesigner.Controls.TELDATORRenderControl.PointMovedEventArgs>(this.oComponentRenderer_PointMoved);
            // 
            // oAnchorPointList
            // 
            this.oAnchorPointList.AllowMultiSelect = false;
            this.oAnchorPointList.Dock = System.Windows.Forms.DockStyle.Fill;
            this.oAnchorPointList.Location = new System.Drawing.Point(0, 13);
            this.oAnchorPointList.Name = "oAnchorPointList";
            this.oAnchorPointList.Size = new System.Drawing.Size(146, 113);
            this.oAnchorPointList.TabIndex = 3;
            // 
            // oConnectionPointList
            // 
            this.oConnectionPointList.AllowMultiSelect = false;
            this.oConnectionPointList.Dock = System.Windows.Forms.DockStyle.Fill;
            this.oConnectionPointList.Location = new System.Drawing.Point(0, 40);
            this.oConnectionPointList.Name = "oConnectionPointList";
            this.oConnectionPointList.Size = new System.Drawing.Size(239, 511);
            this.oConnectionPointList.TabIndex = 4;
            this.oConnectionPointList.SelectionChanged += new System.EventHandler(this.oConnectionPointList_SelectionChanged);
            // 
            // ModelControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.scMain);
            this.Name = "ModelControl";
            this.Size = new System.Drawing.Size(880, 584);
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel2.ResumeLayout(false);
            this.splitContainer1.Panel2.PerformLayout();
            this.splitContainer1.ResumeLayout(false);
            this.splitContainer4.Panel1.ResumeLayout(false);
            this.splitContainer4.Panel1.PerformLayout();
            this.splitContainer4.Panel2.ResumeLayout(false);
            this.splitContainer4.ResumeLayout(false);
            this.toolStrip1.ResumeLayout(false);
            this.toolStrip1.PerformLayout();
            this.splitContainer5.Panel1.ResumeLayout(false);
            this.splitContainer5.Panel1.PerformLayout();
            this.splitContainer5.Panel2.ResumeLayout(false);
            this.splitContainer5.Panel2.PerformLayout();
            this.splitContainer5.ResumeLayout(false);
            this.toolStrip3.ResumeLayout(false);
            this.toolStrip3.PerformLayout();
            this.toolStrip4.ResumeLayout(false);
            this.toolStrip4.PerformLayout();
            this.splitContainer2.Panel1.ResumeLayout(false);
            this.splitContainer2.Panel2.ResumeLayout(false);
            this.splitContainer2.ResumeLayout(false);
            this.toolStrip2.ResumeLayout(false);
            this.toolStrip2.PerformLayout();
            this.scMain.Panel1.ResumeLayout(false);
            this.scMain.Panel1.PerformLayout();
            this.scMain.Panel2.ResumeLayout(false);
            this.scMain.ResumeLayout(false);
            this.panel3.ResumeLayout(false);
            this.panel4.ResumeLayout(false);
            this.panel4.PerformLayout();
            this.pnlDefaultFamilyType.ResumeLayout(false);
            this.pnlDefaultFamilyType.PerformLayout();
            this.panel2.ResumeLayout(false);
            this.panel2.PerformLayout();
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.ResumeLayout(false);

        }

        private System.Windows.Forms.SplitContainer splitContainer1;


        private PropertyListControl oPropertyList;

        private System.Windows.Forms.ToolStrip toolStrip1;

        private System.Windows.Forms.ToolStripButton btnAddProperty;

        private System.Windows.Forms.ToolStripButton btnEditProperty;

        private System.Windows.Forms.ToolStripButton btnRemoveProperty;

        private System.Windows.Forms.ToolStrip toolStrip2;
        private System.Windows.Forms.ToolStripDropDownButton toolStripDropDownButton1;

        private System.Windows.Forms.ToolStripButton btnRemoveComponent;
        /// <summary>
        /// Draws the compiled components and points, and reports selection changes and dragged
        /// points back to this control.
        /// </summary>
        private ZALDETIA.TELDATORDesigner.Controls.TELDATORRenderControl.ComponentRenderControl oComponentRenderer;
        private System.Windows.Forms.ToolStripMenuItem lineToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem btnAddSPEPLine;
        private System.Windows.Forms.ToolStripMenuItem btnAddSPALLine;
        private System.Windows.Forms.ToolStripMenuItem radiusToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem btnAddCPRSAEARadiusLine;
        private System.Windows.Forms.SplitContainer splitContainer2;
        /// <summary>
        /// The outer container; ReadOnly toggles its Enabled flag and so every control inside it.
        /// </summary>
        private System.Windows.Forms.SplitContainer scMain;
        private System.Windows.Forms.TextBox tbxID;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.ToolStripMenuItem btnAddLPALLine;

        private System.Windows.Forms.SplitContainer splitContainer4;
        private System.Windows.Forms.ToolStrip toolStrip3;
        private System.Windows.Forms.ToolStripButton btnAddAnchorPoint;
        private System.Windows.Forms.ToolStripButton btnEditAnchorPoint;
        private System.Windows.Forms.ToolStripButton btnRemoveAnchorPoint;
        private ZALDETIA.TELDATORDesigner.Controls.ConnectionPointListControl oAnchorPointList;


        private System.Windows.Forms.SplitContainer splitContainer5;
        private System.Windows.Forms.ToolStrip toolStrip4;
        private System.Windows.Forms.ToolStripButton btnAddConnectionPoint;
        private System.Windows.Forms.ToolStripButton btnEditConnectionPoint;
        private System.Windows.Forms.ToolStripButton btnRemoveConnectionPoint;
        private ZALDETIA.TELDATORDesigner.Controls.ConnectionPointListControl oConnectionPointList;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.TextBox tbxInheritedType;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.ToolStripDropDownButton toolStripDropDownButton3;
        private System.Windows.Forms.ToolStripMenuItem btnImportProperties;
        private System.Windows.Forms.ToolStripMenuItem exportToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem btnAddSPREPRadiusComponent;
        private System.Windows.Forms.ToolStripMenuItem btnAddLPREPRadiusComponent;
        private System.Windows.Forms.Panel panel3;
        private System.Windows.Forms.Panel pnlDefaultFamilyType;
        private System.Windows.Forms.TextBox tbxDefaultFamilyType;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.CheckBox cbxFamilyModel;
        private System.Windows.Forms.ToolStripMenuItem btnEditComponentDetails;
        /// <summary>
        /// Shows source components by their ID member. Its panel starts collapsed, but its
        /// selection is still kept in step with SelectedComponents.
        /// </summary>
        private System.Windows.Forms.ListBox lbComponents;
        private System.Windows.Forms.Panel panel4;
    }
}
