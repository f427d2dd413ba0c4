' Sets up the grille options for a window's glass panes, keeps those options consistent when an
' answer changes, and rebuilds the grille layout for each pane. Initialize, QuestionChangeLogic
' and ApplyLayout each refresh JoineryI with GetJoineryTypeForPattern. When the joinery asks for
' it, each of them saves the pane list in OrigWindowGlassList, reorders the panes, and restores
' the saved list with ReorderGlass(True) before returning. This means every step in between sees
' the reordered list. Helper members store the flanker spoke angle in a question, snap bar
' positions to a tolerance grid, and build a cut-length outline for one pane.
Imports System.Math
Imports ZALDETIA.CommonLibrary


Partial Public Class GP12
    Inherits clsGrillePattern
    ''' <summary>
    ''' Joinery rules for the current pattern. They are re-read from the first pane, or from the
    ''' pane being laid out, at many points, so the value reflects whichever pane was read last.
    ''' </summary>
    Private JoineryI As JoineryInfo
    ''' <summary>
    ''' The pane list as it stood before ReorderGlass reordered it. ReorderGlass(True) hands it back
    ''' to restore the original order.
    ''' </summary>
    Public OrigWindowGlassList As GlassList
    ''' <summary>
    ''' Recursion depth of QuestionChangeLogic. Only the outermost call (depth 0) saves the list and
    ''' reorders it, so nested calls never overwrite OrigWindowGlassList with an already reordered
    ''' list.
    ''' </summary>
    Private intQuestionChangeDepth As Integer
    Public Sub New()
    End Sub
    Public Overrides Sub Initialize()
        'Add to window if needed so that color and deletion of joinery code works
        If Me.glass.Count <= 0 Then
            ' Drawing the window is expected to fill Me.glass. If it is still empty afterwards,
            ' there is nothing to initialise.
            Me.window.DrawMe()
        End If

        If Me.glass.Count = 0 Then Exit Sub
        Validate_Questions()

        If Me.glass.Count > 0 Then JoineryI = GetJoineryTypeForPattern(Me.window.glass.Item(0))

        Me.OrigWindowGlassList = Me.glass
        ' The reorder decision is taken here, before JoineryI is re-read further down, so the
        ' restore at the end matches the reorder done at the start.
        Dim blnGlassReordered As Boolean = JoineryI.ReorderGlass
        If JoineryI.ReorderGlass Then ReorderGlass()

        'set window type and facing
        For Each oGlass As Glass In Me.glass
            ' A shape of 0 is treated as unset, and the pane inherits the window's type.
            If oGlass.GlassShape = 0 Then
                oGlass.GlassShape = window.WindowType
            End If
        Next


        If window.glass.Count > 1 Then
            Dim intTri As Integer = 0
            Dim IntSr As Integer = 1
            ' With two or more panes, the first two are compared: one pane's StartY is tested
            ' against the other's Height to choose which pane gets the Triangular shape.
            If window.glass.Item(intTri).StartY > window.glass.Item(IntSr).Height Then
                intTri = 1
                IntSr = 0
            ElseIf Not (window.glass.Item(IntSr).StartY > window.glass.Item(intTri).Height) Then
                intTri = -1
                intTri = -1
            End If

            If intTri >= 0 And IntSr >= 0 Then
                window.glass.Item(intTri).GlassShape = WindowTypes.Triangular
            End If

            Dim IntSl As Integer = 0
            Dim IntTr As Integer = 1
            ' The same comparison along X, using StartX against Width, picks which of the first
            ' two panes swings in and which swings out.
            If window.glass.Item(IntSl).StartX > window.glass.Item(IntTr).Width Then
                IntSl = 1
                IntTr = 0
            ElseIf Not (window.glass.Item(IntTr).StartX > window.glass.Item(IntSl).Width) Then
                IntSl = -1
                IntSl = -1
            End If

            If IntSl >= 0 And IntSr >= 0 Then
                window.glass.Item(IntSl).GlassFacing = FacingTypes.InSwing
                window.glass.Item(IntTr).GlassFacing = FacingTypes.OutSwing
            End If
        End If

        'set default values
        For Each oGlass As Glass In glass
            Dim overrideq As Question
            Dim oAns As Answer
            For Each overrideq In oGlass.Questions
                ' Each Choice or Balance question first takes its first visible answer. The
                ' specific answers set below then override that, and SetCompanyDefaults runs last,
                ' so its values win over both.
                If (overrideq.QuestionType = QuestionTypes.Choice Or _
                overrideq.QuestionType = QuestionTypes.Balance) _
                AndAlso overrideq.Answers.Count > 0 Then
                    For Each oAns In overrideq.Answers
                        If oAns.Visible Then
                            overrideq.CurrentAnswer = oAns
                            Exit For
                        End If
                    Next
                End If
            Next

            ' Answers are looked up by string key, giving defaults of 1 radius bar, 5 spokes, 6
            ' wide and 3 high, with no horizontal or vertical bars and the first pattern
            ' configuration.
            oGlass.Questions.Item("Number of Radius Bars").CurrentAnswer = _
                        oGlass.Questions.Item("Number of Radius Bars").Answers.Item(CStr(1))
            oGlass.Questions.Item("Number of Spokes").CurrentAnswer = _
                            oGlass.Questions.Item("Number of Spokes").Answers.Item(CStr(5))
            oGlass.Questions.Item("Number Wide").CurrentAnswer = _
                            oGlass.Questions.Item("Number Wide").Answers.Item(CStr(6))
            oGlass.Questions.Item("Number High").CurrentAnswer = _
                            oGlass.Questions.Item("Number High").Answers.Item(CStr(3))
            oGlass.Questions.Item("Horizontal Bars").CurrentAnswer = _
                            oGlass.Questions.Item("Horizontal Bars").Answers.Item("N/A")
            oGlass.Questions.Item("Vertical Bars").CurrentAnswer = _
                            oGlass.Questions.Item("Vertical Bars").Answers.Item("N/A")
            oGlass.Questions.Item("Pattern Configuration").CurrentAnswer = _
                            oGlass.Questions.Item("Pattern Configuration").Answers.Item(0)
            Dim divq As Question = oGlass.Questions.Item("Grille Division Type")
            divq.CurrentAnswer = divq.Answers.Item("Typical")
            SetCompanyDefaults(oGlass)
        Next

        ' JoineryI is read again after the defaults are applied, because the joinery can depend on
        ' the answers just chosen.
        If Me.glass.Count > 0 Then JoineryI = GetJoineryTypeForPattern(glass(0))

        'set visibility of questions (necessary because all other questions have been made invisible)
        For Each oGlass As Glass In glass
            SetVisibility(oGlass)
        Next


        If blnGlassReordered Then ReorderGlass(True)
    End Sub

    Public Overrides Sub QuestionChangeLogic(ByVal changedquestion As Question, ByVal origquestion As Question)
        Dim FirstChangedGlass As Glass
        Dim oGlass As Glass

        ' Only takes part when there are panes. After this point, the change is handled against
        ' the pane that owns the changed question instance.
        If Me.glass.Count = 0 Then Exit Sub

        Validate_Questions()


        ' Finds the pane whose question collection holds this exact Question object, not merely
        ' one with the same name.
        For Each oGlass In Me.glass
            If oGlass.Questions.Item(changedquestion.BackendName) Is changedquestion Then
                FirstChangedGlass = oGlass
                Exit For
            End If
        Next


        If Me.glass.Count > 0 Then JoineryI = GetJoineryTypeForPattern(Me.glass(0))

        'reorder glassList to laySpec if necessary
        Dim blnReorderedHere As Boolean = False
        If intQuestionChangeDepth = 0 Then
            Me.OrigWindowGlassList = Me.glass
            If JoineryI.ReorderGlass Then
                ReorderGlass()
                blnReorderedHere = True
            End If
        End If
        intQuestionChangeDepth += 1


        'set default values for other radius bars and spokes if radius bars or spokes were changed
        Select Case changedquestion.BackendName
            ' Changing the width count or the radius bar count resets the spoke count from Number
            ' Wide. Hub, ladder, border and split hub configurations keep their own spoke count.
            Case "Number Wide", "Number of Radius Bars"
                Dim strGPC As String = FirstChangedGlass.Questions.Item("Pattern Configuration").CurrentStringValue
                Select Case strGPC
                    Case "Closed Hub", "Solid Hub", "Ladder", "Border", "Split Hub"
                    Case Else
                        DefaultNumSpokes(FirstChangedGlass, FirstChangedGlass.Questions.Item("Number Wide").CurrentFloatValue)
                End Select
        End Select


        'if there is change in the first the rest must match the amount of changedquestions
        Dim blnOverrideValue As Boolean = True
        Dim intCounter As Single
        ' blnOverrideValue stays True only when the changed question belongs to the first pane,
        ' because every earlier pane clears it. Only a change on the first pane spreads to the
        ' others.
        For Each oGlass In Me.glass
            If oGlass.Questions.Item(changedquestion.BackendName) Is changedquestion Then Exit For
            blnOverrideValue = False
            intCounter += 1
        Next

        If blnOverrideValue Then
            Select Case changedquestion.BackendName
                Case "Grille Division Type", "Number Wide", "Number High"
                    ' On the first pass blnOverrideValue is still True, so the first pane is
                    ' skipped, and it is then cleared so every later pane is updated. Each update
                    ' recurses through QuestionChangeLogic, so the dependent logic runs for that
                    ' pane too.
                    For Each oGlass In Me.glass
                        If Not blnOverrideValue Then
                            Dim overq As Question = oGlass.Questions.Item(changedquestion.BackendName)
                            If Not overq Is Nothing Then
                                If Not overq.Locked Then
                                    overq.CurrentAnswer = overq.Answers.Item(changedquestion.CurrentAnswer.BackendName)
                                    QuestionChangeLogic(overq, overq)
                                Else
                                    ' A locked question on another pane takes only a Grille
                                    ' Division Type change, and only when the new answer is not
                                    ' "None".
                                    Select Case changedquestion.BackendName
                                        Case "Grille Division Type"
                                            If Not changedquestion.CurrentAnswer.BackendName = "None" Then
                                                overq.CurrentAnswer = overq.Answers.Item(changedquestion.CurrentAnswer.BackendName)
                                                QuestionChangeLogic(overq, overq)
                                            End If
                                    End Select
                                End If
                            End If
                        End If
                        blnOverrideValue = False
                    Next
                Case "Bring Vertical Bars Through"
                Case "Bring Horizontal Bars Through"
            End Select
        End If

        Select Case changedquestion.BackendName
            ' Any change to the division type, a specify type or the pattern configuration
            ' refreshes which specify fields are shown and what values they hold.
            Case "Grille Division Type", "Custom Specify Type", "Pattern Configuration", "Lower Rectangle Specify Type"
                SetSpecifyVisibility(FirstChangedGlass)
                SetSpecifyValues(FirstChangedGlass)
        End Select

        If InStr(changedquestion.BackendName, "Horizontal Specify ") > 0 Or _
            InStr(changedquestion.BackendName, "Vertical Specify ") > 0 Then
            ' If a specify value moved by no more than 0.00001, it counts as unchanged, and
            ' validation runs with no changed question.
            If Abs(changedquestion.CurrentFloatValue - origquestion.CurrentFloatValue) <= 0.00001 Then
                ValidateSpecifyOptions(FirstChangedGlass, Nothing, Nothing)
            Else
                ValidateSpecifyOptions(FirstChangedGlass, changedquestion, origquestion)
            End If
        End If

        ' Decremented before the restore, so only the call that reordered puts the original list
        ' back.
        intQuestionChangeDepth -= 1
        If blnReorderedHere Then ReorderGlass(True)


    End Sub


    Public Overrides Sub ApplyLayout()
        Dim oGlass As Glass
        Dim intNumWide As Integer
        Dim blnRenaissanceStandard As Boolean
        Dim intNumLites As Integer
        Dim intNumWideLites As Integer
        Dim intNumHighLites As Integer

        ' Exits early when there is no grille application or engine, or when there are no panes.
        ' If the first pane has no questions yet, it runs Initialize instead and draws nothing in
        ' this call.
        If Grilleapp.DisplayName = "None" Then Exit Sub
        If Me.grilleEngine Is Nothing Then Exit Sub

        'add this checker so application of layout can occur in amendment
        If Me.glass.Count = 0 Then Exit Sub
        If Me.glass.Item(0).Questions.Count = 0 Then
            Initialize()
            Exit Sub
        Else
            Validate_Questions()
        End If

        'reorder glassList to layout spec requirements if necessary
        If Me.glass.Count > 0 Then JoineryI = GetJoineryTypeForPattern(Me.glass(0))

        'reorder glassList to laySpec if necessary
        Me.OrigWindowGlassList = Me.glass
        ' As in Initialize, the reorder flag is captured now, because JoineryI is reassigned per
        ' pane inside the loop below.
        Dim blnGlassReordered As Boolean = JoineryI.ReorderGlass
        If JoineryI.ReorderGlass Then ReorderGlass()


        ValidateGAIandGlass()
        For Each oGlass In Me.glass
            If InStr(oGlass.Questions.Item("Grille Division Type").CurrentStringValue, "Typical") > 0 Then
                SetStandards(oGlass)
            End If
        Next

        ' Existing bars are cleared before the panes are rebuilt, so bars do not pile up from
        ' earlier layouts.
        Me.GrilleBars.Clear()


        Dim blnContinue As Boolean = False
        If Not Grilleapp Is Nothing And Me.glass.Count > 0 Then
            If Not Grilleapp.DisplayName = "None" Then blnContinue = True
        End If

        If blnContinue Then
            For Each oGlass In Me.glass
                ' Each pane's TDL data is cleared, and JoineryI is re-read for this pane, before
                ' its specify options and visibility are refreshed.
                oGlass.TDLGlass.Clear()


                'this is for getting necc.grid params for grill app rebuild

                JoineryI = GetJoineryTypeForPattern(oGlass)
                ValidateSpecifyOptions(oGlass, Nothing, Nothing)

                'set visibilities of questions(necessary because all other questions have been made invisible)
                SetVisibility(oGlass)


                'apply representative pattern to sample window
                If Not oGlass.Questions.Item("Grille Division Type").CurrentStringValue = "None" Then
                    ' A bar thickness of zero is replaced by 0.25, but only when the grille
                    ' application has questions.
                    If Me.Grilleapp.BarThickness = 0 Then
                        If Me.Grilleapp.Questions.Count > 0 Then
                            Me.Grilleapp.BarThickness = 0.25
                        End If
                    End If

                    'this sub is to take advantage of the prebuilt renaissance pattern
                    SetStandards(oGlass)
                    SetSpecifyValues(oGlass)

                    Dim StandardNumHigh As Integer
                    Dim StandardNumRadiusBars As Integer
                    Dim StandardNumSpokes As Integer
                    Dim strGPC As PatternConfiguration
                    ' SetRenaissanceStandards fills the standard counts and configuration through
                    ' ByRef arguments. Its return value decides whether the Standard questions
                    ' below are overwritten.
                    blnRenaissanceStandard = SetRenaissanceStandards(oGlass, intNumWide, StandardNumHigh, StandardNumRadiusBars, StandardNumSpokes, strGPC)




                    If blnRenaissanceStandard Then
                        'Set grille Qs with new answer identified by Renaissance
                        If Not oGlass.Questions.Item("Standard Number Wide") Is Nothing Then
                            oGlass.Questions.Item("Standard Number Wide").CurrentFloatValue = intNumWide
                        End If
                        If Not oGlass.Questions.Item("Standard Number High") Is Nothing Then
                            oGlass.Questions.Item("Standard Number High").CurrentFloatValue = StandardNumHigh
                        End If

                        If Not oGlass.Questions.Item("Standard Number of Radius Bars") Is Nothing Then
                            ' The standard radius bar count is kept at a minimum of 1 before it is
                            ' stored.
                            If StandardNumRadiusBars < 1 Then StandardNumRadiusBars = 1
                            oGlass.Questions.Item("Standard Number of Radius Bars").CurrentFloatValue = StandardNumRadiusBars
                        End If

                        If Not oGlass.Questions.Item("Standard Number of Spokes") Is Nothing Then
                            oGlass.Questions.Item("Standard Number of Spokes").CurrentFloatValue = StandardNumSpokes
                        End If

                        If Not oGlass.Questions.Item("Standard Number of Lites") Is Nothing Then
                            CalcNumLites(oGlass, intNumWide, StandardNumHigh, StandardNumRadiusBars, _
                                         StandardNumSpokes, strGPC, intNumLites, intNumWideLites, intNumHighLites)
                            oGlass.Questions.Item("Standard Number of Lites").CurrentFloatValue = intNumLites
                        End If

                    End If
                    ' Runs for every pane that has a division, whether or not a Renaissance
                    ' standard was found.
                    CalcNumLites(oGlass)
                End If

            Next
        End If

        If blnGlassReordered Then ReorderGlass(True)

    End Sub
    
    ''' <summary>
    ''' Setting this to True forces the spoke intersection above the corner and turns a head-side
    ''' mitered tri-corner into a plain Tri_Corner. Setting it to False leaves the joinery
    ''' unchanged.
    ''' </summary>
    Public Property FlankerPAOverwritten() As Boolean
        Get
            Return blnFlankerPAOverwritten
        End Get
        Set(ByVal value As Boolean)
            blnFlankerPAOverwritten = value
            If blnFlankerPAOverwritten Then
                JoineryI.CornerSpokeIntersection = CornerSpokeIntersectionType.AboveCorner
                Select Case JoineryI.TriCornerType
                    Case TriCornerConstruction.HeadSideMitered_SpokeMiteredToCenter
                        JoineryI.TriCornerType = TriCornerConstruction.Tri_Corner
                    Case TriCornerConstruction.SideSpokeMitered_HeadLappedToSpoke
                End Select
            End If
        End Set
    End Property
    Private blnFlankerPAOverwritten As Boolean
    Private Sub setFlankerSpokeAngle(ByVal FlankerPA As Double)
        ' The angle is kept in radians in code and written to the question in degrees. For
        ' example, 0.5236 radians is stored as about 30.
        If Not glass(0).Questions.Item("Flanker Spoke Angle") Is Nothing Then glass.Item(0).Questions.Item("Flanker Spoke Angle").CurrentFloatValue = FlankerPA * 180 / PI
    End Sub
    ''' <summary>
    ''' A positive, visible "Flanker Spoke Angle" answer in degrees replaces the supplied radian
    ''' angle and marks it as overwritten. Otherwise the input is kept. Any exception is swallowed,
    ''' and Finally still writes the resulting angle back to the question.
    ''' </summary>
    Private Function getFlankerSpokeAngle(ByVal FlankerPA As Double) As Double
        Dim TempPA As Double = FlankerPA
        Try
            If Not glass(0).Questions.Item("Flanker Spoke Angle") Is Nothing AndAlso glass(0).Questions.Item("Flanker Spoke Angle").Visible Then
                FlankerPAOverwritten = False
                If glass.Item(0).Questions.Item("Flanker Spoke Angle").CurrentFloatValue > 0 Then
                    FlankerPA = glass.Item(0).Questions.Item("Flanker Spoke Angle").CurrentFloatValue
                    FlankerPA = FlankerPA * PI / 180
                    FlankerPAOverwritten = True
                End If
            End If
        Catch
        Finally
            setFlankerSpokeAngle(FlankerPA)
        End Try
        Return FlankerPA
    End Function
    ''' <summary>
    ''' Reads Me.JoineryI. When a specified angle applies below the corner, the user's angle always
    ''' wins. Otherwise it wins only if it is larger. For example, with a computed 0.6 radians and a
    ''' user 30 degrees (0.5236 radians), the computed 0.6 is kept and written back as about 34.4
    ''' degrees.
    ''' </summary>
    Private Function GetSetFlankerSpokeAngle(ByRef JoineryI As JoineryInfo, ByVal FlankerPA As Double) As Double
        If Me.JoineryI.SpecifySpokeAngle Then
            If Me.JoineryI.SpecifySpokeAngleBelowCorner Then
                FlankerPA = getFlankerSpokeAngle(FlankerPA)
            Else
                Dim PA As Double = getFlankerSpokeAngle(FlankerPA)
                If PA > FlankerPA Then
                    FlankerPA = PA
                Else
                    setFlankerSpokeAngle(FlankerPA)
                End If
            End If
        Else
            setFlankerSpokeAngle(FlankerPA)
        End If
        Return FlankerPA
    End Function


    ''' <summary>
    ''' Snaps the gaps between bars to multiples of the joinery tolerance, which defaults to 0.03125
    ''' when it is zero or less. A VertHoriz value containing "H" works along Y; any other value
    ''' works along X.
    ''' </summary>
    Private Sub RoundBarLocsFromGlass(ByRef BarLoc() As Double, ByVal oGlass As Glass, ByVal VertHoriz As String)
        Dim i As Integer
        Dim Tolerance As Single = JoineryI.RoundBarLocationsTolerance
        If Tolerance <= 0 Then Tolerance = 0.03125
        ' Rounding happens only when the tolerance converts to integer 0, that is, roughly below
        ' one half. Larger tolerances leave BarLoc untouched.
        If CInt(Tolerance) = 0 Then
            Dim LastWSpace As Double
            ' There is one more gap than there are bars: from the pane edge to the first bar,
            ' between each pair of bars, and from the last bar to the far edge.
            Dim SpaceBet(UBound(BarLoc) + 1) As Double

            For i = 0 To UBound(BarLoc)
                If i = 0 Then
                    If InStr(VertHoriz, "H") > 0 Then
                        SpaceBet(i) = BarLoc(i) - oGlass.StartY
                    Else
                        SpaceBet(i) = BarLoc(i) - oGlass.StartX
                    End If
                Else
                    SpaceBet(i) = BarLoc(i) - BarLoc(i - 1)
                End If


                If i = UBound(BarLoc) Then
                    If InStr(VertHoriz, "H") > 0 Then
                        SpaceBet(i + 1) = oGlass.StartY + oGlass.Height - BarLoc(i)
                    Else
                        SpaceBet(i + 1) = oGlass.StartX + oGlass.Width - BarLoc(i)
                    End If
                End If
            Next


            LastWSpace = 0
            ' Only the interior gaps are rounded, and the rounding error is collected. Half of it
            ' then goes to each end gap, and the bars are rebuilt from the first gap. Example:
            ' width 10, bars at 3.3 and 6.7. The middle gap 3.4 becomes 3.40625, leaving -0.00625,
            ' so the bars move to 3.296875 and 6.703125.
            For i = 1 To UBound(SpaceBet) - 1
                LastWSpace = LastWSpace + (SpaceBet(i) - CLng(SpaceBet(i) / Tolerance) * Tolerance)
                SpaceBet(i) = CLng(SpaceBet(i) / Tolerance) * Tolerance
            Next
            SpaceBet(0) += LastWSpace / 2
            SpaceBet(UBound(SpaceBet)) += LastWSpace / 2

            For i = 0 To UBound(BarLoc)
                If i = 0 Then
                    If InStr(VertHoriz, "H") > 0 Then
                        BarLoc(i) = oGlass.StartY + SpaceBet(i)
                    Else
                        BarLoc(i) = oGlass.StartX + SpaceBet(i)
                    End If
                Else
                    BarLoc(i) = BarLoc(i - 1) + SpaceBet(i)
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Replaces both the pattern's and the window's pane list, so both keep pointing to the same
    ''' list.
    ''' </summary>
    Public Sub ReorderGlass(Optional ByVal ResetToOriginal As Boolean = False)
        Dim FullGlassList As New GlassList
        FullGlassList = ReorderGlass(Me.glass, ResetToOriginal)
        If Not IsNothing(FullGlassList) Then
            Me.glass = FullGlassList
            Me.window.glass = FullGlassList
        End If
    End Sub
    ''' <summary>
    ''' With ResetToOriginal, returns the list saved in OrigWindowGlassList. Otherwise it uses
    ''' CustomReorderGlass. If that returns Nothing, a two-pane list is swapped and any other count
    ''' is returned unchanged.
    ''' </summary>
    Public Function ReorderGlass(ByVal FullGlassList As GlassList, Optional ByVal ResetToOriginal As Boolean = False) As GlassList
        Dim OrigGL As GlassList
        If ResetToOriginal Then
            'reset glass to original
            ReorderGlass = New GlassList
            ReorderGlass = Me.OrigWindowGlassList
        Else
            OrigGL = FullGlassList
            Dim NewGlassList As GlassList = CustomReorderGlass(Me.window, OrigGL)
            If IsNothing(NewGlassList) Then
                Select Case FullGlassList.Count
                    Case 2
                        'default function: triangle below rectangle (multiple below multiple)
                        NewGlassList = New GlassList
                        NewGlassList.Add(FullGlassList.Item(1))
                        NewGlassList.Add(FullGlassList.Item(0))
                    Case Else
                        'no other reorder function has been built
                        NewGlassList = OrigGL
                End Select
            End If
            ReorderGlass = NewGlassList
        End If

    End Function

    ''' <summary>
    ''' Does anything only when the structure draws to cut length and its bar thickness is positive.
    ''' The outline is offset by CopingOffset from either the glass segments or the DO segments,
    ''' depending on the coping start point.
    ''' </summary>
    Public Sub GetCutLengthGlass(ByVal oGlass As Glass, ByRef GBStructure As baseGrilleStructure)
        Dim DrawOnly As New SegmentList

        If GBStructure.DrawToCutLength And GBStructure.BarThickness > 0 Then
            DrawOnly = New SegmentList
            GBStructure.GBList = New GrilleBarList
            With GBStructure
                Select Case .CopingStartPoint
                    Case DivisionStartPointEnum.Glass
                        GBStructure.GBList = DrawSurround(oGlass.GlassSegments, oGlass.GlassShape, .CopingOffset, .CopingOffset, .CopingOffset, _
                                                          0, 0, 0, DrawOnly)
                    Case Else
                        GBStructure.GBList = DrawSurround(oGlass.DOSegments, oGlass.GlassShape, .CopingOffset, .CopingOffset, .CopingOffset, _
                                                         0, 0, 0, DrawOnly)
                End Select


                ' When the outline produced segments, a new Glass copies this pane's geometry but
                ' takes its DO extents and DO segments from the outline, so the bars are cut
                ' against the offset shape.
                If DrawOnly.Count > 0 Then
                    .Glass = New Glass
                    GetOAValues(DrawOnly, .Glass.DOStartX, .Glass.DOStartY, .Glass.DOWidth, .Glass.DOHeight)
                    .Glass.GlassFacing = oGlass.GlassFacing
                    .Glass.GlassSegments = oGlass.GlassSegments
                    .Glass.GlassShape = oGlass.GlassShape
                    .Glass.Height = oGlass.Height
                    .Glass.StartX = oGlass.StartX
                    .Glass.StartY = oGlass.StartY
                    .Glass.Width = oGlass.Width
                    .Glass.DOSegments = DrawOnly
                End If
            End With
        End If
    End Sub

End Class
