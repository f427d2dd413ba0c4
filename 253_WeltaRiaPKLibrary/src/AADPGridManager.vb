Imports WeltaRia.ClassLibrary
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.DNC
Imports WeltaRia.Interface
Imports System.Xml

''' <summary>
''' Abstract base for grid managers; the shared factory methods below build GenericADPGridManager
''' instances, and subclasses can hook OnRowAdded and OnColumnAdded or override the width and height
''' calculations.
''' </summary>
Public MustInherit Class AADPGridManager
    Inherits AEUEFParametric

    ''' <summary>
    ''' Convenience overload that passes ResetParentADPs as True, so every ADP placed in the new
    ''' grid gets the grid as its ParentADP.
    ''' </summary>
    Public Shared Function GenerateFromRawADPs(ByVal SourceADPs As IEnumerable(Of AAdvacnedDrawingParametric), ByVal OverallADP As AAdvacnedDrawingParametric, _
                                               ByVal ADPLockedStates As IDictionary(Of AAdvacnedDrawingParametric, Boolean)) As AADPGridManager

        'locked states are for corresponding ADPs as passed. original+copy ADPs (with handles)
        'do not need to be passed in. each ADP is assumed to contain a single component spanning the entire length (horz/vert)
        'of the chain. also assuming (for now) that there exists EUEF+measurement keeping it in the "pure rect" situation.
        Return GenerateFromRawADPs(SourceADPs, OverallADP, ADPLockedStates, True)

    End Function

    ''' <summary>
    ''' Creates an empty GenericADPGridManager and hands it, with the bounding ADP, the source ADPs,
    ''' the parent-reset flag and the locked states, to a GridManagerFactory; the new grid is
    ''' returned only when SetupGridManager reports True, otherwise the result is Nothing.
    ''' </summary>
    Public Shared Function GenerateFromRawADPs(ByVal SourceADPs As IEnumerable(Of AAdvacnedDrawingParametric), ByVal OverallADP As AAdvacnedDrawingParametric, _
                                               ByVal ADPLockedStates As IDictionary(Of AAdvacnedDrawingParametric, Boolean), ByVal ResetParentADPs As Boolean) As AADPGridManager

        'locked states are for corresponding ADPs as passed. original+copy ADPs (with handles)
        'do not need to be passed in. each ADP is assumed to contain a single component spanning the entire length (horz/vert)
        'of the chain. also assuming (for now) that there exists EUEF+measurement keeping it in the "pure rect" situation.

        Dim oItemCreated As New GenericADPGridManager()

        Dim oFactory As New GridManagerFactory
        oFactory.BoundingADP = OverallADP
        oFactory.ADPs.AddRange(SourceADPs)
        oFactory.ResetParentADP = ResetParentADPs

        ' Locked states are copied entry by entry into the factory's own dictionary rather than
        ' handing over the caller's dictionary object.
        For Each oPair As KeyValuePair(Of AAdvacnedDrawingParametric, Boolean) In ADPLockedStates
            oFactory.ADPLockedStates.Add(oPair.Key, oPair.Value)
        Next

        If oFactory.SetupGridManager(oItemCreated) = True Then Return oItemCreated Else Return Nothing

    End Function

    ''' <summary>
    ''' Returns True only when a bounding ADP is given, at least one ADP is supplied, and both the
    ''' start and end point of every component of every ADP lie inside or on the bounding ADP as
    ''' judged by IsPointInsideADP.
    ''' </summary>
    Private Shared Function CanGenerateFromRawADPs(ByVal ADPs As IEnumerable(Of AAdvacnedDrawingParametric), ByVal BoundingADP As AAdvacnedDrawingParametric) As Boolean

        If BoundingADP Is Nothing = True Then Return False

        ' IEnumerable exposes no count, so the ADPs are counted by walking them; an empty sequence
        ' makes the method return False.
        Dim iADPCount As Integer = 0
        For Each oADP As AAdvacnedDrawingParametric In ADPs
            iADPCount += 1
        Next
        If iADPCount <= 0 Then Return False

        For Each oADP As AAdvacnedDrawingParametric In ADPs
            For Each oComponent As IComponent In oADP.Components
                ' Or does not short-circuit, so both endpoints are tested before the result is
                ' combined; either endpoint outside the bounds rejects the whole set.
                If (IsPointInsideADP(BoundingADP, oComponent.StartPoint) = False) Or (IsPointInsideADP(BoundingADP, oComponent.EndPoint) = False) Then
                    Return False
                End If
            Next
        Next

        Return True

    End Function

    ''' <summary>
    ''' Even-odd ray test: a 5000-unit horizontal ray from the point is intersected with the ADP's
    ''' components, and an odd count of distinct hits means inside. Only when that count is odd is a
    ''' second ray at angle π/2 tried, and both must be odd for True. With an even count the point
    ''' still counts as inside if it lies on a component. Example: a point inside a rectangle gets
    ''' one hit on each ray and returns True; a point left of it gets two horizontal hits and, lying
    ''' on no edge, returns False.
    ''' </summary>
    Private Shared Function IsPointInsideADP(ByVal SourceADP As AAdvacnedDrawingParametric, ByVal SourcePoint As PointD) As Boolean

        Dim cp As PointD = SourcePoint
        ' The ray end lies 5000 units to the right, so the test relies on the ADP reaching less
        ' than 5000 units past the point.
        Dim cp2 As New PointD(SourcePoint.X + 5000, SourcePoint.Y)
        Dim oLine As New LineComponent(cp, cp2, False)
        Dim oPointsFound As List(Of PointD) = oLine.GetIntersectionPoints(SourceADP.Components.ToArray)

        ' Duplicate hits are removed before the parity test. A ray passing exactly through a
        ' corner hits both edges that meet there at the same point, and counting that point twice
        ' would flip odd to even.
        Dim oFilteredPoints As New List(Of PointD)
        For i As Integer = 0 To oPointsFound.Count - 1
            Dim bFound As Boolean = False
            If i > 0 Then
                For i2 As Integer = (i - 1) To 0 Step -1
                    If SharedLibrary.MathHelpers.PointsAreEqual(oPointsFound(i), oPointsFound(i2)) = True Then
                        bFound = True
                        Exit For
                    End If
                Next
            End If

            If bFound = False Then oFilteredPoints.Add(oPointsFound(i))
        Next
        oPointsFound.Clear()
        oPointsFound.AddRange(oFilteredPoints)

        ' An even count normally means outside, but a point lying exactly on an edge, such as a
        ' component endpoint on the boundary, is still accepted as inside.
        If (oPointsFound.Count Mod 2) = 0 Then
            For Each oComp As IComponent In SourceADP.Components
                If oComp.IsPointOnLine(SourcePoint) = True Then Return True
            Next
            Return False
        End If

        ' The second ray is 5000 units long at angle π/2, perpendicular to the first; it guards
        ' against a false odd count from the horizontal ray.
        Dim oVect As New VectorComponent()
        oVect.GenerateFromMagnitudeAndDirection(5000, Math.PI / 2)
        oLine = New LineComponent(SourcePoint, oVect.GetDestinationPoint(SourcePoint), False)
        oPointsFound = oLine.GetIntersectionPoints(SourceADP.Components.ToArray)

        ' The same de-duplication as above, applied to the second ray's hits; the filtered list is
        ' reused after clearing.
        oFilteredPoints.Clear()
        For i As Integer = 0 To oPointsFound.Count - 1
            Dim bFound As Boolean = False
            If i > 0 Then
                For i2 As Integer = (i - 1) To 0 Step -1
                    If SharedLibrary.MathHelpers.PointsAreEqual(oPointsFound(i), oPointsFound(i2)) = True Then
                        bFound = True
                        Exit For
                    End If
                Next
            End If

            If bFound = False Then oFilteredPoints.Add(oPointsFound(i))
        Next
        oPointsFound.Clear()
        oPointsFound.AddRange(oFilteredPoints)

        If (oPointsFound.Count Mod 2) = 0 Then
            For Each oComp As IComponent In SourceADP.Components
                If oComp.IsPointOnLine(SourcePoint) = True Then Return True
            Next
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Builds a one-row grid with one column per ADP. rowADPs must be non-empty and ordered left to
    ''' right: the grid starts at the first ADP, ends at the last ADP's EndX, and takes its height
    ''' from the first ADP. Column definitions copy each ADP's width and map its width sizing
    ''' method; the grid's own width and height methods are summarised from all the ADPs.
    ''' </summary>
    Private Shared Function CreateRowForADPs(ByVal rowADPs As List(Of AAdvacnedDrawingParametric), ByVal ADPLockedStates As IDictionary(Of AAdvacnedDrawingParametric, Boolean), ByVal ResetParentADPs As Boolean) As AADPGridManager


        Dim oRetVal As New GenericADPGridManager()
        oRetVal.Shape = ExtendedShapes.Rectangle
        oRetVal.StartX = rowADPs.Item(0).StartX
        oRetVal.StartY = rowADPs.Item(0).StartY
        ' Width spans from the first ADP's left edge to the last ADP's right edge. Example: StartX
        ' 0 and last EndX 120 give a width of 120.
        oRetVal.Width = rowADPs.Item(rowADPs.Count - 1).EndX - rowADPs.Item(0).StartX
        oRetVal.Height = rowADPs.Item(0).Height
        oRetVal.SizingMethod = ADPGridSizingMethods.KeepSize
        ' RowCount is set before ColumnCount. Each setter resizes the cell arrays and definitions,
        ' so ColumnDefinitions(iCol) only exists once ColumnCount has been assigned.
        oRetVal.RowCount = 1
        oRetVal.ColumnCount = rowADPs.Count

        ' Although named for Standard, this flag stays True only while every ADP's width is Fixed;
        ' any Proportional or other width clears it.
        Dim bAllStandard As Boolean = True
        Dim bHasFixedH As Boolean = False
        Dim bHasProportionalW As Boolean = False
        Dim bHasProportionalH As Boolean = False

        Dim oCurrADP As AAdvacnedDrawingParametric
        For iCol As Integer = 0 To rowADPs.Count - 1

            oCurrADP = rowADPs.Item(iCol)
            Dim oWidthInfo As IMeasurementInfo = oCurrADP.GetMeasurementInfo(ExtendedMeasurementTypes.Width)
            Dim oHeightInfo As IMeasurementInfo = oCurrADP.GetMeasurementInfo(ExtendedMeasurementTypes.Height)

            ' Fixed widths become Absolute columns, Proportional widths become FixedPercentage,
            ' and anything else becomes Percentage; in every case the value stored is the ADP's
            ' current width.
            Select Case oWidthInfo.SizingMethod
                Case MeasurementSizingMethods.Fixed
                    oRetVal.ColumnDefinitions(iCol).SizingMethod = ADPGridManagerColumnSizingMethods.Absolute
                    oRetVal.ColumnDefinitions(iCol).Value = oCurrADP.Width
                Case MeasurementSizingMethods.Proportional
                    oRetVal.ColumnDefinitions(iCol).SizingMethod = ADPGridManagerColumnSizingMethods.FixedPercentage
                    oRetVal.ColumnDefinitions(iCol).Value = oCurrADP.Width
                    bAllStandard = False
                    bHasProportionalW = True
                Case Else
                    oRetVal.ColumnDefinitions(iCol).SizingMethod = ADPGridManagerColumnSizingMethods.Percentage
                    oRetVal.ColumnDefinitions(iCol).Value = oCurrADP.Width
                    bAllStandard = False
            End Select

            ' Height methods are only tallied here, because one row is shared by all the ADPs; the
            ' grid's row method is decided after the loop.
            Select Case oHeightInfo.SizingMethod
                Case MeasurementSizingMethods.Fixed
                    bHasFixedH = True
                Case MeasurementSizingMethods.Proportional
                    bHasProportionalH = True
            End Select

            ' Only ADPs present in the dictionary get a locked value; the others keep whatever
            ' Locked default a new column definition has.
            If ADPLockedStates.ContainsKey(oCurrADP) = True Then oRetVal.ColumnDefinitions(iCol).Locked = ADPLockedStates.Item(oCurrADP)

        Next

        Dim eSizingMethodToSet As MeasurementSizingMethods
        ' Any Fixed height wins, then any Proportional height, otherwise Standard. Example:
        ' heights Standard and Fixed give a Fixed row.
        If bHasFixedH = True Then
            eSizingMethodToSet = MeasurementSizingMethods.Fixed
        ElseIf bHasProportionalH = True Then
            eSizingMethodToSet = MeasurementSizingMethods.Proportional
        Else
            eSizingMethodToSet = MeasurementSizingMethods.Standard
        End If
        oRetVal.SetMeasurementSizingMethod(ExtendedMeasurementTypes.Height, eSizingMethodToSet, MeasurementSizingMethodReasons.None)

        oRetVal.RowDefinitions(0).SizingMethod = MeasSM2RowSM(eSizingMethodToSet)
        oRetVal.RowDefinitions(0).Value = rowADPs.Item(0).Height

        ' A Fixed row makes the grid grow to its cell heights (GrowSize); otherwise the grid keeps
        ' its height and shares it out (KeepSize).
        If eSizingMethodToSet = MeasurementSizingMethods.Fixed Then
            oRetVal.RowSizingMethod = ADPGridSizingMethods.GrowSize
        Else
            oRetVal.RowSizingMethod = ADPGridSizingMethods.KeepSize
        End If

        ' Width summary. All Fixed gives Fixed with GrowSize, any Proportional gives Proportional,
        ' and otherwise Standard. Example: Fixed and Fixed give Fixed; Fixed and Proportional give
        ' Proportional; Fixed and Standard give Standard.
        If bAllStandard = True Then
            eSizingMethodToSet = MeasurementSizingMethods.Fixed
        ElseIf bHasProportionalW = True Then
            eSizingMethodToSet = MeasurementSizingMethods.Proportional
        Else
            eSizingMethodToSet = MeasurementSizingMethods.Standard
        End If
        oRetVal.SetMeasurementSizingMethod(ExtendedMeasurementTypes.Width, eSizingMethodToSet, MeasurementSizingMethodReasons.None)

        If eSizingMethodToSet = MeasurementSizingMethods.Fixed Then
            oRetVal.ColumnSizingMethod = ADPGridSizingMethods.GrowSize
        Else
            oRetVal.ColumnSizingMethod = ADPGridSizingMethods.KeepSize
        End If

        ' Cells are placed last, after the definitions exist. Each call replaces the placeholder
        ' created by the count setters and clears that placeholder's ParentADP.
        For iCol As Integer = 0 To rowADPs.Count - 1
            oRetVal.SetCellADP(0, iCol, rowADPs.Item(iCol), ResetParentADPs)
        Next

        Return oRetVal

    End Function

    ''' <summary>
    ''' One-column counterpart of CreateRowForADPs with rows and columns swapped: the height spans
    ''' from the first ADP's StartY to the last ADP's EndY, and the width comes from the first ADP.
    ''' </summary>
    Private Shared Function CreateColumnForADPs(ByVal colADPs As List(Of AAdvacnedDrawingParametric), ByVal ADPLockedStates As IDictionary(Of AAdvacnedDrawingParametric, Boolean), ByVal ResetParentADPs As Boolean) As AADPGridManager

        'this is the same as 'CreateRowForADPs' except switch row<->column for everything.

        Dim oRetVal As New GenericADPGridManager()
        oRetVal.Shape = ExtendedShapes.Rectangle
        oRetVal.StartX = colADPs.Item(0).StartX
        oRetVal.StartY = colADPs.Item(0).StartY
        oRetVal.Width = colADPs.Item(0).Width
        ' Example: first StartY 10 and last EndY 90 give a grid height of 80.
        oRetVal.Height = colADPs.Item(colADPs.Count - 1).EndY - colADPs.Item(0).StartY
        oRetVal.SizingMethod = ADPGridSizingMethods.KeepSize
        oRetVal.RowCount = colADPs.Count
        oRetVal.ColumnCount = 1

        ' As in the row version, this flag remains True only if every ADP's height is Fixed.
        Dim bAllStandard As Boolean = True
        Dim bHasFixedW As Boolean = False
        Dim bHasProportionalH As Boolean = False
        Dim bHasProportionalW As Boolean = False

        Dim oCurrADP As AAdvacnedDrawingParametric
        For iRow As Integer = 0 To colADPs.Count - 1

            oCurrADP = colADPs.Item(iRow)
            Dim oWidthInfo As IMeasurementInfo = oCurrADP.GetMeasurementInfo(ExtendedMeasurementTypes.Width)
            Dim oHeightInfo As IMeasurementInfo = oCurrADP.GetMeasurementInfo(ExtendedMeasurementTypes.Height)

            ' Row definitions come from each ADP's height method here, mirroring how the row
            ' builder fills column definitions from widths.
            Select Case oHeightInfo.SizingMethod
                Case MeasurementSizingMethods.Fixed
                    oRetVal.RowDefinitions(iRow).SizingMethod = ADPGridManagerRowSizingMethods.Absolute
                    oRetVal.RowDefinitions(iRow).Value = oCurrADP.Height
                Case MeasurementSizingMethods.Proportional
                    oRetVal.RowDefinitions(iRow).SizingMethod = ADPGridManagerRowSizingMethods.FixedPercentage
                    oRetVal.RowDefinitions(iRow).Value = oCurrADP.Height
                    bAllStandard = False
                    bHasProportionalH = True
                Case Else
                    oRetVal.RowDefinitions(iRow).SizingMethod = ADPGridManagerRowSizingMethods.Percentage
                    oRetVal.RowDefinitions(iRow).Value = oCurrADP.Height
                    bAllStandard = False
            End Select

            Select Case oWidthInfo.SizingMethod
                Case MeasurementSizingMethods.Fixed
                    bHasFixedW = True
                Case MeasurementSizingMethods.Proportional
                    bHasProportionalW = True
            End Select

            ' Locked values go onto the row definitions, because each ADP occupies its own row in
            ' this layout.
            If ADPLockedStates.ContainsKey(oCurrADP) = True Then oRetVal.RowDefinitions(iRow).Locked = ADPLockedStates.Item(oCurrADP)

        Next

        Dim eSizingMethodToSet As MeasurementSizingMethods
        ' Width summary for the single shared column: any Fixed wins, then Proportional, otherwise
        ' Standard.
        If bHasFixedW = True Then
            eSizingMethodToSet = MeasurementSizingMethods.Fixed
        ElseIf bHasProportionalW = True Then
            eSizingMethodToSet = MeasurementSizingMethods.Proportional
        Else
            eSizingMethodToSet = MeasurementSizingMethods.Standard
        End If
        oRetVal.SetMeasurementSizingMethod(ExtendedMeasurementTypes.Width, eSizingMethodToSet, MeasurementSizingMethodReasons.None)

        oRetVal.ColumnDefinitions(0).SizingMethod = MeasSM2ColSM(eSizingMethodToSet)
        oRetVal.ColumnDefinitions(0).Value = colADPs.Item(0).Width

        If eSizingMethodToSet = MeasurementSizingMethods.Fixed Then
            oRetVal.ColumnSizingMethod = ADPGridSizingMethods.GrowSize
        Else
            oRetVal.ColumnSizingMethod = ADPGridSizingMethods.KeepSize
        End If

        ' All-Fixed heights make the grid height Fixed and GrowSize; otherwise Proportional if any
        ' was found, else Standard with KeepSize.
        If bAllStandard = True Then
            eSizingMethodToSet = MeasurementSizingMethods.Fixed
        ElseIf bHasProportionalH = True Then
            eSizingMethodToSet = MeasurementSizingMethods.Proportional
        Else
            eSizingMethodToSet = MeasurementSizingMethods.Standard
        End If
        oRetVal.SetMeasurementSizingMethod(ExtendedMeasurementTypes.Height, eSizingMethodToSet, MeasurementSizingMethodReasons.None)

        If eSizingMethodToSet = MeasurementSizingMethods.Fixed Then
            oRetVal.RowSizingMethod = ADPGridSizingMethods.GrowSize
        Else
            oRetVal.RowSizingMethod = ADPGridSizingMethods.KeepSize
        End If

        For iRow As Integer = 0 To colADPs.Count - 1
            oRetVal.SetCellADP(iRow, 0, colADPs.Item(iRow), ResetParentADPs)
        Next

        Return oRetVal

    End Function

#Region " Dependencies "

    ''' <summary>
    ''' Raised from OnRowCountChanged after the cell arrays and row definitions have been resized.
    ''' </summary>
    Public Event RowCountChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Raised from OnColumnCountChanged after the cell arrays and column definitions have been
    ''' resized.
    ''' </summary>
    Public Event ColumnCountChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Raised when SizingMethod changes value.
    ''' </summary>
    Public Event SizingMethodChanged(ByVal sender As Object, ByVal e As System.EventArgs)

#End Region

#Region " Constructors "

    Public Sub New()
        MyBase.New()
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Setting a different value first resizes all cell arrays and row definitions through
    ''' OnRowCountChanged, then raises PropertyChanged. Assigning the current value does nothing.
    ''' </summary>
    Private iRowCount As Integer = 0
    Public Property RowCount() As Integer
        Get
            Return iRowCount
        End Get
        Set(value As Integer)
            If iRowCount <> value Then
                iRowCount = value
                OnRowCountChanged()
                OnPropertyChanged("RowCount")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as RowCount: a changed value resizes the arrays through OnColumnCountChanged
    ''' before PropertyChanged is raised.
    ''' </summary>
    Private iColumnCount As Integer = 0
    Public Property ColumnCount() As Integer
        Get
            Return iColumnCount
        End Get
        Set(value As Integer)
            If iColumnCount <> value Then
                iColumnCount = value
                OnColumnCountChanged()
                OnPropertyChanged("ColumnCount")
            End If
        End Set
    End Property

    ''' <summary>
    ''' One definition per row, holding the row's grid sizing method, value, lock flags and
    ''' SizingApplied. It is kept the same length as RowCount by ReDim Preserve in
    ''' OnRowCountChanged, and the setter compares references only.
    ''' </summary>
    Private oRowDefinitions() As ADPGridManagerRow = Nothing
    Public Property RowDefinitions() As ADPGridManagerRow()
        Get
            Return oRowDefinitions
        End Get
        Protected Set(value As ADPGridManagerRow())
            If oRowDefinitions Is value = False Then
                oRowDefinitions = value
                OnPropertyChanged("RowDefinitions")
            End If
        End Set
    End Property

    ''' <summary>
    ''' One definition per column, kept in step with ColumnCount by OnColumnCountChanged; the same
    ''' ADPGridManagerColumn objects are compared by reference in MatchToADP.
    ''' </summary>
    Private oColumnDefinitions() As ADPGridManagerColumn = Nothing
    Public Property ColumnDefinitions() As ADPGridManagerColumn()
        Get
            Return oColumnDefinitions
        End Get
        Protected Set(value As ADPGridManagerColumn())
            If oColumnDefinitions Is value = False Then
                oColumnDefinitions = value
                OnPropertyChanged("ColumnDefinitions")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Child ADPs indexed (row, column). The same ADP instance may sit in several cells, which
    ''' GetADPPosition reports as several positions. Entries can be Nothing, and the array is
    ''' reallocated whenever either count changes.
    ''' </summary>
    Private oCells(,) As AAdvacnedDrawingParametric = Nothing
    Public Property Cells() As AAdvacnedDrawingParametric(,)
        Get
            Return oCells
        End Get
        Set(value As AAdvacnedDrawingParametric(,))
            If oCells Is value = False Then
                oCells = value
                OnPropertyChanged("Cells")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Per-cell options, parallel to Cells; SetCellADP fills an entry every time it places a cell.
    ''' </summary>
    Private oCellOptions(,) As ADPCellOptions = Nothing
    Public Property CellOptions() As ADPCellOptions(,)
        Get
            Return oCellOptions
        End Get
        Protected Set(value As ADPCellOptions(,))
            If oCellOptions Is value = False Then
                oCellOptions = value
                OnPropertyChanged("CellOptions")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Per-cell ratio of the cell's actual width to the width slice it was given at the last
    ''' layout; 1 means an exact fit. GetRectangularCellWidth divides by it to recover the slice.
    ''' Example: a slice of 50 with a cell ending at 40 stores 0.8.
    ''' </summary>
    Private oCellWidthDeltas(,) As Double = Nothing
    Protected Property CellWidthDeltas() As Double(,)
        Get
            Return oCellWidthDeltas
        End Get
        Set(value As Double(,))
            If oCellWidthDeltas Is value = False Then
                oCellWidthDeltas = value
                OnPropertyChanged("CellWidthDeltas")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Height counterpart of CellWidthDeltas, used by GetRectangularCellHeight.
    ''' </summary>
    Private oCellHeightDeltas(,) As Double = Nothing
    Protected Property CellHeightDeltas() As Double(,)
        Get
            Return oCellHeightDeltas
        End Get
        Set(value As Double(,))
            If oCellHeightDeltas Is value = False Then
                oCellHeightDeltas = value
                OnPropertyChanged("CellHeightDeltas")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only stored and serialized in this class; no calculation here reads it.
    ''' </summary>
    Private dLastAbsoluteWidthPercentage As Double = 0
    Protected Property LastAbsoluteWidthPercentage() As Double
        Get
            Return dLastAbsoluteWidthPercentage
        End Get
        Set(value As Double)
            If dLastAbsoluteWidthPercentage <> value Then
                dLastAbsoluteWidthPercentage = value
                OnPropertyChanged("LastAbsoluteWidthPercentage")
            End If
        End Set
    End Property

    Private dLastAbsoluteHeightPercentage As Double = 0
    Protected Property LastAbsoluteHeightPercentage() As Double
        Get
            Return dLastAbsoluteHeightPercentage
        End Get
        Set(value As Double)
            If dLastAbsoluteHeightPercentage <> value Then
                dLastAbsoluteHeightPercentage = value
                OnPropertyChanged("LastAbsoluteHeightPercentage")
            End If
        End Set
    End Property

    ''' <summary>
    ''' A changed value raises SizingMethodChanged through OnSizingMethodChanged as well as
    ''' PropertyChanged.
    ''' </summary>
    Private oSizingMethod As ADPGridSizingMethods = ADPGridSizingMethods.KeepSize
    Public Property SizingMethod() As ADPGridSizingMethods
        Get
            Return oSizingMethod
        End Get
        Set(value As ADPGridSizingMethods)
            If oSizingMethod <> value Then
                oSizingMethod = value
                OnSizingMethodChanged()
                OnPropertyChanged("SizingMethod")
            End If
        End Set
    End Property

    ''' <summary>
    ''' GrowSize makes the grid height follow the summed row heights and locks an assigned Height
    ''' dimension in FilterAssignedDimension. KeepSize shares the current height among rows through
    ''' CalculateRowHeights.
    ''' </summary>
    Private oRowSizingMethod As ADPGridSizingMethods = ADPGridSizingMethods.KeepSize
    Public Property RowSizingMethod() As ADPGridSizingMethods
        Get
            Return oRowSizingMethod
        End Get
        Set(value As ADPGridSizingMethods)
            If oRowSizingMethod <> value Then
                oRowSizingMethod = value
                OnPropertyChanged("RowSizingMethod")
            End If
        End Set
    End Property

    Private oColumnSizingMethod As ADPGridSizingMethods = ADPGridSizingMethods.KeepSize
    ''' <summary>
    ''' Width counterpart of RowSizingMethod; EUEFManagerRecalculate resets it on every pass from
    ''' whether all columns are Fixed.
    ''' </summary>
    Public Property ColumnSizingMethod() As ADPGridSizingMethods
        Get
            Return oColumnSizingMethod
        End Get
        Set(value As ADPGridSizingMethods)
            If oColumnSizingMethod <> value Then
                oColumnSizingMethod = value
                OnPropertyChanged("ColumnSizingMethod")
            End If
        End Set
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' Places an ADP with default options and makes the grid its parent.
    ''' </summary>
    Public Function SetCellADP(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer, ByVal SourceADP As AAdvacnedDrawingParametric) As Boolean

        Return SetCellADP(RowIndex, ColumnIndex, SourceADP, True)

    End Function

    ''' <summary>
    ''' Places an ADP with Absolute fill options; the flag decides whether the ADP's ParentADP is
    ''' pointed at this grid.
    ''' </summary>
    Public Function SetCellADP(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer, ByVal SourceADP As AAdvacnedDrawingParametric, ByVal ResetParentADPs As Boolean) As Boolean

        Return SetCellADP(RowIndex, ColumnIndex, SourceADP, New ADPCellOptions(ADPCellFillOptions.Absolute), ResetParentADPs)

    End Function

    ''' <summary>
    ''' Returns False without changing anything when the indices are outside Cells. Cells must
    ''' already be allocated through RowCount and ColumnCount, because GetLowerBound on a Nothing
    ''' array throws. Nothing may be passed to empty a cell.
    ''' </summary>
    Public Function SetCellADP(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer, ByVal SourceADP As AAdvacnedDrawingParametric, ByVal Options As ADPCellOptions, ByVal ResetParentADPs As Boolean) As Boolean

        If (RowIndex >= Cells.GetLowerBound(0) And RowIndex <= Cells.GetUpperBound(0)) AndAlso _
            (ColumnIndex >= Cells.GetLowerBound(1) And ColumnIndex <= Cells.GetUpperBound(1)) Then

            ' The outgoing ADP is detached first. Re-setting the same ADP in its own cell clears
            ' its parent, which is restored only when ResetParentADPs is True.
            If Cells(RowIndex, ColumnIndex) Is Nothing = False Then
                'clear the parent from the ADP we're about to replace.
                Cells(RowIndex, ColumnIndex).ParentADP = Nothing
            End If

            Cells(RowIndex, ColumnIndex) = SourceADP
            CellOptions(RowIndex, ColumnIndex) = Options

            ' Deltas restart at 1, so until the next layout GetRectangularCellWidth and
            ' GetRectangularCellHeight report the new ADP's own size.
            CellWidthDeltas(RowIndex, ColumnIndex) = 1
            CellHeightDeltas(RowIndex, ColumnIndex) = 1

            If ResetParentADPs = True AndAlso Cells(RowIndex, ColumnIndex) Is Nothing = False Then _
                Cells(RowIndex, ColumnIndex).ParentADP = Me

            Return True

        Else

            Return False

        End If

    End Function

    ''' <summary>
    ''' Returns Nothing for an empty cell or an out-of-range index; like SetCellADP it requires
    ''' Cells to be allocated.
    ''' </summary>
    Public Function GetCellADP(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer) As AAdvacnedDrawingParametric

        If (RowIndex >= Cells.GetLowerBound(0) And RowIndex <= Cells.GetUpperBound(0)) AndAlso _
           (ColumnIndex >= Cells.GetLowerBound(1) And ColumnIndex <= Cells.GetUpperBound(1)) Then

            Return Cells(RowIndex, ColumnIndex)

        Else

            Return Nothing

        End If

    End Function

    ''' <summary>
    ''' Scans every cell in row-major order and compares by reference, so an ADP shared by several
    ''' cells yields several positions and an ADP not in the grid yields an empty list. The loops
    ''' assume zero-based bounds.
    ''' </summary>
    Public Function GetADPPosition(ByVal TargetADP As AAdvacnedDrawingParametric) As List(Of ADPGridPosition)

        Dim oPositions As New List(Of ADPGridPosition)

        For iRow As Integer = 0 To Cells.GetUpperBound(0)
            For iCol As Integer = 0 To Cells.GetUpperBound(1)
                If (Cells(iRow, iCol) Is TargetADP) = True Then _
                    oPositions.Add(New ADPGridPosition(iRow, iCol))
            Next
        Next

        Return oPositions

    End Function

    ''' <summary>
    ''' Checks the stored row definitions, not the cells; an empty definitions array returns True.
    ''' See DoAllRowsEqualSizingMethodFromCells for the cell-derived form.
    ''' </summary>
    Public Function DoAllRowsEqualSizingMethod(ByVal SizingMethod As ADPGridManagerRowSizingMethods) As Boolean

        For Each oRow As ADPGridManagerRow In RowDefinitions
            If oRow.SizingMethod <> SizingMethod Then Return False
        Next

        Return True

    End Function

    ''' <summary>
    ''' Checks the stored column definitions only; True when there are none.
    ''' </summary>
    Public Function DoAllColumnsEqualSizingMethod(ByVal SizingMethod As ADPGridManagerColumnSizingMethods) As Boolean

        For Each oColumn As ADPGridManagerColumn In ColumnDefinitions
            If oColumn.SizingMethod <> SizingMethod Then Return False
        Next

        Return True

    End Function

    Public Overrides ReadOnly Property ADPManagerType() As ADPManagerTypes
        Get
            Return ADPManagerTypes.GridManager
        End Get
    End Property

    ''' <summary>
    ''' Copies column definitions from another grid whose left and right edges match this one within
    ''' 0.001, or, failing that, row definitions when the top and bottom edges match. Counts must be
    ''' equal, and definitions already shared by reference are skipped. Returns True only if
    ''' something was copied. Horizontal alignment takes precedence: when left and right match, rows
    ''' are not considered even if the column counts differ.
    ''' </summary>
    Public Overrides Function MatchToADP(ByVal TargetADP As AAdvacnedDrawingParametric) As Boolean

        Dim bRetVal As Boolean = False

        If TargetADP.ADPManagerType = ADPManagerTypes.GridManager Then

            ' The manager-type check above is what makes this cast expected to succeed.
            Dim oOtherADP As AADPGridManager = CType(TargetADP, AADPGridManager)

            Dim dMyL As Double = StartX
            Dim dMyT As Double = StartY
            Dim dMyR As Double = StartX + Width
            Dim dMyB As Double = StartY + Height

            If Math.Abs(dMyL - oOtherADP.StartX) < 0.001 And Math.Abs(dMyR - (oOtherADP.StartX + oOtherADP.Width)) < 0.001 Then
                If ColumnCount = oOtherADP.ColumnCount Then
                    For i As Integer = 0 To ColumnDefinitions.Length - 1
                        If ColumnDefinitions(i) Is oOtherADP.ColumnDefinitions(i) = False Then
                            ColumnDefinitions(i).SizingMethod = oOtherADP.ColumnDefinitions(i).SizingMethod
                            ColumnDefinitions(i).Value = oOtherADP.ColumnDefinitions(i).Value
                            bRetVal = True
                        End If
                    Next
                End If
            ElseIf Math.Abs(dMyT - oOtherADP.StartY) < 0.001 And Math.Abs(dMyB - (oOtherADP.StartY + oOtherADP.Height)) < 0.001 Then
                If RowCount = oOtherADP.RowCount Then
                    For i As Integer = 0 To RowDefinitions.Length - 1
                        If RowDefinitions(i) Is oOtherADP.RowDefinitions(i) = False Then
                            RowDefinitions(i).SizingMethod = oOtherADP.RowDefinitions(i).SizingMethod
                            RowDefinitions(i).Value = oOtherADP.RowDefinitions(i).Value
                            bRetVal = True
                        End If
                    Next
                End If
            End If

        End If

        Return bRetVal

    End Function

    ''' <summary>
    ''' Recalculates the grid in stages: emptiness checks, representative selection per column and
    ''' row, grid sizing-method update, optional growth of the grid to its cells, base
    ''' recalculation, slice computation, child-fit adjustment, then cell placement and definition
    ''' write-back. Order matters: the grid is resized before the base pass, and the cells are cut
    ''' only after slice sizes are final.
    ''' </summary>
    Protected Overrides Sub EUEFManagerRecalculate(ByVal RecalculationSource As AAdvacnedDrawingParametric, ByVal LastRecalculationSource As AAdvacnedDrawingParametric, ByVal RecalculationDirection As RecalculationDirections)

        ' With no rows or columns there is nothing to lay out, so only the base recalculation
        ' runs.
        If RowCount < 1 OrElse ColumnCount < 1 Then
            MyBase.EUEFManagerRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)
            Return
        End If

        'first check if the grid is empty.
        For iRow As Integer = 0 To RowCount - 1
            ' If any row has no ADP at all, layout is abandoned for the base recalculation only;
            ' representatives need at least one ADP per row and column.
            Dim bFlag As Boolean = False
            For iCol As Integer = 0 To ColumnCount - 1
                If Cells(iRow, iCol) Is Nothing = False Then
                    bFlag = True
                    Exit For
                End If
            Next
            If bFlag = False Then
                MyBase.EUEFManagerRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)
                Return
            End If
        Next
        ' Same rule for columns: a column with every cell Nothing stops the grid layout.
        For iCol As Integer = 0 To ColumnCount - 1
            Dim bFlag As Boolean = False
            For iRow As Integer = 0 To RowCount - 1
                If Cells(iRow, iCol) Is Nothing = False Then
                    bFlag = True
                    Exit For
                End If
            Next
            If bFlag = False Then
                MyBase.EUEFManagerRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)
                Return
            End If
        Next

        'find the rows & columns representatives.
        'also get the fixed sizes for proportional cells.
        Dim aeColSizingMethods(ColumnCount - 1) As MeasurementSizingMethods
        ' Filled per column by ChooseColumnRepresentative through ByRef: the column's derived
        ' method, the row index of its representative cell and that cell's ADP.
        Dim aiColRepresentatives(ColumnCount - 1) As Integer
        Dim aoColADPs(ColumnCount - 1) As AAdvacnedDrawingParametric

        ' When no candidate qualifies, the representative row stays 0 and the ADP stays Nothing
        ' from array initialisation.
        For iCol As Integer = 0 To ColumnCount - 1
            ChooseColumnRepresentative(iCol, aeColSizingMethods(iCol), aiColRepresentatives(iCol), aoColADPs(iCol))
        Next

        Dim aeRowSizingMethods(RowCount - 1) As MeasurementSizingMethods
        Dim aiRowRepresentatives(RowCount - 1) As Integer
        Dim aoRowADPs(RowCount - 1) As AAdvacnedDrawingParametric

        ' Row counterpart: each row gets a derived height method and the column index and ADP of
        ' its representative cell.
        For iRow As Integer = 0 To RowCount - 1
            ChooseRowRepresentative(iRow, aeRowSizingMethods(iRow), aiRowRepresentatives(iRow), aoRowADPs(iRow))
        Next

        'set our measurement (and EUEF) sizing methods to the new values.
        Dim bAllFixedW As Boolean = DoAllColumnsEqualSizingMethodFromCells(MeasurementSizingMethods.Fixed)
        ' All columns Fixed make the grid width Fixed. With a single column the grid adopts that
        ' column's method. With several mixed columns the grid's width method is left as it was.
        If bAllFixedW = True Then
            SetMeasurementSizingMethod(ExtendedMeasurementTypes.Width, MeasurementSizingMethods.Fixed, MeasurementSizingMethodReasons.None)
        Else
            If ColumnCount = 1 Then _
                SetMeasurementSizingMethod(ExtendedMeasurementTypes.Width, aeColSizingMethods(0), MeasurementSizingMethodReasons.None)
        End If
        ' The previous method is captured before it is overwritten, so the branch below can tell a
        ' switch from KeepSize to GrowSize.
        Dim initColSizingMethod As ADPGridSizingMethods = ColumnSizingMethod
        ' GrowSize exactly when every column is Fixed: the grid width then follows its cells
        ' instead of constraining them.
        If bAllFixedW = True Then ColumnSizingMethod = ADPGridSizingMethods.GrowSize Else ColumnSizingMethod = ADPGridSizingMethods.KeepSize
        Dim bAllFixedH As Boolean = DoAllRowsEqualSizingMethodFromCells(MeasurementSizingMethods.Fixed)
        If bAllFixedH = True Then
            SetMeasurementSizingMethod(ExtendedMeasurementTypes.Height, MeasurementSizingMethods.Fixed, MeasurementSizingMethodReasons.None)
        Else
            If RowCount = 1 Then _
                SetMeasurementSizingMethod(ExtendedMeasurementTypes.Height, aeRowSizingMethods(0), MeasurementSizingMethodReasons.None)
        End If
        Dim initRowSizingMethod As ADPGridSizingMethods = RowSizingMethod
        If bAllFixedH = True Then RowSizingMethod = ADPGridSizingMethods.GrowSize Else RowSizingMethod = ADPGridSizingMethods.KeepSize

        'our 'initial' guesstimates of the widths we should be (provided we're using Grow).
        Dim adSimpleWidths(ColumnCount - 1) As Double
        ' When True, a growing grid keeps its current Width and spreads it over the columns
        ' instead of resizing itself to the cells.
        Dim bDescendingColWidthsOK As Boolean = False
        ' Double.MinValue marks that no new grid width is requested; any real total replaces it.
        Dim dTotalColWidth As Double = Double.MinValue 'used if child resize.

        If ColumnSizingMethod = ADPGridSizingMethods.GrowSize Then

            ' A FromParent pass triggered by a single-column grid keeps the current size.
            ' LastRecalculationSource must not be Nothing here because it is dereferenced.
            If (RecalculationDirection = RecalculationDirections.FromParent) AndAlso _
               (LastRecalculationSource.ADPManagerType = ADPManagerTypes.GridManager) AndAlso _
               (CType(LastRecalculationSource, AADPGridManager).ColumnCount = 1) Then

                'If changing from fixed in FromParent situation triggered by a single column sizing change, then keep our size.
                bDescendingColWidthsOK = True

            ElseIf initColSizingMethod = ADPGridSizingMethods.KeepSize AndAlso _
                   RecalculationDirection <> RecalculationDirections.FromChild AndAlso ColumnCount = 1 AndAlso Width > 0 Then

                'If changing from fixed not from a child, then keep our size.
                bDescendingColWidthsOK = True

            Else

                ' The new grid width is the sum of each column representative's rectangular width.
                ' Example: representatives of 30 and 45 give 75.
                Dim dTotalWidth As Double = 0
                For i As Integer = 0 To ColumnCount - 1
                    adSimpleWidths(i) = GetRectangularCellWidth(aiColRepresentatives(i), i)
                    dTotalWidth += adSimpleWidths(i)
                Next
                dTotalColWidth = dTotalWidth

            End If

        ElseIf RecalculationDirection = RecalculationDirections.FromChild AndAlso _
               ColumnCount = 1 AndAlso _
               aeColSizingMethods(0) = MeasurementSizingMethods.Proportional AndAlso _
               GetMeasurementSizingMethod(ExtendedMeasurementTypes.Width) = MeasurementSizingMethods.Proportional Then

            'pass in the "growth" so that we don't lose the proportional size.
            dTotalColWidth = GetRectangularCellWidth(aiColRepresentatives(0), 0)

        End If

        ' Applies the computed width to this ADP through the dimensioning calculator; the error
        ' list is created and not inspected.
        If dTotalColWidth > Double.MinValue Then
            Dim oCalculator As New DimensioningTemplateCalculator
            Dim oErrors As New DimensioningTemplateRecalculateErrorList
            oCalculator.ChangeMeasurement(Me, MeasurementTypes.Width, dTotalColWidth, oErrors)
        End If

        'our 'initial' guesstimates of the heights we should be (provided we're using Grow).
        Dim adSimpleHeights(RowCount - 1) As Double
        ' Height counterpart of bDescendingColWidthsOK.
        Dim bDescendingRowHeightsOK As Boolean = False
        Dim dTotalRowHeight As Double = Double.MinValue 'used if child resize.

        If RowSizingMethod = ADPGridSizingMethods.GrowSize Then

            ' Mirror of the column rule: a FromParent pass from a single-row grid keeps the
            ' current height.
            If (RecalculationDirection = RecalculationDirections.FromParent) AndAlso _
               (LastRecalculationSource.ADPManagerType = ADPManagerTypes.GridManager) AndAlso _
               (CType(LastRecalculationSource, AADPGridManager).RowCount = 1) Then

                'If changing from fixed in FromParent situation triggered by a single row sizing change, then keep our size.
                bDescendingRowHeightsOK = True

            ElseIf initRowSizingMethod = ADPGridSizingMethods.KeepSize AndAlso _
                   RecalculationDirection <> RecalculationDirections.FromChild AndAlso RowCount = 1 AndAlso Height > 0 Then

                'If changing from fixed not from a child, then keep our size.
                bDescendingRowHeightsOK = True

            Else

                ' The new grid height is the sum of each row representative's rectangular height.
                ' Example: 20 and 35 give 55.
                Dim dTotalHeight As Double = 0
                For i As Integer = 0 To RowCount - 1
                    adSimpleHeights(i) = GetRectangularCellHeight(i, aiRowRepresentatives(i))
                    dTotalHeight += adSimpleHeights(i)
                Next
                dTotalRowHeight = dTotalHeight

            End If

        ElseIf RecalculationDirection = RecalculationDirections.FromChild AndAlso _
               RowCount = 1 AndAlso _
               aeRowSizingMethods(0) = MeasurementSizingMethods.Proportional AndAlso _
               GetMeasurementSizingMethod(ExtendedMeasurementTypes.Height) = MeasurementSizingMethods.Proportional Then

            'pass in the "growth" so that we don't lose the proportional size.
            dTotalRowHeight = GetRectangularCellHeight(0, aiRowRepresentatives(0))

        End If

        ' Applies the computed height the same way as the width above; skipped while the sentinel
        ' is untouched.
        If dTotalRowHeight > Double.MinValue Then
            Dim oCalculator As New DimensioningTemplateCalculator
            Dim oErrors As New DimensioningTemplateRecalculateErrorList
            oCalculator.ChangeMeasurement(Me, MeasurementTypes.Height, dTotalRowHeight, oErrors)
        End If

        'check if we're a single cell and want to copy the components from the single cell.
        If RecalculationDirection = RecalculationDirections.FromChild AndAlso RowCount = 1 AndAlso ColumnCount = 1 Then
            ' A 1×1 grid updated from its child copies the child's outline, so the grid's shape
            ' follows its single cell before the base recalculation runs.
            Dim oCellADP As AAdvacnedDrawingParametric = GetCellADP(0, 0)
            If oCellADP Is Nothing = False AndAlso oCellADP.Components.Count > 0 Then
                SimpleCopyFromExisting(oCellADP)
            End If
        End If

        '===============================================================================================================================
        'BEGIN BASE RECALCULATION.

        MyBase.EUEFManagerRecalculate(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        'run the column algorithm.
        If ColumnSizingMethod = ADPGridSizingMethods.KeepSize Then
            ' KeepSize shares the current Width among the columns. In GrowSize without the
            ' descending flag, adSimpleWidths already holds the representative widths the grid was
            ' just resized to.
            adSimpleWidths = CalculateColumnWidths(aeColSizingMethods, aiColRepresentatives, aoColADPs)
        ElseIf bDescendingColWidthsOK = True Then

            ' With several columns the computed widths are rescaled so that the unlocked columns
            ' absorb any gap between their total and the current Width, while locked columns keep
            ' theirs.
            If ColumnCount > 1 Then

                adSimpleWidths = CalculateColumnWidths(aeColSizingMethods, aiColRepresentatives, aoColADPs)
                Dim dExistingWidthTotal As Double = 0
                Dim dLockedWidthTotal As Double = 0
                For i As Integer = 0 To UBound(adSimpleWidths)
                    If ColumnDefinitions(i).Locked = False Then
                        dExistingWidthTotal += adSimpleWidths(i)
                    Else
                        dLockedWidthTotal += adSimpleWidths(i)
                    End If
                Next

                ' Example: Width 100 with widths 30 (locked), 40 and 50 totals 120. The unlocked
                ' pair is scaled into 70: 40/90×70 ≈ 31.11 and 50/90×70 ≈ 38.89.
                If Math.Abs((dExistingWidthTotal + dLockedWidthTotal) - Width) > 0.001 Then

                    If dExistingWidthTotal > 0 Then

                        For i As Integer = 0 To ColumnCount - 1
                            If ColumnDefinitions(i).Locked = False Then
                                adSimpleWidths(i) = ((adSimpleWidths(i) / (dExistingWidthTotal)) * (Width - dLockedWidthTotal))
                            End If
                        Next

                    Else

                        ' If every unlocked width is zero they split the leftover evenly. Example:
                        ' Width 100, locked 30, two unlocked columns get 35 each. If all columns
                        ' are locked nothing changes.
                        Dim iCountNonLocked As Integer = 0
                        For i As Integer = 0 To ColumnCount - 1
                            If ColumnDefinitions(i).Locked = False Then iCountNonLocked += 1
                        Next
                        If iCountNonLocked > 0 Then
                            For i As Integer = 0 To ColumnCount - 1
                                If ColumnDefinitions(i).Locked = False Then
                                    adSimpleWidths(i) = ((Width - dLockedWidthTotal) / iCountNonLocked)
                                End If
                            Next
                        End If

                    End If

                End If

            Else
                ' A single column simply takes the whole grid width.
                adSimpleWidths(0) = Width
            End If

        End If

        'run the row algorithm.
        If RowSizingMethod = ADPGridSizingMethods.KeepSize Then
            ' Row counterpart of the column step: KeepSize shares Height, and the descending case
            ' rescales the unlocked rows to fit.
            adSimpleHeights = CalculateRowHeights(aeRowSizingMethods, aiRowRepresentatives, aoRowADPs)
        ElseIf bDescendingRowHeightsOK = True Then

            If RowCount > 1 Then

                adSimpleHeights = CalculateRowHeights(aeRowSizingMethods, aiRowRepresentatives, aoRowADPs)
                Dim dExistingHeightTotal As Double = 0
                Dim dLockedHeightTotal As Double = 0
                For i As Integer = 0 To UBound(adSimpleHeights)
                    If RowDefinitions(i).Locked = False Then
                        dExistingHeightTotal += adSimpleHeights(i)
                    Else
                        dLockedHeightTotal += adSimpleHeights(i)
                    End If
                Next

                ' Example: Height 60 with rows 20 (locked) and 50 totals 70; the unlocked row is
                ' scaled to 50/50×40 = 40.
                If Math.Abs((dExistingHeightTotal + dLockedHeightTotal) - Height) > 0.001 Then

                    If dExistingHeightTotal > 0 Then

                        For i As Integer = 0 To RowCount - 1
                            If RowDefinitions(i).Locked = False Then
                                adSimpleHeights(i) = ((adSimpleHeights(i) / (dExistingHeightTotal)) * (Height - dLockedHeightTotal))
                            End If
                        Next

                    Else

                        ' All unlocked heights zero: each unlocked row gets an equal part of
                        ' Height minus the locked total.
                        Dim iCountNonLocked As Integer = 0
                        For i As Integer = 0 To RowCount - 1
                            If RowDefinitions(i).Locked = False Then iCountNonLocked += 1
                        Next
                        If iCountNonLocked > 0 Then
                            For i As Integer = 0 To RowCount - 1
                                If RowDefinitions(i).Locked = False Then
                                    adSimpleHeights(i) = ((Height - dLockedHeightTotal) / iCountNonLocked)
                                End If
                            Next
                        End If

                    End If

                End If

            Else
                ' A single row takes the whole grid height.
                adSimpleHeights(0) = Height
            End If

        End If

        '-------------------------------------------------------------------------------------------
        'Do horz/vert fit for the cell the recalculation came from.

        If RecalculationDirection = RecalculationDirections.FromChild AndAlso (RowCount > 1 Or ColumnCount > 1) Then
            ' In a multi-cell grid, the cell that triggered a child recalculation is re-cut to its
            ' slice, and a Fixed column or row is widened or narrowed by however much the child's
            ' size differs from the re-cut cell.
            Dim oPositions As List(Of ADPGridPosition) = GetADPPosition(LastRecalculationSource)
            Dim oSelectedADP As AAdvacnedDrawingParametric = LastRecalculationSource
            ' The source's size is captured before the cell is re-cut below, so the comparison
            ' further down measures how much the re-cut changed it.
            Dim dADPWidth As Double = RecalculationSource.Width
            Dim dADPHeight As Double = RecalculationSource.Height
            ' If RecalculationSource is a descendant of the triggering cell, that descendant is
            ' compared instead of the cell itself.
            Dim oSelectedADPChildren As New List(Of AAdvacnedDrawingParametric)(oSelectedADP.GetChildADPs(True))
            If oSelectedADPChildren.Contains(RecalculationSource) = True Then
                oSelectedADP = oSelectedADPChildren.Item(oSelectedADPChildren.IndexOf(RecalculationSource))
            End If

            ' An ADP spanning several cells is handled at its first position in row-major order
            ' only.
            If oPositions.Count > 0 Then
                Dim oFirstPos As ADPGridPosition = oPositions.Item(0)
                Dim dWidthToUse As Double = adSimpleWidths(oFirstPos.Column)
                Dim dHeightToUse As Double = adSimpleHeights(oFirstPos.Row)

                ' The slice's left and top edges are the grid origin plus the widths of the
                ' preceding columns and the heights of the preceding rows.
                Dim dLeft As Double = StartX
                Dim dTop As Double = StartY
                For iCol As Integer = 0 To oFirstPos.Column - 1
                    dLeft += adSimpleWidths(iCol)
                Next
                For iRow As Integer = 0 To oFirstPos.Row - 1
                    dTop += adSimpleHeights(iRow)
                Next

                Dim oSqThing As New GeneralShapeParametric
                oSqThing.Shape = ExtendedShapes.Rectangle
                oSqThing.StartX = dLeft
                oSqThing.StartY = dTop
                oSqThing.Width = dWidthToUse
                oSqThing.Height = dHeightToUse

                Dim oSqThing2 As AAdvacnedDrawingParametric = Nothing
                'Using oSqThing as the info, copy the corresponding region into the cell.
                If (RowCount = 1 AndAlso ColumnCount = 1) Then
                    oSqThing2 = Me
                Else
                    ' Turning off automatic shape calculation and recalculating gives the
                    ' rectangle its EndX and EndY from the start and size set above.
                    oSqThing.AutoCalculateShape = False
                    oSqThing.Recalculate()
                    ' In a rectangular grid, a slice inside the grid's right and bottom edges
                    ' (0.001 tolerance) is used as is; otherwise the slice is clipped against the
                    ' grid's own outline with GetIntersectionObject.
                    If Me.Shape = ExtendedShapes.Rectangle AndAlso oSqThing.EndX < (Me.EndX + 0.001) AndAlso (oSqThing.EndY < Me.EndY + 0.001) Then
                        oSqThing2 = oSqThing
                    Else
                        oSqThing2 = GetIntersectionObject(oSqThing)
                    End If
                End If
                ' Only a region with components is copied into the cell; the cell is then
                ' recalculated FromParent with this grid as the last source.
                If oSqThing2 Is Nothing = False AndAlso oSqThing2.Components.Count > 0 Then
                    Me.Cells(oFirstPos.Row, oFirstPos.Column).SimpleCopyFromExisting(oSqThing2)
                    Me.Cells(oFirstPos.Row, oFirstPos.Column).Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)

                End If

                ' Only Fixed columns absorb the child's size change. Example: the child reached 60
                ' but the re-cut cell is 50, so 10 is added to the column slice.
                If aeColSizingMethods(oFirstPos.Column) = MeasurementSizingMethods.Fixed AndAlso _
                        Math.Abs(oSelectedADP.Width - dADPWidth) > 0.001 Then

                    adSimpleWidths(oFirstPos.Column) += (dADPWidth - oSelectedADP.Width)

                End If
                ' Row counterpart: a Fixed row's slice changes by the triggering cell's height
                ' difference.
                If aeRowSizingMethods(oFirstPos.Row) = MeasurementSizingMethods.Fixed AndAlso _
                        Math.Abs(oSelectedADP.Height - dADPHeight) > 0.001 Then

                    adSimpleHeights(oFirstPos.Row) += (dADPHeight - oSelectedADP.Height)

                End If

            End If
        End If

        '----------------------------------------------------------------------------------------------
        'set the cell positions & delta's.
        Dim dCurrentY As Double = StartY
        ' Places cells row by row from StartY, and within each row column by column from StartX,
        ' accumulating the slice sizes.
        For iRow As Integer = 0 To RowCount - 1
            Dim dCurrentX As Double = StartX
            Dim dCurrentHeight As Double = adSimpleHeights(iRow)
            For iCol As Integer = 0 To ColumnCount - 1
                ' Empty cells get no geometry and no delta update.
                If Cells(iRow, iCol) Is Nothing = False Then

                    Dim oSqThing As New GeneralShapeParametric
                    Dim dCurrentWidth As Double = adSimpleWidths(iCol)
                    ' When both slice sizes exceed 0.001 the cell receives the full cut region.
                    ' Otherwise only the positive dimension and the position are set directly.
                    If dCurrentWidth > 0.001 AndAlso dCurrentHeight > 0.001 Then

                        oSqThing.Shape = ExtendedShapes.Rectangle
                        oSqThing.StartX = dCurrentX
                        oSqThing.StartY = dCurrentY
                        oSqThing.Width = dCurrentWidth
                        oSqThing.Height = dCurrentHeight

                        'Using oSqThing as the info, copy the corresponding region into the cell(i,j).
                        Dim oSqThing2 As AAdvacnedDrawingParametric = Nothing
                        ' A 1×1 grid copies its whole outline into the cell instead of building a
                        ' slice region.
                        If (RowCount = 1 AndAlso ColumnCount = 1) Then
                            oSqThing2 = Me
                        Else
                            ' Same region choice as in the child-fit step: the plain rectangle
                            ' when it fits inside a rectangular grid, otherwise its intersection
                            ' with the grid outline.
                            oSqThing.AutoCalculateShape = False
                            oSqThing.Recalculate()
                            If Me.Shape = ExtendedShapes.Rectangle AndAlso oSqThing.EndX < (Me.EndX + 0.001) AndAlso (oSqThing.EndY < Me.EndY + 0.001) Then
                                oSqThing2 = oSqThing
                            Else
                                oSqThing2 = GetIntersectionObject(oSqThing)
                            End If
                        End If
                        If oSqThing2 Is Nothing = False AndAlso oSqThing2.Components.Count > 0 Then
                            Me.Cells(iRow, iCol).SimpleCopyFromExisting(oSqThing2)
                        End If
                        ' Each cell is recalculated FromParent with this grid as the last source,
                        ' even when no region was copied into it.
                        Me.Cells(iRow, iCol).Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)

                        ' The ratios record how far the recalculated cell drifted from its slice.
                        ' Example: slice 50, cell width 48, delta 0.96; the next
                        ' GetRectangularCellWidth returns 48/0.96 = 50.
                        CellWidthDeltas(iRow, iCol) = (Cells(iRow, iCol).Width / dCurrentWidth)
                        CellHeightDeltas(iRow, iCol) = (Cells(iRow, iCol).Height / dCurrentHeight)

                        ' A 0/0 ratio gives NaN, which is reset to 1 so later divisions stay
                        ' finite.
                        If Double.IsNaN(CellWidthDeltas(iRow, iCol)) = True Then CellWidthDeltas(iRow, iCol) = 1
                        If Double.IsNaN(CellHeightDeltas(iRow, iCol)) = True Then CellHeightDeltas(iRow, iCol) = 1

                        dCurrentX += dCurrentWidth
                    Else
                        ' A zero-height slice: only StartX, StartY and Width are forced, then the
                        ' cell is recalculated.
                        If dCurrentWidth > 0.001 Then
                            Cells(iRow, iCol).StartX = dCurrentX
                            Cells(iRow, iCol).StartY = dCurrentY
                            'this may force a ~.0005 shift.
                            Cells(iRow, iCol).Width = dCurrentWidth
                            Cells(iRow, iCol).Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
                            CellWidthDeltas(iRow, iCol) = (Cells(iRow, iCol).Width / dCurrentWidth)
                            CellHeightDeltas(iRow, iCol) = (Cells(iRow, iCol).Height / dCurrentHeight)
                            If Double.IsNaN(CellWidthDeltas(iRow, iCol)) = True Then CellWidthDeltas(iRow, iCol) = 1
                            If Double.IsNaN(CellHeightDeltas(iRow, iCol)) = True Then CellHeightDeltas(iRow, iCol) = 1
                        ElseIf dCurrentHeight > 0.001 Then
                            Cells(iRow, iCol).StartX = dCurrentX
                            Cells(iRow, iCol).StartY = dCurrentY
                            'this may force a ~.0005 shift.
                            Cells(iRow, iCol).Height = dCurrentHeight
                            Cells(iRow, iCol).Recalculate(RecalculationSource, Me, RecalculationDirections.FromParent)
                            CellWidthDeltas(iRow, iCol) = (Cells(iRow, iCol).Width / dCurrentWidth)
                            CellHeightDeltas(iRow, iCol) = (Cells(iRow, iCol).Height / dCurrentHeight)
                            If Double.IsNaN(CellWidthDeltas(iRow, iCol)) = True Then CellWidthDeltas(iRow, iCol) = 1
                            If Double.IsNaN(CellHeightDeltas(iRow, iCol)) = True Then CellHeightDeltas(iRow, iCol) = 1
                        End If
                        ' X advances past the slice even when the cell was only partly sized.
                        dCurrentX += dCurrentWidth
                    End If

                End If
            Next
            dCurrentY += dCurrentHeight
        Next

        'set the row/column sizing methods.
        For iRow As Integer = 0 To RowCount - 1
            ' Definitions are rewritten from this pass: the method comes from the cells, the value
            ' is the final slice size, and SizingApplied is set so the next CalculateRowHeights
            ' can spot rows whose cells have changed since.
            RowDefinitions(iRow).SizingMethod = MeasSM2RowSM(aeRowSizingMethods(iRow))
            RowDefinitions(iRow).Value = adSimpleHeights(iRow)
            RowDefinitions(iRow).SizingApplied = True
            RowDefinitions(iRow).TempLocked = False
        Next
        For iCol As Integer = 0 To ColumnCount - 1
            ' Same write-back for columns; the Value stored here is what
            ' ChooseColumnRepresentative and CalculateColumnWidths compare against next time.
            ColumnDefinitions(iCol).SizingMethod = MeasSM2ColSM(aeColSizingMethods(iCol))
            ColumnDefinitions(iCol).Value = adSimpleWidths(iCol)
            ColumnDefinitions(iCol).SizingApplied = True
            ColumnDefinitions(iCol).TempLocked = False
        Next

        ' Raised only after every cell is placed and every definition updated.
        OnRecalculated(RecalculationSource, LastRecalculationSource, RecalculationDirection)

        'if we end up syncing our PK params, then sync the window we represent, if any.
        If SyncingEnabled = True Then OnSyncToWindowRequestedFromRecalculation(RecalculationSource, LastRecalculationSource, RecalculationDirection)

    End Sub


    ''' <summary>
    ''' Picks the cell that stands for a column's width. For a Fixed or Proportional column it looks
    ''' among the cells with that width method and keeps the one whose rectangular width differs
    ''' most from the column's stored Value, skipping later candidates that are shared with other
    ''' cells. Otherwise it takes the widest unshared cell. The ByRef row and ADP are left as passed
    ''' when nothing qualifies. Example: Value 50 with widths 50, 62 and 45 gives differences 0, 12
    ''' and 5, so row 1 is chosen.
    ''' </summary>
    Public Sub ChooseColumnRepresentative(ByVal column As Integer, ByRef newSizingMethod As MeasurementSizingMethods, ByRef chosenRow As Integer, ByRef chosenADP As AAdvacnedDrawingParametric)

        newSizingMethod = GetColumnSizingMethodFromCells(column)

        Dim bDoDefaultMethod As Boolean = True
        'find the representative column.
        Select Case newSizingMethod

            Case MeasurementSizingMethods.Fixed, MeasurementSizingMethods.Proportional

                Dim aiPossibleRows As List(Of Integer) = GetColumnCellsByWidthSizingMethod(column, newSizingMethod)

                If aiPossibleRows.Count <> 0 Then

                    'prioritize ADP's that are unique to us (not shared with multiple cells)
                    Dim oRowDef As ADPGridManagerColumn = ColumnDefinitions(column)
                    ' The first matching row is the starting candidate and is not put through the
                    ' shared-cell test; only later candidates are.
                    Dim iCandidate As Integer = aiPossibleRows.Item(0)
                    Dim dCandidateDifference As Double = Math.Abs(GetRectangularCellWidth(iCandidate, column) - oRowDef.Value)

                    For iNewItem As Integer = 1 To aiPossibleRows.Count - 1
                        Dim iNewCandidate As Integer = aiPossibleRows.Item(iNewItem)
                        Dim oPositions As List(Of ADPGridPosition) = GetADPPosition(Cells(iNewCandidate, column))
                        ' The empty Then branch skips ADPs that occupy more than one cell.
                        If oPositions Is Nothing = False AndAlso oPositions.Count > 1 Then
                        Else
                            Dim dNewDifference As Double = Math.Abs(GetRectangularCellWidth(iNewCandidate, column) - oRowDef.Value)
                            If dNewDifference > dCandidateDifference Then
                                iCandidate = iNewCandidate
                                dCandidateDifference = dNewDifference
                            End If
                        End If
                    Next

                    chosenRow = iCandidate
                    chosenADP = Cells(iCandidate, column)

                    bDoDefaultMethod = False

                End If

        End Select

        If bDoDefaultMethod = True Then

            Dim dBiggestWidth As Double = Double.MinValue
            For iRow As Integer = 0 To RowCount - 1
                If Cells(iRow, column) Is Nothing = False Then
                    Dim oPositions As List(Of ADPGridPosition) = GetADPPosition(Cells(iRow, column))
                    If oPositions Is Nothing = False AndAlso oPositions.Count > 1 Then
                    Else
                        ' Double.MinValue marks that nothing has been chosen yet; afterwards only
                        ' a strictly wider cell replaces the current choice.
                        If dBiggestWidth = Double.MinValue OrElse dBiggestWidth < Cells(iRow, column).Width Then
                            chosenRow = iRow
                            chosenADP = Cells(iRow, column)
                            dBiggestWidth = Cells(iRow, column).Width
                        End If
                    End If
                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' Row counterpart of ChooseColumnRepresentative, using rectangular heights, the row
    ''' definition's Value, and the tallest unshared cell as the fallback.
    ''' </summary>
    Public Sub ChooseRowRepresentative(ByVal row As Integer, ByRef newSizingMethod As MeasurementSizingMethods, ByRef chosenCol As Integer, ByRef chosenADP As AAdvacnedDrawingParametric)

        newSizingMethod = GetRowSizingMethodFromCells(row)

        Dim bDoDefaultMethod As Boolean = True
        'find the representative row.
        Select Case newSizingMethod

            Case MeasurementSizingMethods.Fixed, MeasurementSizingMethods.Proportional

                Dim aiPossibleColumns As List(Of Integer) = GetRowCellsByHeightSizingMethod(row, newSizingMethod)

                If aiPossibleColumns.Count <> 0 Then

                    'prioritize ADP's that are unique to us (not shared with multiple cells)
                    Dim oRowDef As ADPGridManagerRow = RowDefinitions(row)
                    ' The first candidate starts as the choice; later ones replace it only when
                    ' unshared and further from the stored row value.
                    Dim iCandidate As Integer = aiPossibleColumns(0)
                    Dim dCandidateDifference As Double = Math.Abs(GetRectangularCellHeight(row, iCandidate) - oRowDef.Value)

                    For iNewItem As Integer = 1 To aiPossibleColumns.Count - 1
                        Dim iNewCandidate As Integer = aiPossibleColumns.Item(iNewItem)
                        Dim oPositions As List(Of ADPGridPosition) = GetADPPosition(Cells(row, iNewCandidate))
                        If oPositions Is Nothing = False AndAlso oPositions.Count > 1 Then
                        Else
                            Dim dNewDifference As Double = Math.Abs(GetRectangularCellHeight(row, iNewCandidate) - oRowDef.Value)
                            If dNewDifference > dCandidateDifference Then
                                iCandidate = iNewCandidate
                                dCandidateDifference = dNewDifference
                            End If
                        End If
                    Next

                    chosenCol = iCandidate
                    chosenADP = Cells(row, iCandidate)

                    bDoDefaultMethod = False

                End If

        End Select

        If bDoDefaultMethod = True Then

            Dim dBiggestHeight As Double = Double.MinValue
            For iCol As Integer = 0 To ColumnCount - 1
                If Cells(row, iCol) Is Nothing = False Then
                    Dim oPositions As List(Of ADPGridPosition) = GetADPPosition(Cells(row, iCol))
                    If oPositions Is Nothing = False AndAlso oPositions.Count > 1 Then
                    Else
                        ' Keeps the tallest unshared cell; ties keep the earlier column.
                        If dBiggestHeight = Double.MinValue OrElse dBiggestHeight < Cells(row, iCol).Height Then
                            chosenCol = iCol
                            chosenADP = Cells(row, iCol)
                            dBiggestHeight = Cells(row, iCol).Height
                        End If
                    End If
                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' Computes column widths that fit the grid Width. Each column starts from a base: Fixed
    ''' columns use their representative's rectangular width, others the representative's
    ''' GetFixedWidth. Proportional columns then take their share of the leftover, Standard columns
    ''' split what remains by equal-sizing counts, and an overfull or all-Fixed underfull grid falls
    ''' back to an even split over unlocked columns. colRepresentativeADPs must be non-Nothing for
    ''' non-Fixed columns.
    ''' </summary>
    Public Overridable Function CalculateColumnWidths(ByVal colSizingMethods() As MeasurementSizingMethods, ByVal colRepresentatives() As Integer, ByVal colRepresentativeADPs() As AAdvacnedDrawingParametric) As Double()

        Dim adNewWidths(ColumnCount - 1) As Double

        'need to handle adjacent mull case, because all the contained sizing methods would resolve to standard, not stay as mull sizing.
        If CalculateMullColumnWidths(adNewWidths) = True Then
            ' A single row of mull cells is sized from the mull positions instead; see
            ' CalculateMullColumnWidths.
            Return adNewWidths
        End If


        Dim adSimpleWidths(ColumnCount - 1) As Double

        Dim dTotalWidth As Double = 0
        Dim iCountProportionals As Integer = 0
        Dim iCountStandards As Integer = 0
        For i As Integer = 0 To ColumnCount - 1
            Select Case colSizingMethods(i)
                Case MeasurementSizingMethods.Fixed
                    'the rep's width (no change because fixed).
                    adSimpleWidths(i) = GetRectangularCellWidth(colRepresentatives(i), i)
                    ' Fixed columns are final at this point; later steps only fill in the
                    ' Proportional and Standard entries.
                    adNewWidths(i) = adSimpleWidths(i)
                    dTotalWidth += adSimpleWidths(i)
                Case MeasurementSizingMethods.Proportional
                    iCountProportionals += 1
                    'keep the start size of the rep only for now. will adjust the measured portion to change the proportions.
                    adSimpleWidths(i) = colRepresentativeADPs(i).GetFixedWidth()
                    dTotalWidth += adSimpleWidths(i)
                Case Else
                    iCountStandards += 1
                    'keep the start size of the rep only for now.
                    adSimpleWidths(i) = colRepresentativeADPs(i).GetFixedWidth()
                    dTotalWidth += adSimpleWidths(i)
            End Select
        Next

        'the width we have left after applying the start sizes of the rep's.
        Dim dAdjustedWidth As Double = Width - dTotalWidth

        ' The regular path runs unless the bases overflow Width by more than 0.001, or fall short
        ' while every column is Fixed and nothing can stretch.
        Dim bRegularRecalculateStep As Boolean = True
        If dTotalWidth > (Width + 0.001) Then
            bRegularRecalculateStep = False
        ElseIf dTotalWidth < (Width - 0.001) AndAlso _
               iCountProportionals <= 0 AndAlso iCountStandards <= 0 Then
            bRegularRecalculateStep = False
        End If

        If bRegularRecalculateStep = True Then

            'if we have some, allow proportionally sized rep's to keep their diff's over their start sizes.
            If iCountProportionals <> 0 Then

                ' For each non-Fixed column the growth is its rectangular width minus its base,
                ' clamped at zero. A Proportional column that was laid out before, is at least
                ' 0.001 wide and now differs from its stored Value by more than 0.001 keeps its
                ' own growth and is tallied separately.
                Dim adSimpleWidthDiffs(ColumnCount - 1) As Double
                Dim dTotalWidthDiff As Double = 0
                Dim dRegularWidthDiff As Double = 0
                Dim dSpecialProWidthDiff As Double = 0
                Dim abProvidesOwnSpace(ColumnCount - 1) As Boolean
                For i As Integer = 0 To ColumnCount - 1
                    If colSizingMethods(i) <> MeasurementSizingMethods.Fixed Then
                        Dim dTheWidth As Double = GetRectangularCellWidth(colRepresentatives(i), i)
                        adSimpleWidthDiffs(i) = dTheWidth - adSimpleWidths(i)
                        If adSimpleWidthDiffs(i) < 0 Then adSimpleWidthDiffs(i) = 0
                        dTotalWidthDiff += adSimpleWidthDiffs(i)
                        If colSizingMethods(i) = MeasurementSizingMethods.Proportional AndAlso _
                                ColumnDefinitions(i).SizingApplied = True AndAlso dTheWidth >= 0.001 AndAlso Math.Abs(dTheWidth - (ColumnDefinitions(i).Value)) > 0.001 Then
                            abProvidesOwnSpace(i) = True
                        End If
                        If abProvidesOwnSpace(i) = True Then
                            dSpecialProWidthDiff += adSimpleWidthDiffs(i)
                        Else
                            dRegularWidthDiff += adSimpleWidthDiffs(i)
                        End If
                    End If
                Next

                Dim dFinalProportionalsTotal As Double = 0
                Dim adNewWidthDiffs(ColumnCount - 1) As Double
                'first test to see if we can fit the proportional requirements.
                Dim bNeedsProportionalShrink As Boolean = False
                ' First attempt: self-sized Proportional columns keep their growth; the others get
                ' the leftover, minus the self-sized growth, in the ratio of their growth to all
                ' regular growth, Standard columns included. Example: leftover 80 with growths 20
                ' (Proportional) and 10 (Standard) gives 20/30×80 ≈ 53.33.
                For i As Integer = 0 To ColumnCount - 1
                    If colSizingMethods(i) = MeasurementSizingMethods.Proportional Then
                        adNewWidthDiffs(i) = 0

                        If abProvidesOwnSpace(i) = True Then
                            adNewWidthDiffs(i) = adSimpleWidthDiffs(i)
                        ElseIf dRegularWidthDiff > 0 Then
                            Dim dDiffTotalRatio As Double = (adSimpleWidthDiffs(i) / dRegularWidthDiff)
                            adNewWidthDiffs(i) = dDiffTotalRatio * (dAdjustedWidth - dSpecialProWidthDiff)
                        End If

                        ' Any Proportional share under 0.001, or shares that together exceed the
                        ' leftover, forces the second attempt.
                        If adNewWidthDiffs(i) < 0.001 Then bNeedsProportionalShrink = True
                        dFinalProportionalsTotal += adNewWidthDiffs(i)
                    End If
                Next
                If bNeedsProportionalShrink = True OrElse (dFinalProportionalsTotal - dAdjustedWidth > 0.001) Then
                    dFinalProportionalsTotal = 0
                    bNeedsProportionalShrink = False

                    ' Second attempt: shares come from growth over all non-Fixed growth, and a
                    ' column with no growth gets 1/(proportionals + standards) of the leftover.
                    ' Example: one of each with no growth gives 0.5×80 = 40.
                    For i As Integer = 0 To ColumnCount - 1

                        adNewWidthDiffs(i) = 0
                        If colSizingMethods(i) = MeasurementSizingMethods.Proportional Then

                            If adSimpleWidthDiffs(i) < 0.001 OrElse dTotalWidthDiff < 0.001 Then
                                Dim dProportionalCrap As Double = 1 / (iCountProportionals + iCountStandards)
                                adNewWidthDiffs(i) = dProportionalCrap * dAdjustedWidth

                            Else

                                Dim dDiffTotalRatio As Double = (adSimpleWidthDiffs(i) / dTotalWidthDiff)
                                adNewWidthDiffs(i) = dDiffTotalRatio * dAdjustedWidth

                            End If

                            If adNewWidthDiffs(i) < 0.001 Then bNeedsProportionalShrink = True
                            dFinalProportionalsTotal += adNewWidthDiffs(i)

                        End If

                    Next
                    ' Still too large or too small: the shares are scaled by leftover/total.
                    ' Example: shares totalling 100 against a leftover of 80 are multiplied by
                    ' 0.8.
                    If bNeedsProportionalShrink = True OrElse (dFinalProportionalsTotal - dAdjustedWidth > 0.001) Then

                        Dim dPortionOfAdjustedWidth As Double = dAdjustedWidth / dFinalProportionalsTotal

                        For i As Integer = 0 To ColumnCount - 1
                            If colSizingMethods(i) = MeasurementSizingMethods.Proportional Then
                                adNewWidthDiffs(i) = (adNewWidthDiffs(i) * dPortionOfAdjustedWidth)
                            End If
                        Next

                        dFinalProportionalsTotal = dAdjustedWidth

                    End If

                End If

                For i As Integer = 0 To ColumnCount - 1

                    If colSizingMethods(i) = MeasurementSizingMethods.Proportional Then

                        ' A Proportional column's final width is its base plus its share.
                        adNewWidths(i) = adNewWidthDiffs(i) + adSimpleWidths(i)

                    End If

                Next

                'so the standards are allocated the adjusted width after proportional's grab what they're supposed to.
                dAdjustedWidth -= dFinalProportionalsTotal

            End If

            ' Standard columns split whatever the Proportional columns left. With nothing left
            ' they keep their bases.
            If iCountStandards <> 0 Then

                If dAdjustedWidth <= 0 Then

                    For i As Integer = 0 To ColumnCount - 1
                        If colSizingMethods(i) = MeasurementSizingMethods.Standard OrElse _
                            colSizingMethods(i) = MeasurementSizingMethods.NotSpecified Then

                            adNewWidths(i) = adSimpleWidths(i)

                        End If
                    Next

                Else

                    ' Each Standard column's weight is its representative's equal-sizing count. If
                    ' every count is zero, each column weighs 1 and the remainder is split evenly.
                    Dim aiEqualSizingCounts(ColumnCount - 1) As Integer
                    Dim iOverallTotalCount As Integer = 0

                    For i As Integer = 0 To ColumnCount - 1
                        If colSizingMethods(i) = MeasurementSizingMethods.Standard OrElse _
                            colSizingMethods(i) = MeasurementSizingMethods.NotSpecified Then

                            aiEqualSizingCounts(i) = colRepresentativeADPs(i).GetEqualSizingWidthCount()
                            iOverallTotalCount += aiEqualSizingCounts(i)

                        End If
                    Next

                    If iOverallTotalCount = 0 Then
                        'then set to simple grow evenly and divide by the num of STD's.
                        For i As Integer = 0 To ColumnCount - 1
                            If colSizingMethods(i) = MeasurementSizingMethods.Standard OrElse _
                                colSizingMethods(i) = MeasurementSizingMethods.NotSpecified Then

                                aiEqualSizingCounts(i) = 1

                            End If
                        Next

                        iOverallTotalCount = iCountStandards

                    End If

                    'next loop through standard's and allocate the equal increase numbers.
                    For i As Integer = 0 To ColumnCount - 1
                        If colSizingMethods(i) = MeasurementSizingMethods.Standard OrElse _
                            colSizingMethods(i) = MeasurementSizingMethods.NotSpecified Then

                            ' Example: remainder 30 with weights 1 and 2 adds 10 and 20 to the two
                            ' bases.
                            adNewWidths(i) = adSimpleWidths(i) + ((dAdjustedWidth * aiEqualSizingCounts(i)) / iOverallTotalCount)

                        End If
                    Next

                End If

            End If

        Else

            'the rep sizes don't fit. spread the width over the non-locked columns.
            Dim dLockedWidthTotal As Double = 0
            ' Fallback when the bases cannot fit: adNewWidths holds only the Fixed widths so far,
            ' and their sum is compared against Width.
            Dim dExistingWidthTotal As Double = 0
            Dim iCountNonLocked As Integer = ColumnCount
            For i As Integer = 0 To ColumnCount - 1
                If ColumnDefinitions(i).SizingMethod = ADPGridManagerColumnSizingMethods.Absolute Then
                    dExistingWidthTotal += adNewWidths(i)
                End If
                If ColumnDefinitions(i).Locked = True Then
                    dLockedWidthTotal += adSimpleWidths(i)
                    iCountNonLocked -= 1
                End If
            Next

            ' Unlocked columns share Width minus the locked columns' bases equally. Example: Width
            ' 100 with one locked column of 20 gives the other two 40 each. Locked columns are
            ' skipped, so a zero unlocked count is never divided by.
            If Math.Abs(dExistingWidthTotal - Width) > 0.001 Then
                For i As Integer = 0 To ColumnCount - 1
                    If ColumnDefinitions(i).Locked = False Then
                        adNewWidths(i) = ((Width - dLockedWidthTotal) / iCountNonLocked)
                    End If
                Next
            End If

        End If

        Return adNewWidths

    End Function

    ''' <summary>
    ''' Row counterpart of CalculateColumnWidths with heights, rowRepresentatives as column indices,
    ''' GetFixedHeight and GetEqualSizingHeightCount; the same base, proportional, standard and
    ''' fallback stages apply.
    ''' </summary>
    Public Overridable Function CalculateRowHeights(ByVal rowSizingMethods() As MeasurementSizingMethods, ByVal rowRepresentatives() As Integer, ByVal rowRepresentativeADPs() As AAdvacnedDrawingParametric) As Double()

        Dim adNewHeights(RowCount - 1) As Double

        'need to handle adjacent mull case, because all the contained sizing methods would resolve to standard, not stay as mull sizing.
        If CalculateMullRowHeights(adNewHeights) = True Then
            ' A single column of mull cells is sized from the mull positions instead.
            Return adNewHeights
        End If

        Dim adSimpleHeights(RowCount - 1) As Double

        Dim dTotalHeight As Double = 0
        Dim iCountProportionals As Integer = 0
        Dim iCountStandards As Integer = 0
        For i As Integer = 0 To RowCount - 1
            Select Case rowSizingMethods(i)
                Case MeasurementSizingMethods.Fixed
                    'the rep's height (no change because fixed).
                    adSimpleHeights(i) = GetRectangularCellHeight(i, rowRepresentatives(i))
                    adNewHeights(i) = adSimpleHeights(i)
                    dTotalHeight += adSimpleHeights(i)
                Case MeasurementSizingMethods.Proportional
                    iCountProportionals += 1
                    'keep the start size of the rep only for now. will adjust the measured portion to change the proportions.
                    adSimpleHeights(i) = rowRepresentativeADPs(i).GetFixedHeight()
                    dTotalHeight += adSimpleHeights(i)
                Case Else
                    iCountStandards += 1
                    'keep the start size of the rep only for now.
                    adSimpleHeights(i) = rowRepresentativeADPs(i).GetFixedHeight()
                    dTotalHeight += adSimpleHeights(i)
            End Select
        Next

        'the height we have left after applying the start sizes of the rep's.
        Dim dAdjustedHeight As Double = Height - dTotalHeight

        Dim bRegularRecalculateStep As Boolean = True
        If dTotalHeight > (Height + 0.001) Then
            bRegularRecalculateStep = False
        ElseIf dTotalHeight < (Height - 0.001) AndAlso _
               iCountProportionals <= 0 AndAlso iCountStandards <= 0 Then
            bRegularRecalculateStep = False
        End If

        If bRegularRecalculateStep = True Then

            'if we have some, allow proportionally sized rep's to keep their diff's over their start sizes.
            If iCountProportionals <> 0 Then

                Dim adSimpleHeightDiffs(RowCount - 1) As Double
                Dim dTotalHeightDiff As Double = 0
                Dim dRegularHeightDiff As Double = 0
                Dim dSpecialProHeightDiff As Double = 0
                Dim abProvidesOwnSpace(RowCount - 1) As Boolean
                For i As Integer = 0 To RowCount - 1
                    If rowSizingMethods(i) <> MeasurementSizingMethods.Fixed Then
                        Dim dTheHeight As Double = GetRectangularCellHeight(i, rowRepresentatives(i))
                        adSimpleHeightDiffs(i) = dTheHeight - adSimpleHeights(i)
                        If adSimpleHeightDiffs(i) < 0 Then adSimpleHeightDiffs(i) = 0
                        dTotalHeightDiff += adSimpleHeightDiffs(i)
                        ' Same self-sized test as for columns: a Proportional row already laid out
                        ' whose height moved away from its stored Value keeps its own growth.
                        If rowSizingMethods(i) = MeasurementSizingMethods.Proportional AndAlso _
                                RowDefinitions(i).SizingApplied = True AndAlso dTheHeight >= 0.001 AndAlso Math.Abs(dTheHeight - (RowDefinitions(i).Value)) > 0.001 Then
                            abProvidesOwnSpace(i) = True
                        End If
                        If abProvidesOwnSpace(i) = True Then
                            dSpecialProHeightDiff += adSimpleHeightDiffs(i)
                        Else
                            dRegularHeightDiff += adSimpleHeightDiffs(i)
                        End If
                    End If
                Next

                Dim dFinalProportionalsTotal As Double = 0
                Dim adNewHeightDiffs(RowCount - 1) As Double
                'first test to see if we can fit the proportional requirements.
                Dim bNeedsProportionalShrink As Boolean = False
                For i As Integer = 0 To RowCount - 1
                    If rowSizingMethods(i) = MeasurementSizingMethods.Proportional Then
                        adNewHeightDiffs(i) = 0

                        ' First attempt, as for columns: self-sized rows keep their growth, and
                        ' the rest share the leftover by growth ratio.
                        If abProvidesOwnSpace(i) = True Then
                            adNewHeightDiffs(i) = adSimpleHeightDiffs(i)
                        ElseIf dRegularHeightDiff > 0 Then
                            Dim dDiffTotalRatio As Double = (adSimpleHeightDiffs(i) / dRegularHeightDiff)
                            adNewHeightDiffs(i) = dDiffTotalRatio * (dAdjustedHeight - dSpecialProHeightDiff)
                        End If

                        If adNewHeightDiffs(i) < 0.001 Then bNeedsProportionalShrink = True
                        dFinalProportionalsTotal += adNewHeightDiffs(i)
                    End If
                Next
                If bNeedsProportionalShrink = True OrElse (dFinalProportionalsTotal - dAdjustedHeight > 0.001) Then
                    dFinalProportionalsTotal = 0
                    bNeedsProportionalShrink = False

                    For i As Integer = 0 To RowCount - 1

                        adNewHeightDiffs(i) = 0
                        If rowSizingMethods(i) = MeasurementSizingMethods.Proportional Then

                            ' Second attempt: rows with no growth get 1/(proportionals +
                            ' standards) of the leftover, the others share it by their fraction of
                            ' total growth.
                            If adSimpleHeightDiffs(i) < 0.001 OrElse dTotalHeightDiff < 0.001 Then
                                Dim dProportionalCrap As Double = 1 / (iCountProportionals + iCountStandards)
                                adNewHeightDiffs(i) = dProportionalCrap * dAdjustedHeight

                            Else

                                Dim dDiffTotalRatio As Double = (adSimpleHeightDiffs(i) / dTotalHeightDiff)
                                adNewHeightDiffs(i) = dDiffTotalRatio * dAdjustedHeight

                            End If

                            If adNewHeightDiffs(i) < 0.001 Then bNeedsProportionalShrink = True
                            dFinalProportionalsTotal += adNewHeightDiffs(i)

                        End If

                    Next
                    If bNeedsProportionalShrink = True OrElse (dFinalProportionalsTotal - dAdjustedHeight > 0.001) Then

                        ' Final rescale so the Proportional shares sum exactly to the leftover
                        ' height.
                        Dim dPortionOfAdjustedHeight As Double = dAdjustedHeight / dFinalProportionalsTotal

                        For i As Integer = 0 To RowCount - 1
                            If rowSizingMethods(i) = MeasurementSizingMethods.Proportional Then
                                adNewHeightDiffs(i) = (adNewHeightDiffs(i) * dPortionOfAdjustedHeight)
                            End If
                        Next

                        dFinalProportionalsTotal = dAdjustedHeight

                    End If

                End If

                For i As Integer = 0 To RowCount - 1

                    If rowSizingMethods(i) = MeasurementSizingMethods.Proportional Then

                        adNewHeights(i) = adNewHeightDiffs(i) + adSimpleHeights(i)

                    End If

                Next

                'so the standards are allocated the adjusted height after proportional's grab what they're supposed to.
                dAdjustedHeight -= dFinalProportionalsTotal

            End If

            If iCountStandards <> 0 Then

                If dAdjustedHeight <= 0 Then

                    For i As Integer = 0 To RowCount - 1
                        If rowSizingMethods(i) = MeasurementSizingMethods.Standard OrElse _
                            rowSizingMethods(i) = MeasurementSizingMethods.NotSpecified Then

                            adNewHeights(i) = adSimpleHeights(i)

                        End If
                    Next

                Else

                    Dim aiEqualSizingCounts(RowCount - 1) As Integer
                    Dim iOverallTotalCount As Integer = 0

                    For i As Integer = 0 To RowCount - 1
                        If rowSizingMethods(i) = MeasurementSizingMethods.Standard OrElse _
                            rowSizingMethods(i) = MeasurementSizingMethods.NotSpecified Then

                            ' Each Standard row is weighted by its representative's equal-sizing
                            ' count; if all are zero, the rows share evenly.
                            aiEqualSizingCounts(i) = rowRepresentativeADPs(i).GetEqualSizingHeightCount()
                            iOverallTotalCount += aiEqualSizingCounts(i)

                        End If
                    Next

                    If iOverallTotalCount = 0 Then
                        'then set to simple grow evenly and divide by the num of STD's.
                        For i As Integer = 0 To RowCount - 1
                            If rowSizingMethods(i) = MeasurementSizingMethods.Standard OrElse _
                                rowSizingMethods(i) = MeasurementSizingMethods.NotSpecified Then

                                aiEqualSizingCounts(i) = 1

                            End If
                        Next

                        iOverallTotalCount = iCountStandards

                    End If

                    'next loop through standard's and allocate the equal increase numbers.
                    For i As Integer = 0 To RowCount - 1
                        If rowSizingMethods(i) = MeasurementSizingMethods.Standard OrElse _
                            rowSizingMethods(i) = MeasurementSizingMethods.NotSpecified Then

                            adNewHeights(i) = adSimpleHeights(i) + ((dAdjustedHeight * aiEqualSizingCounts(i)) / iOverallTotalCount)

                        End If
                    Next

                End If

            End If

        Else

            'the rep sizes don't fit. spread the height over the non-locked rows.
            Dim dLockedHeightTotal As Double = 0
            ' Fallback as for columns: the Absolute rows' heights are summed, and on mismatch the
            ' unlocked rows share Height minus the locked rows' bases equally.
            Dim dNonLockedHeightTotal As Double = 0
            Dim iCountNonLocked As Integer = RowCount
            For i As Integer = 0 To RowCount - 1
                If RowDefinitions(i).SizingMethod = ADPGridManagerRowSizingMethods.Absolute Then
                    dNonLockedHeightTotal += adNewHeights(i)
                End If
                If RowDefinitions(i).Locked = True Then
                    dLockedHeightTotal += adSimpleHeights(i)
                    iCountNonLocked -= 1
                End If
            Next

            If Math.Abs(dNonLockedHeightTotal - Height) > 0.001 Then
                For i As Integer = 0 To RowCount - 1
                    If RowDefinitions(i).Locked = False Then
                        adNewHeights(i) = ((Height - dLockedHeightTotal) / iCountNonLocked)
                    End If
                Next
            End If

        End If

        Return adNewHeights

    End Function


    ''' <summary>
    ''' For a single row of two or more cells, every one an AMullADP. Each horizontally oriented
    ''' mull keeps its own width at its own X; the columns between mulls share the gap evenly, and
    ''' the columns after the last mull share the space up to EndX. Returns False, leaving newWidths
    ''' untouched, if any cell is not a mull or no horizontal mull is found. Example: StartX 0, EndX
    ''' 100, cells A, mull at X 40 width 4, B give 40, 4 and 56.
    ''' </summary>
    Private Function CalculateMullColumnWidths(ByVal newWidths() As Double) As Boolean

        'case of a single row,
        If RowCount <> 1 OrElse ColumnCount < 2 Then Return False

        Dim adSimpleWidths(ColumnCount - 1) As Double
        Dim dPreviousX As Double = StartX

        Dim iPreviousChk As Integer = 0
        Dim bHasProvidedMullSizing As Boolean = False
        For iPrevCheckCol As Integer = 0 To ColumnCount - 1
            Dim oMullADP As AMullADP = TryCast(Cells(0, iPrevCheckCol), AMullADP)
            If oMullADP Is Nothing = True Then Return False

            If oMullADP.MullOrientation = MullOrientations.Horizontal Then

                bHasProvidedMullSizing = True

                ' A segmented mull is positioned by its SegmentedADP's StartX when that exists,
                ' otherwise by its own StartX.
                Dim oMullSegADP As AMullSegmentADP = TryCast(oMullADP, AMullSegmentADP)
                Dim dMullXCurr As Double
                If oMullSegADP IsNot Nothing AndAlso oMullSegADP.SegmentedADP IsNot Nothing Then
                    dMullXCurr = oMullSegADP.SegmentedADP.StartX
                Else
                    dMullXCurr = oMullADP.StartX
                End If

                If iPreviousChk < iPrevCheckCol Then

                    ' The gap from the previous boundary to this mull is divided among the columns
                    ' skipped since then. Example: a gap of 60 over two columns gives 30 each.
                    Dim dWidthToSpread As Double = (dMullXCurr - dPreviousX)
                    Dim dWidthEach As Double = (dWidthToSpread / (iPrevCheckCol - iPreviousChk))

                    For i As Integer = iPreviousChk To iPrevCheckCol - 1
                        adSimpleWidths(i) = dWidthEach
                    Next

                End If

                adSimpleWidths(iPrevCheckCol) = oMullADP.Width

                iPreviousChk = iPrevCheckCol + 1
                ' The next gap starts at this mull's right edge.
                dPreviousX = dMullXCurr + oMullADP.Width

            End If

        Next

        If iPreviousChk < ColumnCount Then

            'last slice of space.
            Dim dWidthToSpread As Double = (EndX - dPreviousX)
            Dim dWidthEach As Double = (dWidthToSpread / (ColumnCount - iPreviousChk))

            For i As Integer = iPreviousChk To ColumnCount - 1
                adSimpleWidths(i) = dWidthEach
            Next

        End If

        If bHasProvidedMullSizing = True Then
            'finalize new widths.
            Array.Copy(adSimpleWidths, newWidths, ColumnCount)
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Column counterpart for a single column of mull cells: vertically oriented mulls keep their
    ''' height at their Y, and the rows between them and after the last share the gaps up to EndY.
    ''' </summary>
    Private Function CalculateMullRowHeights(ByVal newHeights() As Double) As Boolean

        'case of a single column,
        If ColumnCount <> 1 OrElse RowCount < 2 Then Return False

        Dim adSimpleHeights(RowCount - 1) As Double
        Dim dPreviousY As Double = StartY

        Dim iPreviousChk As Integer = 0
        Dim bHasProvidedMullSizing As Boolean = False
        For iPrevCheckRow As Integer = 0 To RowCount - 1
            Dim oMullADP As AMullADP = TryCast(Cells(iPrevCheckRow, 0), AMullADP)
            If oMullADP Is Nothing = True Then Return False

            If oMullADP.MullOrientation = MullOrientations.Vertical Then

                bHasProvidedMullSizing = True

                Dim oMullSegADP As AMullSegmentADP = TryCast(oMullADP, AMullSegmentADP)
                Dim dMullYCurr As Double
                If oMullSegADP IsNot Nothing AndAlso oMullSegADP.SegmentedADP IsNot Nothing Then
                    dMullYCurr = oMullSegADP.SegmentedADP.StartY
                Else
                    dMullYCurr = oMullADP.StartY
                End If

                If iPreviousChk < iPrevCheckRow Then

                    ' The gap from the previous boundary to this mull's top is divided among the
                    ' rows skipped since then.
                    Dim dHeightToSpread As Double = (dMullYCurr - dPreviousY)
                    Dim dHeightEach As Double = (dHeightToSpread / (iPrevCheckRow - iPreviousChk))

                    For i As Integer = iPreviousChk To iPrevCheckRow - 1
                        adSimpleHeights(i) = dHeightEach
                    Next

                End If

                adSimpleHeights(iPrevCheckRow) = oMullADP.Height

                iPreviousChk = iPrevCheckRow + 1
                dPreviousY = dMullYCurr + oMullADP.Height

            End If

        Next

        If iPreviousChk < RowCount Then

            'last slice of space.
            Dim dHeightToSpread As Double = (EndY - dPreviousY)
            Dim dHeightEach As Double = (dHeightToSpread / (RowCount - iPreviousChk))

            For i As Integer = iPreviousChk To RowCount - 1
                adSimpleHeights(i) = dHeightEach
            Next

        End If

        If bHasProvidedMullSizing = True Then
            'finalize new heights.
            Array.Copy(adSimpleHeights, newHeights, RowCount)
            Return True
        Else
            Return False
        End If

    End Function


    ''' <summary>
    ''' Asks whether a parent may change this grid's width or height method. The base check runs
    ''' first and writes straight into output; the grid-specific check collects into a temporary
    ''' list that is appended only if it succeeds, so a refusal adds nothing from this level.
    ''' </summary>
    Public Overrides Function AllowParentChangeMySizingMethod(ByVal sourceADP As AAdvacnedDrawingParametric, ByVal lastSourceADP As AAdvacnedDrawingParametric, ByVal measurement As ExtendedMeasurementTypes, ByVal newSizingMethod As MeasurementSizingMethods, _
                                                              ByVal changeIfUserSpecified As Boolean, ByVal output As List(Of AAdvacnedDrawingParametric)) As Boolean

        Dim oTempOutput As New List(Of AAdvacnedDrawingParametric)

        'each sizingmethod directly applies to my children. only the children will have to worry about their own children.
        If MyBase.AllowParentChangeMySizingMethod(sourceADP, lastSourceADP, measurement, newSizingMethod, changeIfUserSpecified, output) = False Then
            Return False
        End If

        Select Case measurement
            Case ExtendedMeasurementTypes.Width
                If AllowParentChangeMyWidthSizingMethod(sourceADP, Me, newSizingMethod, changeIfUserSpecified, oTempOutput) = False Then
                    Return False
                End If
            Case ExtendedMeasurementTypes.Height
                If AllowParentChangeMyHeightSizingMethod(sourceADP, Me, newSizingMethod, changeIfUserSpecified, oTempOutput) = False Then
                    Return False
                End If
        End Select

        output.AddRange(oTempOutput)
        Return True

    End Function

    ''' <summary>
    ''' Asks whether a child may change its sizing method. The base check and the grid check both
    ''' collect into a temporary list that is appended to output only when both pass.
    ''' </summary>
    Public Overrides Function AllowChildSizingMethodChange(ByVal sourceADP As AAdvacnedDrawingParametric, ByVal lastSourceADP As AAdvacnedDrawingParametric, ByVal measurement As ExtendedMeasurementTypes, ByVal newSizingMethod As MeasurementSizingMethods, _
                                                           ByVal changeIfUserSpecified As Boolean, ByVal output As List(Of AAdvacnedDrawingParametric)) As Boolean

        Dim oTempOutput As New List(Of AAdvacnedDrawingParametric)

        'each sizingmethod directly applies to my children. only the children will have to worry about their own children.
        If MyBase.AllowChildSizingMethodChange(sourceADP, lastSourceADP, measurement, newSizingMethod, changeIfUserSpecified, oTempOutput) = False Then
            Return False
        End If

        Select Case measurement
            Case ExtendedMeasurementTypes.Width
                If AllowChildWidthSizingMethodChange(sourceADP, lastSourceADP, newSizingMethod, changeIfUserSpecified, oTempOutput) = False Then
                    Return False
                End If
            Case ExtendedMeasurementTypes.Height
                If AllowChildHeightSizingMethodChange(sourceADP, lastSourceADP, newSizingMethod, changeIfUserSpecified, oTempOutput) = False Then
                    Return False
                End If
        End Select

        output.AddRange(oTempOutput)
        Return True

    End Function


    ''' <summary>
    ''' Works out which columns must change. A single column changes when its derived method differs
    ''' from the new one; a multi-column grid that is all Fixed changes every column when the new
    ''' method is not Fixed. Each column is offered to its non-matching cells and accepted only if
    ''' all of them agree. Returns True when no column needs changing or at least one column was
    ''' accepted.
    ''' </summary>
    Private Function AllowParentChangeMyWidthSizingMethod(ByVal sourceADP As AAdvacnedDrawingParametric, ByVal lastSourceADP As AAdvacnedDrawingParametric, ByVal newSizingMethod As MeasurementSizingMethods, _
                                                          ByVal changeIfUserSpecified As Boolean, ByVal output As List(Of AAdvacnedDrawingParametric)) As Boolean

        Dim aiColumnsChanging As New List(Of Integer)(ColumnCount)
        If ColumnCount = 1 Then
            If GetColumnSizingMethodFromCells(0) <> newSizingMethod Then
                'change all cells in the 0th column.
                aiColumnsChanging.Add(0)
            End If
        ElseIf ColumnCount <> 0 AndAlso newSizingMethod <> MeasurementSizingMethods.Fixed AndAlso DoAllColumnsEqualSizingMethodFromCells(MeasurementSizingMethods.Fixed) = True Then
            'change _all_ columns if we have all fixed and if newsm<>fixed.
            For iCol As Integer = 0 To ColumnCount - 1
                aiColumnsChanging.Add(iCol)
            Next
        End If

        If aiColumnsChanging.Count = 0 Then Return True

        Dim bFlag As Boolean = False
        For Each iColumn As Integer In aiColumnsChanging
            Dim oCellADPNeedingChange As New List(Of AAdvacnedDrawingParametric)
            Dim bFlag2 As Boolean = False
            For iRow As Integer = 0 To RowCount - 1
                Dim oADP As AAdvacnedDrawingParametric = Cells(iRow, iColumn)
                If oADP Is Nothing = False AndAlso _
                       oADP.GetMeasurementSizingMethod(ExtendedMeasurementTypes.Width) <> newSizingMethod Then

                    ' Additions from the cell's own check and the cell itself go into this
                    ' column's list, which is dropped together if any cell in the column refuses.
                    If oADP.AllowParentChangeMySizingMethod(sourceADP, Me, ExtendedMeasurementTypes.Width, newSizingMethod, changeIfUserSpecified, oCellADPNeedingChange) = False Then
                        'nope. fail immediately.
                        bFlag2 = True
                        Exit For

                    Else

                        oCellADPNeedingChange.Add(oADP)

                    End If

                End If
            Next
            If bFlag2 = False Then
                bFlag = True
                output.AddRange(oCellADPNeedingChange)
            End If
        Next

        If bFlag = False Then Return False

        Return True

    End Function

    ''' <summary>
    ''' Row counterpart of AllowParentChangeMyWidthSizingMethod, checking each affected row's cells
    ''' against the new height method.
    ''' </summary>
    Private Function AllowParentChangeMyHeightSizingMethod(ByVal sourceADP As AAdvacnedDrawingParametric, ByVal lastSourceADP As AAdvacnedDrawingParametric, ByVal newSizingMethod As MeasurementSizingMethods, _
                                                           ByVal changeIfUserSpecified As Boolean, ByVal output As List(Of AAdvacnedDrawingParametric)) As Boolean

        Dim aiRowsChanging As New List(Of Integer)(RowCount)
        If RowCount = 1 Then
            If GetRowSizingMethodFromCells(0) <> newSizingMethod Then
                'change all cells in the 0th row.
                aiRowsChanging.Add(0)
            End If
        ElseIf RowCount <> 0 AndAlso newSizingMethod <> MeasurementSizingMethods.Fixed AndAlso DoAllRowsEqualSizingMethodFromCells(MeasurementSizingMethods.Fixed) = True Then
            'change all rows if we have all fixed.
            For iRow As Integer = 0 To RowCount - 1
                aiRowsChanging.Add(iRow)
            Next
        End If

        If aiRowsChanging.Count = 0 Then Return True

        Dim bFlag As Boolean = False
        For Each iRow As Integer In aiRowsChanging
            Dim oCellADPNeedingChange As New List(Of AAdvacnedDrawingParametric)
            Dim bFlag2 As Boolean = False
            For iCol As Integer = 0 To ColumnCount - 1
                Dim oADP As AAdvacnedDrawingParametric = Cells(iRow, iCol)
                If oADP Is Nothing = False AndAlso _
                       oADP.GetMeasurementSizingMethod(ExtendedMeasurementTypes.Height) <> newSizingMethod Then

                    If oADP.AllowParentChangeMySizingMethod(sourceADP, Me, ExtendedMeasurementTypes.Height, newSizingMethod, changeIfUserSpecified, oCellADPNeedingChange) = False Then
                        'nope. fail immediately.
                        bFlag2 = True
                        Exit For

                    Else

                        oCellADPNeedingChange.Add(oADP)

                    End If

                End If
            Next
            If bFlag2 = False Then
                bFlag = True
                output.AddRange(oCellADPNeedingChange)
            End If
        Next

        If bFlag = False Then Return False

        Return True

    End Function

    ''' <summary>
    ''' For every position of the changing child, the other cells in its column share its width, so
    ''' each must accept the new method and is added to output; any refusal fails the call. If the
    ''' grid's own width method differs from the new one, the grid checks whether it must follow as
    ''' well.
    ''' </summary>
    Private Function AllowChildWidthSizingMethodChange(ByVal sourceADP As AAdvacnedDrawingParametric, ByVal lastSourceADP As AAdvacnedDrawingParametric, ByVal newSizingMethod As MeasurementSizingMethods, _
                                                       ByVal changeIfUserSpecified As Boolean, ByVal output As List(Of AAdvacnedDrawingParametric)) As Boolean

        Dim oADPGridPositions As List(Of ADPGridPosition) = GetADPPosition(lastSourceADP)
        If oADPGridPositions.Count = 0 Then Return True

        For Each oADPGridPosition As ADPGridPosition In oADPGridPositions

            For iRow As Integer = 0 To RowCount - 1
                Dim oADP As AAdvacnedDrawingParametric = Cells(iRow, oADPGridPosition.Column)
                If iRow <> oADPGridPosition.Row AndAlso oADP Is Nothing = False AndAlso _
                        oADP.GetMeasurementSizingMethod(ExtendedMeasurementTypes.Width) <> newSizingMethod Then

                    If oADP.AllowParentChangeMySizingMethod(sourceADP, Me, ExtendedMeasurementTypes.Width, newSizingMethod, changeIfUserSpecified, output) = False Then Return False
                    output.Add(oADP)

                End If
            Next

            ' The grid follows when it has one column, when every column would be Fixed after the
            ' change, when the new method is Proportional, or when it is Standard and no other
            ' column is Proportional. Example: columns Fixed and Standard, with the child in
            ' column 1 moving to Fixed, leave all Fixed, so the grid must become Fixed.
            Dim oMySizingMethod As MeasurementSizingMethods = GetMeasurementSizingMethod(ExtendedMeasurementTypes.Width)
            If oMySizingMethod <> newSizingMethod Then

                Dim bAllDimsFixedThruCurrentCol As Boolean = False
                Dim bAllDimsPropThruCurrentCol_NewSMStandardWProPresent As Boolean = False
                If ColumnCount = 1 Then
                    bAllDimsFixedThruCurrentCol = True
                Else
                    Dim bAllFixed As Boolean = True
                    Dim bProportionalPresent As Boolean = False
                    For iCol As Integer = 0 To ColumnCount - 1
                        Dim eColSM As MeasurementSizingMethods
                        If iCol = oADPGridPosition.Column Then
                            eColSM = newSizingMethod
                        Else
                            eColSM = GetColumnSizingMethodFromCells(iCol)
                        End If
                        Select Case eColSM
                            Case MeasurementSizingMethods.Fixed
                            Case MeasurementSizingMethods.Proportional
                                bAllFixed = False
                                bProportionalPresent = True
                            Case Else
                                bAllFixed = False
                        End Select
                    Next

                    If bAllFixed = True Then
                        bAllDimsFixedThruCurrentCol = True
                    ElseIf newSizingMethod = MeasurementSizingMethods.Proportional Then
                        bAllDimsPropThruCurrentCol_NewSMStandardWProPresent = True
                    ElseIf newSizingMethod = MeasurementSizingMethods.Standard And Not bProportionalPresent Then
                        bAllDimsPropThruCurrentCol_NewSMStandardWProPresent = True
                    End If
                End If

                If bAllDimsFixedThruCurrentCol = True Or bAllDimsPropThruCurrentCol_NewSMStandardWProPresent = True Then

                    Dim bFlag As Boolean = True

                    ' A Locked reason always blocks the grid's own change; a UserSpecified reason
                    ' blocks it unless changeIfUserSpecified is set. Otherwise the parent is
                    ' asked, with permission to override user choices passed on only in the
                    ' all-Fixed case.
                    Dim oReason As MeasurementSizingMethodReasons = GetMeasurementSizingMethodReason(ExtendedMeasurementTypes.Width)
                    If (oReason And MeasurementSizingMethodReasons.Locked) <> 0 Then
                        bFlag = False
                    ElseIf changeIfUserSpecified = False AndAlso (oReason And MeasurementSizingMethodReasons.UserSpecified) <> 0 Then
                        bFlag = False
                    ElseIf Me.ParentADP Is Nothing = False Then

                        Dim bOKToMakeMeFromParent As Boolean = changeIfUserSpecified
                        If bAllDimsFixedThruCurrentCol = False Then
                            bOKToMakeMeFromParent = False
                        End If

                        Dim oTempOutput As New List(Of AAdvacnedDrawingParametric)
                        bFlag = ParentADP.AllowChildSizingMethodChange(sourceADP, Me, ExtendedMeasurementTypes.Width, newSizingMethod, _
                                                                       bOKToMakeMeFromParent, oTempOutput)
                        If bFlag = True Then
                            output.AddRange(oTempOutput)
                        End If

                    End If

                    ' A refusal fails the whole request only when all columns are Fixed; in the
                    ' other cases the child may change while the grid keeps its method.
                    If bFlag = True Then
                        output.Add(Me)
                    ElseIf bAllDimsFixedThruCurrentCol = True Then
                        Return False
                    End If

                End If

            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' Row counterpart of AllowChildWidthSizingMethodChange: sibling cells in the child's row must
    ''' accept the new height method, and the grid follows under the same conditions and reason
    ''' checks.
    ''' </summary>
    Private Function AllowChildHeightSizingMethodChange(ByVal sourceADP As AAdvacnedDrawingParametric, ByVal lastSourceADP As AAdvacnedDrawingParametric, ByVal newSizingMethod As MeasurementSizingMethods, _
                                                        ByVal changeIfUserSpecified As Boolean, ByVal output As List(Of AAdvacnedDrawingParametric)) As Boolean

        Dim oADPGridPositions As List(Of ADPGridPosition) = GetADPPosition(lastSourceADP)
        If oADPGridPositions.Count = 0 Then Return True

        For Each oADPGridPosition As ADPGridPosition In oADPGridPositions

            For iColumn As Integer = 0 To ColumnCount - 1
                Dim oADP As AAdvacnedDrawingParametric = Cells(oADPGridPosition.Row, iColumn)
                If iColumn <> oADPGridPosition.Column AndAlso oADP Is Nothing = False AndAlso _
                        oADP.GetMeasurementSizingMethod(ExtendedMeasurementTypes.Height) <> newSizingMethod Then

                    If oADP.AllowParentChangeMySizingMethod(sourceADP, Me, ExtendedMeasurementTypes.Height, newSizingMethod, changeIfUserSpecified, output) = False Then Return False

                    output.Add(oADP)

                End If
            Next

            Dim oMySizingMethod As MeasurementSizingMethods = GetMeasurementSizingMethod(ExtendedMeasurementTypes.Height)
            If oMySizingMethod <> newSizingMethod Then
                Dim bAllDimsFixedThruCurrentRow As Boolean = False
                Dim bAllDimsPropThruCurrentRow_NewSMStandardWProPresent As Boolean = False
                If RowCount = 1 Then
                    bAllDimsFixedThruCurrentRow = True
                Else
                    Dim bAllFixed As Boolean = True
                    Dim bProportionalPresent As Boolean = False
                    For iRow As Integer = 0 To RowCount - 1
                        Dim eRowSM As MeasurementSizingMethods
                        If iRow = oADPGridPosition.Row Then
                            eRowSM = newSizingMethod
                        Else
                            eRowSM = GetRowSizingMethodFromCells(iRow)
                        End If
                        Select Case eRowSM
                            Case MeasurementSizingMethods.Fixed
                            Case MeasurementSizingMethods.Proportional
                                bAllFixed = False
                                bProportionalPresent = True
                            Case Else
                                bAllFixed = False
                        End Select
                    Next

                    If bAllFixed = True Then
                        bAllDimsFixedThruCurrentRow = True
                    ElseIf newSizingMethod = MeasurementSizingMethods.Proportional Then
                        bAllDimsPropThruCurrentRow_NewSMStandardWProPresent = True
                    ElseIf newSizingMethod = MeasurementSizingMethods.Standard And Not bProportionalPresent Then
                        bAllDimsPropThruCurrentRow_NewSMStandardWProPresent = True
                    End If
                End If

                If bAllDimsFixedThruCurrentRow = True Or bAllDimsPropThruCurrentRow_NewSMStandardWProPresent = True Then

                    Dim bFlag As Boolean = True
                    Dim oReason As MeasurementSizingMethodReasons = GetMeasurementSizingMethodReason(ExtendedMeasurementTypes.Height)
                    If (oReason And MeasurementSizingMethodReasons.Locked) <> 0 Then
                        bFlag = False
                    ElseIf changeIfUserSpecified = False AndAlso (oReason And MeasurementSizingMethodReasons.UserSpecified) <> 0 Then
                        bFlag = False
                    Else

                        ' User-specified overrides are passed up only when every row would be
                        ' Fixed.
                        Dim bOKToMakeMeFromParent As Boolean = changeIfUserSpecified
                        If bAllDimsFixedThruCurrentRow = False Then
                            bOKToMakeMeFromParent = False
                        End If

                        Dim oTempOutput As New List(Of AAdvacnedDrawingParametric)
                        If Me.ParentADP Is Nothing = False Then
                            bFlag = ParentADP.AllowChildSizingMethodChange(sourceADP, Me, ExtendedMeasurementTypes.Height, newSizingMethod, bOKToMakeMeFromParent, oTempOutput)
                        End If
                        If bFlag = True Then
                            output.AddRange(oTempOutput)
                        End If

                    End If

                    If bFlag = True Then
                        output.Add(Me)
                    ElseIf bAllDimsFixedThruCurrentRow = True Then
                        Return False
                    End If

                End If

            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' Derives each column's method from its cells rather than from ColumnDefinitions; a grid with
    ''' no columns returns True.
    ''' </summary>
    Public Overridable Function DoAllColumnsEqualSizingMethodFromCells(ByVal msm As MeasurementSizingMethods) As Boolean

        For iCol As Integer = 0 To ColumnCount - 1

            Dim eColSM As MeasurementSizingMethods = GetColumnSizingMethodFromCells(iCol)

            If msm <> eColSM Then Return False

        Next

        Return True

    End Function

    ''' <summary>
    ''' Row form of the cell-derived check; no rows returns True.
    ''' </summary>
    Public Overridable Function DoAllRowsEqualSizingMethodFromCells(ByVal msm As MeasurementSizingMethods) As Boolean

        For iRow As Integer = 0 To RowCount - 1

            Dim eColSM As MeasurementSizingMethods = GetRowSizingMethodFromCells(iRow)

            If msm <> eColSM Then Return False

        Next

        Return True

    End Function

    ''' <summary>
    ''' A column is Fixed if any of its cells has a Fixed width, otherwise Proportional if any cell
    ''' is Proportional, otherwise Standard. An all-empty column is Standard. The flag records a
    ''' Proportional cell despite its name.
    ''' </summary>
    Private Function GetColumnSizingMethodFromCells(ByVal column As Integer) As MeasurementSizingMethods

        Dim bOneDefFoundThatIsntFixed As Boolean = False
        For iRow As Integer = 0 To RowCount - 1

            If Cells(iRow, column) Is Nothing = False Then

                Select Case Cells(iRow, column).GetMeasurementSizingMethod(ExtendedMeasurementTypes.Width)

                    Case MeasurementSizingMethods.Fixed
                        Return MeasurementSizingMethods.Fixed

                    Case MeasurementSizingMethods.Proportional
                        bOneDefFoundThatIsntFixed = True

                End Select

            End If

        Next

        If bOneDefFoundThatIsntFixed = True Then Return MeasurementSizingMethods.Proportional

        Return MeasurementSizingMethods.Standard

    End Function

    ''' <summary>
    ''' Row rule: any Fixed height makes the row Fixed, then any Proportional makes it Proportional,
    ''' else Standard.
    ''' </summary>
    Private Function GetRowSizingMethodFromCells(ByVal row As Integer) As MeasurementSizingMethods

        Dim bOneDefFoundThatIsntFixed As Boolean = False
        For iCol As Integer = 0 To ColumnCount - 1

            If Cells(row, iCol) Is Nothing = False Then

                Select Case Cells(row, iCol).GetMeasurementSizingMethod(ExtendedMeasurementTypes.Height)

                    Case MeasurementSizingMethods.Fixed
                        Return MeasurementSizingMethods.Fixed

                    Case MeasurementSizingMethods.Proportional
                        bOneDefFoundThatIsntFixed = True

                End Select

            End If

        Next

        If bOneDefFoundThatIsntFixed = True Then Return MeasurementSizingMethods.Proportional

        Return MeasurementSizingMethods.Standard

    End Function

    ''' <summary>
    ''' Fixed maps to Absolute and Proportional to FixedPercentage; Standard, NotSpecified and any
    ''' other value map to Percentage.
    ''' </summary>
    Public Shared Function MeasSM2RowSM(ByVal msm As MeasurementSizingMethods) As ADPGridManagerRowSizingMethods

        Select Case msm
            Case MeasurementSizingMethods.Fixed
                Return ADPGridManagerRowSizingMethods.Absolute
            Case MeasurementSizingMethods.Proportional
                Return ADPGridManagerRowSizingMethods.FixedPercentage
            Case Else
                Return ADPGridManagerRowSizingMethods.Percentage
        End Select

    End Function

    Public Shared Function MeasSM2ColSM(ByVal msm As MeasurementSizingMethods) As ADPGridManagerColumnSizingMethods

        Select Case msm
            Case MeasurementSizingMethods.Fixed
                Return ADPGridManagerColumnSizingMethods.Absolute
            Case MeasurementSizingMethods.Proportional
                Return ADPGridManagerColumnSizingMethods.FixedPercentage
            Case Else
                Return ADPGridManagerColumnSizingMethods.Percentage
        End Select

    End Function

    ''' <summary>
    ''' Reverse mapping; Percentage and unknown values both give Standard, so NotSpecified does not
    ''' survive a round trip.
    ''' </summary>
    Public Shared Function RowSM2MeasSM(ByVal gsm As ADPGridManagerRowSizingMethods) As MeasurementSizingMethods

        Select Case gsm
            Case ADPGridManagerRowSizingMethods.Absolute
                Return MeasurementSizingMethods.Fixed
            Case ADPGridManagerRowSizingMethods.FixedPercentage
                Return MeasurementSizingMethods.Proportional
            Case ADPGridManagerRowSizingMethods.Percentage
                Return MeasurementSizingMethods.Standard
            Case Else
                Return MeasurementSizingMethods.Standard
        End Select

    End Function

    Public Shared Function ColSM2MeasSM(ByVal gsm As ADPGridManagerColumnSizingMethods) As MeasurementSizingMethods

        Select Case gsm
            Case ADPGridManagerColumnSizingMethods.Absolute
                Return MeasurementSizingMethods.Fixed
            Case ADPGridManagerColumnSizingMethods.FixedPercentage
                Return MeasurementSizingMethods.Proportional
            Case ADPGridManagerColumnSizingMethods.Percentage
                Return MeasurementSizingMethods.Standard
            Case Else
                Return MeasurementSizingMethods.Standard
        End Select

    End Function


    ''' <summary>
    ''' Returns the column indices in a row whose non-empty cells have the given height method, in
    ''' left-to-right order.
    ''' </summary>
    Private Function GetRowCellsByHeightSizingMethod(ByVal row As Integer, ByVal method As MeasurementSizingMethods) As List(Of Integer)

        Dim aiRes As New List(Of Integer)(ColumnCount)

        For i As Integer = 0 To ColumnCount - 1
            If Cells(row, i) Is Nothing = False AndAlso _
                Cells(row, i).GetMeasurementSizingMethod(ExtendedMeasurementTypes.Height) = method Then
                aiRes.Add(i)
            End If
        Next

        Return aiRes

    End Function

    ''' <summary>
    ''' Returns the row indices in a column whose non-empty cells have the given width method, top
    ''' to bottom.
    ''' </summary>
    Private Function GetColumnCellsByWidthSizingMethod(ByVal col As Integer, ByVal method As MeasurementSizingMethods) As List(Of Integer)

        Dim aiRes As New List(Of Integer)(RowCount)

        For i As Integer = 0 To RowCount - 1
            If Cells(i, col) Is Nothing = False AndAlso _
                Cells(i, col).GetMeasurementSizingMethod(ExtendedMeasurementTypes.Width) = method Then
                aiRes.Add(i)
            End If
        Next

        Return aiRes

    End Function


    ''' <summary>
    ''' Width of the slice a cell was meant to fill. Empty cells give 0, rectangular cells give
    ''' their own width, and other shapes divide their width by the stored delta. A delta under
    ''' 0.001, such as the zero a freshly allocated array holds, returns the raw width instead.
    ''' </summary>
    Public Overridable Function GetRectangularCellWidth(ByVal row As Integer, ByVal column As Integer) As Double

        If Cells(row, column) Is Nothing Then Return 0

        Select Case Cells(row, column).Shape

            Case ExtendedShapes.Rectangle, ExtendedShapes.StandardHorizontalRect, ExtendedShapes.StandardVerticalRect
                Return Cells(row, column).Width

        End Select

        If CellWidthDeltas(row, column) < 0.001 Then Return Cells(row, column).Width

        Return (Cells(row, column).Width / CellWidthDeltas(row, column))

    End Function

    ''' <summary>
    ''' Height counterpart: the cell's height divided by its height delta for non-rectangular
    ''' shapes, guarded the same way.
    ''' </summary>
    Public Overridable Function GetRectangularCellHeight(ByVal row As Integer, ByVal column As Integer) As Double

        If Cells(row, column) Is Nothing Then Return 0

        Select Case Cells(row, column).Shape

            Case ExtendedShapes.Rectangle, ExtendedShapes.StandardHorizontalRect, ExtendedShapes.StandardVerticalRect
                Return Cells(row, column).Height

        End Select

        If CellHeightDeltas(row, column) < 0.001 Then Return Cells(row, column).Height

        Return (Cells(row, column).Height / CellHeightDeltas(row, column))

    End Function


    ''' <summary>
    ''' A Fixed-width grid reports its Width. Otherwise it sums, per column, the stored Value of
    ''' Fixed columns and the recursive GetFixedWidth of the other columns' representatives.
    ''' Example: a Fixed column with Value 30 and a Standard column whose representative reports 20
    ''' give 50.
    ''' </summary>
    Public Overrides Function GetFixedWidth() As Double

        If GetMeasurementSizingMethod(ExtendedMeasurementTypes.Width) = MeasurementSizingMethods.Fixed Then Return Width

        Dim dRetVal As Double = 0

        For i As Integer = 0 To ColumnCount - 1

            Dim iRowRepresentative As Integer = 0
            Dim eNewSM As MeasurementSizingMethods = MeasurementSizingMethods.NotSpecified
            Dim oPassedADP As AAdvacnedDrawingParametric = Nothing
            ChooseColumnRepresentative(i, eNewSM, iRowRepresentative, oPassedADP)

            If eNewSM = MeasurementSizingMethods.Fixed Then
                dRetVal += ColumnDefinitions(i).Value
            ElseIf oPassedADP Is Nothing = False Then
                dRetVal += oPassedADP.GetFixedWidth()
            End If

        Next

        Return dRetVal

    End Function

    ''' <summary>
    ''' Height counterpart: a Fixed grid returns Height, otherwise Fixed rows contribute their
    ''' stored Value and other rows their representative's fixed height.
    ''' </summary>
    Public Overrides Function GetFixedHeight() As Double

        If GetMeasurementSizingMethod(ExtendedMeasurementTypes.Height) = MeasurementSizingMethods.Fixed Then Return Height

        Dim dRetVal As Double = 0

        For i As Integer = 0 To RowCount - 1

            Dim iRowRepresentative As Integer = 0
            Dim eNewSM As MeasurementSizingMethods = MeasurementSizingMethods.NotSpecified
            Dim oPassedADP As AAdvacnedDrawingParametric = Nothing
            ChooseRowRepresentative(i, eNewSM, iRowRepresentative, oPassedADP)

            If eNewSM = MeasurementSizingMethods.Fixed Then
                dRetVal += RowDefinitions(i).Value
            ElseIf oPassedADP Is Nothing = False Then
                dRetVal += oPassedADP.GetFixedHeight()
            End If

        Next

        Return dRetVal

    End Function

    ''' <summary>
    ''' Only a Standard-width grid contributes; other methods give 0. Any Proportional column
    ''' returns 1 at once, Fixed columns add nothing, and the rest add their representative's count
    ''' recursively. This weight is what a parent's CalculateColumnWidths uses to share out extra
    ''' width.
    ''' </summary>
    Public Overrides Function GetEqualSizingWidthCount() As Integer

        If GetMeasurementSizingMethod(ExtendedMeasurementTypes.Width) <> MeasurementSizingMethods.Standard Then Return 0

        Dim iTotalCount As Integer = 0

        For i As Integer = 0 To ColumnCount - 1

            Dim iRowRepresentative As Integer = 0
            Dim eNewSM As MeasurementSizingMethods = MeasurementSizingMethods.NotSpecified
            Dim oPassedADP As AAdvacnedDrawingParametric = Nothing
            ChooseColumnRepresentative(i, eNewSM, iRowRepresentative, oPassedADP)

            Select Case eNewSM
                Case MeasurementSizingMethods.Proportional
                    Return 1
                Case MeasurementSizingMethods.Fixed
                Case Else
                    If oPassedADP Is Nothing = False Then
                        iTotalCount += oPassedADP.GetEqualSizingWidthCount()
                    End If
            End Select

        Next

        Return iTotalCount

    End Function

    ''' <summary>
    ''' Height form: 0 unless the grid height is Standard, 1 as soon as a Proportional row is met,
    ''' otherwise the sum of the non-Fixed rows' representative counts.
    ''' </summary>
    Public Overrides Function GetEqualSizingHeightCount() As Integer

        If GetMeasurementSizingMethod(ExtendedMeasurementTypes.Height) <> MeasurementSizingMethods.Standard Then Return 0

        Dim iTotalCount As Integer = 0

        For i As Integer = 0 To RowCount - 1

            Dim iRowRepresentative As Integer = 0
            Dim eNewSM As MeasurementSizingMethods = MeasurementSizingMethods.NotSpecified
            Dim oPassedADP As AAdvacnedDrawingParametric = Nothing
            ChooseRowRepresentative(i, eNewSM, iRowRepresentative, oPassedADP)

            Select Case eNewSM
                Case MeasurementSizingMethods.Proportional
                    Return 1
                Case MeasurementSizingMethods.Fixed
                Case Else
                    If oPassedADP Is Nothing = False Then
                        iTotalCount += oPassedADP.GetEqualSizingHeightCount()
                    End If
            End Select

        Next

        Return iTotalCount

    End Function


    ''' <summary>
    ''' Returns the base layers in a new ArrayList; the grid adds no layers of its own.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList

        Dim alSuperLayers As New ArrayList(MyBase.DrawMeLayers(oALLayers))

        Return alSuperLayers

    End Function


    ''' <summary>
    ''' Resizes every per-cell array to the new count while keeping the overlapping region. Each
    ''' array is snapshotted, reallocated at RowCount by ColumnCount, and copied back where the old
    ''' indices fit. Row definitions are then resized, new rows get a definition and the OnRowAdded
    ''' hook, and every still-empty cell gets a placeholder GeneralShapeParametric. Example: going
    ''' from 2×3 to 3×3 keeps rows 0 and 1 and fills row 2 with placeholders.
    ''' </summary>
    Protected Overridable Sub OnRowCountChanged()

        Dim oOldCells(,) As AAdvacnedDrawingParametric = Nothing
        Dim oOldOptions(,) As ADPCellOptions = Nothing
        Dim oOldXDeltas(,) As Double = Nothing
        Dim oOldYDeltas(,) As Double = Nothing

        ' Zero-length arrays are not snapshotted. With ColumnCount still 0 the reallocation below
        ' yields a zero-width array, which is why the row builders set both counts before placing
        ' cells.
        If Cells Is Nothing = False AndAlso Cells.Length > 0 Then
            ReDim oOldCells(Cells.GetUpperBound(0), Cells.GetUpperBound(1))
            For iRow As Integer = 0 To Cells.GetUpperBound(0)
                For iCol As Integer = 0 To Cells.GetUpperBound(1)
                    oOldCells(iRow, iCol) = Cells(iRow, iCol)
                Next
            Next
        End If

        If CellOptions Is Nothing = False AndAlso CellOptions.Length > 0 Then
            ReDim oOldOptions(CellOptions.GetUpperBound(0), CellOptions.GetUpperBound(1))
            For iRow As Integer = 0 To CellOptions.GetUpperBound(0)
                For iCol As Integer = 0 To CellOptions.GetUpperBound(1)
                    oOldOptions(iRow, iCol) = CellOptions(iRow, iCol)
                Next
            Next
        End If

        If CellWidthDeltas Is Nothing = False AndAlso CellWidthDeltas.Length > 0 Then
            ReDim oOldXDeltas(CellWidthDeltas.GetUpperBound(0), CellWidthDeltas.GetUpperBound(1))
            For iRow As Integer = 0 To CellWidthDeltas.GetUpperBound(0)
                For iCol As Integer = 0 To CellWidthDeltas.GetUpperBound(1)
                    oOldXDeltas(iRow, iCol) = CellWidthDeltas(iRow, iCol)
                Next
            Next
        End If

        If CellHeightDeltas Is Nothing = False AndAlso CellHeightDeltas.Length > 0 Then
            ReDim oOldYDeltas(CellHeightDeltas.GetUpperBound(0), CellHeightDeltas.GetUpperBound(1))
            For iRow As Integer = 0 To CellHeightDeltas.GetUpperBound(0)
                For iCol As Integer = 0 To CellHeightDeltas.GetUpperBound(1)
                    oOldYDeltas(iRow, iCol) = CellHeightDeltas(iRow, iCol)
                Next
            Next
        End If

        ' Reallocation goes through the property setters, so each raises PropertyChanged.
        ReDim Cells(RowCount - 1, ColumnCount - 1)
        ReDim CellOptions(RowCount - 1, ColumnCount - 1)
        ReDim CellWidthDeltas(RowCount - 1, ColumnCount - 1)
        ReDim CellHeightDeltas(RowCount - 1, ColumnCount - 1)

        If oOldCells Is Nothing = False Then
            For iRow As Integer = 0 To Cells.GetUpperBound(0)
                For iCol As Integer = 0 To Cells.GetUpperBound(1)
                    If iRow <= oOldCells.GetUpperBound(0) And iCol <= oOldCells.GetUpperBound(1) Then
                        Cells(iRow, iCol) = oOldCells(iRow, iCol)
                    End If
                Next
            Next
        End If

        If oOldOptions Is Nothing = False Then
            For iRow As Integer = 0 To CellOptions.GetUpperBound(0)
                For iCol As Integer = 0 To CellOptions.GetUpperBound(1)
                    If iRow <= oOldOptions.GetUpperBound(0) And iCol <= oOldOptions.GetUpperBound(1) Then
                        CellOptions(iRow, iCol) = oOldOptions(iRow, iCol)
                    End If
                Next
            Next
        End If

        If oOldXDeltas Is Nothing = False Then
            For iRow As Integer = 0 To CellWidthDeltas.GetUpperBound(0)
                For iCol As Integer = 0 To CellWidthDeltas.GetUpperBound(1)
                    If iRow <= oOldXDeltas.GetUpperBound(0) And iCol <= oOldXDeltas.GetUpperBound(1) Then
                        CellWidthDeltas(iRow, iCol) = oOldXDeltas(iRow, iCol)
                    End If
                Next
            Next
        End If

        If oOldYDeltas Is Nothing = False Then
            For iRow As Integer = 0 To CellHeightDeltas.GetUpperBound(0)
                For iCol As Integer = 0 To CellHeightDeltas.GetUpperBound(1)
                    If iRow <= oOldYDeltas.GetUpperBound(0) And iCol <= oOldYDeltas.GetUpperBound(1) Then
                        CellHeightDeltas(iRow, iCol) = oOldYDeltas(iRow, iCol)
                    End If
                Next
            Next
        End If

        ' ReDim Preserve keeps the leading definitions; shrinking drops trailing ones and growing
        ' leaves new slots Nothing until filled below.
        ReDim Preserve RowDefinitions(RowCount - 1)
        For iRow As Integer = 0 To RowDefinitions.GetUpperBound(0)
            If RowDefinitions(iRow) Is Nothing Then
                RowDefinitions(iRow) = New ADPGridManagerRow()
                OnRowAdded(iRow)
            End If
        Next

        'set up any cells that arent initialized.
        For iRow As Integer = 0 To RowCount - 1
            For iCol As Integer = 0 To ColumnCount - 1
                If Cells(iRow, iCol) Is Nothing Then
                    SetCellADP(iRow, iCol, New GeneralShapeParametric())
                End If
            Next
        Next

        RaiseEvent RowCountChanged(Me, New System.EventArgs())

    End Sub

    ''' <summary>
    ''' Column counterpart of OnRowCountChanged: snapshot, reallocate, copy the overlap back, resize
    ''' ColumnDefinitions with the OnColumnAdded hook, fill empty cells, then raise
    ''' ColumnCountChanged.
    ''' </summary>
    Protected Overridable Sub OnColumnCountChanged()

        Dim oOldCells(,) As AAdvacnedDrawingParametric = Nothing
        Dim oOldOptions(,) As ADPCellOptions = Nothing
        Dim oOldXDeltas(,) As Double = Nothing
        Dim oOldYDeltas(,) As Double = Nothing

        If Cells Is Nothing = False AndAlso Cells.Length > 0 Then
            ReDim oOldCells(Cells.GetUpperBound(0), Cells.GetUpperBound(1))
            For iRow As Integer = 0 To Cells.GetUpperBound(0)
                For iCol As Integer = 0 To Cells.GetUpperBound(1)
                    oOldCells(iRow, iCol) = Cells(iRow, iCol)
                Next
            Next
        End If

        If CellOptions Is Nothing = False AndAlso CellOptions.Length > 0 Then
            ReDim oOldOptions(CellOptions.GetUpperBound(0), CellOptions.GetUpperBound(1))
            For iRow As Integer = 0 To CellOptions.GetUpperBound(0)
                For iCol As Integer = 0 To CellOptions.GetUpperBound(1)
                    oOldOptions(iRow, iCol) = CellOptions(iRow, iCol)
                Next
            Next
        End If

        If CellWidthDeltas Is Nothing = False AndAlso CellWidthDeltas.Length > 0 Then
            ReDim oOldXDeltas(CellWidthDeltas.GetUpperBound(0), CellWidthDeltas.GetUpperBound(1))
            For iRow As Integer = 0 To CellWidthDeltas.GetUpperBound(0)
                For iCol As Integer = 0 To CellWidthDeltas.GetUpperBound(1)
                    oOldXDeltas(iRow, iCol) = CellWidthDeltas(iRow, iCol)
                Next
            Next
        End If

        If CellHeightDeltas Is Nothing = False AndAlso CellHeightDeltas.Length > 0 Then
            ReDim oOldYDeltas(CellHeightDeltas.GetUpperBound(0), CellHeightDeltas.GetUpperBound(1))
            For iRow As Integer = 0 To CellHeightDeltas.GetUpperBound(0)
                For iCol As Integer = 0 To CellHeightDeltas.GetUpperBound(1)
                    oOldYDeltas(iRow, iCol) = CellHeightDeltas(iRow, iCol)
                Next
            Next
        End If

        ReDim Cells(RowCount - 1, ColumnCount - 1)
        ReDim CellOptions(RowCount - 1, ColumnCount - 1)
        ReDim CellWidthDeltas(RowCount - 1, ColumnCount - 1)
        ReDim CellHeightDeltas(RowCount - 1, ColumnCount - 1)

        If oOldCells Is Nothing = False Then
            For iRow As Integer = 0 To Cells.GetUpperBound(0)
                For iCol As Integer = 0 To Cells.GetUpperBound(1)
                    If iRow <= oOldCells.GetUpperBound(0) And iCol <= oOldCells.GetUpperBound(1) Then
                        Cells(iRow, iCol) = oOldCells(iRow, iCol)
                    End If
                Next
            Next
        End If

        If oOldOptions Is Nothing = False Then
            For iRow As Integer = 0 To CellOptions.GetUpperBound(0)
                For iCol As Integer = 0 To CellOptions.GetUpperBound(1)
                    If iRow <= oOldOptions.GetUpperBound(0) And iCol <= oOldOptions.GetUpperBound(1) Then
                        CellOptions(iRow, iCol) = oOldOptions(iRow, iCol)
                    End If
                Next
            Next
        End If

        If oOldXDeltas Is Nothing = False Then
            For iRow As Integer = 0 To CellWidthDeltas.GetUpperBound(0)
                For iCol As Integer = 0 To CellWidthDeltas.GetUpperBound(1)
                    If iRow <= oOldXDeltas.GetUpperBound(0) And iCol <= oOldXDeltas.GetUpperBound(1) Then
                        CellWidthDeltas(iRow, iCol) = oOldXDeltas(iRow, iCol)
                    End If
                Next
            Next
        End If

        If oOldYDeltas Is Nothing = False Then
            For iRow As Integer = 0 To CellHeightDeltas.GetUpperBound(0)
                For iCol As Integer = 0 To CellHeightDeltas.GetUpperBound(1)
                    If iRow <= oOldYDeltas.GetUpperBound(0) And iCol <= oOldYDeltas.GetUpperBound(1) Then
                        CellHeightDeltas(iRow, iCol) = oOldYDeltas(iRow, iCol)
                    End If
                Next
            Next
        End If

        ' Existing column definitions survive the resize; only new trailing slots get fresh
        ' definitions.
        ReDim Preserve ColumnDefinitions(ColumnCount - 1)
        For iColumn As Integer = 0 To ColumnDefinitions.GetUpperBound(0)
            If ColumnDefinitions(iColumn) Is Nothing Then
                ColumnDefinitions(iColumn) = New ADPGridManagerColumn()
                OnColumnAdded(iColumn)
            End If
        Next

        'set up any cells that arent initialized.
        For iRow As Integer = 0 To RowCount - 1
            For iCol As Integer = 0 To ColumnCount - 1
                If Cells(iRow, iCol) Is Nothing Then
                    SetCellADP(iRow, iCol, New GeneralShapeParametric())
                End If
            Next
        Next

        RaiseEvent ColumnCountChanged(Me, New System.EventArgs())

    End Sub

    ''' <summary>
    ''' Hook called once for each newly created row definition, after it is stored.
    ''' </summary>
    Protected Overridable Sub OnRowAdded(ByVal NewRowIndex As Integer)
    End Sub

    ''' <summary>
    ''' Hook called once for each newly created column definition.
    ''' </summary>
    Protected Overridable Sub OnColumnAdded(ByVal NewColumnIndex As Integer)
    End Sub


    Protected Overridable Sub OnSizingMethodChanged()
        RaiseEvent SizingMethodChanged(Me, New System.EventArgs())
    End Sub

    ''' <summary>
    ''' Under GrowSize a dimension's size comes from the cells, so the matching assigned Height or
    ''' Width dimension is locked against direct edits.
    ''' </summary>
    Protected Overrides Sub FilterAssignedDimension(ByVal SourceDimension As WeltaRia.Dimension)

        MyBase.FilterAssignedDimension(SourceDimension)

        If SourceDimension.MeasurementKind = MeasurementTypes.Height AndAlso RowSizingMethod = ADPGridSizingMethods.GrowSize Then SourceDimension.Locked = True
        If SourceDimension.MeasurementKind = MeasurementTypes.Width AndAlso ColumnSizingMethod = ADPGridSizingMethods.GrowSize Then SourceDimension.Locked = True

    End Sub

    Protected Overrides Sub ResetPropertyBindings()

        MyBase.ResetPropertyBindings()

        Select Case AssignedType
            Case ADPAssignedItemTypes.Windowset

        End Select

    End Sub

    ''' <summary>
    ''' Selects the first answer whose FloatValue equals the current count; if none matches, the
    ''' dimension's answer is left unchanged.
    ''' </summary>
    Protected Overrides Sub SyncToAssignedDimension(ByVal PropertyName As String, ByVal TargetDimension As WeltaRia.Dimension)

        MyBase.SyncToAssignedDimension(PropertyName, TargetDimension)

        Select Case PropertyName

            Case "RowCount"
                For Each oAns As WeltaRia.Answer In TargetDimension.Answers
                    If oAns.FloatValue = RowCount Then TargetDimension.SetCurrentAnswerAndAnsweredBy(oAns, 1) : Exit For
                Next

            Case "ColumnCount"
                For Each oAns As WeltaRia.Answer In TargetDimension.Answers
                    If oAns.FloatValue = ColumnCount Then TargetDimension.SetCurrentAnswerAndAnsweredBy(oAns, 1) : Exit For
                Next

        End Select

    End Sub

    Protected Overrides Sub SyncFromAssignedDimension(ByVal PropertyName As String, ByVal TargetDimension As WeltaRia.Dimension)

        MyBase.SyncFromAssignedDimension(PropertyName, TargetDimension)

        Select Case PropertyName

            Case "RowCount"
                ' Convert.ToInt32 rounds to the nearest integer, halves to even, so 2.5 becomes 2;
                ' assigning the count then resizes the grid.
                If TargetDimension.CurrentAnswer Is Nothing = False Then RowCount = Convert.ToInt32(TargetDimension.CurrentAnswer.FloatValue)

            Case "ColumnCount"
                If TargetDimension.CurrentAnswer Is Nothing = False Then ColumnCount = Convert.ToInt32(TargetDimension.CurrentAnswer.FloatValue)

        End Select

    End Sub

    ''' <summary>
    ''' A sync is needed when the base says so, when the count dimension has no current answer, or
    ''' when that answer's value differs from the count.
    ''' </summary>
    Protected Friend Overrides Function IsSyncRequiredForDimension(ByVal PropertyName As String, ByVal TargetDimension As WeltaRia.Dimension) As Boolean

        If MyBase.IsSyncRequiredForDimension(PropertyName, TargetDimension) = True Then Return True

        Select Case PropertyName

            Case "RowCount"
                If TargetDimension.CurrentAnswer Is Nothing = True Then
                    Return True
                Else
                    If TargetDimension.CurrentAnswer.FloatValue <> RowCount Then Return True
                End If

            Case "ColumnCount"
                If TargetDimension.CurrentAnswer Is Nothing = True Then
                    Return True
                Else
                    If TargetDimension.CurrentAnswer.FloatValue <> ColumnCount Then Return True
                End If

        End Select

        Return False

    End Function


    ''' <summary>
    ''' Adds each distinct cell ADP once, even if it fills several cells, and when recursing appends
    ''' its descendants after it.
    ''' </summary>
    Public Overrides Function GetChildADPs(ByVal SearchRecursively As Boolean) As AAdvacnedDrawingParametric()

        Dim oADPs As New List(Of AAdvacnedDrawingParametric)(MyBase.GetChildADPs(SearchRecursively))

        For iRow As Integer = 0 To RowCount - 1
            For iCol As Integer = 0 To ColumnCount - 1
                Dim oADP As AAdvacnedDrawingParametric = GetCellADP(iRow, iCol)
                If oADP Is Nothing = False AndAlso oADPs.Contains(oADP) = False Then
                    oADPs.Add(oADP)
                    If SearchRecursively = True Then oADPs.AddRange(oADP.GetChildADPs(SearchRecursively))
                End If
            Next
        Next

        Return oADPs.ToArray()

    End Function


    ''' <summary>
    ''' Writes the grid after the base data: counts, row and column definitions, cells, options,
    ''' width and height deltas, the stored percentages and the three sizing methods as integers.
    ''' The loader sizes Cells and the other arrays from RowCount and ColumnCount, so the counts
    ''' must be loaded before those nodes.
    ''' </summary>
    Public Overrides Sub AppendCustomSerialization(ByVal Writer As System.Xml.XmlWriter, ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean)

        MyBase.AppendCustomSerialization(Writer, ForStandard, ForHashCode)

        With Writer

            .WriteStartElement("RowCount")
            .WriteAttributeString(SerializationAttributeValue, RowCount.ToString())
            .WriteEndElement()

            .WriteStartElement("ColumnCount")
            .WriteAttributeString(SerializationAttributeValue, ColumnCount.ToString())
            .WriteEndElement()

            If RowDefinitions Is Nothing = False Then

                .WriteStartElement("RowDefinitions")

                For Each oRowDefinition As ADPGridManagerRow In RowDefinitions
                    .WriteStartElement("RowDefinition")
                    .WriteRaw(oRowDefinition.GetSerialization(ForStandard, ForHashCode))
                    .WriteEndElement()
                Next

                .WriteEndElement()

            End If

            If ColumnDefinitions Is Nothing = False Then
                .WriteStartElement("ColumnDefinitions")

                For Each oColumnDefinition As ADPGridManagerColumn In ColumnDefinitions
                    .WriteStartElement("ColumnDefinition")
                    .WriteRaw(oColumnDefinition.GetSerialization(ForStandard, ForHashCode))
                    .WriteEndElement()
                Next

                .WriteEndElement()

            End If

            If Cells Is Nothing = False Then
                .WriteStartElement("Cells")

                Dim oWrittenADPs As New List(Of AAdvacnedDrawingParametric)
                ' For Each over a two-dimensional array visits elements in row-major order, and
                ' the written list ensures each distinct ADP is handled once.
                For Each oADP As AAdvacnedDrawingParametric In Cells

                    If oADP Is Nothing OrElse oWrittenADPs.Contains(oADP) = True Then Continue For
                    oWrittenADPs.Add(oADP)

                    Dim oPositions As List(Of ADPGridPosition) = GetADPPosition(oADP)
                    ' A shared ADP is serialized in full once for each cell it occupies, each copy
                    ' tagged with its own row and column.
                    For Each oPos As ADPGridPosition In oPositions
                        .WriteStartElement("Cell")
                        .WriteAttributeString("Row", oPos.Row.ToString())
                        .WriteAttributeString("Column", oPos.Column.ToString())

                        .WriteStartElement("ADP")
                        .WriteRaw(oADP.GetSerialization(ForStandard, ForHashCode))
                        .WriteEndElement()

                        .WriteEndElement()
                    Next

                Next

                .WriteEndElement()
            End If

            If CellOptions Is Nothing = False Then
                .WriteStartElement("CellOptions")

                ' Every cell is expected to have options, which SetCellADP always supplies.
                For iRow As Integer = 0 To RowCount - 1
                    For iColumn As Integer = 0 To ColumnCount - 1
                        .WriteStartElement("CellOption")
                        .WriteAttributeString("Row", iRow.ToString())
                        .WriteAttributeString("Column", iColumn.ToString())

                        .WriteStartElement("Option")
                        .WriteRaw(CellOptions(iRow, iColumn).GetSerialization(ForStandard, ForHashCode))
                        .WriteEndElement()

                        .WriteEndElement()
                    Next
                Next

                .WriteEndElement()
            End If

            If CellWidthDeltas Is Nothing = False Then
                .WriteStartElement("CellWidthDeltas")

                For iRow As Integer = 0 To RowCount - 1
                    For iColumn As Integer = 0 To ColumnCount - 1
                        .WriteStartElement("CellWidthDelta")
                        .WriteAttributeString("Row", iRow.ToString())
                        .WriteAttributeString("Column", iColumn.ToString())
                        ' Invariant culture keeps the decimal separator fixed, so values read back
                        ' the same under any locale.
                        .WriteAttributeString("Delta", CellWidthDeltas(iRow, iColumn).ToString(Globalization.CultureInfo.InvariantCulture))
                        .WriteEndElement()
                    Next

                Next

                .WriteEndElement()
            End If

            If CellHeightDeltas Is Nothing = False Then
                .WriteStartElement("CellHeightDeltas")

                For iRow As Integer = 0 To RowCount - 1
                    For iColumn As Integer = 0 To ColumnCount - 1
                        .WriteStartElement("CellHeightDelta")
                        .WriteAttributeString("Row", iRow.ToString())
                        .WriteAttributeString("Column", iColumn.ToString())
                        .WriteAttributeString("Delta", CellHeightDeltas(iRow, iColumn).ToString(Globalization.CultureInfo.InvariantCulture))
                        .WriteEndElement()
                    Next

                Next

                .WriteEndElement()
            End If

            .WriteStartElement("LastAbsoluteWidthPercentage")
            .WriteAttributeString(SerializationAttributeValue, LastAbsoluteWidthPercentage.ToString(Globalization.CultureInfo.InvariantCulture))
            .WriteEndElement()

            .WriteStartElement("LastAbsoluteHeightPercentage")
            .WriteAttributeString(SerializationAttributeValue, LastAbsoluteHeightPercentage.ToString(Globalization.CultureInfo.InvariantCulture))
            .WriteEndElement()

            .WriteStartElement("SizingMethod")
            ' Enums are written as their integer values; the loader converts those strings back.
            .WriteAttributeString(SerializationAttributeValue, CInt(SizingMethod).ToString())
            .WriteEndElement()

            .WriteStartElement("RowSizingMethod")
            .WriteAttributeString(SerializationAttributeValue, CInt(RowSizingMethod).ToString())
            .WriteEndElement()

            .WriteStartElement("ColumnSizingMethod")
            .WriteAttributeString(SerializationAttributeValue, CInt(ColumnSizingMethod).ToString())
            .WriteEndElement()

        End With

    End Sub

    ''' <summary>
    ''' Loads one child node at a time; unrecognised names go to the base loader, whose error text
    ''' is the only error text returned.
    ''' </summary>
    Public Overrides Function LoadCustomSerialization(ByVal SourceNode As System.Xml.XmlNode, ByVal FoundStandardValue As String, ByVal CheckPKUpdate As Boolean) As String

        Dim strError As String = ""

        Select Case SourceNode.Name

            Case "RowCount"
                ' Assigning the count resizes the arrays and creates placeholder cells, which the
                ' Cells case later replaces.
                RowCount = Int32.Parse(FoundStandardValue)

            Case "ColumnCount"
                ColumnCount = Int32.Parse(FoundStandardValue)

            Case "RowDefinitions"
                Dim oNewRows As New List(Of ADPGridManagerRow)

                For Each oNode As System.Xml.XmlNode In SourceNode.ChildNodes
                    Select Case oNode.Name
                        Case "RowDefinition"
                            ' Each RowDefinition element wraps the raw serialization written by
                            ' GetSerialization, hence FirstChild.
                            oNewRows.Add(ADPGridManagerRow.GetFromSerialization(oNode.FirstChild, CheckPKUpdate))
                    End Select
                Next

                ' Replaces the definitions created by the RowCount setter with the loaded ones.
                RowDefinitions = oNewRows.ToArray()

            Case "ColumnDefinitions"
                Dim oNewColumns As New List(Of ADPGridManagerColumn)
                For Each oNode As System.Xml.XmlNode In SourceNode.ChildNodes
                    Select Case oNode.Name
                        Case "ColumnDefinition"
                            oNewColumns.Add(ADPGridManagerColumn.GetFromSerialization(oNode.FirstChild, CheckPKUpdate))
                    End Select
                Next

                ColumnDefinitions = oNewColumns.ToArray()

            Case "Cells"
                ' A fresh array sized from the current counts; cells absent from the XML stay
                ' Nothing.
                ReDim Cells(RowCount - 1, ColumnCount - 1)
                For Each oNode As System.Xml.XmlNode In SourceNode.ChildNodes
                    Dim iRowIndex As Integer = 0
                    Dim iColumnIndex As Integer = 0
                    Dim oADP As AAdvacnedDrawingParametric = Nothing

                    For Each oAttribute As System.Xml.XmlAttribute In oNode.Attributes
                        Select Case oAttribute.Name
                            Case "Row"
                                iRowIndex = Int32.Parse(oAttribute.Value)
                            Case "Column"
                                iColumnIndex = Int32.Parse(oAttribute.Value)
                        End Select
                    Next

                    Dim oADPNode As XmlNode = oNode.SelectSingleNode("ADP")
                    If oADPNode Is Nothing = False Then
                        oADP = AAdvacnedDrawingParametric.GetADPFromSerialization(oADPNode.FirstChild, CheckPKUpdate)
                        ' Loaded cells get the grid as parent directly, without going through
                        ' SetCellADP.
                        oADP.ParentADP = Me
                    End If

                    ' Missing Row or Column attributes default to 0, and negative indices or a
                    ' missing ADP node are ignored.
                    If iRowIndex >= 0 And iColumnIndex >= 0 And oADP Is Nothing = False Then
                        Cells(iRowIndex, iColumnIndex) = oADP
                    End If
                Next

            Case "CellOptions"
                ReDim CellOptions(RowCount, ColumnCount)
                For Each oNode As System.Xml.XmlNode In SourceNode.ChildNodes
                    Dim iRowIndex As Integer = 0
                    Dim iColumnIndex As Integer = 0
                    Dim oOption As ADPCellOptions = Nothing

                    If oNode.Attributes Is Nothing = False Then
                        For Each oAttribute As System.Xml.XmlAttribute In oNode.Attributes
                            Select Case oAttribute.Name
                                Case "Row"
                                    iRowIndex = Int32.Parse(oAttribute.Value)
                                Case "Column"
                                    iColumnIndex = Int32.Parse(oAttribute.Value)
                            End Select
                        Next
                    End If

                    ' An entry without an Option node stores Nothing at its position.
                    Dim oOptionNode As XmlNode = oNode.SelectSingleNode("Option")
                    If oOptionNode Is Nothing = False Then
                        oOption = ADPCellOptions.GetFromSerialization(oOptionNode.FirstChild, CheckPKUpdate)
                    End If

                    If iRowIndex >= 0 And iColumnIndex >= 0 Then
                        CellOptions(iRowIndex, iColumnIndex) = oOption
                    End If
                Next

            Case "CellWidthDeltas"
                ReDim CellWidthDeltas(RowCount, ColumnCount)
                For Each oNode As System.Xml.XmlNode In SourceNode.ChildNodes
                    Dim iRowIndex As Integer = 0
                    Dim iColumnIndex As Integer = 0
                    ' NaN marks a missing Delta attribute; such entries are skipped and keep the
                    ' array's default of 0, which GetRectangularCellWidth treats as no correction.
                    Dim dDelta As Double = Double.NaN

                    For Each oAttribute As System.Xml.XmlAttribute In oNode.Attributes
                        Select Case oAttribute.Name
                            Case "Row"
                                iRowIndex = Int32.Parse(oAttribute.Value)
                            Case "Column"
                                iColumnIndex = Int32.Parse(oAttribute.Value)
                            Case "Delta"
                                dDelta = Double.Parse(oAttribute.Value, Globalization.CultureInfo.InvariantCulture)
                        End Select
                    Next

                    If iRowIndex >= 0 And iColumnIndex >= 0 And Double.IsNaN(dDelta) = False Then
                        CellWidthDeltas(iRowIndex, iColumnIndex) = dDelta
                    End If
                Next

            Case "CellHeightDeltas"
                ReDim CellHeightDeltas(RowCount, ColumnCount)
                For Each oNode As System.Xml.XmlNode In SourceNode.ChildNodes
                    Dim iRowIndex As Integer = 0
                    Dim iColumnIndex As Integer = 0
                    Dim dDelta As Double = Double.NaN

                    For Each oAttribute As System.Xml.XmlAttribute In oNode.Attributes
                        Select Case oAttribute.Name
                            Case "Row"
                                iRowIndex = Int32.Parse(oAttribute.Value)
                            Case "Column"
                                iColumnIndex = Int32.Parse(oAttribute.Value)
                            Case "Delta"
                                dDelta = Double.Parse(oAttribute.Value, Globalization.CultureInfo.InvariantCulture)
                        End Select
                    Next

                    If iRowIndex >= 0 And iColumnIndex >= 0 And Double.IsNaN(dDelta) = False Then
                        CellHeightDeltas(iRowIndex, iColumnIndex) = dDelta
                    End If
                Next

            Case "LastAbsoluteWidthPercentage"
                LastAbsoluteWidthPercentage = Double.Parse(FoundStandardValue, Globalization.CultureInfo.InvariantCulture)

            Case "LastAbsoluteHeightPercentage"
                LastAbsoluteHeightPercentage = Double.Parse(FoundStandardValue, Globalization.CultureInfo.InvariantCulture)

            Case "SizingMethod"
                ' Converting the integer string to the enum restores the value written by
                ' AppendCustomSerialization.
                SizingMethod = CType(FoundStandardValue, ADPGridSizingMethods)

            Case "RowSizingMethod"
                RowSizingMethod = CType(FoundStandardValue, ADPGridSizingMethods)

            Case "ColumnSizingMethod"
                ColumnSizingMethod = CType(FoundStandardValue, ADPGridSizingMethods)

            Case Else
                strError &= MyBase.LoadCustomSerialization(SourceNode, FoundStandardValue, CheckPKUpdate)

        End Select

        Return strError

    End Function


    ''' <summary>
    ''' Only grids with more than one row or more than one column manage a shape; a 1×1 grid does
    ''' not.
    ''' </summary>
    Protected Overrides Function IsManagingShape() As Boolean

        Return RowCount > 1 Or ColumnCount > 1

    End Function

#End Region

End Class
