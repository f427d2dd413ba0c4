' Derives the "Vertical Specify n" and "Horizontal Specify n" answers of a glass from the grille
' bars already laid out on it, so the questions describe the current drawing. Bars whose midpoints
' fall inside the glass's daylight opening are collected and reduced to one per position. They are
' then turned into sorted arrays of vertical X and horizontal Y centreline positions. Those
' positions are written as offsets, gaps or symmetric spans, chosen by the specify type and
' direction answers. The values are then rounded by the JoineryI settings, and for the continuous
' types the rounding remainder is added back so the values still span the glass or unit.
Option Strict Off
Option Explicit On

Imports System.Math
Imports WeltaRia.BaseClasses
Imports WeltaRia.XMLParameters
Imports WeltaRia.GrilleOptions
Imports WeltaRia.GrilleApplication
Imports WeltaRia.CommonFunctions

Partial Public Class GP12
    Inherits clsGrillePattern

#Region "Variable Declarations"


#End Region

#Region "Shared Methods"


#End Region


#Region "Public Methods"

#Region "Drawing Regions"


#End Region

#Region "Checking VertSpecify/HorizSpecify Changes"


#End Region

#Region "Getting Questions"


#End Region

#End Region

#Region "Private Methods"

#Region "Drawing Fixed Vertical or Horizontal Bars"


#End Region

