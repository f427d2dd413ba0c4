' Lays out a rectangle as a grid of cell objects, one GridItemParametric per row and column, each
' sized by a per-row and per-column share of the layout's Width and Height. Changing a count
' rebuilds the cell array with even shares, reusing cells that still fit and disposing the rest.
' Setting one row or column share marks that row or column as held, and the recalculate methods
' then split the remaining height or width evenly among the unheld ones and reposition every cell.
' Hold flags live on the cells, so the fixed-index helpers and the recalculations find the held
' set by scanning the cells each time. Drawing and recalculation run the base class first and then
' pass through to the cells and their child items.
Option Explicit On
Option Strict On

Imports WeltaRia.PKLibrary.ADPManager

Public Class GridLayoutParametric
    Inherits AContainerParametric

    ''' <summary>
    ''' Indexed zero-based as (row, column), while the cells themselves carry one-based Row and
    ''' Column numbers.
    ''' </summary>
    Private oGridItems(,) As GridItemParametric
    Private iRowCount As Integer = 1
    Private iColumnCount As Integer = 1
    ''' <summary>
    ''' Fraction of Height for each row, zero-based; RegenerateGridItems resets every entry to
    ''' 1/RowCount, and RecalculateRowProportions keeps held rows' values and splits the rest.
    ''' </summary>
    Private oRowProportions() As Double
    ''' <summary>
    ''' Same scheme as the row shares, applied to Width across columns.
    ''' </summary>
    Private oColumnProportions() As Double
    Private oSizingOption As SizingOptions = SizingOptions.ResizeSiblings
    Private bDrawGridItems As Boolean = True

    ''' <summary>
    ''' Starts as a 1-by-1 grid: one rectangular cell with a share of 1 in each direction, covering
    ''' the whole layout.
    ''' </summary>
    Public Sub New()

        Me.RegenerateGridItems()

    End Sub

    Public Overrides Sub Dispose()

        MyBase.Dispose()

        ' Each slot is cleared after its cell is disposed, so the array keeps no disposed cells.
        If Not IsNothing(Me.oGridItems) Then
            For r As Integer = 0 To UBound(Me.oGridItems, 1)
                For c As Integer = 0 To UBound(Me.oGridItems, 2)
                    If Me.oGridItems(r, c) IsNot Nothing Then
                        DirectCast(Me.oGridItems(r, c), ContainerParametric).Dispose()
                        Me.oGridItems(r, c) = Nothing
                    End If
                Next
            Next
        End If

    End Sub

    ''' <summary>
    ''' True if this layout is considered a container parmaetric which can contain child ADPs.
    ''' </summary>
    Overrides ReadOnly Property IsContainerParametric() As Boolean
        Get
            Return True
        End Get
    End Property

    Overrides ReadOnly Property ContainerType() As ContainerParametricTypes
        Get
            Return ContainerParametricTypes.GridLayout
        End Get
    End Property

    Property RowCount() As Integer
        Get
            Return iRowCount
        End Get
        Set(ByVal value As Integer)

            ' A value of zero or less is stored, but RegenerateGridItems then leaves the cell and
            ' share arrays at their old sizes. Any count change resets all shares to even values,
            ' while reused cells keep their hold flags.
            iRowCount = value
            Me.RegenerateGridItems()
            Me.OnPropertyChanged("RowCount")

        End Set
    End Property

    Property ColumnCount() As Integer
        Get
            Return iColumnCount
        End Get
        Set(ByVal value As Integer)

            iColumnCount = value
            Me.RegenerateGridItems()
            Me.OnPropertyChanged("ColumnCount")

        End Set
    End Property

    Property SizingOption() As SizingOptions
        Get
            Return oSizingOption
        End Get
        Set(ByVal value As SizingOptions)

            oSizingOption = value
            Me.OnPropertyChanged("SizingOption")

        End Set
    End Property

    Property DrawGridItems() As Boolean
        Get
            Return bDrawGridItems
        End Get
        Set(ByVal value As Boolean)

            bDrawGridItems = value
            Me.OnPropertyChanged("DrawGridItems")

        End Set
    End Property

    ReadOnly Property RowProportions() As Double()
        Get
            Return oRowProportions
        End Get
    End Property

    ReadOnly Property ColumnProportions() As Double()
        Get
            Return oColumnProportions
        End Get
    End Property

    ReadOnly Property CalculableWidth() As Double
        Get
            Dim oResult As Double = Me.Width
            Dim oFixedIndex As Integer
            ' Fixed indices are one-based, hence the minus one. Example: Width 300, shares 0.5,
            ' 0.25, 0.25 with column 1 held gives 300 - 150 = 150.
            For Each oFixedIndex In Me.GetFixedColumnIndicies
                oResult -= (Me.Width * Me.ColumnProportions(oFixedIndex - 1))
            Next

            Return oResult
        End Get
    End Property

    ReadOnly Property CalculableHeight() As Double
        Get
            Dim oResult As Double = Me.Height
            Dim oFixedIndex As Integer
            For Each oFixedIndex In Me.GetFixedRowIndicies
                oResult -= (Me.Height * Me.RowProportions(oFixedIndex - 1))
            Next

            Return oResult
        End Get
    End Property

    ReadOnly Property UnfixedColumnProportionCount() As Integer
        Get
            ' Zero when every column has a held cell.
            Return ColumnProportions.Length - GetFixedColumnIndicies.Length
        End Get
    End Property

    ReadOnly Property UnfixedRowProportionCount() As Integer
        Get
            Return RowProportions.Length - GetFixedRowIndicies.Length
        End Get
    End Property

    ReadOnly Property GridItems() As GridItemParametric(,)
        Get
            Return oGridItems
        End Get
    End Property

    ''' <summary>
    ''' Returns the one-based numbers of columns, in ascending order, in which at least one cell has
    ''' HoldWidth; a single held cell fixes its whole column.
    ''' </summary>
    Function GetFixedColumnIndicies() As Integer()
        Dim oResult As New List(Of Integer)
        For iColumnIndex As Integer = 1 To Me.ColumnCount
            Dim bHoldsWidth As Boolean = False
            For iRowIndex As Integer = 1 To Me.RowCount
                Dim oGridItem As GridItemParametric = Me.GridItems(iRowIndex - 1, iColumnIndex - 1)
                If oGridItem.HoldWidth = True Then
                    bHoldsWidth = True
                End If
            Next
            If bHoldsWidth Then
                oResult.Add(iColumnIndex)
            End If
        Next
        Return oResult.ToArray
    End Function

    ''' <summary>
    ''' Row counterpart of GetFixedColumnIndicies, keyed on HoldHeight.
    ''' </summary>
    Function GetFixedRowIndicies() As Integer()
        Dim oResult As New List(Of Integer)
        For iRowIndex As Integer = 1 To Me.RowCount
            Dim bHoldsHeight As Boolean = False
            For iColumnIndex As Integer = 1 To Me.ColumnCount
                Dim oGridItem As GridItemParametric = Me.GridItems(iRowIndex - 1, iColumnIndex - 1)
                If oGridItem.HoldHeight = True Then
                    bHoldsHeight = True
                End If
            Next
            If bHoldsHeight Then
                oResult.Add(iRowIndex)
            End If
        Next
        Return oResult.ToArray
    End Function

    ''' <summary>
    ''' Regenerates the grid item based on the current row/column count.
    ''' </summary>
    Private Sub RegenerateGridItems()

        ' With a non-positive count nothing is rebuilt, so the arrays keep their previous sizes.
        If Me.RowCount > 0 And Me.ColumnCount > 0 Then
            Dim oPrevGridItems(,) As GridItemParametric = Nothing
            If Not IsNothing(Me.oGridItems) Then
                oPrevGridItems = New GridItemParametric(UBound(Me.oGridItems, 1), UBound(Me.oGridItems, 2)) {}
                For r As Integer = 0 To UBound(Me.oGridItems, 1)
                    For c As Integer = 0 To UBound(Me.oGridItems, 2)
                        oPrevGridItems(r, c) = Me.oGridItems(r, c)
                    Next
                Next
            End If

            ' ReDim without Preserve replaces the array with an empty one, so the old cells
            ' are saved above first. Existing cells in the overlapping rows and columns are
            ' reused and keep their Hold flags. Every cell is laid out from the even shares.
            ReDim oGridItems(RowCount - 1, ColumnCount - 1)
            ReDim oRowProportions(RowCount - 1)
            ReDim oColumnProportions(ColumnCount - 1)

            ' Every row gets an equal share, so four rows get 0.25 each; earlier custom shares are
            ' discarded here.
            For iIndex As Integer = 0 To UBound(oRowProportions)
                oRowProportions(iIndex) = 1 / RowCount
            Next

            For iColumnIndex As Integer = 0 To UBound(oColumnProportions)
                oColumnProportions(iColumnIndex) = 1 / ColumnCount
            Next

            For r As Integer = 0 To UBound(oGridItems, 1)
                For c As Integer = 0 To UBound(oGridItems, 2)
                    Dim oGridItem As GridItemParametric
                    ' A cell is reused only when its position lies inside the old grid. Only new
                    ' cells get Row, Column and shape set; reused cells keep theirs, which still
                    ' match because a position's indices do not change.
                    If Not IsNothing(oPrevGridItems) AndAlso _
                        (r <= UBound(oPrevGridItems, 1) And c <= UBound(oPrevGridItems, 2)) Then
                        oGridItem = oPrevGridItems(r, c)
                    Else
                        oGridItem = New GridItemParametric(Me)
                        oGridItem.Row = r + 1
                        oGridItem.Column = c + 1
                        oGridItem.Shape = ExtendedShapes.Rectangle
                    End If
                    ' Each cell starts at the layout origin plus the widths of the columns before
                    ' it. Example: Width 300 and three columns of 1/3 put column index 2 at StartX
                    ' + 200, 100 wide.
                    oGridItem.StartX = Me.StartX
                    For iColumn As Integer = 0 To c - 1
                        oGridItem.StartX += (Me.Width * oColumnProportions(iColumn))
                    Next
                    oGridItem.StartY = Me.StartY
                    For iRow As Integer = 0 To r - 1
                        oGridItem.StartY += (Me.Height * oRowProportions(iRow))
                    Next
                    oGridItem.Width = (Me.Width * oColumnProportions(c))
                    oGridItem.Height = (Me.Height * oRowProportions(r))
                    Me.oGridItems(r, c) = oGridItem
                Next
            Next

            ' Cells beyond the new bounds are disposed only after the new grid is built, since
            ' every kept cell has already been copied across.
            If Not IsNothing(oPrevGridItems) Then
                For r As Integer = 0 To UBound(oPrevGridItems, 1)
                    For c As Integer = 0 To UBound(oPrevGridItems, 2)
                        If (r > UBound(oGridItems, 1) Or c > UBound(oGridItems, 2)) AndAlso oPrevGridItems(r, c) IsNot Nothing Then
                            oPrevGridItems(r, c).Dispose()
                        End If
                    Next
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Index is one-based. Example: three rows, Height 300, setting row 1 to 0.5 holds that row,
    ''' and the recalculation gives rows 2 and 3 a share of 0.25 each, so heights are 150, 75, 75.
    ''' </summary>
    Sub SetRowProportion(ByVal RowIndex As Integer, ByVal NewProportion As Double)

        Me.RowProportions(RowIndex - 1) = NewProportion

        ' Every cell whose Row matches is marked held, so this row stays fixed in later
        ' recalculations; nothing in this class clears the flag.
        For Each oGridItem As GridItemParametric In Me.GridItems
            If oGridItem.Row = RowIndex Then
                oGridItem.HoldHeight = True
            End If
        Next

        Me.RecalculateRowProportions()

    End Sub

    Sub SetColumnProportion(ByVal ColumnIndex As Integer, ByVal NewProportion As Double)

        ' Column counterpart of SetRowProportion: the share is stored, every cell in the column
        ' gets HoldWidth, and the free width is spread again.
        Me.ColumnProportions(ColumnIndex - 1) = NewProportion

        For Each oGridItem As GridItemParametric In Me.GridItems
            If oGridItem.Column = ColumnIndex Then
                oGridItem.HoldWidth = True
            End If
        Next

        Me.RecalculateColumnProportions()

    End Sub

    Sub RecalculateRowProportions()

        ' Finds the held rows the same way GetFixedRowIndicies does, subtracts their heights from
        ' Height, and divides what is left evenly among the unheld rows as a fraction of Height.
        Dim oCalculableHeight As Double = Me.Height
        Dim iUnfixedCount As Integer

        Dim oFixedRowList As New List(Of Integer)
        For iRowIndex As Integer = 1 To Me.RowCount
            Dim bHoldsHeight As Boolean = False
            For iColumnIndex As Integer = 1 To Me.ColumnCount
                Dim oGridItem As GridItemParametric = Me.GridItems(iRowIndex - 1, iColumnIndex - 1)
                If oGridItem.HoldHeight = True Then
                    bHoldsHeight = True
                End If
            Next
            If bHoldsHeight Then
                oFixedRowList.Add(iRowIndex)
            End If
        Next

        For Each iFixedRowIndex As Integer In oFixedRowList
            oCalculableHeight -= (Me.Height * Me.RowProportions(iFixedRowIndex - 1))
        Next

        ' When every row is held this is zero, but the division below runs only for unheld rows,
        ' so no row is divided by it.
        iUnfixedCount = Me.RowProportions.Length - oFixedRowList.Count

        For iRowIndex As Integer = 0 To RowProportions.Length - 1
            If Not oFixedRowList.Contains(iRowIndex + 1) Then
                Me.RowProportions(iRowIndex) = (oCalculableHeight / Me.Height) / iUnfixedCount
            End If
            ' Rows are handled top to bottom, so the shares of all earlier rows are already
            ' updated before this row's StartY is summed from them.
            For iColumnIndex As Integer = 0 To ColumnProportions.Length - 1
                Dim oGridItem As GridItemParametric = Me.GridItems(iRowIndex, iColumnIndex)
                oGridItem.StartY = Me.StartY
                For iCalculateRowIndex As Integer = 0 To iRowIndex - 1
                    oGridItem.StartY += (Me.Height * oRowProportions(iCalculateRowIndex))
                Next
                oGridItem.Height = (Me.Height * oRowProportions(iRowIndex))
            Next
        Next

    End Sub

    ''' <summary>
    ''' Column counterpart of RecalculateRowProportions: held columns keep their shares, the
    ''' remaining width is split evenly, and each cell's StartX and Width are rebuilt left to right.
    ''' </summary>
    Sub RecalculateColumnProportions()

        Dim iCalculableWidth As Double = Me.Width
        Dim iUnfixedCount As Integer

        Dim oFixedColumnList As New List(Of Integer)
        For iColumnIndex As Integer = 1 To Me.ColumnCount
            Dim bHoldsWidth As Boolean = False
            For iRowIndex As Integer = 1 To Me.RowCount
                Dim oGridItem As GridItemParametric = Me.GridItems(iRowIndex - 1, iColumnIndex - 1)
                If oGridItem.HoldWidth = True Then
                    bHoldsWidth = True
                End If
            Next
            If bHoldsWidth Then
                oFixedColumnList.Add(iColumnIndex)
            End If
        Next

        For Each iFixedColumnIndex As Integer In oFixedColumnList
            iCalculableWidth -= (Me.Width * Me.ColumnProportions(iFixedColumnIndex - 1))
        Next

        iUnfixedCount = Me.ColumnProportions.Length - oFixedColumnList.Count

        For iColumnIndex As Integer = 0 To ColumnProportions.Length - 1
            If Not oFixedColumnList.Contains(iColumnIndex + 1) Then
                Me.ColumnProportions(iColumnIndex) = (iCalculableWidth / Me.Width) / iUnfixedCount
            End If
            For iRowIndex As Integer = 0 To RowProportions.Length - 1
                Dim oGridItem As GridItemParametric = Me.GridItems(iRowIndex, iColumnIndex)
                oGridItem.StartX = Me.StartX
                For iCalculateColumnIndex As Integer = 0 To iColumnIndex - 1
                    oGridItem.StartX += (Me.Width * oColumnProportions(iCalculateColumnIndex))
                Next
                oGridItem.Width = (Me.Width * oColumnProportions(iColumnIndex))
            Next
        Next

    End Sub

    ''' <summary>
    ''' The base layers come first, then each drawable cell's layers in array order, all added to
    ''' one list; with DrawGridItems off only the base output is returned.
    ''' </summary>
    Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList

        Dim oALResults As New ArrayList

        oALResults.AddRange(MyBase.DrawMeLayers(oALLayers))

        If Me.DrawGridItems Then
            For Each oGridItem As GridItemParametric In Me.GridItems
                If oGridItem.ValidForDrawing Then
                    oALResults.AddRange(CType(oGridItem, ContainerParametric).DrawMeLayers(oALLayers))
                End If
            Next
        End If

        Return oALResults

    End Function

    Overrides Sub Recalculate()

        MyBase.Recalculate()

        ' Collects this layout's components plus those of children in non-filling cells before any
        ' filled child is updated, so each filled cell sees the complete set.
        Dim oComponents As New List(Of IComponent)
        oComponents.AddRange(Me.Components)

        ' First, copy over any gridlayout's, etc.
        For Each oGridItem As GridItemParametric In Me.GridItems
            If (Not IsNothing(oGridItem.ChildItem)) AndAlso Not oGridItem.FillChild Then
                oComponents.AddRange(oGridItem.ChildItem.Components)
            End If
        Next

        ' Second, copy over all the changes to those who are filled.
        For Each oGridItem As GridItemParametric In Me.GridItems
            ' The gathered components do not include those of other filled children, so filled
            ' cells do not depend on one another's results.
            If (oGridItem.FillChild) AndAlso Not IsNothing(oGridItem.ChildItem) Then
                oGridItem.ChildItem.SimpleCopyFromExisting(oGridItem.GetFilledObject(oComponents.ToArray))
            End If
        Next

    End Sub

    ''' <summary>
    ''' The source's arrays are copied, but the cell objects in them are shared with the source.
    ''' The counts are set directly, so the grid is not regenerated and the copied proportions
    ''' are kept.
    ''' </summary>
    Overrides Sub CopyFromExisting(ByVal SourceObject As AAdvacnedDrawingParametric)

        MyBase.CopyFromExisting(SourceObject)

        Dim oSourceLayout As GridLayoutParametric = TryCast(SourceObject, GridLayoutParametric)
        ' A source that is not a grid layout gets only the base copy, and the current cells stay
        ' as they are.
        If Not (oSourceLayout Is Nothing) Then
            Me.oGridItems = CType(oSourceLayout.oGridItems.Clone(), GridItemParametric(,))
            Me.oRowProportions = CType(oSourceLayout.oRowProportions.Clone(), Double())
            Me.oColumnProportions = CType(oSourceLayout.oColumnProportions.Clone(), Double())
            Me.iRowCount = oSourceLayout.RowCount
            Me.iColumnCount = oSourceLayout.ColumnCount
            Me.OnPropertyChanged("RowCount")
            Me.OnPropertyChanged("ColumnCount")
            ' These go through the property setters, so each raises its own change notification
            ' after the counts' notifications.
            Me.SizingOption = oSourceLayout.SizingOption
            Me.DrawGridItems = oSourceLayout.DrawGridItems
        End If

    End Sub

    ''' <summary>
    ''' A new instance starts as the constructor's 1-by-1 grid.
    ''' </summary>
    Protected Overrides Function GetClonedInstance() As AAdvacnedDrawingParametric
        Return New GridLayoutParametric
    End Function

    Enum SizingOptions
        ResizeOverall
        ResizeSiblings
    End Enum

End Class
