using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Collections;
using System.Data;
using ZALDETIA;
using ZALDETIA.CommonLibrary;
using System.Drawing;
using ZALDETIA.ApplicationConfiguration;
using WeltaRia.UI;
using Errorhandler = ZALDETIA.Errorhandler;

namespace WeltaRia.RoomConfigurator
{
    using Point = System.Drawing.Point;
  public partial class DragDropDrawControl : UserControl
  {
    private bool SystemSettingUI { get; set; }
    private string EditWallQuestionsToolTip { get; set; }
    private ParadigmPlusAppConfig AppConfig { get; set; }

    /// <summary>
    /// Setting the column count clears every lock and relocks the cells from the grid list.
    /// </summary>
    public int Panels 
    {
      get { return this.zaldetiaGrid1.Cols; } 
      set { this.zaldetiaGrid1.Cols = value;
        UnlockAllCells(); FillGridFromWSGIList(); } 
    }

    public int Rows 
    { 
      get { return this.zaldetiaGrid1.Rows; } 
      set {
        // Unchanged row counts are ignored, so the grid is not cleared and refilled needlessly.
        if (this.zaldetiaGrid1.Rows != value)
        {
          this.zaldetiaGrid1.Rows = value;
          UnlockAllCells(); FillGridFromWSGIList();
        }
      } 
    }

    private AWindowGroup m_oWG;
    public AWindowGroup ActiveWindowGroup
    {
      get { return m_oWG; }
      set
      {
        Cursor.Current = Cursors.WaitCursor;

        // first, set the active window group and fill grid
        m_oWG = value;
        SetupGrid();
        // The grid is refilled from the group only when the number of sets differs from the grid
        // list; if the counts match, the existing grid infos and their answers are kept.
        if (m_oWG != null && m_oWG.WindowSets.Count > 0 && m_oWG.WindowSets.Count != m_oListWSGIs.Count)
        { FillGrid(); }

        // refresh the tab pages
        RefreshAvailableTabs();

        // check if the grid and render control tab pages are currently visible
        bool GridVisible = tabControl1.TabPages.Contains(tbGrid);
        bool RenderControlVisible = tabControl1.TabPages.Contains(tbRenderControl);
        TabPage SelectPage = null;

        // the window group needs to be rebuilt when it's dirty or has no window sets
        m_bWGDirty = !RenderControlVisible;        
        // try to build/rebuild the window group
        if (RenderControlVisible)
        {
          bool RebuiltWindowGroup;
          // With the drawing tab shown, a clean group that already has sets is not rebuilt; only
          // its mull windows, limitations and drawing are refreshed.
          AttemptRebuildWindowGroup(out RebuiltWindowGroup);
          if (!RebuiltWindowGroup)
          {
            m_oWG.CalcMullWindowGroups(false);
            CalculateLimitations(m_oRoom, m_oWG, true);
            Redraw();
          }

          SelectPage = tbRenderControl;
        }
        else
        {
          if (m_oWG != null && m_oWG.WindowSets.Count > 0)
          {
            m_oWG.CalcMullWindowGroups(false); // calc the locations of the mull windows
            CalculateLimitations(m_oRoom, m_oWG, true);
          }

          if (GridVisible)
          { SelectPage = tbGrid; }
        }

        // select the correct tabpage
        SystemSettingUI = true;
        this.tabControl1.SelectedTab = SelectPage;        
        SystemSettingUI = false;

        // dispose of the old decform
        m_oDECForm = null;
        Cursor.Current = Cursors.Default;
      }
    }

    public delegate void AfterBuildWindowGroupHandler(AWindowGroup oWG);
    public event AfterBuildWindowGroupHandler AfterBuildWindowGroup;

    public delegate void AfterRedrawHandler();
    public event AfterRedrawHandler AfterRedraw;

    public delegate void GetDECHandler(Guid WindowGroupID);
    public event GetDECHandler GetDEC;

    public delegate void DisposeDECHandler(Guid WindowGroupID);
    public event DisposeDECHandler DisposeDEC;

    public delegate void GridSelectionChangedHandler(int WindowSetID, CustomLocation CustomUnitInclusionLocation, bool Opposite);
    public event GridSelectionChangedHandler GridSelectionChanged;

    public delegate void RefreshLimitationsHandler();
    public event RefreshLimitationsHandler RefreshLimitations;

    public delegate void CalculateLimitationsHandler(ARoom Room, AWindowGroup oWG, bool RunPKLogic);
    public event CalculateLimitationsHandler CalculateLimitations;

    private System.Collections.Generic.List<WindowSetGridInfo> m_oListWSGIs;
    public System.Collections.Generic.List<WindowSetGridInfo> ActiveWindowSetGridInfoList
    {
      get { return m_oListWSGIs; }
      set
      {
        m_oListWSGIs = value;
        UnlockAllCells();
        if (m_oListWSGIs != null)
        {
          // Grid size is taken from the highest row and column used in the list; an empty list
          // gives a 0 by 0 grid.
          this.zaldetiaGrid1.Rows = GetMaxRow(m_oListWSGIs) + 1;
          this.zaldetiaGrid1.Cols = GetMaxCol(m_oListWSGIs) + 1;
          FillGridFromWSGIList();
        }
      }
    }

