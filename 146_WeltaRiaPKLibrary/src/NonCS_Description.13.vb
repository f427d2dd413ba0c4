' Evaluates description conditions against a window configuration by checking question answers at
' three levels: a windowset dimension, the wrappings reachable from a description segment, and the
' glass reachable from one. Each level check first gathers candidates from the segment's key
' according to its KeyType. It then passes each candidate, with the condition string, to a
' matching helper, and stops at the first match. The helpers split the condition on "::", look up
' the named question, turn its current answer into a string according to the question type, and
' compare that string with the last part of the condition. The functions work only on their
' arguments and locals.
Option Explicit On
Option Strict On

Imports Microsoft.VisualBasic
Imports System.Collections.Generic

Partial Public Class NonCS_Description
       Inherits WeltaRia.VSAPKLibrary

       ''' <summary>
       ''' Check if windeow has the WindowsetDimensionquery ::
       ''' </summary>
       ''' <param name="WindowsetDimensionInfo"></param>
       ''' <param name="SourceWindowset"></param>
       ''' <returns></returns>
       ''' <remarks>Please do not change this condition creteria as it's used across multiple functionality 
       ''' if need to change then check with Architect</remarks>
       Private Function CheckWindowsetDimension(ByVal WindowsetDimensionInfo As String, ByVal SourceWindowset As WeltaRia.AWindowset) As Boolean
           Dim res As Boolean = False
           Dim query As String = WindowsetDimensionInfo
           ' Expects exactly two parts, "Section::Value"; "Size::Large" passes this test, while
           ' "Size::Large::X" gives three parts and returns False. RemoveEmptyEntries drops empty
           ' pieces, so "Size::::Large" also counts as two parts, and a trailing "Size::" counts
           ' as one.
           Dim splitstring() As String = query.Split(New String() {"::"}, StringSplitOptions.RemoveEmptyEntries)
           If splitstring.Length = 2 Then
               Dim Section As String = splitstring(0)
               Dim QuestionName As String = splitstring(1)
               ' The first part names the dimension to read. The second part is compared directly
               ' with that dimension's answer string.
               Dim Question As WeltaRia.Dimension = SourceWindowset.Dimensions(Section)
               Dim AnswerBackend As String = String.Empty

               If Question IsNot Nothing Then
                   ' Only Float and DropDown dimensions produce a value to compare. Any other type
                   ' leaves AnswerBackend empty, and because the split never yields an empty part,
                   ' such dimensions never match. A Float value must match the exact text its
                   ' ToString gives.
                   Select Case Question.QuestionType
                       Case QuestionTypes.Float
                           AnswerBackend = Question.Value.ToString
                       Case QuestionTypes.DropDown
                           Dim answer As WeltaRia.Answer = Question.CurrentAnswer
                           If answer IsNot Nothing Then
                               AnswerBackend = answer.BackendName
                           End If

                   End Select
                   ' VB string equality under the default Option Compare Binary is case-sensitive,
                   ' so "large" does not match "Large".
                   If QuestionName = AnswerBackend Then
                       res = True
                   End If
               End If
           End If
           Return res
       End Function

	''' <summary>
	''' Gathers the wrappings linked to the segment's key and returns True if any of them satisfies
	''' Condition in Section::Question::Answer form.
	''' </summary>
	Private Function WrappingLevelCheck(ByVal SourceSegment As DescriptionSegment, ByVal Source As DescriptionSource, ByVal ConditionType As String, ByVal Condition As String) As Boolean
		Dim res As Boolean = False
		'Build a collection of wrappings
		Dim WrappingList As New List(Of WeltaRia.MIREVELWrapping)
           Dim Wrapping As WeltaRia.MIREVELWrapping = Nothing
           ' Each key type maps to its wrappings differently. A key whose runtime type does not
           ' fit its KeyType fails TryCast and contributes nothing, as does any key type not
           ' listed. That leaves the list empty and the result False.
           Select Case SourceSegment.KeyType
               Case SegmentKeyType.Common
                   Dim SourceCommon As WeltaRia.MIREVELCommon = TryCast(SourceSegment.Key, WeltaRia.MIREVELCommon)
                   If SourceCommon IsNot Nothing Then
                       ' A common part is traced to its wrapping through its first window only, so
                       ' the wrappings of its other windows are not added.
                       If SourceCommon.Windows.Count > 0 Then
                           Wrapping = SourceCommon.Windows.Item(0).ParentWrapping
                           If Wrapping IsNot Nothing Then WrappingList.Add(Wrapping)
                       End If
                   End If

               Case SegmentKeyType.Glass
                   Dim SourceGlass As WeltaRia.Glass = TryCast(SourceSegment.Key, WeltaRia.Glass)
                   If SourceGlass IsNot Nothing Then
                       ' Every window in the description source that holds this glass adds its
                       ' wrapping, so the same wrapping can appear several times. The repeats only
                       ' cause the same check to run again.
                       For Each obj As WeltaRia.AWindow In Source.Windows
                           If obj.glass.Contains(SourceGlass) Then
                               Wrapping = obj.ParentWrapping
                               If Wrapping IsNot Nothing Then WrappingList.Add(Wrapping)
                           End If
                       Next
                   End If
               Case SegmentKeyType.Mull
                   Dim SourceMull As WeltaRia.Mull = TryCast(SourceSegment.Key, WeltaRia.Mull)
                   If SourceMull IsNot Nothing Then
                       ' Stacked and PS mulls take one window: for a regular mull the first top
                       ' window, else the first bottom one; otherwise the first left, else the
                       ' first right. Horizontal and Vertical mulls take the first window on both
                       ' sides, but only when both sides have one; if either side is empty nothing
                       ' is added. Any other mull type adds nothing.
                       Select Case SourceMull.MullType
                           Case MullTypes.Stacked, MullTypes.PS
                               Dim SourceWindow As WeltaRia.AWindow = Nothing
                               If SourceMull.MullOrientation = MullOrientations.Regular Then
                                   If SourceMull.TopWindows.Count > 0 Then
                                       SourceWindow = DirectCast(SourceMull.TopWindows.Item(0), WeltaRia.AWindow)
                                   ElseIf SourceMull.BottomWindows.Count > 0 Then
                                       SourceWindow = DirectCast(SourceMull.BottomWindows.Item(0), WeltaRia.AWindow)
                                   End If
                               Else 'It is ( Or ) Only
                                   If SourceMull.LeftWindows.Count > 0 Then
                                       SourceWindow = DirectCast(SourceMull.LeftWindows.Item(0), WeltaRia.AWindow)
                                   ElseIf SourceMull.RightWindows.Count > 0 Then
                                       SourceWindow = DirectCast(SourceMull.RightWindows.Item(0), WeltaRia.AWindow)
                                   End If
                               End If
                               If SourceWindow IsNot Nothing Then
                                   Wrapping = SourceWindow.ParentWrapping
                                   If Wrapping IsNot Nothing Then WrappingList.Add(Wrapping)
                               End If
                           Case MullTypes.Horizontal, MullTypes.Vertical
                               Dim SourceWindow1 As WeltaRia.AWindow = Nothing
                               Dim SourceWindow2 As WeltaRia.AWindow = Nothing
                               If SourceMull.MullOrientation = MullOrientations.Regular Then
                                   If SourceMull.TopWindows.Count > 0 AndAlso SourceMull.BottomWindows.Count > 0 Then
                                       SourceWindow1 = DirectCast(SourceMull.TopWindows.Item(0), WeltaRia.AWindow)
                                       SourceWindow2 = DirectCast(SourceMull.BottomWindows.Item(0), WeltaRia.AWindow)
                                   End If

                               Else 'It is ( Or ) Only
                                   If SourceMull.LeftWindows.Count > 0 AndAlso SourceMull.RightWindows.Count > 0 Then
                                       SourceWindow1 = DirectCast(SourceMull.LeftWindows.Item(0), WeltaRia.AWindow)
                                       SourceWindow2 = DirectCast(SourceMull.RightWindows.Item(0), WeltaRia.AWindow)
                                   End If
                               End If
                               If SourceWindow1 IsNot Nothing Then
                                   Wrapping = SourceWindow1.ParentWrapping
                                   If Wrapping IsNot Nothing Then WrappingList.Add(Wrapping)
                               End If
                               If SourceWindow2 IsNot Nothing Then
                                   Wrapping = SourceWindow2.ParentWrapping
                                   If Wrapping IsNot Nothing Then WrappingList.Add(Wrapping)
                               End If
                       End Select
                   End If
               Case SegmentKeyType.Text
                   ' A text segment is not tied to one part, so every wrapping of the source
                   ' becomes a candidate.
                   For Each obj As WeltaRia.MIREVELWrapping In Source.Wrappings
                       WrappingList.Add(obj)
                   Next
               Case SegmentKeyType.Window
                   Dim SourceWindow As WeltaRia.AWindow = TryCast(SourceSegment.Key, WeltaRia.AWindow)
                   If SourceWindow IsNot Nothing Then
                       Wrapping = SourceWindow.ParentWrapping
                       If Wrapping IsNot Nothing Then WrappingList.Add(Wrapping)
                   End If

               Case SegmentKeyType.Windowgroup
                   Dim SourceWinGrp As WeltaRia.AWindowGroup = TryCast(SourceSegment.Key, WeltaRia.AWindowGroup)
                   If SourceWinGrp IsNot Nothing Then
                       Dim Wrappings As New List(Of WeltaRia.MIREVELWrapping)
                       ' A windowset's ParentWrapping is enumerated as a collection, so each
                       ' windowset can contribute several wrappings, unlike a window's single
                       ' ParentWrapping.
                       For Each ws As WeltaRia.AWindowset In SourceWinGrp.WindowSets
                           For Each wrap As WeltaRia.MIREVELWrapping In ws.ParentWrapping
                               WrappingList.Add(wrap)
                           Next
                       Next
                   End If

               Case SegmentKeyType.Windowset
                   Dim SourceWinSet As WeltaRia.AWindowset = TryCast(SourceSegment.Key, WeltaRia.AWindowset)
                   If SourceWinSet IsNot Nothing Then
                       For Each wrap As WeltaRia.MIREVELWrapping In SourceWinSet.ParentWrapping
                           WrappingList.Add(wrap)
                       Next
                   End If

               Case SegmentKeyType.Wrapping
                   Wrapping = TryCast(SourceSegment.Key, WeltaRia.MIREVELWrapping)
                   If Wrapping IsNot Nothing Then WrappingList.Add(Wrapping)

           End Select
           'Condition of form Section::Question::Answer
		For Each NewWrapping As WeltaRia.MIREVELWrapping In WrappingList
               Dim QQuery As String = Condition
               ' Returns on the first wrapping that matches. List order only affects how soon the
               ' loop stops, not the result.
               If CheckWrappingQuestion(QQuery, NewWrapping) Then
                   res = True
                   Exit For
               End If
           Next
           Return res
       End Function

       ''' <summary>
       ''' Tests a Section::Question::Answer condition against one wrapping. The section picks a
       ''' question group, the question is looked up inside that group, and the current answer as a
       ''' string must equal the third part exactly. For example, "Frame::Color::White" passes when
       ''' the Color question of the Frame group has a current answer whose BackendName is "White".
       ''' </summary>
       Private Function CheckWrappingQuestion(ByVal WrappingQuestionInfo As String, ByVal SourceWrapping As WeltaRia.MIREVELWrapping) As Boolean
           Dim res As Boolean = False
           Dim query As String = WrappingQuestionInfo
           Dim splitstring() As String = query.Split(New String() {"::"}, StringSplitOptions.RemoveEmptyEntries)
           ' Any other count of non-empty parts returns False here, including a two-part glass
           ' condition.
           If splitstring.Length = 3 Then
               Dim Section As String = splitstring(0)
               Dim QuestionName As String = splitstring(1)
               Dim AnswerName As String = splitstring(2)
               Dim QuestionGroup As WeltaRia.QuestionGroup = SourceWrapping.QuestionGroups(Section)
			If QuestionGroup IsNot Nothing Then
				Dim Question As WeltaRia.Question = QuestionGroup.Questions(QuestionName)
				If Question IsNot Nothing Then
					Dim AnswerBackend As String = String.Empty
					' Float answers compare through ToString of CurrentFloatValue, Text through
					' CurrentStringValue, and DropDown and Autocad through the selected answer's
					' BackendName. Other types, or a drop-down with no current answer, leave the
					' value empty, so it cannot equal the non-empty third part.
					Select Case Question.QuestionType
						Case QuestionTypes.Float
                               AnswerBackend = Question.CurrentFloatValue.ToString
                           Case QuestionTypes.Text
                               AnswerBackend = Question.CurrentStringValue
                           Case QuestionTypes.DropDown, QuestionTypes.Autocad
                               Dim answer As WeltaRia.Answer = Question.CurrentAnswer
							If answer IsNot Nothing Then
								AnswerBackend = answer.BackendName
							End If
					End Select
					If AnswerName = AnswerBackend Then
						res = True
					End If
				End If
			End If
		End If
          

           Return res
       End Function

       ''' <summary>
       ''' Gathers every glass reachable from the segment's key and returns True if any glass
       ''' satisfies Condition in Question::Answer form. Unlike WrappingLevelCheck, a mull
       ''' contributes all windows on its sides and a common part contributes all of its windows.
       ''' </summary>
       Private Function GlassLevelCheck(ByVal SourceSegment As DescriptionSegment, ByVal Source As DescriptionSource, ByVal ConditionType As String, ByVal Condition As String) As Boolean
           Dim res As Boolean = False
           Dim GrilleList As New List(Of WeltaRia.Glass)
           Select Case SourceSegment.KeyType
               Case SegmentKeyType.Common
                   Dim Common As WeltaRia.MIREVELCommon = TryCast(SourceSegment.Key, WeltaRia.MIREVELCommon)
                   If Common IsNot Nothing Then
                       For Each Window As WeltaRia.AWindow In Common.Windows
                           For Each Glass As WeltaRia.Glass In Window.glass
                               GrilleList.Add(Glass)
                           Next
                       Next
                   End If
               Case SegmentKeyType.Glass
                   Dim Glass As WeltaRia.Glass = TryCast(SourceSegment.Key, WeltaRia.Glass)
                   If Glass IsNot Nothing Then
                       GrilleList.Add(Glass)
                   End If
               Case SegmentKeyType.Mull
                   Dim Mull As WeltaRia.Mull = TryCast(SourceSegment.Key, WeltaRia.Mull)
                   If Mull IsNot Nothing Then
                       Dim Windows As New List(Of WeltaRia.AWindow)
                       ' Regular mulls use their top and bottom windows, other mulls their left
                       ' and right ones. OfType keeps only items that are AWindow, so other
                       ' entries in these lists are skipped rather than failing a cast.
                       If Mull.MullOrientation = MullOrientations.Regular Then
                           ' For regular mull 
                           If Mull.TopWindows.Count > 0 Then Windows.AddRange(Mull.TopWindows.OfType(Of WeltaRia.AWindow))
                           If Mull.BottomWindows.Count > 0 Then Windows.AddRange(Mull.BottomWindows.OfType(Of WeltaRia.AWindow))
                       Else
                           ' For (|) or (-) mull
                           If Mull.LeftWindows.Count > 0 Then Windows.AddRange(Mull.LeftWindows.OfType(Of WeltaRia.AWindow))
                           If Mull.RightWindows.Count > 0 Then Windows.AddRange(Mull.RightWindows.OfType(Of WeltaRia.AWindow))
                       End If
                       For Each Window As WeltaRia.AWindow In Windows
                           For Each Glass As WeltaRia.Glass In Window.glass
                               GrilleList.Add(Glass)
                           Next
                       Next
                   End If
               Case SegmentKeyType.Text
                   res = False 'Entire wrapping
                   ' A text segment covers the whole source, so every glass of every window in
                   ' Source.Windows is a candidate.
                   For Each window As WeltaRia.AWindow In Source.Windows
                       For Each glass As WeltaRia.Glass In window.glass
                           GrilleList.Add(glass)
                       Next
                   Next
               Case SegmentKeyType.Window
                   Dim Window As WeltaRia.AWindow = TryCast(SourceSegment.Key, WeltaRia.AWindow)
                   If Window IsNot Nothing Then
                       For Each Glass As WeltaRia.Glass In Window.glass
                           GrilleList.Add(Glass)
                       Next
                   End If
               Case SegmentKeyType.Windowgroup
                   Dim WinGrp As WeltaRia.AWindowGroup = TryCast(SourceSegment.Key, WeltaRia.AWindowGroup)
                   If WinGrp IsNot Nothing Then
                       ' For a window group, every glass of every window returned by GetAllWindows
                       ' is collected.
                       For Each win As WeltaRia.AWindow In WinGrp.GetAllWindows
                           For Each glass As WeltaRia.Glass In win.glass
                               GrilleList.Add(glass)
                           Next
                           If res Then Exit For
                       Next
                   End If
               Case SegmentKeyType.Windowset
                   Dim Windowset As WeltaRia.AWindowset = TryCast(SourceSegment.Key, WeltaRia.AWindowset)
                   If Windowset IsNot Nothing Then
                       For Each win As WeltaRia.AWindow In Windowset.Windows
                           For Each glass As WeltaRia.Glass In win.glass
                               GrilleList.Add(glass)
                           Next
                       Next
                   End If
               Case SegmentKeyType.Wrapping
                   'Text line relates to an entire wrapping
                   Dim Wrapping As WeltaRia.MIREVELWrapping = TryCast(SourceSegment.Key, WeltaRia.MIREVELWrapping)
                   If Wrapping IsNot Nothing Then
                       res = False 'Entire wrapping
                       ' A wrapping key checks the glass of that wrapping's own windows, not the
                       ' windows of the description source.
                       For Each window As WeltaRia.AWindow In Wrapping.Windows
                           For Each glass As WeltaRia.Glass In window.glass
                               GrilleList.Add(glass)
                           Next
                       Next
                   End If
           End Select

           ' Stops at the first glass whose question matches. With no glass collected, the loop
           ' does not run and the result stays False.
           For Each Glass As WeltaRia.Glass In GrilleList
               If CheckGrilleQuestion(Condition, Glass) Then
                   res = True
                   Exit For
               End If
           Next
           Return res
       End Function

       ''' <summary>
       ''' Checks a two-part Question::Answer condition directly on the glass's own questions, with
       ''' no section level. For example, "Grid::None" passes when the glass's Grid question has a
       ''' current answer whose BackendName is "None".
       ''' </summary>
       Private Function CheckGrilleQuestion(ByVal GrilleQuestionInfo As String, ByVal SourceGlass As WeltaRia.Glass) As Boolean
           Dim res As Boolean = False
           Dim query As String = GrilleQuestionInfo
           Dim splitstring() As String = query.Split(New String() {"::"}, StringSplitOptions.RemoveEmptyEntries)
           If splitstring.Length = 2 Then
               Dim QuestionName As String = splitstring(0)
               Dim AnswerName As String = splitstring(1)
               Dim Question As WeltaRia.Question = SourceGlass.Questions(QuestionName)
               If Question IsNot Nothing Then
                   Dim AnswerBackend As String = String.Empty

                   ' Uses the same type-to-string rules as CheckWrappingQuestion. Unhandled types
                   ' and drop-downs with no answer give an empty value, which no split part can
                   ' equal.
                   Select Case Question.QuestionType
                       Case QuestionTypes.Float
                           AnswerBackend = Question.CurrentFloatValue.ToString
                       Case QuestionTypes.Text
                           AnswerBackend = Question.CurrentStringValue
                       Case QuestionTypes.DropDown, QuestionTypes.Autocad
                           Dim answer As WeltaRia.Answer = Question.CurrentAnswer
                           If answer IsNot Nothing Then
                               AnswerBackend = answer.BackendName
                           End If
                   End Select
                   ' The comparison is case-sensitive under the default binary string compare, so
                   ' "none" does not match "None".
                   If AnswerBackend = AnswerName Then
                       res = True
                   End If
               End If
           End If
           Return res
       End Function

   End Class
