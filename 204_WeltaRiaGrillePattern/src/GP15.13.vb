' Decides, for one glass, which answers each grille question may offer and which answer is
' current. The decision draws on the glass shape, its DO width and height, company maximums and
' the joinery settings for the pattern. SetAnswerVisibility works through the questions in a fixed
' order, from the lower rectangle and bar counts to radius bars, hubs, spokes and springline.
' Later steps read current answers left by earlier ones, and several later Prairie, Ladder Bar and
' spoke rules override visibility set before them, so reordering blocks changes results.
' ValidateCurrentAnswer is called after most questions, and a final sweep moves any current answer
' of a visible list question that ended up hidden onto a visible one.
Imports System.Math
Imports ZALDETIA.ComponentLibrary
Imports ZALDETIA.DrawingTool.LineCalcs
Imports System.Runtime.InteropServices
Partial Public Class GP15
    Inherits clsGrillePattern
#Region "Dimension Assignment Procedures"


#Region "Constraint Setting Procedures"
    ''' <summary>
    ''' Set the visibilty of the pattern answers based on the setting being passed into it.
    ''' Also set the current answer of the pattern.
    ''' </summary>
    ''' <param name="oGlass">The glass being processed.</param>
    ''' <remarks>
    ''' Use: SetAnswerVisibility(oGlass as weltaRia.grillePattern.Glass)
    ''' </remarks>
    Private Sub SetAnswerVisibility(ByVal oGlass As Glass)
        Dim iMaxRadius, iMaxNumWide, iMaxNumHigh As Integer
        Dim dMinDist As Single = Grilleapp.MinDistance
        ' Of the values passed here only iMaxRadius is read afterwards; it caps the radius bar
        ' answers, and every check against it skips the cap when it is negative.
        Call GetCompanyMaximums(oGlass, iMaxNumWide, iMaxNumHigh, iMaxRadius)
        ' These joinery settings steer nearly every later branch: the pattern type (Prairie,
        ' Ladder, Scallops), the wide/high reference, height offsets and the flags for solid hubs,
        ' elliptical bars, alternating spokes and no-spoke answers.
        Dim oJoinery As JoineryInfo = GetJoineryTypeForPattern(oGlass)

        Dim eDirection As FacingTypes
        Dim oType As WindowTypes
        ' oType drives most shape tests below, while a few tests read oGlass.GlassShape directly,
        ' so the two must agree for the branches to line up.
        Call GetGlassShape(oGlass, oType, eDirection)

        ' The Lower Rectangle answers are reshown on every call before the shape rules below hide
        ' what does not fit.
        oGlass.Questions("Lower Rectangle Pattern").ShowAllAnswers()

        'The following code is to turn off the lower rectangle bars as an option if there
        'are not enough bars or indiscriminant holes to accomodate them.
        Select Case oType
            ' For these shapes the lower rectangle is never offered: Yes is hidden and No is made
            ' current whatever was chosen before.
            Case WindowTypes.Tri_Circle, WindowTypes.Tri_Triangle_Square_Bottom, _
                WindowTypes.Circle_And_Side_Triangle, WindowTypes.Tri_Triangle_Round_Bottom, _
                WindowTypes.Circle, WindowTypes.Tri_Semi_Arch, WindowTypes.Tri_Circle_Triangle, _
                WindowTypes.Oval, WindowTypes.Triangle

                oGlass.Questions("Lower Rectangle Pattern").Answers("Yes").Visible = False
                oGlass.Questions("Lower Rectangle Pattern").currentAnswer =
                    oGlass.Questions("Lower Rectangle Pattern").Answers("No")

            Case Else
                ' Any other shape may keep Yes, but only the arch, semicircle, trapezoid and round
                ' shapes listed next go through the leg-height check; the rest jump straight to
                ' Bypass.
                If oGlass.Questions("Lower Rectangle Pattern").Answers("Yes").Visible Then
                    Select Case oGlass.GlassShape
                        Case WindowTypes.Semi_Circle, WindowTypes.Tri_Arch_Round_Bottom, _
                            WindowTypes.Semi_Arch, WindowTypes.Tri_Arch_Close_Segment, _
                            WindowTypes.Tri_Trapezoid, WindowTypes.Tri_Arch_Square_Bottom, WindowTypes.Tri_Round
                        Case Else
                            GoTo Bypass
                    End Select

                    'If the pattern is a joinery type that runs the legged rectangle behind the half 
                    'rectangle, then the pattern causes legs to run until they intersect with the opposing 
                    'perimeter.  If the leg is less than the minimum width from the perimeter                     
                    'then the lower rectangle option is not available.
                    Dim m As Integer = 0
                    Dim iNumLegs As Integer
                    ' Each DO segment that is a line whose start and end X differ by less than
                    ' 0.00001 counts as a vertical leg, so its length is just its vertical extent.
                    ' A leg from Y 0 to Y 3 against a minimum leg height of 4 hides Yes and stops
                    ' the scan.
                    For Each oDOSegment As ISegment In oGlass.DOSegments
                        If oDOSegment.SegmentType = SegmentTypes.Line Then
                            Dim oLine As LineSegment = CType(oDOSegment, LineSegment)
                            If Math.Abs(oLine.StartX - oLine.EndX) < 0.00001 Then
                                iNumLegs += 1
                                Dim fTemp As Single = Math.Sqrt((oLine.StartX - oLine.EndX) ^ 2 +
                                    (oLine.StartY - oLine.EndY) ^ 2)
                                If fTemp < oJoinery.LowerRectangleMinimumDLOLegHeight Then
                                    oGlass.Questions("Lower Rectangle Pattern").Answers("Yes").Visible = False
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                    ' When Yes survived the scan, it is still hidden if the number of vertical
                    ' legs found is not two, so a shape with one or three legs loses the option.
                    If oGlass.Questions("Lower Rectangle Pattern").Answers("Yes").Visible AndAlso iNumLegs <> 2 And oGlass.DOSegments.Count >= m Then
                        oGlass.Questions("Lower Rectangle Pattern").Answers("Yes").Visible = False
                    End If
                End If