    private List<AWindow> m_oSelectedWindows;
    private ARoom m_oRoom;
    private object m_oDECForm;
    public object DECForm { set { m_oDECForm = value; } }

    private bool m_bWGDirty;  // for window group changes

    public DragDropDrawControl()
    {
      InitializeComponent();

      this.m_oWG = null;
      this.renderControl1.MultiSelect = false;
      this.renderControl1.AllowDrop = false;
      this.renderControl1.OnSelectedImages += new DorroTo.RenderControl.RenderControl.OnSelectedImagesHandler(renderControl1_OnSelectedImages);

      this.zaldetiaGrid1.AfterUnlocked += new ZALDETIA.CellEventHandler(zaldetiaGrid1_AfterUnlocked);
      this.zaldetiaGrid1.DragDrop += new System.Windows.Forms.DragEventHandler(zaldetiaGrid1_DragDrop);
      this.zaldetiaGrid1.DragEnter += new System.Windows.Forms.DragEventHandler(zaldetiaGrid1_DragEnter);
      this.zaldetiaGrid1.AfterSelected += new EventHandler(zaldetiaGrid1_AfterSelected);
      this.zaldetiaGrid1.AddImageMenuOptionVisible = false;

      this.m_oSelectedWindows = new List<AWindow>();
      this.m_oDECForm = null;

      this.EditWallQuestionsToolTip = this.btnEditWall.ToolTipText;
    }

    void zaldetiaGrid1_AfterSelected(object sender, EventArgs e)
    {
      int WindowSetID = -1;
      CustomLocation CustomUnitInclusionLocation = CustomLocation.None;
      bool Opposite = false;

      if (GridSelectionChanged != null)
      {
        // determine the window set under the position
        if (IsSelectionEmptyCells())
        {
          List<int> cols;
          List<int> rows;
          GetRowsAndColumns(this.zaldetiaGrid1.SelectedCells, out cols, out rows);

          if (m_oListWSGIs.Count > 0)
          {
            foreach (WindowSetGridInfo info in m_oListWSGIs)
            {
              foreach (Cell cell in info.Cells)
              {
                // Empty cells are matched to a neighbouring set in a fixed order: a set whose cell
                // lies just above the selection is reported as Top, then a set beside it on either
                // side as Right, then a set just below as Top with Opposite true. The first match
                // found wins.
                if (cols.Contains(cell.Col) && rows.Contains(cell.Row - 1))
                {
                  WindowSetID = info.WindowSetID;
                  CustomUnitInclusionLocation = CustomLocation.Top;
                  break;
                }
              }
              if (WindowSetID > -1)
              { break; }
            }

            if (WindowSetID == -1)
            {
              foreach (WindowSetGridInfo info in m_oListWSGIs)
              {
                foreach (Cell cell in info.Cells)
                {
                  if (cols.Contains(cell.Col + 1) && rows.Contains(cell.Row))
                  {
                    WindowSetID = info.WindowSetID;
                    CustomUnitInclusionLocation = CustomLocation.Right;
                    break;
                  }
                  else if (cols.Contains(cell.Col - 1) && rows.Contains(cell.Row))
                  {
                    WindowSetID = info.WindowSetID;
                    CustomUnitInclusionLocation = CustomLocation.Right;
                    break;
                  }
                }
                if (WindowSetID > -1)
                { break; }
              }
            }

            if (WindowSetID == -1)
            {
              foreach (WindowSetGridInfo info in m_oListWSGIs)
              {
                foreach (Cell cell in info.Cells)
                {
                  if (cols.Contains(cell.Col) && rows.Contains(cell.Row + 1))
                  {
                    WindowSetID = info.WindowSetID;
                    CustomUnitInclusionLocation = CustomLocation.Top;
                    Opposite = true;
                    break;
                  }
                }
                if (WindowSetID > -1)
                { break; }
              }
            }

            GridSelectionChanged(WindowSetID, CustomUnitInclusionLocation, Opposite);
          }
          else
          {
            // With no sets on the grid at all, 0 is reported instead of -1.
            GridSelectionChanged(0, CustomUnitInclusionLocation, Opposite);
          }
        }
        else
        {
          // A selection that includes any occupied cell reports -1 (no set).
          GridSelectionChanged(-1, CustomUnitInclusionLocation, Opposite);
        }
      }
    }

    void zaldetiaGrid1_DragEnter(object sender, DragEventArgs e)
    {
      // Drops are accepted only onto a selection of empty cells.
      if (IsSelectionEmptyCells())
      { e.Effect = DragDropEffects.Copy; }
      else
      { e.Effect = DragDropEffects.None; }
    }

