' Works out, for one glass, which grille answers the user may pick and which follow-up questions
' are shown, locked or forced, using the glass daylight opening sizes, the bar thickness and the
' joinery settings. SetAnswerVisibility derives a maximum bar count for each direction from the
' width and height. For Frank patterns it hides count answers above those maxima; for Ladder
' patterns it fills the head, sill, left and right ladder count questions, then revalidates.
' SetBringThroughVisibility decides whether horizontal and vertical bars may be brought through
' from neighbouring bars, using the previous-bar and previous-point lookups and the glass's
' component segments. Both methods share class state: JoineryI, Grilleapp, the glass array and the
' window. When all daylight openings are the same, a glass whose start differs from glass(0)
' copies glass(0)'s current bring-through answers, so glass(0) has to be settled first.
Imports System.Math
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports ZALDETIA.CommonLibrary


Partial Public Class GP2
   Inherits clsGrillePattern

#Region "Get Preset Points"

   'This will set the answer visibility level of Joinery Questions.
   Private Sub SetAnswerVisibility(ByVal oGlass As Glass)
      Dim MaxCount As Integer
      Dim oA As Answer, oQCount As Question, oQType As Question, oQDO As Question
      Dim i As Integer, Loc As Single, AvailSpace As Single


      Dim LoopIdx As Integer, HorzMax As Single, VertMax As Single, HorzCount As Single, VertCount As Single
      Dim HorzCenterMax As Single, VertCenterMax As Single
      Dim DO1 As Single
      Dim BarSpacing As Single
      Dim LoopAnswer As String
      Dim BarDO As Single, BarDirection As Integer
      ' Pass 0 works across the width and stores its results in the Vert values, with Number Wide
      ' as the count question. Pass 1 works up the height and stores its results in the Horz
      ' values, with Number High as the count question.
      For BarDirection = 0 To 1
         If BarDirection = 0 Then
            oQCount = oGlass.Questions("Number Wide")
            oQType = oGlass.Questions("Horizontal Bars")
            oQDO = oGlass.Questions("Vertical Bars")
            AvailSpace = oGlass.DOWidth
         Else
            oQCount = oGlass.Questions("Number High")
            oQType = oGlass.Questions("Vertical Bars")
            oQDO = oGlass.Questions("Horizontal Bars")
            AvailSpace = oGlass.DOHeight
         End If

         ' Default Max Bar Counts
         For LoopIdx = 1 To 20
            ' Width of each pane when LoopIdx panes share the space with LoopIdx-1 bars between
            ' them. Example: space 30, thickness 1 and MinDistance 6 give 30, 14.5, 9.33, 6.75,
            ' then 5.2 at 5 panes, so the center max becomes 5. The stored value is the first
            ' count that fails, not the last that fits, and it stays 0 if even 20 panes fit.
            Loc = (AvailSpace - Grilleapp.BarThickness * (LoopIdx - 1)) / LoopIdx
            If Loc < Grilleapp.MinDistance Then
               If BarDirection = 0 Then
                  VertCenterMax = LoopIdx
               Else
                  HorzCenterMax = LoopIdx
               End If
               Exit For
            End If
         Next

         '** Max Count Based On DO
         DO1 = JoineryI.MinDaylightOpening
         ' A zero or negative minimum daylight opening from the joinery falls back to half the bar
         ' thickness, so the loop below has a positive threshold whenever the bar thickness is
         ' positive.
         If DO1 <= 0 Then DO1 = Grilleapp.BarThickness / 2
         If BarDirection = 0 Then
            BarDO = oGlass.Questions("Vertical Bar Daylight Opening").CurrentFloatValue
         ElseIf BarDirection = 1 Then
            BarDO = oGlass.Questions("Horizontal Bar Daylight Opening").CurrentFloatValue
         End If

         If Not IsNothing(oGlass.Questions("Grille Bar Spacing")) Then
            BarSpacing = oGlass.Questions("Grille Bar Spacing").CurrentFloatValue
         End If

         ' Frank patterns lose a bar plus its daylight opening at both edges. Other patterns work
         ' on one half of the opening, less one bar and its opening, with half the minimum opening
         ' given back. Example: width 30, bar DO 3, thickness 1 and minimum 2 give 30 - 8 = 22 for
         ' Frank and 15 - (4 - 1) = 12 otherwise.
         If JoineryI.PatternType = PatternTypes.Frank Then
            AvailSpace = AvailSpace - ((BarDO + Grilleapp.BarThickness) * 2)
         Else
            AvailSpace = AvailSpace / 2
            AvailSpace = AvailSpace - ((BarDO + Grilleapp.BarThickness) - (DO1 / 2))
         End If

         LoopIdx = 0
         ' Counts how many times the remaining space divides into pieces at least DO1 wide; the
         ' stored max is the first count whose piece falls below DO1. Example: space 12 and DO1 2
         ' stop at 7, since 12/7 = 1.71. The loop also stops at 22 when no piece gets that small.
         ' With a positive DO1, a negative space stops at 1 and is then reduced to 0, while a
         ' space of exactly 0 leaves 1.
         Do
            LoopIdx = LoopIdx + 1
            Loc = (AvailSpace) / LoopIdx
            If Loc < DO1 Or LoopIdx > 21 Then
               If BarDirection = 0 Then
                  VertMax = LoopIdx
               Else
                  HorzMax = LoopIdx
               End If
               If Not (Loc < 0) Then
               ElseIf BarDirection = 0 Then
                  VertMax = VertMax - 1
               Else
                  HorzMax = HorzMax - 1
               End If
               Exit Do
            End If
         Loop

         Select Case BarDirection
            Case 0
               MaxCount = VertMax
            Case 1
               MaxCount = HorzMax
         End Select

         ' Only Frank patterns filter the count answers here. Each answer is first made visible
         ' and then hidden when its numeric value exceeds this direction's max, so hiding from an
         ' earlier call does not carry over.
         If JoineryI.PatternType = GP2.PatternTypes.Frank Then
            For Each oA In oQCount.Answers
               oA.Visible = True
               If oA.FloatValue > MaxCount Then
                  oA.Visible = False
               End If
            Next
         End If

      Next


      ' Ladder patterns fill the per-side ladder count questions from the maxima computed above.
      ' Each question is cleared with HideAllAnswers, then the answers named 1 up to the count are
      ' shown, stopping at the first name whose lookup throws.
      If JoineryI.PatternType = GP2.PatternTypes.Ladder Then
         'See if Ladder type is Top&Bottom only
         LoopAnswer = oGlass.Questions("Horizontal Bars").CurrentStringValue
         HorzCount = HorzMax
         ' A rounded-down count of 0 removes the Top & Bottom choice and revalidates the question.
         ' The answer is then reread, because validation may have changed it before the Select
         ' below.
         HorzCount = GeneralMath.Round(HorzCount, 0, GeneralMath.RoundDirection.Down)
         If (HorzCount = 0) AndAlso Not IsNothing(oGlass.Questions("Horizontal Bars").Answers("Top & Bottom")) Then
            oGlass.Questions("Horizontal Bars").Answers("Top & Bottom").Visible = False
            Me.ValidateCurrentAnswer(oGlass.Questions("Horizontal Bars"))
            LoopAnswer = oGlass.Questions("Horizontal Bars").CurrentStringValue
            HorzCount = HorzMax
         End If

         Select Case LoopAnswer
            ' Top & Bottom shows the same 1..HorzCount range on both the head and the sill ladder
            ' count questions; a missing question is skipped.
            Case "Top & Bottom"
               For LoopIdx = 0 To 1
                  If LoopIdx = 0 Then oQCount = oGlass.Questions("Ladder Count Head")
                  If LoopIdx = 1 Then oQCount = oGlass.Questions("Ladder Count Sill")
                  If IsNothing(oQCount) = False Then
                     oQCount.Answers.HideAllAnswers()
                     'Show up to <HorzBarDensity> bars
                     For i = 1 To HorzCount
                        Try
                           oQCount.Answers(CStr(i)).Visible = True
                        Catch
                           Exit For
                        End Try
                     Next
                  End If
               Next
            ' Centered uses the center max from the height pass, which counts panes with bar
            ' thickness included, instead of the edge-based max, and fills only the sill question.
            Case "Centered"
               oQCount = oGlass.Questions("Ladder Count Sill")
               HorzCount = HorzCenterMax
               If IsNothing(oQCount) = False Then
                  oQCount.Answers.HideAllAnswers()
                  'Show up to <HorzBarDensity> bars
                  For i = 1 To HorzCount
                     Try
                        oQCount.Answers(CStr(i)).Visible = True
                     Catch
                        Exit For
                     End Try
                  Next
               End If
            ' Any other answer is treated as a single side: an answer containing Top drives the
            ' head question and everything else drives the sill question. The other side's
            ' question is not touched.
            Case Else
               'Top & Bottom and Centered are both on HorzBarType question.
               '   Find out which one this is (starts with top or bottom or not)
               'Hide both top and bottom "HorzLadderCount" and disply just the one 
               'selected (Head, FillerHead, Sill, FillerSill)
               HorzCount = HorzMax
               If InStr(LoopAnswer, "Top") > 0 Then
                  oQCount = oGlass.Questions("Ladder Count Head")
               Else
                  oQCount = oGlass.Questions("Ladder Count Sill")
               End If
               If IsNothing(oQCount) = False Then
                  oQCount.Answers.HideAllAnswers()
                  'Show up to <HorzBarDensity> bars
                  For i = 1 To HorzCount
                     Try
                        oQCount.Answers(CStr(i)).Visible = True
                     Catch
                        Exit For
                     End Try
                  Next
               End If
         End Select

         VertCount = VertMax
         'Check for no vert bars possible on any side and remove
         VertCount = GeneralMath.Round(VertCount, 0, GeneralMath.RoundDirection.Down)
         ' With no room for a vertical bar, Left & Right is hidden and the question revalidated
         ' before its answer is read, so the Select works on the validated answer.
         If (VertCount = 0) Then
            oGlass.Questions("Vertical Bars").Answers("Left & Right").Visible = False
            Me.ValidateCurrentAnswer(oGlass.Questions("Vertical Bars"))
            VertCount = VertMax
         End If

         LoopAnswer = oGlass.Questions("Vertical Bars").CurrentStringValue
         Select Case LoopAnswer
            Case "Left & Right"
               For LoopIdx = 0 To 1
                  If LoopIdx = 0 Then oQCount = oGlass.Questions("Ladder Count Left")
                  If LoopIdx = 1 Then oQCount = oGlass.Questions("Ladder Count Right")
                  If IsNothing(oQCount) = False Then
                     oQCount.Answers.HideAllAnswers()
                     'Show up to <HorzBarDensity> bars
                     For i = 1 To VertCount
                        Try
                           oQCount.Answers(CStr(i)).Visible = True
                        Catch
                           Exit For
                        End Try
                     Next
                  End If
               Next
            ' Centered again uses the center max, here from the width pass, and fills only the
            ' left question.
            Case "Centered"
               oQCount = oGlass.Questions("Ladder Count Left")
               VertCount = VertCenterMax
               If IsNothing(oQCount) = False Then
                  oQCount.Answers.HideAllAnswers()
                  'Show up to <HorzBarDensity> bars
                  For i = 1 To VertCount
                     Try
                        oQCount.Answers(CStr(i)).Visible = True
                     Catch
                        Exit For
                     End Try
                  Next
               End If
            ' A single side: answers containing Right drive the right question, all others the
            ' left one.
            Case Else
               VertCount = VertMax
               If InStr(LoopAnswer, "Right") > 0 Then
                  oQCount = oGlass.Questions("Ladder Count Right")
               Else
                  oQCount = oGlass.Questions("Ladder Count Left")
               End If
               If IsNothing(oQCount) = False Then
                  oQCount.Answers.HideAllAnswers()
                  'Show up to <HorzBarDensity> bars
                  For i = 1 To VertCount
                     Try
                        oQCount.Answers(CStr(i)).Visible = True
                     Catch
                        Exit For
                     End Try
                  Next
               End If
         End Select
      End If


      ' Runs after every visibility change above, so the joinery type lookup and the final
      ' validation of all answers work on the finished set of visible answers.
      GetPatternJoineryType(oGlass)
      Me.ValidateCurrentAnswers(oGlass)

   End Sub


   Private Sub SetBringThroughVisibility(ByVal oGlass As Glass, ByVal AllDosSame As Boolean)
      Dim oQDo As Question
      Dim oA As Answer
      Dim head As Boolean, sill As Boolean, left As Boolean, right As Boolean
      'Check joinery to see if default for BT to be yes
      'first check to see if the default joinery is to always Bring Through
      Dim b As Boolean = False
      Dim AnswerChanged As Boolean = False
      ' A glass counts as a copy when all daylight openings are the same and its start differs
      ' from glass(0) by more than 1/16 in X or Y. Such a glass later takes glass(0)'s
      ' bring-through answers and hides the questions. Any glass within 0.0625 on both axes is
      ' evaluated on its own bars.
      If AllDosSame AndAlso _
         Not (Math.Abs(oGlass.StartX - Me.glass(0).StartX) <= 0.0625 _
         And Math.Abs(oGlass.StartY - Me.glass(0).StartY) <= 0.0625) Then
         AnswerChanged = True
      End If

      ' b marks joinery where bringing bars through in one direction also locks the other
      ' direction's daylight opening. This holds for every division type under MustMatchAnyGDT,
      ' and under MustMatch only when the division type contains Typical.
      If JoineryI.BringThroughOption = BringThroughOptions.MustMatchAnyGDT Then b = True
      If InStr(oGlass.Questions("Grille Division Type").CurrentStringValue, "Typical") > 0 AndAlso _
         JoineryI.BringThroughOption = BringThroughOptions.MustMatch Then b = True

      ' Bring-through applies only to division types containing Custom or Typical. Any other type
      ' hides both bring-through questions and sets them to No in the final Else.
      If InStr(oGlass.Questions("Grille Division Type").CurrentStringValue, "Custom") > 0 _
      Or InStr(oGlass.Questions("Grille Division Type").CurrentStringValue, "Typical") > 0 Then
         Dim BarList As GrilleBarList
         Dim PartnerBarList As GrilleBarList
         Dim PointList As GrilleBarList
         Dim PointsValid As Boolean
         Dim BarCount As Integer
         Dim GBar As GrilleBar, SupportBarCount As Integer

         '*** Handle Top or Bottom Bars
         BarList = Me.GetPreviousHorizontalGrilleBars(oGlass)
         PointsValid = Me.ValidatePreviousGrilleBars(oGlass, BarList)
         BarCount = BarList.Count
         oQDo = oGlass.Questions("Bring Horizontal Bars Through")
         Dim oCSS() As CompSegment = Me.GetCompSegments(oGlass.GlassSegments, oGlass.GlassShape, Me.window.Facing)
         Dim oCmpSeg As CompSegment
         Dim oGrille As GrilleBar, Count As Integer
         Dim midpoint As Single
         Dim oQ1 As Question, upperhalf As Integer = 0, lowerhalf As Integer = 0
         Dim centeredcount As Integer, lefthalf As Integer, righthalf As Integer
         ' The component segments decide which sides the glass has. Horizontal bars can be brought
         ' through only when both a head (including step heads) and a sill exist; otherwise
         ' BarCount becomes -1, which hides the question below. The left and right flags set here
         ' stay set for the vertical check later.
         If IsNothing(oCSS) = False Then
            For Each oCmpSeg In oCSS
               Select Case oCmpSeg.Orientation
                  Case CSOrientation.LeftSide
                     left = True
                  Case CSOrientation.RightSide
                     right = True
                  Case CSOrientation.Head, CSOrientation.LeftStepHead, CSOrientation.RightStepHead
                     head = True
                  Case CSOrientation.Sill
                     sill = True
               End Select
            Next
         End If
         If head And sill Then

         Else
            BarCount = -1
         End If


         If IsNothing(oQDo) = False Then
            If AnswerChanged = False Then
               If BarCount >= 1 Then
                  ' With neighbouring bars present there are four cases. A question that was
                  ' hidden or locked but has valid points is reset to No, with Yes offered and the
                  ' question unlocked. Invalid points force No, hide Yes and lock the question.
                  ' Valid points with Yes hidden reset to No and offer Yes. Otherwise the user's
                  ' current answer is kept and the question is only unlocked.
                  If ((oQDo.Visible = False) Or (oQDo.Locked)) And _
                  PointsValid Then
                     oQDo.CurrentAnswer = oQDo.Answers("No")
                     oQDo.Answers("Yes").Visible = True
                     oQDo.Locked = False
                  ElseIf PointsValid = False Then
                     oQDo.CurrentAnswer = oQDo.Answers("No")
                     oQDo.Answers("Yes").Visible = False
                     oQDo.Locked = True
                  ElseIf PointsValid And (oQDo.Answers("Yes").Visible = False) Then
                     oQDo.CurrentAnswer = oQDo.Answers("No")
                     oQDo.Answers("Yes").Visible = True
                     oQDo.Locked = False
                  Else
                     oQDo.Locked = False
                  End If
                  oQDo.Visible = True
               Else
                  ' No neighbouring bars, or a missing head or sill: the question is hidden,
                  ' unlocked and forced to No.
                  oQDo.Visible = False
                  oQDo.Locked = False
                  oQDo.CurrentAnswer = oQDo.Answers("No")
               End If

            Else
               ' Copies glass(0)'s answer by its backend name and hides the question, so the copy
               ' cannot be changed on this glass.
               oQDo.CurrentAnswer = oQDo.Answers(glass(0).Questions("Bring Horizontal Bars Through").CurrentAnswer.BackendName)
               oQDo.Visible = False
               oQDo.Locked = False
            End If

            If oQDo.CurrentStringValue = "Yes" Then
               oQ1 = oGlass.Questions("Horizontal Bar Daylight Opening")
               If Not IsNothing(oQ1) Then oQ1.Locked = True

               If b Then
                  oQ1 = oGlass.Questions("Vertical Bar Daylight Opening")
                  If Not IsNothing(oQ1) Then oQ1.Locked = True
               End If

               'find out how many bars are in each group
               midpoint = oGlass.DOHeight / 2
               Dim id As CenterValidTypes
               ' Counts the neighbouring horizontal bars around the middle of the daylight
               ' opening. Both sides subtract window.StartY, so this compares DrawStartY with
               ' DOStartY + DOHeight/2; for example, DOStartY 10 and DOHeight 20 put the line at
               ' 20. A bar within 1/128 of it counts as centered only when CenterValid is Always.
               ' Otherwise a bar at or below 20 adds to lowerhalf and one above 20 adds to
               ' upperhalf.
               For Each oGrille In BarList
                  id = JoineryI.CenterValid
                  If id = CenterValidTypes.Always AndAlso _
                     Math.Abs((oGrille.DrawStartY - Me.window.StartY) - (midpoint + oGlass.DOStartY - Me.window.StartY)) < 0.0078125 Then
                     'centered on the glass
                     'midpoint is the middle of the glass and the middle of DO
                     Count += 1
                  Else
                     If (oGrille.DrawStartY - Me.window.StartY <= midpoint + oGlass.DOStartY - Me.window.StartY) Then
                        'this is within the DO
                        lowerhalf += 1
                     ElseIf (oGrille.DrawStartY - Me.window.StartY > midpoint + oGlass.DOStartY - Me.window.StartY) Then
                        upperhalf += 1
                     End If
                  End If
               Next
               ' Ladder unlocks bar spacing, then locks it again when more than one
               ' brought-through bar lies on either side. Prairie switches Horizontal Bars to
               ' Centered only when every counted bar was centered; otherwise the current answer
               ' stays.
               Select Case JoineryI.PatternType
                  Case PatternTypes.Ladder
                     oQ1 = oGlass.Questions("Grille Bar Spacing")
                     If Not IsNothing(oQ1) Then
                        oQ1.Locked = False
                        If lowerhalf > 1 Or upperhalf > 1 Then
                           oQ1.Locked = True
                        End If
                     End If
                  Case PatternTypes.Prairie
                     'if it is centered then make centered the default
                     oQ1 = oGlass.Questions("Horizontal Bars")
                     If Not IsNothing(oQ1) Then
                        Dim oAA As Answer = Nothing
                        If Count > 0 AndAlso lowerhalf = 0 AndAlso upperhalf = 0 Then
                           oAA = oQ1.Answers("Centered")
                        End If
                        If Not IsNothing(oAA) Then
                           oQ1.CurrentAnswer = oAA
                        End If
                     End If
               End Select
            Else
               ' Without bring-through the horizontal daylight opening is unlocked again; the
               ' vertical one is left as it is here.
               oQ1 = oGlass.Questions("Horizontal Bar Daylight Opening")
               If Not IsNothing(oQ1) Then oQ1.Locked = False
            End If


            ' Support bars among the neighbouring horizontal bars decide Number High. The answer
            ' looked up with that count is forced and locked, but only when it exists, is visible
            ' and horizontal bars are brought through. Number High is not unlocked here when that
            ' does not hold.
            SupportBarCount = 0
            For Each GBar In BarList
               If IsSupportBar(oGlass, GBar, JoineryI) Then SupportBarCount += 1
            Next


            '***************
            oQ1 = oGlass.Questions("Number High")
            If IsNothing(oQ1) = False Then
               oA = oQ1.Answers(SupportBarCount)
               If IsNothing(oA) = False Then
                  If oA.Visible Then
                     If oQDo.CurrentStringValue = "Yes" Then
                        oQ1.Locked = True
                        oQ1.CurrentAnswer = oA
                     End If
                  End If
               End If
            End If


         End If

         '******************************************************************************
         '******************************************************************************
         'Repeat for vertical
         oQDo = oGlass.Questions("Bring Vertical Bars Through")
         If IsNothing(oQDo) = False Then

            ' The vertical question is unlocked first, and no branch below locks it again.
            oQDo.Locked = False
            PartnerBarList = GetPreviousVerticalGrilleBars(oGlass)
            PointsValid = ValidatePreviousGrilleBars(oGlass, PartnerBarList)
            BarCount = PartnerBarList.Count
            Select Case oGlass.GlassShape
               ' For fan-shaped glass the side segments are not checked. When the horizontal
               ' answer contains Top and fewer than two neighbouring vertical bars exist, points
               ' count as invalid, which later hides Yes.
               Case WindowTypes.Fan
                  'Answer for this is the bring through even if vert or horz
                  '   doesn't match because they are hidden as another another answer
                  '   that is replicting the same glass as other glasses.
                  'So basically, using the neighbhor bars doesn't seems to be of any use unless there
                  '   is a match on both sides which in itself is impossible to have a match on both side
                  '   The only possible match for fan shape is Head and Vertical bars that converge.
                  '   The match should be up for the answers not just the bring through question.
                  If Not IsNothing(oGlass.Questions("Horizontal Bars")) Then
                     If InStr(oGlass.Questions("Horizontal Bars").CurrentStringValue, "Top") > 0 Then
                        If PartnerBarList.Count < 2 Then
                           'only one central bar so no point in controling the vertical positon
                           PointsValid = False
                        End If
                     End If
                  End If


               ' Quarter round, eyebrow round and quarter arch shapes keep the neighbour count
               ' without any side check.
               Case WindowTypes.Quarter_Rnd, WindowTypes.Eyebrow_Round, WindowTypes.Quarter_Arch
               Case Else
                  ' Other shapes need both a left and a right side. The flags may already be true
                  ' from the first scan, so this scan can only add sides.
                  oCSS = Me.GetCompSegments(oGlass.GlassSegments, oGlass.GlassShape, Me.window.Facing)
                  If IsNothing(oCSS) = False Then
                     For Each oCmpSeg In oCSS
                        Select Case oCmpSeg.Orientation
                           Case CSOrientation.LeftSide
                              left = True
                           Case CSOrientation.RightSide
                              right = True
                        End Select
                     Next
                  End If
                  If left And right Then

                  Else
                     BarCount = -1
                  End If

            End Select


            If AnswerChanged = False Then
               ' When bars are available and the question was hidden, it starts at Yes, so
               ' vertical bring-through defaults to Yes where horizontal defaults to No. Copies
               ' take glass(0)'s answer as on the horizontal side.
               If BarCount > 0 Then
                  If oQDo.Visible = False Then oQDo.CurrentAnswer = oQDo.Answers("Yes")
                  oQDo.Visible = True
               Else
                  oQDo.Visible = False
                  oQDo.CurrentAnswer = oQDo.Answers("No")
               End If
            Else
               oQDo.CurrentAnswer = oQDo.Answers(glass(0).Questions("Bring Vertical Bars Through").CurrentAnswer.BackendName)
               oQDo.Visible = False
            End If

            ' Runs for copies too. Valid points offer Yes, switching a No to Yes when Yes was
            ' hidden before. Invalid points hide Yes and leave the current answer to the default
            ' check further down, which only runs while the question is visible.
            If PointsValid Then
               If oQDo.Answers("Yes").Visible = False And oQDo.CurrentStringValue = "No" Then
                  oQDo.CurrentAnswer = oQDo.Answers("Yes")
               End If
               oQDo.Answers("Yes").Visible = True
            Else
               oQDo.Answers("Yes").Visible = False
            End If


            If oQDo.CurrentStringValue = "Yes" Then
               oQ1 = oGlass.Questions("Vertical Bar Daylight Opening")
               If Not IsNothing(oQ1) Then oQ1.Locked = True
               If b Then
                  oQ1 = oGlass.Questions("Horizontal Bar Daylight Opening")
                  If Not IsNothing(oQ1) Then oQ1.Locked = True
               End If
               ' Mirrors the horizontal block across the width: DrawStartX is compared with
               ' DOStartX + DOWidth/2, and centered bars are counted only when CenterValid is
               ' Always. Unlike the horizontal side, bar spacing is not unlocked here before the
               ' Ladder check.
               midpoint = oGlass.DOWidth / 2
               Dim id As CenterValidTypes
               For Each oGrille In PartnerBarList
                  'find out how many bars are in each group
                  id = JoineryI.CenterValid
                  If id = CenterValidTypes.Always AndAlso _
                     Math.Abs((oGrille.DrawStartX - Me.window.StartX) - (midpoint + oGlass.DOStartX - Me.window.StartX)) < 0.0078125 Then
                     'centered on the glass
                     'midpoint is the middle of the glass and the middle of DO
                     centeredcount += 1
                  Else
                     If (oGrille.DrawStartX - Me.window.StartX <= midpoint + oGlass.DOStartX - Me.window.StartX) Then
                        'this is within the DO
                        lefthalf += 1
                     ElseIf (oGrille.DrawStartX - Me.window.StartX > midpoint + oGlass.DOStartX - Me.window.StartX) Then
                        righthalf += 1
                     End If
                  End If
               Next
               Select Case JoineryI.PatternType
                  Case PatternTypes.Ladder
                     oQ1 = oGlass.Questions("Grille Bar Spacing")
                     If Not IsNothing(oQ1) Then
                        If lefthalf > 1 Or righthalf > 1 Then
                           oQ1.Locked = True
                        End If
                     End If
                  Case PatternTypes.Prairie
                     'if it is centered then make centered the default
                     oQ1 = oGlass.Questions("Vertical Bars")
                     If Not IsNothing(oQ1) Then
                        Dim oAA As Answer = Nothing
                        If centeredcount > 0 AndAlso lefthalf = 0 AndAlso righthalf = 0 Then
                           oAA = oQ1.Answers("Centered")
                        End If
                        If Not IsNothing(oAA) Then
                           oQ1.CurrentAnswer = oAA
                        End If
                     End If
               End Select

            Else
               oQ1 = oGlass.Questions("Vertical Bar Daylight Opening")
               If Not IsNothing(oQ1) Then oQ1.Locked = False
            End If
            ' Number Wide is driven by a shape-dependent count rather than the raw neighbour
            ' count. Fan glass with a Top answer drops two bars, so 5 neighbours give 3. A Bottom
            ' answer keeps the count only for stub, full or optional supports, and other fan
            ' answers keep the full count. Eyebrow and circle glass use the number of support
            ' bars. Every other shape gets -1, which leaves Number Wide alone.
            Select Case oGlass.GlassShape
               Case WindowTypes.Fan
                  If Not IsNothing(oGlass.Questions("Horizontal Bars")) Then
                     If InStr(oGlass.Questions("Horizontal Bars").CurrentStringValue, "Top") > 0 Then
                        BarCount = BarCount - 2 'with the top and the vertical.
                     ElseIf InStr(oGlass.Questions("Horizontal Bars").CurrentStringValue, "Bottom") > 0 Then
                        If JoineryI.SupportBarsValid = SupportBarsValid.StubSupports Or _
                           JoineryI.SupportBarsValid = SupportBarsValid.FullSupports Or _
                           JoineryI.SupportBarsValid = SupportBarsValid.OptionalSupports Then
                        Else
                           BarCount = -1
                        End If
                     End If
                  End If
               Case WindowTypes.Eyebrow, WindowTypes.Circle
                  'take out the support bar
                  BarCount = 0
                  For Each GBar In PartnerBarList
                     If IsSupportBar(oGlass, GBar, JoineryI) Then BarCount += 1
                  Next
               Case Else
                  'For this time, No support bar for vertical bar, there is none. 
                  'THey both can have those support bar so the logic that applies to the vertical
                  'does not apply to the horizontal off course.
                  BarCount = -1
            End Select


            '***************
            oQ1 = oGlass.Questions("Number Wide")
            If IsNothing(oQ1) = False Then
               ' Skipped for Frank patterns whose standard type is Custom. Otherwise a
               ' non-negative count picks the answer by that count and locks it when the answer
               ' exists, is visible and Yes is chosen.
               If JoineryI.PatternType <> PatternTypes.Frank OrElse _
               JoineryI.FrankSettings.StandardFrankType <> FLWType.Custom Then
                  If BarCount >= 0 Then

                     oA = oQ1.Answers(BarCount)
                     If IsNothing(oA) = False Then
                        If oA.Visible Then
                           If oQDo.CurrentStringValue = "Yes" Then
                              oQ1.Locked = True
                              oQ1.CurrentAnswer = oA
                           End If
                        End If
                     End If
                  End If
               End If

            End If

            ' Custom Aligned is offered only when the neighbouring points, rather than the bars,
            ' validate for this glass.
            PointList = GetPreviousPoints(oGlass)
            PointsValid = ValidatePreviousGrilleBars(oGlass, PointList)
            If PointsValid Then
               oQDo.Answers("Custom Aligned").Visible = True
            Else
               oQDo.Answers("Custom Aligned").Visible = False
            End If

            'Make sure that the default is chosen
            If oQDo.Visible Then
               ' If the current answer has just been hidden, the first visible answer in
               ' collection order replaces it; with no visible answer the current one stays.
               Dim bbb As Boolean
               For Each oA In oQDo.Answers
                  If oA.StringValue = oQDo.CurrentStringValue AndAlso Not oA.Visible Then
                     bbb = True
                  End If
               Next
               If bbb Then
                  For Each oA In oQDo.Answers
                     If oA.Visible Then
                        oQDo.CurrentAnswer = oA
                        Exit For
                     End If
                  Next
               End If
            End If

            ' The condition holds only for Custom Aligned, and then the point list replaces the
            ' partner bar list.
            If (oQDo.CurrentStringValue = "Yes" Or _
            oQDo.CurrentStringValue = "Custom Aligned") AndAlso _
             oQDo.CurrentStringValue = "Custom Aligned" Then 'custom
               PartnerBarList = PointList
            End If

         End If
      Else
         ' Hides both bring-through questions and sets them to No when they exist; the daylight
         ' opening and count locks are left unchanged.
         oQDo = oGlass.Questions("Bring Horizontal Bars Through")
         If IsNothing(oQDo) = False Then
            oQDo.Visible = False : oQDo.CurrentAnswer = oQDo.Answers("No")
         End If
         oQDo = oGlass.Questions("Bring Vertical Bars Through")
         If IsNothing(oQDo) = False Then
            oQDo.Visible = False : oQDo.CurrentAnswer = oQDo.Answers("No")
         End If

      End If
   End Sub
#End Region

End Class
