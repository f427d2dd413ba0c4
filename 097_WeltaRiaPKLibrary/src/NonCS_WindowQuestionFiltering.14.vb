' Copies and mirrors grille settings from one window to another, and reads and writes the NFRC
' rating values kept on a window. CopyGrilles and MirrorGrilles run the same chain of steps. First
' a matching grille app and grille pattern are applied to the target. Then answers are carried
' over question by question, first on the grille app and then on each glass pane paired through
' GetMatchedGlass. GrilleEngine.ApplyGrilles is called last. Every step returns False on the first
' failure and adds a message to the caller's ErrorMessages list. Steps that already ran are not
' undone by this code. The NFRC members collect rating values into NFRCField lists, or write a
' rating into a question and then lock that question.
Option Explicit On

Imports WeltaRia
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.WindowClassLibrary
Imports ZALDETIA.ClassLibrary

Partial Public Class NonCS_WindowQuestionFiltering
    Inherits WeltaRia.VSAPKLibrary

    ''' <summary>
    ''' Builds the list in a fixed order (CPD, U-Factor, SHGC, VT, CR, AL) and skips any key the
    ''' window lacks. A null window or null rating list gives an empty list, never Nothing. For
    ''' example, a window holding only "VT" and "U-Value" yields two fields: U-Factor first, then
    ''' VT.
    ''' </summary>
    Public Overridable Function NFRCGetRatingFields(ByVal sourceWindow As WeltaRia.AWindow) As List(Of NFRCField)
        Dim Result As List(Of NFRCField) = New List(Of NFRCField)

        ' Documentation indicates CPD needs to be uppercase (probably due to case-sensitivity in the source NFRC database).  Everything else uses uppercase as well by default.
        If (Not sourceWindow Is Nothing AndAlso Not sourceWindow.PerformanceRatingValues Is Nothing) Then
            Dim RatingValues As PerformanceRatingValueList = sourceWindow.PerformanceRatingValues
            If (RatingValues.Contains("CPD")) Then Result.Add(New NFRCField("CPD", RatingValues.Item("CPD").DisplayTextValue))
            ' The stored key "U-Value" is published under the field name "U-Factor", the same name
            ' NFRCGetUnitQuestionPrefix looks for in the Ratings question group. Every other key
            ' keeps its name.
            If (RatingValues.Contains("U-Value")) Then Result.Add(New NFRCField("U-Factor", RatingValues.Item("U-Value").DisplayTextValue))
            If (RatingValues.Contains("SHGC")) Then Result.Add(New NFRCField("SHGC", RatingValues.Item("SHGC").DisplayTextValue))
            If (RatingValues.Contains("VT")) Then Result.Add(New NFRCField("VT", RatingValues.Item("VT").DisplayTextValue))
            If (RatingValues.Contains("CR")) Then Result.Add(New NFRCField("CR", RatingValues.Item("CR").DisplayTextValue))
            If (RatingValues.Contains("AL")) Then Result.Add(New NFRCField("AL", RatingValues.Item("AL").DisplayTextValue))
        End If

        Return Result
    End Function

    ''' <summary>
    ''' Overridable hook with an empty body, so on this class a call has no effect. The other
    ''' SetNFRCCalculatedQuestion overloads take a Question and do not route through this one.
    ''' </summary>
    Public Overridable Sub SetNFRCCalculatedQuestion(ByVal sourceWindow As WeltaRia.AWindow, ByVal extraFieldData As String)
    End Sub

    ''' <summary>
    ''' Result starts as String.Empty and stays that way for a null window, a missing "Ratings"
    ''' group, or a window whose SubUnitType is All. Otherwise the prefix is joined onto "U-Factor"
    ''' to confirm that the Ratings group holds such a question. If it does not, the result is reset
    ''' to String.Empty.
    ''' </summary>
    Public Function NFRCGetUnitQuestionPrefix(ByVal sourceWindow As WeltaRia.AWindow) As String
        Dim Result As String = String.Empty
        If (Not sourceWindow Is Nothing) Then
            Dim RatingQG As WeltaRia.QuestionGroup = sourceWindow.QuestionGroups.Item("Ratings")
            If (Not RatingQG Is Nothing) Then
                If sourceWindow.SubUnitType <> SubUnitTypes.All Then
                    Result = ""
                    If (RatingQG.Questions.Item(Result & "U-Factor") Is Nothing) Then Result = String.Empty
                End If
            End If
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Formats the header from the index and the window's short description. For example,
    ''' WindowIndex 3 with ShortDescription "Casement" gives "Unit 3: Casement".
    ''' </summary>
    Public Overridable Function GetNFRCHistoryHeader(ByVal parameters As GetNFRCHistoryHeaderParams) As String
        Return String.Format("Unit {0}: {1}", parameters.WindowIndex, parameters.SourceWindow.ShortDescription)
    End Function

    ''' <summary>
    ''' Converts the Single to text and forwards to the String overload, which performs the actual
    ''' write. The conversion uses the current culture, and so does the Single.TryParse in that
    ''' overload, so a Float question gets the same value back; for example, 0.3 becomes "0.3" and
    ''' is parsed back to 0.3.
    ''' </summary>
    Private Sub SetNFRCCalculatedQuestion(ByVal sourceWindow As WeltaRia.AWindow, ByVal nfrcQuestion As WeltaRia.Question, ByVal rating As Single)
        If (Not nfrcQuestion Is Nothing AndAlso Not sourceWindow Is Nothing) Then
           SetNFRCCalculatedQuestion(sourceWindow, nfrcQuestion, rating.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Writes the rating into the question in the form its type expects, then locks the question.
    ''' It may also hide the question when the rating text is "-1" or empty. Nothing happens if
    ''' either argument is Nothing. Question types other than Float, FreeForm, SingleSelect and
    ''' MultiSelect get no value, but they are still locked and can still be hidden.
    ''' </summary>
    Public Overridable Sub SetNFRCCalculatedQuestion(ByVal sourceWindow As WeltaRia.AWindow, ByVal nfrcQuestion As WeltaRia.Question, ByVal rating As String)
        If (Not nfrcQuestion Is Nothing AndAlso Not sourceWindow Is Nothing) Then
            Select Case nfrcQuestion.QuestionType

                Case QuestionTypes.Float
                    ' Text that does not parse falls back to -1. For example, "0.27" stores 0.27,
                    ' while "n/a" stores -1.
                    Dim FloatRating As Single = -1
                    If (Not Single.TryParse(rating, FloatRating)) Then FloatRating = -1
                    nfrcQuestion.SetCurrentFloatValueAndAnsweredBy(FloatRating, AnsweredBy.User)

                Case QuestionTypes.FreeForm
                    nfrcQuestion.SetCurrentStringValueAndAnsweredBy(rating, AnsweredBy.User)

                ' For select questions the rating text is used as the answer name, so it must
                ' match an answer's name exactly for a selection to be made.
                Case QuestionTypes.SingleSelect, QuestionTypes.MultiSelect
                    nfrcQuestion.SetCurrentAnswerByAnswerNameAndAnsweredBy(rating, AnsweredBy.User)

            End Select

            ' Locking both flags marks the value as calculated rather than user-editable. Clearing
            ' RequireAllUnitsInWindowSetSelected lets the write stand without every unit in the
            ' window set being selected.
            nfrcQuestion.Locked = True
            nfrcQuestion.CommonLocked = CommonLock.Locked
            nfrcQuestion.RequireAllUnitsInWindowSetSelected = False

            'Script to set " "Calculated" can be hide in order configurator", and set those questions invisible, except Priecision Coonfigurator
            Dim vWebPath As WebConfiguratorContext = sourceWindow.ParentWindowset.ParentWindowGroup.WebContext
            ' The visibility test checks the original rating text, not the parsed value. A Float
            ' question given "n/a" is stored as -1 but stays visible, because the text is neither
            ' "-1" nor empty. In the OrderConfigurator and Summary contexts the question is never
            ' hidden. The context is read through ParentWindowset.ParentWindowGroup, so the window
            ' must be attached to a window set and group.
            If (rating = "-1" OrElse rating = String.Empty) AndAlso
                Not (vWebPath = WebConfiguratorContext.OrderConfigurator OrElse _
                     vWebPath = WebConfiguratorContext.Summary) Then
                nfrcQuestion.Visible = False
            End If

        End If
    End Sub

    ''' <summary>
    ''' Passes the window and the six rating values by position to a library class function.
    ''' LibraryObject resolves that function from the number 230, the name "Description" and the
    ''' function name.
    ''' </summary>
    Private Sub UpdateWindowPerformanceRatingNFRCValues(ByVal window As WeltaRia.AWindow, _
                                                       ByVal uValue As Single, _
                                                       ByVal shgc As Single, _
                                                       ByVal cr As Single, _
                                                       ByVal vt As Single, _
                                                       ByVal al As Single, _
                                                       ByVal cpd As String)
        Me.LibraryObject.RunPKLibraryClassFunction(230, "Description", "UpdateWindowPerformanceRatingNFRCValues", window, uValue, shgc, cr, vt, al, cpd)
    End Sub

    ''' <summary>
    ''' Same dispatch as the overload above, but to the "ExtraField" variant of the function, which
    ''' receives only the window and a single text value.
    ''' </summary>
    Private Sub UpdateWindowPerformanceRatingNFRCValues(ByVal window As WeltaRia.AWindow, _
                                                       ByVal extraField As String)
        Me.LibraryObject.RunPKLibraryClassFunction(230, "Description", "UpdateWindowPerformanceRatingNFRCValuesExtraField", window, extraField)
    End Sub

#Region "COPY/MIRROR GRILLE FUNCTIONS"

    ''' <summary>
    ''' Overridable hook with an empty body; on this class it leaves the parameters untouched.
    ''' </summary>
    Public Overridable Sub ClassifyNomenclatureQuestions(ByVal param As ClassifyNomenclatureQuestionsParams)
    End Sub

    ''' <summary>
    ''' The only rule checked here is that both windows have the same number of glass panes. For
    ''' example, two panes against three returns False, whatever grilles either window has.
    ''' </summary>
    Public Overridable Function CanCopyGrilles(ByVal SourceWindow As AWindow, _
                                               ByVal TargetWindow As AWindow) As Boolean
        If SourceWindow.glass.Count <> TargetWindow.glass.Count Then
            Return False
        End If

        Return True
    End Function


    ''' <summary>
    ''' Checks run in order, and the first failure returns False. The target must have the grille
    ''' app and pattern (per TargetWindowHasGrilleAppAndPattern), the pane counts must match, and
    ''' the source pattern's GPI must map to one of the listed standard types. Any GPI that falls to
    ''' NotSpecified, such as 4, blocks mirroring.
    ''' </summary>
    Public Overridable Function CanMirrorGrilles(ByVal SourceWindow As AWindow, _
                                                 ByVal TargetWindow As AWindow) As Boolean
        If (Not TargetWindowHasGrilleAppAndPattern(SourceWindow, TargetWindow)) Then
            Return False
        End If

        If SourceWindow.glass.Count <> TargetWindow.glass.Count Then
            Return False
        End If

        If GetStandardPatternType(SourceWindow.Grillepattern) = StandardPatternTypes.NotSpecified Then
            Return False
        End If

        Return True
    End Function


    ''' <summary>
    ''' Steps run in this order: engine check, grille app, grille pattern, grille app answers, then
    ''' glass answers pane by pane. OrElse means the pattern step is skipped once the app step
    ''' fails. Each step that is switched off in CopyOptions reports success without changing
    ''' anything. ApplyGrilles is reached only when every step succeeds.
    ''' </summary>
    Public Overridable Function CopyGrilles(ByVal SourceWindow As AWindow, _
                                            ByVal TargetWindow As AWindow, _
                                            ByVal CopyOptions As CopyGrilleOptions, _
                                            ByVal ErrorMessages As IList(Of String)) As Boolean
        If (TargetWindow.GrilleEngine Is Nothing) Then
            ErrorMessages.Add("The grille engine does not exist on the target window.  Cannot apply grilles without a valid instance of the grille engine.")
            Return False
        End If
        If (Not CopyGrilleApp(SourceWindow, TargetWindow, CopyOptions, ErrorMessages)) OrElse _
            (Not CopyGrillePattern(SourceWindow, TargetWindow, CopyOptions, ErrorMessages)) Then
            Return False
        End If

        ' The apps are read only after the app and pattern steps have run, so the answer copy
        ' works on whatever app the target holds at that point.
        Dim SourceGrilleApp As AGrilleApp = SourceWindow.Grilleapp
        Dim TargetGrilleApp As AGrilleApp = TargetWindow.Grilleapp
        If (Not CopyGrilleAppQA(SourceGrilleApp, TargetGrilleApp, CopyOptions, ErrorMessages)) Then
            Return False
        End If

        ' Every target pane must pair with a source pane. One unmatched pane stops the whole copy
        ' with a message, even if earlier panes have already received answers.
        For Each TargetGlass As Glass In TargetWindow.glass
            Dim MatchedGlass As Glass = GetMatchedGlass(TargetWindow, TargetGlass, SourceWindow)
            If (Not MatchedGlass Is Nothing) Then
                If (Not CopyGlassQA(MatchedGlass, TargetGlass, CopyOptions, ErrorMessages)) Then
                    Return False
                End If
            Else
                ErrorMessages.Add("A matching glass object could not be found for one or more glass objects on the target window.")
                Return False
            End If
        Next

        ' Finally, apply changes to the target window
        TargetWindow.GrilleEngine.ApplyGrilles()
        Return True
    End Function

    ''' <summary>
    ''' Unlike CopyGrilles, the grille app and pattern are always matched here; no option flag skips
    ''' them. The null GrilleEngine check happens inside MatchGrilleApp and MatchGrillePattern. Each
    ''' pane's answers are then mirrored according to the target pattern's type and MirrorDirection.
    ''' </summary>
    Public Overridable Function MirrorGrilles(ByVal SourceWindow As AWindow, _
                                              ByVal TargetWindow As AWindow, _
                                              ByVal MirrorOptions As MirrorGrilleOptions, _
                                              ByVal MirrorDirection As MirrorGrilleDirections, _
                                              ByVal ErrorMessages As IList(Of String)) As Boolean
        If (Not MatchGrilleApp(SourceWindow, TargetWindow, MirrorOptions, ErrorMessages)) OrElse _
            (Not MatchGrillePattern(SourceWindow, TargetWindow, MirrorOptions, ErrorMessages)) Then
            Return False
        End If

        ' The patterns are captured after matching, so TargetGrillePattern is the pattern that
        ' MatchGrillePattern found by the source pattern's display name.
        Dim SourceGrilleApp As AGrilleApp = SourceWindow.Grilleapp
        Dim SourceGrillePattern As AGrillePattern = SourceWindow.Grillepattern
        Dim TargetGrilleApp As AGrilleApp = TargetWindow.Grilleapp
        Dim TargetGrillePattern As AGrillePattern = TargetWindow.Grillepattern
        If (Not MatchGrilleAppQA(SourceGrilleApp, TargetGrilleApp, MirrorOptions, ErrorMessages)) Then
            Return False
        End If

        For Each TargetGlass As Glass In TargetWindow.glass
            Dim MatchedGlass As Glass = GetMatchedGlass(TargetWindow, TargetGlass, SourceWindow)
            If (Not MatchedGlass Is Nothing) Then
                ' MirrorGlassQA picks its per-pattern routine from the target pattern's type. A
                ' pattern type it does not handle fails here with a message naming the pattern.
                If (Not MirrorGlassQA(SourceGrillePattern, TargetGrillePattern, MatchedGlass, TargetGlass, MirrorOptions, MirrorDirection, ErrorMessages)) Then
                    Return False
                End If
            Else
                ErrorMessages.Add("A matching glass object could not be found for one or more glass objects on the target window.")
                Return False
            End If
        Next

        ' Finally, apply changes to the target window
        TargetWindow.GrilleEngine.ApplyGrilles()
        Return True
    End Function

#Region "PATTERN FUNCTIONS"

    ''' <summary>
    ''' Maps the pattern's GPI code to a standard type. Codes with no case, such as 4 or 14, return
    ''' NotSpecified. CanMirrorGrilles and MirrorGlassQA both rely on that value to reject a
    ''' pattern.
    ''' </summary>
    Public Overridable Function GetStandardPatternType(ByVal SourceGrillePattern As AGrillePattern) As StandardPatternTypes
        Select Case SourceGrillePattern.GPI
            Case 0
                Return StandardPatternTypes.None
            Case 1
                Return StandardPatternTypes.Colonial
            Case 2
                Return StandardPatternTypes.Prairie
            Case 3
                Return StandardPatternTypes.DoublePrairie
            Case 5
                Return StandardPatternTypes.Ladder
            Case 10
                Return StandardPatternTypes.Sunburst
            Case 11
                Return StandardPatternTypes.Spoke
            Case 12
                Return StandardPatternTypes.Renaissance
            Case 13
                Return StandardPatternTypes.Gothic
            Case 15
                Return StandardPatternTypes.Scallops
            Case 25
                Return StandardPatternTypes.Diamond
            Case Else
                Return StandardPatternTypes.NotSpecified
        End Select
    End Function

#End Region

#Region "MATCH FUNCTIONS"

    ''' <summary>
    ''' Finds the target's grille app with the same DisplayName as the source's and applies it
    ''' through the target's grille engine. If the engine is missing, or no app of that name exists
    ''' on the target, a message is added and False is returned before anything is applied.
    ''' </summary>
    Private Function MatchGrilleApp(ByVal SourceWindow As AWindow, _
                                    ByVal TargetWindow As AWindow, _
                                    ByVal CopyMirrorOptions As ACopyMirrorGrilleOptions, _
                                    ByVal ErrorMessages As IList(Of String)) As Boolean
        If (TargetWindow.GrilleEngine Is Nothing) Then
            ErrorMessages.Add("The grille engine does not exist on the target window.  Cannot apply grilles without a valid instance of the grille engine.")
            Return False
        End If

        Dim SourceGrilleApp As AGrilleApp = SourceWindow.Grilleapp
        Dim TargetGrilleApp As AGrilleApp = TargetWindow.AllGrilleApps.Item(SourceGrilleApp.DisplayName)
        If (Not TargetGrilleApp Is Nothing) Then
            TargetWindow.GrilleEngine.ApplyGrilleAppToWindow(TargetWindow, TargetGrilleApp)
        Else
            ErrorMessages.Add("The grille app assigned to the source window could not be found on the target window.")
            Return False
        End If

        Return True
    End Function


    ''' <summary>
    ''' Same matching as MatchGrilleApp, but for grille patterns: it looks up AllGrillePatterns by
    ''' the source pattern's DisplayName and applies the result through ApplyGrillePatternToWindow.
    ''' </summary>
    Private Function MatchGrillePattern(ByVal SourceWindow As AWindow, _
                                        ByVal TargetWindow As AWindow, _
                                        ByVal CopyMirrorOptions As ACopyMirrorGrilleOptions, _
                                        ByVal ErrorMessages As IList(Of String)) As Boolean
        If (TargetWindow.GrilleEngine Is Nothing) Then
            ErrorMessages.Add("The grille engine does not exist on the target window.  Cannot apply grilles without a valid instance of the grille engine.")
            Return False
        End If

        Dim SourceGrillePattern As AGrillePattern = SourceWindow.Grillepattern
        Dim TargetGrillePattern As AGrillePattern = TargetWindow.AllGrillePatterns.Item(SourceGrillePattern.DisplayName)
        If (Not TargetGrillePattern Is Nothing) Then
            TargetWindow.GrilleEngine.ApplyGrillePatternToWindow(TargetWindow, TargetGrillePattern)
        Else
            ErrorMessages.Add("The grille pattern assigned to the source window could not be found on the target window.")
            Return False
        End If

        Return True
    End Function


    ''' <summary>
    ''' Walks the target app's questions and pairs each with the source question that has the same
    ''' BackendName. Target questions with no source partner, select questions whose source has no
    ''' current answer, and answers missing on the target are all skipped without a message. This
    ''' method therefore always returns True. For example, a source answer "Flat" is copied only if
    ''' the target question also has an answer whose BackendName is "Flat".
    ''' </summary>
    Private Function MatchGrilleAppQA(ByVal SourceApp As AGrilleApp, _
                                      ByVal TargetApp As AGrilleApp, _
                                      ByVal CopyMirrorOptions As ACopyMirrorGrilleOptions, _
                                      ByVal ErrorMessages As IList(Of String)) As Boolean
        For Each TargetQuestion As Question In TargetApp.Questions
            Dim SourceQuestion As Question = SourceApp.Questions.Item(TargetQuestion.BackendName)
            If (Not SourceQuestion Is Nothing) Then
                Select Case TargetQuestion.QuestionType
                    Case QuestionTypes.SingleSelect, QuestionTypes.MultiSelect
                        If (Not SourceQuestion.CurrentAnswer Is Nothing) Then
                            Dim TargetAnswer As Answer = TargetQuestion.Answers.Item(SourceQuestion.CurrentAnswer.BackendName)
                            If (Not TargetAnswer Is Nothing) Then
                                TargetQuestion.SetCurrentAnswerAndAnsweredBy(TargetAnswer, AnsweredBy.User)
                            End If
                        End If
                    ' FreeForm and Float values are copied as they are. Other question types are
                    ' left unchanged.
                    Case QuestionTypes.FreeForm
                        TargetQuestion.SetCurrentStringValueAndAnsweredBy(SourceQuestion.CurrentStringValue, AnsweredBy.User)
                    Case QuestionTypes.Float
                        TargetQuestion.SetCurrentFloatValueAndAnsweredBy(SourceQuestion.CurrentFloatValue, AnsweredBy.User)
                End Select
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Same pairing and copying as MatchGrilleAppQA, applied to one glass pane's questions. It
    ''' always returns True, and both the copy and mirror paths use it as their first per-pane step.
    ''' </summary>
    Private Function MatchGlassQA(ByVal SourceGlass As Glass, _
                                  ByVal TargetGlass As Glass, _
                                  ByVal CopyMirrorOptions As ACopyMirrorGrilleOptions, _
                                  ByVal ErrorMessages As IList(Of String)) As Boolean
        For Each TargetQuestion As Question In TargetGlass.Questions
            Dim SourceQuestion As Question = SourceGlass.Questions.Item(TargetQuestion.BackendName)
            If (Not SourceQuestion Is Nothing) Then
                Select Case TargetQuestion.QuestionType
                    Case QuestionTypes.SingleSelect, QuestionTypes.MultiSelect
                        If (Not SourceQuestion.CurrentAnswer Is Nothing) Then
                            Dim TargetAnswer As Answer = TargetQuestion.Answers.Item(SourceQuestion.CurrentAnswer.BackendName)
                            If (Not TargetAnswer Is Nothing) Then
                                TargetQuestion.SetCurrentAnswerAndAnsweredBy(TargetAnswer, AnsweredBy.User)
                            End If
                        End If
                    Case QuestionTypes.FreeForm
                        TargetQuestion.SetCurrentStringValueAndAnsweredBy(SourceQuestion.CurrentStringValue, AnsweredBy.User)
                    Case QuestionTypes.Float
                        TargetQuestion.SetCurrentFloatValueAndAnsweredBy(SourceQuestion.CurrentFloatValue, AnsweredBy.User)
                End Select
            End If
        Next

        Return True
    End Function

#End Region

#Region "COPY FUNCTIONS"

    ''' <summary>
    ''' With CopyGrilleApp off, this reports success and leaves the target's current grille app in
    ''' place.
    ''' </summary>
    Private Function CopyGrilleApp(ByVal SourceWindow As AWindow, _
                                   ByVal TargetWindow As AWindow, _
                                   ByVal CopyOptions As CopyGrilleOptions, _
                                   ByVal ErrorMessages As IList(Of String)) As Boolean
        If (CopyOptions.CopyGrilleApp = False) Then
            Return True
        End If

        Return MatchGrilleApp(SourceWindow, TargetWindow, CopyOptions, ErrorMessages)
    End Function


    ''' <summary>
    ''' With CopyGrillePattern off, this reports success and leaves the target's current pattern in
    ''' place.
    ''' </summary>
    Private Function CopyGrillePattern(ByVal SourceWindow As AWindow, _
                                       ByVal TargetWindow As AWindow, _
                                       ByVal CopyOptions As CopyGrilleOptions, _
                                       ByVal ErrorMessages As IList(Of String)) As Boolean
        If (CopyOptions.CopyGrillePattern = False) Then
            Return True
        End If

        Return MatchGrillePattern(SourceWindow, TargetWindow, CopyOptions, ErrorMessages)
    End Function


    ''' <summary>
    ''' With CopyGrilleAppQnA off, the target app's answers are left as they are.
    ''' </summary>
    Private Function CopyGrilleAppQA(ByVal SourceApp As AGrilleApp, _
                                     ByVal TargetApp As AGrilleApp, _
                                     ByVal CopyOptions As CopyGrilleOptions, _
                                     ByVal ErrorMessages As IList(Of String)) As Boolean
        If (CopyOptions.CopyGrilleAppQnA = False) Then
            Return True
        End If

        Return MatchGrilleAppQA(SourceApp, TargetApp, CopyOptions, ErrorMessages)
    End Function

    ''' <summary>
    ''' This step is controlled by the CopyGrillePatternQnA flag, because the answers it copies live
    ''' on each glass pane, not on the grille app.
    ''' </summary>
    Private Function CopyGlassQA(ByVal SourceGlass As Glass, _
                                 ByVal TargetGlass As Glass, _
                                 ByVal CopyOptions As CopyGrilleOptions, _
                                 ByVal ErrorMessages As IList(Of String)) As Boolean
        If (CopyOptions.CopyGrillePatternQnA = False) Then
            Return True
        End If

        Return MatchGlassQA(SourceGlass, TargetGlass, CopyOptions, ErrorMessages)
    End Function

#End Region

#Region "MIRROR FUNCTIONS"

    ''' <summary>
    ''' Dispatches on the target pattern's standard type, which may differ in name from the source's
    ''' only if the match found a different object. A type with no case, including NotSpecified,
    ''' adds a message naming the target pattern's DisplayName and returns False.
    ''' </summary>
    Private Function MirrorGlassQA(ByVal SourceGrillePattern As AGrillePattern, _
                                   ByVal TargetGrillePattern As AGrillePattern, _
                                   ByVal SourceGlass As Glass, _
                                   ByVal TargetGlass As Glass, _
                                   ByVal MirrorOptions As MirrorGrilleOptions, _
                                   ByVal MirrorDirection As MirrorGrilleDirections, _
                                   ByVal ErrorMessages As IList(Of String)) As Boolean
        Select Case GetStandardPatternType(TargetGrillePattern)
            Case StandardPatternTypes.None
                Return MirrorGlassQA_None(SourceGrillePattern, TargetGrillePattern, SourceGlass, TargetGlass, MirrorOptions, MirrorDirection, ErrorMessages)
            Case StandardPatternTypes.Colonial
                Return MirrorGlassQA_Colonial(SourceGrillePattern, TargetGrillePattern, SourceGlass, TargetGlass, MirrorOptions, MirrorDirection, ErrorMessages)
            Case StandardPatternTypes.Prairie
                Return MirrorGlassQA_Prairie(SourceGrillePattern, TargetGrillePattern, SourceGlass, TargetGlass, MirrorOptions, MirrorDirection, ErrorMessages)
            Case StandardPatternTypes.DoublePrairie
                Return MirrorGlassQA_DoublePrairie(SourceGrillePattern, TargetGrillePattern, SourceGlass, TargetGlass, MirrorOptions, MirrorDirection, ErrorMessages)
            Case StandardPatternTypes.Ladder
                Return MirrorGlassQA_Ladder(SourceGrillePattern, TargetGrillePattern, SourceGlass, TargetGlass, MirrorOptions, MirrorDirection, ErrorMessages)
            Case StandardPatternTypes.Sunburst
                Return MirrorGlassQA_Sunburst(SourceGrillePattern, TargetGrillePattern, SourceGlass, TargetGlass, MirrorOptions, MirrorDirection, ErrorMessages)
            Case StandardPatternTypes.Spoke
                Return MirrorGlassQA_Spoke(SourceGrillePattern, TargetGrillePattern, SourceGlass, TargetGlass, MirrorOptions, MirrorDirection, ErrorMessages)
            Case StandardPatternTypes.Renaissance
                Return MirrorGlassQA_Renaissance(SourceGrillePattern, TargetGrillePattern, SourceGlass, TargetGlass, MirrorOptions, MirrorDirection, ErrorMessages)
            Case StandardPatternTypes.Gothic
                Return MirrorGlassQA_Gothic(SourceGrillePattern, TargetGrillePattern, SourceGlass, TargetGlass, MirrorOptions, MirrorDirection, ErrorMessages)
            Case StandardPatternTypes.Scallops
                Return MirrorGlassQA_Scallops(SourceGrillePattern, TargetGrillePattern, SourceGlass, TargetGlass, MirrorOptions, MirrorDirection, ErrorMessages)
            Case StandardPatternTypes.Diamond
                Return MirrorGlassQA_Diamond(SourceGrillePattern, TargetGrillePattern, SourceGlass, TargetGlass, MirrorOptions, MirrorDirection, ErrorMessages)
            Case Else
                ErrorMessages.Add("The " & TargetGrillePattern.DisplayName & " pattern does not currently support mirroring.")
                Return False
        End Select
    End Function


    ''' <summary>
    ''' With no grille pattern there is nothing to flip, so mirroring reduces to copying the pane's
    ''' answers.
    ''' </summary>
    Private Function MirrorGlassQA_None(ByVal SourceGrillePattern As AGrillePattern, _
                                        ByVal TargetGrillePattern As AGrillePattern, _
                                        ByVal SourceGlass As Glass, _
                                        ByVal TargetGlass As Glass, _
                                        ByVal MirrorOptions As MirrorGrilleOptions, _
                                        ByVal MirrorDirection As MirrorGrilleDirections, _
                                        ByVal ErrorMessages As IList(Of String)) As Boolean
        If MatchGlassQA(SourceGlass, TargetGlass, MirrorOptions, ErrorMessages) Then
            Return True
        End If
        Return False
    End Function


    ''' <summary>
    ''' After copying the answers, MirrorCustomSpecifyOptions is called. AndAlso skips that call if
    ''' the copy fails.
    ''' </summary>
    Private Function MirrorGlassQA_Colonial(ByVal SourceGrillePattern As AGrillePattern, _
                                            ByVal TargetGrillePattern As AGrillePattern, _
                                            ByVal SourceGlass As Glass, _
                                            ByVal TargetGlass As Glass, _
                                            ByVal MirrorOptions As MirrorGrilleOptions, _
                                            ByVal MirrorDirection As MirrorGrilleDirections, _
                                            ByVal ErrorMessages As IList(Of String)) As Boolean
        If MatchGlassQA(SourceGlass, TargetGlass, MirrorOptions, ErrorMessages) AndAlso _
           MirrorCustomSpecifyOptions(SourceGrillePattern, TargetGrillePattern, SourceGlass, TargetGlass, MirrorDirection, ErrorMessages) Then
            Return True
        End If
        Return False
    End Function


    ''' <summary>
    ''' First copies the pane's answers, then flips the side answers on the target pane, then runs
    ''' MirrorCustomSpecifyOptions. Only that last call can make the result True. For example, with
    ''' HorizontalOnly, "Left Only" on "Vertical Bars" becomes "Right Only"; any other answer, such
    ''' as both sides, stays as it is.
    ''' </summary>
    Private Function MirrorGlassQA_Prairie(ByVal SourceGrillePattern As AGrillePattern, _
                                           ByVal TargetGrillePattern As AGrillePattern, _
                                           ByVal SourceGlass As Glass, _
                                           ByVal TargetGlass As Glass, _
                                           ByVal MirrorOptions As MirrorGrilleOptions, _
                                           ByVal MirrorDirection As MirrorGrilleDirections, _
                                           ByVal ErrorMessages As IList(Of String)) As Boolean
        If MatchGlassQA(SourceGlass, TargetGlass, MirrorOptions, ErrorMessages) Then

            ' Do not need to check window Glass count because verticals can only be mirrored on 2 panes and the horizontals 
            ' can only be mirrored on 3 panes.

            ' Mirror verticals if any
            Select Case MirrorDirection
                Case MirrorGrilleDirections.HorizontalOnly, MirrorGrilleDirections.Horizontal90
                    ' The flip is made through TargetGrillePattern.TrackQuestionChange rather than
                    ' by setting the answer directly. If the opposite answer does not exist on the
                    ' question, the current answer is kept.
                    Dim VerticalBars As Question = TargetGlass.Questions.Item("Vertical Bars")
                    If (Not VerticalBars Is Nothing AndAlso Not VerticalBars.CurrentAnswer Is Nothing) Then
                        Select Case VerticalBars.CurrentAnswer.BackendName
                            Case "Left Only"
                                Dim RightVerticalsAnswer As Answer = VerticalBars.Answers.Item("Right Only")
                                If (Not RightVerticalsAnswer Is Nothing) Then
                                    TargetGrillePattern.TrackQuestionChange(VerticalBars, RightVerticalsAnswer, AnsweredBy.User)
                                End If
                            Case "Right Only"
                                Dim LeftVerticalsAnswer As Answer = VerticalBars.Answers.Item("Left Only")
                                If (Not LeftVerticalsAnswer Is Nothing) Then
                                    TargetGrillePattern.TrackQuestionChange(VerticalBars, LeftVerticalsAnswer, AnsweredBy.User)
                                End If
                        End Select
                    End If

                ' A vertical mirror swaps top and bottom instead: "Top Only" on "Horizontal Bars"
                ' becomes "Bottom Only", and the reverse.
                Case MirrorGrilleDirections.VerticalOnly, MirrorGrilleDirections.Vertical90

                    Dim HorizontalBars As Question = TargetGlass.Questions.Item("Horizontal Bars")
                    If (Not HorizontalBars Is Nothing AndAlso Not HorizontalBars.CurrentAnswer Is Nothing) Then
                        Select Case HorizontalBars.CurrentAnswer.BackendName
                            Case "Top Only"
                                Dim BottomHorizontalsAnswer As Answer = HorizontalBars.Answers.Item("Bottom Only")
                                If (Not BottomHorizontalsAnswer Is Nothing) Then
                                    TargetGrillePattern.TrackQuestionChange(HorizontalBars, BottomHorizontalsAnswer, AnsweredBy.User)
                                End If
                            Case "Bottom Only"
                                Dim TopHorizontalsAnswer As Answer = HorizontalBars.Answers.Item("Top Only")
                                If (Not TopHorizontalsAnswer Is Nothing) Then
                                    TargetGrillePattern.TrackQuestionChange(HorizontalBars, TopHorizontalsAnswer, AnsweredBy.User)
                                End If
                        End Select
                    End If

            End Select

            ' Mirror CustomSpecify which holds the internal and external GrillePieceSpecificEdge questions
            If MirrorCustomSpecifyOptions(SourceGrillePattern, TargetGrillePattern, SourceGlass, TargetGlass, MirrorDirection, ErrorMessages) Then
                Return True
            End If

        End If
        ' Reached when the answer copy fails or MirrorCustomSpecifyOptions returns False.
        Return False
    End Function

    ''' <summary>
    ''' Uses the same steps as the Prairie routine: copy the pane's answers, swap Left/Right or
    ''' Top/Bottom answers according to MirrorDirection, then run MirrorCustomSpecifyOptions. A
    ''' change to one of these two routines needs the same change in the other.
    ''' </summary>
    Private Function MirrorGlassQA_DoublePrairie(ByVal SourceGrillePattern As AGrillePattern, _
                                                 ByVal TargetGrillePattern As AGrillePattern, _
                                                 ByVal SourceGlass As Glass, _
                                                 ByVal TargetGlass As Glass, _
                                                 ByVal MirrorOptions As MirrorGrilleOptions, _
                                                 ByVal MirrorDirection As MirrorGrilleDirections, _
                                                 ByVal ErrorMessages As IList(Of String)) As Boolean
        If MatchGlassQA(SourceGlass, TargetGlass, MirrorOptions, ErrorMessages) Then

            ' Do not need to check window Glass count because verticals can only be mirrored on 2 panes and the horizontals 
            ' can only be mirrored on 3 panes.

            ' Mirror verticals if any
            Select Case MirrorDirection
                Case MirrorGrilleDirections.HorizontalOnly, MirrorGrilleDirections.Horizontal90
                    ' Only "Left Only" and "Right Only" are swapped. The swap goes through
                    ' TrackQuestionChange on the target pattern, and is skipped if the opposite
                    ' answer is not defined.
                    Dim VerticalBars As Question = TargetGlass.Questions.Item("Vertical Bars")
                    If (Not VerticalBars Is Nothing AndAlso Not VerticalBars.CurrentAnswer Is Nothing) Then
                        Select Case VerticalBars.CurrentAnswer.BackendName
                            Case "Left Only"
                                Dim RightVerticalsAnswer As Answer = VerticalBars.Answers.Item("Right Only")
                                If (Not RightVerticalsAnswer Is Nothing) Then
                                    TargetGrillePattern.TrackQuestionChange(VerticalBars, RightVerticalsAnswer, AnsweredBy.User)
                                End If
                            Case "Right Only"
                                Dim LeftVerticalsAnswer As Answer = VerticalBars.Answers.Item("Left Only")
                                If (Not LeftVerticalsAnswer Is Nothing) Then
                                    TargetGrillePattern.TrackQuestionChange(VerticalBars, LeftVerticalsAnswer, AnsweredBy.User)
                                End If
                        End Select
                    End If

                Case MirrorGrilleDirections.VerticalOnly, MirrorGrilleDirections.Vertical90

                    ' Horizontal bars are flipped only for the vertical directions, with "Top
                    ' Only" and "Bottom Only" exchanged the same way as in the Prairie routine.
                    Dim HorizontalBars As Question = TargetGlass.Questions.Item("Horizontal Bars")
                    If (Not HorizontalBars Is Nothing AndAlso Not HorizontalBars.CurrentAnswer Is Nothing) Then
                        Select Case HorizontalBars.CurrentAnswer.BackendName
                            Case "Top Only"
                                Dim BottomHorizontalsAnswer As Answer = HorizontalBars.Answers.Item("Bottom Only")
                                If (Not BottomHorizontalsAnswer Is Nothing) Then
                                    TargetGrillePattern.TrackQuestionChange(HorizontalBars, BottomHorizontalsAnswer, AnsweredBy.User)
                                End If
                            Case "Bottom Only"
                                Dim TopHorizontalsAnswer As Answer = HorizontalBars.Answers.Item("Top Only")
                                If (Not TopHorizontalsAnswer Is Nothing) Then
                                    TargetGrillePattern.TrackQuestionChange(HorizontalBars, TopHorizontalsAnswer, AnsweredBy.User)
                                End If
                        End Select
                    End If

            End Select

            ' Mirror CustomSpecify which holds the internal and external GrillePieceSpecificEdge questions
            If MirrorCustomSpecifyOptions(SourceGrillePattern, TargetGrillePattern, SourceGlass, TargetGlass, MirrorDirection, ErrorMessages) Then
                Return True
            End If

        End If
        ' Returns False when the answer copy or MirrorCustomSpecifyOptions fails. Any side answers
        ' already swapped stay in place.
        Return False
    End Function


#End Region

#End Region

End Class