    void zaldetiaGrid1_DragDrop(object sender, DragEventArgs e)
    {
      // get the data that was dropped in the pod grid      
      int WindowSetID = Convert.ToInt32(e.Data.GetData(DataFormats.Text));
      string WindowSetName = FindWindowSetName(WindowSetID);
      int rows;
      int cols;
      zaldetiaGrid1.SelectedCells.GetRowAndColumnCount(out rows, out cols);
      Cursor.Current = Cursors.WaitCursor;
      FormSideBySideNumberWide frm = new FormSideBySideNumberWide(this.ParentForm.Icon, WindowSetID, m_oWG.DataAccess, rows, cols, FormSideBySideNumberWide.SideBySideNumberWideContext.RoomConfigurator, AppConfig);      
      Cursor.Current = Cursors.Default;
      // When the sizing form has nothing to ask, the drop is accepted without showing it.
      if (!frm.DisplayUI || frm.ShowDialog(this) == DialogResult.OK)
      {
        WindowSetGridInfo info;
        // Each selected cell gets its own grid info and its own copy of the set, so one dropped
        // set fills every cell; otherwise one info spans all the selected cells.
        if (frm.UnitInEachSelectedCellIsSelected)
        {
          // lock all the cells for this one window set
          foreach (Cell cell in this.zaldetiaGrid1.SelectedCells)
          {
            info = new WindowSetGridInfo();
            info.WindowSetID = WindowSetID;
            info.WindowSetName = WindowSetName;
            info.LayoutQuestions = frm.AnsweredLayoutQuestions;
            cell.Tag = info;
            info.Cells.Add(cell);
            this.zaldetiaGrid1.LockCells(info.Cells, true, info.WindowSetName);
            m_oListWSGIs.Add(info);
          }
        }
        else
        {
          // lock all the cells for this one window set            
          info = new WindowSetGridInfo();
          info.WindowSetID = WindowSetID;
          info.WindowSetName = WindowSetName;
          info.LayoutQuestions = frm.AnsweredLayoutQuestions;
          foreach (Cell cell in this.zaldetiaGrid1.SelectedCells)
          {
            cell.Tag = info;
            info.Cells.Add(cell);
          }
          this.zaldetiaGrid1.LockCells(info.Cells, true, info.WindowSetName);
          m_oListWSGIs.Add(info);
        }

        // Invoked without a null check, unlike the selection handler, so a subscriber is required
        // here.
        GridSelectionChanged(-1, CustomLocation.None, false);

        // the window group is now dirty because a window set has been added and the window group should be rebuilt
        m_bWGDirty = true;
        // create the window group
        try
        {
          // attempt to rebuild the window group so that the wall can be updated
          bool RebuiltWindowGroup;
          AttemptRebuildWindowGroup(out RebuiltWindowGroup);
        }
        catch (Exception ex)
        {
          Errorhandler.ErrorHandler oErrOjb = new Errorhandler.ErrorHandler(this.ParentForm.Icon, ex);
          oErrOjb.ShowDialog();
        }

        RefreshAvailableTabs();
        RefreshLimitations();
      }
    }

    void zaldetiaGrid1_AfterUnlocked(object sender, CellEventArgs e)
    {
      // Unlocks made in code (UnlockAllCells and the designer refills) raise this event too; the
      // flag keeps them from removing sets from the group.
      if (!SystemSettingUI)
      {
        foreach (Cell cell in e.Cells)
        {
          if (cell.Tag != null)
          {
            WindowSetGridInfo info = (WindowSetGridInfo)cell.Tag;

            // remove the window set from the window group
            if (m_oWG.WindowSets.Contains(info.AWindowSet))
            { m_oWG.WindowSets.Remove(info.AWindowSet); }

            // remove the window set grid info from the list
            m_oListWSGIs.Remove(info);

            // clear the tag
            cell.Tag = null;
          }
        }

        // the window group is now dirty because a window set has been removed and the window group should be rebuilt
        m_bWGDirty = true;

        // raise the grid selection changed event
        zaldetiaGrid1_AfterSelected(this, new EventArgs());
        RefreshAvailableTabs();
      }
    }

    /// <summary>
    /// Any selection made in the wall drawing clears the window selection list.
    /// </summary>
    void renderControl1_OnSelectedImages(List<Guid> Ids, Guid LatestSelection)
    { m_oSelectedWindows.Clear(); }

    private void btnEditWall_Click(object sender, EventArgs e)
    {
      // first determine if the grid is completely filled
      if (!this.IsGridComplete())
      {
        MessageBox.Show(this, RoomConfiguratorResources.Strings.TheGridNeedsToBeCompletelyFilledBeforeYouCanEditTheWall, RoomConfiguratorResources.Strings.IncompleteGrid);
        return;
      }

      if (tabControl1.SelectedTab != tbRenderControl)            
      {
        tabControl1.SelectedTab = tbRenderControl;                          
      }
      
      Cursor.Current = Cursors.WaitCursor;
      if (m_oDECForm == null)
      { GetDEC(m_oWG.ID); }        
      Cursor.Current = Cursors.Default;

      // show the appropriate decform
      bool ChangesAccepted; bool DisposeForm; ShowDECForm(out ChangesAccepted, out DisposeForm);      

      // determine if the drawing representation should be updated
      if (ChangesAccepted)
      {
        Cursor.Current = Cursors.WaitCursor;        
        Redraw();
        Cursor.Current = Cursors.Default;
      }

      // A cancelled WinForms editor, or any WPF editor, is thrown away so the next edit fetches a
      // new one with fresh data.
      if (DisposeForm)
      { 
        DisposeDEC(this.m_oWG.ID); 
        m_oDECForm = null;
        CalculateLimitations(m_oRoom, m_oWG, false);
        RefreshLimitations();
      }
      // Limitations are recalculated and refreshed on every exit, so the dispose branch does this
      // twice.
      CalculateLimitations(m_oRoom, m_oWG, false);
      RefreshLimitations();
    }

