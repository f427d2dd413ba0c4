' Lays out a radial grille pattern (spokes, radius bars, hub) on a window's glass and builds the
' curved bars that pattern uses. ApplyLayout prepares the questions and may reorder the glass. For
' each glass it compares the answers with the standard values from SetSunburstStandards, stores
' those standard values and a standard lite count, and writes a configuration string, then puts
' the glass back in order. The scallop helpers turn a chain of scallop end points into arc bars,
' and they cap the "Distance to Scallop" answer using the directions of the nearest spokes.
' DrawEllipticalBar computes one elliptical bar by one of three joinery calculation methods and
' then builds its segment list for each bar layer.
Imports System.Collections.Generic
Imports WeltaRia.GrilleEngine
Imports System.Math
Imports WeltaRia.WindowLibrary
Imports WeltaRia.CommonLibrary
Imports WeltaRia.Interface

Partial Public Class GP15
    Inherits clsGrillePattern

    ''' <summary>
    ''' Work happens only when the grille application is not "None" and an engine exists, and it
    ''' follows a fixed order. Questions are created or checked first, then the glass may be
    ''' reordered and Typical standards are set. Every glass is then scored against the standard
    ''' values. The glass is reordered back at the end only when the joinery of the first window
    ''' glass asked for the first reorder.
    ''' </summary>
    Public Overrides Sub ApplyLayout()

        ' The class's glass list and the window's glass list must both be non-empty, or nothing is
        ' changed.
        If glass.Count = 0 Then Exit Sub

        If Grilleapp.DisplayName <> "None" And grilleEngine IsNot Nothing Then
            If window.glass.Count = 0 Then Exit Sub
            ' The first glass's question count decides for the whole list. An empty set means the
            ' questions were never built, so Initialize creates them; otherwise Validate_Questions
            ' checks the existing ones.
            If glass.Item(0).Questions.Count = 0 Then
                Initialize()
            Else
                Validate_Questions()
            End If

            Dim JoineryInfo As JoineryInfo
            Dim oGlass As Glass
            Dim HubType As HubType
            Dim fltNumberOfLites As Single
            Dim intNumberWideGrille As Integer
            Dim intNumberHighGrille As Integer
            Dim intNumberOfRadiusBars As Integer
            Dim intNumberOfSpokes As Integer
            Dim strHorizontalBar As String

            If window.glass.Count > 0 Then
                ' The reorder decision comes only from the joinery of the first window glass.
                JoineryInfo = GetJoineryTypeForPattern(window.glass(0))
            End If

            ' Keeps the list as it was before any reorder, so later steps can relate the reordered
            ' glass to the window's original origins.
            OrigWindowGlassList = glass

            'Here we are reordering all the glass objects in the windows.  Later on in this function, we will be noticing
            'differences in the drawing orgin and the regular glass origins...that makes it more difficult for us because we have to 
            'account for the original window glass origin on surrounds, spacers, air spaces, etc.
            Dim blnGlassReordered As Boolean = JoineryInfo.ReorderGlass
            If JoineryInfo.ReorderGlass = True Then
                ReorderGlass(False)
            End If

            ValidateGAIandGlass()

            'Setting Grille Specify to True and False
            For Each oGlass In glass
                ' InStr with CompareMethod.Binary makes this a case-sensitive match on "Typical".
                ' Any division type containing that text gets its standards set before visibility
                ' and validation run for the glass.
                If InStr(oGlass.Questions("Grille Division Type").CurrentStringValue, "Typical", CompareMethod.Binary) > 0 Then
                    SetStandards(oGlass)
                End If
            Next

            ' Bars from an earlier layout are dropped, so this run starts from an empty list.
            GrilleBars.Clear()

            'Here we are setting a flag if grilles are being applied to at least one glass
            Dim flagAtLeastOneGrille As Boolean
            flagAtLeastOneGrille = False

            'Making sure Grille Application list has been initialized
            If Grilleapp IsNot Nothing And glass.Count > 0 Then
                If Grilleapp.DisplayName <> "None" Then
                    flagAtLeastOneGrille = True
                End If
            End If

            If flagAtLeastOneGrille = True Then
                For Each oGlass In glass

                    ' The TDL glass of each glass is cleared before its questions are
                    ' re-evaluated.
                    oGlass.TDLGlass.Clear()

                    ' JoineryInfo is read again for each glass because the Number High tolerance
                    ' and the lite count below depend on that glass's joinery settings.
                    JoineryInfo = GetJoineryTypeForPattern(oGlass)

                    'This procedure sets the visiblity for the questions
                    SetVisibility(oGlass)

                    'This procedure sets the visiblity for the Answers
                    SetAnswerVisibility(oGlass)

                    SetSpecifyVisibility(oGlass)

                    ' Runs after the question, answer and specify visibility are set, so
                    ' validation sees the current visibility of this glass.
                    ValidateSpecifyOptions(oGlass, Nothing, Nothing)

                    'Here we want to ensure that the bar thickness size is mirror in all the pattern default grilles.  In other words, you may have specified a typical pattern that was 
                    'differnt from the Pattern_Def bar thickness...in that case we need to make sure we set the pattern def (but should also add to ASIdefault) bar thickness to the 
                    'typical bar thickness.  CR315 made this CR.
                    If Grilleapp.BarThickness = 0 Then
                        ' The 0.25 default is used only when no thickness is set and Grilleapp
                        ' carries questions. Grilleapp is shared, so the value holds for every
                        ' later glass in this loop and for later layouts.
                        If Grilleapp.Questions.Count > 0 Then
                            'We want to make this common across only those patterns that have default grille questions filled in.
                            'The only way to determine this is to look at the number of questions that exist in GrilleApp.Questions.Count
                            'This will be different from the window questions Count because we have a special PATTERN_DEF grille that holds
                            'questions for ALL POSSIBLE grilles.  Because of this, the Grilleapp questions do not include the "None pattern questions"
                            'while the window Questions list has just one (the None pattern questions.)
                            Grilleapp.BarThickness = 0.25
                        End If
                    End If

                    'First set the standards, these are the values that are calculated from the Grille Def
                    If oGlass.Questions("Grille Division Type").CurrentStringValue <> "None" Then
                        ' Any glass whose division type is not "None" gets its standards set here,
                        ' so a Typical glass passes through SetStandards twice in one layout.
                        SetStandards(oGlass)
                    End If

                    'Now we need to check if the lite size is less than the standard, if it is it's not
                    'and we need to check if config is less than standard
                    SetSunburstStandards(oGlass, intNumberWideGrille, intNumberHighGrille, intNumberOfRadiusBars, intNumberOfSpokes, _
                                         HubType, strHorizontalBar, "Top & Bottom", "", "")

                    '*********************************************************************************
                    '************    CHECKING FOR HIGH AND THEN SHELL   **********************
                    '*********************************************************************************
                    'Ensuring number high (radial row bars) is the same
                    Dim flagNumberHighEqual As Boolean
                    Dim flagNumberWideEqual As Boolean
                    Dim flagHubTypeEqual As Boolean
                    Dim flagNumberOfRadiusBarsEqual As Boolean
                    Dim flagNumberOfSpokesEqual As Boolean

                    'We first check to see whether the Number of Rows of Whole Lites is equals
                    flagNumberWideEqual = False
                    ' Each of the five checks below follows the same rule. A hidden question
                    ' counts as a match; a visible one must equal the standard value that the
                    ' SetSunburstStandards call left in the matching local variable.
                    If oGlass.Questions("Number Wide").Visible = True Then
                        If oGlass.Questions("Number Wide").CurrentFloatValue = intNumberWideGrille Then
                            flagNumberWideEqual = True
                        End If
                    Else
                        'Question is not visible, make the flag = True
                        flagNumberWideEqual = True
                    End If

                    flagNumberHighEqual = False
                    If oGlass.Questions("Number High").Visible = True Then
                        If oGlass.Questions("Number High").CurrentFloatValue = intNumberHighGrille Then
                            ' A visible Number High that differs from the standard still counts as
                            ' a match when the joinery unlocks the lower pattern and the division
                            ' type contains "Typical" (case-sensitive).
                            flagNumberHighEqual = True
                        Else
                            'If the number high is not equal, make it true 
                            '1)if the JoineryInfo.UnlockLowerPattern = True
                            '2)If Grille division Type Questions = Typical
                            If JoineryInfo.UnlockLowerPattern = True Then
                                If InStr(oGlass.Questions("Grille Division Type").CurrentStringValue, "Typical", CompareMethod.Binary) > 0 Then
                                    flagNumberHighEqual = True
                                End If
                            End If
                        End If
                    Else
                        'Question is not visible, make the flag = True
                        flagNumberHighEqual = True
                    End If

                    ' Bar orientation is folded into the Number High flag. When a standard
                    ' orientation was returned and the glass has that question, a different answer
                    ' makes the glass non-standard. This overrides both a matching count and the
                    ' Typical tolerance above.
                    If Len(strHorizontalBar) > 0 And Not oGlass.Questions("Horizontal Bars") Is Nothing Then

                        'Making sure window bar orientation is the same as the Grille
                        If oGlass.Questions("Horizontal Bars").CurrentStringValue = strHorizontalBar Then
                        Else
                            flagNumberHighEqual = False
                        End If
                    End If

                    'We first check to see whether the Number of Number of Radius Bars is equals
                    flagNumberOfRadiusBarsEqual = False
                    If oGlass.Questions("Number of Radius Bars").Visible = True Then
                        If oGlass.Questions("Number of Radius Bars").CurrentFloatValue = intNumberOfRadiusBars Then
                            flagNumberOfRadiusBarsEqual = True
                        End If
                    Else
                        'Question is not visible, make the flag = True
                        flagNumberOfRadiusBarsEqual = True
                    End If

                    'We first check to see whether the Number of Number of Spokes is equals
                    flagNumberOfSpokesEqual = False
                    If oGlass.Questions("Number of Spokes").Visible = True Then
                        If oGlass.Questions("Number of Spokes").CurrentFloatValue = intNumberOfSpokes Then
                            flagNumberOfSpokesEqual = True
                        End If
                    Else
                        'Question is not visible, make the flag = True
                        flagNumberOfSpokesEqual = True
                    End If

                    'Hub Type Check
                    flagHubTypeEqual = False
                    If oGlass.Questions("Hub Type").Visible = True Then
                        ' "Closed Hub" pairs with HubType.None. An answer not listed here leaves
                        ' the flag False, so that glass is marked non-standard.
                        Select Case oGlass.Questions("Hub Type").CurrentStringValue
                            Case Is = "Open Hub"
                                If HubType = HubType.OpenHub Then
                                    flagHubTypeEqual = True
                                End If
                            Case Is = "Split Hub"
                                If HubType = HubType.SplitHub Then
                                    flagHubTypeEqual = True
                                End If
                            Case Is = "Closed Hub"
                                If HubType = HubType.None Then
                                    flagHubTypeEqual = True
                                End If
                            Case Is = "Solid Hub"
                                If HubType = HubType.SolidHub Then
                                    flagHubTypeEqual = True
                                End If
                            Case Is = "Solid Split Hub"
                                If HubType = HubType.SplitHubWithSolidHub Then
                                    flagHubTypeEqual = True
                                End If
                            Case "Small Open Hub"
                                If HubType = HubType.SmallOpenHub Then
                                    flagHubTypeEqual = True
                                End If
                        End Select
                    Else
                        flagHubTypeEqual = True
                    End If

                    ' Standard is "Yes" only when all five flags hold. The "Standard" question
                    ' must have both "Yes" and "No" answers.
                    If flagNumberWideEqual = True And flagNumberHighEqual = True And flagNumberOfRadiusBarsEqual = True And flagNumberOfSpokesEqual = True And flagHubTypeEqual = True Then
                        oGlass.Questions("Standard").CurrentAnswer = oGlass.Questions("Standard").Answers("Yes")
                    Else
                        oGlass.Questions("Standard").CurrentAnswer = oGlass.Questions("Standard").Answers("No")
                    End If

                    ' The standard values are stored whether or not the glass matched them.
                    oGlass.Questions("Standard Number Wide").CurrentFloatValue = intNumberWideGrille
                    oGlass.Questions("Standard Number High").CurrentFloatValue = intNumberHighGrille
                    oGlass.Questions("Standard Number of Radius Bars").CurrentFloatValue = intNumberOfRadiusBars
                    oGlass.Questions("Standard Number of Spokes").CurrentFloatValue = intNumberOfSpokes
                    ' This is the reverse of the hub check above. A hub type outside these six
                    ' leaves Standard Hub Type unchanged.
                    Select Case HubType
                        Case HubType.None
                            oGlass.Questions("Standard Hub Type").CurrentStringValue = "Closed Hub"
                        Case HubType.OpenHub
                            oGlass.Questions("Standard Hub Type").CurrentStringValue = "Open Hub"
                        Case HubType.SolidHub
                            oGlass.Questions("Standard Hub Type").CurrentStringValue = "Solid Hub"
                        Case HubType.SplitHub
                            oGlass.Questions("Standard Hub Type").CurrentStringValue = "Split Hub"
                        Case HubType.SplitHubWithSolidHub
                            oGlass.Questions("Standard Hub Type").CurrentStringValue = "Solid Split Hub"
                        Case HubType.SmallOpenHub
                            oGlass.Questions("Standard Hub Type").CurrentStringValue = "Small Open Hub"
                    End Select

                    'Determining Standard Number of Lites
                    If Not oGlass.Questions("Standard Number of Lites") Is Nothing Then
                        ' Each radius bar adds one ring of spokes + 1 lites. For example, 4 spokes
                        ' and 2 radius bars give (4 + 1) * 2 = 10. A closed or solid hub adds 4 +
                        ' 1 more, for 15. An open or small open hub adds 1, for 11. Either split
                        ' hub adds 2, for 12.
                        fltNumberOfLites = (intNumberOfSpokes + 1) * intNumberOfRadiusBars
                        Select Case HubType
                            Case HubType.None, HubType.SolidHub
                                fltNumberOfLites = fltNumberOfLites + intNumberOfSpokes + 1
                            Case HubType.OpenHub, HubType.SmallOpenHub
                                fltNumberOfLites = fltNumberOfLites + 1
                            Case HubType.SplitHub, HubType.SplitHubWithSolidHub
                                fltNumberOfLites = fltNumberOfLites + 2
                        End Select

                        ' Straight-edged window shapes also get a rectangular grid of lites. With
                        ' Number Wide 2 and Number High 1, a daylight-opening reference adds 2 * 1
                        ' = 2; any other reference adds (2 + 1) * (1 + 1) = 6.
                        Select Case window.WindowType
                            Case WindowTypes.IsoscelesTrapezoid, WindowTypes.LeftTriangle, WindowTypes.IsoscelesTriangle, WindowTypes.RightTriangle, WindowTypes.Pentagon, WindowTypes.RightTrapezoid, WindowTypes.LeftTrapezoid, WindowTypes.Hexagon
                                If JoineryInfo.WideHighReference = WideHighReference.Daylight_Opening Then
                                    fltNumberOfLites = fltNumberOfLites + intNumberWideGrille * intNumberHighGrille
                                Else
                                    fltNumberOfLites = fltNumberOfLites + (intNumberWideGrille + 1) * (intNumberHighGrille + 1)
                                End If
                        End Select

                        ' Scallop patterns add one lite per spoke gap, that is spokes + 1.
                        If JoineryInfo.PatternTypeInfo = PatternType.Scallops Then
                            fltNumberOfLites = fltNumberOfLites + intNumberOfSpokes + 1
                        End If

                        oGlass.Questions("Standard Number of Lites").CurrentFloatValue = fltNumberOfLites
                    End If

                    CalcNumLites(oGlass)

                    ' The string is built from the glass's own answers, not the standard values.
                    ' Example: 4 spokes and 2 radius bars with "Open Hub" give "4S2R". "Split Hub"
                    ' gives "4S2CR". Every other hub answer gives "4S2IR".
                    oGlass.Questions("Grille Config String").CurrentStringValue = CStr(oGlass.Questions("Number of Spokes").CurrentFloatValue) & "S" & CStr(oGlass.Questions("Number of Radius Bars").CurrentFloatValue)

                    If oGlass.Questions("Hub Type").CurrentStringValue = "Open Hub" Then
                        oGlass.Questions("Grille Config String").CurrentStringValue = oGlass.Questions("Grille Config String").CurrentStringValue & "R"
                    ElseIf oGlass.Questions("Hub Type").CurrentStringValue = "Split Hub" Then
                        oGlass.Questions("Grille Config String").CurrentStringValue = oGlass.Questions("Grille Config String").CurrentStringValue & "CR"
                    Else
                        oGlass.Questions("Grille Config String").CurrentStringValue = oGlass.Questions("Grille Config String").CurrentStringValue & "IR"
                    End If

                    ' A grid-count prefix is added in front. With a daylight-opening reference
                    ' both counts must be above 1, so Wide 2 and High 3 give "6L:4S2R". Otherwise
                    ' Wide only needs to be above 0, so Wide 1 and High 2 give "2L:4S2R".
                    If JoineryInfo.WideHighReference = WideHighReference.Daylight_Opening Then
                        If oGlass.Questions("Number Wide").CurrentFloatValue > 1 And oGlass.Questions("Number High").CurrentFloatValue > 1 Then
                            oGlass.Questions("Grille Config String").CurrentStringValue = CStr(oGlass.Questions("Number Wide").CurrentFloatValue * oGlass.Questions("Number High").CurrentFloatValue) & "L:" & oGlass.Questions("Grille Config String").CurrentStringValue
                        End If
                    ElseIf oGlass.Questions("Number Wide").CurrentFloatValue > 0 And oGlass.Questions("Number High").CurrentFloatValue > 1 Then
                        oGlass.Questions("Grille Config String").CurrentStringValue = CStr(oGlass.Questions("Number Wide").CurrentFloatValue * oGlass.Questions("Number High").CurrentFloatValue) & "L:" & oGlass.Questions("Grille Config String").CurrentStringValue
                    End If
                Next
            End If

            ' JoineryInfo holds the last value assigned to it. That is the last glass in the loop,
            ' or the first window glass when no grille was applied. The restoring reorder follows
            ' the value used for the first reorder, not that last value.
            If blnGlassReordered = True Then
                'We need to reorder the glass one more time.  We had to reorder the glass before we applied
                'the grille pattern.  But now we have to reorder it again to preserve the original order of 
                'the glasses.  But the difference between the original window and the modified window is the
                'drawing orgin.  The values stores in the DOStartX, DOElipGen_Wd, etc have already been modified
                'if necessary to follow the grille alignment in the ApplySunburstPattern
                ReorderGlass(True)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Builds one arc bar for each consecutive pair of scallop end points whose DrawScallops flag
    ''' is set. DrawScallops must have at least UBound(ScallopEndX) entries. Fewer than two end
    ''' points give an empty list.
    ''' </summary>
    Private Function GetScallopBarList(ByVal ScallopEndX() As Single, ByVal ScallopEndY() As Single, ByRef ScallopO As Single, ByVal DrawScallops() As Boolean, ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, ByRef JoineryType As JoineryInfo) As GrilleBarList

        Dim i As Integer
        Dim fltLength As Double
        Dim fltR As Single
        Dim oScallopList As New GrilleBarList

        For i = 0 To UBound(ScallopEndX) - 1

            ' This is the straight chord between end point i and end point i + 1.
            fltLength = Math.Sqrt(Math.Pow(ScallopEndX(i) - ScallopEndX(i + 1), 2) + Math.Pow(ScallopEndY(i) - ScallopEndY(i + 1), 2))

            ' ScallopO is ByRef. When it comes in as zero, the first chord sets it to chord / 7,
            ' and that rise is then used for every later chord and returned to the caller.
            If ScallopO = 0 Then
                ScallopO = fltLength / 7
            End If

            ' This is the radius of a circle whose arc rises ScallopO over the chord: (h² +
            ' (c/2)²) / (2h). With chord 14 and rise 2 it gives (4 + 49) / 4 = 13.25.
            fltR = (Math.Pow(ScallopO, 2) + Math.Pow(fltLength / 2, 2)) / (2 * ScallopO)

            If DrawScallops(i) = True Then
                oScallopList.Add(GetScallopGrilleBar(ScallopEndX(i), ScallopEndY(i), ScallopEndX(i + 1), ScallopEndY(i + 1), fltR, Grilleapp.BarThickness, oGlass, oSurroundGlass, oSpacerGlass, JoineryType))
            End If

        Next i

        Return oScallopList

    End Function

    ''' <summary>
    ''' Finds the smallest arc rise that could join neighbouring scallop end points while meeting
    ''' each end point square to its spoke. It rounds that value to 1/32 and lowers the "Distance to
    ''' Scallop" answer to it when needed, and it shows the range in the question's display name.
    ''' </summary>
    Private Sub ValidateDistanceToScallop(ByVal oGlass As Glass, ByVal SpokeBarList As GrilleBarList, ByVal ScallopEndX() As Single, ByVal ScallopEndY() As Single)

        ' These are the bar directions at the first and last end points. Half shapes run from 0 to
        ' PI, full ellipses and circles from 0 to 2PI, and quarter and one-sided shapes cover a
        ' quarter turn that depends on which way the window faces.
        Dim Angle1 As Double = 0
        Dim Angle2 As Double = PI
        Select Case oGlass.GlassShape
            Case WindowTypes.Ellipse, WindowTypes.Circle
                Angle2 = PI * 2

            Case WindowTypes.LeftTrapezoid, WindowTypes.LeftTriangle, WindowTypes.RightTriangle, WindowTypes.LeftQuarterCircle, WindowTypes.RightQuarterCircle, WindowTypes.RightTrapezoid

                If window.Facing = FacingTypes.Left Then
                    Angle1 = PI / 2
                Else
                    Angle2 = PI / 2
                End If

        End Select

        ' The X and Y arrays must have the same upper bound; otherwise the answer is left
        ' unchanged.
        If UBound(ScallopEndX) = UBound(ScallopEndY) Then
            Dim fltAngle As Single
            Dim fltDistance As Single
            Dim fltDistanceToScallop As Single
            Dim SpokeNumber As Integer
            Dim i As Integer

            For i = 0 To UBound(ScallopEndX)

                fltAngle = 0

                ' The end points take the fixed edge angles. Every inner end point takes the
                ' direction of the spoke whose nearer end lies closest to it.
                If i = 0 Then
                    fltAngle = Angle1
                ElseIf i = UBound(ScallopEndX) Then
                    fltAngle = Angle2
                ElseIf Not GetClosestSpoke(SpokeBarList, New Point(ScallopEndX(i), ScallopEndY(i)), SpokeNumber) Then
                    fltAngle = GetAngle(SpokeBarList(SpokeNumber))
                Else
                    fltAngle = GetAngle(SpokeBarList(SpokeNumber).DrawEndX, SpokeBarList(SpokeNumber).DrawEndY, SpokeBarList(SpokeNumber).DrawStartX, SpokeBarList(SpokeNumber).DrawStartY)
                End If

                Dim fltSlope1 As Double
                Dim fltIntercept1 As Double
                Dim fltSlope2 As Double
                Dim fltIntercept2 As Double

                ' This is the line through the end point at right angles to the spoke direction.
                ' Any circle centred on it and passing through the end point crosses the spoke at
                ' right angles there.
                fltSlope1 = -1 / Math.Tan(fltAngle)
                fltIntercept1 = ScallopEndY(i) - (fltSlope1 * ScallopEndX(i))

                For j As Integer = 0 To 1
                    Dim fltPointX As Double
                    Dim fltPointY As Double
                    Dim oPoint As Point
                    Dim oIndex As Integer = -1
                    ' j = 0 looks at the previous end point and j = 1 at the next one. The first
                    ' and last end points have only one neighbour each.
                    If j = 0 And i <> 0 Then
                        oIndex = i - 1
                    ElseIf j = 1 And i <> UBound(ScallopEndX) Then
                        oIndex = i + 1
                    End If
                    If oIndex >= 0 Then
                        ' The midpoint of the chord to the neighbour, together with the
                        ' perpendicular slope, defines the chord's perpendicular bisector. Every
                        ' circle through both chord ends has its centre on that bisector.
                        oPoint = New Point(ScallopEndX(i) + (ScallopEndX(oIndex) - ScallopEndX(i)) / 2, ScallopEndY(i) + (ScallopEndY(oIndex) - ScallopEndY(i)) / 2)
                        fltSlope2 = -1 / Math.Tan(GetAngle(ScallopEndX(i), ScallopEndY(i), ScallopEndX(oIndex), ScallopEndY(oIndex)))
                        fltIntercept2 = oPoint.Y - (fltSlope2 * oPoint.X)

                        ' A zero angle gives tan = 0, so the slope is -1/0 = infinity and the line
                        ' is vertical. That case is solved at a fixed x instead of by equating the
                        ' two slopes.
                        If Single.IsInfinity(fltSlope1) Then
                            fltPointX = ScallopEndX(i)
                            fltPointY = (fltSlope2 * fltPointX) + fltIntercept2
                        ElseIf Single.IsInfinity(fltSlope2) Then
                            fltPointX = oPoint.X
                            fltPointY = (fltSlope1 * fltPointX) + fltIntercept1
                        Else
                            fltPointX = (fltIntercept1 - fltIntercept2) / (fltSlope2 - fltSlope1)
                            fltPointY = ((fltIntercept1 * fltSlope2) - (fltSlope1 * fltIntercept2)) / (fltSlope2 - fltSlope1)
                        End If

                        ' The crossing point is the centre of the circle through both chord ends
                        ' that meets the spoke at right angles. Its radius minus the centre's
                        ' distance to the chord midpoint is the arc's rise over the chord.
                        fltDistanceToScallop = CalculateLength(fltPointX, fltPointY, ScallopEndX(i), ScallopEndY(i)) - CalculateLength(fltPointX, fltPointY, oPoint.X, oPoint.Y)
                        ' fltDistance starts at zero, so the first value is taken as it is and
                        ' each later one replaces it only when smaller. The result is the minimum
                        ' over all end points and both neighbours.
                        If fltDistance = 0 Then
                            fltDistance = fltDistanceToScallop
                        ElseIf fltDistance > fltDistanceToScallop Then
                            fltDistance = fltDistanceToScallop
                        End If
                    End If
                Next

            Next

            ' The minimum is rounded to the nearest 1/32, and CInt uses banker's rounding on exact
            ' halves. For example, 1.27 * 32 = 40.64 rounds to 41, and 41 / 32 = 1.28125. The
            ' answer is lowered to this value only when it is larger.
            If fltDistance > 0 Then
                fltDistance = CInt(fltDistance * 32) / 32
                If fltDistance < oGlass.Questions("Distance to Scallop").CurrentFloatValue Then
                    oGlass.Questions("Distance to Scallop").CurrentFloatValue = fltDistance
                ElseIf oGlass.Questions("Distance to Scallop").CurrentFloatValue = 0 Then
                End If
                oGlass.Questions("Distance to Scallop").DisplayName = "Distance to Scallop (0 to " & fltDistance & ")"
            End If

        End If

    End Sub

    ''' <summary>
    ''' Scans both ends of every spoke for the point nearest oEndPoint. It returns that spoke's
    ''' index through iRValue, and True when the nearest point is a DrawStart or False when it is a
    ''' DrawEnd. On a tie the earlier spoke, or that spoke's DrawEnd, is kept. An empty list returns
    ''' False and leaves iRValue as it was.
    ''' </summary>
    Private Function GetClosestSpoke(ByVal oSpokeList As GrilleBarList, ByVal oEndPoint As Point, ByRef iRValue As Integer) As Boolean

        Dim i As Integer
        Dim blnRValue As Boolean = False
        Dim fltDistance As Single = -1
        Dim fltDistanceCompareTo As Single

        For i = 0 To oSpokeList.Count - 1

            fltDistanceCompareTo = CalculateLength(oSpokeList(i).DrawEndX, oSpokeList(i).DrawEndY, oEndPoint.X, oEndPoint.Y)
            If fltDistance = -1 Then
                fltDistance = fltDistanceCompareTo
                iRValue = i
                blnRValue = False
            ElseIf fltDistanceCompareTo < fltDistance Then
                fltDistance = fltDistanceCompareTo
                iRValue = i
                blnRValue = False
            End If
            fltDistanceCompareTo = CalculateLength(oSpokeList(i).DrawStartX, oSpokeList(i).DrawStartY, oEndPoint.X, oEndPoint.Y)
            If fltDistance = -1 Then
                fltDistance = fltDistanceCompareTo
                blnRValue = True
            ElseIf fltDistanceCompareTo < fltDistance Then
                fltDistance = fltDistanceCompareTo
                iRValue = i
                blnRValue = True
            End If

        Next

        Return blnRValue

    End Function

    ''' <summary>
    ''' This is the straight-line distance between two points, returned as Single.
    ''' </summary>
    Private Function CalculateLength(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single) As Single

        Return Math.Sqrt(Math.Pow(x1 - x2, 2) + Math.Pow(y1 - y2, 2))

    End Function

    ''' <summary>
    ''' Computes the centre, large radius, small end radius (fltDistance), end points and angle of
    ''' one elliptical bar using the joinery's calculation method. It then builds segment lists for
    ''' the main, surround, internal and exterior layers from those values. If the method is none of
    ''' the three options, no bar is created.
    ''' </summary>
    Private Function DrawEllipticalBar(ByVal oGlass As Glass, ByVal DrawStartx As Single, ByVal DrawStarty As Single, ByVal BarWidth As Single, ByVal BarHeight As Single, ByVal Barthickness As Single, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, ByRef JoineryType As JoineryInfo, Optional ByVal SprLineBar As GrilleBar = Nothing) As GrilleBar

        Dim fltB As Single = BarWidth / 2
        Dim fltA As Single = Math.Sqrt((fltB ^ 2) + (BarHeight ^ 2))
        Dim fltAngle As Single
        Dim fltSidb As Single
        Dim fltSidc As Single
        Dim fltSidA As Single
        Dim AngleOfA As Single
        Dim AngleOfC As Single
        Dim x1 As Double
        Dim y1 As Double
        Dim fltDistance As Single

        Dim fltR As Single
        Dim LineA As LineSegment
        Dim LineI As LineSegment
        Dim CenterX As Double
        Dim CenterY As Double
        Dim StartX As Single
        Dim StartY As Single
        Dim EndY As Single
        Dim EndX As Single
        Dim fltGrtCX1 As Single
        Dim fltGrtCY1 As Single
        Dim fltGrtCY2 As Single
        Dim fltK As Single
        Dim oGrilleBar As GrilleBar
        Dim sngCenterY As Single
        Dim SegList As SegmentList
        Dim oRadiusSegment As RadiusSegment
        Dim pnt0 As System.Drawing.PointF
        Dim pnt1 As System.Drawing.PointF

        ' The frame's minor and major radii, both less the offset, are scaled by the ratio of half
        ' the bar width to half the window width, also less the offset. Example with offset 0:
        ' BarWidth 20 and window width 40 give a ratio of 10/20 = 0.5, so a minor radius of 8
        ' becomes 4 and a major radius of 30 becomes 15.
        If JoineryType.EllipticalCalculationMethod = EllipticalCalculationOptions.Proportion_from_Frame Then
            fltDistance = BarWidth / 2 / ((window.Width / 2) - JoineryType.EllipticalCalculation_Proportion_Offset) * (window.Dimensions("Frame Minor Radius").Value - JoineryType.EllipticalCalculation_Proportion_Offset)
            fltR = BarWidth / 2 / ((window.Width / 2) - JoineryType.EllipticalCalculation_Proportion_Offset) * (window.Dimensions("Frame Major Radius").Value - JoineryType.EllipticalCalculation_Proportion_Offset)
            StartX = DrawStartx + fltDistance
            StartY = DrawStarty
            EndX = DrawStartx + BarWidth - fltDistance
            EndY = DrawStarty
            CenterX = DrawStartx + (BarWidth / 2)
            ' The centre sits so that the large arc, shortened by the small radius, reaches the
            ' inset end. With R 15, d 4 and an inset end 6 from centre, the offset is sqrt(11² -
            ' 6²) ≈ 9.22. R - d must be at least that horizontal offset.
            CenterY = EndY - Math.Sqrt((fltR - fltDistance) ^ 2 - (EndX - CenterX) ^ 2)
            ' This is the angle of the line from the centre to the inset end, used later to join
            ' the small and large arcs. In the example it is acos(6 / 11) ≈ 1.0 rad.
            fltAngle = Math.Acos((EndX - CenterX) / (fltR - fltDistance))

            oGrilleBar = New GrilleBar
            oGrilleBar.CenterX = CenterX
            oGrilleBar.CenterY = CenterY
            oGrilleBar.DrawEndX = CenterX + (BarWidth / 2)
            oGrilleBar.DrawStartX = CenterX - (BarWidth / 2)
            ' Draw Y values use the glass's daylight-opening top rather than DrawStarty.
            oGrilleBar.DrawStartY = oGlass.DOStartY
            oGrilleBar.DrawEndY = oGlass.DOStartY
            oGrilleBar.StartTouch = True
            oGrilleBar.EndTouch = True
            oGrilleBar.Radius = fltR
            oGrilleBar.GrilleBarType = GrilleBarTypes.Ellipse

        ElseIf JoineryType.EllipticalCalculationMethod = EllipticalCalculationOptions.Standard Then

            ' The bar's half width and height set the angles. With BarWidth 20 and BarHeight 10,
            ' atan(10 / 10) = PI/4, so fltAngle = PI/2 - PI/4 = PI/4 and fltK = PI/4.
            fltGrtCY1 = BarHeight
            fltGrtCX1 = (BarWidth / 2)

            fltAngle = PI / 2 - Math.Atan(fltGrtCY1 / fltGrtCX1)
            fltK = System.Math.Abs(fltAngle - PI / 2)
            fltSidc = BarWidth / 2 - fltGrtCY1
            fltSidb = System.Math.Abs(System.Math.Sin(fltK - PI / 2) * fltSidc)

            ' fltSidc is negative when the height is more than half the width. The projected side
            ' is then added to the half width instead of subtracted.
            If fltSidc < 0 Then
                fltSidb = BarWidth / 2 + fltSidb
            Else
                fltSidb = BarWidth / 2 - fltSidb
            End If

            fltSidb = fltSidb / Cos(fltK)

            fltSidA = fltSidb / 2

            y1 = System.Math.Sin(fltK) * fltSidA
            x1 = BarWidth - (Math.Cos(fltK) * fltSidA)
            ' A line at fltAngle through the computed point is crossed with the base line at y =
            ' 0. That crossing gives the bar end, and the start mirrors it across the bar width.
            LineA = GetLine(x1, y1, fltAngle) ' tangent line of bar end
            LineI = GetLine(0, 0, 0) ' flat line running through the bar thicknesses
            GetConnectionPoint(LineA, LineI, x1, y1)
            EndX = CSng(x1) '      This is x of connection point
            StartX = BarWidth - x1
            fltDistance = StartX
            StartX = StartX + DrawStartx 'one of the end point of bar
            EndX = EndX + DrawStartx
            AngleOfA = System.Math.Atan((BarHeight - fltDistance) / ((BarWidth / 2) - fltDistance)) * 2
            ' The large radius is the small end radius plus the rest of the half width divided by
            ' the sine of the doubled angle set by the height and width left after the small
            ' radius is taken off.
            fltR = fltDistance + ((BarWidth / 2) - fltDistance) / System.Math.Sin(System.Math.Atan((BarHeight - fltDistance) / ((BarWidth / 2) - fltDistance)) * 2)

            ' The centre is where lines leaving both ends at mirrored angles meet. It is then
            ' shifted by DrawStarty into drawing coordinates.
            LineA = GetLine(StartX, 0, PI - fltAngle)
            LineI = GetLine(EndX, 0, fltAngle)

            GetConnectionPoint(LineA, LineI, CenterX, CenterY)
            CenterY = CenterY + DrawStarty
            AngleOfC = 0

            StartY = DrawStarty
            EndY = DrawStarty

            oGrilleBar = New GrilleBar
            oGrilleBar.CenterX = CenterX
            oGrilleBar.CenterY = CenterY
            oGrilleBar.DrawEndX = CenterX + (BarWidth / 2)
            oGrilleBar.DrawStartX = CenterX - (BarWidth / 2)
            oGrilleBar.DrawStartY = oGlass.DOStartY
            oGrilleBar.DrawEndY = oGlass.DOStartY
            oGrilleBar.StartTouch = True
            oGrilleBar.EndTouch = True
            oGrilleBar.Radius = fltR
            oGrilleBar.GrilleBarType = GrilleBarTypes.Ellipse

        ElseIf JoineryType.EllipticalCalculationMethod = EllipticalCalculationOptions.RotatedPlyCurve Then

            Dim prcDistance As Single
            Dim fltAC As Double
            Dim fltTemp As Double
            Dim theta As Double
            Dim fltR2 As Double
            Dim fltHypotenuse As Double
            Dim beta1 As Double
            Dim beta2 As Double
            Dim dist As Double
            Dim dist2 As Double
            Dim arc1 As DorroTo.RenderControl.Primes.DrawArc
            Dim arc2 As DorroTo.RenderControl.Primes.DrawArc
            Dim sngCurveDistance As Single
            Dim objSegmentBase As ISegment

            'Calculate the prcDistance
            prcDistance = BarWidth / oGlass.DOWidth

            'Get the first radius segment.  This should be the one that determines the radius of the top curve for the rectangle/square type windows.
            For Each objSegmentBase In oGlass.DOSegments
                ' DOSegments must contain at least one radius segment, and the first one found
                ' sets the curve reference.
                If (objSegmentBase.SegmentType = SegmentTypes.Radius) Then
                    oRadiusSegment = objSegmentBase
                    Exit For
                End If

            Next

            'Because we are drawing the bars and spokes across a starting point that may be a curved area and we really want to big the 
            'harsh patterns down to the spaces that are flat,...we want to make sure that we either take the minimum of the starting point
            'or the Y point of the first arc.
            sngCenterY = DrawStarty - oRadiusSegment.CenterY
            ' Only the part of DrawStarty below the arc's centre counts. A start above the centre
            ' gives zero extra curve distance.
            If sngCenterY < 0 Then
                sngCenterY = 0
            End If

            ' The drop below the arc centre is scaled by the bar's share of the opening width. For
            ' example, a drop of 6 with BarWidth 20 and DOWidth 40 adds 3 to the effective height.
            sngCurveDistance = sngCenterY * prcDistance
            fltAC = Math.Sqrt(Math.Pow(BarWidth / 2, 2) + Math.Pow(BarHeight + sngCurveDistance, 2))
            fltTemp = (fltAC - BarWidth / 2 + BarHeight + sngCurveDistance) * fltAC
            fltDistance = fltTemp / BarWidth
            ' fltR is solved from the half width, the effective height and the small radius
            ' fltDistance so that the two arcs join at the bar ends.
            fltR = (BarWidth * (BarWidth / 4 - fltDistance) + Math.Pow(BarHeight + sngCurveDistance, 2)) / (2 * (BarHeight + sngCurveDistance - fltDistance))
            'Find the angle from the center of the arc to the center of the bar radius.
            theta = 2 * Math.Atan2((BarWidth / 2) - fltDistance, (fltR - BarHeight + sngCurveDistance))

            fltR2 = fltR - fltDistance
            fltHypotenuse = Math.Sqrt(Math.Pow(BarWidth / 2, 2) + Math.Pow(fltR - BarHeight, 2))

            ' The extra rotation beta1 is applied only when there is curve distance. Without it,
            ' beta2 equals theta.
            If sngCurveDistance > 0 Then
                beta1 = theta / 2 - Math.Asin(BarWidth / (2 * fltHypotenuse)) + Math.Acos((Math.Pow(fltHypotenuse, 2) + Math.Pow(fltR2, 2) - Math.Pow(fltDistance, 2)) / (2 * fltHypotenuse * fltR2))
            Else
                beta1 = 0
            End If

            beta2 = theta - 2 * beta1
            fltAngle = (PI - beta2) / 2

            ' The large arc is centred on the glass's horizontal middle, fltR below the bar's top
            ' point.
            CenterX = oGlass.DOStartX + (oGlass.DOWidth / 2)
            CenterY = DrawStarty + BarHeight - fltR
            arc1 = New DorroTo.RenderControl.Primes.DrawArc(oGlass.DOStartX + (oGlass.DOWidth / 2) - BarWidth / 2, DrawStarty, fltDistance, 0, 359.99F, 0, Drawing.Color.Black, CType(0, Short))
            arc2 = New DorroTo.RenderControl.Primes.DrawArc(CSng(CenterX), CSng(CenterY), CSng(fltR2), 0, 359.99F, 0, Drawing.Color.Black, CType(0, Short))

            ' The joint point is where a circle of the small radius at the bar's left end crosses
            ' the circle of radius fltR - fltDistance about the large centre.
            DorroTo.RenderControl.Primes.PrimeHelper.DoTheyIntersect(arc1, arc2, pnt0, pnt1, CSng(fltAC))
            dist = ZALDETIA.CommonLibrary.Geometry.Distance(pnt0, New Drawing.PointF(oGlass.DOStartX + (oGlass.DOWidth / 2), DrawStarty))
            dist2 = ZALDETIA.CommonLibrary.Geometry.Distance(pnt1, New Drawing.PointF(oGlass.DOStartX + (oGlass.DOWidth / 2), DrawStarty))
            ' Of the two crossings, the one nearer the top middle point of the bar is taken as the
            ' start.
            If (dist < dist2) Then
                StartX = pnt0.X
                StartY = pnt0.Y
            Else
                StartX = pnt1.X
                StartY = pnt1.Y
            End If

            ' The end mirrors the start across the glass middle. With DOStartX 0, DOWidth 40 and
            ' StartX 12, EndX is 40 - 12 = 28.
            EndX = oGlass.DOStartX + oGlass.DOWidth - (StartX - oGlass.DOStartX)
            EndY = StartY
            oGrilleBar = New GrilleBar

            oGrilleBar.CenterX = CenterX
            oGrilleBar.CenterY = CenterY

            Dim fltStartY As Single
            ' A bar given a SprLineBar starts at that bar's Y; otherwise it starts at the glass's
            ' daylight-opening top.
            If SprLineBar Is Nothing Then
                fltStartY = oGlass.DOStartY
            Else
                fltStartY = SprLineBar.DrawStartY
            End If

            ' This is the horizontal reach of the small end circle from the joint down to that
            ' start Y. It needs fltDistance to be at least the vertical gap, and it widens both
            ' draw ends by the same amount.
            fltSidb = Math.Sqrt(fltDistance ^ 2 - (fltStartY - StartY) ^ 2)

            oGrilleBar.DrawStartX = StartX - fltSidb
            oGrilleBar.DrawStartY = fltStartY
            oGrilleBar.DrawEndY = fltStartY
            oGrilleBar.DrawEndX = EndX + fltSidb
            oGrilleBar.StartTouch = True
            oGrilleBar.EndTouch = True
            oGrilleBar.Radius = fltR
            oGrilleBar.GrilleBarType = GrilleBarTypes.Ellipse
        End If

        ' Pass 0 builds the main bar and passes 1 to 3 build the surround, internal and exterior
        ' layers. A pass whose glass or thickness is missing sets flgEnd and is skipped. The
        ' centre, radius, ends and angle are shared by all passes; only the start Y and thickness
        ' differ.
        For i As Integer = 0 To 3
            Dim flgEnd As Boolean = False

            Select Case i
                Case 0
                    ' The main layer starts at the glass's daylight-opening top unless a
                    ' SprLineBar was given.
                    If SprLineBar Is Nothing Then
                        fltGrtCY1 = oGlass.DOStartY
                    Else
                        fltGrtCY1 = DrawStarty
                    End If
                    fltGrtCY2 = Barthickness
                Case 1
                    ' The surround layer writes to GrilleBarSegments too, so when a surround glass
                    ' is given its list replaces the one from pass 0.
                    If Not oSurroundGlass Is Nothing Then
                        fltGrtCY1 = DrawStarty
                        fltGrtCY2 = Barthickness
                    Else
                        flgEnd = True
                    End If
                Case 2
                    ' With a spacer glass, the internal layer uses the joinery's internal bar
                    ' thickness only when the bar thickness is above zero. Without a spacer it is
                    ' drawn only when the internal bar thickness is above zero.
                    If Not oSpacerGlass Is Nothing Then
                        If Not SprLineBar Is Nothing Then
                            fltGrtCY1 = DrawStarty
                        Else
                            fltGrtCY1 = oSpacerGlass.DOStartY
                        End If
                        If Barthickness > 0 Then
                            fltGrtCY2 = JoineryType.InternalBarThickness
                        Else
                            fltGrtCY2 = 0
                        End If
                    ElseIf JoineryType.InternalBarThickness > 0 Then
                        fltGrtCY2 = JoineryType.InternalBarThickness
                        fltGrtCY1 = DrawStarty
                    Else
                        flgEnd = True
                    End If
                Case 3
                    ' The exterior layer needs exterior grilles that are drawn and have a
                    ' thickness. It starts at the exterior glass's daylight-opening top when that
                    ' glass exists and no SprLineBar was given, and at DrawStarty otherwise.
                    If JoineryType.ExteriorGrilles.DrawGrilleBars = True And JoineryType.ExteriorGrilles.BarThickness > 0 Then
                        If Not JoineryType.ExteriorGrilles.Glass Is Nothing Then
                            If Not SprLineBar Is Nothing Then
                                fltGrtCY1 = DrawStarty
                            Else
                                fltGrtCY1 = JoineryType.ExteriorGrilles.Glass.DOStartY
                            End If
                            fltGrtCY2 = JoineryType.ExteriorGrilles.BarThickness
                        Else
                            fltGrtCY2 = JoineryType.ExteriorGrilles.BarThickness
                            fltGrtCY1 = DrawStarty
                        End If
                    Else
                        flgEnd = True
                    End If
            End Select

            If flgEnd = False Then
                SegList = New SegmentList

                ' A new segment list is built for every pass that is not skipped, using this
                ' pass's start Y and thickness.
                SegList = DrawEllipticalBarSegments(fltGrtCY1, New System.Drawing.PointF(CenterX, CenterY), fltR, _
                                                New System.Drawing.PointF(StartX, StartY), New System.Drawing.PointF(EndX, EndY), fltDistance, fltAngle, fltGrtCY2, 0)

                ' Passes 0 and 1 go to the main segments, pass 2 to the internal segments and pass
                ' 3 to the air-space segments.
                Select Case i
                    Case 0
                        oGrilleBar.GrilleBarSegments = SegList
                    Case 1
                        oGrilleBar.GrilleBarSegments = SegList
                    Case 2
                        oGrilleBar.GrilleBarSegmentsInternal = SegList
                    Case 3
                        oGrilleBar.GrilleBarSegmentsAirSpace = SegList

                End Select
            End If

        Next

        Return oGrilleBar

    End Function

End Class