' Every shape not excluded by the first Case reaches Bypass. A Ladder Bar springline overrides the
' leg check and leaves Yes as the only visible answer.
Bypass:
                If Not IsNothing(oGlass.Questions("Springline Type")) Then
                    If oGlass.Questions("Springline Type").CurrentStringValue = "Ladder Bar" Then
                        oGlass.Questions("Lower Rectangle Pattern").Answers("Yes").Visible = True
                        oGlass.Questions("Lower Rectangle Pattern").Answers("No").Visible = False
                    End If
                End If
        End Select
        'The following code blocks are to visually show and align the answers based on the 
        'pattern and the constraints that are set in the design option.
        Call ValidateCurrentAnswer(oGlass.Questions("Lower Rectangle Pattern"))
        ' Locking follows validation, but the Prairie rule near the end of the method can still
        ' reshow this question's answers.
        If oGlass.Questions("Lower Rectangle Pattern").VisibleAnswerCount = 1 Then
            oGlass.Questions("Lower Rectangle Pattern").Locked = True
        End If

        ' iNumSpringBars is set only inside the Number Wide block and read in the Number High
        ' block; when Number Wide is hidden it stays 0 and no Number High answers are hidden for
        ' springline bars.
        Dim iNumSpringBars As Single
        Dim oQuestion As Question = oGlass.Questions("Number Wide")
        If oQuestion.Visible Then
            ' iX is the smallest Number Wide answer kept: 1 by default, 2 for Ladder patterns on
            ' the listed tri, trapezoid and casement shapes, 3 for Ladder on other shapes, then
            ' one less when WideHighReference is Number_Of_Bars. A Ladder casement counted in bars
            ' therefore keeps answers from 1 up.
            Dim iX As Integer = 1
            If oJoinery.PatternTypeInfo = PatternType.Ladder Then
                Select Case oType
                    Case WindowTypes.Tri_Triangle_Square_Bottom, _
                        WindowTypes.Tri_Arch_Round_Bottom, WindowTypes.Tri_Arch_Close_Segment, _
                        WindowTypes.Tri_Triangle_Round_Bottom, _
                        WindowTypes.Tri_Circle_Triangle, WindowTypes.Tri_Arch_Square_Bottom, _
                        WindowTypes.Trapezoid, WindowTypes.Trapezoid_Close_Segment, _
                        WindowTypes.Casement_Window
                        iX = 2
                    Case Else
                        iX = 3
                End Select
            End If
            If oJoinery.WideHighReference = WideHighReference.Number_Of_Bars Then iX -= 1

            ' The upper limit comes from GetMaxNum over the DO width and the minimum distance,
            ' unless the Prairie rule below replaces it.
            Dim iAvailableNumWide As Single = GetMaxNum(oGlass.DOWidth, dMinDist)
            Dim bTopBarOnly As Boolean = False
            If oJoinery.PatternTypeInfo = PatternType.Prairie Then
                bTopBarOnly = True
            End If
            ' A Ladder Bar springline needs one spring bar, or two when the Horizontal Bars answer
            ' contains bottom in any letter case; the count later hides too-small Number High
            ' answers for Ladder patterns.
            If Not IsNothing(oGlass.Questions("Springline Type")) Then
                If oGlass.Questions("Springline Type").CurrentStringValue = "Ladder Bar" Then
                    iNumSpringBars = 1
                    If Not IsNothing(oGlass.Questions("Horizontal Bars")) Then
                        If InStr(oGlass.Questions("Horizontal Bars").CurrentStringValue, "bottom", CompareMethod.Text) > 0 Then iNumSpringBars = 2
                    End If
                End If
            End If
            ' Prairie patterns ignore the width: they allow exactly 3, or 4 with sill support,
            ' which the Number_Of_Bars adjustment below can turn into 2 or 3.
            If bTopBarOnly Then
                iAvailableNumWide = 3
                If oJoinery.SillSupport Then
                    iAvailableNumWide = 4
                End If
            End If
            If oJoinery.WideHighReference = WideHighReference.Number_Of_Bars Then iAvailableNumWide -= 1

            ' Answers above the limit are hidden, and if the hidden one was current, the answer
            ' found by indexing Answers with the limit replaces it. Answers below iX are hidden,
            ' and Prairie keeps only the answer equal to the limit. A limit of zero or less leaves
            ' visibility unchanged.
            If iAvailableNumWide > 0 Then
                For Each oAnswer As Answer In oQuestion.Answers
                    If oAnswer.FloatValue > iAvailableNumWide Then
                        oAnswer.Visible = False
                        If oQuestion.CurrentFloatValue = oAnswer.FloatValue Then
                            oQuestion.currentAnswer = oQuestion.Answers(iAvailableNumWide)
                        End If
                    ElseIf oAnswer.FloatValue < iX Then
                        oAnswer.Visible = False
                    Else
                        oAnswer.Visible = True
                        If oJoinery.PatternTypeInfo = PatternType.Prairie Then
                            If oAnswer.FloatValue <> iAvailableNumWide Then
                                oAnswer.Visible = False
                            End If
                        End If
                    End If
                Next
            End If
            Call ValidateCurrentAnswer(oQuestion)
        End If

        oQuestion = oGlass.Questions("Number High")
        If oQuestion.Visible Then
            Dim dPerHigh As Single
            ' dPerHigh is the height the horizontal bars must fit in: the frame short side for the
            ' tri arch, tri round and tri trapezoid shapes, a value cut down by half the glass
            ' width for semicircle and single-window semi arch glass, and the DO height otherwise.
            Select Case oType
                Case WindowTypes.Tri_Trapezoid
                    dPerHigh = window.Dimensions("Frame Short Side").Value
                Case WindowTypes.Semi_Arch
                    If window.WindowType = WindowTypes.Single_Window Then
                        dPerHigh = oGlass.DOStartY + (oGlass.DOHeight - (oGlass.Width / 2)) '- orient the bottom line
                        If dPerHigh < 0 Then
                        End If
                    Else
                        dPerHigh = window.Dimensions("Frame Short Side").Value
                    End If
                Case WindowTypes.Tri_Round
                    dPerHigh = window.Dimensions("Frame Short Side").Value
                ' Half the width is taken off the height to drop the arched part. StartY 10,
                ' Height 20, Width 24 and window StartY 10 give 10 + (20 - 12) - 10 = 8.
                Case WindowTypes.Semi_Circle
                    dPerHigh = oGlass.StartY + (oGlass.Height - (oGlass.Width / 2)) - window.StartY
                Case WindowTypes.Tri_Arch_Square_Bottom
                    dPerHigh = window.Dimensions("Frame Short Side").Value
                Case WindowTypes.Tri_Arch_Close_Segment
                    dPerHigh = window.Dimensions("Frame Short Side").Value
                Case WindowTypes.Tri_Arch_Round_Bottom
                    dPerHigh = window.Dimensions("Frame Short Side").Value
                Case Else
                    dPerHigh = oGlass.DOHeight
            End Select
            ' The raw height is reduced by how far the DO starts above the window, half a bar
            ' thickness and the joinery height offset; 30 with a 2 offset, a bar 1 thick and no
            ' joinery offset leaves 27.5. A height of zero or less leaves the answers as they are.
            If dPerHigh > 0 Then
                dPerHigh = dPerHigh - (oGlass.DOStartY - window.StartY) -
                    Grilleapp.BarThickness / 2 - oJoinery.LightSpeedHeightOffset

                Dim iAvailable As Single = GetMaxNum(dPerHigh, dMinDist)
                ' Prairie patterns take the count from the Horizontal Bars text instead: "&" gives
                ' 2, then Top gives 1, Bottom gives 2, anything else 0. Because "&" is tested
                ' first, an answer naming both Top and Bottom with "&" still yields 2.
                If oJoinery.PatternTypeInfo = PatternType.Prairie AndAlso
                    (Not IsNothing(oGlass.Questions("Horizontal Bars"))) Then
                    If InStr(oGlass.Questions("Horizontal Bars").CurrentStringValue, "&") > 0 Then
                        iAvailable = 2
                    ElseIf InStr(oGlass.Questions("Horizontal Bars").CurrentStringValue, "Top") > 0 Then
                        iAvailable = 1
                    ElseIf InStr(oGlass.Questions("Horizontal Bars").CurrentStringValue, "Bottom") > 0 Then
                        iAvailable = 2
                    Else
                        iAvailable = 0
                    End If
                End If
                ' A zero count would skip the loop below, so a glass with the lower rectangle
                ' selected is given one horizontal bar position.
                If iAvailable = 0 Then
                    If oGlass.Questions("Lower Rectangle Pattern").CurrentStringValue = "Yes" Then iAvailable = 1
                End If
                ' Same hide-and-reset scheme as Number Wide; Prairie again keeps only the exact
                ' count, while Ladder also hides counts below the spring bar count found earlier.
                If iAvailable > 0 Then
                    For Each oAnswer As Answer In oQuestion.Answers
                        If oAnswer.FloatValue > iAvailable Then
                            oAnswer.Visible = False
                            If oQuestion.CurrentFloatValue = oAnswer.FloatValue Then
                                oQuestion.currentAnswer = oQuestion.Answers(iAvailable)
                            End If
                        Else
                            oAnswer.Visible = True
                            Select Case oJoinery.PatternTypeInfo
                                Case PatternType.Prairie
                                    If oAnswer.FloatValue <> iAvailable Then oAnswer.Visible = False
                                Case PatternType.Ladder
                                    If oAnswer.FloatValue < iNumSpringBars Then oAnswer.Visible = False
                            End Select
                        End If
                    Next
                End If
            End If
            Call ValidateCurrentAnswer(oQuestion)
        End If
        'Determine the max number of radius bars
        'Configure the maximum number of radius bars and set the visibiliy of the 
        'appropriate answers.  In the case of fanlight everything that is not the max
        'is also not visible.  

        'The first step here is to get the constraint that is based on the height 
        'and the width of the available space on the glass.
        Dim iNumWide As Single = GetMaxNum(oGlass.DOWidth, dMinDist)
        ' Both counts come from the DO size and feed the radius bar maximum when no lower
        ' rectangle is in use.
        Dim iNumHigh As Single = GetMaxNum(oGlass.DOHeight, dMinDist)
        ' -1 means no maximum to apply; the general visibility pass further down runs only for
        ' values of zero or more.
        Dim sngMaxCircNum As Single = -1
        Dim bUseLowerRectangleForm As Boolean
        ' The listed shapes get a radius bar limit from their geometry; every other shape allows
        ' one less than the width count.
        Select Case oType
            Case WindowTypes.Arch_Square, WindowTypes.Tri_Circle, WindowTypes.Semi_Circle,
                WindowTypes.Tri_Arch_Round_Bottom, WindowTypes.Semi_Arch, WindowTypes.Tri_Arch_Close_Segment,
                WindowTypes.Circle_And_Side_Triangle, WindowTypes.Circle, WindowTypes.Tri_Semi_Arch,
                WindowTypes.Tri_Trapezoid, WindowTypes.Tri_Arch_Square_Bottom, WindowTypes.Oval
                Select Case oType
                    ' The lower rectangle form applies only to these six shapes and only when its
                    ' answer is Yes.
                    Case WindowTypes.Semi_Circle, WindowTypes.Tri_Arch_Round_Bottom,
                        WindowTypes.Semi_Arch, WindowTypes.Tri_Arch_Close_Segment,
                        WindowTypes.Tri_Trapezoid, WindowTypes.Tri_Arch_Square_Bottom
                        If oGlass.Questions("Lower Rectangle Pattern").CurrentStringValue = "Yes" Then bUseLowerRectangleForm = True
                End Select
                If bUseLowerRectangleForm Then 'there is a lower rectangle form so no radius bars
                    ' With a lower rectangle every radius answer is hidden first; only the zero
                    ' answer (for patterns other than Prairie and Ladder), the computed maximum
                    ' and possibly 1 are shown again.
                    oGlass.Questions("Number of Radius Bars").HideAllAnswers()
                    'The answers always have to match the current number of radius bars answer 
                    'so here we make sure that if we are a pattern type that does not permit one of 
                    'the answers, to default that setting for the number of radius bars
                    Select Case oJoinery.PatternTypeInfo
                        Case PatternType.Prairie, PatternType.Ladder
                        Case Else
                            oGlass.Questions("Number of Radius Bars").Answers(0).Visible = True
                    End Select
                    ' The limit follows the chosen Number Wide, plus one when it counts bars. The
                    ' tri arch shapes use iX - 1; others halve it: iX 6 gives 6 / 2 - 1 = 2 and iX
                    ' 5 gives (5 - 1) / 2 = 2. The even test compares iX / 2 with its CInt, which
                    ' matches only for whole numbers.
                    Dim iX As Single = oGlass.Questions("Number Wide").CurrentFloatValue
                    If oJoinery.WideHighReference = WideHighReference.Number_Of_Bars Then iX += 1
                    Select Case oType
                        Case WindowTypes.Tri_Arch_Round_Bottom, WindowTypes.Tri_Arch_Close_Segment, _
                            WindowTypes.Tri_Arch_Square_Bottom
                            sngMaxCircNum = iX - 1
                            'only one minimum radius bar
                        Case Else '2 minimum radius bars
                            If iX / 2 = CInt(iX / 2) Then
                                sngMaxCircNum = iX / 2 - 1
                            Else
                                sngMaxCircNum = (iX - 1) / 2
                            End If
                    End Select
                    'perimeter is just like having an extra radius bar
                    If window.WindowType = WindowTypes.Single_Window Then
                        ' On a single window a visible perimeter option counts as one extra radius
                        ' bar, and further down it also hides answer 1.
                        If oGlass.Questions("Additional Rectangle Options") IsNot Nothing Then
                            If oGlass.Questions("Additional Rectangle Options").Visible AndAlso
                            InStr(oGlass.Questions("Additional Rectangle Options").CurrentStringValue, "Perim") > 0 Then
                                sngMaxCircNum += 1
                            End If
                        End If
                    End If
                    ' The limit is then capped by iMaxRadius unless that value is negative.
                    If sngMaxCircNum > iMaxRadius And iMaxRadius >= 0 Then sngMaxCircNum = iMaxRadius
                    If Not oGlass.Questions("Number of Radius Bars").Answers(sngMaxCircNum) Is Nothing Then
                        oGlass.Questions("Number of Radius Bars").Answers(sngMaxCircNum).Visible = True
                    End If
                    Select Case oType
                        Case WindowTypes.Tri_Arch_Square_Bottom, WindowTypes.Tri_Arch_Close_Segment
                            'this is not necessary one and only one minimum radius bar
                        Case Else
                            'nothing can be less than 1 radius bar

                            If sngMaxCircNum > 1 Then
                                ' When the maximum is above 1, answer 1 is offered as well, except
                                ' on the two tri arch shapes skipped by the Case above and when a
                                ' perimeter option is chosen.
                                If Not oGlass.Questions("Number of Radius Bars").Answers(1) Is Nothing Then
                                    oGlass.Questions("Number of Radius Bars").Answers(1).Visible = True
                                End If
                                If window.WindowType = WindowTypes.Single_Window Then
                                    If oGlass.Questions("Additional Rectangle Options") IsNot Nothing Then
                                        If oGlass.Questions("Additional Rectangle Options").Visible _
                                        AndAlso InStr(oGlass.Questions("Additional Rectangle Options").CurrentStringValue, "Perim") > 0 Then
                                            oGlass.Questions("Number of Radius Bars").Answers(1).Visible = False
                                        End If
                                    End If
                                End If
                            End If
                    End Select
                    ' Except for semicircle and tri arch round bottom glass, a hidden current
                    ' answer is replaced here. The inner loop has no Exit For, so the last visible
                    ' answer becomes current rather than the first.
                    Select Case oType
                        Case WindowTypes.Semi_Circle, WindowTypes.Tri_Arch_Round_Bottom
                        Case Else
                            For Each oAnswer As Answer In oGlass.Questions("Number of Radius Bars").Answers
                                If oAnswer.FloatValue = oGlass.Questions("Number of Radius Bars").CurrentFloatValue Then
                                    If oAnswer.Visible = True Then
                                        Exit For
                                    Else
                                        For Each oAnswer2 As Answer In oGlass.Questions("Number of Radius Bars").Answers
                                            If oAnswer2.Visible Then
                                                oGlass.Questions("Number of Radius Bars").currentAnswer = oAnswer2
                                            End If
                                        Next
                                        Exit For
                                    End If
                                End If
                            Next
                            ' Resetting to -1 keeps the general pass below from reshowing every
                            ' answer up to the maximum. The two shapes skipped above keep their
                            ' maximum, so the general pass rebuilds their visibility instead.
                            sngMaxCircNum = -1
                    End Select
                Else
                    ' Without a lower rectangle the maximum comes from the DO width count, capped
                    ' by the DO height count; an iMaxRadius of 0 sets it straight to 0.
                    If iMaxRadius = 0 Then
                        sngMaxCircNum = 0
                    Else
                        If iNumWide / 2 = CInt(iNumWide / 2) Then
                            sngMaxCircNum = iNumWide / 2 - 1
                        Else
                            sngMaxCircNum = (iNumWide - 1) / 2
                        End If
                        If sngMaxCircNum > iNumHigh Then sngMaxCircNum = iNumHigh
                        ' The hub type sets the parity: Open Hub forces an odd count and any other
                        ' hub an even one, stepping down by one when needed, so 4 becomes 3 with
                        ' an open hub and 3 becomes 2 otherwise. A maximum of 0 with an open hub
                        ' drops to -1, which skips the general pass.
                        Select Case oGlass.Questions("Hub Type").CurrentStringValue
                            Case "Open Hub"
                                If sngMaxCircNum / 2 = CInt(sngMaxCircNum / 2) Then
                                    sngMaxCircNum -= 1
                                End If
                            Case Else
                                If sngMaxCircNum / 2 <> CInt(sngMaxCircNum / 2) Then
                                    sngMaxCircNum -= 1
                                End If
                        End Select
                    End If
                End If
            Case Else
                sngMaxCircNum = iNumWide - 1
        End Select
        ' iSegDif is the smallest radius bar answer shown: at -1 zero stays available, while
        ' Prairie and Ladder patterns start at 1.
        Dim iSegDif As Integer = -1

        Select Case oJoinery.PatternTypeInfo
            Case PatternType.Prairie, PatternType.Ladder
                iSegDif = 1
        End Select

        ' The cap by iMaxRadius is applied again here because the width-based and other-shape
        ' branches above did not apply it.
        If sngMaxCircNum >= 0 Then
            If sngMaxCircNum > iMaxRadius And iMaxRadius >= 0 Then sngMaxCircNum = iMaxRadius

            If sngMaxCircNum >= 0 Then
                ' Every answer is hidden first and only those from iSegDif up to the maximum are
                ' shown again; if the current answer exceeds the maximum, the answer looked up by
                ' the maximum becomes current.
                For Each oAnswer As Answer In oGlass.Questions("Number of Radius Bars").Answers
                    oAnswer.Visible = False
                    If oAnswer.FloatValue > sngMaxCircNum Then
                        oAnswer.Visible = False
                        If oAnswer.FloatValue = oGlass.Questions("Number of Radius Bars").CurrentFloatValue Then
                            oGlass.Questions("Number of Radius Bars").currentAnswer =
                                oGlass.Questions("Number of Radius Bars").Answers(sngMaxCircNum)
                        End If
                    ElseIf oAnswer.FloatValue >= iSegDif Then
                        oAnswer.Visible = True
                    End If
                Next
                Call ValidateCurrentAnswer(oGlass.Questions("Number of Radius Bars"))
            End If
        End If


        'Set the hub type of the glass
        'Disable the hub type question if there are no radius bars
        Dim temp As Answer
        If Not IsNothing(oGlass.Questions("Hub Type")) Then
            ' With zero radius bars the open, split and solid split hubs are hidden; the empty
            ' Catch means a missing answer silently stops the remaining hides in this group.
            If oGlass.Questions("Number of Radius Bars").CurrentFloatValue = 0 Then
                Try
                    oGlass.Questions("Hub Type").Answers("Open Hub").Visible = False
                    oGlass.Questions("Hub Type").Answers("Split Hub").Visible = False
                    oGlass.Questions("Hub Type").Answers("Solid Split Hub").Visible = False
                Catch ' For a window with visible False & a solid hub answer
                End Try
            End If
            If oGlass.Questions("Hub Type").Answers("Solid Hub") IsNot Nothing Then
                If (oJoinery.solidhubSettings.SolidHubValid) Then
                    oGlass.Questions("Hub Type").Answers("Solid Hub").Visible = True
                Else
                    oGlass.Questions("Hub Type").Answers("Solid Hub").Visible = False
                    If oGlass.Questions("Hub Type").CurrentStringValue = "Solid Hub" Then
                    End If
                End If
            End If

            ' Solid Split Hub needs the joinery flag plus both Solid Hub and Split Hub visible, so
            ' it has to be evaluated after those two have been set.
            temp = oGlass.Questions("Hub Type").Answers("Solid Split Hub")
            If temp IsNot Nothing Then
                temp.Visible = False
                If (oJoinery.solidhubSettings.SplitSolidHubValid) Then
                    If (oGlass.Questions("Hub Type").Answers("Solid Hub").Visible) Then
                        If (oGlass.Questions("Hub Type").Answers("Split Hub").Visible) Then
                            temp.Visible = True
                        End If
                    End If
                End If
            End If

            Call ValidateCurrentAnswer(oGlass.Questions("Hub Type"))
        End If

        ' The whole spoke configuration block sits in an empty Try/Catch: any exception, for
        ' instance from a missing question or answer, abandons the rest of the block without
        ' raising an error.
        Try
            oQuestion = oGlass.Questions("Spoke Configuration")
            If Not IsNothing(oQuestion) Then
                ' The question starts hidden and is reshown near the end of this block only when
                ' it offers more than one choice.
                oQuestion.Visible = False
                ' Four_Arch windows whose joinery OvalSpokes setting is
                ' UseSpokeConfigurationQuestion offer only orientation answers: Normal for 4 or 8
                ' spokes, otherwise Start At Major Axis and Start At Minor Axis.
                If window.WindowType = WindowTypes.Four_Arch And oJoinery.OvalSpokes = OvalSpokeOrientation.UseSpokeConfigurationQuestion Then
                    oQuestion.HideAllAnswers()
                    If (oQuestion.Answers("Start At Major Axis") IsNot Nothing And
                     oQuestion.Answers("Start At Minor Axis") IsNot Nothing) Then
                        'only show start at major/minor axis questions
                        If (oGlass.Questions("Number of Spokes").CurrentFloatValue = 4 Or oGlass.Questions("Number of Spokes").CurrentFloatValue = 8) Then
                            If (Not IsNothing(oQuestion.Answers("Normal"))) Then
                                oQuestion.Answers("Normal").Visible = True
                            End If
                        Else
                            oQuestion.HideAllAnswers()
                            oQuestion.Answers("Start At Major Axis").Visible = True
                            oQuestion.Answers("Start At Minor Axis").Visible = True
                        End If
                    End If
                Else
                    ' Alternating spokes need the joinery flag, an odd spoke count, more than one
                    ' radius bar and an open or split hub.
                    temp = oQuestion.Answers("Alternating")
                    If temp IsNot Nothing Then
                        temp.Visible = False
                        If oJoinery.AlternatingSpokesValid AndAlso
                            oGlass.Questions("Number of Spokes").CurrentFloatValue Mod 2 = 1 AndAlso
                            oGlass.Questions("Number of Radius Bars").CurrentFloatValue > 1 Then
                            Select Case oGlass.Questions("Hub Type").CurrentStringValue
                                Case "Open Hub", "Split Hub"
                                    temp.Visible = True
                            End Select
                        End If
                    End If
                    Select Case oGlass.GlassShape
                        Case WindowTypes.Tri_Circle, WindowTypes.Tri_Triangle_Square_Bottom,
                            WindowTypes.Semi_Circle, WindowTypes.Tri_Arch_Round_Bottom,
                            WindowTypes.Semi_Arch, WindowTypes.Tri_Arch_Close_Segment,
                            WindowTypes.Circle_And_Side_Triangle, WindowTypes.Tri_Triangle_Round_Bottom,
                            WindowTypes.Tri_Semi_Arch, WindowTypes.Tri_Circle_Triangle
                            ' Answers of the form "N Over ..." stay only when the count of " Over
                            ' " separators equals the radius bar count and N matches the spokes.
                            ' "5 Over 3" splits into two parts, so UBound is 1 and it fits one
                            ' radius bar; on ordinary windows it shows with 4 spokes because N
                            ' must be spokes plus one, while Four_Arch and Quad_Diamond need N
                            ' equal to the spokes.
                            For Each oAnswer As Answer In oQuestion.Answers
                                If InStr(oAnswer.StringValue, " Over ") > 0 Then
                                    Dim sParts() As String = Split(oAnswer.StringValue, " Over ")
                                    oAnswer.Visible = False
                                    If IsNumeric(sParts(0)) AndAlso UBound(sParts) = oGlass.Questions("Number of Radius Bars").CurrentFloatValue Then
                                        Select Case window.WindowType
                                            Case WindowTypes.Four_Arch, WindowTypes.Quad_Diamond
                                                If Not CSng(sParts(0)) = oGlass.Questions("Number of Spokes").CurrentFloatValue Then Continue For
                                                oAnswer.Visible = True
                                            Case Else
                                                If CSng(sParts(0)) = oGlass.Questions("Number of Spokes").CurrentFloatValue + 1 Then
                                                    oAnswer.Visible = True
                                                End If
                                        End Select
                                    End If
                                End If
                            Next
                        ' Other shapes never offer Over answers; this test has no surrounding
                        ' spaces, so any answer containing Over is hidden.
                        Case Else
                            For Each oAnswer As Answer In oQuestion.Answers
                                If InStr(oAnswer.StringValue, "Over") > 0 Then
                                    oAnswer.Visible = False
                                End If
                            Next
                    End Select
                    ' Outside the Four_Arch case the axis orientation answers are always hidden.
                    If oQuestion.Answers("Start At Major Axis") IsNot Nothing Then
                        oQuestion.Answers("Start At Major Axis").Visible = False
                    End If
                    If oQuestion.Answers("Start At Minor Axis") IsNot Nothing Then
                        oQuestion.Answers("Start At Minor Axis").Visible = False
                    End If
                End If
                'If current answer is No Spokes and it's not allowed then it gets defaulted above. This
                'gives preference to No Spokes over another answer.
                temp = oQuestion.Answers("No Spokes")
                ' No Spokes is offered when the joinery allows it or never draws spokes, and
                ' either there are no radius bars, or a Scallops pattern with one radius bar has
                ' an even spoke count on a circle or a Normal radius bar with 4 spokes on an oval.
                If Not IsNothing(temp) Then
                    temp.Visible = False
                    If oJoinery.NoSpokesValid = True Or oJoinery.DoNotDrawSpokes = True Then
                        If oGlass.Questions("Number of Radius Bars").CurrentFloatValue <= 0 Then
                            temp.Visible = True
                        ElseIf oGlass.Questions("Number of Radius Bars").CurrentFloatValue = 1 AndAlso oJoinery.PatternTypeInfo = PatternType.Scallops Then
                            If oGlass.GlassShape = WindowTypes.Circle Then
                                If oGlass.Questions("Number of Spokes").CurrentFloatValue Mod 2 = 0 Then
                                    temp.Visible = True
                                End If
                            ElseIf oGlass.GlassShape = WindowTypes.Oval Then
                                If oGlass.Questions("Radius Bar Type").CurrentStringValue = "Normal" And oGlass.Questions("Number of Spokes").CurrentFloatValue = 4 Then
                                    temp.Visible = True
                                End If
                            End If
                        End If
                    End If
                    ' When the joinery never draws spokes and No Spokes is available, it is forced
                    ' and locked.
                    If oJoinery.DoNotDrawSpokes And temp.Visible Then
                        oQuestion.CurrentAnswer = temp
                        oQuestion.Locked = True
                    End If
                End If

                Call ValidateCurrentAnswer(oQuestion)
            End If
            ' After validation the visible answers are counted; when Grille Division Type is
            ' anything but None the question is shown only if it offers a choice and alternating
            ' spokes are allowed. With None it stays hidden from the earlier step.
            Dim iCnt As Integer = 0
            For Each oAnswer As Answer In oQuestion.Answers
                If oAnswer.Visible Then iCnt += 1
            Next
            If oGlass.Questions("Grille Division Type").CurrentStringValue <> "None" Then
                If iCnt > 1 And oJoinery.AlternatingSpokesValid = True Then
                    oQuestion.Visible = True
                    Call ValidateCurrentAnswer(oQuestion)
                Else
                    oQuestion.Visible = False
                End If
            End If
        Catch
        End Try


        oQuestion = oGlass.Questions("Radius Bar Type")
        If Not IsNothing(oQuestion) Then

            ' Elliptical radius bars are offered only when the joinery allows them and the shape
            ' is one of the five listed; otherwise that answer is hidden.
            temp = oQuestion.Answers("Elliptical")
            If Not IsNothing(temp) Then
                temp.Visible = False

                If (oJoinery.EllipticalBarValid = True) Then
                    Select Case oType
                        Case WindowTypes.Tri_Semi_Arch, WindowTypes.Tri_Trapezoid, WindowTypes.Tri_Circle_Triangle,
                            WindowTypes.Tri_Arch_Square_Bottom, WindowTypes.Oval

                            temp.Visible = True
                    End Select
                End If

            End If

            Call ValidateCurrentAnswer(oQuestion)
        End If


        ' Prairie never offers zero radius bars; this is set after every radius bar pass, so no
        ' later step in this method reshows it.
        If oJoinery.PatternTypeInfo = PatternType.Prairie Then
            'For the prairie pattern, If There is not at least 1 radius bar, then there can be no radius bars.
            oQuestion = oGlass.Questions("Number of Radius Bars")
            If Not IsNothing(oQuestion) Then
                If Not IsNothing(oQuestion.Answers("0")) Then
                    oQuestion.Answers("0").Visible = False
                End If
            End If
        End If

        'Number of Spokes section, This entire section is used to determine the available
        'number of spokes and to set their visibility adequately
        oQuestion = oGlass.Questions("Number of Spokes")
        If Not IsNothing(oQuestion) Then
            ' Zero spokes is hidden except on Prairie patterns for shapes other than Oval.
            If Not IsNothing(oQuestion.Answers("0")) Then
                oQuestion.Answers("0").Visible = False
                If oJoinery.PatternTypeInfo = PatternType.Prairie Then
                    Select Case oType
                        Case WindowTypes.Oval
                        Case Else
                            oQuestion.Answers("0").Visible = True
                    End Select
                End If
            End If

            'if there is a perimeter radius bar there can be no even number of spokes
            If window.WindowType = WindowTypes.Single_Window Then
                If oGlass.Questions("Additional Rectangle Options") IsNot Nothing Then
                    ' With spokes ending at a perimeter radius bar, even spoke counts are hidden:
                    ' 4 and 6 go, 5 and 7 stay.
                    If oGlass.Questions("Additional Rectangle Options").Visible AndAlso
                    oGlass.Questions("Additional Rectangle Options").CurrentStringValue = "w/ Spokes Ending at a Perimeter Radius Bar" Then
                        For Each oAnswer As Answer In oQuestion.Answers
                            If oAnswer.FloatValue Mod 2 = 0 Then oAnswer.Visible = False
                        Next
                    End If
                End If
            End If
        End If

        oQuestion = oGlass.Questions("Lower Rectangle Pattern")
        If Not IsNothing(oQuestion) Then
            ' Prairie patterns always use the lower rectangle: all answers are reshown and No
            ' hidden. This runs after the earlier lock and after Number High read the old answer,
            ' and it changes only visibility, not the current answer.
            If oJoinery.PatternTypeInfo = PatternType.Prairie Then
                oQuestion.ShowAllAnswers()
                If Not IsNothing(oQuestion.Answers("No")) Then
                    oQuestion.Answers("No").Visible = False
                End If
            End If
        End If

        oQuestion = oGlass.Questions("Springline Type")
        If Not IsNothing(oQuestion) Then
            ' Full Bar is reshown on every call and hidden for Prairie patterns.
            If Not IsNothing(oQuestion.Answers("Full Bar")) Then
                oQuestion.Answers("Full Bar").Visible = True
                If oJoinery.PatternTypeInfo = PatternType.Prairie Then
                    oQuestion.Answers("Full Bar").Visible = False
                End If
            End If
            Call ValidateCurrentAnswer(oQuestion)
        End If

        'If the answer is springline ladder bars then the only choice possible is open hub.
        oQuestion = oGlass.Questions("Springline Type")
        If Not IsNothing(oQuestion) Then
            ' This follows the Hub Type validation above and overrides it: a Ladder Bar springline
            ' leaves Open Hub as the only hub and makes it current.
            If oQuestion.CurrentStringValue = "Ladder Bar" Then
                oQuestion = oGlass.Questions("Hub Type")
                If Not IsNothing(oQuestion) Then
                    oQuestion.HideAllAnswers()
                    If Not IsNothing(oQuestion.Answers("Open Hub")) Then
                        oQuestion.Answers("Open Hub").Visible = True
                        oQuestion.currentAnswer = oQuestion.Answers("Open Hub")
                    End If
                End If
            End If
        End If

        oQuestion = oGlass.Questions("Horizontal Bars")
        If Not IsNothing(oQuestion) Then
            ' Bottom Only is never offered for horizontal bars, and Oval glass also loses Both.
            temp = oQuestion.Answers("Bottom Only")
            If Not IsNothing(temp) Then
                temp.Visible = False
            End If

            Select Case oType
                Case WindowTypes.Oval
                    temp = oQuestion.Answers("Both")
                    If Not IsNothing(temp) Then
                        temp.Visible = False
                    End If
                Case Else
            End Select
        End If

        oQuestion = oGlass.Questions("Solid Hub Radius")
        If Not IsNothing(oQuestion) Then
            Dim iCount As Integer
            ' Only when the joinery allows several radii are answers of zero or less hidden and
            ' the positive visible ones counted; otherwise the count stays 0 and the whole
            ' question is hidden.
            If oJoinery.solidhubSettings.MultiRadiusValid Then
                For Each oAnswer As Answer In oQuestion.Answers
                    If oAnswer.FloatValue <= 0 Then
                        oAnswer.Visible = False
                    Else
                        If oAnswer.Visible Then iCount += 1
                    End If
                Next
            End If
            If iCount > 0 Then
                Call ValidateCurrentAnswer(oQuestion)
            Else
                oQuestion.Visible = False
            End If
        End If

        oQuestion = oGlass.Questions("Spoke Configuration")
        If Not IsNothing(oQuestion) Then
            ' The chosen spoke configuration narrows the hub answers once more: Over 1 leaves only
            ' Open Hub and selects it, Over 2 keeps the split and solid hubs, any other Over keeps
            ' closed and solid hubs, and No Spokes keeps only Closed Hub. Only the first branch
            ' sets the current answer, and because oQuestion is reassigned to Hub Type, later
            ' tests read Spoke Configuration by name again.
            If oQuestion.Visible Then
                Select Case oQuestion.CurrentStringValue
                    Case "Normal"
                    Case Else
                        If InStr(oQuestion.CurrentStringValue, "Over 1") > 0 Then
                            oQuestion = oGlass.Questions("Hub Type")
                            If Not IsNothing(oQuestion) Then
                                oQuestion.HideAllAnswers()
                                oQuestion.Answers("Open Hub").Visible = True
                                oQuestion.currentAnswer = oQuestion.Answers("Open Hub")
                            End If
                        ElseIf InStr(oGlass.Questions("Spoke Configuration").CurrentStringValue, "Over 2") > 0 Then
                            oQuestion = oGlass.Questions("Hub Type")
                            If Not IsNothing(oQuestion) Then
                                For Each oAnswer As Answer In oQuestion.Answers
                                    ' Continue For leaves these three answers as earlier steps set
                                    ' them, so they stay hidden if something above hid them.
                                    Select Case oAnswer.BackendName
                                        Case "Split Hub"
                                            Continue For
                                        Case "Solid Hub"
                                            Continue For
                                        Case "Solid Split Hub"
                                            Continue For
                                        Case Else
                                            oAnswer.Visible = False
                                    End Select
                                Next
                            End If
                        ElseIf InStr(oGlass.Questions("Spoke Configuration").CurrentStringValue, "Over") > 0 Then
                            oQuestion = oGlass.Questions("Hub Type")
                            If Not IsNothing(oQuestion) Then
                                For Each oAnswer As Answer In oQuestion.Answers
                                    Select Case oAnswer.BackendName
                                        Case "Closed Hub"
                                            Continue For
                                        Case "Solid Hub"
                                            Continue For
                                        Case "Solid Split Hub"
                                            Continue For
                                        Case Else
                                            oAnswer.Visible = False
                                    End Select
                                Next
                            End If
                        ElseIf oGlass.Questions("Spoke Configuration").CurrentStringValue = "No Spokes" Then
                            'this code is to handle the spoke configuration question for a no spokes condition
                            oQuestion = oGlass.Questions("Hub Type")
                            If Not IsNothing(oQuestion) Then
                                For Each oAnswer As Answer In oQuestion.Answers
                                    Select Case oAnswer.BackendName
                                        Case "Closed Hub"
                                        Case Else
                                            oAnswer.Visible = False
                                    End Select
                                Next
                            End If
                        End If

                End Select
            End If
        End If

        oJoinery = GetJoineryTypeForPattern(oGlass)

        ' The final sweep covers visible list questions: a missing current answer takes the first
        ' visible answer, and a current answer that is hidden moves to the first visible one.
        For Each oQuestion In oGlass.Questions
            If (oQuestion.QuestionType = QuestionTypes.DropDown_List_Question Or
                oQuestion.QuestionType = QuestionTypes.String_List_Question) AndAlso oQuestion.Visible Then
                If oQuestion.currentAnswer Is Nothing Then
                    If oQuestion.Answers.Count > 0 Then
                        For Each oAnswer As Answer In oQuestion.Answers
                            If oAnswer.Visible Then
                                oQuestion.currentAnswer = oAnswer
                                Exit For
                            End If
                        Next
                    End If
                Else
                    For Each oAnswer As Answer In oQuestion.Answers

                        ' And binds tighter than Or in VB, so this reads as a string match for
                        ' string lists or a number match for drop-down lists.
                        If oQuestion.QuestionType = QuestionTypes.String_List_Question And
                        oAnswer.StringValue = oQuestion.CurrentStringValue Or
                        oQuestion.QuestionType = QuestionTypes.DropDown_List_Question And
                        oAnswer.FloatValue = oQuestion.CurrentFloatValue Then
                            If oAnswer.Visible Then
                                Exit For
                            Else
                                For Each oAnswer2 As Answer In oQuestion.Answers
                                    If oAnswer2.Visible Then
                                        oQuestion.currentAnswer = oAnswer2
                                        Exit For
                                    End If
                                Next
                            End If
                            ' Only the first answer matching the current value is examined,
                            ' whether it was visible or not.
                            Exit For
                        End If
                    Next
                End If
            End If
        Next
    End Sub
#End Region


#End Region


End Class