    /// <summary>
    /// Shows the dec modal or nonmodal and returns a value indicating what was changed
    /// </summary>   
    /// <param name="ChangesAccepted">whether the changes were accepted</param>
    /// <param name="DisposeForm">whether the form should be disposed and the dec data refreshed</param>
    private void ShowDECForm(out bool ChangesAccepted, out bool DisposeForm)
    {
      // The editor is either a WinForms Form or, otherwise, a WPF Window; a WPF editor counts as
      // always accepted and always disposed.
      if (m_oDECForm is Form)
      {
        ChangesAccepted = ((Form)m_oDECForm).ShowDialog(this) == DialogResult.OK;
        DisposeForm = !ChangesAccepted;
      }
      else
      {
        ShowUXConfigurator();

        ChangesAccepted = true;
        DisposeForm = true;
      }
    }

    private void ShowUXConfigurator()
    {
      System.Windows.Window oWindow = (System.Windows.Window)m_oDECForm;
      oWindow.ShowDialog();
    }

    private void tabControl1_SelectedIndexChanged(object sender, EventArgs e)
    {
      if (!SystemSettingUI && tabControl1.SelectedTab == tbRenderControl)
      {
        bool RebuiltWindowGroup;
        AttemptRebuildWindowGroup(out RebuiltWindowGroup);
      }      
    }

    private void tabControl1_Selecting(object sender, TabControlCancelEventArgs e)
    {
      // Selecting the drawing tab is refused while any cell is empty, since the group cannot be
      // built.
      if (e.Action == TabControlAction.Selecting && e.TabPage == tbRenderControl && !IsGridComplete())
      {
        MessageBox.Show(this, RoomConfiguratorResources.Strings.TheGridNeedsToBeCompletelyFilledBeforeTheDrawingIsAvailable, RoomConfiguratorResources.Strings.IncompleteGrid);
        e.Cancel = true;
      }
    }

    public void Initialize(ParadigmPlusAppConfig AppConfig, ARoom Room)
    {
      this.AppConfig = AppConfig;
      m_oRoom = Room;
    }

    private int DrawingTabPageIndex;
    public void Redraw()
    {
      bool RenderWallGroup = m_oWG != null && m_oWG.WindowSets.Count > 0;
      // set the primecontainers in the render control        
      if (RenderWallGroup)
      {
        m_oWG.DrawEntireUnitDimensions = false;
        this.renderControl1.PrimeContainers = m_oWG.GetPrimeContainers();
        this.renderControl1.Redraw();
      }
      
      // determine the start index for the dynamic tab pages
      int StartIndex = 0;
      for (int i = 0; i < this.tabControl1.TabPages.Count; i++)
      {
        TabPage p = this.tabControl1.TabPages[i];
        if (p != tbGrid && p != tbRenderControl)
        { break; }
        StartIndex = i + 1;
      }
      
      if (m_oWG != null)
      {
        // determine if all of the walls of the room have window sets
        bool AllWallsComplete = true;
        foreach (AWindowGroup WG in m_oWG.Room.Walls)
        {
          // Room drawings are produced only when every wall of the room holds at least one set;
          // otherwise all drawing tabs are removed below.
          if (WG.WindowSets == null || WG.WindowSets.Count == 0)
          {
            AllWallsComplete = false;
            break;
          }
        }
        
        if (AllWallsComplete)
        {
          DrawingSectionList oDrawings = BusinessLogic.BusinessLogicDEC.GetAvailableDrawingsForDEC(null, m_oWG.Room, false);
          if (oDrawings != null && oDrawings.Count > 0)
          {      
            m_oWG.Room.DrawAllWalls();
            
            foreach (DrawingSection section in oDrawings)
            {
              // add tab pages as needed
              bool AddPage = StartIndex >= this.tabControl1.TabPages.Count;
              TabPage p;
              if (AddPage)
              { p = CreateDrawingTabPage(); }
              else
              { p = this.tabControl1.TabPages[StartIndex]; }

              // set the text of the tab
              p.Text = section.DisplayName;

              // redraw each drawing section
              m_oWG.Room.DrawMe(section, false);

              // set the primecontainers for each drawing section
              DorroTo.RenderControl.RenderControl rc = (DorroTo.RenderControl.RenderControl)p.Controls[0];
              rc.PrimeContainers = m_oWG.Room.GetPrimeContainers(section, false, false);
              rc.Redraw();

              // add the page if necessary
              if (AddPage)
              { this.tabControl1.TabPages.Add(p); }

              // shouldn't forget to iterate
              StartIndex++;
            }
          }
        }
      }
      
      // delete all of the extra pages that are now no longer needed
      for (int i = this.tabControl1.TabPages.Count - 1; i >= StartIndex; i--)
      { this.tabControl1.TabPages.RemoveAt(i); }

      if (RenderWallGroup)
      {
        if (AfterRedraw != null)
        { AfterRedraw(); }
      }
    }

