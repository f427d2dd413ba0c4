namespace WeltaRia.RoomConfigurator
{
  partial class DragDropDrawControl
  {
    /// <summary>
    /// Required designer variable.
    /// </summary>
    private System.ComponentModel.IContainer components = null;

    /// <summary>
    /// Clean up any resources being used.
    /// </summary>
    /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
    protected override void Dispose(bool disposing)
    {
      if (disposing && (components != null))
      {
        this.renderControl1.OnSelectedImages -= new DorroTo.RenderControl.RenderControl.OnSelectedImagesHandler(renderControl1_OnSelectedImages);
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
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DragDropDrawControl));
      this.toolStrip1 = new System.Windows.Forms.ToolStrip();
      this.btnEditWall = new System.Windows.Forms.ToolStripButton();
      this.tabControl1 = new System.Windows.Forms.TabControl();
      this.tbGrid = new System.Windows.Forms.TabPage();
      this.zaldetiaGrid1 = new ZALDETIA.ZALDETIAGrid();
      this.tbRenderControl = new System.Windows.Forms.TabPage();
      this.renderControl1 = new DorroTo.RenderControl.RenderControl();
      this.toolStrip1.SuspendLayout();
      this.tabControl1.SuspendLayout();
      this.tbGrid.SuspendLayout();
      this.tbRenderControl.SuspendLayout();
      this.SuspendLayout();
      // 
      // toolStrip1
      // 
      resources.ApplyResources(this.toolStrip1, "toolStrip1");
      this.toolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
      this.toolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.btnEditWall});
      this.toolStrip1.Name = "toolStrip1";
      // 
      // btnEditWall
      // 
      this.btnEditWall.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
      resources.ApplyResources(this.btnEditWall, "btnEditWall");
      this.btnEditWall.Name = "btnEditWall";
      this.btnEditWall.Click += new System.EventHandler(this.btnEditWall_Click);
      // 
      // tabControl1
      // 
      this.tabControl1.Controls.Add(this.tbGrid);
      this.tabControl1.Controls.Add(this.tbRenderControl);
      resources.ApplyResources(this.tabControl1, "tabControl1");
      this.tabControl1.Name = "tabControl1";
      this.tabControl1.SelectedIndex = 0;
      this.tabControl1.SizeMode = System.Windows.Forms.TabSizeMode.Fixed;
      this.tabControl1.SelectedIndexChanged += new System.EventHandler(this.tabControl1_SelectedIndexChanged);
      this.tabControl1.Selecting += new System.Windows.Forms.TabControlCancelEventHandler(this.tabControl1_Selecting);
      // 
      // tbGrid
      // 
      this.tbGrid.Controls.Add(this.zaldetiaGrid1);
      resources.ApplyResources(this.tbGrid, "tbGrid");
      this.tbGrid.Name = "tbGrid";
      this.tbGrid.UseVisualStyleBackColor = true;
      // 
      // zaldetiaGrid1
      // 
      this.zaldetiaGrid1.AddImageMenuOptionVisible = true;
      this.zaldetiaGrid1.CellStyle.BackColor = System.Drawing.Color.AliceBlue;
      this.zaldetiaGrid1.CellStyle.BorderColor = System.Drawing.Color.Blue;
      this.zaldetiaGrid1.CellStyle.Font = new System.Drawing.Font("Arial", 8F);
      this.zaldetiaGrid1.CellStyle.ForeColor = System.Drawing.Color.Black;
      this.zaldetiaGrid1.CellStyle.GroupColor = System.Drawing.Color.SkyBlue;
      this.zaldetiaGrid1.CellStyle.LockAndSelectedColor = System.Drawing.Color.DarkBlue;
      this.zaldetiaGrid1.CellStyle.LockAndSelectedForeColor = System.Drawing.Color.White;
      this.zaldetiaGrid1.CellStyle.LockCellBackColor = System.Drawing.Color.LightGray;
      this.zaldetiaGrid1.CellStyle.LockCellForeColor = System.Drawing.Color.Black;
      this.zaldetiaGrid1.CellStyle.SelectionBackColor = System.Drawing.Color.SteelBlue;
      this.zaldetiaGrid1.CellStyle.SelectionForeColor = System.Drawing.Color.White;
      this.zaldetiaGrid1.CellStyle.TextAlignment = System.Drawing.ContentAlignment.MiddleCenter;
      this.zaldetiaGrid1.Cols = 3;
      resources.ApplyResources(this.zaldetiaGrid1, "zaldetiaGrid1");
      this.zaldetiaGrid1.Name = "zaldetiaGrid1";
      this.zaldetiaGrid1.Rows = 3;
      // 
      // tbRenderControl
      // 
      resources.ApplyResources(this.tbRenderControl, "tbRenderControl");
      this.tbRenderControl.Controls.Add(this.renderControl1);
      this.tbRenderControl.Name = "tbRenderControl";
      this.tbRenderControl.UseVisualStyleBackColor = true;
      // 
      // renderControl1
      // 
      this.renderControl1.AllowRotation = true;
      this.renderControl1.BackColor = System.Drawing.Color.Black;
      this.renderControl1.BlackOnWhite = false;
      this.renderControl1.CloseTolerance = 0.1F;
      this.renderControl1.CopyPrimeContainers = true;
      this.renderControl1.DisableHotSelect = true;
      resources.ApplyResources(this.renderControl1, "renderControl1");
      this.renderControl1.DragDropTempFileName = "";
      this.renderControl1.EnableDragDrop = false;
      this.renderControl1.ExportDimensionLine = true;
      this.renderControl1.ExportDXFLayerInfo = false;
      this.renderControl1.ExportPolylineAsLineArcs = false;
      this.renderControl1.FallbackBackgroundColor = System.Drawing.Color.Black;
      this.renderControl1.HideDimensions = true;
      this.renderControl1.HideTextPrimes = false;
      this.renderControl1.HotColor = System.Drawing.Color.Red;
      this.renderControl1.HotLayerSelectable = false;
      this.renderControl1.LineColorInsteadOfWhite = System.Drawing.Color.White;
      this.renderControl1.MultiSelect = false;
      this.renderControl1.Name = "renderControl1";
      this.renderControl1.NotHotOpacity = ((byte)(255));
      this.renderControl1.OffsetX = 0D;
      this.renderControl1.OffsetY = 0D;
      this.renderControl1.PCasLayer = false;
      this.renderControl1.PrimeContainers = null;
      this.renderControl1.RemoveLeadingSpace = false;
      this.renderControl1.SelectedImageID = new System.Guid("00000000-0000-0000-0000-000000000000");
      this.renderControl1.ShowCursorPosition = false;
      this.renderControl1.SkipDuplicateCustomBackgroundSettings = false;
      this.renderControl1.UseVectorDrawLib = false;
      this.renderControl1.WindowFillInnerColor = System.Drawing.Color.White;
      this.renderControl1.WindowFillOption = default(DorroTo.RenderControl.Primes.WindowFillOptions);
      this.renderControl1.WindowFillOuterColor = System.Drawing.Color.Blue;
      this.renderControl1.WindowFillWithHotColor = true;
      this.renderControl1.WireOnly = false;
      this.renderControl1.ZeroStartPoint = true;
      this.renderControl1.Zoom = 1D;
      // 
      // DragDropDrawControl
      // 
      this.AllowDrop = true;
      resources.ApplyResources(this, "$this");
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.Controls.Add(this.tabControl1);
      this.Controls.Add(this.toolStrip1);
      this.Name = "DragDropDrawControl";
      this.toolStrip1.ResumeLayout(false);
      this.toolStrip1.PerformLayout();
      this.tabControl1.ResumeLayout(false);
      this.tbGrid.ResumeLayout(false);
      this.tbRenderControl.ResumeLayout(false);
      this.ResumeLayout(false);
      this.PerformLayout();

    }

    #endregion

    private DorroTo.RenderControl.RenderControl renderControl1;
    private System.Windows.Forms.ToolStrip toolStrip1;
    private System.Windows.Forms.ToolStripButton btnEditWall;
    private System.Windows.Forms.TabControl tabControl1;
    private System.Windows.Forms.TabPage tbGrid;
    private System.Windows.Forms.TabPage tbRenderControl;
    private ZALDETIA.ZALDETIAGrid zaldetiaGrid1;
  }
}