#Region "Drawing Specify Bars"

    ''' <summary>
    ''' Reads GrilleBars, window, Grilleapp and JoineryI, and writes only through the glass's
    ''' questions and a few JoineryI fields. It returns nothing, so callers see its result only in
    ''' the question values and in those JoineryI fields.
    ''' </summary>
    Private Sub SetSpecifyValues(ByVal oGlass As Glass)

        Dim oWindowType As WindowTypes
        Dim nCSNumDOs As Integer
        Dim nNumDOs As Integer
        Dim nIndex As Integer
        Dim blOneArched As Boolean
        Dim sVertSpecifyType As String
        Dim sCustomSpecifyType As String
        Dim nBarThickness As Single
        Dim sHorizSpecifyType As String
        Dim sCustomSpecifyDirection As String
        Dim nHorizSpecifyArrayIndex As Integer
        Dim nVertSpecifyArrayIndex As Integer
        Dim nBarX As Single
        Dim nBarY As Single
        Dim oGrilleBar As GrilleBar
        Dim oGrilleBarCheck As GrilleBar
        Dim oArcGrilleBar As GrilleBar
        Dim oSelectedGrilleBars As New GrilleBarList
        Dim oQuestion As Question
        Dim blBarExists As Boolean
        Dim nBarCounter As Integer
        Dim arrHorizBars() As Single
        Dim arrVertBars() As Single
        Dim oHorizGBLine As LineSegment
        Dim oVertGBRadius As RadiusSegment
        Dim fHalfBarThickness As Single
        Dim fStartX As Single
        Dim fStartY As Single
        Dim fWidth As Single
        Dim fHeight As Single
        Dim fHorizStartX As Single
        Dim fHorizStartY As Single
        Dim fHorizWidth As Single
        Dim fHorizHeight As Single
        Dim fPreviousX As Single
        Dim fPreviousY As Single
        Dim fDOX As Single
        Dim fDOY As Single
        Dim fDOWidth As Single
        Dim fDOHeight As Single
        Dim nMidDivider As Integer
        Dim fDOOffset As Single
        Dim blBaselineCoordinates As Boolean
        Dim nVisibleBars As Integer
        Dim sRoundVert As String
        Dim sRoundHoriz As String
        Dim nTempLastNumber As Integer
        Dim nUnchangedCount As Integer
        Dim fValueToAdjust As Single

        ' A GlassShape of 0 means the glass has no shape of its own, so the window's type is used
        ' instead.
        If oGlass.GlassShape = 0 Then
            oWindowType = window.WindowType
        Else
            oWindowType = oGlass.GlassShape
        End If

        ' Check for one arched glass with 2 radii.
        ' If the arched glass is selected, then turn on Radius Divide
        ' so that the bars will be calculated as if there were 2 separate
        ' radii in the window.
        GetCSNumDOs(oGlass, nNumDOs, nCSNumDOs, JoineryI)
        ' With two daylight openings an ArcTop is treated as RadiusDivide. Because RadiusDivide is
        ' not in the arched list below, such a glass skips the mirroring of vertical bars and has
        ' its verticals read one by one.
        If nNumDOs = 2 Then
            Select Case oWindowType
                Case WindowTypes.ArcTop
                    oWindowType = WindowTypes.RadiusDivide
                Case WindowTypes.halfCircle_180
            End Select
        End If
        ' blOneArched switches on the mirroring of vertical bars about the glass centre further
        ' down, and it depends on oWindowType after the remapping above.
        If oWindowType = WindowTypes.Circle360 Or oWindowType = WindowTypes.CircS Or oWindowType = WindowTypes.ArcTop Or oWindowType = WindowTypes.TrapezoidArched_132_157 Or oWindowType = WindowTypes.Semicircle_90 Or oWindowType = WindowTypes.ThreeQuarterCircle_135 Or oWindowType = WindowTypes.CustomArchTop Or oWindowType = WindowTypes.Eyebrow Or oWindowType = WindowTypes.Gothic Or oWindowType = WindowTypes.QuarterCircle Then
            blOneArched = True
        End If
        nBarThickness = Grilleapp.BarThickness

        ' If there is a Custom Specify Type question, set the vertical and horizontal specify types from its value.
        If Not oGlass.Questions("Custom Specify Type") Is Nothing Then
            sCustomSpecifyType = oGlass.Questions("Custom Specify Type").CurrentStringValue
            sCustomSpecifyType = oGlass.Questions("Custom Specify Type").CurrentStringValue
            ' The vertical and horizontal types are set only when the division type contains
            ' "Specify". Otherwise both stay unset, no specify case below matches, and only the
            ' rounding passes touch existing values.
            If InStr(oGlass.Questions("Grille Division Type").CurrentStringValue, "Specify") > 0 Then
                sCustomSpecifyType = oGlass.Questions("Custom Specify Type").CurrentStringValue
                sVertSpecifyType = sCustomSpecifyType
                sHorizSpecifyType = sCustomSpecifyType
                ' A visible "Lower Rectangle Specify Type" answer replaces the horizontal type
                ' only; the vertical type stays the custom type.
                oQuestion = oGlass.Questions("Lower Rectangle Specify Type")
                If Not IsNothing(oQuestion) AndAlso oQuestion.Visible Then
                    sHorizSpecifyType = oQuestion.CurrentAnswer.StringValue
                End If
            End If
            If Not oGlass.Questions("Custom Specify Direction") Is Nothing Then
                sCustomSpecifyDirection = oGlass.Questions("Custom Specify Direction").CurrentStringValue
            Else
                ' Without a direction question the direction defaults to bottom-to-top, except for
                ' the top-to-bottom daylight-opening type. Later code only tests whether this
                ' string contains "Bottom to Top", so any other text gives the reversed numbering.
                sCustomSpecifyDirection = "Left to Right, Bottom to Top"
                If sCustomSpecifyType = "Daylight Opening (Left to Right, Top to Bottom)" Then
                    sCustomSpecifyDirection = "Left to Right, Top to Bottom"
                End If
            End If

            ' Collect the bars inside the daylight opening of this glass, one per position.
            For Each oGrilleBar In GrilleBars
                ' Each bar is located by its midpoint, and the strict comparisons leave out a bar
                ' whose midpoint lies exactly on a daylight-opening edge.
                nBarX = oGrilleBar.DrawStartX + (oGrilleBar.DrawEndX - oGrilleBar.DrawStartX) / 2
                nBarY = oGrilleBar.DrawStartY + (oGrilleBar.DrawEndY - oGrilleBar.DrawStartY) / 2
                If nBarX > oGlass.DOStartX And nBarX < oGlass.DOStartX + oGlass.DOWidth And nBarY > oGlass.DOStartY And nBarY < oGlass.DOStartY + oGlass.DOHeight Then
                    blBarExists = False
                    ' A horizontal or vertical bar is a duplicate when an already kept bar of the
                    ' same type starts less than one bar thickness away. With thickness 1 and a
                    ' horizontal kept at Y 10, a horizontal at Y 10.5 is dropped and one at Y 11
                    ' is kept. Radius and diagonal bars match neither test, so each of them is
                    ' kept.
                    For Each oGrilleBarCheck In oSelectedGrilleBars
                        If oGrilleBarCheck.GrilleBarType = oGrilleBar.GrilleBarType Then
                            If oGrilleBar.GrilleBarType = GrilleBarTypes.Horizontal Then
                                If oGrilleBar.DrawStartY + nBarThickness > oGrilleBarCheck.DrawStartY And oGrilleBar.DrawStartY - nBarThickness < oGrilleBarCheck.DrawStartY Then
                                    blBarExists = True
                                    Exit For
                                End If
                            ElseIf oGrilleBar.GrilleBarType = GrilleBarTypes.Vertical AndAlso (oGrilleBar.DrawStartX + nBarThickness > oGrilleBarCheck.DrawStartX And oGrilleBar.DrawStartX - nBarThickness < oGrilleBarCheck.DrawStartX) Then
                                blBarExists = True
                                Exit For
                            End If
                        End If
                    Next
                    If Not blBarExists Then
                        oSelectedGrilleBars.Add(oGrilleBar)
                    End If
                End If
            Next

            ' Both arrays start with a single slot at index 0 holding 0, and real positions are
            ' appended from index 1. Every later loop reads from 1 to UBound, so UBound is the
            ' number of bars recorded in that direction.
            nHorizSpecifyArrayIndex = 1
            nVertSpecifyArrayIndex = 1
            ReDim arrHorizBars(0)
            ReDim arrVertBars(0)
            For Each oGrilleBar In oSelectedGrilleBars
                If oGrilleBar.GrilleBarType = GrilleBarTypes.Horizontal Then
                    ReDim Preserve arrHorizBars(nHorizSpecifyArrayIndex)
                    arrHorizBars(nHorizSpecifyArrayIndex) = oGrilleBar.DrawStartY
                    nHorizSpecifyArrayIndex += 1
                ElseIf oGrilleBar.GrilleBarType = GrilleBarTypes.Vertical Then
                    ' On a non-arched glass every vertical is recorded. On an arched one, a bar
                    ' within half a thickness of the glass centre is recorded once. A bar left of
                    ' centre is recorded together with its mirror image across the window. A bar
                    ' right of centre is not recorded directly, because it arrives as the mirror
                    ' of its left partner.
                    If Not blOneArched Or Abs(oGrilleBar.DrawStartX - (oGlass.StartX + oGlass.Width / 2)) < Grilleapp.BarThickness / 2 Then
                        ReDim Preserve arrVertBars(nVertSpecifyArrayIndex)
                        arrVertBars(nVertSpecifyArrayIndex) = oGrilleBar.DrawStartX
                        nVertSpecifyArrayIndex += 1
                    ElseIf blOneArched And oGrilleBar.DrawStartX < oGlass.StartX + oGlass.Width / 2 - Grilleapp.BarThickness / 2 Then
                        ReDim Preserve arrVertBars(nVertSpecifyArrayIndex)
                        arrVertBars(nVertSpecifyArrayIndex) = oGrilleBar.DrawStartX
                        nVertSpecifyArrayIndex += 1
                        ReDim Preserve arrVertBars(nVertSpecifyArrayIndex)
                        ' The mirror is 2 × window.StartX + window.Width − x. With the window at
                        ' StartX 0 and Width 40, a bar at 10 adds both 10 and 30.
                        arrVertBars(nVertSpecifyArrayIndex) = window.StartX + window.Width - (oGrilleBar.DrawStartX - window.StartX)
                        nVertSpecifyArrayIndex += 1
                    End If
                ElseIf oGrilleBar.GrilleBarType = GrilleBarTypes.Radius Then
                    ' Radius bars count as horizontal positions, chosen by the glass's own shape
                    ' and not the remapped type. On an ArcTop the value is CenterY + Radius, and
                    ' on a halfCircle_180 it is the larger Y of the bar's two ends. On any other
                    ' shape a radius bar adds nothing.
                    If oGlass.GlassShape = WindowTypes.ArcTop Then
                        ReDim Preserve arrHorizBars(nHorizSpecifyArrayIndex)
                        arrHorizBars(nHorizSpecifyArrayIndex) = oGrilleBar.CenterY + oGrilleBar.Radius
                        nHorizSpecifyArrayIndex += 1
                    ElseIf oGlass.GlassShape = WindowTypes.halfCircle_180 Then
                        ReDim Preserve arrHorizBars(nHorizSpecifyArrayIndex)
                        If oGrilleBar.DrawStartY > oGrilleBar.DrawEndY Then
                            arrHorizBars(nHorizSpecifyArrayIndex) = oGrilleBar.DrawStartY
                        Else
                            arrHorizBars(nHorizSpecifyArrayIndex) = oGrilleBar.DrawEndY
                        End If
                        nHorizSpecifyArrayIndex += 1
                    End If
                End If
            Next

            ' Only Border and Ladder patterns get extra vertical positions from diagonal bars.
            ' Each diagonal is paired with the first radius bar in the selected list. A line from
            ' the diagonal's end back to its start is passed with that arc to
            ' GetLineRadiusConnection, and the line's EndX after the call becomes a candidate
            ' vertical position. Without any radius bar a diagonal adds nothing.
            Select Case oGlass.Questions("Pattern Configuration").CurrentStringValue
                Case "Border", "Ladder"
                    For Each oGrilleBar In oSelectedGrilleBars
                        If oGrilleBar.GrilleBarType = GrilleBarTypes.Diagonal Then
                            oArcGrilleBar = Nothing
                            For Each oGrilleBarCheck In oSelectedGrilleBars
                                If oGrilleBarCheck.GrilleBarType = GrilleBarTypes.Radius Then
                                    oArcGrilleBar = oGrilleBarCheck
                                    Exit For
                                End If
                            Next
                            If Not oArcGrilleBar Is Nothing Then
                                oHorizGBLine = New LineSegment(oGrilleBar.DrawEndX, oGrilleBar.DrawEndY, oGrilleBar.DrawStartX, oGrilleBar.DrawStartY)
                                oVertGBRadius = New RadiusSegment(oArcGrilleBar.Radius, oArcGrilleBar.CenterX, oArcGrilleBar.CenterY, oArcGrilleBar.StartRad, oArcGrilleBar.EndRad)
                                GetLineRadiusConnection(oHorizGBLine, oVertGBRadius, True)
                                blBarExists = False
                                fHalfBarThickness = nBarThickness / 2
                                ' The check covers every slot from 0, including the placeholder.
                                ' It uses half a thickness, so a candidate is added unless an
                                ' existing vertical lies within that distance of it.
                                For nBarCounter = 0 To UBound(arrVertBars)
                                    If arrVertBars(nBarCounter) + fHalfBarThickness > oHorizGBLine.EndX And arrVertBars(nBarCounter) - fHalfBarThickness < oHorizGBLine.EndX Then
                                        blBarExists = True
                                    End If
                                Next
                                If Not blBarExists Then
                                    ReDim Preserve arrVertBars(nVertSpecifyArrayIndex)
                                    arrVertBars(nVertSpecifyArrayIndex) = oHorizGBLine.EndX
                                    nVertSpecifyArrayIndex += 1
                                End If
                            End If
                        End If
                    Next
            End Select

            ' Sorting makes the loops below run in ascending position order. Slot 0 stays first
            ' only while every stored position is above 0, which the loops starting at index 1
            ' rely on.
            Array.Sort(arrHorizBars)
            Array.Sort(arrVertBars)
            ' These supply the daylight-opening origin and size, which only the Daylight Opening
            ' cases read.
            GetDOWidth(oGlass, window, fDOX, fDOWidth, JoineryI)
            GetDOHeight(oGlass, window, fDOY, fDOHeight, JoineryI)

            ' Vertical specify values
            Select Case sVertSpecifyType
                ' The plain coordinate types give each centreline's distance from the unit's left
                ' edge, or from the glass's left edge for the baseline type. One question is
                ' written per bar, in ascending order.
                Case "CL Coordinates from OS Unit"
                    For nBarCounter = 1 To UBound(arrVertBars)
                        oGlass.Questions("Vertical Specify " & nBarCounter).CurrentFloatValue = arrVertBars(nBarCounter) - window.StartX
                    Next
                Case "CL Coordinates from OS Glass (Baseline)"
                    For nBarCounter = 1 To UBound(arrVertBars)
                        oGlass.Questions("Vertical Specify " & nBarCounter).CurrentFloatValue = arrVertBars(nBarCounter) - oGlass.StartX
                    Next
                ' The continuous types write the gaps between consecutive centrelines, plus the
                ' distance from the last bar to the far edge. So UBound bars fill UBound + 1
                ' questions. With a reference starting at 0 and 30 wide and bars at 10 and 20, the
                ' values are 10, 10 and 10, summing to the full width. The reference is picked
                ' from the custom type.
                Case "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)"
                    Select Case sCustomSpecifyType
                        Case "CL Coordinates from OS Glass (Continuous)"
                            fStartX = oGlass.StartX
                            fStartY = oGlass.StartY
                            fWidth = oGlass.Width
                            fHeight = oGlass.Height
                        Case "CL Coordinates from OS Unit (Continuous)"
                            fStartX = window.StartX
                            fStartY = window.StartY
                            fWidth = window.Width
                            fHeight = window.Height
                    End Select
                    For nBarCounter = 1 To UBound(arrVertBars)
                        nIndex = nBarCounter
                        If nBarCounter = 1 Then
                            oGlass.Questions("Vertical Specify " & nIndex).CurrentFloatValue = arrVertBars(nBarCounter) - fStartX
                        Else
                            oGlass.Questions("Vertical Specify " & nIndex).CurrentFloatValue = arrVertBars(nBarCounter) - fPreviousX
                        End If
                        If nBarCounter = UBound(arrVertBars) Then
                            ' On the last bar the far-edge remainder goes into the next question
                            ' number: fStartX + fWidth minus the last position.
                            oGlass.Questions("Vertical Specify " & (nIndex + 1)).CurrentFloatValue = fStartX + fWidth - arrVertBars(nBarCounter)
                        End If
                        fPreviousX = arrVertBars(nBarCounter)
                    Next
                ' Daylight Opening gives the clear glass between bars: half a thickness is taken
                ' off at each edge and a full thickness between bars. With the opening at X 0, 30
                ' wide, thickness 1 and bars at 10 and 20, the values are 9.5, 9 and 9.5. These
                ' values plus the two bar thicknesses make 30.
                Case "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)"
                    For nBarCounter = 1 To UBound(arrVertBars)
                        nIndex = nBarCounter
                        If nBarCounter = 1 Then
                            oGlass.Questions("Vertical Specify " & nIndex).CurrentFloatValue = arrVertBars(nBarCounter) - fDOX - nBarThickness / 2
                        Else
                            oGlass.Questions("Vertical Specify " & nIndex).CurrentFloatValue = arrVertBars(nBarCounter) - fPreviousX - nBarThickness
                        End If
                        If nBarCounter = UBound(arrVertBars) Then
                            oGlass.Questions("Vertical Specify " & (nIndex + 1)).CurrentFloatValue = fDOX + fDOWidth - arrVertBars(nBarCounter) - nBarThickness / 2
                        End If
                        fPreviousX = arrVertBars(nBarCounter)
                    Next
                ' These types measure spans between symmetric pairs of bars, pairing the outermost
                ' bars first and moving inward. Outside to Outside adds one thickness to each
                ' span, covering half a thickness on both sides.
                Case "Hub(s) Width", "Outside to Outside"
                    fDOOffset = 0
                    If sCustomSpecifyType = "Outside to Outside" Then
                        fDOOffset = nBarThickness
                    End If
                    ' The even test compares the halved count with its CInt. For 4 bars both are
                    ' 2. For 5 bars, 2.5 differs from CInt's 2, so (5 − 1) / 2 = 2 is used and the
                    ' middle bar is left out.
                    If UBound(arrVertBars) >= 1 Then
                        If UBound(arrVertBars) / 2 = CInt(UBound(arrVertBars) / 2) Then
                            nMidDivider = CInt(UBound(arrVertBars) / 2)
                        Else
                            nMidDivider = CInt((UBound(arrVertBars) - 1) / 2)
                        End If
                        ' The outermost pair goes to the highest-numbered question and the
                        ' innermost pair to question 1. With bars at 5, 10, 20 and 25, "Vertical
                        ' Specify 2" gets 20 and "Vertical Specify 1" gets 10.
                        For nBarCounter = 1 To nMidDivider
                            oGlass.Questions("Vertical Specify " & (nMidDivider - (nBarCounter - 1))).CurrentFloatValue = arrVertBars(UBound(arrVertBars) - (nBarCounter - 1)) - arrVertBars(nBarCounter) + fDOOffset
                        Next
                    End If
            End Select

            ' Horizontal specify values
            Select Case sHorizSpecifyType
                ' With "Bottom to Top" the offset is measured from StartY and numbered in
                ' ascending position order. Otherwise it is measured from StartY + Height and the
                ' numbering is reversed, so with three bars the loop writes questions 3, 2 and 1.
                Case "CL Coordinates from OS Unit"
                    For nBarCounter = 1 To UBound(arrHorizBars)
                        If InStr(sCustomSpecifyDirection, "Bottom to Top") > 0 Then
                            oGlass.Questions("Horizontal Specify " & nBarCounter).CurrentFloatValue = arrHorizBars(nBarCounter) - window.StartY
                        Else
                            nIndex = UBound(arrHorizBars) + 1 - nBarCounter
                            oGlass.Questions("Horizontal Specify " & nIndex).CurrentFloatValue = window.StartY + window.Height - arrHorizBars(nBarCounter)
                        End If
                    Next
                Case "CL Coordinates from OS Glass (Baseline)"
                    For nBarCounter = 1 To UBound(arrHorizBars)
                        If InStr(sCustomSpecifyDirection, "Bottom to Top") > 0 Then
                            oGlass.Questions("Horizontal Specify " & nBarCounter).CurrentFloatValue = arrHorizBars(nBarCounter) - oGlass.StartY
                        Else
                            nIndex = UBound(arrHorizBars) + 1 - nBarCounter
                            oGlass.Questions("Horizontal Specify " & nIndex).CurrentFloatValue = oGlass.StartY + oGlass.Height - arrHorizBars(nBarCounter)
                        End If
                    Next
                ' The horizontal continuous reference is picked from the horizontal type, so a
                ' lower-rectangle override can use a different reference than the vertical side.
                Case "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)"
                    Select Case sHorizSpecifyType
                        Case "CL Coordinates from OS Glass (Continuous)"
                            fHorizStartX = oGlass.StartX
                            fHorizStartY = oGlass.StartY
                            fHorizWidth = oGlass.Width
                            fHorizHeight = oGlass.Height
                        Case "CL Coordinates from OS Unit (Continuous)"
                            fHorizStartX = window.StartX
                            fHorizStartY = window.StartY
                            fHorizWidth = window.Width
                            fHorizHeight = window.Height
                    End Select
                    ' In the reversed order the gaps are numbered from UBound + 1 downward, and
                    ' the closing remainder takes the last index − 1. With two bars the loop
                    ' writes questions 3 and 2, and the remainder to the far edge goes to question
                    ' 1.
                    For nBarCounter = 1 To UBound(arrHorizBars)
                        If InStr(sCustomSpecifyDirection, "Bottom to Top") > 0 Then
                            nIndex = nBarCounter
                        Else
                            nIndex = UBound(arrHorizBars) + 2 - nBarCounter
                        End If
                        If nBarCounter = 1 Then
                            oGlass.Questions("Horizontal Specify " & nIndex).CurrentFloatValue = arrHorizBars(nBarCounter) - fHorizStartY
                        Else
                            oGlass.Questions("Horizontal Specify " & nIndex).CurrentFloatValue = arrHorizBars(nBarCounter) - fPreviousY
                        End If
                        If nBarCounter = UBound(arrHorizBars) Then
                            If InStr(sCustomSpecifyDirection, "Bottom to Top") > 0 Then
                                oGlass.Questions("Horizontal Specify " & (nIndex + 1)).CurrentFloatValue = fHorizStartY + fHorizHeight - arrHorizBars(nBarCounter)
                            Else
                                oGlass.Questions("Horizontal Specify " & (nIndex - 1)).CurrentFloatValue = fHorizStartY + fHorizHeight - arrHorizBars(nBarCounter)
                            End If
                        End If
                        fPreviousY = arrHorizBars(nBarCounter)
                    Next
                ' Uses the same numbering as the continuous case, with half a thickness removed at
                ' each edge and a full thickness between bars.
                Case "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)"
                    For nBarCounter = 1 To UBound(arrHorizBars)
                        If InStr(sCustomSpecifyDirection, "Bottom to Top") > 0 Then
                            nIndex = nBarCounter
                        Else
                            nIndex = UBound(arrHorizBars) + 2 - nBarCounter
                        End If
                        If nBarCounter = 1 Then
                            oGlass.Questions("Horizontal Specify " & nIndex).CurrentFloatValue = arrHorizBars(nBarCounter) - fDOY - nBarThickness / 2
                        Else
                            oGlass.Questions("Horizontal Specify " & nIndex).CurrentFloatValue = arrHorizBars(nBarCounter) - fPreviousY - nBarThickness
                        End If
                        If nBarCounter = UBound(arrHorizBars) Then
                            If InStr(sCustomSpecifyDirection, "Bottom to Top") > 0 Then
                                oGlass.Questions("Horizontal Specify " & (nIndex + 1)).CurrentFloatValue = fDOY + fDOHeight - arrHorizBars(nBarCounter) - nBarThickness / 2
                            Else
                                oGlass.Questions("Horizontal Specify " & (nIndex - 1)).CurrentFloatValue = fDOY + fDOHeight - arrHorizBars(nBarCounter) - nBarThickness / 2
                            End If
                        End If
                        fPreviousY = arrHorizBars(nBarCounter)
                    Next
            End Select

            ' Rounding of the vertical values
            If JoineryI.RoundBarLocationsTolerance <= 0 Then
                JoineryI.RoundBarLocationsTolerance = 0.03125
            End If
            fValueToAdjust = 0
            ' If any "Vertical Changed n" is "True", the X flag is cleared on JoineryI, and that
            ' change also outlasts this call. The scan stops at the first missing question number.
            If JoineryI.RoundBarXLocationsfromGlass Then
                nBarCounter = 1
                Do While Not oGlass.Questions("Vertical Changed " & nBarCounter) Is Nothing
                    If oGlass.Questions("Vertical Changed " & nBarCounter).CurrentStringValue = "True" Then
                        JoineryI.RoundBarXLocationsfromGlass = False
                        Exit Do
                    End If
                    nBarCounter += 1
                Loop
            End If
            ' Rounding runs only when that flag is off. fValueToAdjust collects the sum of the
            ' visible values after rounding, for the remainder step below; with the flag on it
            ' stays 0.
            If Not JoineryI.RoundBarXLocationsfromGlass Then
                nVisibleBars = 0
                blBaselineCoordinates = False
                nBarCounter = 1
                ' Counting the visible questions lets the arched case find its middle value. This
                ' loop, like the rounding loop, stops at the first missing question number.
                Do While Not oGlass.Questions("Vertical Specify " & nBarCounter) Is Nothing
                    If Not oGlass.Questions("Vertical Specify " & nBarCounter) Is Nothing AndAlso oGlass.Questions("Vertical Specify " & nBarCounter).Visible Then
                        nVisibleBars += 1
                    End If
                    nBarCounter += 1
                Loop
                ' blBaselineCoordinates is set for both plain coordinate types, the unit one
                ' included.
                Select Case sCustomSpecifyType
                    Case "CL Coordinates from OS Unit", "CL Coordinates from OS Glass (Baseline)"
                        blBaselineCoordinates = True
                End Select
                nBarCounter = 1
                Do While Not oGlass.Questions("Vertical Specify " & nBarCounter) Is Nothing
                    If Not oGlass.Questions("Vertical Specify " & nBarCounter) Is Nothing AndAlso oGlass.Questions("Vertical Specify " & nBarCounter).Visible Then
                        ' CInt rounds the tolerance, so the default 0.03125 counts as 0 and falls
                        ' through to the RoundNearest branches. A tolerance such as 2 acts as a
                        ' number of decimal places. The value is rounded to one more place, then
                        ' the text is cut after that many digits, so 1.23456 becomes 1.235 and
                        ' then 1.23. A value whose text has no point is left as is but still
                        ' summed.
                        If CInt(JoineryI.RoundBarLocationsTolerance) > 0 Then
                            If InStr(CStr(oGlass.Questions("Vertical Specify " & nBarCounter).CurrentFloatValue), ".") > 0 Then
                                sRoundVert = CStr(CDbl(oGlass.Questions("Vertical Specify " & nBarCounter).CurrentFloatValue))
                                sRoundVert = CStr(Round(CSng(sRoundVert), CInt(JoineryI.RoundBarLocationsTolerance) + 1))
                                oGlass.Questions("Vertical Specify " & nBarCounter).CurrentFloatValue = CSng(Mid(sRoundVert, 1, If(InStr(sRoundVert, ".") > 0, InStr(sRoundVert, ".") + CInt(JoineryI.RoundBarLocationsTolerance), Len(sRoundVert))))
                            End If
                            fValueToAdjust += oGlass.Questions("Vertical Specify " & nBarCounter).CurrentFloatValue
                        ElseIf JoineryI.CustomSpecifyRounding = RoundEnum.RoundAllValues Then
                            oGlass.Questions("Vertical Specify " & nBarCounter).CurrentFloatValue = RoundNearest(oGlass.Questions("Vertical Specify " & nBarCounter).CurrentFloatValue, JoineryI.RoundBarLocationsTolerance)
                            fValueToAdjust += oGlass.Questions("Vertical Specify " & nBarCounter).CurrentFloatValue
                        ElseIf JoineryI.CustomSpecifyRounding = RoundEnum.OnlyRoundUnchangedValues Then
                            ' OnlyRoundUnchangedValues leaves any value whose "Vertical Changed n"
                            ' answer is not "False" as it stands, but still adds it to the sum.
                            If UCase(oGlass.Questions("Vertical Changed " & nBarCounter).CurrentStringValue) = UCase("False") Then
                                ' The middle bar of an arched glass keeps its value.
                                If Not (blOneArched And nBarCounter = (nVisibleBars + 1) / 2 And blBaselineCoordinates) Then
                                    oGlass.Questions("Vertical Specify " & nBarCounter).CurrentFloatValue = RoundNearest(oGlass.Questions("Vertical Specify " & nBarCounter).CurrentFloatValue, JoineryI.RoundBarLocationsTolerance)
                                End If
                            End If
                            fValueToAdjust += oGlass.Questions("Vertical Specify " & nBarCounter).CurrentFloatValue
                        End If
                    End If
                    nBarCounter += 1
                Loop
            End If

            ' The remainder step runs only when the tolerance rounds to 0 and only for the
            ' continuous types, whose values should add up to the full glass or unit width. It is
            ' skipped when the sum is 0.
            If CInt(JoineryI.RoundBarLocationsTolerance) = 0 Then
                Select Case sVertSpecifyType
                    Case "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)"
                        If fValueToAdjust > 0 Then
                            Select Case sVertSpecifyType
                                Case "CL Coordinates from OS Glass (Continuous)"
                                    ' The remainder is the width minus the rounded sum. With a
                                    ' width of 30 and rounded values 10, 10 and 9.875, it is
                                    ' 0.125.
                                    fValueToAdjust = oGlass.Width - fValueToAdjust
                                Case "CL Coordinates from OS Unit (Continuous)"
                                    fValueToAdjust = window.Width - fValueToAdjust
                            End Select
                            If JoineryI.WideHighReference = GP12.WideHighReference.Number_Of_Bars Then
                                nTempLastNumber = CInt(oGlass.Questions("Number Wide").CurrentFloatValue + 1)
                            Else
                                nTempLastNumber = CInt(oGlass.Questions("Number Wide").CurrentFloatValue)
                            End If
                            ' nVertSpecifyArrayIndex ended one past the last bar, so it is the
                            ' number of the closing continuous question, for example 3 with two
                            ' bars.
                            nTempLastNumber = nVertSpecifyArrayIndex
                            ' With RoundAllValues the remainder is split equally between the first
                            ' and last values. Otherwise, if both end values were changed, it is
                            ' shared equally among the unchanged ones. If only one end was
                            ' changed, the other end takes all of it, and if neither was, the two
                            ' ends take half each. A 0.125 remainder with neither end changed adds
                            ' 0.0625 to questions 1 and 3.
                            If oGlass.Questions("Vertical Changed 1").CurrentStringValue = "True" And oGlass.Questions("Vertical Changed " & nTempLastNumber).CurrentStringValue = "True" And Not (JoineryI.CustomSpecifyRounding = RoundEnum.RoundAllValues) Then
                                nUnchangedCount = 0
                                For nBarCounter = 1 To nTempLastNumber
                                    If oGlass.Questions("Vertical Changed " & nBarCounter).CurrentStringValue <> "True" Then
                                        nUnchangedCount += 1
                                    End If
                                Next
                                ' When every value was changed there is no unchanged value to
                                ' receive the remainder, so nothing is adjusted and no division
                                ' takes place.
                                If nUnchangedCount > 0 Then
                                    fValueToAdjust /= nUnchangedCount
                                    For nBarCounter = 1 To nTempLastNumber
                                        If oGlass.Questions("Vertical Changed " & nBarCounter).CurrentStringValue <> "True" Then
                                            oGlass.Questions("Vertical Specify " & nBarCounter).CurrentFloatValue += fValueToAdjust
                                        End If
                                    Next
                                End If
                            ElseIf (oGlass.Questions("Vertical Changed 1").CurrentStringValue = "True" Or oGlass.Questions("Vertical Changed " & nTempLastNumber).CurrentStringValue = "True") And Not (JoineryI.CustomSpecifyRounding = RoundEnum.RoundAllValues) Then
                                If oGlass.Questions("Vertical Changed 1").CurrentStringValue = "True" Then
                                    oGlass.Questions("Vertical Specify " & nTempLastNumber).CurrentFloatValue += fValueToAdjust
                                Else
                                    oGlass.Questions("Vertical Specify 1").CurrentFloatValue += fValueToAdjust
                                End If
                            Else
                                oGlass.Questions("Vertical Specify 1").CurrentFloatValue += fValueToAdjust / 2
                                oGlass.Questions("Vertical Specify " & nTempLastNumber).CurrentFloatValue += fValueToAdjust / 2
                            End If
                        End If
                End Select
            End If

            ' Rounding of the horizontal values
            fValueToAdjust = 0
            ' The horizontal pass repeats the vertical rules with the Y flag and the horizontal
            ' questions, but it has no middle-value exception.
            If JoineryI.RoundBarYLocationsfromGlass Then
                nBarCounter = 1
                Do While Not oGlass.Questions("Horizontal Changed " & nBarCounter) Is Nothing
                    If oGlass.Questions("Horizontal Changed " & nBarCounter).CurrentStringValue = "True" Then
                        JoineryI.RoundBarYLocationsfromGlass = False
                        Exit Do
                    End If
                    nBarCounter += 1
                Loop
            End If
            If Not JoineryI.RoundBarYLocationsfromGlass Then
                nBarCounter = 1
                Do While Not oGlass.Questions("Horizontal Specify " & nBarCounter) Is Nothing
                    If Not oGlass.Questions("Horizontal Specify " & nBarCounter) Is Nothing AndAlso oGlass.Questions("Horizontal Specify " & nBarCounter).Visible Then
                        If CInt(JoineryI.RoundBarLocationsTolerance) > 0 Then
                            If InStr(CStr(oGlass.Questions("Horizontal Specify " & nBarCounter).CurrentFloatValue), ".") > 0 Then
                                sRoundHoriz = CStr(CDbl(oGlass.Questions("Horizontal Specify " & nBarCounter).CurrentFloatValue))
                                sRoundHoriz = CStr(Round(CSng(sRoundHoriz), CInt(JoineryI.RoundBarLocationsTolerance) + 1))
                                oGlass.Questions("Horizontal Specify " & nBarCounter).CurrentFloatValue = CSng(Mid(sRoundHoriz, 1, If(InStr(sRoundHoriz, ".") > 0, InStr(sRoundHoriz, ".") + CInt(JoineryI.RoundBarLocationsTolerance), Len(sRoundHoriz))))
                            End If
                            fValueToAdjust += oGlass.Questions("Horizontal Specify " & nBarCounter).CurrentFloatValue
                        ElseIf JoineryI.CustomSpecifyRounding = RoundEnum.RoundAllValues Then
                            oGlass.Questions("Horizontal Specify " & nBarCounter).CurrentFloatValue = RoundNearest(oGlass.Questions("Horizontal Specify " & nBarCounter).CurrentFloatValue, JoineryI.RoundBarLocationsTolerance)
                            fValueToAdjust += oGlass.Questions("Horizontal Specify " & nBarCounter).CurrentFloatValue
                        ElseIf JoineryI.CustomSpecifyRounding = RoundEnum.OnlyRoundUnchangedValues Then
                            If UCase(oGlass.Questions("Horizontal Changed " & nBarCounter).CurrentStringValue) = UCase("False") Then
                                oGlass.Questions("Horizontal Specify " & nBarCounter).CurrentFloatValue = RoundNearest(oGlass.Questions("Horizontal Specify " & nBarCounter).CurrentFloatValue, JoineryI.RoundBarLocationsTolerance)
                            End If
                            fValueToAdjust += oGlass.Questions("Horizontal Specify " & nBarCounter).CurrentFloatValue
                        End If
                    End If
                    nBarCounter += 1
                Loop
            End If

            ' As on the vertical side, the remainder is the glass or unit height minus the rounded
            ' sum. It is applied only for the continuous types when the tolerance rounds to 0.
            If CInt(JoineryI.RoundBarLocationsTolerance) = 0 Then
                Select Case sHorizSpecifyType
                    Case "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)"
                        If fValueToAdjust > 0 Then
                            Select Case sHorizSpecifyType
                                Case "CL Coordinates from OS Glass (Continuous)"
                                    fValueToAdjust = oGlass.Height - fValueToAdjust
                                Case "CL Coordinates from OS Unit (Continuous)"
                                    fValueToAdjust = window.Height - fValueToAdjust
                            End Select
                            ' The last horizontal question is found by stepping down from 20 past
                            ' hidden questions. The loop stops at the first visible one, or at a
                            ' number that has no question.
                            nTempLastNumber = 20
                            Do While Not oGlass.Questions("Horizontal Specify " & nTempLastNumber) Is Nothing
                                If oGlass.Questions("Horizontal Specify " & nTempLastNumber).Visible Then
                                    Exit Do
                                End If
                                nTempLastNumber -= 1
                            Loop
                            ' The remainder is spread by the same end-changed rules as the
                            ' vertical side, with the highest visible question taken as the far
                            ' end.
                            If oGlass.Questions("Horizontal Changed 1").CurrentStringValue = "True" And oGlass.Questions("Horizontal Changed " & nTempLastNumber).CurrentStringValue = "True" And Not (JoineryI.CustomSpecifyRounding = RoundEnum.RoundAllValues) Then
                                nUnchangedCount = 0
                                For nBarCounter = 1 To nTempLastNumber
                                    If oGlass.Questions("Horizontal Changed " & nBarCounter).CurrentStringValue <> "True" Then
                                        nUnchangedCount += 1
                                    End If
                                Next
                                If nUnchangedCount > 0 Then
                                    fValueToAdjust /= nUnchangedCount
                                    For nBarCounter = 1 To nTempLastNumber
                                        If oGlass.Questions("Horizontal Changed " & nBarCounter).CurrentStringValue <> "True" Then
                                            oGlass.Questions("Horizontal Specify " & nBarCounter).CurrentFloatValue += fValueToAdjust
                                        End If
                                    Next
                                End If
                            ElseIf (oGlass.Questions("Horizontal Changed 1").CurrentStringValue = "True" Or oGlass.Questions("Horizontal Changed " & nTempLastNumber).CurrentStringValue = "True") And Not (JoineryI.CustomSpecifyRounding = RoundEnum.RoundAllValues) Then
                                If oGlass.Questions("Horizontal Changed 1").CurrentStringValue = "True" Then
                                    oGlass.Questions("Horizontal Specify " & nTempLastNumber).CurrentFloatValue += fValueToAdjust
                                Else
                                    oGlass.Questions("Horizontal Specify 1").CurrentFloatValue += fValueToAdjust
                                End If
                            Else
                                oGlass.Questions("Horizontal Specify 1").CurrentFloatValue += fValueToAdjust / 2
                                oGlass.Questions("Horizontal Specify " & nTempLastNumber).CurrentFloatValue += fValueToAdjust / 2
                            End If
                        End If
                End Select
            End If
        End If
    End Sub
#End Region

#End Region

End Class