    private void GetRowsAndColumns(CellCollection cellCollection, out List<int> cols, out List<int> rows)
    {
      List<int> CellRows = new List<int>();
      List<int> CellCols = new List<int>();

      foreach (Cell c in cellCollection)
      {
        CellRows.Add(c.Row);
        CellCols.Add(c.Col);
      }

      rows = CellRows;
      cols = CellCols;
    }

    private bool IsSelectionEmptyCells()
    {
      // A cell counts as occupied when its Tag holds a grid info, not by its lock state.
      bool isNotLocked = true;
      foreach (Cell cell in this.zaldetiaGrid1.SelectedCells)
      {
        if (cell.Tag != null)
        {
          isNotLocked = false;
          break;
        }
      }

      return isNotLocked;
    }

    private TabPage CreateDrawingTabPage()
    {
      // The counter only grows, so tab and control names stay unique even after tabs are removed
      // and created again.
      int Index = ++this.DrawingTabPageIndex;

      TabPage p = new TabPage();
      p.Name = "tbRoomDrawing" + Index.ToString();
      p.UseVisualStyleBackColor = true;
      p.BackgroundImageLayout = ImageLayout.None;
      p.Location = new Point(4, 29);
      p.Padding = new Padding(3, 3, 3, 3);

      // create the renderControl
      DorroTo.RenderControl.RenderControl rc = new DorroTo.RenderControl.RenderControl();
      rc.AllowRotation = true;
      rc.BackColor = System.Drawing.Color.Black;
      rc.BlackOnWhite = false;
      rc.CloseTolerance = 0.1F;
      rc.CopyPrimeContainers = true;
      rc.DisableHotSelect = true;
      rc.Dock = DockStyle.Fill;
      rc.DragDropTempFileName = string.Empty;
      rc.EnableDragDrop = false;
      rc.ExportDimensionLine = true;
      rc.ExportDXFLayerInfo = false;
      rc.ExportPolylineAsLineArcs = false;
      rc.HideDimensions = true;
      rc.HideTextPrimes = false;
      rc.HotColor = System.Drawing.Color.Red;
      rc.HotLayerSelectable = false;
      rc.ImeMode = ImeMode.On;
      rc.MultiSelect = false;
      rc.Name = "roomDrawingRenderControl" + Index;
      rc.NotHotOpacity = ((byte)(255));
      rc.OffsetX = 0;
      rc.OffsetY = 0;
      rc.PCasLayer = false;
      rc.PrimeContainers = null;
      rc.RemoveLeadingSpace = false;
      rc.SelectedImageID = System.Guid.Empty;
      rc.ShowCursorPosition = false;
      rc.UseVectorDrawLib = false;
      rc.WireOnly = false;
      rc.ZeroStartPoint = true;
      rc.Zoom = 1;
      p.Controls.Add(rc);
      
      return p;
    }

    private void RefreshAvailableTabs()
    {
      bool GridTabPageVisible = this.tabControl1.TabPages.Contains(tbGrid);
      bool RenderControlTabPageVisible = this.tabControl1.TabPages.Contains(tbRenderControl);
      
      // 1. determine the availability of the tab pages
      bool GridTabPageAvailable = m_oWG != null && !m_oWG.RoomConfiguratorHidesGrid();
      bool RenderControlTabPageAvailable = IsGridComplete();
      
      // 2. add or remove the tab pages
      if (GridTabPageVisible != GridTabPageAvailable)
      {
        if (GridTabPageAvailable)
        { this.tabControl1.TabPages.Insert(0, tbGrid); }
        else
        { this.tabControl1.TabPages.Remove(tbGrid); }
      }
      if (RenderControlTabPageVisible != RenderControlTabPageAvailable)
      {
        if (RenderControlTabPageAvailable)
        {
          int Index = 0;
          // The drawing tab always follows the grid tab when that is shown, otherwise it goes
          // first.
          if (this.tabControl1.TabPages.Count > 0 && tabControl1.TabPages[0] == tbGrid)
          {
            Index = 1;
          }

          if (Index == this.tabControl1.TabPages.Count)
          { this.tabControl1.TabPages.Add(tbRenderControl); }
          else
          { this.tabControl1.TabPages.Insert(Index, tbRenderControl); }
        }
        else
        {
          this.tabControl1.TabPages.Remove(tbRenderControl);
        }
      }

      // 3. enable/disable edit wall button
      btnEditWall.Enabled = RenderControlTabPageAvailable;
      btnEditWall.ToolTipText = RenderControlTabPageAvailable ? EditWallQuestionsToolTip : RoomConfiguratorResources.Strings.TheGridNeedsToBeCompletelyFilledBeforeYouCanEditTheWall;
    }

