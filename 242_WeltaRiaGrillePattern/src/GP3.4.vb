' Bar spacing, pane question lists, pane labels and bar geometry for the GP3 grille pattern, which
' builds on clsGrillePattern. Validate_Questions adds any missing pattern-level questions (a
' hidden "Standard" list and six "Specify" float questions). It then gives any pane whose question
' list differs a fresh clone of the pattern list, restoring earlier answers by backend name.
' ValidateGAIandGlass locks or unlocks each pane's "Grille Division Type" from a per-pane Boolean
' array. GetGlassDescription and SetGlassQuestionDescriptions put position labels in front of
' question names. The GetXxxGrilleBar wrappers build a bar on the main glass, then take segments
' from surround and spacer glass when those yield any.
#Region "Imports"

Imports WeltaRia.CommonLibrary
Imports ZALDETIA.Window.ClassLibrary
#End Region
Partial Public Class GP3
    Inherits clsGrillePattern


#Region "Variable Declarations"


#End Region

#Region "Set Prairie Number"

#Region "SetStandardPrairieNum"
    ''' <summary>
    ''' Writes one bar size into every pane, taken as the larger of the size from
    ''' GetStandardPrairieSize and the joinery minimum. It also stores the bar-to-bar opening that
    ''' the same call produced.
    ''' </summary>
    Private Sub SetStandardPrairieNum()
        Dim StdPrairie As Single
        Dim BarToBarDO As Single
        Dim HorizontalSpacing As Boolean
        Dim lBarToBarDO As Single
        Dim ostglass As Glass
        Dim oGlass As Glass

        ' JoineryI.MinDaylightOpening acts as the floor for the size written below.
        lBarToBarDO = JoineryI.MinDaylightOpening

        'GetStandardPrairieSize
        GetStandardPrairieSize(HorizontalSpacing, StdPrairie, BarToBarDO)

        'If the number generated with GetStardardPrairieSize is larger that the custom number
        'set it, otherwise use the larger BarToBarDO from the window
        If StdPrairie > lBarToBarDO Then
            StdPrairie = StdPrairie
        Else
            ' The result is the larger of the two values. For example, a standard size of 3.5
            ' against a minimum of 4 gives 4, while 5 against 4 keeps 5. When they are equal the
            ' minimum is taken, which is the same number.
            StdPrairie = lBarToBarDO
        End If


        ' HorizontalSpacing, as left after the GetStandardPrairieSize call, decides the target.
        ' When True, the size goes into both the vertical and horizontal daylight-opening
        ' questions; when False, it goes into "Grille Bar Spacing".
        If HorizontalSpacing Then
            'set vertical bar spacing
            For Each ostglass In glass
                ostglass.Questions("Vertical Bar Daylight Opening").CurrentFloatValue = StdPrairie
                ostglass.Questions("Horizontal Bar Daylight Opening").CurrentFloatValue = StdPrairie
            Next
        Else
            'set horizontal bar spacing
            For Each ostglass In glass
                ostglass.Questions("Grille Bar Spacing").CurrentFloatValue = StdPrairie
                ostglass.Questions("Grille Bar Spacing").CurrentFloatValue = StdPrairie
            Next
        End If
        ' This stores BarToBarDO exactly as GetStandardPrairieSize produced it, without the
        ' minimum applied above.
        For Each oGlass In glass
            oGlass.Questions("Bar to Bar Daylight Opening").CurrentFloatValue = BarToBarDO
        Next
    End Sub
#End Region

#End Region

#Region " Validate "

#Region "ValidateGAI (method overload)"
    ''' <summary>
    ''' Parameterless entry point: starts by assuming every pane allows grilles and lets the array
    ''' overload clear entries. It then turns each pane's verdict into the state of its "Grille
    ''' Division Type" question.
    ''' </summary>
    Private Sub ValidateGAIandGlass()
        ' One flag per pane; index i matches glass(i) in the loop below.
        Dim gaiArray(glass.Count - 1) As Boolean
        Dim i As Integer
        Dim qDiv As Question

        ' Every entry starts True, so a pane stays enabled unless the overload sets its flag to
        ' False.
        For i = 0 To UBound(gaiArray)
            gaiArray(i) = True
        Next

        ' Changes the overload makes to the array's elements are visible here, because arrays are
        ' passed by reference to their contents.
        ValidateGAIandGlass(gaiArray)

        For i = 0 To glass.Count - 1
            qDiv = glass(i).Questions("Grille Division Type")

            If gaiArray(i) = True Then
                ' Only a locked question had its answer forced to "None" by the False branch, so
                ' only a locked one is restored. It gets "Typical" when that answer is visible,
                ' otherwise "Custom". An already unlocked pane keeps whatever the user chose.
                If qDiv.Locked Then
                    If qDiv.Answers("Typical").Visible Then
                        qDiv.CurrentAnswer = qDiv.Answers("Typical")
                    Else
                        qDiv.CurrentAnswer = qDiv.Answers("Custom")
                    End If
                End If

                qDiv.Locked = False
            Else
                ' A disallowed pane is forced to "None" and locked. The lock also marks it for the
                ' restore step on a later pass that allows it again.
                qDiv.CurrentAnswer = qDiv.Answers("None")
                qDiv.Locked = True

            End If
        Next
    End Sub

