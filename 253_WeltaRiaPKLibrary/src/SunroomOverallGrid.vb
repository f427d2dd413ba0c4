''' <summary>
''' Lays out a sunroom wall as a two-row, one-column grid: the wall's main grid sits in cell (0,0)
''' and a horizontal top post in cell (1,0), and their shapes depend on the window group's wall
''' type. Initialize builds both children, and Recalculate then sizes them so that the grid plus the
''' post fill the overall height and slope, rebuilds the window group's mulls and pushes values out
''' to the dimensions. The properties Row&lt;n&gt;, Col&lt;n&gt; and Pitch are bound to window-group
''' dimensions, and the sync overrides convert between those dimensions and the grid's row and
''' column definitions, or the ShortSide in the case of pitch. Both children are held in fields
''' shared by all methods, and Recalculate takes them back from Cells when the fields are empty.
''' </summary>
Public Class SunroomOverallGrid
    Inherits ASunroomGridManager
    ''' <summary>
    ''' Wall grid in cell (0,0); its width and height are set only by Recalculate, and the row and
    ''' column syncs read and write its definitions.
    ''' </summary>
    Private m_primaryGrid As SunroomWallGridManager
    ''' <summary>
    ''' Top post in cell (1,0); its ShortSide is read in Recalculate as the post's thickness across
    ''' a sloped top.
    ''' </summary>
    Private m_topPost As SunroomPostManager
    ''' <summary>
    ''' Key for the pitch binding; the sync methods compare it with the whole property name.
    ''' </summary>
    Dim m_strPitch As String = "Pitch"
    'V-136 m_strRowAbbrv and m_strColumnAbbrv changed from public to private
    Dim m_strColumnAbbrv As String = "Col"
    Dim m_strRowAbbrv As String = "Row"

    ''' <summary>
    ''' Turns syncing on for every new instance, so the bindings made in ResetPropertyBindings take
    ''' part in syncing.
    ''' </summary>
    Public Sub New()
        Me.SyncingEnabled = True
    End Sub
    ''' <summary>
    ''' Does nothing until a window group is assigned. It then builds the children for the wall
    ''' type, adds the mulls, locks the grid's size and recalculates only when the overall size is
    ''' positive.
    ''' </summary>
    Public Overrides Sub Initialize()
        If AssignedWindowGroup IsNot Nothing Then
            AssignedWindowGroup.StartYCalculationsPKManaged = True
            AssignedWindowGroup.StartYCalculationsMullGenerationPKManaged = True
            ' Forces a 2x1 layout when the cell array is missing or of another size, so that cells
            ' (0,0) and (1,0) exist and the Cells.Length = 2 check in Recalculate passes.
            If Cells Is Nothing OrElse Cells.Length <> 2 Then
                Me.RowCount = 2
                Me.ColumnCount = 1
            End If
            Dim wallType As SunroomWallType = Me.WallType(Me.AssignedWindowGroup)
            Select Case wallType
                Case SunroomWallType.Gable_Rectangular, SunroomWallType.Rectangular, SunroomWallType.HalfRounded
                    Me.Shape = ExtendedShapes.Rectangle
                    Me.m_topPost = New WeltaRia.PKLibrary.SunroomPostManager(MullOrientations.Horizontal)
                    m_topPost.Shape = ExtendedShapes.Rectangle
                    Me.m_topPost.Initialize(Me.AssignedWindowGroup.LibraryObject, Me)
                    Me.SetCellADP(1, 0, Me.m_topPost)
                    Me.m_primaryGrid = New SunroomWallGridManager(Me.AssignedWindowGroup, Me.Shape)
                    Me.SetCellADP(0, 0, Me.m_primaryGrid)
                ' A right triangle faces Backward_1 and a trapezoid faces Forward_2; the top post
                ' becomes a parallelogram with that same facing, so it follows the single sloped
                ' top edge.
                Case SunroomWallType.RightTriangle, SunroomWallType.Trapazoid
                    Me.Shape = ExtendedShapes.ExtendedRightTriangle
                    If wallType = SunroomWallType.RightTriangle Then
                        Me.Facing = FacingTypes.Backward_1
                    ElseIf wallType = SunroomWallType.Trapazoid Then
                        Me.Facing = FacingTypes.Forward_2
                    End If
                    Me.m_topPost = New WeltaRia.PKLibrary.SunroomPostManager(MullOrientations.Horizontal)
                    m_topPost.Shape = ExtendedShapes.Parallelogram
                    m_topPost.Facing = Facing
                    Me.m_topPost.Initialize(Me.AssignedWindowGroup.LibraryObject, Me)
                    Me.SetCellADP(1, 0, Me.m_topPost)
                    Me.m_primaryGrid = New SunroomWallGridManager(Me.AssignedWindowGroup, Me.Shape, Me.Facing)
                    Me.SetCellADP(0, 0, Me.m_primaryGrid)
                ' An isosceles wall has two slopes, so the top post is a 1x2 container with no
                ' mull of its own, holding two parallelogram posts that face opposite ways.
                Case SunroomWallType.IsocelesTriangle
                    Me.Shape = ExtendedShapes.ExtendedIsoscelesTriangle
                    Me.m_topPost = New WeltaRia.PKLibrary.SunroomPostManager(MullOrientations.Horizontal)
                    Me.m_topPost.AssignedMull = Nothing
                    Me.m_topPost.Shape = ExtendedShapes.ExtendedIsoscelesTriangle
                    Dim leftPost As New WeltaRia.PKLibrary.SunroomPostManager(MullOrientations.Horizontal)
                    Dim rightPost As New WeltaRia.PKLibrary.SunroomPostManager(MullOrientations.Horizontal)
                    leftPost.Shape = ExtendedShapes.Parallelogram
                    leftPost.Facing = FacingTypes.Forward_2
                    leftPost.Initialize(Me.AssignedWindowGroup.LibraryObject, Me)
                    rightPost.Shape = ExtendedShapes.Parallelogram
                    rightPost.Facing = FacingTypes.Backward_1
                    rightPost.Initialize(Me.AssignedWindowGroup.LibraryObject, Me)
                    m_topPost.ColumnCount = 2
                    m_topPost.RowCount = 1
                    m_topPost.SetCellADP(0, 0, leftPost)
                    m_topPost.SetCellADP(0, 1, rightPost)


                    ' The container is initialized only after both of its cells are filled, unlike
                    ' the other cases, where the post is initialized right after its shape is set.
                    Me.m_topPost.Initialize(Me.AssignedWindowGroup.LibraryObject, Me)
                    Me.SetCellADP(1, 0, Me.m_topPost)
                    Me.m_primaryGrid = New SunroomWallGridManager(Me.AssignedWindowGroup, Me.Shape)
                    Me.SetCellADP(0, 0, Me.m_primaryGrid)
            End Select
            ' Mulls are added before the grid is locked and before the shape's components are
            ' generated.
            AddMullsToWindowGroup()
            ' The grid's width and height are marked Fixed/Locked; Recalculate assigns both from
            ' the overall size minus the post.
            m_primaryGrid.SetMeasurementSizingMethod(ExtendedMeasurementTypes.Width, MeasurementSizingMethods.Fixed, MeasurementSizingMethodReasons.Locked)
            m_primaryGrid.SetMeasurementSizingMethod(ExtendedMeasurementTypes.Height, MeasurementSizingMethods.Fixed, MeasurementSizingMethodReasons.Locked)
            GenerateComponentsFromShape()
            ' These are the same size checks as in IsValidToRecalculate, so a new, unsized wall is
            ' built but not laid out.
            If Width > 0 AndAlso Height > 0 Then
                Recalculate()
            End If
        End If
    End Sub

    Public Overrides ReadOnly Property Type() As AdvancedDrawingParametricTypes
        Get
            Return AdvancedDrawingParametricTypes.SunroomOverallGrid
        End Get
    End Property


    ''' <summary>
    ''' With a window group assigned, binds each key in the row and column name tables, for example
    ''' "Row1", to the window-group dimension that table names, and binds Pitch to the "Roof Pitch"
    ''' dimension.
    ''' </summary>
    Protected Overrides Sub ResetPropertyBindings()
        MyBase.ResetPropertyBindings()
        If Me.AssignedWindowGroup IsNot Nothing Then
            For Each nRow As Integer In NonCS_CommonConstants.SunroomRowHeightDimensionNames.Keys
                PropertyToDimension.Add(m_strRowAbbrv & nRow.ToString, AssignedWindowGroup.Dimensions(NonCS_CommonConstants.SunroomRowHeightDimensionNames(nRow)))
            Next
            For Each nColumn As Integer In NonCS_CommonConstants.SunroomColumnWidthDimensionNames.Keys
                PropertyToDimension.Add(Me.m_strColumnAbbrv & nColumn.ToString, Me.AssignedWindowGroup.Dimensions(NonCS_CommonConstants.SunroomColumnWidthDimensionNames(nColumn)))
            Next
            PropertyToDimension.Add(Me.m_strPitch, AssignedWindowGroup.Dimensions("Roof Pitch"))
        End If
    End Sub
    ''' <summary>
    ''' Refuses recalculation when there are no cells or the width or height is not positive, and,
    ''' for sloped walls (triangle or trapezoid), when ShortSide is not positive, because
    ''' Recalculate derives the slope from Height - ShortSide.
    ''' </summary>
    Public Overrides Function IsValidToRecalculate() As Boolean
        If Me.Cells Is Nothing Then
            Return False
        End If
        If Me.Width <= 0 Then
            Return False
        End If
        If Me.Height <= 0 Then
            Return False
        End If
        Select Case Me.WallType(Me.AssignedWindowGroup)
            Case SunroomWallType.IsocelesTriangle, SunroomWallType.RightTriangle, SunroomWallType.Trapazoid
                If Me.ShortSide <= 0 Then
                    Return False
                End If
        End Select
        Return MyBase.IsValidToRecalculate
    End Function

    ''' <summary>
    ''' Reports a row or column sync as needed when the dimension and the grid's definition differ
    ''' by more than 0.001. For example, "Row2" gives Val("2") - 1 = 1, which is then mapped to a
    ''' sunroom row index. An index past the grid's definitions gives False; values that match fall
    ''' through to the base check.
    ''' </summary>
    Protected Friend Overrides Function IsSyncRequiredForDimension(ByVal PropertyName As String, ByVal TargetDimension As Dimension) As Boolean
        Select Case True
            Case PropertyName.StartsWith(Me.m_strRowAbbrv)
                If Me.Cells Is Nothing OrElse m_primaryGrid.RowDefinitions Is Nothing Then Return False
                Dim nRow As Integer = Me.WindowGroupRowIndexToSunroomRowIndex(Val(PropertyName.Substring(Me.m_strRowAbbrv.Length)) - 1)
                If nRow > Me.m_primaryGrid.RowDefinitions.Length - 1 Then Return False
                If Math.Abs(TargetDimension.Value - Me.m_primaryGrid.RowDefinitions(nRow).Value) > 0.001 Then Return True
            Case PropertyName.StartsWith(Me.m_strColumnAbbrv)
                If Me.Cells Is Nothing OrElse m_primaryGrid.ColumnDefinitions Is Nothing Then Return False
                Dim nColumn As Integer = WindowGroupColIndexToSunroomColIndex(Val(PropertyName.Substring(Me.m_strColumnAbbrv.Length)) - 1)
                If nColumn > Me.m_primaryGrid.ColumnDefinitions.Length - 1 Then Return False
                If Math.Abs(TargetDimension.Value - m_primaryGrid.ColumnDefinitions(nColumn).Value) > 0.001 Then Return True
            ' Pitch is checked only with a positive size and a positive pitch. A right triangle
            ' expects ShortSide = Height - pitch*Width, so Height 120, Width 100 and pitch 0.25
            ' give 95. An isosceles wall uses half the width: 120 - 0.25*50 = 107.5. Rectangles
            ' never sync pitch.
            Case PropertyName = Me.m_strPitch AndAlso Me.Width > 0 AndAlso Me.Height > 0 AndAlso TargetDimension.Value > 0
                Select Case Me.Shape
                    Case ExtendedShapes.Rectangle
                        Return False
                    Case ExtendedShapes.ExtendedRightTriangle
                        If Math.Abs(Me.ShortSide - (Me.Height - TargetDimension.Value * Me.Width)) > 0.001 Then Return True
                    Case ExtendedShapes.ExtendedIsoscelesTriangle
                        If Math.Abs(Me.ShortSide - (Me.Height - TargetDimension.Value * Me.Width / 2)) > 0.001 Then Return True
                End Select
        End Select
        Return MyBase.IsSyncRequiredForDimension(PropertyName, TargetDimension)
    End Function

    ''' <summary>
    ''' Writes the grid's current row height or column width into the bound dimension and marks it
    ''' as PKManaged. Pitch and other properties go to the base.
    ''' </summary>
    Protected Overrides Sub SyncToAssignedDimension(ByVal PropertyName As String, ByVal TargetDimension As Dimension)
        Select Case True
            Case PropertyName.StartsWith(Me.m_strRowAbbrv)
                Dim nRow As Integer = Me.WindowGroupRowIndexToSunroomRowIndex(Val(PropertyName.Substring(Me.m_strRowAbbrv.Length)) - 1)
                TargetDimension.SetValueAndAnsweredBy(Me.m_primaryGrid.RowDefinitions(nRow).Value, AnsweredBy.PKManaged)
            Case PropertyName.StartsWith(Me.m_strColumnAbbrv)
                Dim nColumn As Integer = WindowGroupColIndexToSunroomColIndex(Val(PropertyName.Substring(Me.m_strColumnAbbrv.Length)) - 1)
                TargetDimension.SetValueAndAnsweredBy(Me.m_primaryGrid.ColumnDefinitions(nColumn).Value, AnsweredBy.PKManaged)
            Case Else
                MyBase.SyncToAssignedDimension(PropertyName, TargetDimension)
        End Select
    End Sub

    ''' <summary>
    ''' Pitch drives ShortSide with the same formulas that IsSyncRequiredForDimension checks, and it
    ''' leaves rectangles untouched. Row and column names fall to the base here.
    ''' </summary>
    Protected Overrides Sub SyncFromAssignedDimension(ByVal PropertyName As String, ByVal TargetDimension As Dimension)
        Select Case PropertyName
            Case Me.m_strPitch
                Select Case Me.Shape
                    Case ExtendedShapes.ExtendedRightTriangle
                        Me.ShortSide = Me.Height - TargetDimension.Value * Me.Width
                    Case ExtendedShapes.ExtendedIsoscelesTriangle
                        Me.ShortSide = Me.Height - TargetDimension.Value * Me.Width / 2
                End Select
            Case Else
                MyBase.SyncFromAssignedDimension(PropertyName, TargetDimension)
        End Select
    End Sub
    ''' <summary>
    ''' When a row dimension changes, each grid cell in that row that covers only that one row has
    ''' its height set and fixed as UserSpecified. Cells that span several rows are skipped, because
    ''' one row's height does not define their size. Columns work the same way with width.
    ''' </summary>
    Protected Overrides Sub SyncFromAssignedOnDimensionChanged(ByVal PropertyName As String, ByVal TargetDimension As Dimension)
        Select Case True
            Case PropertyName.StartsWith(Me.m_strRowAbbrv)
                Dim nRow As Integer = Me.WindowGroupRowIndexToSunroomRowIndex(Val(PropertyName.Substring(Me.m_strRowAbbrv.Length)) - 1)
                For nSunroomColumn As Integer = 0 To Me.m_primaryGrid.ColumnCount - 1
                    Dim nColumnADP As AAdvacnedDrawingParametric = Me.m_primaryGrid.Cells(nRow, nSunroomColumn)
                    Dim arrPositions As List(Of ADPGridPosition) = Me.m_primaryGrid.GetADPPosition(nColumnADP)
                    Dim lstRows As New List(Of Integer)
                    ' The distinct rows that this cell covers; a count of 1 means it does not
                    ' span.
                    For Each pos As ADPGridPosition In arrPositions
                        If Not lstRows.Contains(pos.Row) Then lstRows.Add(pos.Row)
                    Next
                    If lstRows.Count = 1 Then
                        nColumnADP.Height = TargetDimension.Value
                        nColumnADP.SetMeasurementSizingMethod(ExtendedMeasurementTypes.Height, MeasurementSizingMethods.Fixed, MeasurementSizingMethodReasons.UserSpecified)
                    End If
                Next
            Case PropertyName.StartsWith(Me.m_strColumnAbbrv)
                Dim nColumn As Integer = Me.WindowGroupColIndexToSunroomColIndex(Val(PropertyName.Substring(Me.m_strColumnAbbrv.Length)) - 1)
                For nSunroomRow As Integer = 0 To Me.m_primaryGrid.RowCount - 1
                    Dim nRowADP As AAdvacnedDrawingParametric = Me.m_primaryGrid.Cells(nSunroomRow, nColumn)
                    Dim arrPositions As List(Of ADPGridPosition) = Me.m_primaryGrid.GetADPPosition(nRowADP)
                    Dim lstColumns As New List(Of Integer)
                    For Each pos As ADPGridPosition In arrPositions
                        If Not lstColumns.Contains(pos.Column) Then lstColumns.Add(pos.Column)
                    Next
                    If lstColumns.Count = 1 Then
                        nRowADP.Width = TargetDimension.Value
                        nRowADP.SetMeasurementSizingMethod(ExtendedMeasurementTypes.Width, MeasurementSizingMethods.Fixed, MeasurementSizingMethodReasons.UserSpecified)
                    End If
                Next
            Case Else
                MyBase.SyncFromAssignedOnDimensionChanged(PropertyName, TargetDimension)
        End Select
    End Sub


    ''' <summary>
    ''' A directed recalculation only pushes the current values to the dimensions and does no new
    ''' layout.
    ''' </summary>
    Public Overrides Sub Recalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)
        SyncToAssigned()
    End Sub


    ''' <summary>
    ''' Full layout; it runs only with a window group and exactly two cells.
    ''' </summary>
    Public Overrides Sub Recalculate()
        Dim wg As WeltaRia.AWindowGroup = Me.AssignedWindowGroup
        If Not wg Is Nothing AndAlso Not Me.Cells Is Nothing AndAlso Me.Cells.Length = 2 Then
            ' The fields are empty when Initialize did not build the children, so they are taken
            ' from the cells, and the grid is given the window group.
            If m_primaryGrid Is Nothing Then
                'attempt to get the primary grid from the ADPs
                m_primaryGrid = CType(Me.Cells(0, 0), SunroomWallGridManager)
                m_primaryGrid.AssignedWindowGroup = wg
            End If
            If Me.m_topPost Is Nothing Then m_topPost = CType(Me.Cells(1, 0), SunroomPostManager)
            Select Case Me.WallType(wg)
                Case SunroomWallType.Gable_Rectangular, SunroomWallType.Rectangular, SunroomWallType.HalfRounded
                    ' Rectangular walls: the grid fills the height below the post, and the post
                    ' starts at the grid's top.
                    Me.m_primaryGrid.Height = Me.Height - Me.m_topPost.Height
                    Me.m_primaryGrid.Width = Me.Width
                    Me.m_primaryGrid.Recalculate()
                    Me.m_topPost.Width = Me.Width
                    Me.m_topPost.StartY = Me.m_primaryGrid.Height
                    Me.m_topPost.GenerateComponentsFromShape()
                    Me.m_topPost.Recalculate()
                Case SunroomWallType.RightTriangle, SunroomWallType.Trapazoid
                    ' The post's ShortSide is its thickness measured across the slope; dividing it
                    ' by the cosine of the roof angle gives its vertical thickness. For example,
                    ' Height 120, ShortSide 95, Width 100 and post ShortSide 4 give a slope of
                    ' 0.25, cos ≈ 0.970 and a thickness of ≈ 4.12. The grid then gets 115.88 and
                    ' 90.88, and the post gets a height of 29.12, starting at y 90.88.
                    Dim differencePostHeight As Double = Me.m_topPost.ShortSide / Math.Cos(Math.Atan((Me.Height - Me.ShortSide) / (Me.Width)))
                    Me.m_primaryGrid.Height = Me.Height - differencePostHeight
                    Me.m_primaryGrid.ShortSide = Me.ShortSide - differencePostHeight
                    Me.m_primaryGrid.Width = Me.Width
                    Me.m_primaryGrid.Recalculate()
                    Me.m_topPost.Height = Me.Height - Me.ShortSide + differencePostHeight
                    Me.m_topPost.ShortSide = differencePostHeight
                    Me.m_topPost.StartY = Me.ShortSide - differencePostHeight
                    Me.m_topPost.Width = Me.Width
                    Me.m_topPost.GenerateComponentsFromShape()
                    Me.m_topPost.Recalculate()
                Case SunroomWallType.IsocelesTriangle
                    ' Same as the one-slope case, except that the run is half the width, because
                    ' each slope of an isosceles wall covers half of it.
                    Dim differencePostHeight As Double = Me.m_topPost.ShortSide / Math.Cos(Math.Atan((Me.Height - Me.ShortSide) / (Me.Width / 2)))
                    Me.m_primaryGrid.Height = Me.Height - differencePostHeight
                    Me.m_primaryGrid.ShortSide = Me.ShortSide - differencePostHeight
                    Me.m_primaryGrid.Width = Me.Width
                    Me.m_primaryGrid.Recalculate()
                    Me.m_topPost.Height = Me.Height - Me.ShortSide + differencePostHeight
                    Me.m_topPost.ShortSide = differencePostHeight
                    Me.m_topPost.StartY = Me.ShortSide - differencePostHeight
                    Me.m_topPost.Width = Me.Width
                    Me.m_topPost.Recalculate()
            End Select
            ' Mulls are rebuilt only after every child has its final size, and then the dimensions
            ' are updated from the new layout.
            AddMullsToWindowGroup()
            SyncToAssigned()
        End If
    End Sub
    ''' <summary>
    ''' Empties the window group's mull list and the list of its first mull window group, then lets
    ''' the grid and the post add theirs, so repeated recalculations do not pile up mulls.
    ''' mullWindowGroups must have at least one entry.
    ''' </summary>
    Public Sub AddMullsToWindowGroup()
        Me.AssignedWindowGroup.mulls.Clear()
        Me.AssignedWindowGroup.mullWindowGroups(0).Mulls.Clear()
        If Me.m_primaryGrid IsNot Nothing Then
            m_primaryGrid.AddMullsToWindowGroup()
        End If
        If Me.m_topPost IsNot Nothing Then
            Me.m_topPost.AddMullsToWindowGroup(Me.AssignedWindowGroup)
        End If
    End Sub

End Class