    private int GetMaxRow(List<WindowSetGridInfo> lstWSGIs)
    {
      // Returns -1 for an empty list, so callers adding 1 get a size of 0.
      int MaxRow = -1;

      foreach (WindowSetGridInfo info in lstWSGIs)
      {
        foreach (Cell c in info.Cells)
        {
          if (c.Row > MaxRow)
          {
            MaxRow = c.Row;
          }
        }
      }

      return MaxRow;
    }

    private int GetMaxCol(List<WindowSetGridInfo> lstWSGIs)
    {
      int MaxCol = -1;

      foreach (WindowSetGridInfo info in lstWSGIs)
      {
        foreach (Cell c in info.Cells)
        {
          if (c.Col > MaxCol)
          {
            MaxCol = c.Col;
          }
        }
      }

      return MaxCol;
    }

    private bool IsGridComplete()
    {
      bool isComplete = true;

      Cell[,] cells = this.zaldetiaGrid1.Cells;

      // Get rows in a row major array
      int rows = cells.GetUpperBound(0);
      int cols = cells.GetUpperBound(1);

      // Returns false at the first unlocked cell found in a row, though the outer loop continues
      // through the remaining rows; a grid with no cells counts as complete.
      for (int i = cells.GetLowerBound(0); i <= rows; i++)
      {
        for (int j = cells.GetLowerBound(1); j <= cols; j++)
        {
          Cell c = cells[i, j];
          if (!c.Locked)
          {
            isComplete = false;
            break;
          }
        }
      }

      return isComplete;
    }

    private void SetupGrid()
    {
      // A 3 by 3 grid is the default when there is no group.
      int rows = 3;
      int cols = 3;

      if (m_oWG != null)
      {
        // set up the dimensions
        if (m_oWG.Dimensions != null)
        {
          bool UseExplicitCols = false;
          bool UseExplicitRows = false;

          foreach (Dimension d in m_oWG.Dimensions)
          {
            // Explicit WallPanelCount or WallRowCount dimensions win; either one that is missing is taken from
            // the highest grid position used by the sets.
            if (d.MeasurementKind == MeasurementTypes.WallPanelCount)
            {
              UseExplicitCols = true;
              cols = Convert.ToInt32(d.Value);
            }
            else if (d.MeasurementKind == MeasurementTypes.WallRowCount)
            {
              UseExplicitRows = true;
              rows = Convert.ToInt32(d.Value);
            }
          }

          if (!UseExplicitCols)
          {
            cols = this.m_oWG.WindowSets.GetMaxGridPositionColumn() + 1;
          }
          if (!UseExplicitRows)
          {
            rows = this.m_oWG.WindowSets.GetMaxGridPositionRow() + 1;
          }
        }
        else
        {
          cols = this.m_oWG.WindowSets.GetMaxGridPositionColumn() + 1;
          rows = this.m_oWG.WindowSets.GetMaxGridPositionRow() + 1;
        }
      }

      this.zaldetiaGrid1.Cols = cols;
      this.zaldetiaGrid1.Rows = rows;
    }

    private void FillGrid()
    {
      UnlockAllCells();

      // The list is rebuilt from the group's sets; layout answers are cloned so grid edits do not
      // change the set until a rebuild copies them back.
      m_oListWSGIs.Clear();
      foreach (AWindowset ws in m_oWG.WindowSets)
      {
        WindowSetGridInfo info = new WindowSetGridInfo();
        info.WindowSetID = ws.WSID;
        info.WindowSetName = ws.Name;
        info.ID = ws.ID;
        info.LayoutQuestions = (QuestionList)ws.LayoutQuestions.Clone();
        info.AWindowSet = ws;

        CellCollection cells = new CellCollection();
        foreach (GridPosition gp in ws.GridPositions)
        {
          // Grid rows count downward from the top while stored grid rows count upward from the
          // floor, so the row is flipped: with 3 rows, stored row 0 lands in grid row 2 and stored
          // row 2 in grid row 0.
          int row = this.zaldetiaGrid1.Rows - (1 + gp.Row);
          int col = gp.Column;
          Cell c = this.zaldetiaGrid1.Cells[row, col];
          c.Tag = info;
          cells.Add(c);
        }

        info.Cells = cells;
        this.zaldetiaGrid1.LockCells(cells, true, info.WindowSetName);
        m_oListWSGIs.Add(info);
      }
    }

    private void FillGridFromWSGIList()
    {
      if (m_oListWSGIs == null)
      { return; }

      // One collection is reused for every info, so cells are only locked per info before the
      // clear of the next pass.
      CellCollection cells = new CellCollection();
      foreach (WindowSetGridInfo info in m_oListWSGIs)
      {
        cells.Clear();
        foreach (Cell c in info.Cells)
        {
          // Stored cells may belong to a grid since resized; cells at the same row and column are
          // looked up in the current grid, and cells outside a smaller grid are skipped.
          if (c.Row >= this.zaldetiaGrid1.Rows || c.Col >= this.zaldetiaGrid1.Cols)
          { continue; }
          Cell newCell = this.zaldetiaGrid1.Cells[c.Row, c.Col];
          newCell.Tag = info;
          cells.Add(newCell);
        }
        this.zaldetiaGrid1.LockCells(cells, true, info.WindowSetName);
      }
    }