#End Region

#Region "Validate_Questions"
    ''' <summary>
    ''' Keeps the pattern's master Questions list complete. It then makes each pane's own question
    ''' list match the master, keeping the pane's earlier answers wherever the same question and
    ''' answer still exist.
    ''' </summary>
    Private Sub Validate_Questions()
        Dim ostglass As Glass
        Dim LookforNewOrChange As Boolean
        Dim AnswerCount As Integer
        Dim oAns As Answer
        Dim oQuestion As Question

        Dim QTypToCheck As String
        Dim QNumToCheck As Integer
        Dim xArray() As String
        Dim yArray() As String
        Dim QTypCount As Integer

        ' When there is no engine, nothing happens here. An engine with no steps gets SetupSteps
        ' once; one that already has steps is left alone.
        If GrilleEngine Is Nothing Then
        ElseIf GrilleEngine.Steps.Count = 0 Then
            GrilleEngine.SetupSteps()
        End If

        ' Creates the hidden "Standard" list question with answers "Yes" and "No". Each answer
        ' uses the same text for its backend name, display name and string value. No current
        ' answer is chosen here.
        If Questions("Standard") Is Nothing Then
            oQuestion = New Question()
            oQuestion.BackendName = "Standard"
            oQuestion.DisplayName = oQuestion.BackendName
            oQuestion.QuestionType = QuestionTypes.List
            oQuestion.Visible = False
            oAns = New Answer
            oAns.BackendName = "Yes"
            oAns.DisplayName = oAns.BackendName
            oAns.StringValue = oAns.BackendName
            oQuestion.Answers.Add(oAns)

            oAns = New Answer
            oAns.BackendName = "No"
            oAns.DisplayName = oAns.BackendName
            oAns.StringValue = oAns.BackendName
            oQuestion.Answers.Add(oAns)

            Questions.Add(oQuestion)
        End If

        'Custom Check
        For QTypCount = 0 To 1
            ' Pass 0 handles "Vertical" and pass 1 handles "Horizontal".
            If QTypCount = 0 Then
                QTypToCheck = "Vertical"
            Else
                QTypToCheck = "Horizontal"
            End If

            'set number of numbers
            For QNumToCheck = 1 To 3
                ' Checks names "Vertical Specify 1" through "Horizontal Specify 3" and adds only
                ' the missing ones, so calling this again does not create duplicates.
                If Questions(QTypToCheck & " Specify " & QNumToCheck) Is Nothing Then
                    'Need to make the new questions
                    oQuestion = New Question
                    oQuestion.BackendName = QTypToCheck & " Specify " & QNumToCheck
                    oQuestion.DisplayName = QTypToCheck & " Specify " & QNumToCheck
                    oQuestion.QuestionType = QuestionTypes.FloatQ
                    oQuestion.Visible = True
                    Questions.Add(oQuestion)
                End If
            Next
        Next


        ' For each pane, decide whether its question list has drifted from the master list before
        ' rebuilding it.
        For Each ostglass In glass
            LookforNewOrChange = False
            'question count
            If ostglass.Questions.Count <> Questions.Count Then
                LookforNewOrChange = True
            Else
                ' Even with equal counts, the pane may lack a master question by name, hold a
                ' different number of answers, or lack an answer name. The first mismatch found
                ' ends the search.
                For Each oQuestion In Questions
                    If ostglass.Questions(oQuestion.BackendName) Is Nothing Then
                        LookforNewOrChange = True
                        Exit For
                    End If
                    If oQuestion.Answers.Count <> ostglass.Questions(oQuestion.BackendName).Answers.Count Then
                        LookforNewOrChange = True
                        Exit For
                    End If
                    For Each oAns In oQuestion.Answers
                        If ostglass.Questions(oQuestion.BackendName).Answers(oAns.BackendName) Is Nothing Then
                            LookforNewOrChange = True
                            Exit For
                        End If
                    Next
                    ' The Exit For inside the answer loop only leaves that loop; this line carries
                    ' the mismatch out of the question loop as well.
                    If LookforNewOrChange Then Exit For
                Next
            End If

            If LookforNewOrChange Then
                'Answers will need to be applied after Glass.Questions has been changed
                ReDim xArray(0)
                ReDim yArray(0)
                For Each oQuestion In ostglass.Questions
                    ' Both arrays grow by one for each question, so a question's name and its
                    ' saved value always share an index.
                    ReDim Preserve xArray(UBound(xArray) + 1)
                    ReDim Preserve yArray(UBound(yArray) + 1)
                    xArray(UBound(xArray)) = oQuestion.BackendName
                    Select Case oQuestion.QuestionType
                        Case QuestionTypes.FloatQ
                            ' Float values are saved as text through implicit conversion and
                            ' parsed back later, guarded by IsNumeric.
                            yArray(UBound(yArray)) = oQuestion.CurrentFloatValue
                        Case QuestionTypes.StringQ
                            yArray(UBound(yArray)) = oQuestion.CurrentStringValue
                        Case Else
                            ' For list questions the answer's backend name is saved. A question
                            ' with no current answer leaves its slot empty, so the restore loop
                            ' skips it.
                            If Not oQuestion.CurrentAnswer Is Nothing Then
                                yArray(UBound(yArray)) = oQuestion.CurrentAnswer.BackendName
                            End If
                    End Select
                Next

                'set the questions
                ostglass.Questions = CType(Questions.Clone, QuestionList)
                ' At this point the pane holds a clone of the master list with default answers, so
                ' the saved values must be reapplied below. A pane whose shape is still NotSet
                ' takes the window's type.
                If ostglass.GlassShape = WindowTypes.NotSet Then
                    ostglass.GlassShape = window.WindowType
                End If

                'if new questions, set the answers
                For AnswerCount = 0 To UBound(xArray)
                    ' An entry is restored only when both its name and value are non-empty. A
                    ' question that the master list no longer has is dropped, because of the
                    ' lookup check below. For example, if a pane had "Number Wide" = 3 and the
                    ' master gained "Standard", the counts differ, the values are saved, the list
                    ' is cloned, and 3 is written back.
                    If Len(xArray(AnswerCount)) > 0 And _
                    Len(yArray(AnswerCount)) > 0 Then
                        If Not ostglass.Questions(xArray(AnswerCount)) Is Nothing Then
                            Select Case ostglass.Questions(xArray(AnswerCount)).QuestionType
                                Case QuestionTypes.FloatQ
                                    If IsNumeric(yArray(AnswerCount)) Then
                                        ostglass.Questions(xArray(AnswerCount)).CurrentFloatValue = yArray(AnswerCount)
                                    End If
                                Case QuestionTypes.StringQ
                                    ostglass.Questions(xArray(AnswerCount)).CurrentStringValue = yArray(AnswerCount)
                                Case Else
                                    If ostglass.Questions(xArray(AnswerCount)).Answers.Count > 0 Then
                                        ' The answer is matched by its saved backend name. If that
                                        ' answer is no longer offered, the cloned default remains.
                                        If Not ostglass.Questions(xArray(AnswerCount)).Answers(yArray(AnswerCount)) Is Nothing Then
                                            ostglass.Questions(xArray(AnswerCount)).CurrentAnswer = ostglass.Questions(xArray(AnswerCount)).Answers(yArray(AnswerCount))
                                        End If
                                    End If
                            End Select
                        End If
                    End If
                Next

            End If
        Next

    End Sub

#End Region

#Region "SetGlassQDescription"
    ''' <summary>
    ''' Labels a pane by its place among all panes, matching by reference through GlassCompare. With
    ''' one pane, five or more panes, a pane that is not in the list, or a layout that no test
    ''' matches, no label is set and the result is Nothing.
    ''' </summary>
    Private Function GetGlassDescription(ByVal oglass As Glass, ByVal FullGlassList As GlassList, ByVal oWindow As AWindow) As String
        Dim tempDescription As String

        Select Case FullGlassList.Count
            Case 1
            Case 2
                ' Two panes are treated as a stack when one pane's mid-height (DOStartY + DOHeight
                ' / 2) lies below the other's DOStartY. The pane with the smaller Y is labelled
                ' "Lower". Example: pane 0 starts at Y 0 with height 20, so its mid-height of 10
                ' is below pane 1's start of 22, and pane 0 becomes "Lower". The X tests work the
                ' same way with width, and the smaller-X pane becomes "Left".
                If ((FullGlassList.Item(0).DOStartY + (FullGlassList.Item(0).DOHeight / 2)) < FullGlassList.Item(1).DOStartY) Then
                    'top-bottom
                    If GlassCompare(oglass, FullGlassList.Item(0)) Then
                        tempDescription = "Lower"
                    ElseIf GlassCompare(oglass, FullGlassList.Item(1)) Then
                        tempDescription = "Upper"
                    End If
                ElseIf ((FullGlassList.Item(1).DOStartY + (FullGlassList.Item(1).DOHeight / 2)) < FullGlassList.Item(0).DOStartY) Then
                    'bottom-top
                    If GlassCompare(oglass, FullGlassList.Item(1)) Then
                        tempDescription = "Lower"
                    ElseIf GlassCompare(oglass, FullGlassList.Item(0)) Then
                        tempDescription = "Upper"
                    End If
                ElseIf (FullGlassList.Item(0).DOStartX + (FullGlassList.Item(0).DOWidth / 2)) < FullGlassList.Item(1).DOStartX Then
                    'left-right
                    If GlassCompare(oglass, FullGlassList.Item(0)) Then
                        tempDescription = "Left"
                    ElseIf GlassCompare(oglass, FullGlassList.Item(1)) Then
                        tempDescription = "Right"
                    End If
                ElseIf FullGlassList.Item(1).DOStartX + (FullGlassList.Item(1).DOWidth / 2) < FullGlassList.Item(0).DOStartX Then
                    'right-left
                    If GlassCompare(oglass, FullGlassList.Item(1)) Then
                        tempDescription = "Left"
                    ElseIf GlassCompare(oglass, FullGlassList.Item(0)) Then
                        tempDescription = "Right"
                    End If
                End If
            Case 3
                Dim IsHorrizontalBars As Boolean = False
                Dim IsRightToLeft As Boolean = False
                ' With three panes only the first two are measured, to decide between a row and
                ' a stack and the row's direction. The labels below follow list order.
                If ((FullGlassList.Item(0).DOStartY + (FullGlassList.Item(0).DOHeight / 2)) < FullGlassList.Item(1).DOStartY) Then
                    'top-bottom
                ElseIf ((FullGlassList.Item(1).DOStartY + (FullGlassList.Item(1).DOHeight / 2)) < FullGlassList.Item(0).DOStartY) Then
                    'bottom-top
                ElseIf (FullGlassList.Item(0).DOStartX + (FullGlassList.Item(0).DOWidth / 2)) < FullGlassList.Item(1).DOStartX Then
                    'left-right
                    IsHorrizontalBars = True
                ElseIf FullGlassList.Item(1).DOStartX + (FullGlassList.Item(1).DOWidth / 2) < FullGlassList.Item(0).DOStartX Then
                    'right-left
                    IsHorrizontalBars = True
                    IsRightToLeft = True
                End If

                ' In a row, pane 0 is "Left" and pane 2 is "Right", swapped when pane 1 lies left
                ' of pane 0. When none of the four tests matched, IsHorrizontalBars stays False
                ' and the stack labels below are used.
                If IsHorrizontalBars Then
                    If GlassCompare(oglass, FullGlassList.Item(0)) Then
                        tempDescription = IIf(IsRightToLeft, "Right", "Left")
                    ElseIf GlassCompare(oglass, FullGlassList.Item(1)) Then
                        tempDescription = "Center"
                    ElseIf GlassCompare(oglass, FullGlassList.Item(2)) Then
                        tempDescription = IIf(IsRightToLeft, "Left", "Right")
                    End If
                Else
                    If GlassCompare(oglass, FullGlassList.Item(0)) Then
                        tempDescription = "Lower"
                    ElseIf GlassCompare(oglass, FullGlassList.Item(1)) Then
                        tempDescription = "Center"
                    ElseIf GlassCompare(oglass, FullGlassList.Item(2)) Then
                        tempDescription = "Upper"
                    End If
                End If
            ' Four panes are labelled as a left-to-right row purely by list order; no positions
            ' are read.
            Case 4
                If GlassCompare(oglass, FullGlassList.Item(0)) Then
                    tempDescription = "Left"
                ElseIf GlassCompare(oglass, FullGlassList.Item(1)) Then
                    tempDescription = "Left Center"
                ElseIf GlassCompare(oglass, FullGlassList.Item(2)) Then
                    tempDescription = "Right Center"
                ElseIf GlassCompare(oglass, FullGlassList.Item(3)) Then
                    tempDescription = "Right"
                End If
            Case Else
                'must have sash bars to the inv side of glass segments
        End Select

        Return tempDescription

    End Function

    ''' <summary>
    ''' Puts the pane's label in front of the display name of each division-related question the
    ''' pane has. qVisible is applied to the questions in InVQuestions.
    ''' </summary>
    Private Sub SetGlassQuestionDescriptions(ByVal oGlass As Glass, ByVal GlassDescription As String, _
                                                    ByVal qVisible As Boolean)
        Dim oQuestion As Question
        Dim qName As String
        Dim DVQuestions() As String = Split("Grille Division Type,Number Wide,Number High,Horizontal Bars,Vertical Bars", ",")
        Dim InVQuestions() As String = Split("", ",")

        ' Trims the label and adds one separating space. For example, "  Upper" becomes "Upper ",
        ' which gives "Upper Number Wide".
        If Len(GlassDescription) > 0 Then
            GlassDescription = GlassDescription.Trim()
            GlassDescription &= " "
        End If


        ' With an empty label but qVisible True, each display name is reset to its bare backend
        ' name, which removes any earlier prefix.
        If Len(GlassDescription) > 0 Or qVisible Then
            For Each qName In DVQuestions
                oQuestion = oGlass.Questions(qName)
                If Not IsNothing(oQuestion) Then
                    ' The display name is built from the backend name rather than the current
                    ' display name, so repeated calls never stack prefixes.
                    qName = oQuestion.BackendName
                    oQuestion.DisplayName = GlassDescription & qName
                End If
            Next
        End If


        For Each qName In InVQuestions
            oQuestion = oGlass.Questions(qName)
            If Not IsNothing(oQuestion) Then
                oQuestion.Visible = qVisible
            End If
        Next
    End Sub

#End Region

#Region "GlassCompare "
    ''' <summary>
    ''' True only when both arguments are the same object instance. Two distinct panes with
    ''' identical geometry do not match.
    ''' </summary>
    Private Function GlassCompare(ByVal Glass1 As Glass, ByVal Glass2 As Glass) As Boolean
        Dim Match As Boolean = False
        If Glass1 Is Glass2 Then
            Match = True
        End If
        Return (Match)
    End Function
#End Region

#End Region

#Region " GetLineGrilleBars"
    ''' <summary>
    ''' Builds a straight bar through a point at an angle on the main glass. The result's segments
    ''' can then be replaced by those from the surround glass, and its internal segments by those
    ''' from the spacer glass.
    ''' </summary>
    Public Overloads Function GetLineGrilleBar(ByVal xPoint As Single, ByVal yPoint As Single, ByVal angle As Single, _
                                   ByVal BarThickness As Single, ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, _
                                   ByVal oSpacerGlass As Glass, ByVal JoineryType As JoineryInfo) As GrilleBar
        Dim GB As GrilleBar
        Dim ISGB As GrilleBar
        ' When the joinery has an internal bar thickness, the main-glass call also produces
        ' internal segments at that thickness.
        If JoineryType.InternalBarThickness > 0 Then
            GB = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, JoineryType.InternalBarThickness)
        Else
            GB = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness)
        End If

        ' The surround glass result replaces only the visible segments, and only when it yields at
        ' least one. Otherwise the main glass segments remain, and internal segments are never
        ' touched here.
        If Not oSurroundGlass Is Nothing Then
            Dim DGB As GrilleBar
            DGB = oSurroundGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness)
            If DGB.GrilleBarSegments.Count > 0 Then
                GB.GrilleBarSegments = DGB.GrilleBarSegments
            End If
        End If
        ' Spacer-glass internal segments are used only when there is an internal thickness, the
        ' joinery draws internal bars to the inside spacer, and spacer glass is given. Even then,
        ' an empty result leaves the main glass's internal segments.
        If JoineryType.InternalBarThickness > 0 And JoineryType.InternalDrawn2InsideSpacer And Not (oSpacerGlass Is Nothing) Then
            ISGB = oSpacerGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, JoineryType.InternalBarThickness)
            If ISGB.GrilleBarSegmentsInternal.Count > 0 Then
                GB.GrilleBarSegmentsInternal = ISGB.GrilleBarSegmentsInternal
            End If
        End If
        Return (GB)
    End Function

    ''' <summary>
    ''' Same layering as the point-and-angle overload, passing a Boolean start flag and a single
    ''' touch object through to each glass call.
    ''' </summary>
    Public Overloads Function GetLineGrilleBar(ByVal xPoint As Single, ByVal yPoint As Single, ByVal angle As Single, _
                            ByVal BarThickness As Single, ByVal startTouch As Boolean, ByVal TouchObj As Object, _
                            ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, _
                                            ByVal oSpacerGlass As Glass, ByVal JoineryType As JoineryInfo) As GrilleBar
        Dim GB As GrilleBar
        Dim ISGB As GrilleBar
        If JoineryType.InternalBarThickness > 0 Then
            GB = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, TouchObj, JoineryType.InternalBarThickness)
        Else
            GB = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, TouchObj)
        End If

        If Not oSurroundGlass Is Nothing Then
            Dim DGB As GrilleBar
            DGB = oSurroundGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, TouchObj)
            If DGB.GrilleBarSegments.Count > 0 Then
                GB.GrilleBarSegments = DGB.GrilleBarSegments
            End If
        End If
        If JoineryType.InternalBarThickness > 0 And JoineryType.InternalDrawn2InsideSpacer And Not (oSpacerGlass Is Nothing) Then
            ISGB = oSpacerGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, TouchObj, JoineryType.InternalBarThickness)
            If ISGB.GrilleBarSegmentsInternal.Count > 0 Then
                GB.GrilleBarSegmentsInternal = ISGB.GrilleBarSegmentsInternal
            End If
        End If
        Return (GB)
    End Function
    ''' <summary>
    ''' Same layering, with separate start and end touch objects handed to every glass call.
    ''' </summary>
    Public Overloads Function GetLineGrilleBar(ByVal xPoint As Single, ByVal yPoint As Single, ByVal angle As Single, _
                            ByVal BarThickness As Single, ByVal startTouch As Object, ByVal endTouch As Object, _
                            ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, ByVal JoineryType As JoineryInfo) As GrilleBar
        Dim GB As GrilleBar
        Dim ISGB As GrilleBar
        If JoineryType.InternalBarThickness > 0 Then
            GB = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, endTouch, JoineryType.InternalBarThickness)
        Else
            GB = oGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, endTouch)
        End If

        If Not oSurroundGlass Is Nothing Then
            Dim DGB As GrilleBar
            DGB = oSurroundGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, endTouch)
            If DGB.GrilleBarSegments.Count > 0 Then
                GB.GrilleBarSegments = DGB.GrilleBarSegments
            End If
        End If
        If JoineryType.InternalBarThickness > 0 And JoineryType.InternalDrawn2InsideSpacer And Not (oSpacerGlass Is Nothing) Then
            ISGB = oSpacerGlass.GetLineGrilleBar(xPoint, yPoint, angle, BarThickness, startTouch, endTouch, JoineryType.InternalBarThickness)
            If ISGB.GrilleBarSegmentsInternal.Count > 0 Then
                GB.GrilleBarSegmentsInternal = ISGB.GrilleBarSegmentsInternal
            End If
        End If
        Return (GB)
    End Function

    ''' <summary>
    ''' Arc version of the same layering: main glass first, surround glass for visible segments,
    ''' spacer glass for internal segments, each used only when non-empty.
    ''' </summary>
    Public Overloads Function GetRadiusGrilleBar(ByVal CenterX As Single, _
                ByVal CenterY As Single, ByVal radius As Single, ByVal startAngle As Single, ByVal BarThickness As Single, _
                ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, ByVal JoineryType As JoineryInfo) As GrilleBar
        Dim GB As GrilleBar
        Dim ISGB As GrilleBar
        If JoineryType.InternalBarThickness > 0 Then
            GB = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, JoineryType.InternalBarThickness)
        Else
            GB = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness)
        End If
        If Not oSurroundGlass Is Nothing Then
            Dim DGB As GrilleBar
            DGB = oSurroundGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness)
            If DGB.GrilleBarSegments.Count > 0 Then
                GB.GrilleBarSegments = DGB.GrilleBarSegments
            End If
        End If
        If JoineryType.InternalBarThickness > 0 And JoineryType.InternalDrawn2InsideSpacer And Not (oSpacerGlass Is Nothing) Then
            ISGB = oSpacerGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, JoineryType.InternalBarThickness)
            If ISGB.GrilleBarSegmentsInternal.Count > 0 Then
                GB.GrilleBarSegmentsInternal = ISGB.GrilleBarSegmentsInternal
            End If
        End If
        Return (GB)
    End Function
    ''' <summary>
    ''' Arc bar with a Boolean start flag and one touch object, layered across main, surround and
    ''' spacer glass as in the other wrappers.
    ''' </summary>
    Public Overloads Function GetRadiusGrilleBar(ByVal CenterX As Single, _
                    ByVal CenterY As Single, ByVal radius As Single, ByVal startAngle As Single, _
                    ByVal BarThickness As Single, ByVal startTouch As Boolean, ByVal touchObject As Object, _
                    ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, _
                    ByVal oSpacerGlass As Glass, ByVal JoineryType As JoineryInfo) As GrilleBar
        Dim GB As GrilleBar
        Dim ISGB As GrilleBar
        If JoineryType.InternalBarThickness > 0 Then
            GB = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, touchObject, JoineryType.InternalBarThickness)
        Else
            GB = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, touchObject)
        End If

        If Not oSurroundGlass Is Nothing Then
            Dim DGB As GrilleBar
            DGB = oSurroundGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, touchObject)
            If DGB.GrilleBarSegments.Count > 0 Then
                GB.GrilleBarSegments = DGB.GrilleBarSegments
            End If
        End If
        If JoineryType.InternalBarThickness > 0 And JoineryType.InternalDrawn2InsideSpacer And Not (oSpacerGlass Is Nothing) Then
            ISGB = oSpacerGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, touchObject, JoineryType.InternalBarThickness)
            If ISGB.GrilleBarSegmentsInternal.Count > 0 Then
                GB.GrilleBarSegmentsInternal = ISGB.GrilleBarSegmentsInternal
            End If
        End If
        Return (GB)
    End Function
    ''' <summary>
    ''' Arc bar bounded by start and end touch objects, layered across main, surround and spacer
    ''' glass as in the other wrappers.
    ''' </summary>
    Public Overloads Function GetRadiusGrilleBar(ByVal CenterX As Single, _
                    ByVal CenterY As Single, ByVal radius As Single, ByVal startAngle As Single, _
                    ByVal BarThickness As Single, ByVal startTouch As Object, ByVal endTouch As Object, _
                    ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, _
                    ByVal oSpacerGlass As Glass, ByVal JoineryType As JoineryInfo) As GrilleBar
        Dim GB As GrilleBar
        Dim ISGB As GrilleBar
        If JoineryType.InternalBarThickness > 0 Then
            GB = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, endTouch, JoineryType.InternalBarThickness)
        Else
            GB = oGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, endTouch)
        End If

        If Not oSurroundGlass Is Nothing Then
            Dim DGB As GrilleBar
            DGB = oSurroundGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, endTouch)
            If DGB.GrilleBarSegments.Count > 0 Then
                GB.GrilleBarSegments = DGB.GrilleBarSegments
            End If
        End If
        If JoineryType.InternalBarThickness > 0 And JoineryType.InternalDrawn2InsideSpacer And Not (oSpacerGlass Is Nothing) Then
            ISGB = oSpacerGlass.GetRadiusGrilleBar(CenterX, CenterY, radius, startAngle, BarThickness, startTouch, endTouch, JoineryType.InternalBarThickness)
            If ISGB.GrilleBarSegmentsInternal.Count > 0 Then
                GB.GrilleBarSegmentsInternal = ISGB.GrilleBarSegmentsInternal
            End If
        End If
        Return (GB)
    End Function
    ''' <summary>
    ''' Full circle around a center, with the same main, surround and spacer layering; there is no
    ''' start angle or touch input.
    ''' </summary>
    Public Function GetFullCircleGrilleBar(ByVal CenterX As Single, _
                                                               ByVal CenterY As Single, _
                                                               ByVal radius As Single, _
                                                               ByVal BarThickness As Single, _
                                                               ByVal oGlass As Glass, _
                                                               ByVal oSurroundGlass As Glass, _
                                                               ByVal oSpacerGlass As Glass, _
                                                               ByVal JoineryType As JoineryInfo) As GrilleBar
        Dim GB As GrilleBar
        Dim ISGB As GrilleBar
        If JoineryType.InternalBarThickness > 0 Then
            GB = oGlass.GetFullCircleGrilleBar(CenterX, CenterY, radius, BarThickness, JoineryType.InternalBarThickness)
        Else
            GB = oGlass.GetFullCircleGrilleBar(CenterX, CenterY, radius, BarThickness)
        End If

        If Not oSurroundGlass Is Nothing Then
            Dim DGB As GrilleBar
            DGB = oSurroundGlass.GetFullCircleGrilleBar(CenterX, CenterY, radius, BarThickness)
            If DGB.GrilleBarSegments.Count > 0 Then
                GB.GrilleBarSegments = DGB.GrilleBarSegments
            End If
        End If
        If JoineryType.InternalBarThickness > 0 And JoineryType.InternalDrawn2InsideSpacer And Not (oSpacerGlass Is Nothing) Then
            ISGB = oSpacerGlass.GetFullCircleGrilleBar(CenterX, CenterY, radius, BarThickness, JoineryType.InternalBarThickness)
            If ISGB.GrilleBarSegmentsInternal.Count > 0 Then
                GB.GrilleBarSegmentsInternal = ISGB.GrilleBarSegmentsInternal
            End If
        End If
        Return (GB)
    End Function
    ''' <summary>
    ''' Bar between two explicit end points, with the same main, surround and spacer layering.
    ''' </summary>
    Public Function GetGenericLineGrilleBar(ByVal startX As Single, _
                            ByVal startY As Single, _
                            ByVal endX As Single, _
                            ByVal endY As Single, _
                            ByVal BarThickness As Single, _
                            ByVal oGlass As Glass, _
                            ByVal oSurroundGlass As Glass, _
                            ByVal oSpacerGlass As Glass, _
                            ByVal JoineryType As JoineryInfo) As GrilleBar
        Dim GB As GrilleBar
        Dim ISGB As GrilleBar
        If JoineryType.InternalBarThickness > 0 Then
            GB = oGlass.GetGenericLineGrilleBar(startX, startY, endX, endY, BarThickness, JoineryType.InternalBarThickness)
        Else
            GB = oGlass.GetGenericLineGrilleBar(startX, startY, endX, endY, BarThickness)
        End If

        If Not oSurroundGlass Is Nothing Then
            Dim DGB As GrilleBar
            DGB = oSurroundGlass.GetGenericLineGrilleBar(startX, startY, endX, endY, BarThickness)
            If DGB.GrilleBarSegments.Count > 0 Then
                GB.GrilleBarSegments = DGB.GrilleBarSegments
            End If
        End If
        If JoineryType.InternalBarThickness > 0 And JoineryType.InternalDrawn2InsideSpacer And Not (oSpacerGlass Is Nothing) Then
            ISGB = oSpacerGlass.GetGenericLineGrilleBar(startX, startY, endX, endY, BarThickness, JoineryType.InternalBarThickness)
            If ISGB.GrilleBarSegmentsInternal.Count > 0 Then
                GB.GrilleBarSegmentsInternal = ISGB.GrilleBarSegmentsInternal
            End If
        End If
        Return (GB)
    End Function
    ''' <summary>
    ''' Unlike the other wrappers, the glass here is never asked for internal segments directly.
    ''' With an internal thickness, a second scallop is built at that thickness and its ordinary
    ''' segments become the internal ones.
    ''' </summary>
    Public Function GetScallopGrilleBar(ByVal startX As Single, _
                                ByVal startY As Single, _
                                ByVal endX As Single, _
                                ByVal endY As Single, _
                                ByVal radius As Single, _
                                ByVal barThickness As Single, _
                                ByVal oGlass As Glass, _
                                ByVal oSurroundGlass As Glass, _
                                ByVal oSpacerGlass As Glass, _
                                ByVal JoineryType As JoineryInfo) As GrilleBar
        Dim GB As GrilleBar
        Dim ISGB As GrilleBar
        If JoineryType.InternalBarThickness > 0 Then
            GB = oGlass.GetScallopGrilleBar(startX, startY, endX, endY, radius, barThickness)
            ' The second call passes the internal thickness as the bar thickness; its
            ' GrilleBarSegments are then stored as the main bar's internal segments.
            ISGB = oGlass.GetScallopGrilleBar(startX, startY, endX, endY, radius, JoineryType.InternalBarThickness)
            GB.GrilleBarSegmentsInternal = ISGB.GrilleBarSegments
        Else
            GB = oGlass.GetScallopGrilleBar(startX, startY, endX, endY, radius, barThickness)
        End If

        If Not oSurroundGlass Is Nothing Then
            Dim DGB As GrilleBar
            DGB = oSurroundGlass.GetScallopGrilleBar(startX, startY, endX, endY, radius, barThickness)
            If DGB.GrilleBarSegments.Count > 0 Then
                GB.GrilleBarSegments = DGB.GrilleBarSegments
            End If
        End If
        ' The spacer result is read from GrilleBarSegments as well, and replaces the internal
        ' segments only when non-empty.
        If JoineryType.InternalBarThickness > 0 And JoineryType.InternalDrawn2InsideSpacer And Not (oSpacerGlass Is Nothing) Then
            ISGB = oSpacerGlass.GetScallopGrilleBar(startX, startY, endX, endY, radius, JoineryType.InternalBarThickness)
            If ISGB.GrilleBarSegments.Count > 0 Then
                GB.GrilleBarSegmentsInternal = ISGB.GrilleBarSegments
            End If
        End If
        Return (GB)
    End Function
#End Region

End Class
