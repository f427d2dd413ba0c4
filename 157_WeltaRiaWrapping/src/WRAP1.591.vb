' Builds the dimension annotations for a drawing of windows, and also handles question-change and
' startup hooks. DrawMe groups the Windows collection into rows by StartY. From those rows it
' derives overall, per-row and per-window measurements plus frame radius values, and places each
' one as a horizontal or vertical dimension line on two offset tiers around the outline. It then
' replaces the primes on oPC with a new Dimensions layer. Which groups of lines appear, how labels
' are formatted and the rounding step all come from the Drawing question group, read at the start
' of each call.
Imports DorroTo.RenderControl.Primes
Imports ZALDETIA.CommonLibrary.GeneralMath
Imports ZALDETIA.CommonLibrary

''' <summary>
''' WRAP1 overrides DrawMe, QuestionChangeLogic and Initialize and adds the GetCurrentAnswer lookup;
''' Windows, WindowSets, QuestionGroups, LibraryObject and oPC are used here but not declared here.
''' </summary>
Public Class WRAP1 : Inherits VSAWrapping

    ''' <summary>
    ''' One dimension line to draw. Horizontal entries span StartX to EndX at height StartY, and
    ''' vertical entries stand at StartX and span StartY to EndY. An entry whose Distance is not
    ''' positive is skipped when drawing, so unfilled array slots produce nothing.
    ''' </summary>
    Public Structure DrawDimension
        ' Dimension measurement and position
        Dim Distance As Single
        ''' <summary>
        ''' Label text shown on the line, set from Distance or another value by RoundToFraction or
        ''' ConvertDecimalToFraction; it stays empty when the display type is neither "Decimal" nor
        ''' "Fraction".
        ''' </summary>
        Dim Display As String
        ' Dimension position
        Dim StartX As Single
        Dim StartY As Single
        ''' <summary>
        ''' EndX is read only for horizontal entries and EndY only for vertical ones.
        ''' </summary>
        Dim EndX As Single
        Dim EndY As Single
        ' Dimension box
        Dim BoxWidth As Single
        Dim BoxHeight As Single
        Dim DimensionLayer As String
    End Structure


    'Wrapping Dimensions
    Public Overrides Sub DrawMe()
        Dim DimensionsLayer As New DorroTo.RenderControl.Primes.LayerContainer("Dimensions")
        Dim xvalue, yvalue, twidth As Single
        Dim CurrentDimension As DrawDimension
        ' Horizontal lines: the per-window widths of the first row, followed by the overall width;
        ' the drawing loop walks all 1001 slots.
        Dim CurrentDimensions(1000) As DrawDimension
        'Loop and set variables
        Dim a As Integer
        Dim z As Integer
        Dim ThisWindow As Window
        Dim ThisWSet As Windowset
        Dim MajorRadiusText As String
        Dim CurrentStringType As String
        Dim font As String
        ' Vertical lines: per-row heights, then the bow side height, the GrossFront height and the
        ' overall height, appended in that order through the shared GoneUp index.
        Dim OverallHeightRectifiedShapes(1000) As DrawDimension
        Dim TestText As String
        ' Row tables filled by the row pass: VerticalDimensionLines(k) is the first window index
        ' of row k and OverallWidths(k) the last, with k starting at 1; slot 0 is not used as a
        ' row.
        Dim VerticalDimensionLines() As Integer
        Dim OverallWidths() As Integer
        Dim StretchBoolean As Boolean
        Dim SShape As Boolean
        Dim Arcshape As Boolean
        Dim temp As Single
        Dim HorizontalBool As Boolean
        Dim VerticalBool As Boolean
        Dim DistanceinRadiusPair As Single
        Dim CurrentDimen As Dimension
        Dim OverallFacing As String
        Dim OverallHeightY As Single
        Dim FacingTotalHeight As Single
        Dim OverallTotalWidthY As Single
        Dim radiustext As Single
        Dim dimH, dimW As Single
        'Get Font settings
        Dim FontHeight As Integer
        Dim FontColor As System.Drawing.Color
        Dim VerticalLate As Boolean
        Dim LateralLate As Boolean
        Dim BowBoolean As Boolean
        ' GrossBack is the smallest frame short side value across the last row; GrossFront is that
        ' value added to the last row's StartY. Both stay 0 when the last row gives no such value.
        Dim GrossBack As Single
        Dim GrossFront As Single
        Dim OverallOffset As Single

        ' Both tables start with slots 0 and 1 so row 1 can be written before any row change is
        ' seen.
        ReDim VerticalDimensionLines(1)
        ReDim OverallWidths(1)
        ' When the first window has no positive width or height, nothing is drawn and oPC is not
        ' touched.
        If Windows(0).Width > 0 And Windows(0).Height > 0 Then
            'MAIN MOVEMENT
            font = "Arial" 'SET FONT STYLE
            FontHeight = 12 'SET FONT SCALE
            FontColor = System.Drawing.Color.White 'SET FONT COLOR
            ' Defaults used when there is no Drawing answer: every group of lines is on, labels
            ' are decimal and the rounding step is 0.015625, which is 1/64.
            VerticalBool = True 'SET TOP BOOLEAN
            StretchBoolean = True
            HorizontalBool = True 'SET BOTTOM BOOLEAN
            VerticalLate = True
            LateralLate = True
            SShape = True
            Arcshape = True
            CurrentStringType = "Decimal"
            DistanceinRadiusPair = 0.015625
            Dim QTable As QuestionGroup
            QTable = Me.QuestionGroups("Drawing")
            If Not IsNothing(QTable) Then
                Dim KeyQ As Question
                KeyQ = QTable.Questions("Drawing Dimensions")
                If Not IsNothing(KeyQ) Then
                    ' Any answer first switches every group off. Text containing "Overall" turns
                    ' on the overall width, overall height, GrossFront and radius groups.
                    ' "Individual" turns on per-window widths, per-row heights, the bow side
                    ' height and radius. Text containing both turns on all groups.
                    If Not IsNothing(KeyQ.CurrentAnswer) Then
                        VerticalBool = False
                        StretchBoolean = False
                        HorizontalBool = False
                        Arcshape = False
                        VerticalLate = False
                        LateralLate = False
                        SShape = False
                        If InStr(KeyQ.CurrentStringValue, "Overall") > 0 Then
                            VerticalBool = True
                            StretchBoolean = True
                            HorizontalBool = True
                            Arcshape = True
                        End If
                        If InStr(KeyQ.CurrentStringValue, "Individual") > 0 Then
                            VerticalLate = True
                            LateralLate = True
                            SShape = True
                            Arcshape = True
                        End If
                    End If
                End If
                KeyQ = QTable.Questions("Display Type")
                If Not IsNothing(KeyQ) Then
                    If Not IsNothing(KeyQ.CurrentAnswer) Then
                        CurrentStringType = KeyQ.CurrentStringValue
                    End If
                End If
                KeyQ = QTable.Questions("Tolerance")
                If Not IsNothing(KeyQ) Then
                    If Not IsNothing(KeyQ.CurrentAnswer) Then
                        ' This step is passed to the label rounding and fraction conversion for
                        ' every dimension line; the decimal radius labels use 0.015625 regardless.
                        DistanceinRadiusPair = KeyQ.CurrentFloatValue
                    End If
                End If
            End If
            Dim GoneUp As Integer
            Dim OverallOffsetStart, OverallOffsetEnd As Single
            Dim OverallWidthStartX, OverallWidthEndX As Single
            Dim OverallHeightStartY, OverallHeightEndY, OverallHeightEndYOffset As Single

            ' A row is a contiguous run of windows sharing StartY, so windows on the same level
            ' that are not adjacent in Windows form separate rows.
            Dim verticallinecounter As Integer = 1
            '####################HORIZONTAL##############################################
            For a = 0 To Windows.Count - 1

                'SET STARTY
                ThisWindow = Windows(a)
                If a = 0 Then
                    ' With a single window, OverallWidths(1) is never written and keeps 0, so row
                    ' 1 still spans index 0 to 0.
                    VerticalDimensionLines(verticallinecounter) = 0
                Else
                    ' Example: StartY values 0, 0, 0, 30, 30 give row 1 = indices 0..2 and row 2 =
                    ' indices 3..4. At index 3 the counter moves to 2, row 2 opens at 3 and row 1
                    ' is closed at 2.
                    If ThisWindow.StartY <> Windows(a - 1).StartY Then
                        ' Caputure last firt bow line
                        ReDim Preserve VerticalDimensionLines(UBound(VerticalDimensionLines) + 1)
                        ReDim Preserve OverallWidths(UBound(VerticalDimensionLines) + 1)
                        verticallinecounter = verticallinecounter + 1
                        VerticalDimensionLines(verticallinecounter) = a
                        OverallWidths(verticallinecounter) = a
                        OverallWidths(verticallinecounter - 1) = (a - 1)
                    Else
                        OverallWidths(verticallinecounter) = (a)
                    End If
                End If

            Next

            '#############################################################################################
            '##########################OVERALL WIDTH######################################################
            '#############################################################################################

            OverallTotalWidthY = Windows(OverallWidths(1)).StartX + Windows(OverallWidths(1)).Width - Windows(VerticalDimensionLines(1)).StartX


            'now adding the upper most line in the bow
            For z = VerticalDimensionLines(verticallinecounter) To OverallWidths(verticallinecounter)
                ' FacingTotalHeight starts at 0, so the loop leaves the tallest window height of
                ' the last row in it.
                If Windows(z).Height > FacingTotalHeight Then
                    FacingTotalHeight = Windows(z).Height
                End If
            Next
            ' Adding the last row's starting Y turns that height into the Y of the outline's top;
            ' for example, a row starting at 30 with heights 40 and 45 gives 75.
            FacingTotalHeight = Windows(VerticalDimensionLines(verticallinecounter)).StartY + FacingTotalHeight

            '#################OFFSETS###################################################################
            '###########################################################################################
            If OverallTotalWidthY > FacingTotalHeight Then
                ' The offset is 5% of the larger of the first row's width and FacingTotalHeight; a
                ' width of 100 and a height of 60 give 5.
                OverallOffset = (0.05 * OverallTotalWidthY)
            Else
                OverallOffset = (0.05 * FacingTotalHeight)
            End If
            OverallOffsetStart = Windows(0).StartX - OverallOffset
            OverallWidthStartX = OverallOffsetStart - (1.25 * OverallOffset)
            OverallOffsetEnd = Windows(OverallWidths(1)).StartX + Windows(OverallWidths(1)).Width + OverallOffset
            OverallWidthEndX = OverallOffsetEnd + (1.25 * OverallOffset)

            '########################OVERALL TOTAL HEIGHT#########################################################################
            OverallHeightY = Windows(0).StartY - OverallOffset
            ' The same tiers on the low-Y side of the first window hold the horizontal lines:
            ' OverallHeightY is the inner tier and OverallHeightStartY the outer one.
            OverallHeightStartY = OverallHeightY - (OverallOffset * 1.25)
            OverallHeightEndY = FacingTotalHeight + OverallOffset
            OverallHeightEndYOffset = OverallHeightEndY + (OverallOffset * 1.25)
            ' The last row's first window decides which side the bow-related vertical lines go to;
            ' any facing other than Right counts as Left.
            OverallFacing = "Left"
            If Windows(VerticalDimensionLines(verticallinecounter)).Facing = FacingTypes.Right Then
                OverallFacing = "Right"
            End If

            Dim FirstWindow As Boolean
            '#####################VERTICAL################################################
            'the facing top and side bottom.
            For z = 0 To verticallinecounter - 1
                For a = VerticalDimensionLines(z + 1) To OverallWidths(z + 1) 'verticlallinecounter is first face-loop= 1 second face face =2
                    ThisWindow = Windows(a)
                    If z = verticallinecounter - 1 Then
                        FirstWindow = False
                        For Each CurrentDimen In ThisWindow.Dimensions
                            Select Case CurrentDimen.DisplayName
                                Case "Frame Short Side", "Frame Side Height", "Outside Frame Short Side", "Overall Frame Short Side"
                                    ' GrossBack keeps the smallest value: the first nonzero value
                                    ' seeds it and any lower one replaces it, so values 20 and 18
                                    ' leave 18. FirstWindow records that this window matched while
                                    ' GrossBack is positive.
                                    If GrossBack = 0 Then
                                        GrossBack = CurrentDimen.Value
                                    End If
                                    If CurrentDimen.Value < GrossBack Then
                                        GrossBack = CurrentDimen.Value
                                    End If
                                    If GrossBack > 0 Then
                                        FirstWindow = True
                                    End If
                            End Select
                        Next
                        ' A last-row window with no matching dimension, or a circle-top or
                        ' ellipse-top window, cancels the bow measurement for the whole row. Both
                        ' values go back to 0 and the rest of the row is not scanned.
                        If Not FirstWindow Or ThisWindow.WindowType = WindowTypes.CircleTop Or ThisWindow.WindowType = WindowTypes.EllipseTop Then
                            GrossBack = 0
                            GrossFront = 0
                            Exit For
                        End If
                    End If
                    ' GrossFront is recomputed after each window, so it follows the current
                    ' minimum GrossBack.
                    If GrossBack > 0 Then
                        GrossFront = (Windows(VerticalDimensionLines(verticallinecounter)).StartY + GrossBack)
                    End If
                Next
                ' Radius values come from the last row; when several windows carry one, the last
                ' window scanned wins. Values never found stay 0, which later suppresses the
                ' matching label.
                For a = VerticalDimensionLines(z + 1) To OverallWidths(z + 1) 'verticlallinecounter is first face-loop= 1 second face face =2
                    ThisWindow = Windows(a)
                    If z = verticallinecounter - 1 Then
                        For Each CurrentDimen In ThisWindow.Dimensions
                            Select Case CurrentDimen.DisplayName
                                Case "Frame Major Radius", "Outside Frame Major Radius", "Overall Frame Major Radius"
                                    dimW = CurrentDimen.Value
                                Case "Frame Minor Radius", "Outside Frame Minor Radius", "Overall Frame Minor Radius"
                                    dimH = CurrentDimen.Value
                                Case "Frame Radius", "Outside Frame Radius", "Overall Frame Radius"
                                    radiustext = CurrentDimen.Value
                            End Select
                        Next
                    End If
                Next
            Next


            'Bottom Vertical
            '####################VERTICAL##############################################
            'Build Bottom (vertical) dimensions here
            If LateralLate = True Then
                For z = 0 To verticallinecounter - 1

                    ' Clearing the slot resets Distance to 0 so the maximum search starts fresh
                    ' for this row.
                    OverallHeightRectifiedShapes(z) = Nothing
                    For a = VerticalDimensionLines(z + 1) To OverallWidths(z + 1) 'verticlallinecounter is first face-loop= 1 second face face =2
                        ThisWindow = Windows(a)

                        If Windows(a).Height > OverallHeightRectifiedShapes(z).Distance Then
                            OverallHeightRectifiedShapes(z).Distance = Windows(a).Height
                        End If
                    Next

                    ' Display types other than "Decimal" and "Fraction" leave Display empty here
                    ' and in every group below.
                    If CurrentStringType = "Decimal" Then
                        OverallHeightRectifiedShapes(z).Display = RoundToFraction(OverallHeightRectifiedShapes(z).Distance, DistanceinRadiusPair)
                    End If
                    If CurrentStringType = "Fraction" Then
                        OverallHeightRectifiedShapes(z).Display = ConvertDecimalToFraction(CSng(OverallHeightRectifiedShapes(z).Distance), DistanceinRadiusPair)
                    End If
                    OverallHeightRectifiedShapes(z).StartY = Windows(VerticalDimensionLines(z + 1)).StartY
                    OverallHeightRectifiedShapes(z).EndY = OverallHeightRectifiedShapes(z).StartY + OverallHeightRectifiedShapes(z).Distance
                    OverallHeightRectifiedShapes(z).StartX = OverallOffsetStart
                    ' When the last row has a bow measurement and faces Left, its height line
                    ' moves to the inner right line, leaving the left side to the bow side line.
                    If z = verticallinecounter - 1 And GrossBack > 0 Then
                        If OverallFacing = "Left" Then
                            OverallHeightRectifiedShapes(z).StartX = OverallOffsetEnd
                        End If
                    End If
                    GoneUp = z
                Next
            End If

            ' Bow side line: a line of length GrossBack from the last row's start, on the inner
            ' line of the facing side. If the per-row group did not run, GoneUp is still 0, so
            ' this entry lands at index 1 and slot 0 stays empty.
            If SShape = True Then
                If GrossBack > 0 Then
                    GoneUp = GoneUp + 1
                    OverallHeightRectifiedShapes(GoneUp) = Nothing

                    OverallHeightRectifiedShapes(GoneUp).Distance = GrossBack
                    If CurrentStringType = "Decimal" Then
                        OverallHeightRectifiedShapes(GoneUp).Display = RoundToFraction(OverallHeightRectifiedShapes(GoneUp).Distance, DistanceinRadiusPair)
                    End If
                    If CurrentStringType = "Fraction" Then
                        OverallHeightRectifiedShapes(GoneUp).Display = ConvertDecimalToFraction(CSng(OverallHeightRectifiedShapes(GoneUp).Distance), DistanceinRadiusPair)
                    End If
                    OverallHeightRectifiedShapes(GoneUp).StartY = Windows(VerticalDimensionLines(verticallinecounter)).StartY
                    OverallHeightRectifiedShapes(GoneUp).EndY = OverallHeightRectifiedShapes(GoneUp).StartY + OverallHeightRectifiedShapes(GoneUp).Distance
                    If OverallFacing = "Left" Then
                        OverallHeightRectifiedShapes(GoneUp).StartX = OverallOffsetStart
                    End If
                    If OverallFacing = "Right" Then
                        OverallHeightRectifiedShapes(GoneUp).StartX = OverallOffsetEnd
                    End If
                End If
            End If

            If HorizontalBool = True Then
                ' GrossFront line from the first window's StartY with length GrossFront, skipped
                ' when there is one row and the bow side line is on. It goes on the facing side,
                ' on the outer tier when per-row heights occupy the inner one.
                If GrossFront > 0 And (verticallinecounter > 1 Or SShape = False) Then
                    GoneUp = GoneUp + 1
                    OverallHeightRectifiedShapes(GoneUp) = Nothing

                    OverallHeightRectifiedShapes(GoneUp).Distance = GrossFront
                    If CurrentStringType = "Decimal" Then
                        OverallHeightRectifiedShapes(GoneUp).Display = RoundToFraction(OverallHeightRectifiedShapes(GoneUp).Distance, DistanceinRadiusPair)
                    End If
                    If CurrentStringType = "Fraction" Then
                        OverallHeightRectifiedShapes(GoneUp).Display = ConvertDecimalToFraction(CSng(OverallHeightRectifiedShapes(GoneUp).Distance), DistanceinRadiusPair)
                    End If
                    OverallHeightRectifiedShapes(GoneUp).StartY = Windows(0).StartY
                    OverallHeightRectifiedShapes(GoneUp).EndY = OverallHeightRectifiedShapes(GoneUp).StartY + OverallHeightRectifiedShapes(GoneUp).Distance
                    If OverallFacing = "Left" And LateralLate = True Then
                        OverallHeightRectifiedShapes(GoneUp).StartX = OverallWidthStartX
                    End If
                    If OverallFacing = "Left" And LateralLate = False Then
                        OverallHeightRectifiedShapes(GoneUp).StartX = OverallOffsetStart
                    End If
                    If OverallFacing = "Right" And LateralLate = True Then
                        OverallHeightRectifiedShapes(GoneUp).StartX = OverallWidthEndX
                    End If
                    If OverallFacing = "Right" And LateralLate = False Then
                        OverallHeightRectifiedShapes(GoneUp).StartX = OverallOffsetEnd
                    End If
                End If
            End If
            If StretchBoolean = True Then
                ' Overall height line from the first window's StartY with length
                ' FacingTotalHeight, skipped when there is one row and per-row heights are on.
                If FacingTotalHeight > 0 And (verticallinecounter > 1 Or LateralLate = False) Then
                    GoneUp = GoneUp + 1
                    OverallHeightRectifiedShapes(GoneUp) = Nothing

                    OverallHeightRectifiedShapes(GoneUp).Distance = FacingTotalHeight
                    If CurrentStringType = "Decimal" Then
                        OverallHeightRectifiedShapes(GoneUp).Display = RoundToFraction(OverallHeightRectifiedShapes(GoneUp).Distance, DistanceinRadiusPair)
                    End If
                    If CurrentStringType = "Fraction" Then
                        OverallHeightRectifiedShapes(GoneUp).Display = ConvertDecimalToFraction(CSng(OverallHeightRectifiedShapes(GoneUp).Distance), DistanceinRadiusPair)
                    End If
                    OverallHeightRectifiedShapes(GoneUp).StartY = Windows(0).StartY
                    OverallHeightRectifiedShapes(GoneUp).EndY = OverallHeightRectifiedShapes(GoneUp).StartY + OverallHeightRectifiedShapes(GoneUp).Distance
                    'Check it there is a bow if there was switch it up
                    If GrossBack > 0 Then
                        If OverallFacing = "Left" And LateralLate = True Then
                            OverallHeightRectifiedShapes(GoneUp).StartX = OverallWidthEndX
                        End If
                        If OverallFacing = "Left" And LateralLate = False Then
                            OverallHeightRectifiedShapes(GoneUp).StartX = OverallOffsetEnd
                        End If
                        If OverallFacing = "Right" And LateralLate = True Then
                            OverallHeightRectifiedShapes(GoneUp).StartX = OverallWidthStartX
                        End If
                        If OverallFacing = "Right" And LateralLate = False Then
                            OverallHeightRectifiedShapes(GoneUp).StartX = OverallOffsetStart
                        End If
                    Else
                        ' Without a bow measurement, the condition reduces to LateralLate: the
                        ' line goes on the inner right line when per-row heights are on, and on
                        ' the inner left line otherwise.
                        If LateralLate = True Or (OverallFacing = "Left" And LateralLate = True) Then
                            OverallHeightRectifiedShapes(GoneUp).StartX = OverallOffsetEnd
                        Else
                            OverallHeightRectifiedShapes(GoneUp).StartX = OverallOffsetStart
                        End If
                    End If
                End If


            End If
            ' Per-window widths of the first row, placed on the inner horizontal tier. GoneUp
            ' restarts at -1 so these entries fill CurrentDimensions from index 0.
            If VerticalLate = True Then
                GoneUp = (-1)
                For a = VerticalDimensionLines(1) To OverallWidths(1)
                    ThisWindow = Windows(a)
                    GoneUp = GoneUp + 1

                    CurrentDimensions(GoneUp) = Nothing

                    CurrentDimensions(GoneUp).Distance = ThisWindow.Width
                    If CurrentStringType = "Decimal" Then
                        CurrentDimensions(GoneUp).Display = RoundToFraction(CurrentDimensions(GoneUp).Distance, DistanceinRadiusPair)
                    End If
                    If CurrentStringType = "Fraction" Then
                        CurrentDimensions(GoneUp).Display = ConvertDecimalToFraction(CSng(CurrentDimensions(GoneUp).Distance), DistanceinRadiusPair)
                    End If
                    CurrentDimensions(GoneUp).StartX = ThisWindow.StartX
                    CurrentDimensions(GoneUp).EndX = CurrentDimensions(GoneUp).StartX + CurrentDimensions(GoneUp).Distance
                    CurrentDimensions(GoneUp).StartY = OverallHeightY
                Next
            End If


            'TOP Bow width
            ThisWSet = WindowSets(0)
            ' The first window set dimension whose name contains "Bow" or "Bay" supplies the
            ' overall width label and ends the scan. A "Deflection" dimension with a positive
            ' value sets BowBoolean only if it comes before that entry.
            For Each CurrentDimen In ThisWSet.Dimensions
                If InStr(CurrentDimen.DisplayName, "Bow") > 0 Or InStr(CurrentDimen.DisplayName, "Bay") > 0 Then
                    TestText = CurrentDimen.Value
                    Exit For
                End If
                If InStr(CurrentDimen.DisplayName, "Deflection") > 0 Then
                    If CurrentDimen.Value > 0 Then
                        BowBoolean = True
                    End If
                End If
            Next
            ' When a deflection is present but the bow value is not positive, the window set's
            ' width becomes the label.
            If BowBoolean = True And CSng(TestText) <= 0 Then
                TestText = ThisWSet.Width
            End If
            ' Overall width line across the first row, skipped when the first row has one window
            ' and per-window widths are on. If per-window widths are off, GoneUp still holds the
            ' last vertical index, so this entry lands one past it and earlier slots stay empty.
            If VerticalBool = True And (VerticalDimensionLines(1) <> OverallWidths(1) Or VerticalLate = False) Then
                GoneUp = GoneUp + 1
                CurrentDimensions(GoneUp) = Nothing

                ' The drawn length is the first row's width, but the label comes from TestText
                ' when one was found, so the label and the drawn length can differ.
                CurrentDimensions(GoneUp).Distance = (OverallTotalWidthY)
                If Len(TestText) > 0 Then
                    If CurrentStringType = "Decimal" Then
                        CurrentDimensions(GoneUp).Display = RoundToFraction(CSng(TestText), DistanceinRadiusPair)
                    End If
                    If CurrentStringType = "Fraction" Then
                        CurrentDimensions(GoneUp).Display = ConvertDecimalToFraction(CSng(TestText), DistanceinRadiusPair)
                    End If
                Else
                    If CurrentStringType = "Decimal" Then
                        CurrentDimensions(GoneUp).Display = RoundToFraction(CurrentDimensions(GoneUp).Distance, DistanceinRadiusPair)
                    End If
                    If CurrentStringType = "Fraction" Then
                        CurrentDimensions(GoneUp).Display = ConvertDecimalToFraction(CSng(CurrentDimensions(GoneUp).Distance), DistanceinRadiusPair)
                    End If
                End If
                CurrentDimensions(GoneUp).StartX = Windows(0).StartX
                CurrentDimensions(GoneUp).EndX = CurrentDimensions(GoneUp).StartX + CurrentDimensions(GoneUp).Distance
                ' The line goes on the outer tier when per-window widths occupy the inner tier,
                ' and on the inner tier otherwise.
                If VerticalLate = True Then
                    CurrentDimensions(GoneUp).StartY = OverallHeightStartY
                End If
                If VerticalLate = False Then
                    CurrentDimensions(GoneUp).StartY = OverallHeightY
                End If
            End If

            'draw it
            oPC.ClearPrimes()

            'dimension line
            For a = 0 To UBound(CurrentDimensions)
                ' Each horizontal entry is drawn from (StartX, StartY) to (EndX, StartY); slots
                ' that were never filled have Distance 0 and are skipped.
                CurrentDimension = CurrentDimensions(a)
                If CurrentDimension.Distance > 0 Then
                    DimensionsLayer.AddPrime(New DorroTo.RenderControl.Primes.DrawDimensionLine( _
                   CurrentDimension.StartX, CurrentDimension.StartY, CurrentDimension.EndX, CurrentDimension.StartY, 0, _
                   CurrentDimension.Display, FontHeight, FontColor, font, 0, DorroTo.RenderControl.Primes.DimensionOrientation.Horizontal))
                End If
            Next
            For a = 0 To UBound(OverallHeightRectifiedShapes)
                ' Vertical entries are drawn at a fixed X from StartY to EndY.
                CurrentDimension = OverallHeightRectifiedShapes(a)
                If CurrentDimension.Distance > 0 Then
                    DimensionsLayer.AddPrime(New DorroTo.RenderControl.Primes.DrawDimensionLine( _
                    CurrentDimension.StartX, CurrentDimension.StartY, CurrentDimension.StartX, CurrentDimension.EndY, 0, _
                    CurrentDimension.Display, FontHeight, FontColor, font, 0, DorroTo.RenderControl.Primes.DimensionOrientation.Vertical))
                End If
            Next


            ' temp is a fifth of the font height, 2.4 at size 12. It sets the drop between the
            ' label line's two ends and part of the extra gap above the minor radius label.
            temp = FontHeight / 5
            If Arcshape = True Then
                ' A plain frame radius takes precedence; major and minor labels appear only when
                ' no plain radius was found. Decimal labels are rounded to 4 places and then to
                ' the nearest 0.015625, ignoring the Tolerance answer.
                If radiustext > 0 Then
                    If CurrentStringType = "Fraction" Then
                        MajorRadiusText = "Frame Radius = " & ConvertDecimalToFraction(CSng(radiustext), DistanceinRadiusPair)
                    ElseIf CurrentStringType = "Decimal" Then
                        MajorRadiusText = "Frame Radius = " & RoundToFraction(Math.Round(CDbl(radiustext), 4), 0.015625)
                    End If
                    ' Label width is estimated at half a unit per character, and the label is
                    ' centred over the first row. For example, "Frame Radius = 24.5" has 19
                    ' characters, so twidth is 9.5 and the text starts 4.75 left of the row's
                    ' midpoint.
                    twidth = Len(MajorRadiusText) * 0.5
                    xvalue = Windows(0).StartX + OverallTotalWidthY / 2 - twidth / 2
                    ' The label sits one offset beyond the top of the outline.
                    yvalue = Windows(0).StartY + FacingTotalHeight + OverallOffset
                    DimensionsLayer.AddPrime(New DorroTo.RenderControl.Primes.DrawDimensionLine( _
                   xvalue, yvalue, xvalue + twidth, yvalue - temp, 0, _
                   MajorRadiusText, FontHeight, FontColor, font, 0, DorroTo.RenderControl.Primes.DimensionOrientation.Horizontal, False))

                Else
                    If dimW > 0 Then
                        Select Case CurrentStringType
                            Case "Fraction"
                                MajorRadiusText = "Frame Major Radius = " & ConvertDecimalToFraction(CSng(dimW), DistanceinRadiusPair)
                            Case "Decimal"
                                MajorRadiusText = "Frame Major Radius = " & RoundToFraction(Math.Round(CDbl(dimW), 4), 0.015625)
                        End Select
                        twidth = Len(MajorRadiusText) * 0.5
                        xvalue = Windows(0).StartX + OverallTotalWidthY / 2 - twidth / 2
                        yvalue = Windows(0).StartY + FacingTotalHeight + OverallOffset
                        DimensionsLayer.AddPrime(New DorroTo.RenderControl.Primes.DrawDimensionLine( _
                       xvalue, yvalue, xvalue + twidth, yvalue - temp, 0, _
                       MajorRadiusText, FontHeight, FontColor, font, 0, DorroTo.RenderControl.Primes.DimensionOrientation.Horizontal, False))

                    End If
                    If dimH > 0 Then
                        Select Case CurrentStringType
                            Case "Fraction"
                                MajorRadiusText = "Frame Minor Radius = " & ConvertDecimalToFraction(CSng(dimH), DistanceinRadiusPair)
                            Case "Decimal"
                                MajorRadiusText = "Frame Minor Radius = " & RoundToFraction(Math.Round(CDbl(dimH), 4), 0.015625)
                        End Select
                        twidth = Len(MajorRadiusText) * 0.5
                        xvalue = Windows(0).StartX + OverallTotalWidthY / 2 - twidth / 2
                        ' The minor radius label sits temp plus half an offset further out than
                        ' the major one, so the two labels stack instead of overlapping.
                        yvalue = Windows(0).StartY + FacingTotalHeight + temp + 1.5 * OverallOffset
                        DimensionsLayer.AddPrime(New DorroTo.RenderControl.Primes.DrawDimensionLine( _
                        xvalue, yvalue, xvalue + twidth, yvalue - temp, 0, _
                        MajorRadiusText, FontHeight, FontColor, font, 0, DorroTo.RenderControl.Primes.DimensionOrientation.Horizontal, False))
                    End If
                End If
            End If
            ' The layer is added after the earlier ClearPrimes, so it replaces whatever was drawn
            ' before; the drawing is then marked as not selectable.
            oPC.AddLayer(DimensionsLayer)
            oPC.Selectable = False
        End If
    End Sub
    ''' <summary>
    ''' Rounds Value to the nearest multiple of Tolerance. CLng rounds halves to even: with step
    ''' 0.25, 10.3 gives 41.2, then 41, then 10.25, while 10.375 gives 41.5, rounds to 42 and
    ''' returns 10.5. A Tolerance of 0 makes the quotient infinite or NaN, and CLng then throws an
    ''' OverflowException.
    ''' </summary>
    Private Function RoundToFraction(ByVal Value As Single, ByVal Tolerance As Single) As Single
        Dim retval As Single
        retval = CLng(Value / Tolerance) * Tolerance
        Return retval
    End Function
    ''' <summary>
    ''' Forwards a question change to LibraryObject by function name. The changed question, the
    ''' original question and this object go into a three-slot array, and the Before and After
    ''' functions run in that order with the same array. Nothing happens when LibraryObject is
    ''' Nothing.
    ''' </summary>
    Public Overrides Sub QuestionChangeLogic(ByVal changedquestion As Question, ByVal origquestion As Question)
        'RunCodeModuleWrapper - see help for more information
        If Not IsNothing(LibraryObject) Then
            Dim functionArgs(2) As Object
            functionArgs(0) = changedquestion
            functionArgs(1) = origquestion
            functionArgs(2) = Me
            LibraryObject.RunFunction("BeforeWrappingQuestionChangeLogic", functionArgs)
            LibraryObject.RunFunction("AfterWrappingQuestionChangeLogic", functionArgs)

        End If

    End Sub

    ''' <summary>
    ''' Returns the current answer's StringValue for the named group and question. It returns ""
    ''' when the group, the question or the answer is Nothing, and looks the path up again at each
    ''' level.
    ''' </summary>
    Public Function GetCurrentAnswer(ByVal GroupName As String, ByVal QuestionName As String) As String

        If Not IsNothing(QuestionGroups.Item(GroupName)) Then
            If Not IsNothing(QuestionGroups.Item(GroupName).Questions.Item(QuestionName)) Then

                'is there a answer
                If Not IsNothing(QuestionGroups.Item(GroupName).Questions.Item(QuestionName).CurrentAnswer) Then
                    'yes then return it
                    Return QuestionGroups.Item(GroupName).Questions.Item(QuestionName).CurrentAnswer.StringValue
                End If
            End If
        End If
        Return ""
    End Function

    ''' <summary>
    ''' The base Initialize runs before the culture check.
    ''' </summary>
    Public Overrides Sub Initialize()
        MyBase.Initialize()
        'Frenchification
        If System.Threading.Thread.CurrentThread.CurrentCulture.Name.ToString.StartsWith("fr") Then
            If WindowSets.Count > 0 Then
                If Not WindowSets(0).ParentCommon Is Nothing Then
                    WindowSets(0).ParentCommon(0).GroupName = "French"
                End If
            End If

        End If
    End Sub
End Class
