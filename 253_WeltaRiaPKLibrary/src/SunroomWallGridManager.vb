' Builds the cell grid that lays a sunroom wall over a window group, with vertical posts in even
' columns, alternating horizontal posts and window-set grids in odd columns, and a floor bar along
' the bottom row. Initialize clears the group's mulls, sizes the grid from the window group's
' counts, runs the builder for the shape, then links each window set to its neighbouring mulls and
' initializes each post. Each builder lays the floor bar first so that window grids can later
' claim floor-bar cells in columns whose window set breaks the bar. LoadCustomSerialization
' rebuilds Cells from XML by grouping identical child nodes into rectangular spans. Dimension
' syncing is switched off: the dimension hooks report no sync and do nothing.
Option Strict Off
Option Explicit On

Imports System.Xml

Public Class SunroomWallGridManager
  Inherits ASunroomGridManager

#Region " Member Variables "
  ''' <summary>
  ''' Row index of the floor bar. It stays 0 in this class, so post and window cells start at row 1
  ''' and row indices grow upward from the floor.
  ''' </summary>
  Private m_nBottomRow As Integer = 0
#End Region

#Region "Constructor"
  ''' <summary>
  ''' Leaves the group and shape unset, so no grid exists until they are assigned and Initialize is
  ''' called.
  ''' </summary>
  Public Sub New()
    Me.SyncingEnabled = True
  End Sub
  ''' <summary>
  ''' Builds the grid at once with the default Facing, which the trapezoid builder then copies onto
  ''' its posts and window sets.
  ''' </summary>
  Public Sub New(ByVal oWindowGroup As AWindowGroup, ByRef Shape As ExtendedShapes)
    Me.SyncingEnabled = True
    Me.AssignedWindowGroup = oWindowGroup
    Me.Shape = Shape
    Me.Initialize()
  End Sub

  Public Sub New(ByVal oWindowGroup As AWindowGroup, ByVal Shape As ExtendedShapes, ByVal Facing As FacingTypes)
    Me.SyncingEnabled = True
    Me.AssignedWindowGroup = oWindowGroup
    Me.Shape = Shape
    ' Facing is set before Initialize because the trapezoid builder reads it while building.
    Me.Facing = Facing
    Me.Initialize()
  End Sub
#End Region

