' Customizes how product descriptions are built by overriding hooks of the generated base class,
' and each override starts from the base method's result and then edits it. Door and sidelite
' panel text is reordered, and group headers are prefixed or stripped. Panel entries get
' measurements taken from the Dimensions group, groups get fixed sort ranks, and product segments,
' answers and group texts are rewritten. Most results finally pass through TranslateValuetoFrench
' or TranslateValuetoEnglish according to TranslateTo. The "[Transom]" marker that
' Desc_RemoveDuplicates prepends to door-panel entries is the same text that
' Desc_FormatGroupDescription turns from "Panel" into "Glass" and that
' Desc_OverrideDescriptionGroupText blanks in the unit type group.
Option Strict Off
Imports System.Data.SqlClient
Imports ZALDETIA.ProductLibrary.DataAccess.MGXDAL
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.CommonLibrary.GeneralMath

Partial Public Class Description
	Inherits GeneratedScript_Description

    ''' <summary>
    ''' Used to format the descriptions in the appropriate format.  We need to add the 'Frame: ', 'Panel:', etc. to the descriptions and change the word 'Panel' to 'Glass' when referencing transom descriptions
    ''' </summary>
    Public Overrides Function Desc_FormatGroupDescription(ByVal SourceCommon As VSACommon, ByVal DescriptionClass As clsDescription, ByVal DescGroup As clsDescriptionGroup) As clsDescriptionGroup

        Dim SplitString() As String = Nothing
        Dim UnitTypeArr() As String
        Dim StringSubs As String
        Dim count, count2 As Integer
        ' Only door and sidelite panel groups are reordered. In each qualifying sub-description,
        ' the comma-separated parts that name Slab or Sidelite are moved to the front, keeping
        ' their relative order, and the other parts follow. For example, "Clear, Slab 6-Panel,
        ' Brass" becomes "Slab 6-Panel, Clear, Brass".
        If DescGroup.HeaderBackEndName = "Door Panel" Or DescGroup.HeaderBackEndName = "Sidelite Panel" Then
            For Each SubDesc As clsSubDescription In DescGroup.SubDescList
                ' A text with no comma has only one part, so it is left alone. Texts that are
                ' Nothing are skipped by the AndAlso before any Contains call.
                If SubDesc.Desc IsNot Nothing AndAlso ((SubDesc.Desc.Contains("Slab") Or SubDesc.Desc.Contains("Sidelite")) And SubDesc.Desc.Contains(",")) Then
                    SplitString = Split(SubDesc.Desc, ",")
                    StringSubs = ""
                    For count = 0 To UBound(SplitString)
                        ' Each part is trimmed in place, so the second pass reuses the trimmed
                        ' parts and every joined part is separated by exactly ", ".
                        SplitString(count) = Trim(SplitString(count))
                        If SplitString(count).Contains("Slab") Or SplitString(count).Contains("Sidelite") Then
                            If Len(StringSubs) > 0 Then StringSubs &= ", "
                            StringSubs &= SplitString(count)
                        End If
                    Next
                    ' The second pass appends, in their original order, the parts that the first
                    ' pass did not take. This way every part appears once in the rebuilt text.
                    For count = 0 To UBound(SplitString)
                        If SplitString(count).Contains("Slab") = False And SplitString(count).Contains("Sidelite") = False Then
                            If Len(StringSubs) > 0 Then StringSubs &= ", "
                            StringSubs &= SplitString(count)
                        End If
                    Next
                    SubDesc.Desc = StringSubs
                End If
            Next
        End If

        ' The header display name is set from the back-end name before the base method runs, so
        ' the base formats with the translated header. For any other language, the existing
        ' display name is kept.
        If TranslateTo = DescriptionLanguage.French Then
            DescGroup.HeaderDisplayName = Me.TranslateValuetoFrench(DescGroup.HeaderBackEndName, TranslationAreas.QuestionGroup)
        ElseIf TranslateTo = DescriptionLanguage.English Then
            DescGroup.HeaderDisplayName = Me.TranslateValuetoEnglish(DescGroup.HeaderBackEndName, TranslationAreas.QuestionGroup)
        End If

        Dim res As clsDescriptionGroup
        res = MyBase.Desc_FormatGroupDescription(SourceCommon, DescriptionClass, DescGroup)

        ' InStr is 1-based, so a result of 1 means the formatted text begins with the header. Mid
        ' skips the header plus three more characters. For example, header "Frame" (5 characters)
        ' and "Frame:  Oak" gives Mid from position 9, which is "Oak".
        If InStr(res.FormattedGroupDescription, res.HeaderDisplayName) = 1 Then
            res.FormattedGroupDescription = Mid(res.FormattedGroupDescription, Len(res.HeaderDisplayName) + 4)

            ' The header is stripped for every header above, but it is put back with a colon and
            ' two spaces only for these listed headers. Any other header stays removed.
            Select Case res.HeaderDisplayName
                Case qgFRAME, "Panel", "Sidelite Panel", qgHARDWARE, "Color Finish", qgSCREEN, "Cadre", "Panneau de porte", "Panneau Latéral", "Quincaillerie", "Couleur / Fini", "Moustiquaire"

                    ' The StartsWith test keeps the header from being added twice when the
                    ' remaining text still starts with "Header:  ".
                    If res.FormattedGroupDescription.StartsWith(res.HeaderDisplayName & ":  ") = False Then
                        res.FormattedGroupDescription = res.HeaderDisplayName & ":  " & res.FormattedGroupDescription
                    End If

                    ' Entries that carry the transom marker are shown as glass instead of panel.
                    ' This happens only within the headers listed above.
                    If res.FormattedGroupDescription.Contains("[Transom]Panel") Then
                        res.FormattedGroupDescription = Replace(res.FormattedGroupDescription, "[Transom]Panel", "[Transom]Glass")
                    End If
            End Select
        End If
        ' For panel headers, the code works out which units the text refers to and puts each
        ' unit's measurement from the Dimensions group in front of it.
        If res.FormattedGroupDescription IsNot Nothing Then
            Select Case res.HeaderDisplayName
                Case "Panel", "Door Panel", "Sidelite Panel", "Panneau de porte", "Panneau Latéral"
                    Dim QaName As String
                    ' Removing "Header: " and trimming leaves only the answer text. For example,
                    ' "Panel:  Unit 1: Oak" becomes "Unit 1: Oak", because Trim drops the second
                    ' space.
                    QaName = res.FormattedGroupDescription.Replace(res.HeaderDisplayName & ": ", "").Trim
                    Dim list As New ArrayList
                    ' The list collects zero-based unit indexes. With "Unit " tags, they come from
                    ' the numbers in the tags. Without tags, they come from the positions of the
                    ' sub-descriptions whose text equals the whole answer.
                    If QaName.Contains("Unit ") Then
                        Dim UnitParts As String()
                        ' For example, "Unit 1: Oak Unit 3: Pine" splits into "", "1: Oak " and
                        ' "3: Pine". The empty part is skipped, and the text before ":" is parsed
                        ' to 1 and 3, which are stored as 0 and 2.
                        UnitParts = Split(QaName, "Unit ")
                        For Each item As String In UnitParts
                            If item <> "" Then
                                UnitTypeArr = item.Split(":")
                                Dim isnum As Boolean = True
                                Dim unitnum As Integer = -1
                                ' Text before the colon that is not an integer fails TryParse and
                                ' is not added, even though unitnum is still decremented.
                                isnum = Integer.TryParse(UnitTypeArr(0), unitnum)
                                unitnum -= 1
                                If isnum Then list.Add(unitnum)
                            End If
                        Next
                    Else
                        Dim count3 As Integer = 0
                        ' count3 is incremented in both branches, so it always equals the position
                        ' in SubDescList. A match therefore records its own zero-based index.
                        For Each subdesc As clsSubDescription In res.SubDescList
                            Select Case True

                                Case subdesc.Desc IsNot Nothing AndAlso subdesc.Desc.Trim = QaName.Trim
                                    list.Add(count3)
                                    count3 += 1

                                Case Else

                                    count3 += 1

                            End Select
                        Next

                    End If
                    If list.Count >= 1 Then

                        Dim Dimensions As New ArrayList
                        ' Only a group whose display header is exactly "Dimensions" is used. If
                        ' there is none, Dimensions stays empty and the loop below changes
                        ' nothing.
                        For Each DescGroups As clsDescriptionGroup In DescriptionClass.DescGroupList
                            If DescGroups.HeaderDisplayName = "Dimensions" Then
                                For count = 0 To list.Count - 1
                                    ' Each recorded index must exist in that group's SubDescList.
                                    ' The text before the first comma of that entry is kept, so
                                    ' Dimensions runs parallel to list.
                                    Dimensions.Add(DescGroups.SubDescList(list(count)).Desc.Split(",")(0))
                                Next


                                ' Only the first Dimensions group is read.
                                Exit For
                            End If
                        Next

                        For count2 = 0 To Dimensions.Count - 1
                            Dim dim1 As String = CType(Dimensions(count2), String)
                            ' Because the two lists are parallel, list(count2) is the unit index
                            ' for the dimension at count2.
                            Dim location As Integer = list(count2)

                            ' The measurement starts two characters after "=", skipping the equals
                            ' sign and the character after it. For example, in "Width = 36" the
                            ' "=" is at index 6, so Substring(8) gives "36". The length test
                            ' ensures that something follows.
                            If dim1.IndexOf("=") <> -1 AndAlso dim1.IndexOf("=") + 2 < dim1.Length Then
                                Dim measurement As String = dim1.Substring(dim1.IndexOf("=") + 2)
                                If measurement.Trim <> "" Then
                                    ' With tags, "Unit 2: " becomes "Unit 2: 36, ", using location
                                    ' + 1 to return to the one-based tag number. Without tags, the
                                    ' whole answer text is prefixed with "36, ".
                                    If res.FormattedGroupDescription.Contains("Unit ") Then
                                        res.FormattedGroupDescription = Replace(res.FormattedGroupDescription, "Unit " & location + 1 & ": ", "Unit " &
                                                                                               CType(location + 1, String) & ": " & measurement & ", ")
                                    Else
                                        res.FormattedGroupDescription = Replace(res.FormattedGroupDescription, QaName, measurement & ", " & QaName)
                                    End If

                                End If
                            End If
                        Next
                    End If
            End Select
        End If
        Return res
    End Function

    ''' <summary>
    ''' Used to control when the separate description groups appear in the description.  Doesn't affect the headers, only the groups as displayed on the ICM#'s.
    ''' </summary>
    Public Overrides Function Desc_OverrideDescriptionGroupOrder(ByVal strDescriptionGroupName As String, ByVal GroupOrder As Integer, ByVal DescGroup As clsDescriptionGroup, ByVal SourceCommon As WeltaRia.VSACommon) As Integer
        ' Any group name not listed keeps the base order. Listed names get fixed ranks: color and
        ' finish at 35 falls between unit type (30) and door panel (40), and the two wrapping
        ' groups at 500 and 510 rank far above all the others.
        Desc_OverrideDescriptionGroupOrder = MyBase.Desc_OverrideDescriptionGroupOrder(strDescriptionGroupName, GroupOrder, DescGroup, SourceCommon)

        Select Case strDescriptionGroupName      'Use this space for converting the value to the user friendly text.  Note that you should NOT translate in this section; the desc should be done in English
            Case "Product"
                Desc_OverrideDescriptionGroupOrder = 10
            Case "Dimensions"
                Desc_OverrideDescriptionGroupOrder = 20
            Case "Door Model"
                Desc_OverrideDescriptionGroupOrder = 25
            Case qgUNITTYPE
                Desc_OverrideDescriptionGroupOrder = 30
            Case "Door Panel"
                Desc_OverrideDescriptionGroupOrder = 40
            Case "Sidelite Panel"
                Desc_OverrideDescriptionGroupOrder = 50
            Case qgGLASS
                Desc_OverrideDescriptionGroupOrder = 60
            Case qgGRILLES
                Desc_OverrideDescriptionGroupOrder = 65
            Case qgFRAME
                Desc_OverrideDescriptionGroupOrder = 70
            Case qgSCREEN
                Desc_OverrideDescriptionGroupOrder = 80
            Case qgCOLORANDFINISH
                Desc_OverrideDescriptionGroupOrder = 35
            Case qgHARDWARE
                Desc_OverrideDescriptionGroupOrder = 100
            Case "Wrapping - Jamb Extension" 'DT#2409
                Desc_OverrideDescriptionGroupOrder = 500
            Case "Wrapping - Frame Accessories" 'DT#2409
                Desc_OverrideDescriptionGroupOrder = 510
        End Select

    End Function

    ''' <summary>
    ''' Used to change the values of the product segments
    ''' </summary>
    ''' <param name="SegmentName">Name of the product segment</param>
    ''' <param name="OrigValue">Original value</param>
    ''' <param name="SourceWindowSet">The windowset</param>
    ''' <param name="SourceCommon">The common object</param>
    Public Overrides Function Desc_OverrideDescriptionProductSegment(ByVal SegmentName As String, ByVal OrigValue As String, ByVal SourceWindowSet As ParadigmPlus.Windowset, ByVal SourceCommon As ParadigmPlus.VSACommon) As String
        ' The base value is edited per segment name, and every non-Nothing result is then
        ' translated at the end.
        Desc_OverrideDescriptionProductSegment = MyBase.Desc_OverrideDescriptionProductSegment(SegmentName, OrigValue, SourceWindowSet, SourceCommon)
        Select Case SegmentName     'Use this space for converting the value to the user friendly text.
            Case "Series"
                ' The series list is fetched through the library call as name/value pairs. There
                ' is no Exit For and each comparison uses the already-updated value, so a later
                ' pair whose Name equals an earlier Value maps the result again.
                Dim SeriesNames As List(Of NameValue) = CType(LibraryObject.RunPKLibraryClassFunction(205, "WindowsetInitialSetup", "GetSeriesNames", Nothing), List(Of NameValue))
                If Not SeriesNames Is Nothing Then
                    For Each values As NameValue In SeriesNames
                        If Desc_OverrideDescriptionProductSegment = values.Name Then Desc_OverrideDescriptionProductSegment = values.Value
                    Next
                End If
            ' Operation keeps the base value and gets only the final translation.
            Case "Operation"
            Case "Product Type"
                ' The French name lookup runs when French output is requested, or when the client
                ' is French and the output is not forced to English.
                If TranslateTo = DescriptionLanguage.French OrElse CommonConstants.IsFrenchClient(SourceCommon, Nothing) Then
                    If Not TranslateTo = DescriptionLanguage.English Then
                        Dim Translation As String = ""              'DT#2114
                        For Each win As Window In SourceWindowSet.Windows
                            Dim SummaryTab As DataTable = Nothing
                            Try
                                ' Apostrophes in the product type name are doubled so that the
                                ' name stays inside the quoted SQL literal. WindowsTranslations is
                                ' joined to Windows on WindowID.
                                FillAttributeDataset("SELECT [WinTran].[Name] as FrenchName, [Win].[Name], [Win].[WindowID], [WinTran].[WindowID] FROM WindowsTranslations as WinTran, Windows as Win WHERE [Win].[Name] = '" & Replace(win.ProductType.ToString, "'", "''") & "' AND [Win].[WindowID] = [WinTran].[WindowID]", SummaryTab)
                                If SummaryTab IsNot Nothing Then
                                    ' Only the first row is used. Because the loop covers every
                                    ' window, the last window that has a translation row decides
                                    ' the result, and any exception leaves the earlier value in
                                    ' place.
                                    For Each sumrow As DataRow In SummaryTab.Rows
                                        Desc_OverrideDescriptionProductSegment = sumrow("FrenchName").ToString
                                        Exit For
                                    Next
                                End If
                            Catch ex As Exception
                            End Try
                        Next
                        If Len(Translation) > 0 Then Desc_OverrideDescriptionProductSegment = Translation     'DT#2114
                    End If
                End If

                ' The swing is taken from the first window that is not a door panel and whose
                ' unit-type "Swing Orientation" question is visible or set to SuppressLogicEvents
                ' and has an answer.
                Dim Swing As String = ""
                If Not SourceWindowSet Is Nothing AndAlso SourceWindowSet.Windows.Count > 0 Then
                    For Each win As ParadigmPlus.Window In SourceWindowSet.Windows
                        If Not win.QuestionGroups(qgUNITTYPE) Is Nothing Then

                            If Not win.ProductType = ParadigmPlus.ProductTypes.DoorPanel Then
                                Dim qswing As ParadigmPlus.Question = win.QuestionGroups(qgUNITTYPE).Questions("Swing Orientation")
                                If qswing IsNot Nothing AndAlso (qswing.Visible Or qswing.CommonLogicValue = CommonLogicValues.SuppressLogicEvents) AndAlso qswing.CurrentAnswer IsNot Nothing Then
                                    Swing = qswing.CurrentAnswer.DisplayName
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                End If

                ' The swing is translated on its own here, and the combined "swing + product type"
                ' text passes through translation again at the end of the function.
                If Len(Swing) > 0 Then
                    If TranslateTo = DescriptionLanguage.French Then
                        Swing = TranslateValuetoFrench(Swing, TranslationAreas.Answer)
                    ElseIf TranslateTo = DescriptionLanguage.English Then
                        Swing = TranslateValuetoEnglish(Swing, TranslationAreas.Answer)
                    End If
                End If
                If Len(Swing) > 0 Then Desc_OverrideDescriptionProductSegment = Swing & " " & Desc_OverrideDescriptionProductSegment

            Case "Size"
                If Desc_OverrideDescriptionProductSegment IsNot Nothing Then
                    If Desc_OverrideDescriptionProductSegment.Contains(" x ") Then
                        ' Inch marks are added around the x. For example, "36 x 80" becomes 36" x
                        ' 80", since Chr(34) is the double quote.
                        Desc_OverrideDescriptionProductSegment = Replace(Desc_OverrideDescriptionProductSegment, " x ", Chr(34) & " x ") & Chr(34)
                    End If
                End If
        End Select
        If Desc_OverrideDescriptionProductSegment IsNot Nothing Then
            If TranslateTo = DescriptionLanguage.French Then    'Add code to translate from English to French
                Desc_OverrideDescriptionProductSegment = Me.TranslateValuetoFrench(Desc_OverrideDescriptionProductSegment, TranslationAreas.Answer)
            ElseIf TranslateTo = DescriptionLanguage.English Then    'Add code to translate into English
                Desc_OverrideDescriptionProductSegment = Me.TranslateValuetoEnglish(Desc_OverrideDescriptionProductSegment, TranslationAreas.Answer)
            End If
        End If
    End Function


    ''' <summary>
    ''' Used to modify the display of the answer values.
    ''' </summary>
    ''' <param name="OrigValue">Original value</param>
    ''' <param name="SourceQuestion">The question whose answer is being changed.</param>
    ''' <param name="SourceQGroup">The group in which the question appears.</param>
    ''' <param name="SourceCommon">The common object</param>
    ''' <param name="SourceWindow">The current window</param>
    Public Overrides Function Desc_OverrideQuestionAnswerDisplay(ByVal OrigValue As String, ByVal SourceQuestion As ParadigmPlus.Question, ByVal SourceQGroup As ParadigmPlus.QuestionGroup, ByVal SourceCommon As ParadigmPlus.VSACommon, Optional ByVal SourceWindow As ParadigmPlus.Window = Nothing) As String
        ' The base display is adjusted per question, and every result, including an empty one, is
        ' translated at the end.
        Desc_OverrideQuestionAnswerDisplay = MyBase.Desc_OverrideQuestionAnswerDisplay(OrigValue, SourceQuestion, SourceQGroup, SourceCommon, SourceWindow)
        If SourceQuestion IsNot Nothing Then
            Select Case SourceQuestion.BackendName
                Case "Peep Site"
                    ' A peep site answer of "None" is dropped from the description.
                    If Desc_OverrideQuestionAnswerDisplay = "None" Then Desc_OverrideQuestionAnswerDisplay = ""
                Case "Custom Exterior Jamb Extension Depth", "Custom Interior Jamb Extension Width"
                    ' A jamb extension whose value is exactly zero is removed. For example, "Depth
                    ' = 0" is cleared, while "Depth = 0.75" and "Depth = 0,75" are kept, because
                    ' they contain "= 0." or "= 0,".
                    If Desc_OverrideQuestionAnswerDisplay IsNot Nothing AndAlso (Desc_OverrideQuestionAnswerDisplay.Contains("= 0") And Desc_OverrideQuestionAnswerDisplay.Contains("= 0.") = False And Desc_OverrideQuestionAnswerDisplay.Contains("= 0,") = False) Then
                        Desc_OverrideQuestionAnswerDisplay = ""
                    End If
            End Select

            ' For these answers, only the text after the first "=" is checked. If it is numeric,
            ' every occurrence of it is replaced by the fraction that ConvertDecimalToFraction
            ' gives, rounded to the nearest 1/64, followed by an inch mark.
            If SourceQuestion.QuestionType = 1 And InStr(Desc_OverrideQuestionAnswerDisplay, "=") > 0 Then
                Dim AnswerParts() As String = Split(Desc_OverrideQuestionAnswerDisplay, "=")
                If IsNumeric(AnswerParts(1)) Then
                    Desc_OverrideQuestionAnswerDisplay = Desc_OverrideQuestionAnswerDisplay.Replace(AnswerParts(1), GeneralMath.ConvertDecimalToFraction(AnswerParts(1), 1 / 64, GeneralMath.RoundDirection.Nearest) & Chr(34))
                End If
            End If

            ' This branch needs SourceWindow to be supplied. It runs only when the window's bottom
            ' mull list exists and is empty and the window belongs to a windowset.
            If SourceQuestion.BackendName = "Operation / Venting" Then
                If SourceWindow.BottomMulls IsNot Nothing AndAlso SourceWindow.BottomMulls.Count = 0 Then
                    If SourceWindow.ParentWindowset IsNot Nothing Then
                        ' matching stays True only if, for every ordered pair of different
                        ' windows, each visible or suppressed unit-type question (other than this
                        ' one and "Image Name") has a same-named visible or suppressed question in
                        ' the other window with the same answer back-end name.
                        Dim matching As Boolean = True
                        For Each win As ParadigmPlus.Window In SourceWindow.ParentWindowset.Windows
                            Dim UnitTypeGroup As ParadigmPlus.QuestionGroup = win.QuestionGroups(qgUNITTYPE)

                            If UnitTypeGroup IsNot Nothing Then
                                For Each win2 As ParadigmPlus.Window In SourceWindow.ParentWindowset.Windows
                                    ' A window is not compared with itself. A second window
                                    ' without a unit type group leaves matching False.
                                    If win Is win2 Then Continue For
                                    Dim qgunittype2 As ParadigmPlus.QuestionGroup = win2.QuestionGroups(qgUNITTYPE)
                                    'all questions in group for win 1
                                    For Each qtest As ParadigmPlus.Question In UnitTypeGroup.Questions
                                        If Not qtest.BackendName = SourceQuestion.BackendName And Not qtest.BackendName = "Image Name" Then
                                            If qtest.Visible Or qtest.CommonLogicValue = CommonLogicValues.SuppressLogicEvents Then
                                                matching = False
                                                'check if there is a matching question in win2, and that they have the same answers
                                                If qgunittype2 IsNot Nothing Then
                                                For Each qtest2 As ParadigmPlus.Question In qgunittype2.Questions
                                                    If Not qtest2.BackendName = SourceQuestion.BackendName And qtest2.BackendName = qtest.BackendName Then
                                                        If qtest2.Visible Or qtest2.CommonLogicValue = CommonLogicValues.SuppressLogicEvents Then
                                                            If qtest.CurrentAnswerBackendName = qtest2.CurrentAnswerBackendName Then
                                                                matching = True
                                                            End If
                                                        End If
                                                        ' Only the first question with the same name in the
                                                        ' second window is compared. Its result decides
                                                        ' whether that question matches.
                                                        Exit For
                                                    End If
                                                Next
                                                End If
                                            End If

                                            ' The first mismatch leaves the question, window and
                                            ' windowset loops at once, so there is no further
                                            ' comparison.
                                            If matching = False Then
                                                Exit For
                                            End If
                                        End If
                                    Next
                                    If matching = False Then
                                        Exit For
                                    End If
                                Next
                            End If

                            If matching = False Then
                                Exit For
                            End If
                        Next

                        ' When all windows agree, the answers of every window with a visible
                        ' Operation / Venting question are joined with " / ". For example, "Left"
                        ' and "Fixed" give "Left / Fixed", and each part is translated first.
                        If matching Then
                            Dim AllAnswers As String = ""
                            Dim TempAnswer As String = ""
                            For Each win As ParadigmPlus.Window In SourceWindow.ParentWindowset.Windows
                                Dim UnitTypeGroup As ParadigmPlus.QuestionGroup = win.QuestionGroups(qgUNITTYPE)
                                Dim Question As ParadigmPlus.Question = Nothing
                                If Not UnitTypeGroup Is Nothing Then
                                    Question = UnitTypeGroup.Questions("Operation / Venting")
                                End If

                                If Not Question Is Nothing AndAlso Question.Visible Then
                                    If Not Question.CurrentAnswer Is Nothing Then
                                        If Len(AllAnswers) > 0 Then
                                            AllAnswers &= " / "
                                        End If
                                        TempAnswer = Question.CurrentAnswer.DisplayName
                                        If TranslateTo = DescriptionLanguage.French Then    'Add code to translate from English to French
                                            TempAnswer = Me.TranslateValuetoFrench(TempAnswer, TranslationAreas.Answer)
                                        ElseIf TranslateTo = DescriptionLanguage.English Then    'Add code to translate into English
                                            TempAnswer = Me.TranslateValuetoEnglish(TempAnswer, TranslationAreas.Answer)
                                        End If
                                        AllAnswers &= TempAnswer
                                    End If
                                End If
                            Next
                            ' If no window has a visible answer, the display from above is kept.
                            If Len(AllAnswers) > 0 Then
                                Desc_OverrideQuestionAnswerDisplay = AllAnswers
                            End If
                        End If
                    End If
                End If
            End If
        End If
        If TranslateTo = DescriptionLanguage.English Then    'Add code to translate into English
            Desc_OverrideQuestionAnswerDisplay = Me.TranslateValuetoEnglish(Desc_OverrideQuestionAnswerDisplay, TranslationAreas.Answer)
        End If
        If TranslateTo = DescriptionLanguage.French Then    'Add code to translate into French
            Desc_OverrideQuestionAnswerDisplay = Me.TranslateValuetoFrench(Desc_OverrideQuestionAnswerDisplay, TranslationAreas.Answer)
        End If
    End Function

    ''' <summary>
    ''' Used to modify the description text after the answer display has been modified.  Usually, you'll use this with _OverrideQuestionAnswerDisplay to remove certain answers)
    ''' </summary>
    ''' <param name="strDescriptionGroupName">Name of the current description group (usually question group, but may be a 'special group' as well).  This is the group that contains the current description.</param>
    ''' <param name="strStandardDescription">The current description.</param>
    ''' <param name="DescGroup">The groups containing the description.</param>
    Public Overrides Function Desc_OverrideDescriptionGroupText(ByVal strDescriptionGroupName As String, ByVal strStandardDescription As String, ByVal DescGroup As clsDescriptionGroup, ByVal SourceCommon As WeltaRia.VSACommon) As String
        ' The Mulls group text is always emptied. A unit type group is emptied only when its whole
        ' text is "[Transom]Transom", the form that Desc_RemoveDuplicates gives a door-panel entry
        ' in that group.
        Desc_OverrideDescriptionGroupText = MyBase.Desc_OverrideDescriptionGroupText(strDescriptionGroupName, strStandardDescription, DescGroup, SourceCommon)
        Select Case strDescriptionGroupName        'Use this space for removing answers if desired.
            Case "Mulls"
                Desc_OverrideDescriptionGroupText = ""
        End Select
        If strDescriptionGroupName = qgUNITTYPE And Desc_OverrideDescriptionGroupText = "[Transom]Transom" Then
            Desc_OverrideDescriptionGroupText = ""
        End If

    End Function

    ''' <summary>
    ''' Used to remove duplicates in the description.
    ''' </summary>
    Public Overrides Function Desc_RemoveDuplicates(ByVal SourceCommon As VSACommon, ByVal DescriptionClass As clsDescription, ByVal DescGroup As clsDescriptionGroup) As clsDescriptionGroup
        Dim IsDoorPresent As Boolean = False
        Dim SubDescription As New clsSubDescription
        Dim strGroupName As String
        ' Product and Dimensions are passed to the base unchanged. For other groups, door-panel
        ' entries are tagged only when at least one window in SourceCommon is a door panel.
        Select Case DescGroup.HeaderBackEndName
            Case "Product", "Dimensions" 'do nothing
            Case Else
                For Each QWin As Window In SourceCommon.Windows
                    If QWin.ProductType = ProductTypes.DoorPanel Then
                        IsDoorPresent = True
                    End If
                Next

                If IsDoorPresent AndAlso DescGroup.SubDescList IsNot Nothing Then
                    For Each SubDescription In DescGroup.SubDescList
                        ' A sub-description ID is treated as a one-based window index. For
                        ' example, ID "2" refers to Windows(1), and it is tagged only if that
                        ' window is a door panel and the ID does not exceed the window count.
                        If Len(SubDescription.Desc) > 0 AndAlso IsNumeric(SubDescription.ID) Then
                            If CType(SubDescription.ID, Integer) <= SourceCommon.Windows.Count AndAlso
                               SourceCommon.Windows(CType(SubDescription.ID, Integer) - 1).ProductType = ProductTypes.DoorPanel Then
                                strGroupName = DescGroup.HeaderDisplayName

                                ' A "Panel" header is shown under the glass group name for these
                                ' entries. This happens before translation, so the translated
                                ' glass name is used.
                                If strGroupName = "Panel" Then
                                    strGroupName = qgGLASS
                                End If
                                If TranslateTo = DescriptionLanguage.French Then
                                    strGroupName = Me.TranslateValuetoFrench(strGroupName, TranslationAreas.QuestionGroup)
                                ElseIf TranslateTo = DescriptionLanguage.English Then
                                    strGroupName = Me.TranslateValuetoEnglish(strGroupName, TranslationAreas.QuestionGroup)
                                End If
                                ' In the unit type group only the marker is added. In other groups
                                ' it is followed by the group name and a colon with two spaces,
                                ' for example "[Transom]Glass:  Clear".
                                If DescGroup.HeaderDisplayName <> qgUNITTYPE Then
                                    SubDescription.Desc = "[Transom]" & strGroupName & ":  " & SubDescription.Desc
                                Else
                                    SubDescription.Desc = "[Transom]" & SubDescription.Desc
                                End If
                            End If
                        End If
                    Next
                End If
        End Select

        ' The tags are in place when the base duplicate removal runs, and the base result is
        ' returned as is.
        Return MyBase.Desc_RemoveDuplicates(SourceCommon, DescriptionClass, DescGroup)
    End Function

End Class
