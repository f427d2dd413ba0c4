' Decides whether description conditions hold for the windows, windowsets, wrappings, mulls and
' glass held by a description source. CheckConditionForSection splits a property row's Attr2 into
' one or two condition keys, pairs them with Attr3 and AttrValue, and requires each non-empty pair
' to be met by at least one matching object in the source. WindowLevelCheck and
' WindowsetLevelCheck work from a description segment instead: they collect the windows or
' windowsets that the segment's key relates to, and they pass if any collected object meets the
' condition. The per-object checks split "::"-separated condition strings, turn the object's
' current value into a string and compare it with the expected text. The methods keep no shared
' state and depend only on their parameters.
Imports WeltaRia

Partial Public Class NonCS_Description
    Inherits WeltaRia.VSAPKLibrary

#Region " Constant "
	' ================================================================================
	' description conditions
	' ================================================================================

#End Region

#Region " Decription Condition"
	''' <summary>
	''' Check condition for a property row in a description section
	''' </summary>
	''' <param name="ConditionRow">Property row to be checked</param>
	''' <param name="Source">Source object</param>
	''' <param name="SourceSection">Source section</param>
	''' <param name="CurrentDescription">The current processed description which contain all processing information</param>
	''' <returns></returns>
	''' <remarks></remarks>
	''' History: 	13-Aug-2011 Transfer from old code in PKDescription 
	Private Function CheckConditionForSection(ByVal ConditionRow As PKDataAccess.AttributeRecord, _
                                             ByVal Source As DescriptionSource, _
                                             ByVal SourceSection As DescriptionSection, _
                                             ByVal CurrentDescription As Description) As Boolean

		' ConditionStatus starts as True. If Attr2 splits into zero parts or more than two, both
		' pairs stay empty, the loop below checks nothing, and the row counts as met.
		Dim ConditionStatus As Boolean = True
		Dim conditionFormat As String = ConditionRow.Attr2
		' Empty entries are dropped, so "KEY1||KEY2" gives two parts and a leading or trailing
		' pipe is ignored.
		Dim parts() As String = conditionFormat.Split(New String() {"|"}, StringSplitOptions.RemoveEmptyEntries)
        ' A pair with an empty key means there is no condition at that level. The loop skips such
        ' pairs.
        Dim firstLevelCondition As KeyValuePair(Of String, String) = New KeyValuePair(Of String, String)(String.Empty, String.Empty)
        Dim secondLevelCondition As KeyValuePair(Of String, String) = New KeyValuePair(Of String, String)(String.Empty, String.Empty)

		' With one part, Attr3 is the expected value for that key. With two parts, the first key
		' still takes Attr3 and the second key takes AttrValue.
		If parts.Length = 1 Then
			'one level condition - Condition Key + Condition
            firstLevelCondition = New KeyValuePair(Of String, String)(parts(0), ConditionRow.Attr3)
		ElseIf parts.Length = 2 Then
			'two level condition - Condition Key + Sub Condition Key + Conditon
            firstLevelCondition = New KeyValuePair(Of String, String)(parts(0), ConditionRow.Attr3)
            secondLevelCondition = New KeyValuePair(Of String, String)(parts(1), ConditionRow.AttrValue)
		End If

        ' The two pairs are joined by AND in order. Once the first pair fails, the AndAlso guard
        ' skips the second pair, so the False result is kept.
        For Each conditionPair As KeyValuePair(Of String, String) In {firstLevelCondition, secondLevelCondition}
            If ConditionStatus AndAlso Not (conditionPair.Key = String.Empty) Then
                'only check condition if the key exists (key can be empty because one level condition format doesn't have secondLevelCondition information)
                ConditionStatus = False
                ' Only the key is upper-cased before matching, so the condition-type constants
                ' must be upper-case to match. The value is passed on unchanged.
                Select Case conditionPair.Key.ToUpper
                    Case TABLE_CONDITION_TYPE_WINDOW_PRODUCT_INFO
                        'window product info level
                        For Each sWindow As WeltaRia.AWindow In Source.Windows
                            ' The window conditions are existential: one matching window in the
                            ' source is enough, and the loop stops at the first hit.
                            If ProductInfoHelper.CheckProductInfo(conditionPair.Value, sWindow) Then
                                ConditionStatus = True
                                Exit For
                            End If
                        Next
                    ' This case checks the source's windowsets, not its windows, against the same
                    ' kind of product-info value.
                    Case TABLE_CONDITION_TYPE_WINDOWSET_PRODUCT_INFO
                        'windowset product info level
                        For Each sWindowset As WeltaRia.AWindowset In Source.Windowsets
                            If ProductInfoHelper.CheckProductInfo(conditionPair.Value, sWindowset) Then
                                ConditionStatus = True
                                Exit For
                            End If
                        Next
                    Case TABLE_CONDITION_TYPE_WINDOW_DIMENSION_INFO
                        'window dimension info level
                        For Each sWindow As WeltaRia.AWindow In Source.Windows
                            If CheckWindowDimension(conditionPair.Value, sWindow) Then
                                ConditionStatus = True
                                Exit For
                            End If
                        Next
                    Case TABLE_CONDITION_TYPE_WINDOWSET_DIMENSION_INFO
                        'windowset dimension info level
                        For Each sWindowset As WeltaRia.AWindowset In Source.Windowsets
                            If CheckWindowsetDimension(conditionPair.Value, sWindowset) Then
                                ConditionStatus = True
                                Exit For
                            End If
                        Next
                    Case TABLE_CONDITION_TYPE_WINDOW_QUESTION_INFO
                        'window question level
                        For Each sWindow As WeltaRia.AWindow In Source.Windows
                            If CheckWindowQuestion(conditionPair.Value, sWindow) Then
                                ConditionStatus = True
                                Exit For
                            End If
                        Next
                    Case TABLE_CONDITION_TYPE_WRAPPING_QUESTION_INFO
                        'wrapping question level
                        For Each sWrapping As WeltaRia.MIREVELWrapping In Source.Wrappings
                            If CheckWrappingQuestion(conditionPair.Value, sWrapping) Then
                                ConditionStatus = True
                                Exit For
                            End If
                        Next
                    Case TABLE_CONDITION_TYPE_GRILLE_INFO
                        'grille info level
                        For Each sWindow As WeltaRia.AWindow In Source.Windows
                            If CheckGrilleInfo(conditionPair.Value, sWindow) Then
                                ConditionStatus = True
                                Exit For
                            End If
                        Next
                    ' This case walks every glass of every window. Exit For leaves only the inner
                    ' glass loop, so the check below is needed to stop the outer window loop after
                    ' a hit.
                    Case TABLE_CONDITION_TYPE_GRILLE_QUESTION
                        For Each sWindow As WeltaRia.AWindow In Source.Windows
                            For Each sGlass As WeltaRia.Glass In sWindow.glass
                                If CheckGrilleQuestion(conditionPair.Value, sGlass) Then
                                    ConditionStatus = True
                                    Exit For
                                End If
                            Next
                            ' Without this exit, the remaining windows would still be scanned. The
                            ' result would stay True because nothing in this case sets it back to
                            ' False.
                            If ConditionStatus Then
                                Exit For
                            End If
                        Next
                    Case TABLE_CONDITION_TYPE_MULL_INFO
                        ' mull info level
                        For Each sMull As WeltaRia.Mull In Source.Mulls
                            ' A mull condition passes as soon as any mull of the source meets it.
                            If CheckMullInfo(conditionPair.Value, sMull) Then
                                ConditionStatus = True
                                Exit For
                            End If
                        Next
                    Case TABLE_CONDITION_TYPE_CUSTOM_CONDITION
                        ' A custom condition gets the current description, the source and the
                        ' section bundled together. Its result replaces ConditionStatus directly
                        ' instead of being searched for over a collection.
                        Dim customParam As New CustomDescriptionConditionParam(CurrentDescription, Source, SourceSection)
                        ConditionStatus = CustomCondition(conditionPair.Value, customParam)
                End Select
            End If
        Next

		Return ConditionStatus
	End Function

    ''' <summary>
    ''' Checking description level condition on a window
    ''' </summary>
    ''' <param name="SourceSegment">Source window</param>
    ''' <param name="Source">Source window</param>
    ''' <param name="ConditionType">Condition type</param>
    ''' <param name="Condition">Condition formula</param>
    ''' <returns>True: Met condition; False: Not met condition</returns>
    ''' <remarks></remarks>
    ''' History: 	13-Aug-2011 Transfer from old code in PKDescription 
    Private Function WindowLevelCheck(ByVal SourceSegment As DescriptionSegment, _
                                      ByVal Source As DescriptionSource, _
                                      ByVal ConditionType As String, _
                                      ByVal Condition As String) As Boolean
        ' The result stays False unless at least one collected window meets the condition.
        Dim CheckPassed As Boolean = False
        Dim FoundWindow As WeltaRia.AWindow
        ' Candidate windows are gathered here first. The same window can appear more than once,
        ' for example when it borders a mull on two sides; that only repeats a check.
        Dim FoundWindowList As New List(Of WeltaRia.AWindow)
        Dim SourceWindow As WeltaRia.AWindow = Nothing
        ' Which windows count depends on the segment key type. A key type with no case below
        ' leaves the list empty, so the check fails.
        Select Case SourceSegment.KeyType
            Case SegmentKeyType.Window
                ' TryCast returns Nothing when the key is not of the expected type. The list then
                ' stays empty rather than throwing.
                SourceWindow = TryCast(SourceSegment.Key, WeltaRia.AWindow)
                If Not SourceWindow Is Nothing Then
                    FoundWindowList.Add(SourceWindow)
                End If
            Case SegmentKeyType.Glass
                'Find the corresponding window of the glass
                Dim SourceGlass As WeltaRia.Glass = TryCast(SourceSegment.Key, WeltaRia.Glass)
                If Not SourceGlass Is Nothing Then
                    ' A glass segment is mapped to the first source window whose glass collection
                    ' contains that glass. A glass that no window holds adds nothing.
                    For Each FoundWindow In Source.Windows
                        If FoundWindow.glass.Contains(SourceGlass) Then
                            SourceWindow = FoundWindow
                            Exit For
                        End If
                    Next
                End If
                If Not SourceWindow Is Nothing Then
                    FoundWindowList.Add(SourceWindow)
                End If
            Case SegmentKeyType.Mull
                'Merge all windows from all 4 sides and find producte info//window department in those windows
                Dim SourceMull As Mull = TryCast(SourceSegment.Key, Mull)
                If Not SourceMull Is Nothing Then
                    Dim MulledList As New MulledList
                    ' Each side is cast to List(Of IMulled), and the Count test skips sides with
                    ' no windows before they are appended.
                    If (CType(SourceMull.TopWindows, List(Of IMulled))).Count > 0 Then
                        MulledList.AddRange(CType(SourceMull.TopWindows, List(Of IMulled)))
                    End If
                    If (CType(SourceMull.BottomWindows, List(Of IMulled))).Count > 0 Then
                        MulledList.AddRange(CType(SourceMull.BottomWindows, List(Of IMulled)))
                    End If
                    If (CType(SourceMull.LeftWindows, List(Of IMulled))).Count > 0 Then
                        MulledList.AddRange(CType(SourceMull.LeftWindows, List(Of IMulled)))
                    End If
                    If (CType(SourceMull.RightWindows, List(Of IMulled))).Count > 0 Then
                        MulledList.AddRange(CType(SourceMull.RightWindows, List(Of IMulled)))
                    End If
                    For Each ChildObject As IMulled In CType(MulledList, List(Of IMulled))
                        ' Every mulled child is cast to AWindow. A child that is not a window
                        ' would raise InvalidCastException here.
                        SourceWindow = CType(ChildObject, AWindow)
                        FoundWindowList.Add(SourceWindow)
                    Next
                End If
            Case SegmentKeyType.Windowset
                Dim SourceWindowset As WeltaRia.AWindowset = TryCast(SourceSegment.Key, WeltaRia.AWindowset)
                If Not SourceWindowset Is Nothing Then
                    ' SourceWindow is reused as the loop variable. After the loop it holds the
                    ' last window, which later code does not read.
                    For Each SourceWindow In SourceWindowset.Windows
                        FoundWindowList.Add(SourceWindow)
                    Next
                End If
            Case SegmentKeyType.Common
                Dim SourceCommon As WeltaRia.MIREVELCommon = TryCast(SourceSegment.Key, WeltaRia.MIREVELCommon)
                If Not SourceCommon Is Nothing Then
                    For Each SourceWindow In SourceCommon.Windows
                        FoundWindowList.Add(SourceWindow)
                    Next
                End If
            Case SegmentKeyType.Windowgroup
                Dim SourceWindowgroup As WeltaRia.AWindowGroup = TryCast(SourceSegment.Key, WeltaRia.AWindowGroup)
                If Not SourceWindowgroup Is Nothing Then
                    For Each SourceWindow In SourceWindowgroup.GetAllWindows
                        FoundWindowList.Add(SourceWindow)
                    Next
                End If
            Case SegmentKeyType.Wrapping
                Dim SourceWrapping As WeltaRia.MIREVELWrapping = TryCast(SourceSegment.Key, WeltaRia.MIREVELWrapping)
                If Not SourceWrapping Is Nothing Then
                    For Each SourceWindow In SourceWrapping.Windows
                        FoundWindowList.Add(SourceWindow)
                    Next
                End If
            Case SegmentKeyType.Text
                ' A text segment has no object of its own, so every window in the source is a
                ' candidate.
                For Each SourceWindow In Source.Windows
                    FoundWindowList.Add(SourceWindow)
                Next
        End Select

        'Check Condition
        Select Case ConditionType
            ' Only window-level condition types are handled. Any other ConditionType, including
            ' the windowset types, falls through and returns False.
            Case TABLE_CONDITION_TYPE_WINDOW_PRODUCT_INFO
                ' Window Product Info
                For Each SourceWindow In FoundWindowList
                    ' An existential match is used: the first collected window that passes ends
                    ' the loop.
                    If ProductInfoHelper.CheckProductInfo(Condition, SourceWindow) Then
                        CheckPassed = True
                        Exit For
                    End If
                Next
            Case TABLE_CONDITION_TYPE_WINDOW_DIMENSION_INFO
                ' Dimension Info
                For Each SourceWindow In FoundWindowList
                    If CheckWindowDimension(Condition, SourceWindow) Then
                        CheckPassed = True
                        Exit For
                    End If
                Next
            Case TABLE_CONDITION_TYPE_WINDOW_QUESTION_INFO
                ' Question Info Part
                For Each SourceWindow In FoundWindowList
                    If CheckWindowQuestion(Condition, SourceWindow) Then
                        CheckPassed = True
                        Exit For
                    End If
                Next
            Case TABLE_CONDITION_TYPE_GRILLE_INFO
                ' Grille Info
                For Each sWindow In FoundWindowList
                    ' A grille condition is checked on each collected window. It passes when
                    ' CheckGrilleInfo succeeds for one of them.
                    If CheckGrilleInfo(Condition, sWindow) Then
                        CheckPassed = True
                        Exit For
                    End If
                Next
        End Select

        Return CheckPassed
    End Function

    ''' <summary>
    ''' Checking window question condition
    ''' </summary>
    ''' <param name="WindowQuestionInfo"></param>
    ''' <param name="SourceWindow"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' History: 	13-Aug-2011 Transfer from old code in PKDescription 
    Private Function CheckWindowQuestion(ByVal WindowQuestionInfo As String, ByVal SourceWindow As WeltaRia.AWindow) As Boolean
        ' The method returns False unless the condition string is well formed, the question is
        ' found and its value matches.
        Dim ValidateResult As Boolean = False
        ' The expected format is "Section::Question::Expected". For example, "S1::Q2::YES" looks
        ' up question Q2 in section S1 and expects YES. Any other part count fails.
        Dim ConditionPart() As String = WindowQuestionInfo.Split(New String() {"::"}, StringSplitOptions.RemoveEmptyEntries)
        If ConditionPart.Length = 3 Then
            Dim Section As String = ConditionPart(0)
            Dim Question As String = ConditionPart(1)
            Dim ExpectedResult As String = ConditionPart(2)

            'Question Info Part
            Dim FoundQuestion As WeltaRia.Question = Nothing
            Dim ParentQuestionGroup As WeltaRia.QuestionGroup = Nothing
            ' The lookup result is read from FoundQuestion afterwards. If it is still Nothing, the
            ' check fails at once.
            SourceWindow.FindQuestion(Section, Question, ParentQuestionGroup, FoundQuestion)
            If FoundQuestion Is Nothing Then Return ValidateResult  'Can't find question

            'Get real value from found question
            Dim QuestionResult As String = String.Empty
            ' The value is turned into text by question type. OE uses the float's ToString, which
            ' follows the current culture, so 2.5 may print as "2,5". SE uses the stored string,
            ' and SM and SF use the current answer's backend name.
            Select Case FoundQuestion.QuestionType
                Case WeltaRia.QuestionTypes.OE
                    QuestionResult = FoundQuestion.CurrentFloatValue.ToString
                Case WeltaRia.QuestionTypes.SE
                    QuestionResult = FoundQuestion.CurrentStringValue
                Case WeltaRia.QuestionTypes.SM, WeltaRia.QuestionTypes.SF
                    Dim currentAnswer As WeltaRia.Answer = FoundQuestion.CurrentAnswer
                    If Not currentAnswer Is Nothing Then
                        QuestionResult = currentAnswer.BackendName
                    End If
            End Select

            'compare value to expected value
            If ExpectedResult = QuestionResult Then
                ' Empty parts were removed by the split, so the expected text is never empty. An
                ' unanswered question, or one of another type, leaves QuestionResult empty and can
                ' never match.
                ValidateResult = True
            End If
        End If
        Return ValidateResult
    End Function

    ''' <summary>
    ''' Checking Window Dimension
    ''' </summary>
    ''' <param name="WindowDimensionInfo"></param>
    ''' <param name="SourceWindow"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' History: 	13-Aug-2011 Transfer from old code in PKDescription 
    Private Function CheckWindowDimension(ByVal WindowDimensionInfo As String, ByVal SourceWindow As WeltaRia.AWindow) As Boolean
        Dim ValidateResult As Boolean = False
        ' The expected format is "Section::Expected", and exactly two parts are required. For
        ' example, "W::36" compares dimension W with the text "36".
        Dim parts() As String = WindowDimensionInfo.Split(New String() {"::"}, StringSplitOptions.RemoveEmptyEntries)
        If parts.Length = 2 Then
            Dim section As String = parts(0)
            Dim expectedResult As String = parts(1)
            ' The dimension is looked up by the section name on the window. A missing dimension
            ' makes the check fail.
            Dim dimension As WeltaRia.Dimension = SourceWindow.Dimensions(section)
            If Not dimension Is Nothing Then
                Dim dimensionValue As String = String.Empty
                ' Only OE, via Value.ToString, and SM, via the answer's backend name, produce a
                ' value here. Other question types leave an empty string, which never equals the
                ' non-empty expected text.
                Select Case dimension.QuestionType
                    Case WeltaRia.QuestionTypes.OE
                        dimensionValue = dimension.Value.ToString
                    Case WeltaRia.QuestionTypes.SM
                        Dim currentAnswer As WeltaRia.Answer = dimension.CurrentAnswer
                        If Not currentAnswer Is Nothing Then
                            dimensionValue = currentAnswer.BackendName
                        End If
                End Select
                If expectedResult = dimensionValue Then
                    ValidateResult = True
                End If
            End If
        End If
        Return ValidateResult
    End Function

    ''' <summary>
    ''' Checking Grille Info
    ''' </summary>
    ''' <param name="GrilleInfo"></param>
    ''' <param name="SourceWindow"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' History: 	13-Aug-2011 Transfer from old code in PKDescription 
    Private Function CheckGrilleInfo(ByVal GrilleInfo As String, ByVal SourceWindow As WeltaRia.AWindow) As Boolean
        Dim Result As Boolean = False
        ' Two formats are accepted: "Type::Expected" compares the grille appearance or grille
        ' pattern id, and "Type::QuestionCode::Expected" compares a grille appearance question.
        Dim parts() As String = GrilleInfo.Split(New String() {"::"}, StringSplitOptions.RemoveEmptyEntries)
        If parts.Length = 2 Then
            Dim type As String = parts(0).ToUpper
            Dim expectedResult As String = parts(1)
            ' The value -1 stands for no value. A missing grille appearance or pattern, or an
            ' unrecognised type, gives "-1". So "AppType::-1" passes for a window without a grille
            ' appearance.
            Dim sourceValue As Integer = -1
            If type = TABLE_CONDITION_CHECK_TYPE_GRILLE_APP Then
                If Not SourceWindow.Grilleapp Is Nothing Then
                    sourceValue = SourceWindow.Grilleapp.GAI
                End If
            ElseIf type = TABLE_CONDITION_CHECK_TYPE_GRILLE_PATTERN Then
                If Not SourceWindow.Grillepattern Is Nothing Then
                    sourceValue = SourceWindow.Grillepattern.GPI
                End If
            End If
            ' The integer id is compared as text, so an expected "07" does not match an id of 7.
            If sourceValue.ToString = expectedResult Then
                Result = True
            End If
        ElseIf parts.Length = 3 Then
            If parts(0).ToUpper = TABLE_CONDITION_CHECK_TYPE_GRILLE_APP_QUESTION Then
                If Not SourceWindow.Grilleapp Is Nothing Then
                    Dim Question As WeltaRia.Question = Nothing
                    Dim questionCode As String = parts(1)
                    Dim expectedResult As String = parts(2)
                    ' The question is found by its code in the grille appearance's questions.
                    ' Nothing means the check fails.
                    Question = SourceWindow.Grilleapp.Questions(questionCode)
                    If Not Question Is Nothing Then
                        Dim realResult As String = String.Empty
                        ' Question values are turned into text the same way CheckWindowQuestion
                        ' does it, so an expected value written for a window question has the same
                        ' form here.
                        Select Case Question.QuestionType
                            Case WeltaRia.QuestionTypes.OE
                                realResult = Question.CurrentFloatValue.ToString
                            Case WeltaRia.QuestionTypes.SE
                                realResult = Question.CurrentStringValue
                            Case WeltaRia.QuestionTypes.SM, WeltaRia.QuestionTypes.SF
                                Dim answer As WeltaRia.Answer = Question.CurrentAnswer
                                If Not answer Is Nothing Then
                                    realResult = answer.BackendName
                                End If
                        End Select
                        If expectedResult = realResult Then
                            Result = True
                        End If
                    End If
                End If
            End If
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Checking description level condition on a windowset
    ''' </summary>
    ''' <param name="SourceSegment">Source window</param>
    ''' <param name="Source">Source window</param>
    ''' <param name="ConditionType">Condition type</param>
    ''' <param name="Condition">Condition formula</param>
    ''' <returns>True: Met condition; False: Not met condition</returns>
    ''' <remarks></remarks>
    ''' History: 	13-Aug-2011 Transfer from old code in PKDescription 
    Private Function WindowsetLevelCheck(ByVal SourceSegment As DescriptionSegment, _
                                      ByVal Source As DescriptionSource, _
                                      ByVal ConditionType As String, _
                                      ByVal Condition As String) As Boolean
        ' The result stays False unless a collected windowset meets the condition.
        Dim CheckPassed As Boolean = False
        Dim FoundWindowset As WeltaRia.AWindowset
        Dim FoundWindow As WeltaRia.AWindow
        Dim FoundWindowsetList As New List(Of WeltaRia.AWindowset)
        Dim SourceWindowset As WeltaRia.AWindowset = Nothing
        Select Case SourceSegment.KeyType
            Case SegmentKeyType.Windowset
                ' A windowset key is used directly. A key that is not an AWindowset leaves the
                ' list empty.
                SourceWindowset = TryCast(SourceSegment.Key, WeltaRia.AWindowset)
                If Not SourceWindowset Is Nothing Then
                    FoundWindowsetList.Add(SourceWindowset)
                End If
            Case SegmentKeyType.Window
                Dim SourceWindow As WeltaRia.AWindow = TryCast(SourceSegment.Key, WeltaRia.AWindow)
                If Not SourceWindow Is Nothing Then
                    ' A window segment checks the window's parent windowset. A window with no
                    ' parent adds nothing.
                    SourceWindowset = SourceWindow.ParentWindowset
                End If
                If Not SourceWindowset Is Nothing Then
                    FoundWindowsetList.Add(SourceWindowset)
                End If
            Case SegmentKeyType.Glass
                'Find the corresponding window of the glass
                Dim SourceGlass As WeltaRia.Glass = TryCast(SourceSegment.Key, WeltaRia.Glass)
                If Not SourceGlass Is Nothing Then
                    ' A glass is first mapped to the source window that holds it, and then to that
                    ' window's parent windowset.
                    For Each FoundWindow In Source.Windows
                        If FoundWindow.glass.Contains(SourceGlass) Then
                            SourceWindowset = FoundWindow.ParentWindowset
                            Exit For
                        End If
                    Next
                End If
                If Not SourceWindowset Is Nothing Then
                    FoundWindowsetList.Add(SourceWindowset)
                End If
            Case SegmentKeyType.Windowgroup
                Dim SourceWindowgroup As WeltaRia.AWindowGroup = TryCast(SourceSegment.Key, WeltaRia.AWindowGroup)
                If Not SourceWindowgroup Is Nothing Then
                    ' Window groups, commons and wrappings give all of their windowsets as
                    ' candidates.
                    For Each SourceWindowset In SourceWindowgroup.WindowSets
                        FoundWindowsetList.Add(SourceWindowset)
                    Next
                End If
            Case SegmentKeyType.Common
                Dim SourceCommon As WeltaRia.MIREVELCommon = TryCast(SourceSegment.Key, WeltaRia.MIREVELCommon)
                If Not SourceCommon Is Nothing Then
                    For Each SourceWindowset In SourceCommon.WindowSets
                        FoundWindowsetList.Add(SourceWindowset)
                    Next
                End If
            Case SegmentKeyType.Wrapping
                Dim SourceWrapping As WeltaRia.MIREVELWrapping = TryCast(SourceSegment.Key, WeltaRia.MIREVELWrapping)
                If Not SourceWrapping Is Nothing Then
                    For Each SourceWindowset In SourceWrapping.WindowSets
                        FoundWindowsetList.Add(SourceWindowset)
                    Next
                End If
            Case SegmentKeyType.Mull
                'Merge all windowsets from all 4 sides and find producte info in those windowsets
                Dim SourceMull As Mull = TryCast(SourceSegment.Key, Mull)
                If Not SourceMull Is Nothing Then
                    Dim FoundMulledList As New MulledList
                    ' Unlike WindowLevelCheck, only two sides are used: top and bottom for a
                    ' horizontal mull, and left and right for any other orientation.
                    If SourceMull.MullOrientation = MullOrientations.Horizontal Then
                        If (CType(SourceMull.TopWindowSets, List(Of IMulled))).Count > 0 Then
                            FoundMulledList.AddRange(CType(SourceMull.TopWindowSets, List(Of IMulled)))
                        End If
                        If (CType(SourceMull.BottomWindowSets, List(Of IMulled))).Count > 0 Then
                            FoundMulledList.AddRange(CType(SourceMull.BottomWindowSets, List(Of IMulled)))
                        End If
                    Else
                        If (CType(SourceMull.LeftWindowSets, List(Of IMulled))).Count > 0 Then
                            FoundMulledList.AddRange(CType(SourceMull.LeftWindowSets, List(Of IMulled)))
                        End If
                        If (CType(SourceMull.RightWindowSets, List(Of IMulled))).Count > 0 Then
                            FoundMulledList.AddRange(CType(SourceMull.RightWindowSets, List(Of IMulled)))
                        End If
                    End If
                    For Each ChildObject As IMulled In CType(FoundMulledList, List(Of IMulled))
                        ' Each mulled child is cast to AWindowset. A child of another type would
                        ' raise InvalidCastException.
                        SourceWindowset = CType(ChildObject, AWindowset)
                        FoundWindowsetList.Add(SourceWindowset)
                    Next
                End If
            Case SegmentKeyType.Text
                ' A text segment makes every windowset in the source a candidate.
                For Each FoundWindowset In Source.Windowsets
                    FoundWindowsetList.Add(FoundWindowset)
                Next
        End Select

        'Check Condition
        Select Case ConditionType
            ' Only the windowset product and dimension condition types are handled. Any other type
            ' returns False.
            Case TABLE_CONDITION_TYPE_WINDOWSET_PRODUCT_INFO
                ' Window Product Info
                For Each SourceWindowset In FoundWindowsetList
                    If ProductInfoHelper.CheckProductInfo(Condition, SourceWindowset) Then
                        CheckPassed = True
                        Exit For
                    End If
                Next
            Case TABLE_CONDITION_TYPE_WINDOWSET_DIMENSION_INFO
                ' Dimension Info
                For Each SourceWindowset In FoundWindowsetList
                    ' The first collected windowset that meets the dimension condition ends the
                    ' loop with a pass.
                    If CheckWindowsetDimension(Condition, SourceWindowset) Then
                        CheckPassed = True
                        Exit For
                    End If
                Next
        End Select

        Return CheckPassed
    End Function
#End Region

End Class