    private void UnlockAllCells()
    {
      // Guards the unlock event so that clearing the grid does not remove sets from the group.
      SystemSettingUI = true;

      CellCollection cells = new CellCollection();

      Cell[,] allCells = this.zaldetiaGrid1.Cells;

      // Get rows in a row major array
      int rows = allCells.GetUpperBound(0);
      int cols = allCells.GetUpperBound(1);

      for (int i = allCells.GetLowerBound(0); i <= rows; i++)
      {
        for (int j = allCells.GetLowerBound(1); j <= cols; j++)
        {
          Cell c = allCells[i, j];
          cells.Add(c);
          c.Tag = null;
        }
      }

      this.zaldetiaGrid1.LockCells(cells, false, string.Empty);
      this.zaldetiaGrid1.ClearSelectedItems();

      SystemSettingUI = false;
    }

    private string FindWindowSetName(int WindowSetID)
    {
      // The set's name comes from the group's library when there is one, otherwise from its data
      // access.
      MIREVELLibrary oDALib = m_oWG.LibraryObject;            
      if (oDALib != null)
      { return oDALib.GetWindowSetName(WindowSetID); }
      else
      { return m_oWG.DataAccess.GetWindowSetName(WindowSetID); }
    }

    /// <summary>
    /// Adds the window sets to the window group and adds the mulls to the window sets. It also calculates the start Y's.
    /// </summary>       
    private void BuildWindowGroup()
    {
      int Rows = this.zaldetiaGrid1.Rows;
      int Cols = this.zaldetiaGrid1.Cols;

      // build a list of WindowSets which are to be added into the windowgroup    
      System.Collections.Generic.List<WindowSetGridInfo> lstWSGIs = new System.Collections.Generic.List<WindowSetGridInfo>();
      // Walks from the bottom grid row upward and left to right, so window sets are collected in
      // floor-first order and each set appears once even if it spans many cells.
      for (int r = Rows - 1; r > -1; r--)
      {
        for (int c = 0; c < Cols; c++)
        {
          WindowSetGridInfo info = (WindowSetGridInfo)this.zaldetiaGrid1.Cells[r, c].Tag;

          // Any empty cell aborts the whole rebuild before the window group is touched; the dirty
          // flag stays set, so a later attempt will try again.
          if (info == null)
          { return; }

          if (!lstWSGIs.Contains(info))
          { lstWSGIs.Add(info); }
        }
      }

      // call before custom rebuild on the window group and the library
      m_oWG.BeforeRebuildWindowGroup();
      m_oWG.LibraryObject.BeforeRebuildWindowGroup(new BeforeRebuildWindowGroupParameters(m_oWG));

      // remove all of the window sets to rebuild the window group
      foreach (WindowSetGridInfo info in lstWSGIs)
      {
        if (m_oWG.WindowSets.Contains(info.AWindowSet))
        {
          // remove the ock set from the window group
          m_oWG.WindowSets.Remove(info.AWindowSet);
        
        }
      }

      // clear all window set and window information if the window group can be rebuilt    
      m_oWG.ClearAllData();

      // add all of the window sets into the window group with the correct grid positions
      foreach (WindowSetGridInfo info in lstWSGIs)
      {
        // attempt the get the window set from the grid information
        AWindowset ws = info.AWindowSet;

        // if the ws is null, then fetch the window set from the database
        if (ws == null)
        {
          ws = (AWindowset)m_oWG.DataAccess.GetWindowSet(info.WindowSetID,false);

          // we need to set the data access since GetWindowSet returns an AWindowSet not a DBWindowSet
          ws.DataAccess = m_oWG.DataAccess;

          ws.CustomMulling = true;
          info.AWindowSet = ws;
        }

        GridPositionList gpl = new GridPositionList();
        foreach (Cell cell in info.Cells)
        {
          GridPosition gp = new GridPosition();
          // This is the inverse of the flip in FillGrid: with 4 rows, grid row 3 (bottom) becomes
          // stored row 0 and grid row 0 becomes stored row 3.
          gp.Row = Rows - (cell.Row + 1);
          gp.Column = cell.Col;
          gpl.Add(gp);
        }
        
        // set the grid positions of the windowset
        ws.GridPositions = gpl;        
        
        // Both branches force Facing to Left unless the set is NotSupported; only the start-X flag
        // depends on the column.
        if (!ws.GridPositions.InColumnZero())
        {
          if (ws.Facing != FacingTypes.NotSupported)
            ws.Facing = FacingTypes.Left;          
          // set the distance between the above and we are set
          ws.ShowStartXInDec = true;
        }
        else
        {
          if (ws.Facing != FacingTypes.NotSupported)
            ws.Facing = FacingTypes.Left;
        }

        // we need to get the first row
        if (!ws.GridPositions.InZeroZero())
        {
          // set the offset of the windowset
          ws.ShowStartYInDec = true;
          int Row = ws.GridPositions.GetFirstRow();
          int Col = ws.GridPositions.GetFirstColumn();
          AWindowset WSTest = GetLeftUnit(ws.GridPositions.GetRows(), Col, ws);
          if (WSTest == null)
              WSTest = GetBelowUnit(ws, Row, Col);
          ws.XOffSetRef = WSTest;
        }

        // Answers saved on the grid info are copied back by question ID, so the user's layout
        // answers survive a rebuild even when the set was just loaded with default answers.
        if (info.LayoutQuestions != null)
        {
          // now we need to set the layout question values of the reconstituted window set with the values from the wsgi
          foreach (Question q in ws.LayoutQuestions)
          {
            foreach (Question qClone in info.LayoutQuestions)
            {
              if (q.QuestionID == qClone.QuestionID)
              {
                switch (q.QuestionType)
                {
                  case QuestionTypes.Dependent:
                  case QuestionTypes.MultiChoiceText:

                    if(qClone.CurrentAnswer!=null)
                    {
                    foreach (Answer a in q.Answers)
                    {              
                      // Choice answers are matched by ID against this set's own answer objects, so
                      // the question ends up pointing at one of its own answers and never at the
                      // clone's; an unmatched ID leaves the current answer unchanged.
                      if (qClone.CurrentAnswer.ID == a.ID)
                      {
                        q.CurrentAnswer = a;
                        break;
                      }
                    }
                    }
                    break;
                  case QuestionTypes.FreeNumeric:
                  case QuestionTypes.Text:
                    q.CurrentFloatValue = qClone.CurrentFloatValue;
                    q.CurrentStringValue = qClone.CurrentStringValue;
                    break;
                }

                // set whether the question was done by a user
                q.AnsweredBy = qClone.AnsweredBy;
                break;
              }
            }
          }
        }

        // add the window set to the window group
        this.m_oWG.WindowSets.Add(info.AWindowSet);
        // apply layout changes        
        info.AWindowSet.ApplyLayoutChangesWrap();
        // fill in the windows
        info.AWindowSet.FillWindowsWrap();
      }

      // Any cached unit editor was built for the old layout and is dropped so the next edit
      // fetches a new one.
      m_oDECForm = null;
      m_bWGDirty = false;

      // add horizontal/vertical mulls       
        m_oWG.AddHorizontalMullsCustom();        
        m_oWG.AddVerticalMullsCustom();
      
      // calc the start y
      m_oWG.CalculateStartYs();

      // call after custom build on the window group and the library
      m_oWG.AfterRebuildWindowGroup();
      m_oWG.LibraryObject.AfterRebuildWindowGroup(new AfterRebuildWindowGroupParameters(m_oWG));
      
      // recalculate the mull window groups
      m_oWG.CalcMullWindowGroups(false);

      CalculateLimitations(m_oRoom, m_oWG, true);

      // fire the event that the window group has been built
      AfterBuildWindowGroup(m_oWG);     
    }

