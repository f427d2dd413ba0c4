' Lays out the windows and mulls of a windowset on its grid, and writes the resulting sizes back
' into the windowset and window dimensions. The look-sync pass walks the grid row by row and
' pushes the measured overall width and height through UpdateWindowsetSize, which reruns the
' dimension-change and tip-to-tip logic. The stack and skywall sync routines are called once per
' window and share running X/Y cursors through ByRef arguments. Where a window's size is not kept,
' its size comes from GetWindowHeight or GetWidth. Shape-specific fill, dimension-change and
' mull-shaping work is found by reflection from the windowset shape name, and the Calc functions
' derive arch geometry from the overall frame dimensions.
Imports System.Math
Imports System.Reflection

Partial Public Class NonCS_DimensionLogic
    Inherits WeltaRia.VSAPKLibrary

    ''' <summary>
    ''' Applies a measured size to one overall dimension, then reruns the windowset's change logic
    ''' and bay sizing. Nothing happens unless the value is positive, both objects exist, and the
    ''' value differs from the current size by more than the dimension's tolerance. For example,
    ''' with a tolerance of 0.01, a value of 48.005 against a current size of 48 is ignored.
    ''' </summary>
    Private Sub UpdateWindowsetSize(ByVal sourceWindowset As AWindowset, ByVal dimension As Dimension, ByVal value As Single, ByVal windowsetSize As Single)
        If value > 0 AndAlso sourceWindowset IsNot Nothing AndAlso dimension IsNot Nothing AndAlso _
            value <> windowsetSize AndAlso Math.Abs(value - windowsetSize) > dimension.CompareValueTolerance Then

            ' The value is marked as user-answered before the change logic runs, so that logic
            ' sees the new value.
            dimension.SetValueAndAnsweredBy(value, AnsweredBy.User)

            'Call dimension change logic for the corresponding dimension on the window and windowset.
            BeforeWindowSetDimensionChangeLogic(dimension, dimension, sourceWindowset)
            ' The same dimension is passed as both the new and the old dimension, so the before,
            ' windowset and after steps all work from the value just set.
            sourceWindowset.DimensionChangeLogic(dimension, dimension)
            AfterWindowSetDimensionChangeLogic(dimension, dimension, sourceWindowset)

            'Recalculate sizes for bays.
            BeginTipToTipDimensionLogic(sourceWindowset)
            ' Bay sizes are recomputed last, after the windowset has reacted to the new overall
            ' size.
            StandardTipToTipDimensionLogic(sourceWindowset, SharedLibrary.GetTipToTipType(sourceWindowset.Dimensions))

        End If

    End Sub

    'Intended to synchronize windows to the windowset look of a cad3d windowset
    Private Sub SyncWindowToWindowsetLook(ByVal sourceWindowset As AWindowset)

        'Do nothing in the case widths and heights are not defined yet.
        If sourceWindowset.Width <= 0 Or sourceWindowset.Height <= 0 Then
            Return
        End If

        ' The map is keyed by row and then by column; a later window at the same cell overwrites
        ' an earlier one.
        Dim windowGridPositions As New Dictionary(Of Integer, Dictionary(Of Integer, AWindow))

        '-- Build up this dictionary so we immediately know which window is contained
        '   at a position on the grid.
        For Each window As AWindow In sourceWindowset.Windows
            For Each gridPosition As GridPosition In window.GridPositions
                If Not windowGridPositions.ContainsKey(gridPosition.Row) Then
                    windowGridPositions.Add(gridPosition.Row, New Dictionary(Of Integer, AWindow))
                End If
                windowGridPositions.Item(gridPosition.Row).Item(gridPosition.Column) = window
            Next
        Next

        'The variables below will represent all the relevant sizes and positions 
        'for all the windows and mulls in that wset. 

        Dim currentY As Single
        ' These locals hold the layout cursor. currentX is reset at the start of each row, and
        ' currentY moves down one row band at a time.
        Dim SizeX As Single
        Dim SizeY As Single
        Dim currentX As Single

        Dim currentWindow As AWindow
        Dim rowIndex As Integer
        Dim currentWindowRow As Integer
        Dim currentWindowSameRow As List(Of AWindow)
        Dim columnIndex As Integer
        Dim currentWindowAtGridPosition As AWindow
        ' Starts at Single.MinValue for each row so that the first window's bottom edge always
        ' replaces it.
        Dim newTopOfCurrentStack As Single 'This is for the tallest window and everything below it.
        Dim previousWindowOffset As Single
        Dim currentMullWidth As Single
        Dim currentWindowBelowMullHeight As Single
        Dim currentWindowBelowLeftoverHeight As Single

        currentX = sourceWindowset.StartX
        currentY = sourceWindowset.StartY

        ' Each pass lays out one grid row. Every window in the row starts at the same currentY,
        ' and the next row starts below the lowest bottom edge found in this row, including any
        ' mull under it.
        For rowIndex = 0 To sourceWindowset.WindowsGrid.NumberHigh - 1

            newTopOfCurrentStack = Single.MinValue
            currentWindowSameRow = New List(Of AWindow)

            For columnIndex = 0 To sourceWindowset.WindowsGrid.NumberWide - 1

                ' A window that spans several columns is returned for each cell it covers, so the
                ' Contains check keeps it once, in left-to-right order of its first column.
                currentWindowAtGridPosition = sourceWindowset.WindowsGrid.GetWindow(New GridPosition(rowIndex, columnIndex))

                If currentWindowAtGridPosition IsNot Nothing AndAlso Not currentWindowSameRow.Contains(currentWindowAtGridPosition) Then

                    currentWindowSameRow.Add(currentWindowAtGridPosition)

                End If

            Next

            ' currentX restarts for every row. After the loop it therefore holds the right edge of
            ' the last row only, and that value becomes the overall width.
            currentX = sourceWindowset.StartX

            For Each currentWindow In currentWindowSameRow

                currentWindow.StartX = currentX
                currentWindow.StartY = currentY

                ' The cursor moves past the window and then past its widest right mull. Example:
                ' windows 30 and 40 wide with a 2-wide mull between them end at StartX + 72.
                currentX += currentWindow.Width

                'This is to handle vertical mulls to the right of each window (except the last) in each row.
                If currentWindow IsNot currentWindowSameRow(currentWindowSameRow.Count - 1) Then

                    currentMullWidth = Single.MinValue

                    For Each rightMull As Mull In currentWindow.RightMulls

                        If rightMull.Width > currentMullWidth Then

                            currentMullWidth = rightMull.Width

                        End If

                        ' Every right mull of this window starts at the window's right edge,
                        ' whatever its own width.
                        rightMull.StartX = currentX

                    Next

                    ' The Single.MinValue start means a window with no right mulls adds nothing to
                    ' currentX.
                    If currentMullWidth > 0 Then

                        currentX += currentMullWidth

                    End If

                End If

                ' Bottom edge of this window. TopMulls are placed here and their tallest height is
                ' added, giving the point where the next row may start.
                currentWindowBelowMullHeight = currentY + currentWindow.Height

                currentWindowBelowLeftoverHeight = Single.MinValue

                ' Windows in the last row get no mull allowance, so the overall height ends at the
                ' bottom of the windows.
                If rowIndex <> sourceWindowset.WindowsGrid.NumberHigh - 1 Then

                    For Each bottomMull As Mull In currentWindow.TopMulls

                        If bottomMull.Height > currentWindowBelowLeftoverHeight Then

                            currentWindowBelowLeftoverHeight = bottomMull.Height

                        End If

                        bottomMull.StartY = currentWindowBelowMullHeight

                    Next

                End If

                If currentWindowBelowLeftoverHeight > 0 Then

                    currentWindowBelowMullHeight += currentWindowBelowLeftoverHeight

                End If

                If currentWindowBelowMullHeight > newTopOfCurrentStack Then

                    newTopOfCurrentStack = currentWindowBelowMullHeight

                End If

                ' Circle windows take their Frame Radius from the windowset's Overall Frame
                ' Radius, passing -1 as the second argument to GetDimensionValue.
                Select Case currentWindow.Shape

                    Case WindowTypes.CIRCLE

                        currentWindow.Dimensions.SetDimensionValue("Frame Radius", sourceWindowset.Dimensions.GetDimensionValue("Overall Frame Radius", -1))

                End Select

            Next

            currentY = newTopOfCurrentStack

        Next

        ' Measured extents relative to the windowset origin. Example: rows 50 and 30 tall with a
        ' 2-high mull between them give SizeY = 82.
        previousWindowOffset = currentX - sourceWindowset.StartX

        SizeY = currentY - sourceWindowset.StartY

        ' Each overall dimension is updated only when a positive extent was measured.
        ' UpdateWindowsetSize then skips it if the measured value matches the current size within
        ' tolerance.
        If previousWindowOffset > 0 Then

            UpdateWindowsetSize(sourceWindowset, sourceWindowset.Dimensions("Overall Frame Width"), previousWindowOffset, sourceWindowset.Width)

        End If

        If SizeY > 0 Then

            UpdateWindowsetSize(sourceWindowset, sourceWindowset.Dimensions("Overall Frame Height"), SizeY, sourceWindowset.Height)

        End If

    End Sub

    ''' <summary>
    ''' Advances the vertical cursor past one window in a stack. When the windowset grows or heights
    ''' are kept, the window's current height is used as is. Otherwise a height share is computed by
    ''' GetWindowHeight, written to the window's Frame Height as a user answer, and used to advance
    ''' the cursor. A non-positive height leaves the cursor unchanged.
    ''' </summary>
    Public Overridable Sub IncrementHeight_SyncStack(ByVal Sourcewindowset As AWindowset, ByVal KeepWindowHeights As Boolean, ByVal oWindow As AWindow, ByRef oCurrentStartY As Single)

        If Sourcewindowset.GrowSize Or KeepWindowHeights Then

            If oWindow.Height > 0 Then

                oCurrentStartY = oCurrentStartY + oWindow.Height

            End If

        Else

            ' GetWindowHeight takes the window's index in the windowset's Windows list, and uses
            ' it to index WindowsGrid.Windows.
            Dim dblWindowHeight As Single = GetWindowHeight(CType(Sourcewindowset, AWindowset), CType(Sourcewindowset, AWindowset).Windows.IndexOf(CType(oWindow, AWindow)))

            If dblWindowHeight > 0 Then

                oCurrentStartY = oCurrentStartY + dblWindowHeight

                oWindow.Dimensions("Frame Height").SetValueAndAnsweredBy(dblWindowHeight, AnsweredBy.User)


            End If

        End If

    End Sub

    ''' <summary>
    ''' Positions one window of a stacked windowset and moves the shared cursors for the next call.
    ''' Callers must pass the cursors from the previous window unchanged, and they must pass
    ''' OriginalWindowsetMulls as the windowset's real mull list, because this routine swaps that
    ''' list out temporarily. oTotalWindowsetHeight only grows here, raised by shaped right mulls.
    ''' </summary>
    Private Sub SyncWindowToWindowsetDimensions_Stack(ByVal SourceWindowSet As AWindowset, _
                                                      ByVal oWindow As AWindow, _
                                                      ByVal KeepWindowWidths As Boolean, _
                                                      ByVal KeepWindowHeights As Boolean, _
                                                      ByVal RowVertMulls As MullList, _
                                                      ByVal OriginalWindowsetMulls As MullList, _
                                                      ByRef oCurrentStartX As Single, _
                                                      ByRef oCurrentStartY As Single, _
                                                      ByRef oTotalWindowsetWidth As Single, _
                                                      ByRef oTotalWindowsetHeight As Single)


        Dim blnRightmostWindow As Boolean = False 'Variable was defaulted to false

        ' blnRightmostWindow is true when the window's first grid position lies in the last row.
        ' It decides below whether the X cursor moves.
        If oWindow.GridPositions(0).Row = (SourceWindowSet.WindowsGrid.NumberHigh - 1) Then

            blnRightmostWindow = True

        End If

        ' A window in row 0 starts a new column of the stack, so the Y cursor goes back to the
        ' windowset top.
        If oWindow.GridPositions.Item(0).Row = 0 Then

            oCurrentStartY = SourceWindowSet.StartY

        End If

        oWindow.StartX = oCurrentStartX

        oWindow.StartY = oCurrentStartY

        ' StartX and StartY must be assigned before this call, because it moves oCurrentStartY
        ' past this window.
        IncrementHeight_SyncStack(SourceWindowSet, KeepWindowHeights, oWindow, oCurrentStartY)

        Dim dblPreviousRowSpecificMullHeight As Single
        Dim dblPreviousMullOffset As Single

        If SourceWindowSet.GrowSize Or KeepWindowWidths Then

            If blnRightmostWindow Then

                oCurrentStartX = oCurrentStartX + oWindow.Width

            End If

        Else

            Dim IsOdd As Boolean = False

            If IsOdd Then

                If blnRightmostWindow Then
                    oCurrentStartX = oCurrentStartX + oWindow.Width
                End If

            Else

                ' GetWidth is run with the mull list replaced by just this row's vertical mulls,
                ' so the width it returns accounts only for those mulls.
                SourceWindowSet.mulls = New MullList()
                SourceWindowSet.mulls.AddRange(RowVertMulls)

                Dim dblWindowWidth As Single = SourceWindowSet.GetWidth(SourceWindowSet.Windows.IndexOf(CType(oWindow, AWindow)))

                If dblWindowWidth > 0 Then

                    If blnRightmostWindow Then
                        oCurrentStartX = oCurrentStartX + dblWindowWidth
                    End If

                    ' The computed width is stored on the window as a user answer, even when the X
                    ' cursor does not move.
                    oWindow.Dimensions("Frame Width").SetValueAndAnsweredBy(dblWindowWidth, AnsweredBy.User)

                End If

                ' The real mull list must be restored before the right-mull loop below, which
                ' checks membership against SourceWindowSet.mulls.
                SourceWindowSet.mulls = OriginalWindowsetMulls

            End If

        End If

        'move all horizontal mulls on tops of windows

        dblPreviousRowSpecificMullHeight = 0

        ' Each top mull is aligned to the first window below it. Its final StartY is that window's
        ' EndY, which replaces the earlier assignment to StartY.
        For Each oTopMull As Mull In oWindow.TopMulls

            oTopMull.StartX = oTopMull.BottomWindows.Item(0).StartX

            ' Only the last top mull's height is kept, and it is used as the gap before the next
            ' window in the stack.
            dblPreviousRowSpecificMullHeight = oTopMull.Height

            If oTopMull.GetShape() Is Nothing Then

                If WindowsetsShareVMulls(CType(SourceWindowSet, AWindowset)) = False Then
                    oTopMull.Width = oWindow.Width
                    oTopMull.StartY = SourceWindowSet.StartY
                End If

            End If

            oTopMull.StartY = oTopMull.BottomWindows.Item(0).EndY

        Next

        'This is fix 2170, where row mulls may not be accounted for properly.
        If oWindow.Height > 0 Then
            ' No gap is added after the last row, so the stack does not end on a mull.
            If oWindow.GridPositions.Item(0).Row + 1 < SourceWindowSet.NumberHigh Then

                oCurrentStartY = oCurrentStartY + dblPreviousRowSpecificMullHeight

            End If
        End If

        dblPreviousMullOffset = 0

        For Each oRightMull As Mull In oWindow.RightMulls

            ' Right mulls that are not in the windowset's own mull list are left untouched.
            If SourceWindowSet.mulls.Contains(oRightMull) Then

                oRightMull.StartX = oRightMull.LeftWindows.Item(0).EndX

                dblPreviousMullOffset = oRightMull.Width

                If oRightMull.GetShape() Is Nothing Then

                    If WindowsetsShareVMulls(CType(SourceWindowSet, AWindowset)) = False Then
                        oRightMull.Height = oWindow.Height
                        oRightMull.StartY = SourceWindowSet.StartY
                    End If

                End If

                ' When vertical mulls are shared between windowsets, the part of the mull above
                ' this windowset's top is subtracted. Example: windowset StartY 10, mull StartY 4
                ' and height 50 give 50 - 6 = 44.
                Dim dblTempHeight As Single = oRightMull.Height
                If WindowsetsShareVMulls(CType(SourceWindowSet, AWindowset)) Then
                    Dim Temp As Single = SourceWindowSet.StartY - oRightMull.StartY
                    dblTempHeight -= Temp
                End If

                Select Case (SourceWindowSet.Shape)
                    Case WindowTypes.FREEFORM
                    Case Else
                        ' Freeform windowsets never raise the total height here. For other shapes,
                        ' only shaped mulls count.
                        If dblTempHeight > oTotalWindowsetHeight AndAlso oRightMull.GetShape() IsNot Nothing Then
                            oTotalWindowsetHeight = dblTempHeight
                        End If
                End Select

            End If

        Next

        'This is fix 2170, where column mulls may not be accounted for properly.
        If oWindow.Width > 0 Then
            ' The widest-column check uses the first grid position's column, so a window in the
            ' last column adds no trailing mull width.
            If oWindow.GridPositions.Item(0).Column + 1 < SourceWindowSet.NumberWide Then

                If blnRightmostWindow Then
                    oCurrentStartX = oCurrentStartX + dblPreviousMullOffset
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Skywall variant of the per-window sync. Here blnRightmostWindow means the last grid column.
    ''' X advances after every window and resets at column 0, and Y advances only once per row,
    ''' after the rightmost window. Shape checks use PathName rather than GetShape.
    ''' </summary>
    Private Sub SyncWindowToWindowsetDimensions_Skywall(ByVal SourceWindowSet As AWindowset, _
                                                      ByVal oWindow As AWindow, _
                                                      ByVal KeepWindowWidths As Boolean, _
                                                      ByVal RowVertMulls As MullList, _
                                                      ByVal OriginalWindowsetMulls As MullList, _
                                                      ByRef oCurrentStartX As Single, _
                                                      ByRef oCurrentStartY As Single, _
                                                      ByRef oTotalWindowsetHeight As Single)


        Dim blnRightmostWindow As Boolean = (oWindow.GridPositions.Item(0).Column = (SourceWindowSet.WindowsGrid.NumberWide) - 1)

        If oWindow.GridPositions.Item(0).Row = 0 Then
            oCurrentStartY = SourceWindowSet.StartY
        End If

        If oWindow.GridPositions.Item(0).Column = 0 Then
            oCurrentStartX = SourceWindowSet.StartX
        End If

        oWindow.StartX = oCurrentStartX

        oWindow.StartY = oCurrentStartY

        ' Y moves past the row only after its last window, so every window in the row shares the
        ' same StartY.
        If blnRightmostWindow AndAlso oWindow.Height > 0 Then
            oCurrentStartY = oCurrentStartY + oWindow.Height
        End If

        Dim dblPreviousRowSpecificMullHeight As Single
        Dim dblPreviousMullOffset As Single

        ' Unlike the stack routine, X advances for every window, whether or not its width is kept.
        If SourceWindowSet.GrowSize Or KeepWindowWidths Then
            oCurrentStartX += oWindow.Width
        Else

            Dim IsOdd As Boolean = False

            SourceWindowSet.mulls = New MullList()

            ' A transom sees the row's vertical mulls only when the windowset has more than one
            ' transom. Otherwise GetWidth runs against an empty mull list for it.
            If (oWindow.WindowLocation = StandardWindowLocations.TRANSOM AndAlso SkywallUnit.TransomCount(SourceWindowSet) > 1) OrElse oWindow.WindowLocation <> StandardWindowLocations.TRANSOM Then
                SourceWindowSet.mulls.AddRange(RowVertMulls)
            End If

            Dim dblWindowWidth As Single = SourceWindowSet.GetWidth(SourceWindowSet.Windows.IndexOf(CType(oWindow, AWindow)))

            If dblWindowWidth > 0 Then

                oCurrentStartX = oCurrentStartX + dblWindowWidth

                oWindow.Dimensions("Frame Width").SetValueAndAnsweredBy(dblWindowWidth, AnsweredBy.User)

            End If

            ' The original mull list is restored before the right-mull loop, which tests
            ' membership against it.
            SourceWindowSet.mulls = OriginalWindowsetMulls

        End If

        'move all horizontal mulls on tops of windows
        dblPreviousRowSpecificMullHeight = 0

        For Each oTopMull As Mull In oWindow.TopMulls

            oTopMull.StartX = CType(oTopMull.BottomWindows.Item(0), AWindow).StartX

            dblPreviousRowSpecificMullHeight = oTopMull.Height

            If oTopMull.PathName Is Nothing Then

                If WindowsetsShareVMulls(CType(SourceWindowSet, AWindowset)) = False Then
                    oTopMull.Width = oWindow.Width
                    oTopMull.StartY = SourceWindowSet.StartY
                End If

            End If

            oTopMull.StartY = CType(oTopMull.BottomWindows.Item(0), AWindow).EndY

        Next

        If oWindow.Height > 0 Then

            ' The top-mull gap is added once per row, after the rightmost window and before any
            ' row below it.
            If blnRightmostWindow AndAlso oWindow.GridPositions.Item(0).Row + 1 < SourceWindowSet.NumberHigh Then
                oCurrentStartY = oCurrentStartY + dblPreviousRowSpecificMullHeight
            End If

        End If

        dblPreviousMullOffset = 0

        For Each oRightMull As Mull In oWindow.RightMulls

            If SourceWindowSet.mulls.Contains(oRightMull) Then

                oRightMull.StartX = CType(oRightMull.LeftWindows.Item(0), AWindow).EndX

                dblPreviousMullOffset = oRightMull.Width

                If oRightMull.PathName Is Nothing Then

                    If WindowsetsShareVMulls(CType(SourceWindowSet, AWindowset)) = False Then
                        oRightMull.Height = oWindow.Height
                        oRightMull.StartY = SourceWindowSet.StartY
                    End If

                End If

                Dim dblTempHeight As Single = oRightMull.Height
                ' For shared vertical mulls, the portion above the windowset top is removed before
                ' comparing against the running total height.
                If WindowsetsShareVMulls(CType(SourceWindowSet, AWindowset)) Then
                    Dim Temp As Single = SourceWindowSet.StartY - oRightMull.StartY
                    dblTempHeight -= Temp
                End If

                Select Case (SourceWindowSet.Shape)
                    Case WindowTypes.FREEFORM
                    Case Else
                        If dblTempHeight > oTotalWindowsetHeight AndAlso oRightMull.PathName IsNot Nothing Then
                            oTotalWindowsetHeight = dblTempHeight
                        End If
                End Select

            End If

        Next

        If oWindow.Width > 0 Then

            ' The right-mull offset is applied only after the rightmost window when more columns
            ' exist. X is reset at the next column 0 anyway.
            If blnRightmostWindow AndAlso oWindow.GridPositions.Item(0).Column + 1 < SourceWindowSet.NumberWide Then
                oCurrentStartX = oCurrentStartX + dblPreviousMullOffset
            End If

        End If

    End Sub

    ''' <summary>
    ''' Returns the height share for one window within its column. A sticky window keeps its own
    ''' height. Otherwise the windowset height, minus sticky heights and (for skywall) horizontal
    ''' mull sizes, is split evenly among the non-sticky windows in the column. Example: height 100,
    ''' one sticky window of 30, one 2-high mull and two non-sticky windows give (100 - 2 - 30) / 2
    ''' = 34.
    ''' </summary>
    Private Function GetWindowHeight(ByVal SourceWindowSet As AWindowset, ByVal UnitNumber As Integer) As Single

        'The only two variables needed are: 
        'Number of windows in a column 
        'The sum of widths of stickywindows in that column. 

        Dim IntWindowsInThisLevel As Integer = 0
        Dim HeightLeftOver As Single = 0
        Dim SumOfMullHeights As Single = 0
        Dim SumOfStickyHeights As Single = 0
        Dim oWindowHeight As Single = 0
        Dim oCurrentWindow As AWindow
        ' Large start values so that the first grid position always wins. The column kept is the
        ' one paired with the window's smallest row.
        Dim intEdgePosition As Integer = 99999999
        Dim intColumnEdgePosition As Integer = 99999999

        Dim columnMulls As MullList = New MullList
        Dim WindowInThisLevel As Boolean = False

        oCurrentWindow = SourceWindowSet.WindowsGrid.Windows.Item(UnitNumber)

        For Each currentPosition As GridPosition In oCurrentWindow.GridPositions

            If currentPosition.Row < intEdgePosition Then

                intEdgePosition = currentPosition.Row

                intColumnEdgePosition = currentPosition.Column

            End If

        Next

        If oCurrentWindow.StickyHeight = True Then

            'Return max height.
            oWindowHeight = oCurrentWindow.Height

        Else

            ' Every window that touches the column is counted, including the target window itself,
            ' and its top and bottom mulls are collected.
            For Each Window As AWindow In SourceWindowSet.WindowsGrid.Windows

                WindowInThisLevel = False

                For Each position As GridPosition In Window.GridPositions
                    If position.Column = intColumnEdgePosition Then
                        WindowInThisLevel = True
                    End If
                Next

                If WindowInThisLevel = True Then

                    ' A mull shared by two windows in the column is added twice, but each mull in
                    ' the windowset list below is still summed only once.
                    columnMulls.AddRange(Window.TopMulls)
                    columnMulls.AddRange(Window.BottomMulls)

                    If Window.StickyHeight = False Then

                        IntWindowsInThisLevel += 1

                    Else

                        SumOfStickyHeights += Window.Height

                    End If

                End If

            Next

            ' Only skywall configurations subtract mull heights. Other configurations split the
            ' height with a mull sum of 0.
            If SourceWindowSet.ProductConfiguration = ProductConfigurations.SKYWALL Then

                Dim MullsCorrectList As MullList = New MullList()

                ' An empty windowset mull list falls back to the parent group's mulls when the
                ' group keeps windowset mulls.
                If SourceWindowSet.mulls.Count <= 0 AndAlso SourceWindowSet.ParentWindowGroup IsNot Nothing AndAlso _
                    SourceWindowSet.ParentWindowGroup.WSMullsInWindowGroup = True Then

                    MullsCorrectList = SourceWindowSet.ParentWindowGroup.mulls

                Else

                    MullsCorrectList = SourceWindowSet.mulls

                End If

                For Each oMull As Mull In MullsCorrectList

                    If oMull.MullOrientation = MullOrientations.HORIZONTAL Then

                        If columnMulls.Contains(oMull) OrElse columnMulls.Contains(oMull) Then

                            ' A mull's current answer, when present, takes priority over its
                            ' stored Value.
                            If oMull.CurrentAnswer IsNot Nothing Then

                                SumOfMullHeights += oMull.CurrentAnswer.FloatValue

                            Else

                                SumOfMullHeights += oMull.Value

                            End If

                        End If

                    End If

                Next

            End If

            HeightLeftOver = SourceWindowSet.Height - SumOfMullHeights - SumOfStickyHeights

            oWindowHeight = HeightLeftOver / IntWindowsInThisLevel

        End If

        Return oWindowHeight

    End Function

    ''' <summary>
    ''' Clamps negative radius-related window dimensions, then calls the public method named "Fill"
    ''' plus the shape name on the runtime type, and finally runs mull shaping. A shape with no
    ''' matching method is silently skipped.
    ''' </summary>
    Public Sub StandardGeometricFillWindowsLogic( _
    ByVal windowset As AWindowset)

        Dim WindowsetShape As WindowTypes = GetWindowsetShape(windowset)

        'This code puts in to check the Overall Frame Radisu Point Offset
        'dimension in a situation where it is inadvertantly in the negative value
        ValidateFrameRadiusPointDimension(windowset)

        Dim args(0) As Object
        args(0) = CType(windowset, Object)
        ' Type.GetMethod by name alone looks up public methods, so shape handlers must be public.
        ' An overloaded name would make the lookup throw.
        Dim currentMethod As MethodInfo = Me.GetType().GetMethod("Fill" & WindowsetShape.ToString)
        If Not IsNothing(currentMethod) Then currentMethod.Invoke(Me, args)  'Implementation different for each V

        StandardGeometricMullShapingLogic(windowset)

    End Sub

    ''' <summary>
    ''' Dispatches a dimension change by reflection to the public method named
    ''' "DimensionChangeLogic" plus the shape name, passing the new dimension, the old dimension and
    ''' the windowset in that order.
    ''' </summary>
    Public Sub StandardGeometricDimensionChangeLogic(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset)

        Dim WindowsetShape As WindowTypes = GetWindowsetShape(windowset)

        Dim args(2) As Object

        args(0) = CType(NewDimension, Object)
        args(1) = CType(OldDimension, Object)
        args(2) = CType(windowset, Object)

        Dim currentMethod As MethodInfo = Me.GetType().GetMethod("DimensionChangeLogic" & WindowsetShape.ToString)
        If Not IsNothing(currentMethod) Then currentMethod.Invoke(Me, args)

    End Sub

    ''' <summary>
    ''' Dispatches to the public method named "MullShaping" plus the shape name, and does nothing
    ''' when no such method exists.
    ''' </summary>
    Public Sub StandardGeometricMullShapingLogic(ByVal windowset As AWindowset)

        Dim WindowsetShape As WindowTypes = GetWindowsetShape(windowset)

        Dim args(0) As Object
        args(0) = CType(windowset, Object)
        Dim currentMethod As MethodInfo = Me.GetType().GetMethod("MullShaping" & WindowsetShape.ToString)
        If Not IsNothing(currentMethod) Then currentMethod.Invoke(Me, args)

    End Sub

    ''' <summary>
    ''' The dispatch key for all three reflection calls. Overriding it lets a derived class route a
    ''' windowset to another shape's handlers.
    ''' </summary>
    Public Overridable Function GetWindowsetShape(ByVal windowset As AWindowset) As WindowTypes

        Return windowset.Shape

    End Function

    ''' <summary>
    ''' Resets negative values to 0 as user answers on each window: always for Frame Radius Point
    ''' Offset, and for Frame Short Side only when that dimension is hidden.
    ''' </summary>
    Private Sub ValidateFrameRadiusPointDimension(ByVal Windowset As AWindowset)

        Dim FrameRadiusPointDimension As Dimension

        For Each swindow As AWindow In Windowset.Windows

            FrameRadiusPointDimension = swindow.Dimensions("Frame Radius Point Offset")

            If FrameRadiusPointDimension IsNot Nothing AndAlso FrameRadiusPointDimension.Value < 0 Then

                FrameRadiusPointDimension.SetValueAndAnsweredBy(0, AnsweredBy.User)

            End If

            FrameRadiusPointDimension = swindow.Dimensions("Frame Short Side")

            If FrameRadiusPointDimension IsNot Nothing AndAlso FrameRadiusPointDimension.Value < 0 AndAlso _
                FrameRadiusPointDimension.Visible = False Then

                FrameRadiusPointDimension.SetValueAndAnsweredBy(0, AnsweredBy.User)

            End If

        Next

    End Sub


    ''' <summary>
    ''' Arch rise plus short side for a trapezoid, and the rise alone for a pentagon. The rise is R
    ''' - sqrt(R² - (W/2)²). Example: R 50 and W 60 give 50 - 40 = 10, and with a short side of 20
    ''' the trapezoid result is 30. All other shapes return 0.
    ''' </summary>
    Private Function CalcHeight(ByVal windowset As AWindowset) As Single
        'If Frame Width Is Changed. Height increased.
        Dim dblReturnValue As Single
        Dim dblOverallFrameRadius As Single
        Dim dblOverallFrameWidth As Single
        Dim dblOverallFrameShortSide As Single

        ' A missing dimension leaves its local at 0.
        If Not IsNothing(windowset.Dimensions("Overall Frame Width")) Then
            dblOverallFrameWidth = windowset.Dimensions("Overall Frame Width").Value
        End If

        If Not IsNothing(windowset.Dimensions("Overall Frame Short Side")) Then
            dblOverallFrameShortSide = windowset.Dimensions("Overall Frame Short Side").Value
        End If

        If Not IsNothing(windowset.Dimensions("Overall Frame Radius")) Then
            dblOverallFrameRadius = windowset.Dimensions("Overall Frame Radius").Value
        End If

        ' =B4-SQRT(B4^2-(B3/2)^2)+J4

        Select Case windowset.Shape
            Case WindowTypes.TRAPEZOID
                dblReturnValue = CSng(dblOverallFrameRadius - Math.Sqrt(dblOverallFrameRadius ^ 2 - (dblOverallFrameWidth / 2) ^ 2) + 0 + dblOverallFrameShortSide)
            Case WindowTypes.PENTAGON
                dblReturnValue = CSng(dblOverallFrameRadius - Math.Sqrt(dblOverallFrameRadius ^ 2 - (dblOverallFrameWidth / 2) ^ 2))
            Case WindowTypes.ROUNDTOP
                dblReturnValue = 0
            Case Else
                dblReturnValue = 0
        End Select

        Return dblReturnValue

    End Function

    ''' <summary>
    ''' Derives a frame radius from the overall dimensions according to the shape. Shapes not listed
    ''' fall through with a result of 0.
    ''' </summary>
    Private Function CalcRadius(ByVal windowset As AWindowset) As Single

        Dim dblReturnValue As Single
        Dim Temp1 As Single
        Dim dblOverallFrameWidth As Single
        Dim dblOverallFrameHeight As Single
        Dim dblOverallFrameShortSide As Single

        If Not IsNothing(windowset.Dimensions("Overall Frame Width")) Then
            dblOverallFrameWidth = windowset.Dimensions("Overall Frame Width").Value
        End If

        If Not IsNothing(windowset.Dimensions("Overall Frame Height")) Then
            dblOverallFrameHeight = windowset.Dimensions("Overall Frame Height").Value
        End If

        If Not IsNothing(windowset.Dimensions("Overall Frame Short Side")) Then
            dblOverallFrameShortSide = windowset.Dimensions("Overall Frame Short Side").Value
        End If

        Select Case windowset.Shape

            Case WindowTypes.TRAPEZOID
                ' Radius from chord W and rise h = Height - Short Side: (W² + 4h²) / (8h).
                ' Example: W 60, h 10 give 4000 / 80 = 50.
                dblReturnValue = CSng(dblOverallFrameWidth ^ 2 + 4 * (dblOverallFrameHeight - dblOverallFrameShortSide) ^ 2) / (8 * (dblOverallFrameHeight - dblOverallFrameShortSide))

            Case WindowTypes.PENTAGON
                ' Example: W 60 and H 30 give atan(1) = 45°, doubled to 90°, so 30 / sin 90° = 30.
                dblReturnValue = CSng(windowset.Dimensions("Overall Frame Width").Value / 2 / Math.Sin(2 * Atan(windowset.Dimensions("Overall Frame Height").Value / (windowset.Dimensions("Overall Frame Width").Value / 2))))

            Case WindowTypes.CATHEDRAL
                ' Cathedral uses the windowset's Width and Height properties rather than the
                ' dimensions read above.
                dblOverallFrameWidth = windowset.Width
                dblOverallFrameHeight = windowset.Height

                ' Tall case example: W 60, H 40 give (900 + 1600) / 60 ≈ 41.67. Short case
                ' example: W 60, H 20 give 1300 / 40 = 32.5, plus 20% = 39.
                If dblOverallFrameHeight > dblOverallFrameWidth / 2 Then
                    Temp1 = CSng((((dblOverallFrameWidth / 2) ^ 2) + (dblOverallFrameHeight ^ 2)) / dblOverallFrameWidth)
                Else
                    Temp1 = CSng((((dblOverallFrameHeight) ^ 2) + ((dblOverallFrameWidth / 2) ^ 2)) / (dblOverallFrameHeight * 2))
                    Temp1 += (Temp1 * 0.2F)
                End If

                dblReturnValue = Temp1

            Case WindowTypes.CIRCLE_PIE

                dblOverallFrameWidth = windowset.Width
                dblOverallFrameHeight = windowset.Height - windowset.Dimensions("Overall Frame Short Side").Value

                ' When the rise is at least half the width, the result equals ((W/2)² + h²) / W.
                ' Example: W 60, h 40 give 50 / 2 / 0.6 ≈ 41.67. Otherwise the radius is three
                ' quarters of the width, for example 45 for W 60.
                If (dblOverallFrameWidth / 2) <= dblOverallFrameHeight Then

                    Temp1 = CSng(Math.Sqrt((windowset.Dimensions("Overall Frame Width").Value / 2) ^ 2 + (windowset.Dimensions("Overall Frame Height").Value - windowset.Dimensions("Overall Frame Short Side").Value) ^ 2) / 2 / Math.Cos(Math.Atan((windowset.Dimensions("Overall Frame Height").Value - windowset.Dimensions("Overall Frame Short Side").Value) / (windowset.Dimensions("Overall Frame Width").Value / 2))))

                Else

                    Temp1 = CSng(dblOverallFrameWidth * 3 / 4)

                End If

                dblReturnValue = Temp1
            Case WindowTypes.ARCH
                ' The larger of the two sizes is divided into: W 30, H 40 swap to give (900 +
                ' 1600) / 80 = 31.25. Either size at 0 or below returns 0.
                If dblOverallFrameWidth > 0 And dblOverallFrameHeight > 0 Then
                    If dblOverallFrameWidth < dblOverallFrameHeight Then
                        Dim temp As Single
                        temp = dblOverallFrameHeight
                        dblOverallFrameHeight = dblOverallFrameWidth
                        dblOverallFrameWidth = temp

                    End If
                    dblReturnValue = CSng(((dblOverallFrameHeight ^ 2) + CSng(0) + (dblOverallFrameWidth ^ 2)) / (2 * dblOverallFrameWidth))
                Else
                    dblReturnValue = 0
                End If

            Case WindowTypes.QUARTERCIRCLE, WindowTypes.HALFCIRCLE, WindowTypes.OCTAGON, WindowTypes.EYEBROWARCH, WindowTypes.ROUNDTOP, WindowTypes.POLYGONAL

                dblReturnValue = 0

        End Select

        Return dblReturnValue

    End Function

    ''' <summary>
    ''' Side height below the arch: sqrt(R² - (W/2)²) + (H - R). Example: R 50, W 60, H 30 give 40 -
    ''' 20 = 20. Shapes other than trapezoid and roundtop return 0.
    ''' </summary>
    Private Function CalcSide(ByVal windowset As AWindowset) As Single

        Dim dblReturnValue As Single
        Dim dblOverallFrameWidth As Single
        Dim dblOverallFrameHeight As Single
        Dim dblOverallFrameRadius As Single

        If Not IsNothing(windowset.Dimensions("Overall Frame Width")) Then
            dblOverallFrameWidth = windowset.Dimensions("Overall Frame Width").Value
        End If

        If Not IsNothing(windowset.Dimensions("Overall Frame Height")) Then
            dblOverallFrameHeight = windowset.Dimensions("Overall Frame Height").Value
        End If

        If Not IsNothing(windowset.Dimensions("Overall Frame Radius")) Then
            dblOverallFrameRadius = windowset.Dimensions("Overall Frame Radius").Value
        End If


        Select Case windowset.Shape

            Case WindowTypes.TRAPEZOID

                dblReturnValue = CSng(Math.Sqrt((dblOverallFrameRadius) ^ 2 - (dblOverallFrameWidth / 2) ^ 2) + (dblOverallFrameHeight - dblOverallFrameRadius))

            Case WindowTypes.ROUNDTOP
                ' ROUNDTOP uses half the width under the square root, as TRAPEZOID does.
                dblReturnValue = CSng(Math.Sqrt(dblOverallFrameRadius ^ 2 - (dblOverallFrameWidth / 2) ^ 2) - (dblOverallFrameRadius - dblOverallFrameHeight))

            Case Else
                dblReturnValue = 0

        End Select

        Return dblReturnValue

    End Function

    ''' <summary>
    ''' Orders the inputs so that Temp2 is the smaller, then returns (small² + large²) / (2 ×
    ''' small). Example: 30 and 40 give 2500 / 60 ≈ 41.67. A non-positive input returns 0.
    ''' </summary>
    Private Function CalcMinRadius(ByVal Temp1 As Single, ByVal Temp2 As Single) As Single
        Dim Temp3 As Single
        Dim dblReturnValue As Single
        If Temp1 > 0 And Temp2 > 0 Then
            If Temp1 < Temp2 Then
                Temp3 = Temp2
                Temp2 = Temp1
                Temp1 = Temp3
            End If
            dblReturnValue = CSng((Temp2 ^ 2 + CSng(0) + Temp1 ^ 2) / (2 * Temp2))
        Else
            dblReturnValue = 0
        End If

        Return dblReturnValue

    End Function

    Public Overridable Function GetRadiusfromWidth(ByVal windowset As AWindowset, ByVal ShapePortion As String) As Single


        Dim ReturnAnswer As Single = 0
        Dim Temp As Single

        Select Case ShapePortion

            Case "Quarter"

            Case Else


                Temp = windowset.Width

        End Select

        Return ReturnAnswer

    End Function


End Class
