Imports System.Collections.Generic
Imports System.Linq
Imports System.Math
Imports System.Collections.ObjectModel

Partial Public Class NonCS_DimensionLogic
    Inherits VSAPKLibrary


#Region " Call Size Grid "
    Public Function getCallSizeGridForUnit(ByVal oCallSizes As CallWidthToCallHeightList, ByVal windowset As AWindowset, ByVal window As AWindow, ByVal CalcOverallSize As Boolean) As AnswerGrid
        Dim CallSizeGrid As New AnswerGrid
        Dim WidthDim As Dimension = Nothing
        Dim HeightDim As Dimension = Nothing

        'for now assuming just use of the window call width and height dimensions in windows and overall call size 

        If window Is Nothing Then
            ' With no window, the windowset's overall call dimensions are used; otherwise the
            ' window's own dimensions are used.
            WidthDim = windowset.Dimensions("Overall Call Width")
            HeightDim = windowset.Dimensions("Overall Call Height")
        Else
            WidthDim = window.Dimensions("Call Width")
            HeightDim = window.Dimensions("Call Height")
        End If

        ' If either dimension is missing, the empty AnswerGrid from above is returned.
        If Not WidthDim Is Nothing AndAlso Not HeightDim Is Nothing Then
            Dim HorizontalTitles As New List(Of AnswerGridHeader)
            Dim VerticalTitles As New List(Of AnswerGridHeader)
            Dim Cells As New List(Of List(Of AnswerGridCell))
            Dim OverallHeader As New AnswerGridHeader
            Dim DisplayTypes As List(Of TipToTipTypes)
            ' SortedDictionary keys order the columns and rows by ascending size. Answers with the
            ' same FloatValue share one column or row.
            Dim CellsByWidth As New SortedDictionary(Of Single, List(Of AnswerGridCell))
            Dim CellsByHeight As New SortedDictionary(Of Single, List(Of AnswerGridCell))
            Dim HeaderByWidth As New SortedDictionary(Of Single, AnswerGridHeader)
            Dim HeaderByHeight As New SortedDictionary(Of Single, AnswerGridHeader)
            Dim widthStrings As ObservableCollection(Of String) = Nothing
            Dim heightStrings As ObservableCollection(Of String) = Nothing
            Dim widths As List(Of AnswerGridCell) = New List(Of AnswerGridCell)
            Dim heights As List(Of AnswerGridCell) = New List(Of AnswerGridCell)

            'Get the list of Header Types to display.
            DisplayTypes = CallSizeGrid_GetHeaderTypesToDisplay(windowset, OverallHeader)

            'Options for Custom Filtering and Sorting of Call Sizes 

            CallSizeGridCustomFiltering(oCallSizes, windowset, window)

            'For Each Width Answer create a header
            For Each CallSize As CallWidthToCallHeight In oCallSizes
                Dim CellWidth As Single
                Dim CellHeight As Single
                Dim WidthAnswer As Answer
                Dim HeightAnswer As Answer

                WidthAnswer = WidthDim.Answers(CallSize.WidthAnswerID)
                HeightAnswer = HeightDim.Answers(CallSize.HeightAnswerID)
                ' Pairs whose width or height answer is Nothing or blank get neither a header nor
                ' a cell.
                If Not WidthAnswer Is Nothing AndAlso Not HeightAnswer Is Nothing Then

                    If WidthAnswer.IsBlankAnswer OrElse HeightAnswer.IsBlankAnswer Then
                        Continue For
                    End If

                    Dim GridCell As AnswerGridCell = CallSizeGrid_GetAnswerCell(WidthAnswer, HeightAnswer, windowset, window)

                    'Sort Header By Window Width followed by Overall Width
                    CellWidth = WidthAnswer.FloatValue
                    ' -99 is keyed as Single.MaxValue so those answers fall into one bucket that
                    ' sorts after every real width. The cell was already built above, so these
                    ' pairs still appear in the grid.
                    If CellWidth = -99 Then
                        'width null, put in header bucket as max value
                        CellWidth = Single.MaxValue
                    End If

                    If CellsByWidth.ContainsKey(CellWidth) Then
                        'add answer to widths grid cell list
                        CellsByWidth(CellWidth).Add(GridCell)
                    Else
                        ' create a header
                        Dim widths_new As List(Of AnswerGridCell) = New List(Of AnswerGridCell)
                        widths_new.Add(GridCell)
                        CellsByWidth.Add(CellWidth, widths_new)
                        ' The header is built from the first answer seen with this width. Later
                        ' answers with the same value reuse it.
                        HeaderByWidth.Add(CellWidth, CallSizeGrid_GetHeader(WidthAnswer, DisplayTypes, windowset, window, True, True))
                    End If

                    'sort header by window height followed by Overall Height
                    CellHeight = HeightAnswer.FloatValue
                    If CellHeight = -99 Then
                        'height null, put in header bucket as max value
                        CellHeight = Single.MaxValue
                    End If

                    If CellsByHeight.ContainsKey(CellHeight) Then
                        'add answer to heights grid cell list
                        CellsByHeight(CellHeight).Add(GridCell)
                    Else
                        'create a header
                        Dim heights_new As List(Of AnswerGridCell) = New List(Of AnswerGridCell)
                        heights_new.Add(GridCell)
                        CellsByHeight.Add(CellHeight, heights_new)
                        HeaderByHeight.Add(CellHeight, CallSizeGrid_GetHeader(HeightAnswer, DisplayTypes, windowset, window, False, True))
                    End If

                End If
            Next

            'populate widths headers

            For Each KVW As AnswerGridHeader In HeaderByWidth.Values
                HorizontalTitles.Add(KVW)
            Next

            ' Row index, advanced once per height key so it matches the order of the rows created
            ' below.
            Dim k As Integer = -1

            'create empty grid
            For Each e As KeyValuePair(Of Single, List(Of AnswerGridCell)) In CellsByHeight
                Dim cells_new As List(Of AnswerGridCell) = New List(Of AnswerGridCell)
                Cells.Add(cells_new) 'create empty row
                For Each kv As KeyValuePair(Of Single, List(Of AnswerGridCell)) In CellsByWidth
                    cells_new.Add(Nothing) 'create empty column
                Next
            Next

            ' populate headers
            For Each heightKeyValuePair As KeyValuePair(Of Single, List(Of AnswerGridCell)) In CellsByHeight
                VerticalTitles.Add(HeaderByHeight(heightKeyValuePair.Key))
                k = k + 1
                ' Each cell goes in the row of its height key and the column of its width key. Two
                ' call sizes with the same width and height values land in the same slot, and the
                ' later one wins.
                For Each heightCell As AnswerGridCell In heightKeyValuePair.Value
                    Dim i As Integer = -1

                    'populate cells
                    For Each kvwidth As KeyValuePair(Of Single, List(Of AnswerGridCell)) In CellsByWidth
                        i = i + 1
                        If kvwidth.Value.Contains(heightCell) Then
                            If Cells.Count > k Then
                                If Cells(k).Count > i Then
                                    Cells(k)(i) = heightCell
                                End If
                            End If
                            ' Removing the placed cell shortens later Contains searches. The width
                            ' keys stay, so CellsByWidth.Count below still counts columns.
                            kvwidth.Value.Remove(heightCell)
                            Exit For
                        End If
                    Next

                Next
            Next

            Dim GoodGrid As Boolean = True

            ' The grid collapses to a single row only when there are as many distinct heights as
            ' distinct widths. For example, call sizes 24x24, 36x36 and 48x48 give a 3x3 diagonal,
            ' which becomes one row of three cells.
            If CellsByHeight.Count = CellsByWidth.Count Then
                Dim TempCellsByTotal As New SortedDictionary(Of Integer, AnswerGridCell)
                For Each row As List(Of AnswerGridCell) In Cells
                    Dim count As Integer = 0
                    Dim index As Integer = -1
                    Dim cell As AnswerGridCell = Nothing
                    Dim SavedWindow As AnswerGridCell = Nothing

                    For i As Integer = 0 To row.Count - 1
                        cell = row(i)
                        If Not cell Is Nothing Then
                            count = count + 1
                            index = i
                            SavedWindow = cell
                        End If
                    Next

                    ' Every row must hold exactly one cell for the collapse. The column indexes
                    ' are then all different: n rows with one cell each must fill all n width
                    ' columns, because each width key was created by a cell that was placed.
                    If count = 1 Then
                        TempCellsByTotal.Add(index, SavedWindow)
                    Else
                        GoodGrid = False
                    End If
                Next

                If GoodGrid Then
                    ' This is an override point that can veto the collapse. The default returns
                    ' the flag unchanged, and it is only asked when every row already held a
                    ' single cell.
                    GoodGrid = CombineCallSizeGrid(windowset, GoodGrid)
                End If

                For Each cell As AnswerGridCell In TempCellsByTotal.Values
                    ' A collapse also requires every remaining cell to have equal call height and
                    ' call width values. This check runs even when GoodGrid is already False,
                    ' which leaves the result unchanged.
                    If Not cell.CallSizeAnswer.HeightAnswer.FloatValue = cell.CallSizeAnswer.WidthAnswer.FloatValue Then
                        GoodGrid = False
                        Exit For
                    End If
                Next

                ' The kept cells come out in ascending column index, so the single row stays
                ' ordered by width. One blank vertical header stands in for the removed height
                ' rows.
                If GoodGrid Then
                    Dim cellList As New List(Of AnswerGridCell)
                    For Each c As AnswerGridCell In TempCellsByTotal.Values
                        cellList.Add(c)
                    Next
                    Cells.Clear()
                    Cells.Add(cellList)
                    VerticalTitles.Clear()
                    VerticalTitles.Add(New AnswerGridHeader)
                End If
            End If


            ' put cells into grid
            If HorizontalTitles.Count > 0 AndAlso VerticalTitles.Count > 0 AndAlso Cells.Count > 0 Then
                CallSizeGrid = New AnswerGrid
                CallSizeGrid.Widths = HorizontalTitles
                CallSizeGrid.Heights = VerticalTitles
                CallSizeGrid.Header = OverallHeader
                CallSizeGrid.Answers = Cells
            End If
        End If
        Return CallSizeGrid
    End Function

    ''' <summary>
    ''' This is an override point for the single-row collapse; the default passes the flag through.
    ''' </summary>
    Public Overridable Function CombineCallSizeGrid(ByVal windowset As AWindowset, ByVal bCombine As Boolean) As Boolean
        Return bCombine
    End Function

    Public Function CallSizeGrid_GetAnswerCell(ByVal WidthAnswer As Answer, ByVal HeightAnswer As Answer, ByVal SourceWindowset As AWindowset, ByVal SourceWindow As AWindow) As AnswerGridCell
        Dim GridCell As AnswerGridCell
        Dim CellText As String
        Dim ShapeString As String
        Dim ShapeName As String

        CellText = CallSizeGrid_GetCellText(WidthAnswer, HeightAnswer, SourceWindowset, SourceWindow)

        'Default Shapes for the Grid
        ShapeName = "Rectangle"
        If Not SourceWindowset Is Nothing Then
            With SourceWindowset
                Dim wst As WindowTypes = .Shape
                Dim st As ProductTypes = .ProductType
                Dim bt As ProductTypes = .BaseProductType
                Dim NumberWide As Integer = .NumberWide
                Dim NumberHigh As Integer = .NumberHigh

                Select Case wst
                    Case WindowTypes.Circle
                        ShapeName = "FullCircle"
                    Case WindowTypes.Oval
                        ShapeName = "FullOval"
                    Case WindowTypes.Octagon
                        ShapeName = "Octagon"
                    Case WindowTypes.HalfRound
                        ShapeName = "HalfRound"
                    Case WindowTypes.QuarterRound
                        ShapeName = "QuarterRound"
                    Case WindowTypes.Eyebrow
                        ShapeName = "Eyebrow"
                    Case WindowTypes.QuarterEyebrow
                        ShapeName = "QuarterEyebrow"
                    Case WindowTypes.GothicEyebrow
                        ShapeName = "GothicEyebrow"
                    Case WindowTypes.Quatrefoil
                        ShapeName = "Quatrefoil"
                    Case WindowTypes.Hexagon
                        ShapeName = "Hexagon"
                    Case WindowTypes.Trapezoid
                        ShapeName = "Trapezoid"
                    Case WindowTypes.Ellipse
                        If st = ProductTypes.DoubleSash Then
                            ShapeName = "EllipseDoubleDoor"
                        Else
                            ShapeName = "Ellipse"
                        End If
                    Case WindowTypes.ExtendedEyebrow
                        If st = ProductTypes.DoubleSash Then
                            ShapeName = "ExtendedEyebrowDoubleSash"
                        ElseIf st = ProductTypes.TripleSash Then
                            ShapeName = "ExtendedEyebrowTripleSash"
                        Else
                            ShapeName = "ExtendedEyebrow"
                        End If
                    Case WindowTypes.ExtendedHalfRound
                        If st = ProductTypes.DoubleSash Then
                            ShapeName = "ExtendedHalfRoundDoubleSash"
                        ElseIf st = ProductTypes.TripleSash Then
                            ShapeName = "ExtendedHalfRoundTripleSash"
                        Else
                            ShapeName = "ExtendedHalfRound"
                        End If
                    Case WindowTypes.ExtendedQuarterRound
                        ShapeName = "ExtendedQuarterRound"
                    Case WindowTypes.ExtendedQuarterEyebrow
                        ShapeName = "QuarterExtendedEyebrow"
                    Case WindowTypes.ExtendedGothicEyebrow
                        If st = ProductTypes.DoubleSash Then
                            ShapeName = "DoubleGothicEntryDoor"
                        ElseIf st = ProductTypes.GothicEntryDoor Then
                            ShapeName = "GothicEntryDoor"
                        ElseIf st = ProductTypes.Casement Then
                            ShapeName = "ExtendedGothicEyebrowCasement"
                        Else
                            ShapeName = "ExtendedGothicEyebrow"
                        End If
                    Case WindowTypes.Rectangle
                        If NumberHigh = 3 Then
                            If st = ProductTypes.HungDouble OrElse st = ProductTypes.ThreeLiteHungDouble Then
                                ShapeName = "ThreeHighAwning"
                            End If
                        ElseIf NumberHigh = 2 Then
                            ' At two high the shape depends on the base product type as well as
                            ' the product type.
                            If st = ProductTypes.HungDouble OrElse st = ProductTypes.ThreeLiteHungDouble Then
                                If bt = ProductTypes.HungDouble Then

                                    ShapeName = "Hung"

                                ElseIf bt = ProductTypes.TwoLiteAwning Then

                                    ShapeName = "TwoHighAwning"

                                End If
                            End If
                        ElseIf NumberHigh = 1 Then
                            ' For single-high rectangles, only single casement and awning map to
                            ' hung shapes. Every other product gets a multi-wide rectangle shape,
                            ' and stays Rectangle when one wide.
                            Select Case st
                                Case ProductTypes.SingleCasement, ProductTypes.SingleAwning
                                    If NumberWide = 1 Then
                                        ShapeName = "Hung"
                                    ElseIf NumberWide = 2 Then
                                        ShapeName = "TwoWideHung"
                                    ElseIf NumberWide = 3 Then
                                        ' Three wide uses ThreeWideHung only for these base
                                        ' product types; any other base keeps Rectangle.
                                        If bt = ProductTypes.TripleCasement OrElse bt = ProductTypes.TripleAwning OrElse bt = ProductTypes.SingleAwning OrElse bt = ProductTypes.SingleCasement Then
                                            ShapeName = "ThreeWideHung"
                                        End If
                                    End If
                                Case Else

                                    If NumberWide = 2 Then
                                        ShapeName = "TwoWideRectangle"
                                    ElseIf NumberWide = 3 Then
                                        ShapeName = "ThreeWideRectangle"
                                    End If
                            End Select
                        End If
                End Select
            End With
        End If

        ' Subclasses can replace the shape name through GetShapeString; the default returns it
        ' unchanged.
        ShapeString = GetShapeString(SourceWindowset, ShapeName, HeightAnswer, WidthAnswer)

        ' Cell size is the per-window answer times the window count, with mulls left out. For
        ' example, a width of 24 with NumberWide 3 gives 72.
        GridCell = New AnswerGridCell(CellText, WidthAnswer.FloatValue * SourceWindowset.NumberWide, HeightAnswer.FloatValue * SourceWindowset.NumberHigh, ShapeString)
        GridCell.CallSizeAnswer = New WindowCallSizeAnswer(WidthAnswer, HeightAnswer)

        Return GridCell

    End Function

    ''' <summary>
    ''' Returns the shape string used for the call size grid cell.  This maybe be overriden to return a custom shape string for a cell.
    ''' </summary>
    ''' <param name="windowset"></param>
    ''' <param name="shapeName"></param>
    ''' <param name="HeightAns"></param>
    ''' <param name="WidthAns"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetShapeString(ByVal windowset As AWindowset, ByVal shapeName As String, ByVal HeightAns As Answer, ByVal WidthAns As Answer) As String
        Return shapeName
    End Function

    ''' <summary>
    ''' This function customizes the text of each cell.  Default is WidthAnswer.DisplayName + " | " + HeightAnswer.DisplayName
    ''' </summary>
    ''' <param name="WidthAnswer"></param>
    ''' <param name="HeightAnswer"></param>
    ''' <param name="SourceWindowset"></param>
    ''' <param name="SourceWindow"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function CallSizeGrid_GetCellText(ByVal WidthAnswer As Answer, ByVal HeightAnswer As Answer, ByVal SourceWindowset As AWindowset, ByVal SourceWindow As AWindow) As String
        ' The default label joins both display names; overrides may change it per cell.
        Return WidthAnswer.DisplayName + " | " + HeightAnswer.DisplayName
    End Function

    Public Overridable Function CallSizeGrid_GetHeader(ByVal DimAnswer As Answer, ByVal DisplayTypes As List(Of TipToTipTypes), ByVal windowset As AWindowset, ByVal window As AWindow, ByVal IsWidth As Boolean, ByVal GetOverallSize As Boolean) As AnswerGridHeader
        Dim header As New AnswerGridHeader

        ' A Nothing answer yields a header with no texts, so it holds fewer entries than
        ' DisplayTypes.
        If Not DimAnswer Is Nothing Then
            'Gets the Overall Size then dimension of the header.  This can be overriden if necessary to get the correct dimension in the overall size.
            Dim fOverAllSize As Single = 0.0
            If GetOverallSize Then
                'add together mull sizes of all mull in the windowset

                'check to see if this window also makes up the width of the unit
                If (windowset.NumberWide > 1 AndAlso IsWidth) OrElse (windowset.NumberHigh > 1 AndAlso Not IsWidth) Then


                    For Each wndmull As Mull In windowset.mulls
                        Select Case wndmull.MullOrientation
                            Case MullOrientations.Horizontal
                                If Not IsWidth Then fOverAllSize = fOverAllSize + wndmull.Height
                            Case MullOrientations.Vertical
                                If IsWidth Then fOverAllSize = fOverAllSize + wndmull.Width
                        End Select

                    Next
                End If
            End If

            Dim DisplayText As String

            'Loop through all the display types, Call Sizes are currently using Tip to Tip Values.
            For Each DisplayType As TipToTipTypes In DisplayTypes

                DisplayText = String.Empty

                ' Each display type adds exactly one text, so header entries line up with
                ' DisplayTypes and with the overall header labels.
                Select Case DisplayType

                    Case TipToTipTypes.TipToTip

                        'For Each Width Answer create a header
                        If DimAnswer.FloatValue > 0 Then

                            If Not window Is Nothing Then
                                If IsWidth Then
                                    ' Window answer times count plus mulls. For example, 30 with
                                    ' NumberWide 2 and one 1-wide vertical mull gives 61.
                                    DisplayText = (DimAnswer.FloatValue * windowset.NumberWide + fOverAllSize).ToString

                                Else
                                    DisplayText = (DimAnswer.FloatValue * windowset.NumberHigh + fOverAllSize).ToString
                                End If
                            Else
                                    ' If no window passed, then just return sum of sizes.
                                    DisplayText = DimAnswer.FloatValue.ToString
                            End If

                        Else
                            DisplayText = CallSizeGrid_GetCustomHeaderText(DimAnswer, DisplayType, windowset, window, IsWidth)
                        End If

                    Case TipToTipTypes.DisplayName
                        DisplayText = DimAnswer.DisplayName

                    Case TipToTipTypes.UnitWidthSimple, TipToTipTypes.UnitHeightSimple
                        DisplayText = CallSizeGrid_GetCustomHeaderText(DimAnswer, DisplayType, windowset, window, IsWidth)

                    Case Else
                        ' Gets the offset value, requires a sourceWindow to get default mull sizes 
                        DisplayText = CallSizeGrid_GetTipToTipHeaderText(DimAnswer, DisplayType, windowset, window, IsWidth, fOverAllSize)

                End Select


                header.Add(DisplayText)

            Next DisplayType

        End If
        Return header
    End Function

    ''' <summary>
    ''' Override this function to customize the header that is put in the 'Custom' column for Unit / Window Dimension Grids when a
    ''' size cannot be calculated.
    ''' </summary>
    ''' <param name="oAnswer">The answer that corresponds to the display type specified.</param>
    ''' <param name="oDisplayType">The display type that triggered the function call.</param>
    ''' <param name="IsHeight">Optional flag passed by the caller. Defaults to false.</param>
    ''' <remarks></remarks>
    Public Overridable Function CallSizeGrid_GetCustomHeaderText(ByVal oAnswer As Answer, ByVal oDisplayType As TipToTipTypes, ByVal windowset As AWindowset, ByVal window As AWindow, Optional ByVal IsHeight As Boolean = False) As String
        Return DataAccess.GetStandardPKMessageTranslation(4511, "Custom")
    End Function


    Public Overridable Function CallSizeGrid_GetTipToTipHeaderText(ByVal DimAnswer As Answer, ByVal DisplayType As TipToTipTypes, ByVal SourceWindowset As AWindowset, ByVal SourceWindow As AWindow, ByVal IsWidth As Boolean, ByVal fDefaultMullWidth As Single) As String
        Dim DisplayText As String = String.Empty
        Dim MeasSize As Single
        Dim TTOS As OffsetSettings

        'Get Default Offsets that can be overriden
        TTOS = CallSizeGrid_GetTipToTipOffsets(SourceWindowset, DisplayType)

        MeasSize = 0

        If IsWidth Then
            If Not SourceWindow Is Nothing Then
                ' Same total as the TipToTip header plus the offset. For example, 30 x 2 + 1 +
                ' (-0.5) gives 60.5.
                MeasSize = DimAnswer.FloatValue * SourceWindowset.NumberWide + fDefaultMullWidth + CSng(TTOS.WidthOffset)
            Else
                ' Without a window, neither the window count nor the mull sizes are applied, only
                ' the offset.
                MeasSize = DimAnswer.FloatValue + CSng(TTOS.WidthOffset)
            End If
        Else
            If Not SourceWindow Is Nothing Then
                MeasSize = DimAnswer.FloatValue * SourceWindowset.NumberHigh + fDefaultMullWidth + CSng(TTOS.HeightOffset)
            Else
                MeasSize = DimAnswer.FloatValue + CSng(TTOS.HeightOffset)
            End If
        End If


        ' A total of zero or less is shown as the custom text instead of a number.
        If MeasSize > 0 Then
            DisplayText = MeasSize.ToString
        Else
            DisplayText = CallSizeGrid_GetCustomHeaderText(DimAnswer, DisplayType, SourceWindowset, SourceWindow, IsWidth)
        End If

        Return DisplayText
    End Function


    ''' <summary>
    ''' This function is used to cache the TTO values for the Call Size Grid so the database lookups do not need to be 
    ''' made everytime.  A Windowset property bag item is created.
    ''' </summary>
    ''' <param name="SourceWindowset">The Windowset being calculated.</param>
    ''' <param name="MeasType">The Measurement Type that needs the TTOs</param>
    ''' <returns>OffsetSettings - The TTOs</returns>
    Public Function CallSizeGrid_GetTipToTipOffsets(ByVal SourceWindowset As AWindowset, ByVal MeasType As TipToTipTypes) As OffsetSettings
        ' This default is returned when the bag item under this key is not a dictionary of
        ' offsets; in that case nothing is cached.
        Dim TTOs As New OffsetSettings
        ' The cache key includes WSID, so each windowset keeps its own offsets in its property
        ' bag.
        Dim PropertyBagName As String = "CallSizeGrid_TipTotipOffsets" & SourceWindowset.WSID.ToString
        Dim PropBag As Dictionary(Of TipToTipTypes, OffsetSettings) = Nothing

        ' Pull up the propertybag for the call size grid TTOs, this is indexed on the ws ID
        If SourceWindowset.PropertyBag.ContainsKey(PropertyBagName) Then
            PropBag = TryCast(SourceWindowset.PropertyBag.Item(PropertyBagName), Dictionary(Of TipToTipTypes, OffsetSettings))
        Else
            PropBag = New Dictionary(Of TipToTipTypes, OffsetSettings)
            SourceWindowset.PropertyBag.Add(PropertyBagName, PropBag)
        End If

        ' Check if we have it already - if so get the ttos
        If Not PropBag Is Nothing Then
            If PropBag.ContainsKey(MeasType) Then
                TTOs = PropBag.Item(MeasType)
            Else
                TTOs = GetTipToTipOffsets(SourceWindowset, MeasType)

                ' If TTOs is null then create a new OS and return 0's
                'need to account for no offsets found in database.
                If TTOs Is Nothing Then
                    ' A missing lookup result is cached as a default OffsetSettings, so the lookup
                    ' is not repeated for this type.
                    TTOs = New OffsetSettings
                End If

                ' Save it in the cache
                PropBag.Add(MeasType, TTOs)
            End If
        End If
        Return TTOs
    End Function
 
    Public Overridable Sub BeforeGetCallSizeGrid(ByVal windowset As AWindowset, ByRef bAbort As Boolean)

    End Sub

    Public Overridable Sub AfterGetCallSizeGrid(ByVal windowset As AWindowset, ByRef oGrid As AnswerGrid, ByRef bAbort As Boolean)

    End Sub

    Public Overridable Sub SetCallSizeGridOverallHeaders(ByVal Grid As AnswerGrid)

    End Sub

    Private Function CallSizeGrid_GetHeaderTypesToDisplay(ByVal windowset As AWindowset, ByVal header As AnswerGridHeader) As List(Of TipToTipTypes)
        Dim ilist As New List(Of TipToTipTypes)
        Dim DictTipToTipTypes As New Dictionary(Of TipToTipTypes, String)

        'Get the list of Header Types to display
        DictTipToTipTypes = windowset.DataAccess.GetCallSizeGridHeaders

        ' Override the header types to display 
        CallSizeGrid_OverrideHeaderTypesToDisplay(windowset, DictTipToTipTypes)

        ' Types and labels are filled in the same pass, so entry n of the returned list belongs to
        ' label n of the header.
        For Each kvp As KeyValuePair(Of TipToTipTypes, String) In DictTipToTipTypes
            ilist.Add(kvp.Key)
            header.Add(kvp.Value)
        Next
        Return ilist
    End Function

    ''' <summary>
    ''' Override this function to customize what offsets should be displayed.  
    ''' Adjust the dictionary so it contains the list of tip to tip types to display and text name of the type for CallSizeGrid_GetTipToTipHeaderText function. 
    ''' </summary>
    ''' <param name="windowset">The windowset holding the call size grid.</param>
    ''' <param name="oDictTipToTipTypes">The dictionary of Tip to Tip types to display or customize.</param>
    ''' <remarks>This function allows you to customize by adding or removing from the dictionary for this particular unit two things:
    '''  1) The list of tip to tip offsets to display as header rows  2) The order that the offsets are displayed.  This is just an override so you would not need to change the entire call size grid. </remarks>
    Public Overridable Sub CallSizeGrid_OverrideHeaderTypesToDisplay(ByVal windowset As AWindowset, ByVal oDictTipToTipTypes As Dictionary(Of TipToTipTypes, String))

    End Sub

    ''' <summary>
    ''' Gets the list of CallSize Pairs that should be used in call size grid.
    ''' This function takes in a window and uses its window call dimensions to get the answer list.
    ''' </summary>
    ''' <param name="sourceWindowset">Windowset the grid's values are being calcualted for</param>
    ''' <param name="sourceWindow">Window the grid's values are being calculated for</param>
    ''' <returns>CallWidthToCallHeightList</returns>
    ''' <remarks></remarks>
    Public Overridable Function GetWindowCallSizeGridSizes(ByVal sourceWindowset As AWindowset, ByVal sourceWindow As AWindow) As CallWidthToCallHeightList
        Dim oCallSizes As CallWidthToCallHeightList = GetWindowCallSizeAnswers(sourceWindowset, sourceWindow)
        Dim oCallSizeList As New CallWidthToCallHeightList(oCallSizes.Count)

        oCallSizeList.AddRange(oCallSizes)
        Return oCallSizeList
    End Function

    ''' <summary>
    ''' Gets the list of CallSize Pairs that should be used in call size grid.
    ''' This function takes in a windowset and uses its windowset call dimensions to get the answer list.
    ''' </summary>
    ''' <param name="sourceWindowset">Windowset the grid's values are being calculated for</param>
    ''' <returns>CallWidthToCallHeightList</returns>
    ''' <remarks></remarks>
    Public Overridable Function GetWindowsetCallSizeGridSizes(ByVal sourceWindowset As AWindowset) As CallWidthToCallHeightList
        Dim oCallSizes As CallWidthToCallHeightList = GetWindowsetCallSizeAnswers(sourceWindowset)
        Dim oCallSizeList As New CallWidthToCallHeightList(oCallSizes.Count)

        oCallSizeList.AddRange(oCallSizes)
        Return oCallSizeList
    End Function

#End Region
 
#Region "Standard Customization for Sub Unit and Window Group Dimension Filtering"
    ''' <summary>
    ''' Removes from display unused Window Width / Height dimensions for a Window Group.
    ''' </summary>
    ''' <param name="SourceWindowGroup"></param>
    ''' <remarks></remarks>
    Public Sub StandardWindowGroupSubUnitDimensionFiltering(ByVal SourceWindowGroup As AWindowGroup)
        Dim oWindow As AWindow

        ' Applies the per-window filtering to each sub unit of the group.
        For Each oWindow In SourceWindowGroup.SubUnits
            StandardWindowSubUnitDimensionFiltering(oWindow)
        Next oWindow

    End Sub

    ''' <summary>
    ''' Removes from display unused Window Width / Height dimensions for a Window Set.
    ''' </summary>
    ''' <param name="SourceWindowset"></param>
    ''' <remarks></remarks>
    Public Sub StandardWindowsetSubUnitDimensionFiltering(ByVal SourceWindowset As AWindowset)
        Dim oWindow As AWindow

        For Each oWindow In SourceWindowset.SubUnits
            StandardWindowSubUnitDimensionFiltering(oWindow)
        Next oWindow

    End Sub

#End Region


End Class