    private void AttemptRebuildWindowGroup(out bool RebuiltWindowGroup)
    {      
      // A group with no window sets is always rebuilt, even when nothing is marked dirty.
      RebuiltWindowGroup = m_bWGDirty || m_oWG.WindowSets.Count == 0;
      if (RebuiltWindowGroup)
      {
        // build the window group to add the wall sets
        Cursor.Current = Cursors.WaitCursor;
        BuildWindowGroup();
        // redraw the window group
        Redraw();
        Cursor.Current = Cursors.Default;
      }
    }

    AWindowset GetBelowUnit(AWindowset ws, int row, int column)
    {
      AWindowset WSToReturn = null;
      foreach (AWindowset w in m_oWG.WindowSets)
      {
        // Looks for a unit covering the row below the given position in the same column, ignoring
        // the set itself.
        if (!ws.Equals(w) && w.GridPositions.HasRow(row - 1) && w.GridPositions.HasColumn(column))
        {
          WSToReturn = w;
          break;
        }
      }
      return WSToReturn;
    }

    AWindowset GetLeftUnit(ArrayList Rows, int column, AWindowset aSource)
    {
      AWindowset WSToReturn = null;
      foreach (AWindowset w in m_oWG.WindowSets)
      {
        if (w.GridPositions.HasRow(Rows) && w.GridPositions.HasColumn(column - 1) && !aSource.Equals(w))
        {
          WSToReturn = w;
          break;
        }
      }

      // If no unit sits in the column just to the left, the search moves one column further left
      // until column 0, so the nearest left unit in a shared row is found.
      if (WSToReturn == null && column > 0)
        WSToReturn = GetLeftUnit(Rows, column - 1, aSource);

      return WSToReturn;
    }

    protected override void OnEnabledChanged(EventArgs e)
    {
      // The tabs are hidden while the control is disabled.
      this.tabControl1.Visible = this.Enabled;
      base.OnEnabledChanged(e);
    }
  }

}
