' Fills a windowset's visible, unlocked dimensions with randomly chosen answers or random
' whole-number values so a unit test can exercise the PK, and can report call sizes that fall
' outside frame limitations. SelectUnitTestDimensions drives the work: it loads the windowset
' limitations once, then for each window it sets Call Width and Call Height, loads that window's
' limitations, runs CheckCallSizesVsLimitations when asked, and randomizes the windowset's and the
' window's other dimensions. List-style questions get an answer from GetRandomDimensionAnswer.
' Calculated and glass thickness questions get a number from GetRandomDimensionFloatValue, bounded
' by the matching Min and Max limitations. Both draw from one Random held by the instance, through
' GetRandomNumber.
Imports WeltaRia
Imports System.Text

''' <summary>
''' The NonCS_UnitTest class is used to test the PK.
''' </summary>
Public Class NonCS_UnitTest
    Inherits VSAPKLibrary

#Region " Public VSA Database Methods "



    ''' <summary>
    ''' Changes are made through SetCurrentAnswerAndAnsweredBy or TrackDimensionChange, marked as
    ''' Programmatic. The only other output is the text appended to
    ''' oParams.CallSizeVsLimitationMessage. The windowset limitation list is built once before the
    ''' loop and shared by every window, while a fresh window limitation list is built for each
    ''' window.
    ''' </summary>
    Public Overridable Sub SelectUnitTestDimensions(ByVal oParams As SelectUnitTestDimensionsParameters)
        Dim oWindowset As AWindowset = CType(oParams.Windowset, AWindowset)
        Dim iWindowCounter As Integer
        Dim oCurrentWindow As AWindow

        'create a list to hold the windowset limitations
        Dim alWindowsetLimitations As New LimitationMetaDataList
        'set the initial required data object
        alWindowsetLimitations.RequiredData = New MetaLimitationRequiredData(Nothing, oWindowset, Nothing)

        'get the windowset limitations
        GetAvailableWindowsetLimitations(CType(oParams.Windowset, AWindowset), alWindowsetLimitations, LibraryObject.DataAccess)

        ' Windows is cast to ArrayList only to read its count. Windows are then visited in index
        ' order, and each pass finishes all work for one window before the next begins.
        For iWindowCounter = 0 To CType(oWindowset.Windows, ArrayList).Count - 1
            oCurrentWindow = oWindowset.Windows.Item(iWindowCounter)

            ' Call Width and Call Height are set first, and only when they exist, are visible and
            ' are unlocked. GetRandomDimensionAnswer may return Nothing, which is passed on as it
            ' is.
            If QnAHelpers.DimensionExists(oCurrentWindow, "Call Width") Then
                If oCurrentWindow.Dimensions("Call Width").Visible Then
                    If Not oCurrentWindow.Dimensions("Call Width").Locked Then
                        oCurrentWindow.Dimensions("Call Width").SetCurrentAnswerAndAnsweredBy(GetRandomDimensionAnswer(oCurrentWindow.Dimensions("Call Width")), AnsweredBy.Programmatic)
                    End If
                End If
            End If
            If QnAHelpers.DimensionExists(oCurrentWindow, "Call Height") Then
                If oCurrentWindow.Dimensions("Call Height").Visible Then
                    If Not oCurrentWindow.Dimensions("Call Height").Locked Then
                        oCurrentWindow.Dimensions("Call Height").SetCurrentAnswerAndAnsweredBy(GetRandomDimensionAnswer(oCurrentWindow.Dimensions("Call Height")), AnsweredBy.Programmatic)
                    End If
                End If
            End If

            'create a list to hold the window limitations
            Dim alWindowLimitations As New LimitationMetaDataList
            'set the initial required data object
            alWindowLimitations.RequiredData = New MetaLimitationRequiredData(oCurrentWindow, Nothing, Nothing)

            'get the window limitations
            GetAvailableWindowLimitations(oCurrentWindow, alWindowLimitations, LibraryObject.DataAccess)

            ' The check runs only after this window's limitations are loaded, because it reads
            ' both the windowset and the window limitation lists.
            If CType(oParams, SelectUnitTestDimensionsParameters).CheckCallSizeVsLimitation Then
                ' The message is appended, so after the loop it holds every window's result.
                oParams.CallSizeVsLimitationMessage &= CheckCallSizesVsLimitations(oCurrentWindow, alWindowsetLimitations, alWindowLimitations)
            End If

            ' The windowset's own dimensions are randomized inside the window loop, so they are
            ' picked again for every window and the values left behind are those from the last
            ' window's pass. With no windows they are never changed.
            For Each oWindowsetDim As Dimension In oWindowset.Dimensions
                If oWindowsetDim.Visible Then
                    If Not oWindowsetDim.Locked Then
                        Dim fRandomValue As Single
                        Dim oAnswer As Answer
                        ' The question type decides where the value comes from. List-style types
                        ' pick one of the dimension's visible answers, calculated and glass
                        ' thickness types get a whole number within the windowset limitations for
                        ' that dimension, and every other type is left untouched.
                        Select Case oWindowsetDim.QuestionType
                            Case QuestionTypes.BasicTextBox, QuestionTypes.SelectOneOrFillInWinset
                                oAnswer = GetRandomDimensionAnswer(oWindowsetDim)
                                oWindowset.TrackDimensionChange(oWindowsetDim, oAnswer, AnsweredBy.Programmatic)
                            Case QuestionTypes.CalculatedLabel, QuestionTypes.GlassThicknessList
                                fRandomValue = GetRandomDimensionFloatValue(oWindowsetDim, oCurrentWindow, alWindowsetLimitations)
                                oWindowset.TrackDimensionChange(oWindowsetDim, fRandomValue, AnsweredBy.Programmatic)
                            Case Else
                        End Select
                    End If
                End If
            Next


            ' The window's remaining dimensions follow the same rules but are bounded by this
            ' window's limitations instead. Call Width and Call Height are skipped here so the
            ' values chosen above are not picked a second time.
            For Each oDimension As Dimension In oCurrentWindow.Dimensions
                If oDimension.Visible Then
                    If Not oDimension.Locked Then
                        If oDimension.BackendName <> "Call Width" AndAlso _
                            oDimension.BackendName <> "Call Height" Then
                            Dim fRandomValue As Single
                            Dim oAnswer As Answer
                            Select Case oDimension.QuestionType
                                Case QuestionTypes.BasicTextBox, QuestionTypes.SelectOneOrFillInWinset
                                    oAnswer = GetRandomDimensionAnswer(oDimension)
                                    oCurrentWindow.TrackDimensionChange(oDimension, oAnswer, AnsweredBy.Programmatic)
                                Case QuestionTypes.CalculatedLabel, QuestionTypes.GlassThicknessList
                                    fRandomValue = GetRandomDimensionFloatValue(oDimension, oCurrentWindow, alWindowLimitations)
                                    oCurrentWindow.TrackDimensionChange(oDimension, fRandomValue, AnsweredBy.Programmatic)
                                Case Else
                            End Select
                        End If
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' This method is called by the UnitTest to check the call size(the actual dimensions of the window) vs. the
    ''' Window and Windowset limitations.  If any window has an invalid call size, then a message is returned
    ''' </summary>
    Protected Overridable Function CheckCallSizesVsLimitations(ByVal oWindow As AWindow, _
                                                           ByVal alWindowsetLimitations As LimitationMetaDataList, _
                                                           ByVal alWindowLimitations As LimitationMetaDataList) As String
        ' -1 marks a bound that was not found. Every later test requires a bound above zero, so a
        ' missing or non-positive limitation is simply never checked.
        Dim fMinFrameWidth As Single = -1
        Dim fMaxFrameWidth As Single = -1
        Dim fMinFrameHeight As Single = -1
        Dim fMaxFrameHeight As Single = -1
        Dim fMinOverallFrameWidth As Single = -1
        Dim fMaxOverallFrameWidth As Single = -1
        Dim fMinOverallFrameHeight As Single = -1
        Dim fMaxOverallFrameHeight As Single = -1

        Dim oWidthDimension As Dimension
        Dim oHeightDimension As Dimension
        Dim oCallWidthAnswer As Answer = Nothing
        Dim oCallHeightAnswer As Answer = Nothing
        Dim oCrossCallWidthAnswer As Answer = Nothing
        Dim oCrossCallHeightAnswer As Answer = Nothing
        Dim sWidthInvalidMessage As String = "The following call widths are outside the limitation bounds: "
        Dim sHeightInvalidMessage As String = "The following call heights are outside the limitation bounds: "
        Dim sbWidthMessage As New StringBuilder
        Dim sbHeightMessage As New StringBuilder
        Dim sbReturnMessage As New StringBuilder
        ' Bounds are gathered only when Call Width exists, is visible and is unlocked. Otherwise
        ' all eight stay at -1, and no width or height answer can be reported.
        If QnAHelpers.DimensionExists(oWindow, "Call Width") AndAlso oWindow.Dimensions("Call Width").Visible AndAlso Not oWindow.Dimensions("Call Width").Locked Then
            ' Each list is scanned in order, and a later entry of the same standard type
            ' overwrites an earlier one. The scan stops early once all four values it looks for
            ' are positive.
            For Each oMetaLimitation As LimitationMetaData In alWindowLimitations
                If oMetaLimitation.StandardType = StandardLimitations.MinimumFrameWidth Then
                    fMinFrameWidth = Convert.ToSingle(oMetaLimitation.GeneralCompairValue)
                ElseIf oMetaLimitation.StandardType = StandardLimitations.MaximumFrameWidth Then
                    fMaxFrameWidth = Convert.ToSingle(oMetaLimitation.GeneralCompairValue)
                ElseIf oMetaLimitation.StandardType = StandardLimitations.MinimumFrameHeight Then
                    fMinFrameHeight = Convert.ToSingle(oMetaLimitation.GeneralCompairValue)
                ElseIf oMetaLimitation.StandardType = StandardLimitations.MaximumFrameHeight Then
                    fMaxFrameHeight = Convert.ToSingle(oMetaLimitation.GeneralCompairValue)
                End If
                If fMinFrameWidth > 0 AndAlso fMaxFrameWidth > 0 AndAlso fMinFrameHeight > 0 AndAlso fMaxFrameHeight > 0 Then
                    Exit For
                End If
            Next
            For Each oMetaLimitation As LimitationMetaData In alWindowsetLimitations
                If oMetaLimitation.StandardType = StandardLimitations.MinimumOverallFrameWidth Then
                    fMinOverallFrameWidth = Convert.ToSingle(oMetaLimitation.GeneralCompairValue)
                ElseIf oMetaLimitation.StandardType = StandardLimitations.MaximumOverallFrameWidth Then
                    fMaxOverallFrameWidth = Convert.ToSingle(oMetaLimitation.GeneralCompairValue)
                ElseIf oMetaLimitation.StandardType = StandardLimitations.MinimumOverallFrameHeight Then
                    fMinOverallFrameHeight = Convert.ToSingle(oMetaLimitation.GeneralCompairValue)
                ElseIf oMetaLimitation.StandardType = StandardLimitations.MaximumOverallFrameHeight Then
                    fMaxOverallFrameHeight = Convert.ToSingle(oMetaLimitation.GeneralCompairValue)
                End If
                If fMinOverallFrameWidth > 0 AndAlso fMaxOverallFrameWidth > 0 AndAlso fMinOverallFrameHeight > 0 AndAlso fMaxOverallFrameHeight > 0 Then
                    Exit For
                End If
            Next
        End If

        'first check the call width
        oWidthDimension = oWindow.Dimensions("Call Width")

        ' Every visible answer of the dimension is tested, not only the current one. Answers with
        ' a FloatValue of zero or less are skipped.
        If Not oWidthDimension.Answers Is Nothing AndAlso oWidthDimension.Answers.VisibleAnswerCount > 0 Then
            Dim alAnswers As AnswerList
            alAnswers = oWidthDimension.Answers.GetVisibleAnswers
            If Not alAnswers Is Nothing AndAlso alAnswers.Count > 0 Then
                For Each oCurrentAnswer As Answer In alAnswers
                    If oCurrentAnswer.FloatValue > 0 Then
                        ' Only the first failing test is reported for each answer, in the order
                        ' window minimum, overall minimum, window maximum, overall maximum. For
                        ' example, with a minimum frame width of 24 and a minimum overall frame
                        ' width of 30, an answer of 20 gets only the minimum frame width line,
                        ' while 26 gets the overall line.
                        If fMinFrameWidth > 0 AndAlso oCurrentAnswer.FloatValue < fMinFrameWidth Then
                            sbWidthMessage.AppendLine("Call width " & oCurrentAnswer.DisplayName & " is less than the minimum frame width limitation")
                        ElseIf fMinOverallFrameWidth > 0 AndAlso oCurrentAnswer.FloatValue < fMinOverallFrameWidth Then
                            sbWidthMessage.AppendLine("Call width " & oCurrentAnswer.DisplayName & " is less than the minimum overall frame width limitation")
                        ElseIf fMaxFrameWidth > 0 AndAlso oCurrentAnswer.FloatValue > fMaxFrameWidth Then
                            sbWidthMessage.AppendLine("Call width " & oCurrentAnswer.DisplayName & " is greater than the maximum frame width limitation")
                        ElseIf fMaxOverallFrameWidth > 0 AndAlso oCurrentAnswer.FloatValue > fMaxOverallFrameWidth Then
                            sbWidthMessage.AppendLine("Call width " & oCurrentAnswer.DisplayName & " is greater than the maximum overall frame width limitation")
                        End If
                    End If
                Next
            End If
        End If

        'now check the call height
        oHeightDimension = oWindow.Dimensions("Call Height")

        ' Heights follow the same rules and test order as widths, using the four height bounds.
        If Not oHeightDimension.Answers Is Nothing AndAlso oHeightDimension.Answers.VisibleAnswerCount > 0 Then
            Dim alAnswers As AnswerList
            alAnswers = oHeightDimension.Answers.GetVisibleAnswers
            If Not alAnswers Is Nothing AndAlso alAnswers.Count > 0 Then
                For Each oCurrentAnswer As Answer In alAnswers
                    If oCurrentAnswer.FloatValue > 0 Then
                        If fMinFrameHeight > 0 AndAlso oCurrentAnswer.FloatValue < fMinFrameHeight Then
                            sbHeightMessage.AppendLine("Call height " & oCurrentAnswer.DisplayName & " is less than the minimum frame height limitation")
                        ElseIf fMinOverallFrameHeight > 0 AndAlso oCurrentAnswer.FloatValue < fMinOverallFrameHeight Then
                            sbHeightMessage.AppendLine("Call height " & oCurrentAnswer.DisplayName & " is less than the minimum overall height width limitation")
                        ElseIf fMaxFrameHeight > 0 AndAlso oCurrentAnswer.FloatValue > fMaxFrameHeight Then
                            sbHeightMessage.AppendLine("Call height " & oCurrentAnswer.DisplayName & " is greater than the maximum frame height limitation")
                        ElseIf fMaxOverallFrameHeight > 0 AndAlso oCurrentAnswer.FloatValue > fMaxOverallFrameHeight Then
                            sbHeightMessage.AppendLine("Call height " & oCurrentAnswer.DisplayName & " is greater than the maximum overall frame height limitation")
                        End If
                    End If
                Next
            End If
        End If

        'now set the return value
        If sbWidthMessage.Length > 0 Then
            ' A heading is written only for a section that has lines, and the width section always
            ' comes before the height section.
            sbReturnMessage.AppendLine(sWidthInvalidMessage)
            sbReturnMessage.AppendLine(sbWidthMessage.ToString)
        End If
        If sbHeightMessage.Length > 0 Then
            sbReturnMessage.AppendLine(sHeightInvalidMessage)
            sbReturnMessage.AppendLine(sbHeightMessage.ToString)
        End If


        ' An empty string means no out-of-range call size was found for this window, so appending
        ' it to the caller's message adds nothing.
        Return sbReturnMessage.ToString
    End Function

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' One generator per instance is reused by every GetRandomNumber call. Repeated picks within a
    ''' run therefore come from one sequence rather than from newly seeded generators.
    ''' </summary>
    Private ReadOnly m_cRandomGenerator As Random = New Random()


    ''' <summary>
    ''' Picks a random position among the visible answers, counting from 1, then walks the whole
    ''' answer list, counting only visible answers until that position is reached. When the answer
    ''' there is blank, both the target and the counter move up by one, so the next visible answer
    ''' is taken instead. Example: with visible answers A, blank, C and a pick of 2, the blank is
    ''' passed over and C is returned. Nothing is returned for a null dimension, for no visible
    ''' answers, or when every visible answer from the picked position on is blank.
    ''' </summary>
    Private Function GetRandomDimensionAnswer(ByVal oDimension As Dimension) As Answer
        Dim oReturnAnswer As Answer = Nothing
        If Not oDimension Is Nothing Then
            If oDimension.Answers.VisibleAnswerCount > 0 Then
                Dim iHighNumber As Integer
                iHighNumber = oDimension.Answers.VisibleAnswerCount
                ' Adding 1 makes the upper end inclusive, so the pick lies between 1 and the
                ' visible answer count.
                Dim iRandomNumber As Integer = GetRandomNumber(1, iHighNumber + 1)
                Dim iCurrentCount As Integer = 1
                For Each oCurrentAnswer As Answer In oDimension.Answers
                    If oCurrentAnswer.Visible Then
                        If iCurrentCount = iRandomNumber Then
                            If oCurrentAnswer.IsBlankAnswer Then
                                iRandomNumber += 1
                                iCurrentCount += 1
                            Else
                                oReturnAnswer = oCurrentAnswer
                                Exit For
                            End If
                        Else
                            iCurrentCount += 1
                        End If
                    End If
                Next
            End If
        End If
        Return oReturnAnswer
    End Function

    ''' <summary>
    ''' Starts from default bounds of 17 and 44 and replaces them with Min and Max limitations whose
    ''' source object is this same dimension instance. When several match, the last Min or Max in
    ''' the list wins. The bounds then pass through Round, with Up for the low bound and Down for
    ''' the high bound, and a whole number between them, both ends included, is returned as a
    ''' Single.
    ''' </summary>
    Protected Overridable Function GetRandomDimensionFloatValue(ByVal oDimension As Dimension, ByVal oWindow As AWindow, ByVal alReturnLimitations As LimitationMetaDataList) As Single
        Dim fLow As Single = 17
        Dim fHigh As Single = 44
        Dim fReturnValue As Single = 32
        Dim iHigh As Integer = fHigh
        Dim iLow As Integer = fLow
        For iCount As Integer = 0 To alReturnLimitations.Count - 1
            Dim oCurrentLimitation As LimitationMetaData = alReturnLimitations(iCount)
            If TypeOf oCurrentLimitation.GeneralSourceObject Is Dimension Then
                Dim oLimitationDimension As Dimension = TryCast(oCurrentLimitation.GeneralSourceObject, Dimension)
                ' The match is by reference, so a limitation whose source is a different Dimension
                ' object does not apply, even if that object describes the same question.
                If oLimitationDimension Is oDimension Then
                    If oCurrentLimitation.GeneralType = GeneralLimitationType.Min Then
                        fLow = Convert.ToSingle(oCurrentLimitation.GeneralCompairValue)
                    ElseIf oCurrentLimitation.GeneralType = GeneralLimitationType.Max Then
                        fHigh = Convert.ToSingle(oCurrentLimitation.GeneralCompairValue)
                    End If
                End If
            End If
        Next

        iLow = Round(fLow, 1, RoundingDirections.Up)
        iHigh = Round(fHigh, 1, RoundingDirections.Down)
        ' For iLow 17 and iHigh 44 the call is GetRandomNumber(17, 45), which gives 17 through 44.
        ' If iLow is above iHigh, iLow itself comes back.
        Dim iReturnValue As Integer = GetRandomNumber(iLow, iHigh + 1)

        fReturnValue = iReturnValue
        Return fReturnValue
    End Function

    ''' <summary>
    ''' Returns a value from iStart up to but not including iEnd, as Random.Next does. When iEnd is
    ''' not above iStart, iStart is returned without calling Next, which would throw for a reversed
    ''' range.
    ''' </summary>
    Private Function GetRandomNumber(ByVal iStart As Integer, ByVal iEnd As Integer) As Integer
        If iStart < iEnd Then
            Dim cRandomNumber As Integer = m_cRandomGenerator.Next(iStart, iEnd)
            Return cRandomNumber
        Else
            Return iStart
        End If

    End Function

#End Region

End Class
