Imports System.Drawing

Imports System.Collections.Generic
Imports WeltaRia.WindowClassLibrary
Imports WeltaRia.CommonLibrary
Imports WeltaRia.ClassLibrary

''' <summary>
''' Sunroom_Grid_ADP is based off Grids_Section_ADP except it also has
''' control over the row/col spacers
''' </summary>
''' <remarks></remarks>
Public Class ASunroomGridManager
    Inherits AADPGridManager

#Region " Variables "
    ''' <summary>
    ''' Read each time EUEFManagerRecalculate builds the equation manager, so a change takes effect
    ''' at the next recalculation.
    ''' </summary>
    Private m_bOverallADPHasPriority As Boolean = True
#End Region

#Region " Constructors "
    Public Overridable Sub Initialize()

    End Sub

#End Region

#Region " Methods "
    ''' <summary>
    ''' Window group rows land on the odd sunroom rows, so row 0 becomes 1 and row 2 becomes 5.
    ''' Index 0 and the even indices lie between them.
    ''' </summary>
    Public Overridable Function WindowGroupRowIndexToSunroomRowIndex(ByVal nRow As Integer) As Integer
        Return (nRow * 2) + 1

    End Function

    Public Overridable Function WindowGroupColIndexToSunroomColIndex(ByVal nCol As Integer) As Integer
        Return (nCol * 2) + 1

    End Function

    ''' <summary>
    ''' Inverse of WindowGroupRowIndexToSunroomRowIndex. Odd indices map back exactly (5 becomes 2).
    ''' An even index gives a .5 quotient, which Convert.ToInt32 rounds to the even integer (2
    ''' becomes 0, 4 becomes 2).
    ''' </summary>
    Public Function SunroomRowIndexToWindowGroupRowIndex(ByVal nRow As Integer) As Integer
        Return Convert.ToInt32((nRow - 1) / 2.0F)
    End Function

    ''' <summary>
    ''' Same mapping for columns, with the same rounding of even indices.
    ''' </summary>
    Public Function SunroomColIndexToWindowGroupColIndex(ByVal nCol As Integer) As Integer
        Return Convert.ToInt32((nCol - 1) / 2.0F)
    End Function


    ''' <summary>
    ''' Returns -1 for a missing group so callers can tell it apart from a zero count.
    ''' Convert.ToInt32 rounds the dimension value to the nearest integer.
    ''' </summary>
    Public Function WindowGroupRowCount(ByRef oWindowGroup As AWindowGroup) As Integer
        If Not oWindowGroup Is Nothing Then
            Return Convert.ToInt32(oWindowGroup.Dimensions.GetDimensionValue("Number of Rows"))
        Else
            Return -1
        End If
    End Function

    Public Function WindowGroupColCount(ByRef oWindowGroup As AWindowGroup) As Integer
        If Not oWindowGroup Is Nothing Then
            Return Convert.ToInt32(oWindowGroup.Dimensions.GetDimensionValue("Number of Columns"))
        Else
            Return -1
        End If
    End Function


    ''' <summary>
    ''' Matches exact backend names only. Any other name, including the empty name for a missing
    ''' group, dimension or answer, falls back to GableWallA.
    ''' </summary>
    Public Function WallType(ByVal WindowGroup As AWindowGroup) As SunroomWallType
        If Not WindowGroup Is Nothing Then
            Select Case WallName(WindowGroup)
                Case Is = "Gable Wall A"
                    Return SunroomWallType.GableWallA

                Case Is = "Gable Wall B"
                    Return SunroomWallType.GableWallB

                Case Is = "Gable Wall C"
                    Return SunroomWallType.GableWallC

                Case Is = "Studio Wall A"
                    Return SunroomWallType.StudioWallA

                Case Is = "Studio Wall B"
                    Return SunroomWallType.StudioWallB

                Case Is = "Studio Wall C"
                    Return SunroomWallType.StudioWallC


            End Select

        End If

        'Should Log An Error
        Return SunroomWallType.GableWallA
    End Function

    ''' <summary>
    ''' Returns an empty string when the group, its "Wall Type" dimension or that dimension's
    ''' current answer is missing.
    ''' </summary>
    Public Function WallName(ByVal WindowGroup As AWindowGroup) As String
        Dim StrWallType As String = String.Empty

        If Not WindowGroup Is Nothing Then
            Dim dimWall As Dimension = WindowGroup.Dimensions("Wall Type")

            If Not dimWall Is Nothing Then
                If Not dimWall.CurrentAnswer Is Nothing Then
                    StrWallType = dimWall.CurrentAnswer.BackendName

                End If
            End If
        End If

        Return StrWallType
    End Function


#End Region

#Region "EUEFManagerRecalculate"

    Protected Overrides Sub EUEFManagerRecalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)

        ' Without cells, nothing is laid out, no sizes are written and no events or sync are
        ' raised.
        If Me.Cells Is Nothing Then
            Exit Sub
        End If

        'If the recalculation is coming from the child, lets see if we contain a single
        'ADP...if we do, then just copy ourself off of it...the network line math below does not take into account
        'Special single case needs
        If RecalculationDirection = RecalculationDirections.FromChild Then
            If Me.RowCount = 1 AndAlso Me.ColumnCount = 1 Then
                Dim child As AAdvacnedDrawingParametric = Me.GetCellADP(0, 0)
                If child IsNot Nothing Then
                    ' A child without components is not copied, so this ADP keeps its own
                    ' geometry.
                    If child.Components.Count > 0 Then
                        Me.SimpleCopyFromExisting(child)
                    End If
                End If
            End If
        End If


        ' Solves this ADP together with its child ADPs. sWidths and sHeights are then indexed by
        ' column and row.
        Dim sEUEFM As ADPEquationManager = New ADPEquationManager(Me, Me.GetChildADPs(False), Me.OverallADPHasPriority)

        Dim sWidths As GaussianRow = sEUEFM.SolveWidth()
        Dim sHeights As GaussianRow = sEUEFM.SolveHeight()

        Dim ColSM(Me.ColumnCount - 1) As MeasurementSizingMethods  ' Sizing Method of each of the Columns
        Me.GetColSizingMethods(ColSM)
        Dim RowSM(Me.RowCount - 1) As MeasurementSizingMethods  ' Sizing Method of each of the Rows
        Me.GetRowSizingMethods(RowSM)

        ' Starts all False. Once a cell is laid out, every position its ADP spans is set True, so
        ' the same ADP is not laid out again from another position.
        Dim bSpansInRowsAndColumns(Me.RowCount - 1, Me.ColumnCount - 1) As Boolean  ' Marks positions that span into parent group

        Dim iRow, iCol As Integer
        Dim dWidth, dHeight As Double

        For iRow = 0 To Me.RowCount - 1
            For iCol = 0 To Me.ColumnCount - 1
                Dim TempWindowGroup As New GeneralShapeParametric()

                dWidth = sWidths(iCol)
                If bSpansInRowsAndColumns(iRow, iCol) = False Then  'Let's not bother if we are spanned into
                    If Not Me.Cells(iRow, iCol) Is Nothing Then
                        dHeight = sHeights(iRow)

                        ' The cell origin is this ADP's origin plus every earlier column width and
                        ' row height. With widths 30 and 40, column 2 starts at StartX + 70.
                        Dim dStartX As Double = Me.StartX
                        Dim iCnt As Integer
                        For iCnt = 0 To iCol - 1
                            dStartX += sWidths(iCnt)

                        Next
                        Dim dStartY As Double = Me.StartY
                        For iCnt = 0 To iRow - 1
                            dStartY += sHeights(iCnt)

                        Next

                        ' Search for spanner conditions
                        Dim iMaxCol As Integer = Int32.MinValue
                        Dim iMaxRow As Integer = Int32.MinValue
                        Dim iMinCol As Integer = Int32.MaxValue
                        Dim iMinRow As Integer = Int32.MaxValue
                        ' One entry per grid position the cell's ADP occupies. More than one entry
                        ' means it spans rows or columns.
                        Dim OneGridPositions As List(Of ADPGridPosition) = Me.GetADPPosition(Me.Cells(iRow, iCol))

                        If OneGridPositions.Count > 1 Then
                            ' Is a spanner

                            For Each gridpos As ADPGridPosition In OneGridPositions
                                If gridpos.Row < iMinRow Then
                                    iMinRow = gridpos.Row
                                End If
                                If gridpos.Column < iMinCol Then
                                    iMinCol = gridpos.Column
                                End If
                                If gridpos.Row > iMaxRow Then
                                    iMaxRow = gridpos.Row
                                End If
                                If gridpos.Column > iMaxCol Then
                                    iMaxCol = gridpos.Column
                                End If
                            Next

                            ' Re calculate the height and the width to include the values in the row definitions
                            dHeight = 0
                            ' A spanner's size is the sum over its bounding rows and columns. Any
                            ' negative entry in that range sets the whole total to 0 instead.
                            For i = iMinRow To iMaxRow

                                If sHeights(i) < 0 Then
                                    'Handles fixed minimum sizes for the fixed groups?
                                    dHeight = 0
                                    Exit For
                                Else
                                    dHeight += sHeights(i)
                                End If

                            Next

                            dWidth = 0
                            For i = iMinCol To iMaxCol
                                If sWidths(i) < 0 Then
                                    'Handles fixed minimum sizes for the fixed groups?
                                    dWidth = 0
                                    Exit For
                                Else
                                    dWidth += sWidths(i)
                                End If

                            Next

                        End If


                        ' A cell whose size is invalid gets no shape and is not recalculated, but
                        ' its span is still marked below.
                        If IsMeasurementValid(ExtendedMeasurementTypes.Width, dWidth) = True AndAlso IsMeasurementValid(ExtendedMeasurementTypes.Height, dHeight) = True Then
                            TempWindowGroup.Shape = Me.Cells(iRow, iCol).Shape
                            TempWindowGroup.Facing = Me.Cells(iRow, iCol).Facing
                            TempWindowGroup.StartX = dStartX
                            TempWindowGroup.StartY = dStartY
                            TempWindowGroup.Width = dWidth
                            TempWindowGroup.Height = dHeight

                            ' One More thing to handle....triangle sunroom shapes.
                            ' Triangle shapes are specified based on the value of the hypotenuse at each row.
                            ' Base the configuration on the values in the row/col definitions, if they are set.

                            Dim overallWidth As Double = Me.Width
                            ' An isosceles peak sits at the middle, so the slope runs over half
                            ' the width.
                            If Me.Shape = ExtendedShapes.ExtendedIsoscelesTriangle Then
                                overallWidth = Me.Width / 2
                            End If

                            ' Rise per unit across, from the short side to the full height. Height
                            ' 100, ShortSide 60 and Width 80 give 0.5, or 1.0 for an isosceles
                            ' triangle. A zero width gives Infinity or NaN rather than an
                            ' exception.
                            Dim slope As Double = (Me.Height - Me.ShortSide) / overallWidth

                            If TempWindowGroup.Shape = ExtendedShapes.ExtendedRightTriangle Then
                                'right triangle, the hypotenuse can be either vertical or horizontal
                                Select Case TempWindowGroup.Facing
                                    Case FacingTypes.Bottom    'top of screen is tallest
                                        ' Heights are read off the slope at the cell's right and
                                        ' left edges. StartX 20, Width 30, slope 0.5, ShortSide 60
                                        ' and dStartY 0 give Height 85 and ShortSide 70.
                                        TempWindowGroup.Height = (TempWindowGroup.StartX + TempWindowGroup.Width) * slope + (Me.ShortSide - dStartY)
                                        TempWindowGroup.ShortSide = TempWindowGroup.StartX * slope + (Me.ShortSide - dStartY)

                                    Case FacingTypes.Top   'bottom of screen is the tallest
                                        ' Mirrored: distances are measured back from this ADP's
                                        ' right edge, so the cell's left edge is its tall side.
                                        ' Other facings keep the rectangular height set above.
                                        TempWindowGroup.Height = (Me.StartX + Me.Width - dStartX) * slope + (Me.ShortSide - dStartY)
                                        TempWindowGroup.ShortSide = (Me.StartX + Me.Width - (dStartX + dWidth)) * slope + (Me.ShortSide - dStartY)

                                End Select

                            End If

                            If TempWindowGroup.Shape = ExtendedShapes.ExtendedIsoscelesTriangle Then
                                'isosceles triangles must be the full height of the adp, but centered on the midpoint
                                TempWindowGroup.Height = Me.Height ' full height of the isosceles peak
                                ' The short side grows with the cell's offset from this ADP's left
                                ' edge, at the same slope as overallWidth gives.
                                TempWindowGroup.ShortSide = (TempWindowGroup.StartX - StartX) * (Me.Height - Me.ShortSide) / overallWidth + (Me.ShortSide - dStartY)

                            End If


                            If TempWindowGroup.Shape = ExtendedShapes.Parallelogram Then
                                TempWindowGroup.ShortSide = Me.ShortSide

                            End If

                            'pass to child adps
                            Dim pAdp As AAdvacnedDrawingParametric = Nothing

                            If Me.RowCount = 1 AndAlso Me.ColumnCount = 1 Then
                                'If this is a simple case of a 1x1 grid, we now want to replace ourself with 
                                'the child...therefore, we swap the pointer for our work
                                pAdp = Me
                            Else
                                TempWindowGroup.AutoCalculateShape = False
                                TempWindowGroup.Recalculate()
                                pAdp = TempWindowGroup
                            End If


                            If pAdp IsNot Nothing Then
                                ' Only a source that produced components is copied into the cell.
                                ' Otherwise the cell keeps its previous geometry.
                                If pAdp.Components.Count > 0 Then
                                    Me.Cells(iRow, iCol).SimpleCopyFromExisting(pAdp)

                                End If
                            End If

                            ' Runs after the copy, so the cell recalculates from the geometry it
                            ' was just given.
                            Me.Cells(iRow, iCol).Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)

                            ' Ratio of the size the cell settled on to the size it was given, so a
                            ' cell 45 wide in a 50 slot stores 0.9. A 0/0 result is NaN, which is
                            ' stored as 1.
                            Me.CellWidthDeltas(iRow, iCol) = Me.Cells(iRow, iCol).Width / dWidth
                            Me.CellHeightDeltas(iRow, iCol) = Me.Cells(iRow, iCol).Height / dHeight

                            If Double.IsNaN(Me.CellWidthDeltas(iRow, iCol)) = True Then
                                Me.CellWidthDeltas(iRow, iCol) = 1
                            End If

                            If Double.IsNaN(Me.CellHeightDeltas(iRow, iCol)) = True Then
                                Me.CellHeightDeltas(iRow, iCol) = 1
                            End If

                        End If

                        ' Mark the span condition
                        For iSpannerRow As Integer = iMinRow To iMaxRow
                            For iSpannerCol As Integer = iMinCol To iMaxCol
                                bSpansInRowsAndColumns(iSpannerRow, iSpannerCol) = True

                            Next
                        Next

                    End If
                End If ' Ends the is spaned into condition

            Next


        Next

        Dim dSunroomWidth, dSunroomHeight As Double

        ' The last entry of val is left out of the overall width, and the same holds for the
        ' height below.
        For tempWidthX As Integer = 0 To sWidths.val.Length - 2
            dSunroomWidth += sWidths(tempWidthX)
        Next

        Me.Width = dSunroomWidth

        For tempHeightX As Integer = 0 To sHeights.val.Length - 2
            dSunroomHeight += sHeights(tempHeightX)
        Next

        Me.Height = dSunroomHeight

        'Set the sizing for rows and columns
        For i = 0 To Me.RowCount - 1
            'Find the sizing method for the base group
            Me.RowDefinitions(i).SizingMethod = AADPGridManager.MeasSM2RowSM(RowSM(i))
            Me.RowDefinitions(i).Value = sHeights(i)
            Me.RowDefinitions(i).SizingApplied = True
            Me.RowDefinitions(i).TempLocked = False

        Next

        For i = 0 To Me.ColumnCount - 1
            Me.ColumnDefinitions(i).SizingMethod = AADPGridManager.MeasSM2ColSM(ColSM(i))
            Me.ColumnDefinitions(i).Value = sWidths(i)
            Me.ColumnDefinitions(i).SizingApplied = True
            Me.ColumnDefinitions(i).TempLocked = False

        Next

        ' ---------------------------------------------------------------------
        ' ---------------------------------------------------------------------
        '   Fire The On Recalculated Event
        ' ---------------------------------------------------------------------
        ' ---------------------------------------------------------------------
        Me.OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)


        ' Runs after OnRecalculated, so handlers see the new sizes before any window sync is
        ' requested.
        If Me.SyncingEnabled = True Then
            Me.OnSyncToWindowRequestedFromRecalculation(RecalculationSource, LastRecalculationSource, RecalculationDirection)
        End If

    End Sub

    ''' <summary>
    ''' With one row, each column copies its cell's width method, even for a spanning cell.
    ''' Otherwise a column becomes Fixed when any cell in it whose ADP stays within that one column
    ''' has a Fixed width. Columns with no such cell keep whatever the array already held.
    ''' </summary>
    Private Sub GetColSizingMethods(ByRef aeColSizingMethods() As MeasurementSizingMethods)

        Dim i, j As Integer
        Dim bConfused As Boolean
        Dim iCol As Integer

        If Me.RowCount = 1 Then
            'This gets very easy.  Just set all columns to their normal sizing method
            For i = 0 To Me.ColumnCount - 1
                aeColSizingMethods(i) = Me.Cells(0, i).GetMeasurementSizingMethod(ExtendedMeasurementTypes.Width)

            Next
            Exit Sub

        End If

        'let's try to guess this
        For j = 0 To Me.ColumnCount - 1
            For i = 0 To Me.RowCount - 1
                Dim gridPositions As List(Of ADPGridPosition) = Me.GetADPPosition(Me.Cells(i, j))

                'Let's find the right sizing method
                bConfused = False
                iCol = -1
                Dim gridpos As Integer
                For gridpos = 0 To gridPositions.Count - 1
                    ' The first position sets the column that the remaining positions must match.
                    If iCol = -1 Then
                        iCol = gridPositions(gridpos).Column

                    End If
                    If iCol <> gridPositions(gridpos).Column Then
                        bConfused = True
                        Exit For

                    End If

                Next gridpos

                If bConfused = True Then
                    'The ADP spans two columns...want to prevent setting the sizing method as it is not reliable
                    GoTo NextADP

                End If
                If Me.Cells(i, j).GetMeasurementSizingMethod(ExtendedMeasurementTypes.Width) = MeasurementSizingMethods.Fixed Then
                    aeColSizingMethods(j) = MeasurementSizingMethods.Fixed
                    ' Leaves the row loop at the first fixed cell, since later cells cannot change
                    ' the result.
                    Exit For
                End If
NextADP:
            Next i
        Next j


    End Sub


    ''' <summary>
    ''' Row counterpart of GetColSizingMethods, reading height methods and using the same rules for
    ''' spans and for a single column.
    ''' </summary>
    Private Sub GetRowSizingMethods(ByRef aeRowSizingMethods() As MeasurementSizingMethods)

        Dim i, j As Integer
        Dim bConfused As Boolean
        Dim iRow As Integer


        If Me.ColumnCount = 1 Then
            'This gets very easy.  Just set all rows to their normal sizing method
            For i = 0 To Me.RowCount - 1
                aeRowSizingMethods(i) = Me.Cells(i, 0).GetMeasurementSizingMethod(ExtendedMeasurementTypes.Height)

            Next
            Exit Sub

        End If

        'let's try to guess this
        For i = 0 To Me.RowCount - 1
            For j = 0 To Me.ColumnCount - 1
                Dim GridPositionsForADP As List(Of ADPGridPosition) = Me.GetADPPosition(Me.Cells(i, j))

                'Let's find the right sizing method
                bConfused = False
                iRow = -1
                Dim gridpos As Integer
                For gridpos = 0 To GridPositionsForADP.Count - 1
                    If iRow = -1 Then
                        iRow = GridPositionsForADP(gridpos).Row

                    End If
                    If iRow <> GridPositionsForADP(gridpos).Row Then
                        bConfused = True
                        Exit For

                    End If

                Next gridpos

                If bConfused = True Then
                    'The ADP spans two rows...want to prevent setting the sizing method as it is not reliable
                    GoTo NextADP

                End If
                If Me.Cells(i, j).GetMeasurementSizingMethod(ExtendedMeasurementTypes.Height) = MeasurementSizingMethods.Fixed Then
                    aeRowSizingMethods(i) = MeasurementSizingMethods.Fixed
                    Exit For
                End If
NextADP:
            Next j
        Next i


    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' If True the overall ADP will be favored in the equation 
    '''  manager over the individual ADPs
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property OverallADPHasPriority() As Boolean
        Get
            Return m_bOverallADPHasPriority
        End Get
        Set(ByVal vNewValue As Boolean)
            m_bOverallADPHasPriority = vNewValue
        End Set
    End Property


#End Region

End Class
