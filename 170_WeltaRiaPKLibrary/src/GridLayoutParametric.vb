' Splits the layout's own bounds into a RowCount by ColumnCount grid of cell items, each placed by
' adding up the row and column proportions before it. Changing either count rebuilds the cell
' array, keeps the cells that still fit, resets every proportion to an even share and disposes the
' cells that fall outside. SetRowProportion and SetColumnProportion pin one proportion by setting
' hold flags on that row's or column's cells, then recalculate so the rows or columns that are not
' held share the remaining space evenly. Drawing adds the cell layers after the base layers, and
' Recalculate fills child items from a pool of components.
Imports System.ComponentModel
Public Class GridLayoutParametric
    Inherits AContainerParametric

#Region "Variables"
    ''' <summary>
    ''' Indexed (row - 1, column - 1) from zero, while each item's Row and Column and the
    ''' fixed-index lists count from 1.
    ''' </summary>
    Private oGridItems(,) As GridItemParametric
    ''' <summary>
    ''' Both counts start at 1, so the constructor builds a single cell covering the whole layout.
    ''' </summary>
    Private iRowCount As Integer = 1
    Private iColumnCount As Integer = 1
    ''' <summary>
    ''' Fractions of Height, one per row. RegenerateGridItems resets them to 1 / RowCount, and the
    ''' recalculation methods rewrite only the unheld entries.
    ''' </summary>
    Private oRowProportions As Double()
    Private oColumnProportions As Double()
    Private oSizingOption As SizingOptions = SizingOptions.ResizeSiblings
    Private bDrawGridItems As Boolean = True

#End Region

#Region "Constructors"

    Public Sub New()
        MyBase.New()
        RegenerateGridItems()
    End Sub

#End Region

#Region "Properties"
    Public Overrides ReadOnly Property IsContainerParametric As Object
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property ContainerType As ContainerParametricTypes
        Get
            Return ContainerParametricTypes.GridLayout
        End Get
    End Property

    Public Property RowCount() As Integer
        Get
            Return iRowCount
        End Get
        Set(ByVal value As Integer)
            ' A value of zero or less is stored, but RegenerateGridItems then does nothing, so
            ' GridItems and the proportion arrays keep their earlier size. A positive value
            ' discards any proportions set before.
            iRowCount = value
            RegenerateGridItems()
            OnPropertyChanged("RowCount")
        End Set
    End Property

    Public Property ColumnCount() As Integer
        Get
            Return iColumnCount
        End Get
        Set(ByVal value As Integer)
            iColumnCount = value
            RegenerateGridItems()
            OnPropertyChanged("ColumnCount")
        End Set
    End Property

    Public Property SizingOption() As SizingOptions
        Get
            Return oSizingOption
        End Get
        Set(ByVal value As SizingOptions)
            oSizingOption = value
            OnPropertyChanged("SizingOption")
        End Set
    End Property

    Public Property DrawGridItems() As Boolean
        Get
            Return bDrawGridItems
        End Get
        Set(ByVal value As Boolean)
            bDrawGridItems = value
            OnPropertyChanged("DrawGridItems")
        End Set
    End Property

    Public ReadOnly Property RowProportions() As Double()
        Get
            Return oRowProportions
        End Get
    End Property

    Public ReadOnly Property ColumnProportions() As Double()
        Get
            Return oColumnProportions
        End Get
    End Property

    ''' <summary>
    ''' Width left after the held columns take their share. Example: Width 200, proportions {0.25,
    ''' 0.375, 0.375}, column 1 held, gives 200 - 200 * 0.25 = 150.
    ''' </summary>
    Public ReadOnly Property CalculableWidth() As Double
        Get
            Dim oReturn As Double = Width
            Dim iFixedColumnIndex As Integer

            For Each iFixedColumnIndex In GetFixedColumnIndicies()
                oReturn -= Width * ColumnProportions(iFixedColumnIndex - 1)
            Next
            Return oReturn

        End Get
    End Property

    Public ReadOnly Property CalculableHeight() As Double
        Get
            Dim oReturn As Double = Height
            Dim iFixedRowIndex As Integer

            For Each iFixedRowIndex In GetFixedRowIndicies()
                oReturn -= Height * RowProportions(iFixedRowIndex - 1)
            Next
            Return oReturn

        End Get
    End Property

    ''' <summary>
    ''' Returns the number of columns that are not fixed.
    ''' </summary>
    Public ReadOnly Property UnfixedColumnProportionCount() As Integer
        Get
            Return (ColumnProportions.Length - GetFixedColumnIndicies.Length)
        End Get
    End Property

    ''' <summary>
    ''' Returns the number of rows that are not fixed.
    ''' </summary>
    Public ReadOnly Property UnfixedRowProportionCount() As Integer
        Get
            Return (RowProportions.Length - GetFixedRowIndicies.Length)
        End Get
    End Property

    Public ReadOnly Property GridItems() As GridItemParametric(,)
        Get
            Return oGridItems

        End Get
    End Property

#End Region

#Region "Functions"
    ''' <summary>
    ''' Lists the 1-based numbers of columns where at least one cell has HoldWidth set, in ascending
    ''' order and each at most once. The loop does not stop at the first held cell, but the result
    ''' is the same.
    ''' </summary>
    Public Function GetFixedColumnIndicies() As Integer()
        Dim oReturn As New List(Of Integer)

        For iColumnIndex As Integer = 1 To ColumnCount
            Dim bFixed As Boolean = False

            For iRowIndex As Integer = 1 To RowCount
                If GridItems(iRowIndex - 1, iColumnIndex - 1).HoldWidth Then
                    bFixed = True
                End If
            Next
            If bFixed Then
                oReturn.Add(iColumnIndex)
            End If
        Next

        Return oReturn.ToArray

    End Function

    Public Function GetFixedRowIndicies() As Integer()
        Dim oReturn As New List(Of Integer)

        For iRowIndex As Integer = 1 To RowCount
            Dim bFixed As Boolean = False

            For iColumnIndex As Integer = 1 To ColumnCount
                If GridItems(iRowIndex - 1, iColumnIndex - 1).HoldHeight Then
                    bFixed = True
                End If
            Next
            If bFixed Then
                oReturn.Add(iRowIndex)
            End If
        Next

        Return oReturn.ToArray

    End Function
    ''' <summary>
    ''' Regenerates GridItems when changes to the RowCount or ColumnCount occur.
    ''' </summary>
    Private Sub RegenerateGridItems()
        ' Both counts must be positive, because the arrays below are sized count - 1.
        If RowCount > 0 And ColumnCount > 0 Then
            Dim oOldGridItems(,) As GridItemParametric = Nothing
            Dim iRowIndex As Integer
            Dim iColumnIndex As Integer

            If Not IsNothing(oGridItems) Then
                ' Copies the references into a new array of the same bounds, because the ReDim
                ' below, which has no Preserve, replaces oGridItems with an array of empty slots.
                oOldGridItems = New GridItemParametric(UBound(oGridItems, 1), UBound(oGridItems, 2)) {}
                For iRowIndex = 0 To UBound(oGridItems, 1)
                    For iColumnIndex = 0 To UBound(oGridItems, 2)
                        oOldGridItems(iRowIndex, iColumnIndex) = oGridItems(iRowIndex, iColumnIndex)
                    Next
                Next
            End If

            ' All three arrays start empty here, so the loops below must fill every cell and
            ' proportion.
            ReDim oGridItems(RowCount - 1, ColumnCount - 1)
            ReDim oRowProportions(RowCount - 1)
            ReDim oColumnProportions(ColumnCount - 1)

            ' Even split. For example, 4 rows each get 0.25.
            For iRowIndex = 0 To UBound(oRowProportions)
                oRowProportions(iRowIndex) = 1 / RowCount
            Next
            For iColumnIndex = 0 To UBound(oColumnProportions)
                oColumnProportions(iColumnIndex) = 1 / ColumnCount
            Next

            For iRowIndex = 0 To UBound(oGridItems, 1)
                For iColumnIndex = 0 To UBound(oGridItems, 2)
                    ' Cells inside both old bounds keep their existing item and its hold flags.
                    ' Only cells that are new get fresh items. Every item is laid out again.
                    Dim oGridItem As GridItemParametric
                    Dim iADPIndex As Integer
                    If Not IsNothing(oOldGridItems) AndAlso (iRowIndex <= UBound(oOldGridItems, 1) And _
                        iColumnIndex <= UBound(oOldGridItems, 2)) Then

                        oGridItem = oOldGridItems(iRowIndex, iColumnIndex)
                    Else
                        ' A new cell records its 1-based position, which SetRowProportion and
                        ' SetColumnProportion later match against.
                        oGridItem = New GridItemParametric(Me)
                        oGridItem.Row = iRowIndex + 1
                        oGridItem.Column = iColumnIndex + 1
                        oGridItem.Shape = ExtendedShapes.Rectangle
                    End If

                    ' Left edge is the layout's StartX plus the widths of all earlier columns.
                    ' Example: StartX 10, Width 300, three columns of 1/3: the column at index 2
                    ' starts at 10 + 100 + 100 = 210.
                    oGridItem.StartX = StartX
                    For iADPIndex = 0 To iColumnIndex - 1
                        oGridItem.StartX += Width * oColumnProportions(iADPIndex)
                    Next

                    oGridItem.StartY = StartY
                    For iADPIndex = 0 To iRowIndex - 1
                        oGridItem.StartY += Height * oRowProportions(iADPIndex)
                    Next

                    oGridItem.Width = Width * oColumnProportions(iColumnIndex)
                    oGridItem.Height = Height * oRowProportions(iRowIndex)
                    oGridItems(iRowIndex, iColumnIndex) = oGridItem
                Next
            Next

            ' Cells outside the new bounds are disposed. They are no longer in oGridItems, so
            ' nothing else here would reach them. Shrinking 3x3 to 2x2 disposes the five cells in
            ' row 3 or column 3.
            If Not IsNothing(oOldGridItems) Then
                For iRowIndex = 0 To UBound(oOldGridItems, 1)
                    For iColumnIndex = 0 To UBound(oOldGridItems, 2)
                        If (iRowIndex > UBound(oGridItems, 1) Or iColumnIndex > UBound(oGridItems, 2)) AndAlso _
                            Not oOldGridItems(iRowIndex, iColumnIndex) Is Nothing Then
                            oOldGridItems(iRowIndex, iColumnIndex).Dispose()
                        End If
                    Next
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' RowIndex counts from 1 and NewProportion is a fraction of Height. The row's cells are marked
    ''' HoldHeight before recalculation, so the new value survives it. The flags stay set, so later
    ''' calls add to the set of held rows.
    ''' </summary>
    Public Sub SetRowProportion(ByVal RowIndex As Integer, ByVal NewProportion As Double)
        RowProportions(RowIndex - 1) = NewProportion

        For Each oGridItem As GridItemParametric In GridItems
            If oGridItem.Row = RowIndex Then
                oGridItem.HoldHeight = True
            End If
        Next

        RecalculateRowProportions()

    End Sub

    Public Sub SetColumnProportion(ByVal ColumnIndex As Integer, ByVal NewProportion As Double)
        ColumnProportions(ColumnIndex - 1) = NewProportion

        For Each oGridItem As GridItemParametric In GridItems
            If oGridItem.Column = ColumnIndex Then
                oGridItem.HoldWidth = True
            End If
        Next

        RecalculateColumnProportions()

    End Sub

    ''' <summary>
    ''' Gives each unheld row an equal share of the height the held rows leave. Example: Height 100,
    ''' 3 rows, row 1 held at 0.5: 50 remains and rows 2 and 3 each get 50 / 100 / 2 = 0.25. If
    ''' every row is held, no share is computed, so the zero count is never divided by.
    ''' </summary>
    Public Sub RecalculateRowProportions()
        Dim iUnheldRows As Integer
        Dim dRemainingHeight As Double = Height
        Dim oFixedIndicies As New List(Of Integer)
        Dim iRowIndex As Integer
        Dim iColumnIndex As Integer
        Dim bFixed As Boolean

        For iRowIndex = 1 To RowCount
            bFixed = False

            For iColumnIndex = 1 To ColumnCount
                If GridItems(iRowIndex - 1, iColumnIndex - 1).HoldHeight Then
                    bFixed = True
                End If
            Next
            If bFixed Then
                oFixedIndicies.Add(iRowIndex)
            End If
        Next

        ' Held shares are not limited. If they add up to more than 1, the remainder is negative
        ' and each unheld row gets a negative proportion.
        For Each iReservedValue As Integer In oFixedIndicies
            dRemainingHeight -= Height * RowProportions(iReservedValue - 1)
        Next

        iUnheldRows = (RowProportions.Length - oFixedIndicies.Count)

        For iRowIndex = 0 To UBound(RowProportions)
            If Not oFixedIndicies.Contains(iRowIndex + 1) Then
                ' RowProportions and oRowProportions are the same array. Rows are updated in index
                ' order, so a row's StartY below is summed from rows that were already updated
                ' earlier in this loop.
                RowProportions(iRowIndex) = dRemainingHeight / Height / iUnheldRows
            End If

            Dim oGridItem As GridItemParametric
            Dim iTempIndex As Integer

            For iColumnIndex = 0 To UBound(ColumnProportions)
                oGridItem = Me.GridItems(iRowIndex, iColumnIndex)
                ' Every cell in the row is repositioned, held or not, because a change in any
                ' earlier row moves it.
                oGridItem.StartY = StartY
                For iTempIndex = 0 To iRowIndex - 1
                    oGridItem.StartY += Height * oRowProportions(iTempIndex)
                Next

                oGridItem.Height = Height * oRowProportions(iRowIndex)
            Next
        Next

    End Sub

    ''' <summary>
    ''' Works like RecalculateRowProportions, but over columns and widths. Example: Width 300,
    ''' column 2 held at 0.5: columns 1 and 3 get 150 / 300 / 2 = 0.25, and column 3 starts at
    ''' StartX + 75 + 150.
    ''' </summary>
    Public Sub RecalculateColumnProportions()
        Dim iUnheldColumns As Integer
        Dim dRemainingWidth As Double = Width
        Dim oFixedIndicies As New List(Of Integer)
        Dim iRowIndex As Integer
        Dim iColumnIndex As Integer
        Dim bFixed As Boolean

        For iColumnIndex = 1 To ColumnCount
            bFixed = False

            For iRowIndex = 1 To RowCount
                If GridItems(iRowIndex - 1, iColumnIndex - 1).HoldWidth Then
                    bFixed = True
                End If
            Next
            If bFixed Then
                oFixedIndicies.Add(iColumnIndex)
            End If
        Next

        For Each iReservedValue As Integer In oFixedIndicies
            dRemainingWidth -= Width * ColumnProportions(iReservedValue - 1)
        Next

        iUnheldColumns = (ColumnProportions.Length - oFixedIndicies.Count)

        For iColumnIndex = 0 To UBound(ColumnProportions)
            If Not oFixedIndicies.Contains(iColumnIndex + 1) Then
                ' Columns are updated in index order, so a column's StartX below is summed from
                ' columns already updated in this loop.
                ColumnProportions(iColumnIndex) = dRemainingWidth / Width / iUnheldColumns
            End If

            Dim oGridItem As GridItemParametric
            Dim iTempIndex As Integer

            For iRowIndex = 0 To UBound(RowProportions)
                oGridItem = Me.GridItems(iRowIndex, iColumnIndex)
                oGridItem.StartX = StartX
                For iTempIndex = 0 To iColumnIndex - 1
                    oGridItem.StartX += Width * oColumnProportions(iTempIndex)
                Next

                oGridItem.Width = Width * oColumnProportions(iColumnIndex)
            Next
        Next

    End Sub

    ''' <summary>
    ''' Base layers come first and cell layers follow. For Each on a two-dimensional array goes row
    ''' by row, with the column changing fastest. Cells whose ValidForDrawing is False add nothing.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        Dim oReturn As New ArrayList
        oReturn.AddRange(MyBase.DrawMeLayers(oALLayers))

        If DrawGridItems Then
            For Each oGridItem As GridItemParametric In GridItems
                If oGridItem.ValidForDrawing Then
                    oReturn.AddRange(oGridItem.DrawMeLayers(oALLayers))
                End If
            Next
        End If

        Return oReturn

    End Function

    ''' <summary>
    ''' The base class recalculates first. The pool is the layout's own Components plus the
    ''' components of every child that does not fill. The pool is finished before any child is
    ''' filled, so every filling child gets the same set of candidates.
    ''' </summary>
    Public Overrides Sub Recalculate()
        MyBase.Recalculate()

        Dim oUnfilledObjects As New List(Of IComponent)
        oUnfilledObjects.AddRange(Components)

        For Each oGridItem As GridItemParametric In GridItems
            If Not IsNothing(oGridItem.ChildItem) AndAlso Not oGridItem.FillChild Then
                oUnfilledObjects.AddRange(oGridItem.ChildItem.Components)
            End If
        Next

        For Each oGridItem As GridItemParametric In GridItems
            If oGridItem.FillChild AndAlso Not IsNothing(oGridItem.ChildItem) Then
                ' The filled child keeps its instance and copies the state of the object
                ' GetFilledObject returns.
                oGridItem.ChildItem.CopyFromExisting(oGridItem.GetFilledObject(oUnfilledObjects.ToArray))
            End If
        Next

    End Sub

    ''' <summary>
    ''' The arrays are copied, but they hold the same item instances as the source. The counts
    ''' are set directly, so the grid is not rebuilt and the copied proportions are kept.
    ''' </summary>
    Public Sub CopyFromExisting(ByVal SourceObject As GridLayoutParametric)
        ' Base state is copied first. The grid fields below overwrite whatever it set.
        MyBase.CopyFromExisting(SourceObject)
        oGridItems = CType(SourceObject.oGridItems.Clone(), GridItemParametric(,))
        oRowProportions = CType(SourceObject.oRowProportions.Clone(), Double())
        oColumnProportions = CType(SourceObject.oColumnProportions.Clone(), Double())
        iRowCount = SourceObject.RowCount
        iColumnCount = SourceObject.ColumnCount
        ' The counts were set through their fields, so the change notifications are raised here by
        ' hand.
        OnPropertyChanged("RowCount")
        OnPropertyChanged("ColumnCount")
        ' These two go through their properties, which raise their own notifications.
        SizingOption = SourceObject.SizingOption
        DrawGridItems = SourceObject.DrawGridItems

    End Sub

#End Region

#Region "IDisposable Interface"
    ''' <summary>
    ''' Disposes all of the child GridItems when the layout is disposed.
    ''' </summary>
    Public Overrides Sub Dispose()
        ' The base class is disposed first, then each cell. Each slot is set to Nothing, so a
        ' second Dispose call skips it.
        MyBase.Dispose()

        If Not IsNothing(oGridItems) Then
            Dim iRowIndex As Integer
            Dim iColumnIndex As Integer

            For iRowIndex = 0 To UBound(oGridItems, 1)
                For iColumnIndex = 0 To UBound(oGridItems, 2)
                    If Not oGridItems(iRowIndex, iColumnIndex) Is Nothing Then
                        oGridItems(iRowIndex, iColumnIndex).Dispose()
                        oGridItems(iRowIndex, iColumnIndex) = Nothing
                    End If
                Next
            Next
        End If
    End Sub

#End Region

    Public Enum SizingOptions
        ''' <summary>
        ''' All internal objects will be resized when the layout is resized.
        ''' </summary>
        ResizeOverall = 0
        ''' <summary>
        ''' Only internal objects in the same row or column will change with the grid.
        ''' </summary>
        ResizeSiblings = 1
    End Enum
End Class