#Region " Methods "

  Public Overrides Sub Initialize()
    ' Without a group there is nothing to size or link, so Cells keeps whatever it held before.
    If Me.AssignedWindowGroup Is Nothing Then Exit Sub

    With Me.AssignedWindowGroup
      ' Builders add one mull per new post to this list, so clearing it first keeps repeated calls
      ' to Initialize from piling up stale mulls.
      CType(.mulls, ArrayList).Clear()

      ' Both counts must be set before building because every builder loop reads them; a group
      ' with 3 columns and 2 rows gives 7 columns and 4 rows.
      Me.ColumnCount = GetColumnCount()
      Me.RowCount = GetRowCount()

      ' Any other shape builds nothing, and InitializeMullLocations then runs on the existing
      ' Cells.
      Select Case Me.Shape
        Case ExtendedShapes.Rectangle : BuildRectangleWall(Me.AssignedWindowGroup)
        Case ExtendedShapes.ExtendedRightTriangle : BuildTrapezoidWall(Me.AssignedWindowGroup)
        Case ExtendedShapes.ExtendedIsoscelesTriangle : BuildPentagonWall(Me.AssignedWindowGroup)
      End Select

      ' Runs last because it reads the cells the builder just placed.
      Me.InitializeMullLocations()
    End With
  End Sub

  Public Overrides ReadOnly Property Type() As AdvancedDrawingParametricTypes
    Get
      Return AdvancedDrawingParametricTypes.SunroomPrimaryGrid
    End Get
  End Property

  ''' <summary>
  ''' Each even column gets one vertical post object shared by all of its cells above the floor.
  ''' Each odd column alternates a new horizontal post in even rows with the window set's grid in
  ''' odd rows. With 4 rows, column 1 holds windows in rows 1 and 3 and a post in row 2.
  ''' </summary>
  Private Sub BuildRectangleWall(ByVal windowGroup As AWindowGroup)
    BuildFloorBar(windowGroup)

    ' The column count is always odd, so the first and last columns are post columns.
    For intColumn As Integer = 0 To ColumnCount - 1
      If intColumn Mod 2 = 0 Then 'Even = Post Column 
        Dim lphPost As New SunroomPostManager(MullOrientations.Vertical)
        lphPost.Height = Me.Height
        lphPost.Shape = ExtendedShapes.Rectangle
        lphPost.SetMeasurementSizingMethod(ExtendedMeasurementTypes.Width, MeasurementSizingMethods.Fixed, MeasurementSizingMethodReasons.Locked)
        CType(windowGroup.mulls, ArrayList).Add(lphPost.AssignedMull)

        ' Row m_nBottomRow is skipped here because BuildFloorBar has already filled it.
        For intRow As Integer = m_nBottomRow + 1 To RowCount - 1
          SetCellADP(intRow, intColumn, lphPost)
        Next
      ElseIf intColumn Mod 2 = 1 Then 'Window Column & Post Rows
        For intRow As Integer = m_nBottomRow + 1 To RowCount - 1
          If intRow Mod 2 = 0 Then 'Even = Post Row
            Dim lpzPost As New SunroomPostManager(MullOrientations.Horizontal)
            lpzPost.SetMeasurementSizingMethod(ExtendedMeasurementTypes.Height, MeasurementSizingMethods.Fixed, MeasurementSizingMethodReasons.Locked)
            lpzPost.Shape = ExtendedShapes.Rectangle
            CType(windowGroup.mulls, ArrayList).Add(lpzPost.AssignedMull)
            SetCellADP(intRow, intColumn, lpzPost)
          Else
            Dim nRow As Integer = SunroomRowIndexToWindowGroupRowIndex(intRow)
            Dim nColumn As Integer = SunroomColIndexToWindowGroupColIndex(intColumn)
            ' If no window set sits at this window-group position, or it has no ADP, the cell is
            ' left unset.
            Dim foundset As AWindowset = Me.GetWindowSetInMyGridPosition(windowGroup, nRow, nColumn)
            If Not foundset Is Nothing AndAlso Not foundset.ADP Is Nothing Then
              Dim windowGrid As SunroomWindowSetGridManager = CType(foundset.ADP, SunroomWindowSetGridManager)
              If Not windowGrid Is Nothing Then
                ' A grid with no cells is initialized before it is placed, so its cells exist when
                ' mull locations are linked.
                If windowGrid.Cells Is Nothing Then
                  windowGrid.Initialize()
                End If
                SetCellADP(intRow, intColumn, windowGrid)
                ' Only in the first window row: when the window set breaks the floor bar, its grid
                ' also takes the floor-bar cell that BuildFloorBar left empty for it.
                If intRow = m_nBottomRow + 1 AndAlso BreaksFloorBar(foundset) Then SetCellADP(m_nBottomRow, intColumn, windowGrid)
              End If
            End If
          End If
        Next
      End If
    Next
  End Sub

  ''' <summary>
  ''' Same layout as the rectangle wall, but vertical posts are right triangles turned to the wall's
  ''' Facing. Right-triangle window sets get that facing too, and each window grid is synced to its
  ''' assigned set after it is initialized.
  ''' </summary>
  Private Sub BuildTrapezoidWall(ByVal windowGroup As AWindowGroup)
    BuildFloorBar(windowGroup)

    For intColumn As Integer = 0 To ColumnCount - 1
      If intColumn Mod 2 = 0 Then 'Even = Post Column
        Dim lphPost As New SunroomPostManager(MullOrientations.Vertical)
        lphPost.Height = Me.Height
        lphPost.Shape = ExtendedShapes.ExtendedRightTriangle
        lphPost.Facing = Me.Facing
        lphPost.SetMeasurementSizingMethod(ExtendedMeasurementTypes.Width, MeasurementSizingMethods.Fixed, MeasurementSizingMethodReasons.Locked)
        CType(windowGroup.mulls, ArrayList).Add(lphPost.AssignedMull)

        For intRow As Integer = m_nBottomRow + 1 To RowCount - 1
          SetCellADP(intRow, intColumn, lphPost)
        Next
      ElseIf intColumn Mod 2 = 1 Then 'Window Column & Post Rows
        For intRow As Integer = m_nBottomRow + 1 To RowCount - 1
          If intRow Mod 2 = 0 Then 'Even = Post Row
            Dim lpzPost As New SunroomPostManager(MullOrientations.Horizontal)
            lpzPost.SetMeasurementSizingMethod(ExtendedMeasurementTypes.Height, MeasurementSizingMethods.Fixed, MeasurementSizingMethodReasons.Locked)
            lpzPost.Shape = ExtendedShapes.Rectangle
            CType(windowGroup.mulls, ArrayList).Add(lpzPost.AssignedMull)
            SetCellADP(intRow, intColumn, lpzPost)
          Else
            Dim nRow As Integer = SunroomRowIndexToWindowGroupRowIndex(intRow)
            Dim nColumn As Integer = SunroomColIndexToWindowGroupColIndex(intColumn)
            Dim foundset As AWindowset = Me.GetWindowSetInMyGridPosition(windowGroup, nRow, nColumn)
            If Not foundset Is Nothing AndAlso Not foundset.ADP Is Nothing Then
              Dim windowGrid As SunroomWindowSetGridManager = CType(foundset.ADP, SunroomWindowSetGridManager)
              If Not windowGrid Is Nothing Then
                ' Only right-triangle window sets take the wall's facing; other shapes keep their
                ' own.
                If foundset.Shape = WindowTypes.ExtendedRightTriangle Then
                  foundset.Facing = Me.Facing
                  windowGrid.Facing = Me.Facing
                End If

                If windowGrid.Cells Is Nothing Then
                  windowGrid.Initialize()
                End If
                ' Called after the facing change and after initialization, so both are in place
                ' when the grid syncs.
                windowGrid.SyncToAssigned()
                SetCellADP(intRow, intColumn, windowGrid)
                If intRow = m_nBottomRow + 1 AndAlso BreaksFloorBar(foundset) Then SetCellADP(m_nBottomRow, intColumn, windowGrid)
              End If
            End If
          End If
        Next
      End If
    Next
  End Sub

  ''' <summary>
  ''' Posts left of the middle column are right triangles facing left, posts right of it face right,
  ''' and a post exactly in the middle is isosceles. The midpoint uses floating division: with 5
  ''' columns it is 2, so column 2 is isosceles; with 7 columns it is 3, an odd window column, so no
  ''' post becomes isosceles.
  ''' </summary>
  Private Sub BuildPentagonWall(ByVal windowGroup As AWindowGroup)
    BuildFloorBar(windowGroup)

    For intColumn As Integer = 0 To ColumnCount - 1
      If intColumn Mod 2 = 0 Then 'Even = Post Column
        Dim lphPost As New SunroomPostManager(MullOrientations.Vertical)
        lphPost.Height = Me.Height
        If intColumn < (ColumnCount - 1) / 2 Then
          lphPost.Shape = ExtendedShapes.ExtendedRightTriangle
          lphPost.Facing = FacingTypes.Left
        End If

        If intColumn > (ColumnCount - 1) / 2 Then
          lphPost.Shape = ExtendedShapes.ExtendedRightTriangle
          lphPost.Facing = FacingTypes.Right
        End If

        If intColumn = (ColumnCount - 1) / 2 Then
          lphPost.Shape = ExtendedShapes.ExtendedIsoscelesTriangle
        End If
        lphPost.SetMeasurementSizingMethod(ExtendedMeasurementTypes.Width, MeasurementSizingMethods.Fixed, MeasurementSizingMethodReasons.Locked)
        CType(windowGroup.mulls, ArrayList).Add(lphPost.AssignedMull)

        For intRow As Integer = m_nBottomRow + 1 To RowCount - 1
          SetCellADP(intRow, intColumn, lphPost)
        Next
      ElseIf intColumn Mod 2 = 1 Then 'Window Column & Post Rows

        For intRow As Integer = m_nBottomRow + 1 To RowCount - 1
          If intRow Mod 2 = 0 Then 'Even = Post Row
            Dim lpzPost As New SunroomPostManager(MullOrientations.Horizontal)
            lpzPost.Shape = ExtendedShapes.Rectangle
            lpzPost.SetMeasurementSizingMethod(ExtendedMeasurementTypes.Height, MeasurementSizingMethods.Fixed, MeasurementSizingMethodReasons.Locked)
            CType(windowGroup.mulls, ArrayList).Add(lpzPost.AssignedMull)
            SetCellADP(intRow, intColumn, lpzPost)
          Else
            Dim nRow As Integer = SunroomRowIndexToWindowGroupRowIndex(intRow)
            Dim nColumn As Integer = SunroomColIndexToWindowGroupColIndex(intColumn)
            Dim foundset As AWindowset = Me.GetWindowSetInMyGridPosition(windowGroup, nRow, nColumn)
            If Not foundset Is Nothing AndAlso Not foundset.ADP Is Nothing Then
              Dim windowGrid As SunroomWindowSetGridManager = CType(foundset.ADP, SunroomWindowSetGridManager)
              If Not windowGrid Is Nothing Then
                ' Uses half the column count rather than the midpoint: with 7 columns the bound is
                ' 3.5, so column 5 faces right while columns 1 and 3 keep their existing facing.
                If intColumn > Me.ColumnCount / 2 Then
                  windowGrid.Facing = FacingTypes.Right
                  foundset.Facing = FacingTypes.Right
                End If

                If windowGrid.Cells Is Nothing Then
                  windowGrid.Initialize()
                End If

                windowGrid.SyncToAssigned()

                SetCellADP(intRow, intColumn, windowGrid)
                If intRow = m_nBottomRow + 1 AndAlso BreaksFloorBar(foundset) Then SetCellADP(m_nBottomRow, intColumn, windowGrid)
              End If
            End If
          End If
        Next
      End If
    Next
  End Sub

  ''' <summary>
  ''' Fills the floor row with one horizontal post shared by neighbouring columns. When an odd
  ''' column's window set breaks the bar, that cell is left for the builder's window grid and a new
  ''' post is started. With 7 columns and a breaking set at column 3, columns 0 to 2 share one post
  ''' and columns 4 to 6 share another.
  ''' </summary>
  Private Sub BuildFloorBar(ByVal windowGroup As AWindowGroup)
    Dim lpz As New SunroomPostManager(MullOrientations.Horizontal)
    lpz.Shape = ExtendedShapes.Rectangle
    lpz.SetMeasurementSizingMethod(ExtendedMeasurementTypes.Height, MeasurementSizingMethods.Fixed, MeasurementSizingMethodReasons.Locked)

    For nColumn As Integer = 0 To ColumnCount - 1
      If nColumn Mod 2 = 1 Then
        ' The window-group row is m_nBottomRow itself, not a converted index.
        Dim lpWindowSet As AWindowset = GetWindowSetInMyGridPosition(windowGroup, m_nBottomRow, SunroomColIndexToWindowGroupColIndex(nColumn))
        If Not lpWindowSet Is Nothing AndAlso BreaksFloorBar(lpWindowSet) Then
          lpz = New SunroomPostManager(MullOrientations.Horizontal)
          lpz.Shape = ExtendedShapes.Rectangle
          lpz.SetMeasurementSizingMethod(ExtendedMeasurementTypes.Height, MeasurementSizingMethods.Fixed, MeasurementSizingMethodReasons.Locked)
          Continue For
        End If
      End If
      Me.SetCellADP(m_nBottomRow, nColumn, lpz)
    Next
  End Sub

  Private Function BreaksFloorBar(ByVal windowSet As AWindowset) As Boolean
    ' With no window set or no library object, the bar counts as unbroken.
    If windowSet Is Nothing OrElse windowSet.LibraryObject Is Nothing Then Return False
    ' The library class function's result, passed through Convert.ToBoolean, decides the answer
    ' for this window set.
    Return Convert.ToBoolean(windowSet.LibraryObject.RunPKLibraryClassFunction(205, "WindowsetInitialSetup", "BreaksSunroomFloorBar", New Object() {windowSet}))
  End Function

  ''' <summary>
  ''' Allows the change only when the source matches the last source. Any change passed along from a
  ''' different source is refused.
  ''' </summary>
  Public Overrides Function AllowChildSizingMethodChange(ByVal sourceADP As AAdvacnedDrawingParametric, ByVal lastSourceADP As AAdvacnedDrawingParametric, ByVal measurement As ExtendedMeasurementTypes, ByVal newSizingMethod As MeasurementSizingMethods, ByVal changeIfUserSpecified As Boolean, ByVal output As List(Of AAdvacnedDrawingParametric)) As Boolean
    If sourceADP.Equals(lastSourceADP) Then Return True
    Return False
  End Function

  ''' <summary>
  ''' No dimension ever needs syncing, which matches the empty sync overrides below.
  ''' </summary>
  Protected Friend Overrides Function IsSyncRequiredForDimension(ByVal PropertyName As String, ByVal TargetDimension As Dimension) As Boolean
    Return False
  End Function

  Protected Overrides Sub SyncToAssignedDimension(ByVal PropertyName As String, ByVal TargetDimension As Dimension)
  End Sub

  Protected Overrides Sub SyncFromAssignedDimension(ByVal PropertyName As String, ByVal TargetDimension As Dimension)
  End Sub

  ''' <summary>
  ''' Only the "Cells" node is handled here. Every other node goes to the base class.
  ''' </summary>
  Public Overrides Function LoadCustomSerialization(ByVal SourceNode As XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String
    Select Case SourceNode.Name
      Case "Cells"
        ' The array is sized from the current counts, so RowCount and ColumnCount must already be
        ' set when this node is read.
        Me.Cells = New AAdvacnedDrawingParametric(Me.RowCount - 1, Me.ColumnCount - 1) {}

        Dim winsetDim As New Dictionary(Of String, List(Of Integer()))
        Dim nRow As Integer
        Dim nColumn As Integer

        ' First pass: children with identical inner XML are treated as one ADP spread over several
        ' cells, and their Row and Column attributes are gathered under that XML. A missing
        ' attribute counts as 0.
        For Each node As XmlNode In SourceNode.ChildNodes
          nRow = 0
          nColumn = 0
          If winsetDim.ContainsKey(node.InnerXml) Then
            'Add to the List(Of Integer())
            For Each att As XmlAttribute In node.Attributes
              Select Case att.Name
                Case "Row" : nRow = Integer.Parse(att.Value)
                Case "Column" : nColumn = Integer.Parse(att.Value)
              End Select
            Next
            winsetDim.Item(node.InnerXml).Add(New Integer() {nRow, nColumn})
          Else
            'create the List(Of Integer()) 
            For Each att As XmlAttribute In node.Attributes
              Select Case att.Name
                Case "Row" : nRow = Integer.Parse(att.Value)
                Case "Column" : nColumn = Integer.Parse(att.Value)
              End Select
            Next

            Dim listRowCol As New List(Of Integer())
            listRowCol.Add(New Integer() {nRow, nColumn})
            winsetDim.Add(node.InnerXml, listRowCol)
          End If
        Next

        ' Second pass: each distinct XML is deserialized once and fills the bounding rectangle of
        ' its positions. A post listed at (1,0), (2,0) and (3,0) becomes one instance in rows 1 to
        ' 3 of column 0.
        For Each node As XmlNode In SourceNode.ChildNodes
          If winsetDim.ContainsKey(node.InnerXml) Then
            Dim adp As AAdvacnedDrawingParametric = Nothing
            Dim adpNode As XmlNode = node.SelectSingleNode("ADP")
            Dim topRow As Integer = Integer.MaxValue
            Dim bottomRow As Integer = Integer.MinValue
            Dim leftColumn As Integer = Integer.MaxValue
            Dim rightColumn As Integer = Integer.MinValue
            For Each rowCol As Integer() In winsetDim.Item(node.InnerXml)
              If rowCol(0) < topRow Then topRow = rowCol(0)
              If rowCol(0) > bottomRow Then bottomRow = rowCol(0)
              If rowCol(1) < leftColumn Then leftColumn = rowCol(1)
              If rowCol(1) > rightColumn Then rightColumn = rowCol(1)
            Next

            ' Without an ADP child, the cells of that span stay empty.
            If Not adpNode Is Nothing Then
              adp = GetADPFromSerialization(adpNode.FirstChild, CheckPKUpdate)
              adp.ParentADP = Me

              For r As Integer = topRow To bottomRow
                For c As Integer = leftColumn To rightColumn
                  Me.Cells(r, c) = adp
                Next
              Next
            End If
            ' Removing the key makes later duplicates of the same XML skip, so each span is
            ' deserialized only once.
            winsetDim.Remove(node.InnerXml)
          End If
        Next

        Return String.Empty
      Case Else
        Return MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)
    End Select
  End Function

  ''' <summary>
  ''' Returns the first window set whose grid positions include the requested row and column, or
  ''' Nothing if none match or the group is empty.
  ''' </summary>
  Private Function GetWindowSetInMyGridPosition(ByVal windowgroup As AWindowGroup, ByVal nRow As Integer, ByVal nCol As Integer) As AWindowset
    If Not windowgroup Is Nothing AndAlso windowgroup.WindowSets.Count > 0 Then
      For Each ws As AWindowset In windowgroup.WindowSets
        For Each gp As GridPosition In ws.GridPositions
          If gp.Column = nCol AndAlso gp.Row = nRow Then
            Return ws
          End If
        Next
      Next
    End If
    Return Nothing
  End Function

  Private Function GetColumnCount() As Integer
    ' Interleaves one post column on each side of every window column: 3 window columns give 7
    ' grid columns. A negative count yields 0.
    Dim i As Integer = Me.WindowGroupColCount(AssignedWindowGroup) * 2 + 1

    If i > 0 Then Return i
    Return 0
  End Function

  Private Function GetRowCount() As Integer
    ' One floor row plus two rows per window row, minus a post above the top row: 2 window rows
    ' give rows 0 floor, 1 window, 2 post, 3 window.
    Dim i As Integer = Me.WindowGroupRowCount(AssignedWindowGroup) * 2

    If i > 0 Then Return i
    Return 0
  End Function

  ''' <summary>
  ''' Copies the mulls of every cell, plus window-set mulls when the group asks for them, into the
  ''' group's list without duplicates. The list is then copied into the first mull window group.
  ''' Every cell must be filled before this runs.
  ''' </summary>
  Public Sub AddMullsToWindowGroup()
    For intRow As Integer = 0 To RowCount - 1
      For intColumn As Integer = 0 To ColumnCount - 1
        Dim Mull As Mull = Me.Cells(intRow, intColumn).AssignedMull
        If Not Mull Is Nothing AndAlso Not AssignedWindowGroup.mulls.Contains(Mull) Then
          AssignedWindowGroup.mulls.Add(Mull)
        End If
      Next
    Next

    If AssignedWindowGroup.WSMullsInWindowGroup Then
      For Each ws As Windowset In AssignedWindowGroup.WindowSets
        For Each windowsetMull As Mull In ws.mulls
          If Not AssignedWindowGroup.mulls.Contains(windowsetMull) Then
            AssignedWindowGroup.mulls.Add(windowsetMull)
          End If
        Next
      Next
    End If

    ' Only the first mull window group receives the mulls.
    Dim mullWG As AMullWindowGroup = AssignedWindowGroup.mullWindowGroups(0)

    If Not mullWG Is Nothing Then
      mullWG.Mulls.AddRangeUnique(AssignedWindowGroup.mulls)
    End If

  End Sub

  ''' <summary>
  ''' For each cell holding a window set, links the mulls in the neighbouring cells in both
  ''' directions. Above and below links go to every window in the set, but left and right links go
  ''' only to its first and last window.
  ''' </summary>
  Private Sub InitializeMullLocations()
    If Not Me.AssignedWindowGroup Is Nothing AndAlso Not Me.Cells Is Nothing Then
      Dim lphPosts As List(Of AAdvacnedDrawingParametric)
      For intRow As Integer = 0 To Me.RowCount - 1
        For intColumn As Integer = 0 To Me.ColumnCount - 1
          Dim windowset As AWindowset = Me.Cells(intRow, intColumn).AssignedWindowset

          If Not windowset Is Nothing Then
            Dim mullAbove As Mull = Nothing
            Dim mullBelow As Mull = Nothing
            Dim mullLeft As Mull = Nothing
            Dim mullRight As Mull = Nothing

            'mullAbove
            If Not intRow = 0 Then
              ' Row indices grow upward from the floor bar, so the cell at intRow - 1 lies below
              ' the set. That is why its mull goes into BottomMulls despite the variable name.
              mullAbove = Me.Cells(intRow - 1, intColumn).AssignedMull
              If Not mullAbove Is Nothing Then
                For Each window As AWindow In windowset.Windows
                  ' A grid occupying several cells is visited once per cell, and AddUnique keeps
                  ' repeated links from duplicating.
                  window.BottomMulls.AddUnique(mullAbove)
                  mullAbove.TopWindows.AddUnique(window)
                Next
                windowset.BottomMulls.AddUnique(mullAbove)
                mullAbove.TopWindowSets.AddUnique(windowset)
              End If
            End If

            'mullBelow
            If Not intRow = Me.RowCount - 1 Then
              ' The cell at intRow + 1 lies above the set, so its mull becomes the set's top mull.
              mullBelow = Me.Cells(intRow + 1, intColumn).AssignedMull
              If Not mullBelow Is Nothing Then
                For Each window As AWindow In windowset.Windows
                  window.TopMulls.AddUnique(mullBelow)
                  mullBelow.BottomWindows.AddUnique(window)
                Next
                windowset.TopMulls.AddUnique(mullBelow)
                mullBelow.BottomWindowSets.AddUnique(windowset)
              End If
            End If

            'mullLeft
            If Not intColumn = 0 Then
              mullLeft = Me.Cells(intRow, intColumn - 1).AssignedMull
              If Not mullLeft Is Nothing Then
                windowset.Windows(0).LeftMulls.AddUnique(mullLeft)
                windowset.LeftMulls.AddUnique(mullLeft)
                mullLeft.RightWindowSets.AddUnique(windowset)
                mullLeft.RightWindows.AddUnique(windowset.Windows(0))
              End If
            End If

            'mullRight
            If Not intColumn = Me.ColumnCount - 1 Then
              mullRight = Me.Cells(intRow, intColumn + 1).AssignedMull
              If Not mullRight Is Nothing Then
                windowset.Windows(windowset.Windows.Count - 1).RightMulls.AddUnique(mullRight)
                windowset.RightMulls.AddUnique(mullRight)
                mullRight.LeftWindowSets.AddUnique(windowset)
                mullRight.LeftWindows.AddUnique(windowset.Windows(windowset.Windows.Count - 1))
              End If
            End If
          End If
        Next
      Next

      ' Posts are shared across many cells, so the Contains check initializes each post object
      ' only once. This happens after all links exist, and any cell with a mull is taken to be a
      ' SunroomPostManager.
      lphPosts = New List(Of AAdvacnedDrawingParametric)
      For Each adp As AAdvacnedDrawingParametric In Cells
        If Not adp.AssignedMull Is Nothing AndAlso Not lphPosts.Contains(adp) Then
          Dim post As SunroomPostManager = CType(adp, SunroomPostManager)
          post.Initialize(Me.AssignedWindowGroup.LibraryObject, Me)

          lphPosts.Add(adp)
        End If
      Next

    End If
  End Sub

#End Region
End Class
