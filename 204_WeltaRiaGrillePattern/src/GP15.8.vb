' Helpers for a radiating grille pattern that read and set the glass's named Questions to count
' lites, count the custom-specify questions shown, and keep radius-bar answers consistent.
' GetNumberCSQuestionsVisibleWideHigh starts from the counts GetNumberLitesWideHigh produces and
' adjusts them by specify type and shape. SetSpringlineHorizontalChanged relies on
' GetSpecifyDirection to choose which horizontal bar it rewrites. Several members read the class's
' window object as well as the glass. setEquallyDividedHub turns a hub bar's arc into evenly
' spaced slot points. With Option Strict Off, float question values are narrowed to Integer counts
' implicitly, with rounding.
Option Strict Off
Option Explicit On
Imports System.Math
Imports WeltaRia
Partial Public Class GP15
    Inherits clsGrillePattern


    ''' <summary>
    ''' Fills AlignRadBars with one flag per entry of BarXCoords, telling whether each radius bar is
    ''' aligned with a vertical. It reads the "Align Radius n with Vertical" questions, and under a
    ''' "Specify" division type it may change "Number of Radius Bars" or flip alignment answers and
    ''' rescan. For backfacing interior windows it reverses the order of the flags of the visible
    ''' bars.
    ''' </summary>
    Private Sub GetSpecifyRadBars(ByVal oGlass As Glass, ByRef AlignRadBars() As Boolean, ByVal BarXCoords() As Single)

        Dim lNumRadBars As Integer = 0
        Dim lNumAlignRadBarsWithVert As Integer = 0
        Dim FinishedFindingNumRadBars As Boolean = False
        Dim LowerRectCount As Integer = 0
        Dim lRadBarCount As Integer
        Dim lArrayPos As Integer
        Dim lCount As Integer
        ' AlignRadBars is ByRef, so the caller's array is resized to match BarXCoords; Preserve
        ' keeps existing flags, although every slot is rewritten below.
        ReDim Preserve AlignRadBars(UBound(BarXCoords))

        ' Each pass rescans the questions; a pass repeats only when the lower-rectangle branch has
        ' just flipped "No" answers to "Yes" and clears FinishedFindingNumRadBars.
        Do While FinishedFindingNumRadBars = False

            ' LowerRectCount goes up once per rescan, so passes start with 0, 1, 2 and 3 and the
            ' loop exits before a fifth pass.
            If LowerRectCount > 3 Then
                Exit Do
            End If
            ' Assume this is the final pass; only the lower-rectangle branch below asks for
            ' another scan.
            FinishedFindingNumRadBars = True
            lNumRadBars = 0

            lRadBarCount = 1

            For lCount = 0 To UBound(BarXCoords)

                ' Questions are numbered from 1 while the array is 0-based, so bar n is stored at
                ' n - 1, which is the same as lCount.
                lArrayPos = lRadBarCount - 1
                ' A bar whose question is missing or hidden keeps True and is not counted in
                ' lNumRadBars.
                AlignRadBars(lArrayPos) = True

                If Not oGlass.Questions("Align Radius " & lRadBarCount & " with Vertical") Is Nothing Then
                    If oGlass.Questions("Align Radius " & lRadBarCount & " with Vertical").Visible Then
                        ' lNumRadBars counts visible questions only, and it is later used as the
                        ' size of the block that is mirrored for backfacing glass.
                        lNumRadBars = lNumRadBars + 1
                        If Not oGlass.Questions("Align Radius " & lRadBarCount & " with Vertical").CurrentStringValue = "Yes" Then
                            AlignRadBars(lArrayPos) = False
                        Else
                            AlignRadBars(lArrayPos) = True
                            lNumAlignRadBarsWithVert = lNumAlignRadBarsWithVert + 1
                        End If
                    End If
                End If

                lRadBarCount = lRadBarCount + 1
            Next

            ' Partial match, so any division type whose text contains "Specify" takes this path.
            If InStr(oGlass.Questions("Grille Division Type").CurrentStringValue, "Specify") > 0 Then

                If lNumAlignRadBarsWithVert > 0 Then

                    ' The aligned count is used as an index into the answers of "Number of Radius
                    ' Bars"; any error, such as a missing index, is swallowed and the answer stays
                    ' as it was.
                    Try
                        If oGlass.Questions("Number of Radius Bars").Answers(lNumAlignRadBarsWithVert).Visible Then
                            oGlass.Questions("Number of Radius Bars").CurrentAnswer = oGlass.Questions("Number Of Radius Bars").Answers(lNumAlignRadBarsWithVert)
                        End If
                    Catch

                    End Try

                ElseIf lNumAlignRadBarsWithVert = 0 Then

                    Try
                        ' With no bar aligned, a lower rectangle pattern either selects answer 0
                        ' of "Number of Radius Bars" or, if that answer is hidden, forces the
                        ' alignments to "Yes".
                        If Not oGlass.Questions("Lower Rectangle Pattern").CurrentAnswer Is Nothing Then
                            If oGlass.Questions("Lower Rectangle Pattern").CurrentAnswer.StringValue = "Yes" Then
                                If oGlass.Questions("Number of Radius Bars").Answers(lNumAlignRadBarsWithVert).Visible Then

                                    oGlass.Questions("Number of Radius Bars").CurrentAnswer = oGlass.Questions("Number Of Radius Bars").Answers(lNumAlignRadBarsWithVert)
                                    ' Answer visibility is refreshed after the radius bar count
                                    ' changes, because it can depend on that count.
                                    SetAnswerVisibility(oGlass)

                                Else

                                    lRadBarCount = 1
                                    ' Requests another scan so the flags and counts are rebuilt
                                    ' from the answers changed just below.
                                    FinishedFindingNumRadBars = False
                                    LowerRectCount = LowerRectCount + 1

                                    ' Walks the align questions from 1 until one is missing, so it
                                    ' does not depend on the size of BarXCoords.
                                    Do While Not oGlass.Questions("Align Radius " & lRadBarCount & " with Vertical") Is Nothing
                                        If oGlass.Questions("Align Radius " & lRadBarCount & " with Vertical").Visible Then
                                            If oGlass.Questions("Align Radius " & lRadBarCount & " with Vertical").CurrentStringValue = "No" Then
                                                oGlass.Questions("Align Radius " & lRadBarCount & " with Vertical").CurrentAnswer = oGlass.Questions("Align Radius " & lRadBarCount & " with Vertical").Answers("Yes")
                                            End If
                                        End If
                                        lRadBarCount = lRadBarCount + 1
                                    Loop
                                End If
                            End If
                        End If
                    Catch

                    End Try
                End If 'If lNumAlignRadBarsWithVert > 0 Then
            End If 'If InStr(oGlass.Questions("Grille Division Type").CurrentStringValue, "Specify") > 0 Then

        Loop

        ' For backfacing interior glass, the first lNumRadBars flags are reversed and the rest are
        ' kept in place.
        If Not IsNothing(window.Facing) AndAlso window.Facing = FacingTypes.BackfacingInterior Then
            Dim iPos As Integer = 0

            If lNumRadBars > 0 Then
                Dim Temp() As Boolean

                ' Example: flags {T,F,F,T,T} with lNumRadBars 3 become {F,F,T} followed by the
                ' tail {T,T}.
                For lCount = lNumRadBars - 1 To 0 Step -1
                    ReDim Preserve Temp(iPos)
                    Temp(iPos) = AlignRadBars(lCount)
                    iPos = iPos + 1
                Next lCount

                ' Copies the remaining flags to the same indexes, growing Temp until it is as long
                ' as AlignRadBars.
                For lCount = lNumRadBars To UBound(AlignRadBars)
                    ReDim Preserve Temp(lCount)
                    Temp(lCount) = AlignRadBars(lCount)
                Next
                ' Replaces the caller's array with the reordered copy.
                AlignRadBars = Temp
            End If
        End If
    End Sub 'GetSpecifyRadBars
    ''' <summary>
    ''' For 25-degree radius batten board glass under one of four custom specify types, recomputes
    ''' "Horizontal Specify" for the bottom rectangle bar and marks it "Soft True". A bar whose
    ''' "Horizontal Changed" is exactly "True" is left as is.
    ''' </summary>
    Private Sub SetSpringlineHorizontalChanged(ByVal oGlass As Glass, ByRef JoineryType As JoineryInfo)
        Dim CurDOBottom As Single
        Dim CurDOHeight As Single
        Dim CurDOSideFrameVal As Single
        Dim lBotRectBar As Integer
        Dim sSpecifyDirection As String
        Dim lCurVal As String
        Dim sCustomSpecifyType As String

        sCustomSpecifyType = oGlass.Questions("Custom Specify Type").CurrentStringValue

        sSpecifyDirection = GetSpecifyDirection(oGlass)

        Dim widthScale As Single

        Select Case oGlass.GlassShape
            Case WindowTypes._25DegreeRadiusBattenBoard
                If InStr(sSpecifyDirection, "Bottom to Top") > 0 Then
                    ' When counting bottom to top, the bottom bar is the one after the "Number
                    ' High" bars; in any other direction it is bar 1.
                    lBotRectBar = oGlass.Questions("Number High").CurrentFloatValue + 1
                Else
                    lBotRectBar = 1
                End If
                ' GetDOHeight returns the daylight opening height and bottom through its ByRef
                ' arguments, and they feed the daylight cases below.
                GetDOHeight(oGlass, window, CurDOHeight, CurDOBottom, JoineryType)

                If JoineryType.DivisionType = DivisionType.Equal_Daylights Then
                    widthScale = Grilleapp.BarThickness
                End If

                Select Case sCustomSpecifyType
                    Case "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)", "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)"
                        ' Questions missing for this bar number leave everything unchanged.
                        If Not oGlass.Questions("Horizontal Changed " & lBotRectBar) Is Nothing Then
                            lCurVal = oGlass.Questions("Horizontal Changed " & lBotRectBar).CurrentStringValue
                            If lCurVal <> "True" Then
                                ' "Soft True" marks a value set here, as distinct from a plain
                                ' "True", so a later call can recompute it.
                                oGlass.Questions("Horizontal Changed " & lBotRectBar).CurrentStringValue = "Soft True"

                                Select Case oGlass.GlassShape
                                    Case WindowTypes._25DegreeRadiusBattenBoard
                                        ' The side frame value is the height left below the
                                        ' half-width arc. Example: height 60 and width 80 give 60
                                        ' - 40 = 20.
                                        CurDOSideFrameVal = window.Height - (window.Width / 2)
                                    Case WindowTypes.Rectangle
                                        CurDOSideFrameVal = window.Dimensions("Frame Short Side").Value
                                    Case WindowTypes.RoundOffsetBottom
                                        CurDOSideFrameVal = window.Dimensions("Frame Short Side").Value
                                End Select
                                'compensating for the difference in space at the bottom of the check window due to the 25degree glasses being cut off
                                If CurDOSideFrameVal > 0 Then

                                    Select Case sCustomSpecifyType
                                        Case "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)"
                                            ' Daylight case: the top of the daylight opening
                                            ' measured from the window start, less half a bar so
                                            ' the value is a centerline.
                                            oGlass.Questions("Horizontal Specify " & lBotRectBar).CurrentFloatValue = CurDOBottom + CurDOHeight - window.StartY - (Grilleapp.BarThickness / 2)
                                        Case "CL Coordinates from OS Glass (Continuous)"

                                            oGlass.Questions("Horizontal Specify " & lBotRectBar).CurrentFloatValue = oGlass.StartY + oGlass.Height - window.StartY
                                        Case "CL Coordinates from OS Unit (Continuous)"
                                            ' This reduces to window.Height. Example: with height
                                            ' 60 and width 80, it is 60 - 20 = 40, which is half
                                            ' the width.
                                            oGlass.Questions("Horizontal Specify " & lBotRectBar).CurrentFloatValue = window.StartY + window.Height - window.StartY
                                    End Select
                                    ' Every case is then lowered by the side frame value so the
                                    ' position is measured from the arc's base.
                                    oGlass.Questions("Horizontal Specify " & lBotRectBar).CurrentFloatValue -= CurDOSideFrameVal
                                End If

                            End If
                        End If
                End Select
        End Select
    End Sub
    ''' <summary>
    ''' Returns the direction in which custom specify values are counted. It uses the "Custom
    ''' Specify Direction" answer when that question exists and otherwise derives a default from the
    ''' specify type.
    ''' </summary>
    Private Function GetSpecifyDirection(ByVal oGlass As Glass) As String

        Dim sCustomSpecifyType As String
        Dim sSpecifyDirection As String


        sCustomSpecifyType = oGlass.Questions("Custom Specify Type").CurrentStringValue

        ' Hub-based and outside-to-outside types defer to the lower rectangle's own specify type
        ' to choose the default.
        If sCustomSpecifyType = "Hub(s) Width" Or sCustomSpecifyType = "Outside to Outside" Then
            sCustomSpecifyType = oGlass.Questions("Lower Rectangle Specify Type").CurrentStringValue
        End If

        If Not oGlass.Questions("Custom Specify Direction") Is Nothing Then
            sSpecifyDirection = oGlass.Questions("Custom Specify Direction").CurrentStringValue
        Else
            ' The default is bottom to top unless the daylight type explicitly names top to
            ' bottom.
            sSpecifyDirection = "Left to Right, Bottom to Top"
            If sCustomSpecifyType = "Daylight Opening (Left to Right, Top to Bottom)" Then
                sSpecifyDirection = "Left to Right, Top to Bottom"
            End If
        End If

        Return sSpecifyDirection

    End Function

    ''' <summary>
    ''' Works out how many wide and high custom-specify entry questions should be shown by adjusting
    ''' the lite counts for the specify type and glass shape. ShouldBeVisble reports whether "Custom
    ''' Specify Type" itself is visible.
    ''' </summary>
    Private Sub GetNumberCSQuestionsVisibleWideHigh(ByVal oGlass As Glass, ByRef NumVisQWide As Integer, ByRef NumVisQHigh As Integer, Optional ByRef ShouldBeVisble As Boolean = False)

        '         GP15_HubC_CS_Spg_OSG_Equal

        Dim sCustomSpecifyType As String

        'get the number of questions visible for wide and high
        GetNumberLitesWideHigh(oGlass, NumVisQWide, NumVisQHigh)

        sCustomSpecifyType = oGlass.Questions("Custom Specify Type").CurrentStringValue

        ' ShouldBeVisble only mirrors the visibility of the type question; it does not affect the
        ' counts.
        If oGlass.Questions("Custom Specify Type").Visible Then
            ShouldBeVisble = True
        Else
            ShouldBeVisble = False
        End If

        'An additional Hz for just one if its vertical counterpart is not a hub

        Select Case sCustomSpecifyType
            Case "CL Coordinates from OS Glass (Baseline)", "CL Coordinates from OS Unit"

                ' Baseline types need one question fewer than there are lites wide.
                NumVisQWide = NumVisQWide - 1

            Case "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)", _
                    "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)"

                '---- For continuous specify type do nothing.  NumVissWide and NumVisHigh are equal.
            Case "Hub(s) Width", "Outside to Outside"
                Select Case oGlass.GlassShape
                    Case WindowTypes.Rectangle, WindowTypes.Trapezoid_Frank_Lloyd_Wright, WindowTypes.ExistingPrimary, _
                            WindowTypes.Hexagon, WindowTypes.Bow, WindowTypes.Octagon_Chinese, _
                            WindowTypes.Parallelogram, WindowTypes._5_Sided_Shape
                        NumVisQWide = NumVisQWide - 1
                    Case Else
                        ' For radiating shapes only half the bars are specified. Example: 7
                        ' becomes (7 - 1) / 2 = 3, and 8 becomes 8 / 2 - 1 = 3; both divisions are
                        ' exact, so the Integer conversion does not round.
                        If (NumVisQWide Mod 2) = 1 Then
                            NumVisQWide = (NumVisQWide - 1) / 2
                        Else
                            NumVisQWide = (NumVisQWide / 2) - 1
                        End If

                End Select

        End Select

        If oGlass.Questions("Lower Rectangle Specify Type") IsNot Nothing Then
            ' With a lower rectangle, the high count follows the lower rectangle's specify type
            ' rather than the hub type, while the wide count above still used the hub type.
            If (sCustomSpecifyType = "Hub(s) Width" Or sCustomSpecifyType = "Outside to Outside") And oGlass.Questions("Lower Rectangle Pattern").CurrentStringValue = "Yes" Then
                sCustomSpecifyType = oGlass.Questions("Lower Rectangle Specify Type").CurrentStringValue
            End If

        End If

        Select Case sCustomSpecifyType

            Case "CL Coordinates from OS Glass (Baseline)", "CL Coordinates from OS Unit"
                NumVisQHigh = NumVisQHigh - 1
            Case "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)", _
                     "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)"
                '---- For continuous specify type do nothing.  NumVissWide and NumVisHigh are equal.
            Case "Hub(s) Width", "Outside to Outside"
                ' Hub and outside-to-outside types show no high questions unless the round
                ' elliptical case below applies.
                NumVisQHigh = 0
                Select Case oGlass.GlassShape
                    Case WindowTypes.Round, WindowTypes._8_2MullionRoundTop
                        If oGlass.Questions("Radius Bar Type").CurrentStringValue = "Elliptical" Then
                            ' Elliptical round glass copies the wide count, which has already been
                            ' halved above.
                            NumVisQHigh = NumVisQWide
                        End If
                    Case Else
                End Select

        End Select

        If window.WindowType = WindowTypes.Frame Then
            If Not oGlass.Questions("Additional Rectangle Options") Is Nothing AndAlso _
                    oGlass.Questions("Additional Rectangle Options").Visible AndAlso _
                    InStr(oGlass.Questions("Additional Rectangle Options").CurrentStringValue, "Perim") > 0 AndAlso _
                    oGlass.Questions("Lower Rectangle Pattern").CurrentStringValue = "Yes" Then

                ' A framed window with a perimeter option on a lower rectangle adds two wide
                ' questions.
                NumVisQWide += 2

            End If
        End If

    End Sub
    ''' <summary>
    ''' Computes lites wide and high from the glass shape, the hub type, the lower rectangle pattern
    ''' and the joinery's wide/high reference. Both outputs are ByRef, so for a shape or branch not
    ''' handled here the caller's values are left unchanged.
    ''' </summary>
    Private Sub GetNumberLitesWideHigh(ByVal oGlass As Glass, ByRef NumLitesWide As Integer, ByRef NumLitesHigh As Integer)
        Dim GlassShapeTmp As WindowTypes
        Dim sHubTypeValue As String
        Dim NumAdditionalBarInWide As Integer
        Dim captureJoineryType = GetJoineryTypeForPattern(oGlass)

        GetGlassShape(oGlass, GlassShapeTmp)

        Select Case GlassShapeTmp
            Case WindowTypes.DoorTopRound, WindowTypes.Round, WindowTypes._33DegreeRadiusBattenBoard, _
                WindowTypes._8_2MullionRoundTop, WindowTypes.Circle, WindowTypes.SideSashOnRight, WindowTypes._180DegreeRadiusBattenBoard

                'GP15_HubO_OS_CSW_CT_OSU

                sHubTypeValue = oGlass.Questions("Hub Type").CurrentStringValue

                NumAdditionalBarInWide = 2
                ' An open hub adds one extra lite across the width and a closed or unknown hub
                ' adds two.
                If sHubTypeValue = "Open Hub" Then
                    NumAdditionalBarInWide = 1
                ElseIf sHubTypeValue = "Closed Hub" Then
                    NumAdditionalBarInWide = 2
                Else
                    NumAdditionalBarInWide = 2
                End If

                ' Example: 3 radius bars with a closed hub give 3 * 2 + 2 = 8 lites wide, or 7
                ' with an open hub.
                NumLitesWide = oGlass.Questions("Number of Radius Bars").CurrentFloatValue * 2 + NumAdditionalBarInWide
                If GlassShapeTmp = WindowTypes.Circle Or GlassShapeTmp = WindowTypes.Round Then
                    If Not oGlass.Questions("Radius Bar Type") Is Nothing AndAlso oGlass.Questions("Radius Bar Type").CurrentStringValue = "Elliptical" Then
                        ' Only elliptical round or circle glass sets a high count here; other
                        ' round shapes leave NumLitesHigh as passed in, apart from the two shapes
                        ' handled next.
                        NumLitesHigh = NumLitesWide
                    End If
                ElseIf GlassShapeTmp = WindowTypes.DoorTopRound Or GlassShapeTmp = WindowTypes._180DegreeRadiusBattenBoard Then
                    NumLitesHigh = oGlass.Questions("Number of Radius Bars").CurrentFloatValue + 1
                End If

            Case WindowTypes._25DegreeRadiusBattenBoard, WindowTypes.Frank_Lloyd_Wright, WindowTypes.Garden_Window, WindowTypes.RoundOffsetBottom

                ' A ladder pattern whose horizontal bars are not at the bottom has a fixed count
                ' of 3 lites wide.
                If captureJoineryType.PatternTypeInfo = PatternType.Ladder And _
                  InStr(oGlass.Questions("Horizontal Bars").CurrentStringValue, "Bottom") = 0 Then
                    NumLitesWide = 3
                Else
                    If oGlass.Questions("Lower Rectangle Pattern").CurrentStringValue = "Yes" Then
                        If captureJoineryType.WideHighReference = WideHighReference.Daylight_Opening Then
                            ' A daylight-opening reference counts lites directly, while a
                            ' number-of-bars reference counts bars, which leaves one more lite.
                            NumLitesWide = oGlass.Questions("Number Wide").CurrentFloatValue
                        ElseIf captureJoineryType.WideHighReference = WideHighReference.Number_Of_Bars Then
                            NumLitesWide = CInt(oGlass.Questions("Number Wide").CurrentFloatValue) + 1
                        End If
                    Else
                        'GP15_HubO_OS_CSW_CT_OSU
                        sHubTypeValue = oGlass.Questions("Hub Type").CurrentStringValue

                        If sHubTypeValue = "Open Hub" Then
                            ' Without a lower rectangle the width follows the hub formula used for
                            ' round shapes.
                            NumLitesWide = oGlass.Questions("Number of Radius Bars").CurrentFloatValue * 2 + 1
                        Else
                            NumLitesWide = oGlass.Questions("Number of Radius Bars").CurrentFloatValue * 2 + 2
                        End If
                    End If
                End If

                ' The rectangle rows count only when the lower rectangle pattern is on.
                If oGlass.Questions("Lower Rectangle Pattern").CurrentStringValue = "Yes" Then
                    NumLitesHigh = oGlass.Questions("Number High").CurrentFloatValue
                Else
                    NumLitesHigh = 0
                End If

                Select Case GlassShapeTmp
                    Case WindowTypes.Garden_Window, WindowTypes.Frank_Lloyd_Wright
                        ' Garden and Frank Lloyd Wright glass add one row per radius bar plus one.
                        ' Example: 2 high with 3 bars gives 2 + 4 = 6.
                        NumLitesHigh = NumLitesHigh + CInt(oGlass.Questions("Number of Radius Bars").CurrentFloatValue + 1)
                    Case WindowTypes._25DegreeRadiusBattenBoard
                        NumLitesHigh = NumLitesHigh + 1
                    Case Else
                End Select

            Case WindowTypes.Trapezoid_Frank_Lloyd_Wright, WindowTypes.Hexagon, WindowTypes.Octagon_Chinese
                ' Polygon shapes use radius bars plus one for both directions.
                NumLitesWide = oGlass.Questions("Number of Radius Bars").CurrentFloatValue + 1
                NumLitesHigh = oGlass.Questions("Number of Radius Bars").CurrentFloatValue + 1

            Case WindowTypes.Rectangle, WindowTypes.ExistingPrimary, WindowTypes.Bow
                ' A ladder rectangle without bottom bars has 2 lites wide, and its rows are the
                ' rectangle rows plus radius bars plus one.
                If captureJoineryType.PatternTypeInfo = PatternType.Ladder And _
                  InStr(oGlass.Questions("Horizontal Bars").CurrentStringValue, "Bottom") = 0 Then
                    NumLitesWide = 2
                    NumLitesHigh = oGlass.Questions("Number High").CurrentFloatValue
                    NumLitesHigh = NumLitesHigh + CInt(oGlass.Questions("Number of Radius Bars").CurrentFloatValue + 1)
                Else
                    If oGlass.Questions("Lower Rectangle Pattern").CurrentStringValue = "Yes" Then
                        If captureJoineryType.WideHighReference = WideHighReference.Daylight_Opening Then
                            NumLitesWide = oGlass.Questions("Number Wide").CurrentFloatValue
                        ElseIf captureJoineryType.WideHighReference = WideHighReference.Number_Of_Bars Then
                            NumLitesWide = CInt(oGlass.Questions("Number Wide").CurrentFloatValue) + 1
                        End If
                        NumLitesHigh = oGlass.Questions("Number High").CurrentFloatValue
                        NumLitesHigh = NumLitesHigh + CInt(oGlass.Questions("Number of Radius Bars").CurrentFloatValue + 1)
                    Else
                        ' Without a lower rectangle, a rectangle is square in lite count: radius
                        ' bars plus one each way.
                        NumLitesWide = oGlass.Questions("Number of Radius Bars").CurrentFloatValue + 1
                        NumLitesHigh = NumLitesWide
                    End If
                End If

        End Select
    End Sub 'GetNumberLitesWideHigh

    ''' <summary>
    ''' Splits the hub's arc length into numSpokes + 1 equal parts, so the spokes fall between the
    ''' ends and never on them. Only crescent and door-top-round shapes get positions; any other
    ''' shape returns an array of default points.
    ''' </summary>
    Private Sub setEquallyDividedHub(ByRef hubPoints() As Point, ByVal hubBar As GrilleBar, ByVal numSpokes As Integer, ByVal WidthO As Single, ByVal HeightO As Single, ByVal glassType As WindowTypes)
        '----------------------------------------------------------
        '-- Calculates the points for cutting the slots into the
        '-- hub for insertion of the radiating segments
        '----------------------------------------------------------
        '-- On Entry hubPoints   = ref param
        '--          hubBar      = grille bar class
        '--          numSpokes    = number of radiating pieces
        '--          WidthO      = width of window
        '--          HeightO     = height of window
        '--          glassType   = window shape
        '-- On Exit  hubPoints   = array of coordinates
        '----------------------------------------------------------
        Dim spokeSpacing As Double
        Dim Length As Double = 0
        Dim hubIndex As Integer, SegCount As Integer
        Dim cumLength As Double = 0                                                 '-- Cumulative length along the curve from the start
        Dim initialAngle As Double = 0
        Dim lengthAngle As Double = 0

        Dim xpos As Single, ypos As Single
        Dim objSegmentList As New SegmentList
        Dim RFSeg As RadiusSegment()
        Dim objSegment As ISegment
        Dim CircleIndex As Integer
        Dim LineSegCount As Integer
        ' The output always holds exactly numSpokes points, indexed 0 to numSpokes - 1.
        ReDim hubPoints(numSpokes - 1)

        Select Case glassType
            Case WindowTypes._180DegreeRadiusBattenBoard                       '-- Crescent window

                ' Chord-to-arc: acos of the vertical offset over the radius gives the half angle,
                ' and doubling it times the radius gives the full arc length.
                Length = 2 * (Acos((hubBar.DrawStartY - hubBar.CenterY) / hubBar.Radius) * hubBar.Radius)
                ' Example: with an arc of 40 and 3 spokes, the spacing is 10 and the points fall
                ' at 10, 20 and 30 along the arc.
                spokeSpacing = Length / (numSpokes + 1)
                ' Angles are measured from the bar's drawing start, and each point rotates from
                ' there by its arc length divided by the radius.
                initialAngle = GetAngle(hubBar.CenterX, hubBar.CenterY, hubBar.DrawStartX, hubBar.DrawStartY)
                lengthAngle = 0
                If Not hubPoints Is Nothing Then
                    For hubIndex = 0 To UBound(hubPoints)
                        cumLength = cumLength + spokeSpacing                       '-- Arc length from start
                        lengthAngle = cumLength / hubBar.Radius                    '-- We use length to get rotation amount
                        xpos = hubBar.CenterX + hubBar.Radius * Cos(initialAngle + lengthAngle) '-- Point on body
                        ypos = hubBar.CenterY + hubBar.Radius * Sin(initialAngle + lengthAngle) '-- Point on body


                        '-- hubPoints are relative to hubBar not hubBar centre or hubbar drawpoint
                        hubPoints(hubIndex) = New Point(xpos, ypos)
                    Next
                End If
            Case WindowTypes.DoorTopRound
                ' Only the leading run of radius segments forms the hub arc; the first segment of
                ' any other type ends the collection.
                For Each objSegment In hubBar.GrilleBarSegments
                    If objSegment.SegmentType <> SegmentTypes.Radius Then Exit For
                    objSegmentList.Add(objSegment)
                Next
                Length = 0
                CircleIndex = 0
                ReDim RFSeg(UBound(objSegmentList.ToArray))
                For Each objSegment In objSegmentList
                    If objSegment.SegmentType = SegmentTypes.Radius Then
                        RFSeg(CircleIndex) = objSegment
                        ' The total length sums each segment's sweep times its radius, using the
                        ' absolute value so the length is positive whatever the sweep direction.
                        Length += Abs(RFSeg(CircleIndex).EndAngle * RFSeg(CircleIndex).Radius)
                        CircleIndex = CircleIndex + 1

                    End If
                Next
                Dim LineLength As Double = Length / (numSpokes + 1)

                LineSegCount = 0
                ' CurCircleLineDist is the distance into the current segment at which the next
                ' point falls.
                Dim CurCircleLineDist As Double = LineLength
                ' Example: two segments of 30 with 3 spokes give a spacing of 15; points land at
                ' 15 and 30 in the first, the carry is 45 - 30 = 15, and the third lands at 15 in
                ' the second segment.
                For CircleIndex = 0 To UBound(RFSeg)
                    If CurCircleLineDist <= RFSeg(CircleIndex).Length Then
                        cumLength = 0
                        Do Until CurCircleLineDist > RFSeg(CircleIndex).Length
                            cumLength = CurCircleLineDist
                            lengthAngle = cumLength / RFSeg(CircleIndex).Radius                    '-- We use length to get rotation amount
                            ' Points are measured back from each segment's far end (start angle
                            ' plus sweep, minus the arc angle).
                            xpos = RFSeg(CircleIndex).CenterX + RFSeg(CircleIndex).Radius * Cos(RFSeg(CircleIndex).StartAngle + RFSeg(CircleIndex).EndAngle - lengthAngle) '-- Point on body
                            ypos = RFSeg(CircleIndex).CenterY + RFSeg(CircleIndex).Radius * Sin(RFSeg(CircleIndex).StartAngle + RFSeg(CircleIndex).EndAngle - lengthAngle) '-- Point on body


                            '-- hubPoints are relative to hubBar not hubBar centre or hubbar drawpoint
                            If Not hubPoints Is Nothing Then
                                hubPoints(LineSegCount) = New Point(xpos, ypos)
                            End If
                            CurCircleLineDist += LineLength
                            ' When the last slot is filled, Exit For leaves the segment loop as
                            ' well as this inner loop.
                            If LineSegCount = UBound(hubPoints) Then
                                Exit For
                            Else
                                LineSegCount = LineSegCount + 1
                            End If
                        Loop
                        ' Carries the leftover distance into the next segment so the spacing
                        ' continues across segment joins.
                        CurCircleLineDist -= RFSeg(CircleIndex).Length
                    Else

                        CurCircleLineDist -= RFSeg(CircleIndex).Length
                    End If
                Next
        End Select
    End Sub 'setEquallyDividedHub 

    ''' <summary>
    ''' Returns the springline bar's Y position for glass shapes that can have a lower rectangle. It
    ''' uses "Number High" as the bar index and the class's window, and returns 0 when the shape or
    ''' pattern does not apply.
    ''' </summary>
    Private Function GetTempSide(ByVal oglass As Glass, ByVal owindow As AWindow, ByRef joinerytype As JoineryInfo) As Single
        Dim sUCaseVal As String
        Dim sAnswerVal As String
        Dim sidebarindex As Integer

        Dim GlassShapeTmp As WindowTypes
        Dim SprBarYLoc As Single

        GetGlassShape(oglass, GlassShapeTmp)


        Select Case GlassShapeTmp
            Case WindowTypes.Frank_Lloyd_Wright, WindowTypes.ExistingPrimary, WindowTypes.Garden_Window, WindowTypes.Bow
                sAnswerVal = UCase(oglass.Questions("Lower Rectangle Pattern").CurrentStringValue)
                sUCaseVal = UCase("Yes")

                ' The pattern answer is compared without regard to case.
                If sAnswerVal = sUCaseVal Then
                    sidebarindex = oglass.Questions("Number High").CurrentFloatValue
                    SprBarYLoc = GetSprBarYLoc(oglass, window, joinerytype, sidebarindex)
                End If

        End Select
        ' SprBarYLoc is still its default of 0 when no branch set it.
        Return SprBarYLoc
    End Function

End Class
