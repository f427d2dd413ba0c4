Imports ZALDETIA.CommonLibrary
Imports ZALDETIALib

Partial Public Class GP12
    Inherits clsGrillePattern

#Region "ValidateGrilleBars for GP12"

    ''' <summary>
    ''' Returns False for an empty list and leaves NumWideHigh unchanged. NumRad is never written.
    ''' Any two bars closer than Grilleapp.MinDistance on the checked axis make the layout invalid.
    ''' Reads the class JoineryI field, which must be filled before the call.
    ''' </summary>
    Private Function ValidatePreviousGrilleBars(ByVal oGlass As Glass, ByVal oGBs As GrilleBarList, ByRef NumWideHigh As Integer, Optional ByRef NumRad As Integer = 0) As Boolean

        'Identifies the number of grille bands based on the posistion in the stored grille list and the new filled
        'JoineryI structure.

        'This validates whether the grille is the correct grille band for the joinery, this may or may not be valid depending on the grille length
        'Step through the valid grille bands for the given door and adjust the number of grille bands appropriately
        'Using the current joinery structure
        'This needs to be applied for each glass panel.

        'We are using the shape direction to determine whether we need number wide or number high.

        Dim SpaceAviable As Single, GBThick As Single, DOHeight As Single, DOStartY As Single, DOWidth As Single, Valid As Boolean
        Dim GB As GrilleBar, CheckGB As GrilleBar, GoodToCheck As Boolean, MullShape As Boolean
        Dim DOStartX As Single

        If oGBs.Count > 0 Then
            SpaceAviable = Grilleapp.MinDistance
            GBThick = Grilleapp.BarThickness
            Valid = True
            If oGBs(0).GrilleBarType = GrilleBarTypes.Horizontal Then
                Call GetDOHeight(oGlass, window, DOHeight, DOStartY, JoineryI)
                For Each GB In oGBs
                    Dim GBStart As Single
                    GBStart = GB.DrawStartY
                    'Verify the grille bars in this band are still correct. 
                    For Each CheckGB In oGBs
                        If CheckGB IsNot GB Then
                            ' Only start Y is compared. Exit For leaves just this inner loop, and
                            ' the check below leaves the outer one.
                            If Math.Abs(GBStart - CheckGB.DrawStartY) < SpaceAviable Then
                                'the grille bars are closer than the minimum distance.
                                Valid = False
                                Exit For
                            End If
                        End If
                    Next
                    If Not Valid Then Exit For
                Next
                ' Horizontal bars report their plain count whether or not the spacing test passed,
                ' and no Number High answer is checked.
                NumWideHigh = oGBs.Count
            Else
                Dim GBStart As Single
                Call GetDOWidth(oGlass, window, DOStartX, DOWidth, JoineryI)
                'Verify the grille bars in this band are still correct.
                For Each GB In oGBs
                    GBStart = GB.DrawStartX
                    For Each CheckGB In oGBs
                        If CheckGB IsNot GB Then
                            If Math.Abs(GBStart - CheckGB.DrawStartX) < SpaceAviable Then
                                'the grille bars are closer than the minimum distance.
                                Valid = False
                                Exit For
                            End If
                        End If
                    Next
                    If Not Valid Then Exit For
                Next
                If Valid Then
                    'check to see if joint matches up with the graphic.
                    Dim TempNumWide As Integer = oGBs.Count
                    ' These shapes treat the centre as a mull, and bars left of it are mirrored to
                    ' the right.
                    Select Case window.WindowType
                        Case WindowTypes.BayQuarterHalfRnd_Special, WindowTypes.BayQuarterHalfRnd_Radial, WindowTypes.HalfRnd_Radial, WindowTypes.HalfRnd_Special, WindowTypes.TriColumn_Special, WindowTypes.TriColumn_Triangular, WindowTypes.Triangular_Special, WindowTypes.WedgeChord_Special, WindowTypes.Triangular_Radial
                            MullShape = True
                    End Select
                    ' A single bar on a half-round radial with two wide visible is counted as a
                    ' plain shape, giving 2.
                    If window.WindowType = WindowTypes.HalfRnd_Radial AndAlso JoineryI.TwoWideVisible AndAlso TempNumWide = 1 Then
                        MullShape = False
                    End If
                    If MullShape Then
                        'any number of grille bars can exist on one side of a center mull as long as they come up to a Door Separtion offset from the mull.
                        'HalfRound and Triangular can also have grille bars that overlay the center mull grille bar, the width of just one grille bar.
                        'going left to right
                        TempNumWide = 0
                        For Each GB In oGBs
                            Select Case window.WindowType
                                Case WindowTypes.BayQuarterHalfRnd_Special, WindowTypes.HalfRnd_Special, WindowTypes.TriColumn_Triangular, WindowTypes.WedgeChord_Special
                                    If GB.DrawStartX > DOStartX And GB.DrawStartX < (DOStartX + (DOWidth) / 2 - (oGlass.DOStartY - window.StartY)) Then
                                        ' A bar left of the centre counts twice because the mull
                                        ' shape repeats it on the right half. For these shapes the
                                        ' left half stops short of the centre by the glass
                                        ' daylight-opening offset from the window top.
                                        TempNumWide = TempNumWide + 2
                                    ElseIf GB.DrawStartX - GBThick / 2 < DOStartX + DOWidth / 2 And GB.DrawStartX + GBThick / 2 > DOStartX + DOWidth / 2 Then
                                        GoodToCheck = True
                                    End If
                                Case Else
                                    'each grille bar on a mull needs to be included as two grille.
                                    If GB.DrawStartX > DOStartX And GB.DrawStartX < (DOStartX + DOWidth / 2 - GBThick) Then
                                        TempNumWide = TempNumWide + 2
                                    ElseIf GB.DrawStartX - GBThick / 2 < DOStartX + DOWidth / 2 And GB.DrawStartX + GBThick / 2 > DOStartX + DOWidth / 2 Then
                                        GoodToCheck = True
                                    End If
                            End Select
                        Next
                        ' A bar straddling the centre adds two, otherwise one is added. Example:
                        ' one left bar plus a centre bar gives 4, and one left bar alone gives 3.
                        If GoodToCheck = True Then
                            TempNumWide = TempNumWide + 2
                        Else
                            TempNumWide = TempNumWide + 1
                        End If
                    Else
                        ' Without a mull shape the count is the number of openings, one more than
                        ' the bars, so 3 bars give 4.
                        TempNumWide = oGBs.Count + 1
                    End If
                    If oGlass.Questions("Number Wide").Visible Then
                        Dim ThisA As Answer
                        ' With a daylight-opening reference the count is looked up as it is,
                        ' otherwise one lower. A missing or hidden answer makes the layout
                        ' invalid.
                        If JoineryI.WideHighReference = WideHighReference.Daylight_Opening Then
                            'if the Wide high reference = Daylight opening then the number of grilles will appear correct transfer them as is.
                            ThisA = oGlass.Questions("Number Wide").Answers(CStr(TempNumWide))
                        Else
                            'if the numbers wide is to structural end points then there are numbers wide -1
                            ThisA = oGlass.Questions("Number Wide").Answers(CStr(TempNumWide - 1))
                        End If

                        If Not IsNothing(ThisA) Then
                            If Not ThisA.Visible Then
                                'if it does not match the grille is not valid. 
                                Valid = False
                            End If
                        Else
                            'an answer that did not exist, param file needs to be updated.
                            Valid = False
                        End If
                    End If
                    'valid number wide is the number of grille structurally
                    NumWideHigh = TempNumWide

                End If
            End If
        End If
        Return Valid

    End Function

    ''' <summary>
    ''' The JoineryI parameter hides the class field of the same name, so the field is neither read
    ''' nor set here.
    ''' </summary>
    Private Function GetCustomPreviousBars(ByVal oglass As Glass, ByVal PrevGBList As GrilleBarList, ByRef JoineryI As JoineryInfo) As GrilleBarList

        'Used to adjust the previous grille positions based on new panning values. 
        'Validates the location of the previous grille bars and re-calculates its location based on the current panning information.

        Dim GBList As GrilleBarList = New GrilleBarList, AdjGBList As GrilleBarList, PrevGBs As GrilleBarList
        AdjGBList = New GrilleBarList
        PrevGBs = New GrilleBarList

        If PrevGBList.Count > 0 Then
            'copy the list so the original list remains unchanged.
            PrevGBs.AddRange(PrevGBList)

            AdjGBList = CustomizePreviousBars(oglass, window, PrevGBs, JoineryI)

            If Not IsNothing(AdjGBList) AndAlso AdjGBList.Count > 0 Then
                GBList = AdjGBList
            End If
        End If
        'If the result is nothing then use the previous grille bar list as a start.
        'also if the adjusted previous list has no grille bars. 
        If IsNothing(GBList) OrElse GBList.Count = 0 Then GBList = PrevGBList

        Return GBList

    End Function

    ''' <summary>
    ''' Needs at least two bars, and with fewer the input list is returned as it is. The output bars
    ''' are always new vertical bars with only X set, whatever the input bar types or Y values were.
    ''' </summary>
    Private Function GetAdjustedAlignmentPreviousBars(ByVal oGlass As Glass, ByRef PrevGBList As GrilleBarList, ByRef JoineryI As JoineryInfo) As GrilleBarList

        'Modified 10/24/13 to fall back on the PrevGBList.
        'This will center the grille bars based on the existing starting positions.
        'The exercise only works on the X, but it could be manipulated for Y, but the grilleization would need to change. 

        If PrevGBList IsNot Nothing AndAlso PrevGBList.Count > 1 Then
            Dim GBXArray() As Single, VerifyGBXArray() As Single, GBList As GrilleBarList, i As Integer
            ReDim GBXArray(PrevGBList.Count - 1)
            ReDim VerifyGBXArray(PrevGBList.Count - 1)
            For i = 0 To UBound(GBXArray)
                GBXArray(i) = PrevGBList(i).DrawStartX
            Next

            ' Sorting makes index i and index UBound - i the left and right partners of each
            ' mirrored pair.
            Array.Sort(GBXArray)

            'There needs to be a match up between the center. 
            For i = 0 To UBound(GBXArray) / 2
                ' Each bar is paired with its mirror counted from the right edge. The two edge
                ' offsets are averaged, and the result is mirrored, so the layout ends up
                ' symmetric about the window centre. Example: with StartX 0 and Width 100, bars at
                ' 20, 48 and 80 give 20 and 80 from the outer pair, and the middle bar pairs with
                ' itself, (48 + 52) / 2 = 50.
                VerifyGBXArray(i) = window.StartX + (GBXArray(i) - window.StartX + window.StartX + window.Width - GBXArray(UBound(GBXArray) - i)) / 2
                VerifyGBXArray(UBound(VerifyGBXArray) - i) = window.StartX + window.Width - (VerifyGBXArray(i) - window.StartX)
            Next
            GBList = New GrilleBarList
            For i = 0 To UBound(VerifyGBXArray)
                Dim GB As GrilleBar
                GB = New GrilleBar(GrilleBarTypes.Vertical)
                GB.DrawStartX = VerifyGBXArray(i)
                GB.DrawEndX = VerifyGBXArray(i)
                GBList.Add(GB)
            Next
            Return GBList
        Else
            Return PrevGBList
        End If

    End Function

    ''' <summary>
    ''' A zero size discards the contents and leaves a single element, while any other size keeps
    ''' the existing values.
    ''' </summary>
    Private Sub ResetArray(ByRef TempArray() As Double, ByVal ReDimNum As Integer)

        If ReDimNum = 0 Then
            ReDim TempArray(0)
        Else
            ReDim Preserve TempArray(ReDimNum)
        End If

    End Sub

    Private Sub ValidateGAIandGlass()

        'This is used to correct the problems that occur when the glass changes number wide or high answers
        'So that when the grille questions appear their default answer is appropriate for the new setup.

        '2/10/2015. The customer wants panning questions to remember the initial values until the answer is changed or the 
        'Panning question is changed to custom. 

        'if the current answers of the answer grille question changes reset grille division to the appropriate standard if it is locked.
        'For each change to number wide and high reset the standards for each glass as needed.

        Dim GoodToSet As Boolean(), i As Integer
        ' One flag per glass, indexed like glass. An empty glass list gives an empty array, and
        ' both loops then do nothing.
        ReDim GoodToSet(glass.Count - 1)
        'initial values are good to set, so none are reset to "none"
        For i = 0 To UBound(GoodToSet)
            GoodToSet(i) = True
        Next

        'set the grille division questions that are no longer valid to none
        'GoodToSet over writewrites True values to False, it does not give True values when a false exists prior. 
        ValidateGAIandGlass(GoodToSet)

        For i = 0 To glass.Count - 1
            Dim GD As Question = glass(i).Questions("Grille Division Type"), A As Answer, AnyMatch As Boolean = False
            If GoodToSet(i) Then
                If GD.Locked Then
                    'Reset the standard for each lite. If grille division is being changed for a particular door, it matters. 
                    'if not, then the standards for all doors would have to be the same.
                    'SetStandards won't make the question unlocked, it is unlocked below.
                    If GD.Answers("Typical").Visible Then
                        SetStandards(glass(i))
                    Else
                        'Look for typical only answers. 
                        For Each A In GD.Answers
                            ' InStr compares case-sensitively under the default compare setting,
                            ' so only this exact casing matches.
                            If InStr(A.BackendName, "Typical") > 0 Then
                                AnyMatch = True
                                Exit For
                            End If
                        Next
                        'Some General typical is no longer valid. Set to custm
                        If Not AnyMatch Then GD.CurrentAnswer = GD.Answers("Custom")
                    End If
                End If
                'unlock the question
                GD.Locked = False
            Else
                ' A glass whose setup is no longer valid is forced to None and locked, while every
                ' other glass ends up unlocked.
                GD.CurrentAnswer = GD.Answers("None")
                GD.Locked = True
            End If
        Next

    End Sub
    Private Sub Validate_Questions()

        'Description
        'If any questions are missing then adds them to the question list.

        Dim GoodToSet As Boolean
        Dim i As Integer, A As Answer

        Dim oGlass As Glass, Q As Question
        Dim BackEndArray() As String, CurAnsArray() As String

        'make sure Grille Steps have been set up prior to setting the required questions
        If Not grilleEngine Is Nothing Then
            ' Steps are set up before any questions are added. The count check keeps repeated
            ' calls from rebuilding them.
            If grilleEngine.Steps.Count = 0 Then grilleEngine.SetupSteps()
        End If

        'add the grilld is shown question since this determines if any grille questions show
        If Questions("Standard") Is Nothing Then
            Q = New Question
            Q.BackendName = "Standard"
            Q.DisplayName = Q.BackendName
            Q.QuestionType = QuestionTypes.MultiChoiceText
            Q.Visible = False
            A = New Answer
            A.BackendName = "Yes"
            A.DisplayName = A.BackendName
            A.StringValue = A.BackendName
            Q.Answers.Add(A)
            A = New Answer
            A.BackendName = "No"
            A.DisplayName = A.BackendName
            A.StringValue = A.BackendName
            Q.Answers.Add(A)
            Questions.Add(Q)
        End If

        'Add the numbers wide and high questions to the question list
        Dim HorizontalOrVerticalIndex As Integer, HorizontalOrVertical As String
        'Modification Date: 04/26/2013: Changed the Boundary condition so that it can generate extra number of question as per the length array to bypass the out of range exception issue
        Dim j As Integer
        'looping for Number wide and number High
        For HorizontalOrVerticalIndex = 0 To 1
            If HorizontalOrVerticalIndex = 0 Then
                HorizontalOrVertical = "Vertical"
            Else
                HorizontalOrVertical = "Horizontal"
            End If
            ' Runs one past the Number Wide answer count, giving one more Specify and Changed pair
            ' than there are answers. The count comes from Number Wide for the Horizontal
            ' questions as well.
            For j = 1 To Questions("Number Wide").Answers.Count + 1
                If Questions(HorizontalOrVertical & " Specify " & j) Is Nothing Then
                    Q = New Question
                    Q.BackendName = HorizontalOrVertical & " Specify " & j
                    Q.DisplayName = HorizontalOrVertical & " Specify " & j
                    Q.QuestionType = QuestionTypes.FreeNumeric
                    Q.Visible = False
                    Questions.Add(Q)
                End If
                If Questions(HorizontalOrVertical & " Changed " & j) Is Nothing Then
                    Q = New Question
                    Q.BackendName = HorizontalOrVertical & " Changed " & j
                    Q.DisplayName = HorizontalOrVertical & " Changed " & j
                    Q.QuestionType = QuestionTypes.String
                    Q.Visible = False
                    Questions.Add(Q)
                End If
            Next
        Next

        'Flanker Spoke Angle
        If Questions("Flanker Spoke Angle") Is Nothing Then
            Q = New Question
            Q.BackendName = "Flanker Spoke Angle"
            Q.DisplayName = "Flanker Spoke Angle"
            Q.QuestionType = QuestionTypes.FreeNumeric
            Q.Visible = False
            Questions.Add(Q)
        End If

        'make sure each glass has the current (or the new of this param updating) answers available. 
        For Each oGlass In glass
            'create a boolean to tell whether or not the string array requires updating.
            GoodToSet = False
            ' A glass is rebuilt when its question count differs or when any backend name of a
            ' question or answer is missing. Answer order and display text are not compared.
            If oGlass.Questions.Count <> Questions.Count Then
                GoodToSet = True
            Else
                For Each Q In Questions
                    If oGlass.Questions(Q.BackendName) Is Nothing Then
                        'if the question does not already exist for this glass then the glass needs to be updated. 
                        GoodToSet = True
                        Exit For
                    Else
                        'Check the answer array count. 
                        If Q.Answers.Count <> oGlass.Questions(Q.BackendName).Answers.Count Then
                            GoodToSet = True
                            Exit For
                        End If
                        For Each A In Q.Answers
                            If oGlass.Questions(Q.BackendName).Answers(A.BackendName) Is Nothing Then
                                GoodToSet = True
                                Exit For
                            End If
                        Next
                    End If
                    'if not going to use the rest of the loop get out now
                    If GoodToSet Then Exit For
                Next
            End If

            If GoodToSet Then
                'Reset array for each glass one at a time.
                ReDim BackEndArray(0)
                ReDim CurAnsArray(0)
                'copy the questions just in case a  new question is added in the future.  
                'I should not delete any questions as they could have no mearning to any other pattern.
                For Each Q In oGlass.Questions
                    ReDim Preserve BackEndArray(UBound(BackEndArray) + 1)
                    ReDim Preserve CurAnsArray(UBound(CurAnsArray) + 1)
                    BackEndArray(UBound(BackEndArray)) = Q.BackendName
                    'set value depends on the question type - answers and values.
                    Select Case Q.QuestionType
                        Case QuestionTypes.FreeNumeric
                            ' Numeric values go to text here and come back through IsNumeric and
                            ' CSng, both of which use the current culture.
                            CurAnsArray(UBound(CurAnsArray)) = CStr(Q.CurrentFloatValue)
                        Case QuestionTypes.String
                            CurAnsArray(UBound(CurAnsArray)) = Q.CurrentStringValue
                        Case Else
                            If Not Q.CurrentAnswer Is Nothing Then
                                CurAnsArray(UBound(CurAnsArray)) = Q.CurrentAnswer.BackendName
                            End If
                    End Select
                Next
                'update the array, and create a new array and clone the questions. 
                oGlass.Questions = Questions.Clone
                If oGlass.GlassShape = WindowTypes._NotSet Then oGlass.GlassShape = window.WindowType
                'may be a question that no longer exists.
                For i = 0 To UBound(BackEndArray)
                    ' Empty strings are not restored, so a blank string question keeps whatever
                    ' value the clone holds.
                    If Len(BackEndArray(i)) > 0 And Len(CurAnsArray(i)) > 0 Then
                        If Not oGlass.Questions(BackEndArray(i)) Is Nothing Then
                            With oGlass.Questions(BackEndArray(i))
                                Select Case .QuestionType
                                    Case QuestionTypes.FreeNumeric
                                        If IsNumeric(CurAnsArray(i)) Then .CurrentFloatValue = CSng(CurAnsArray(i))
                                    Case QuestionTypes.String
                                        .CurrentStringValue = CurAnsArray(i)
                                    Case Else
                                        If .Answers.Count > 0 Then
                                            ' A saved answer name that no longer exists leaves the
                                            ' clone's current answer in place.
                                            If Not .Answers(CurAnsArray(i)) Is Nothing Then
                                                'This sets the current answer from the backendname in the backendarray.
                                                .CurrentAnswer = .Answers(CurAnsArray(i))
                                            End If
                                        End If
                                End Select
                            End With
                        End If
                    End If
                Next
            End If
        Next

    End Sub

    ''' <summary>
    ''' Only multiple-choice and standard questions are touched, and "nearest" means the first
    ''' visible answer in list order. If no answer is visible, or the current backend name is not in
    ''' the list, the current answer is left as it was.
    ''' </summary>
    Private Sub ValidateCurrentAnswers(ByVal oGlass As Glass)

        'Validates that the questions within a glass object have a current Answer that is Visible and if incorrectly set, 
        'set to the nearest visible answer otherwise if no answer visible then nothing is set. 

        For Each Q As Question In oGlass.Questions

            Select Case Q.QuestionType
                Case QuestionTypes.MultiChoiceText, QuestionTypes.Standard
                    'If no current answer exists look for the first visible one.
                    If Q.CurrentAnswer Is Nothing Then
                        'set to the first visible answer
                        For Each A As Answer In Q.Answers
                            If A.Visible Then
                                Q.CurrentAnswer = A
                                Exit For
                            End If
                        Next
                    Else
                        'Find the matching answer.
                        For Each A As Answer In Q.Answers
                            If A.BackendName = Q.CurrentAnswer.BackendName Then
                                If Not A.Visible Then
                                    'If current answer is not visible then find a new answer 
                                    For Each A2 As Answer In Q.Answers
                                        If A2.Visible Then
                                            Q.CurrentAnswer = A2
                                            Exit For
                                        End If
                                    Next
                                End If
                                Exit For
                            End If
                        Next
                    End If
            End Select
        Next

    End Sub

    Private Sub ValidateCurrentAnswer(ByVal oQ As Question)

        'Validates the questions current answer if its invisible then sets it to the nearest answer which is visible. 

        'Find the matching answer.
        For Each A As Answer In oQ.Answers
            ' Matches on StringValue rather than backend name. If no answer's value matches,
            ' nothing changes.
            If oQ.CurrentStringValue = A.StringValue Then
                'If name matches then test if its visible.
                If Not A.Visible Then
                    'if not visible then search for another answer
                    For Each A2 As Answer In oQ.Answers
                        If A2.Visible Then
                            oQ.CurrentAnswer = A2
                            Exit For
                        End If
                    Next
                End If
                Exit For 'found the matching answer so exit either way
            End If
        Next

    End Sub

    Private Function GetJoineryTypeForPattern(ByVal oGlass As Glass) As JoineryInfo

        ' This local hides the class field, so the adjusted settings are only returned, never
        ' stored on the class.
        Dim JoineryI As JoineryInfo = GetJoineryType(oGlass)
        Dim SpokeOptionExist As Boolean = False, TriSpokeOptionExist As Boolean = False
        Dim SpecifyFilledSpokeeAngle As Single = 0

        Select Case window.WindowType
            Case WindowTypes.HalfRnd_Radial, WindowTypes.ArchTriangular_Radial
                ' A negative minimum is raised to 0, not to MinimumSpokeAngle. Any other value
                ' below MinimumSpokeAngle is raised to it.
                If JoineryI.SpecifyMinSpokeAngle < 0 Then
                    JoineryI.SpecifyMinSpokeAngle = 0
                ElseIf JoineryI.SpecifyMinSpokeAngle < JoineryI.MinimumSpokeAngle Then
                    JoineryI.SpecifyMinSpokeAngle = JoineryI.MinimumSpokeAngle
                End If
                ' The maximum is kept within (0, 90]; 0, negatives and values over 90 all become
                ' 90.
                If JoineryI.SpecifyMaxSpokeAngle <= 0 Or JoineryI.SpecifyMaxSpokeAngle > 90 Then
                    JoineryI.SpecifyMaxSpokeAngle = 90
                End If

                'flanker spoke angle verifications 
                If Not IsNothing(oGlass.Questions("Flanker Spoke Angle")) Then
                    SpecifyFilledSpokeeAngle = CSng(oGlass.Questions("Flanker Spoke Angle").CurrentFloatValue)
                    ' Zero or negative means no flanker angle was entered and is left as it is.
                    ' Otherwise the angle is clamped, e.g. with min 15 and max 90 an entry of 10
                    ' becomes 15.
                    If SpecifyFilledSpokeeAngle > 0 Then
                        If SpecifyFilledSpokeeAngle < JoineryI.SpecifyMinSpokeAngle Then
                            SpecifyFilledSpokeeAngle = JoineryI.SpecifyMinSpokeAngle
                        ElseIf SpecifyFilledSpokeeAngle > JoineryI.SpecifyMaxSpokeAngle Then
                            SpecifyFilledSpokeeAngle = JoineryI.SpecifyMaxSpokeAngle
                        End If
                        oGlass.Questions("Flanker Spoke Angle").CurrentFloatValue = SpecifyFilledSpokeeAngle
                    End If
                End If

            Case Else
                JoineryI.SpecifySpokeAngle = False
        End Select

        If JoineryI.SpecifySpokeAngleBelowCorner Then
            'if the flat mitered is above the corner and there is spoke angle specification then the Spoke angle can be specifed below the corner.
        Else
            JoineryI.SpecifySpokeAngleBelowCorner = False
        End If
        ' This corner type overrides whatever intersection was configured, and other corner types
        ' keep theirs.
        Select Case JoineryI.TriCornerType
            Case TriCornerConstruction.HeadSideMitered_SpokeLappedToHead
                'the corner spoke intersection should always be at the head
                JoineryI.CornerSpokeIntersection = CornerSpokeIntersectionType.AboveCorner
        End Select

        'Bag handle any remaining cut interior grilles offset distances to the corresponding offset
        If JoineryI.InteriorGrilles.CopingOffset <> 0 And JoineryI.InteriorGrilles.CopingOffsetHead = 0 And JoineryI.InteriorGrilles.CopingOffsetSill = 0 And JoineryI.InteriorGrilles.CopingOffsetSide = 0 Then
            JoineryI.InteriorGrilles.CopingOffsetHead = JoineryI.InteriorGrilles.CopingOffset
            JoineryI.InteriorGrilles.CopingOffsetSill = JoineryI.InteriorGrilles.CopingOffset
            JoineryI.InteriorGrilles.CopingOffsetSide = JoineryI.InteriorGrilles.CopingOffset
        End If

        'match exactly the existing surround thickness
        JoineryI.InteriorGrilles.BarThickness = Grilleapp.BarThickness

        'bag handle distances greater than 0 for Grille Spacing affecting the Minimum vertical flanker from horizontal notch
        If JoineryI.MinimumFlankerVertical_fromHorizontalNotch = 0 Then
            ' Zero means unset here, and Grilleapp.MinDistance is used in its place.
            JoineryI.MinimumFlankerVertical_fromHorizontalNotch = Grilleapp.MinDistance
        End If

        Return JoineryI

    End Function

    ''' <summary>
    ''' Returns a segment 5 units long from the start point along Angle in radians, with Y growing
    ''' by the sine. Both branches give the same point, e.g. 0 gives (Startx + 5, Starty) and π/2
    ''' gives (Startx, Starty + 5).
    ''' </summary>
    Private Function GetLine(ByVal Startx As Single, ByVal Starty As Single, ByVal Angle As Single) As LineSegment

        Dim X1 As Single, Y1 As Single
        If Angle <= Math.PI / 2 Then
            X1 = CSng(Startx + System.Math.Cos(Angle) * 5)
            Y1 = CSng(Starty + System.Math.Sin(Angle) * 5)
        Else
            X1 = CSng(Startx - System.Math.Cos(System.Math.PI - Angle) * 5)
            Y1 = CSng(Starty + System.Math.Sin(System.Math.PI - Angle) * 5)
        End If

        Return New LineSegment(Startx, Starty, X1, Y1)

    End Function

#End Region

End Class
