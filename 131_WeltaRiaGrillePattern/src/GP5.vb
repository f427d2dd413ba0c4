' Drives the grille questions for every glass pane of a window: it fills in defaults when the
' pattern is set up and keeps the panes consistent whenever one question's answer changes. Both
' entry points follow the same order. They validate the questions, refresh the shared JoineryI
' settings from GetPatternJoineryType, and remember the glass list in OrigWindowGlassList. When
' JoineryI asks for it, they call ReorderGlass(False) before the work and ReorderGlass(True) after
' it. Initialize sets first answers, company defaults and visibility. QuestionChangeLogic applies
' rules for the changed question to its own pane, then copies the change to the other panes.
Partial Public Class GP5
  Inherits clsGrillePattern

  ''' <summary>
  ''' Set from glass on each entry, before ReorderGlass(False) runs.
  ''' </summary>
  Public OrigWindowGlassList As GlassList
  Private HorizontalBars As String, VerticalBars As String
  ''' <summary>
  ''' Recomputed at the start of Initialize and QuestionChangeLogic, so each pass uses the current
  ''' pattern's joinery settings.
  ''' </summary>
  Private JoineryI As JoineryInfo
  Private m_Validate_Questions_Called As Boolean

  Public Overrides Sub Initialize()
    ' When there are no panes yet, the window is drawn so that glass can be filled; if it is still
    ' empty, there is nothing to set up.
    If glass.Count <= 0 Then window.DrawMe()

    If glass.Count = 0 Then Exit Sub

    Dim gls As Glass
    Dim q As Question
    Dim ans As Answer

    Validate_Questions()

    If glass.Count > 0 Then JoineryI = GetPatternJoineryType(Nothing)

    OrigWindowGlassList = glass

    ' Bracketed with ReorderGlass(True) at the end of the method; the steps between them work on
    ' the reordered list.
    If JoineryI.ReorderGlass Then ReorderGlass(False)

    For Each gls In glass
      For Each q In gls.Questions
        ' Every choice question with no answer gets its first listed answer, so later steps that
        ' read CurrentStringValue have a value to work with.
        If (q.QuestionType = QuestionTypes.Answer _
        Or q.QuestionType = QuestionTypes.Multiple_Choice_Answer) _
       AndAlso (q.CurrentAnswer Is Nothing And q.Answers.Count > 0) Then
          q.CurrentAnswer = q.Answers(0)
        End If
      Next
    Next

    For Each gls In glass
      ans = gls.Questions("Grille Division Type").Answers("None")
      ' "None" as a division type is offered only when there are several panes and they may
      ' differ.
      If glass.Count = 1 Or JoineryI.AllDOsSame Then
        ans.Visible = False
      Else
        ans.Visible = True
      End If
    Next

    For Each gls In glass
      ' Prairie-style ladders take their bar spacing from the joinery's Prairie_Craftsman_Size
      ' before company defaults are applied.
      If (JoineryI.DivisionType = DivisionType.Prairie And (JoineryI.LadderType = LadderType.TopOnly Or JoineryI.LadderType = LadderType.NewEngland)) _
      Or JoineryI.LadderType = LadderType.TopOnly_Prairie Then

        gls.Questions("Grille Bar Spacing").CurrentFloatValue = JoineryI.Prairie_Craftsman_Size

      End If

      SetCompanyDefaults(gls)
    Next

    For Each gls In glass
      SetVisibility(gls)
    Next

    If JoineryI.ReorderGlass Then ReorderGlass(True)
  End Sub

  Public Overrides Sub QuestionChangeLogic(ByVal changedquestion As Question, _
                                     ByVal origquestion As Question)
    Dim startindex As Integer
    Dim gls As Glass
    Dim q, q2 As Question
    Dim NumWideNot1st As Integer, NumHighNot1st As Integer
    Dim ladderinfo As LadderSegs
    Dim firstglass As Boolean

    If glass.Count = 0 Then Exit Sub

    Validate_Questions()
    If glass.Count > 0 Then JoineryI = GetPatternJoineryType(Nothing)

    OrigWindowGlassList = glass

    If JoineryI.ReorderGlass Then ReorderGlass(False)

    firstglass = True

    ' Finds the pane that owns changedquestion. On exit, startindex is its position and gls is
    ' that pane. firstglass stays True only when it is the first pane in the list.
    For Each gls In glass
      If gls.Questions(changedquestion.BackendName) Is changedquestion Then
        Exit For
      Else
        firstglass = False
        startindex += 1
      End If
    Next

    Select Case UCase(changedquestion.BackendName) 'dictionary of questions??

      Case UCase("Grille Division Type")
        ' A "Typical" choice resets the standard counts for this pane. A switch away from "None"
        ' starts the bars at Top & Bottom and Left & Right.
        If InStr(changedquestion.CurrentStringValue, "Typical", CompareMethod.Text) > 0 Then
          If Not IsNothing(glass.Item(startindex)) Then SetStandardNum(startindex)
        Else
          If UCase(changedquestion.CurrentStringValue) = UCase("None") Then Exit Select
          If origquestion.CurrentStringValue = "None" Then
            gls.Questions("Horizontal Bars").CurrentAnswer = gls.Questions("Horizontal Bars").Answers("Top & Bottom")
            gls.Questions("Vertical Bars").CurrentAnswer = gls.Questions("Vertical Bars").Answers("Left & Right")
          End If

        End If
      Case UCase("Bring Horizontal Bars Through")
        If changedquestion.CurrentStringValue = "Yes" Then
          If firstglass = False Then

            q = gls.Questions("Grille Bar Spacing")
            q2 = window.glass(0).Questions("Grille Bar Spacing")

            ' The first pane's spacing is copied only when it is positive; 0 or -1 is left as it
            ' is.
            If Not IsNothing(q) And Not IsNothing(q2) Then
              'if this question is 0 or -1, leave it alone
              If q2.CurrentFloatValue > 0 Then
                q.CurrentFloatValue = q2.CurrentFloatValue
              End If
            End If
          End If
        End If
      Case UCase("Corner DLO")
        SetCornerDLO(gls)
      Case UCase("Bring Vertical Bars Through")

      Case UCase("Number Wide"), UCase("Number High")
        ' The baseline is 1 for a daylight-opening reference and 0 otherwise. If both counts end
        ' at their baseline, the other count is moved one above it. For example, with both
        ' references at daylight opening and Number High at 1, setting Number Wide to 1 sets
        ' Number High to "2".
        If JoineryI.NumberWideReference = WideHighReference.Daylight_Opening Then
          NumWideNot1st = 1
        Else
          NumWideNot1st = 0
        End If
        If JoineryI.NumberHighReference = WideHighReference.Daylight_Opening Then
          NumHighNot1st = 1
        Else
          NumHighNot1st = 0
        End If
        If gls.Questions("Number Wide").CurrentFloatValue = NumWideNot1st And _
            gls.Questions("Number High").CurrentFloatValue = NumHighNot1st Then
          If changedquestion.BackendName = "Number Wide" Then
            gls.Questions("Number High").CurrentAnswer = gls.Questions("Number High").Answers(CStr(NumHighNot1st + 1))
          Else
            gls.Questions("Number Wide").CurrentAnswer = gls.Questions("Number Wide").Answers(CStr(NumWideNot1st + 1))
          End If
        End If
    End Select

    If changedquestion.BackendName = "Grille Division Type" And changedquestion.CurrentStringValue = "Custom Specify" _
        Or changedquestion.BackendName = "Custom Specify Type" Then
      SetSpecifyVisibility(gls)
      SetSpecifyValues(gls)
    End If
    SetVisibility(gls)
    SetAnswerVisibility(gls)

    'concern: if didn't change questions, logic will br triggered, but ques
    '  radio list may not send a valuechanged, so set back with no updates,
    '  so don't have to save back to database!!!
    If InStr(changedquestion.BackendName, "Horizontal Specify ", CompareMethod.Binary) > 0 _
        Or InStr(changedquestion.BackendName, "Vertical Specify ", CompareMethod.Binary) > 0 Then
      ' A specify value that moved by no more than 0.00001 counts as unchanged, so validation gets
      ' Nothing in place of the changed and original questions.
      If Math.Abs(changedquestion.CurrentFloatValue - origquestion.CurrentFloatValue) <= 0.00001 Then
        ValidateSpecifyOptions(gls, Nothing, Nothing)
      Else
        ValidateSpecifyOptions(gls, changedquestion, origquestion)
      End If
    Else
      ValidateSpecifyOptions(gls, changedquestion, origquestion)
    End If
    'set count on newengland/TO - also no need to validate glass or bars = ladder
    SetLadderCount(gls, ladderinfo)

    ' With craftsman middle bars on a non-prairie TopOnly or NewEngland ladder, Number High
    ' follows the ladder count doubled. For example, a Ladder Count of 3 selects the answer "6".
    If JoineryI.CraftsmanMiddle AndAlso JoineryI.DivisionType <> DivisionType.Prairie _
    And (JoineryI.LadderType = LadderType.TopOnly Or JoineryI.LadderType = LadderType.NewEngland) Then
      If Not IsNothing(changedquestion) Then
        Select Case changedquestion.BackendName
          Case "Ladder Count"
            q2 = gls.Questions("Number High")
            If Not IsNothing(q2) Then
              q2.CurrentAnswer = q2.Answers(CStr(changedquestion.CurrentFloatValue * 2))
            End If
        End Select
      End If
    End If

    ' Changes spread to other panes only when they were made on the first pane. Inside the loops,
    ' firstglass becomes False after the first pass, so the first pane itself is skipped.
    If firstglass Then 'why not set all values the same as no logic, saved other values, can pass back with no event
      ' When all daylight openings match, the changed value is copied to every other pane
      ' unchanged, by question type, and locks are ignored.
      If JoineryI.AllDOsSame Then
        For Each gls In glass
          If Not firstglass Then
            q = gls.Questions(changedquestion.BackendName)
            Select Case changedquestion.QuestionType
              Case QuestionTypes.Answer, QuestionTypes.Multiple_Choice_Answer
                q.CurrentAnswer = q.Answers(changedquestion.CurrentAnswer.BackendName)
              Case QuestionTypes.FreeNumeric
                q.CurrentFloatValue = changedquestion.CurrentFloatValue
              Case QuestionTypes.Text
                q.CurrentStringValue = changedquestion.CurrentStringValue
            End Select
          End If
          firstglass = False
        Next
      Else
        Select Case changedquestion.BackendName
          Case "Grille Division Type", "Number Wide", "Number High", "Lower Number Wide", "Lower Number High"
            ' Division and count changes spread to panes that are not locked, unless the new value
            ' is "None". A pane moving from "None" to a division first gets its bars set to Top &
            ' Bottom and Left & Right.
            If changedquestion.CurrentStringValue <> "None" Then
              For Each gls In glass
                If Not firstglass Then
                  q = gls.Questions(changedquestion.BackendName)
                  If Not q.Locked Then
                    If q.BackendName = "Grille Division Type" AndAlso changedquestion.CurrentStringValue <> "None" _
                    And q.CurrentStringValue = "None" Then
                      gls.Questions("Horizontal Bars").CurrentAnswer = gls.Questions("Horizontal Bars").Answers("Top & Bottom")
                      gls.Questions("Vertical Bars").CurrentAnswer = gls.Questions("Vertical Bars").Answers("Left & Right")
                    End If
                    q.CurrentAnswer = q.Answers(changedquestion.CurrentAnswer.BackendName)
                  End If
                End If
                firstglass = False
              Next
            End If

          Case "Bring Vertical Bars Through"

          Case "Bring Horizontal Bars Through"

          ' Each unlocked pane takes the new Corner DLO value, and its corner settings are
          ' recomputed.
          Case "Corner DLO"
            For Each gls In glass
              If Not firstglass Then
                q = gls.Questions(changedquestion.BackendName)
                If Not q.Locked Then
                  q.CurrentStringValue = changedquestion.CurrentStringValue
                  SetCornerDLO(gls)
                End If
              End If
              firstglass = False
            Next

          ' Spacing is copied only when the new value is positive and the target pane is not
          ' locked.
          Case "Grille Bar Spacing", "Checkrail Spacing"
            For Each gls In glass
              If Not firstglass Then
                q = gls.Questions(changedquestion.BackendName)
                If changedquestion.CurrentFloatValue > 0 And Not q.Locked Then
                  q.CurrentFloatValue = changedquestion.CurrentFloatValue 'spacing
                End If
              End If
              firstglass = False
            Next

        End Select
      End If
    End If
    ' Undoes the ReorderGlass(False) made near the start of this method.
    If JoineryI.ReorderGlass Then ReorderGlass(True)

  End Sub


End Class
