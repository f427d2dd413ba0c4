' Builds text fragments for product descriptions from a window's configuration questions, in
' English or in French depending on TranslateTo. GenerateDescription_GetGrilleData condenses the
' grille application, its location answers and the first glass's grille counts into one
' comma-separated phrase. The two generic helpers render a single question, or a whole question
' group, as "Description = Value" text. GenerateDescription_ColorFinish2 compares each colour
' question across all windows of a set and labels values by unit number, using
' GenerateDescription_ColorQuestionFormatter for each window. Each formatted question passes
' through GenerateDescription_QuestionFormatter before its text is used, and answers whose backend
' name is UNANSWERED are left out.
Option Strict Off
Option Explicit On

Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.CommonLibrary.CommonFunctions
Imports ZALDETIA.CommonLibrary.UnitConversionFunctions
Imports ZALDETIA.CommonLibrary.UnitLibrary
Imports WeltaRia
Imports WeltaRia.Engine
Imports WeltaRia.Engine.Enumerations
Imports System.Math

Imports SharedLibrary = WeltaRia.PKLibrary.Shared


Partial Public Class Description
    Inherits GeneratedScript_Description



    ''' ----------------------------------------------------------------------------------
    ''' get Grille Application, Grille Pattern, Grille Size wide/high, # of Radius Bars, spoke conf., # of spokes
    ''' ----------------------------------------------------------------------------------
    Public Function GenerateDescription_GetGrilleData(ByVal oW As Window) As String
        ' Returns an empty string when no window is given, when either grille answer is missing or
        ' shows "None", and when the first glass has no Grille Division Type question or that
        ' question reads "None".
        Dim RVal_Temp = ""
        If oW Is Nothing Then
            Return RVal_Temp
        End If

        Dim allGrid As New List(Of String)
        Dim ps As New Dictionary(Of String, NonCS_Description.clsSubDescription)


        Dim g As Glass
        Dim q As Question
        Dim aWidth As String
        Dim GrLocation As String
        Dim tmpDescLine As String
        Dim lCount As Integer
        Dim aLoc As String
        Dim thisAnswer As String
        Dim grilleAnswer As String
        Dim dividedLocation As String
        Dim bLocation As String
        Dim GrillePattern As String
        Dim GrilleLocation As SharedLibrary.GlassLocations
        Dim numRadiusQ As Question
        Dim SpokeConfiguration As Question
        Dim NumberSpokes As Question
        Dim NumberWide As Question
        Dim NumberHigh As Question
        Dim Horizontals As Question
        Dim Verticals As Question
        Dim GrilleDivision As Question
        Dim GrillePatternDescription As String

        ' The parenthesised Nothing checks are evaluated first, and AndAlso reads the two
        ' DisplayName values only when both grille answers exist, so a missing answer is never
        ' dereferenced here.
        If (Not IsNothing(oW.Grilleapp) And Not IsNothing(oW.Grillepattern)) AndAlso (Not oW.Grilleapp.DisplayName = "None" And Not oW.Grillepattern.DisplayName = "None") Then

            '-----------------------------------------------
            'grille app
            '-----------------------------------------------
            'use *.answervalue for population purposes. Backend name for flagging
            aWidth = oW.Grilleapp.DisplayName
            ' aLoc collects the location answers of the grille application as a comma-separated
            ' list. GrillePattern holds the pattern name, translated up front when the output is
            ' French.
            aLoc = ""
            GrillePattern = ""

            If TranslateTo = DescriptionLanguage.French Then
                GrillePattern = TranslateValuetoFrench_Answer(oW.Grillepattern.DisplayName)
            Else
                GrillePattern = oW.Grillepattern.DisplayName
            End If

            ' Only questions that are visible, or flagged Visible_Frame_Only, contribute. Without
            ' a current answer, all three working values fall back to CurrentStringValue. With an
            ' answer, the backend name is used for matching and the StringValue for display.
            For Each q In oW.Grilleapp.Questions
                If q.Visible = True Or q.CommonLogicValue = WeltaRia.CommonLogicValues.Visible_Frame_Only Then
                    grilleAnswer = ""
                    bLocation = ""
                    dividedLocation = ""
                    thisAnswer = ""
                    If q.CurrentAnswer Is Nothing Then
                        bLocation = q.CurrentStringValue
                        dividedLocation = q.CurrentStringValue
                        thisAnswer = q.CurrentStringValue
                    Else
                        bLocation = q.CurrentAnswer.BackendName.ToUpper '-- Need BackEndName her for String Matches
                        dividedLocation = q.CurrentAnswer.StringValue
                        thisAnswer = q.CurrentAnswer.BackendName
                    End If
                    tmpDescLine = q.DisplayName
                    ' The description and value tested below are the ones passed to, and possibly
                    ' adjusted by, GenerateDescription_QuestionFormatter for the grilles group.
                    GenerateDescription_QuestionFormatter(qgGRILLES, q.BackendName, tmpDescLine, dividedLocation, thisAnswer)
                    ' Blank or all-space values are skipped, and any value containing "!" is kept
                    ' out of the location list. The others are joined with ", ", so "Top" followed
                    ' by "Bottom" gives "Top, Bottom".
                    If dividedLocation.Replace(" ", "") <> "" Then
                        If InStr(dividedLocation, "!") = 0 Then
                            If aLoc.Replace(" ", "").Length > 0 Then
                                aLoc = aLoc & ", "
                            End If
                            If TranslateTo = DescriptionLanguage.French Then
                                aLoc = aLoc & TranslateValuetoFrench_Answer(dividedLocation)
                            Else
                                aLoc = aLoc & dividedLocation
                            End If
                        End If
                    End If
                End If
            Next
            ' lCount restricts the work to the first glass in oW.glass. Later glasses only
            ' increment the counter, so every count in the result comes from glass 0.
            lCount = 0
            For Each g In oW.glass
                If lCount < 1 Then
                    ' GrLocation ends as the enum member name of the glass's standard location, or
                    ' as Nothing when that location is Unknown.
                    GrilleLocation = SharedLibrary.GetStandardGlassLocation(oW, g)
                    GrLocation = System.Enum.GetName(GetType(SharedLibrary.GlassLocations), GrilleLocation)
                    If GrLocation = "Unknown" Then
                        GrLocation = Nothing
                    End If

                    ' Questions are looked up by name. If a lookup throws, the exception is
                    ' swallowed, and the questions not yet assigned stay Nothing, which the
                    ' IsNothing checks below then skip.
                    Try
                        NumberWide = g.Questions("Number Wide")
                        NumberHigh = g.Questions("Number High")
                        numRadiusQ = g.Questions("Number of Radius Bars")
                        NumberSpokes = g.Questions("Number of Spokes")
                        SpokeConfiguration = g.Questions("Spoke Configuration")
                        Horizontals = g.Questions("Horizontal Bars")
                        Verticals = g.Questions("Vertical Bars")
                        GrilleDivision = g.Questions("Grille Division Type")
                        allGrid.Clear()
                    Catch ow_ex As Exception
                    End Try

                    ' This is the pattern text placed in the result. Below it may gain " with <hub
                    ' type>" or have Sunburst replaced with Double Sunburst.
                    If TranslateTo = DescriptionLanguage.French Then
                        GrillePatternDescription = TranslateValuetoFrench_Answer(GrillePattern)
                    Else
                        GrillePatternDescription = GrillePattern
                    End If

                    ' The phrase for this glass is built only when a Grille Division Type question
                    ' exists and its value is not "None". Otherwise RVal_Temp stays empty.
                    If GrilleDivision Is Nothing = False Then
                        If GrilleDivision.CurrentStringValue <> "None" Then
                            'Check if GrillePattern is none. if so, skip
                            If Not oW.Grillepattern.DisplayName = "None" Then
                                'place hub here
                                Dim oHubType As Question = oW.glass.Item(0).Questions("Hub Type")
                                ' The hub type is appended to the pattern only when radius bars
                                ' are present. For example, pattern "Sunburst" with hub type
                                ' "Half" and 1 radius bar becomes "Sunburst with Half".
                                If Not IsNothing(oHubType) AndAlso Not IsNothing(numRadiusQ) Then
                                    If numRadiusQ.CurrentFloatValue > 0 Then
                                        GrillePatternDescription = GrillePatternDescription & " with " & oHubType.CurrentStringValue
                                    End If
                                End If
                            End If

                            ' line holds the compact count code. Visible, non-zero width and
                            ' height counts become, for example, "3W4H" for 3 wide and 4 high.
                            Dim line As String = ""
                            If IsNothing(NumberWide) = False Then
                                If NumberWide.CurrentFloatValue > 0 AndAlso NumberWide.Visible = True Then
                                    line = NumberWide.CurrentFloatValue & "W"
                                End If
                            End If

                            If IsNothing(NumberHigh) = False Then
                                If NumberHigh.CurrentFloatValue > 0 AndAlso NumberHigh.Visible = True Then
                                    ' Patterns whose name contains VALANCIA report one fewer row.
                                    ' Number High 4 with Number Wide 3 therefore gives "3W3H"
                                    ' instead of "3W4H".
                                    If GrillePattern.ToUpper().Contains("VALANCIA") Then
                                        line = line & (NumberHigh.CurrentFloatValue - 1) & "H"
                                    Else
                                        line = line & NumberHigh.CurrentFloatValue & "H"
                                    End If
                                End If
                            End If

                            'Horizontal Bar
                            If IsNothing(Horizontals) = False And IsNothing(Verticals) = False Then
                                ' Bar positions need both bar questions to exist, and they follow
                                ' a space as the letters L, R, T and B, each found by substring.
                                ' Verticals "Left and Right" with horizontals "Top" turn "3W4H"
                                ' into "3W4H LRT".
                                If Len(line) > 0 Then
                                    line &= " "
                                End If
                                If InStr(Verticals.CurrentStringValue, "Left") > 0 Then line &= "L"
                                If InStr(Verticals.CurrentStringValue, "Right") > 0 Then line &= "R"
                                If InStr(Horizontals.CurrentStringValue, "Top") > 0 Then line &= "T"
                                If InStr(Horizontals.CurrentStringValue, "Bottom") > 0 Then line &= "B"
                            End If

                            'NumberRadiusBars
                            If Not IsNothing(numRadiusQ) Then
                                ' Radius bars are appended as "<n>R" with no separator, for
                                ' example "3W4H2R". With exactly 2 radius bars, a pattern text
                                ' containing "Sunburst" becomes "Double Sunburst".
                                If numRadiusQ.Visible = True AndAlso numRadiusQ.CurrentFloatValue > 0 Then
                                    line = line & numRadiusQ.CurrentFloatValue & "R"
                                    If InStr(GrillePatternDescription, "Sunburst") > 0 And numRadiusQ.CurrentFloatValue = 2 Then
                                        GrillePatternDescription = Replace(GrillePatternDescription, "Sunburst", "Double Sunburst")
                                    End If
                                End If
                            End If

                            'Number Spokes
                            If Not IsNothing(NumberSpokes) AndAlso NumberSpokes.Visible = True Then
                                ' Spokes are appended whenever the question is visible, even with
                                ' a count of 0, which gives "0S".
                                line = line & NumberSpokes.CurrentFloatValue & "S"
                            End If
                            'Spoke Conf
                            If SpokeConfiguration IsNot Nothing Then
                                ' A spoke configuration that is answered and not "Normal" follows
                                ' after a space, for example "2R5S Offset".
                                If SpokeConfiguration.Visible = True AndAlso SpokeConfiguration.CurrentAnswer IsNot Nothing _
                                    AndAlso SpokeConfiguration.CurrentStringValue <> "Normal" Then
                                    line = line & " " & SpokeConfiguration.CurrentStringValue
                                End If
                            End If

                            ' The application text is translated to French here, inside the glass
                            ' loop, so the translation happens only when the first glass passes
                            ' the division checks.
                            If Len(aWidth) > 0 Then
                                If TranslateTo = DescriptionLanguage.French Then
                                    aWidth = TranslateValueToFrench_GrilleApp(aWidth)
                                End If
                            End If
                            If Len(GrillePatternDescription) > 0 Then
                            End If
                            If Len(line) > 0 Then
                            End If

                            ' The result order is application, pattern description, location list,
                            ' then count code. Each part is skipped when blank and separated by ",
                            ' ", for example "Between Glass, Colonial, Top, 3W4H".
                            If aWidth.Replace(" ", "").Length > 0 Then
                                If RVal_Temp.Length > 0 Then
                                    RVal_Temp = RVal_Temp & ", "
                                End If
                                RVal_Temp = RVal_Temp & aWidth
                            End If
                            If GrillePatternDescription.Replace(" ", "").Length > 0 Then
                                If RVal_Temp.Length > 0 Then
                                    RVal_Temp = RVal_Temp & ", "
                                End If
                                RVal_Temp = RVal_Temp & GrillePatternDescription
                            End If
                            If aLoc.Replace(" ", "").Length > 0 Then
                                If RVal_Temp.Length > 0 Then
                                    RVal_Temp = RVal_Temp & ", "
                                End If
                                RVal_Temp = RVal_Temp & aLoc
                            End If
                            If line.Replace(" ", "").Length > 0 Then
                                If RVal_Temp.Length > 0 Then
                                    RVal_Temp = RVal_Temp & ", "
                                End If
                                RVal_Temp = RVal_Temp & line
                            End If
                        End If
                    End If
                End If
                lCount = lCount + 1
            Next
        End If

        Return RVal_Temp

    End Function


    ''' <summary>
    ''' Returns the last window in the set whose product type is Y_Door or one of the four folding
    ''' slide door types, because later matches overwrite earlier ones. Returns Nothing when no
    ''' window matches.
    ''' </summary>
    Private Function GetMainPanel(ByVal oWS As Windowset) As Window
        Dim rVal As Window = Nothing
        Dim w As Window
        For Each w In oWS.Windows
            Select Case w.ProductType
                Case ProductTypes.Y_Door
                    rval = w
                Case ProductTypes.Folding_Slide_Door_1, ProductTypes.Folding_Slide_Door_2, ProductTypes.Folding_Slide_Door_3, ProductTypes.Folding_Slide_Door_4
                    rval = w
            End Select
        Next
        Return rVal
    End Function
    ''' <summary>
    ''' Returns the last Sidelite_Panel window for which GenerateDescription_IsPanelNeeded is True,
    ''' or Nothing when there is none.
    ''' </summary>
    Private Function GetSidelitePanel(ByVal oWS As Windowset) As Window
        Dim rVal As Window = Nothing
        Dim w As Window
        For Each w In oWS.Windows
            If GenerateDescription_IsPanelNeeded(w) = True Then
                Select Case w.ProductType
                    Case ProductTypes.Sidelite_Panel
                        rVal = w
                End Select
            End If
        Next
        Return rVal
    End Function


    ''' <summary>
    ''' Formats one question of group qg as "Description = Value". The result is empty when the
    ''' window, group or question is missing, the question is hidden or has no answer, the answer
    ''' backend name is UNANSWERED, or the formatted value is empty.
    ''' </summary>
    Private Function GenerateDescription_GenericSingleQuestion(ByVal qg As String, ByVal oq As String, ByVal ow As Window, Optional ByVal ForceAnswerOnly As Boolean = False) As String
        Dim ResultValue As String = ""
        If ow IsNot Nothing Then
            If ow.QuestionGroups(qg) IsNot Nothing Then
                If ow.QuestionGroups(qg).Questions(oq) IsNot Nothing Then
                    Dim thisQuestion As Question = ow.QuestionGroups(qg).Questions(oq)
                    If thisQuestion.Visible = True Then
                        If thisQuestion.CurrentAnswer IsNot Nothing Then
                            Dim thisAnswer As String = ""
                            Dim thisValue As String
                            Dim thisDesc As String
                            thisAnswer = thisQuestion.CurrentAnswer.BackendName.ToUpper 'get the backend value
                            thisValue = thisQuestion.CurrentAnswer.StringValue
                            thisDesc = thisQuestion.DisplayName
                            Select Case thisAnswer
                                Case "UNANSWERED"
                                    Return ResultValue
                                Case Else
                                    GenerateDescription_QuestionFormatter(qg, thisQuestion.BackendName, thisDesc, thisValue, thisQuestion.CurrentAnswer.BackendName)
                                    ' ForceAnswerOnly clears the description only after
                                    ' formatting, so the value comes back alone, for example
                                    ' "Bronze" instead of "Sill Color = Bronze". An empty
                                    ' description has the same effect.
                                    If ForceAnswerOnly Then
                                        thisDesc = ""
                                    End If
                                    If thisValue <> "" Then
                                        ' In French, the description and the value each pass
                                        ' through their own translation helper. The " = " joiner
                                        ' is the same in both languages.
                                        If TranslateTo = DescriptionLanguage.French Then
                                            If thisDesc <> "" Then
                                                ResultValue = TranslateValuetoFrench_Question(thisDesc) & " = " & TranslateValuetoFrench_Answer(thisValue)
                                            Else
                                                ResultValue = TranslateValuetoFrench_Answer(thisValue)
                                            End If
                                        Else
                                            If thisDesc <> "" Then
                                                ResultValue = thisDesc & " = " & thisValue
                                            Else
                                                ResultValue = thisValue
                                            End If
                                        End If
                                    End If
                            End Select
                        End If
                    End If
                End If
            End If
        End If

        Return ResultValue
    End Function

    ''' <summary>
    ''' Joins every visible, answered question of the named group as "Description = Value" pairs
    ''' separated by ", ". For example, two questions give "Hinge = Brass, Sill = Bronze". Questions
    ''' answered UNANSWERED are skipped, and so are those whose formatted value is empty.
    ''' </summary>
    Private Function GenerateDescription_Generic(ByVal GroupBackEndName As String, ByVal ow As Window) As String
        Dim Rval_Temp = ""
        If ow.QuestionGroups(GroupBackEndName) IsNot Nothing Then

            For Each thisQuestion As Question In ow.QuestionGroups(GroupBackEndName).Questions
                If thisQuestion IsNot Nothing Then
                    If thisQuestion.Visible = True Then
                        If thisQuestion.CurrentAnswer IsNot Nothing Then
                            Dim thisAnswer As String = ""
                            Dim thisValue As String
                            Dim thisDesc As String
                            thisAnswer = thisQuestion.CurrentAnswer.BackendName.ToUpper 'get the backend value
                            thisValue = thisQuestion.CurrentAnswer.StringValue
                            thisDesc = thisQuestion.DisplayName
                            Select Case thisAnswer
                                Case "UNANSWERED"
                                    Continue For
                                Case Else
                                    GenerateDescription_QuestionFormatter(GroupBackEndName, thisQuestion.BackendName, thisDesc, thisValue, thisQuestion.CurrentAnswer.BackendName)
                                    ' A separator is added only together with a non-empty value,
                                    ' so skipped questions never leave a stray ", " in the text.
                                    If thisValue <> "" Then
                                        If Rval_Temp.Length > 0 Then
                                            Rval_Temp = Rval_Temp & ", "
                                        End If
                                        If TranslateTo = DescriptionLanguage.French Then
                                            If thisDesc <> "" Then
                                                Rval_Temp = Rval_Temp & TranslateValuetoFrench_Question(thisDesc) & " = " & TranslateValuetoFrench_Answer(thisValue)
                                            Else
                                                Rval_Temp = Rval_Temp & TranslateValuetoFrench_Answer(thisValue)
                                            End If
                                        Else
                                            If thisDesc <> "" Then
                                                Rval_Temp = Rval_Temp & thisDesc & " = " & thisValue
                                            Else
                                                Rval_Temp = Rval_Temp & thisValue
                                            End If
                                        End If
                                    End If
                            End Select
                        End If
                    End If
                End If
            Next
        End If
        Return Rval_Temp
    End Function

    ''' ----------------------------------------------------------------------------------
    ''' Validate Grill Presence
    ''' ----------------------------------------------------------------------------------
    Private Function GenerateDescription_ValidateGrillPresence(ByVal ow As Window) As Boolean
        Dim myGroup As String = ""
        Dim mYQuestion As String = ""

        ' Sidelite panels are checked through their own group and glass family question. Every
        ' other product type uses the Door Panel group and Door Glass Family.
        If ow.ProductType = ProductTypes.Sidelite_Panel Then
            myGroup = "Sidelite Panel"
            mYQuestion = "Sidelite Glass Family"
        Else
            myGroup = "Door Panel"
            mYQuestion = "Door Glass Family"
        End If

        ' The default is True, so a missing group or question, a hidden question or no answer all
        ' count as grille present. Only a visible, answered glass family whose backend name lacks
        ' STANDARD returns False.
        Dim Rval_Temp As Boolean = True

        If ow.QuestionGroups(myGroup) IsNot Nothing Then
            If ow.QuestionGroups(myGroup).Questions IsNot Nothing Then
                Dim qAnswer As Question = ow.QuestionGroups.Item(myGroup).Questions(mYQuestion)

                If qAnswer IsNot Nothing Then
                    If qAnswer.Visible = True AndAlso qAnswer.CurrentAnswer IsNot Nothing Then
                        If (qAnswer.CurrentAnswerBackendName.ToUpper.Contains("STANDARD") = False) Then
                            Rval_Temp = False
                            Return Rval_Temp
                        End If
                    End If
                End If
            End If

        End If

        Return Rval_Temp
    End Function

    ''' ----------------------------------------------------------------------------------
    ''' Replace default color/ finsih description
    ''' --
    ''' ----------------------------------------------------------------------------------
    Private Function GenerateDescription_ColorFinish2(ByVal oWS As Windowset, ByVal referenceOw As Window) As String
        ' With a single window, the single-window ColorFinish text is returned unchanged. With
        ' more, each colour question of referenceOw is evaluated on every window of the set and
        ' compared with the reference window's own formatted text.
        Dim RVal_Temp = ""
        Dim quest_test As String
        Dim lastValue As String
        Dim unitString As String
        Dim unitCount As Integer

        If oWS.Windows.Count = 1 Then
            RVal_Temp = GenerateDescription_ColorFinish(referenceOw)
        Else
            If referenceOw.QuestionGroups(qgCOLORANDFINISH) IsNot Nothing Then
                If referenceOw.QuestionGroups(qgCOLORANDFINISH).Questions IsNot Nothing Then
                    For Each qtest As Question In referenceOw.QuestionGroups(qgCOLORANDFINISH).Questions
                        ' ar holds one formatted value per window, in set order. Index c maps to
                        ' unit number c + 1 in the output.
                        Dim ar(oWS.Windows.Count - 1) As String
                        Dim ow As Window
                        Dim i As Integer = 0
                        For Each ow In oWS.Windows
                            ' A window that lacks the group or question, or whose lookup throws,
                            ' leaves its entry Nothing. VB string comparison treats Nothing as
                            ' equal to "", so that entry matches an empty reference value and is
                            ' otherwise dropped as empty.
                            Try
                                ar(i) = GenerateDescription_ColorQuestionFormatter(ow, ow.QuestionGroups(qgCOLORANDFINISH).Questions(qtest.BackendName))
                            Catch ex As Exception
                            End Try
                            i = i + 1
                        Next

                        quest_test = GenerateDescription_ColorQuestionFormatter(referenceOw, qtest)
                        lastValue = ""
                        unitCount = 0
                        unitString = ""
                        ' Units whose value matches the reference collect as "1,3" in unitString.
                        ' Units with a differing, non-empty value collect as ", Unit 2: value" in
                        ' lastValue. Units with a differing, empty value are dropped.
                        For c = 0 To ar.Length - 1
                            If ar(c) <> quest_test Then
                                If ar(c) <> "" Then
                                    ' lastValue always starts with ", ". When the reference value
                                    ' is empty, that prefix serves as the separator from earlier
                                    ' text, and is dropped when there is none.
                                    lastValue = lastValue & ", "
                                    If TranslateTo = DescriptionLanguage.French Then
                                        lastValue = lastValue & "Unité " & (c + 1).ToString & ": " & ar(c)
                                    Else
                                        lastValue = lastValue & "Unit " & (c + 1).ToString & ": " & ar(c)
                                    End If
                                End If
                            Else
                                unitCount = unitCount + 1
                                If unitString.Length > 0 Then
                                    unitString = unitString & ","
                                End If
                                unitString = unitString & (c + 1).ToString
                            End If
                        Next

                        ' Three windows with "Color = White", "Color = White" and "Color = Tan"
                        ' against reference "Color = White" give unitCount 2 and unitString "1,2".
                        ' The text added is then "Unit 1,2: Color = White, Unit 3: Color = Tan".
                        ' When every unit matches, only "Color = White" is added.
                        If quest_test <> "" Or lastValue <> "" Then
                            If quest_test <> "" And lastValue = "" Then
                                If RVal_Temp.Length > 0 Then
                                    RVal_Temp = RVal_Temp & ", "
                                End If
                            Else
                                If quest_test <> "" And lastValue <> "" Then
                                    If RVal_Temp.Length > 0 Then
                                        RVal_Temp = RVal_Temp & ", "
                                    End If
                                ElseIf RVal_Temp.Length = 0 Then
                                    lastValue = lastValue.Substring(2)
                                End If
                            End If
                            ' The unit-number prefix is written only when at least one unit
                            ' differs from the reference and the reference value itself is
                            ' non-empty.
                            If unitCount <> ar.Length Then
                                If quest_test <> "" Then
                                    If TranslateTo = DescriptionLanguage.French Then
                                        RVal_Temp = RVal_Temp & "Unité "
                                    Else
                                        RVal_Temp = RVal_Temp & "Unit "
                                    End If
                                    RVal_Temp = RVal_Temp & unitString & ": "
                                End If
                            End If
                            ' The reference text and lastValue are concatenated directly, because
                            ' lastValue carries its own leading ", " before each differing unit.
                            RVal_Temp = RVal_Temp & quest_test & lastValue
                        End If

                    Next
                End If
            End If

        End If
        Return RVal_Temp

    End Function

    ''' <summary>
    ''' Formats one colour question as "Description = Value", optionally followed by a paint code in
    ''' parentheses. The result is empty when the question is Nothing, hidden or unanswered, when
    ''' its answer is UNANSWERED, and for colour questions answered NO PAINT.
    ''' </summary>
    Private Function GenerateDescription_ColorQuestionFormatter(ByVal oW As Window, ByVal quest As Question) As String
        Dim RVal_Temp = ""

        If quest IsNot Nothing Then
            If quest.Visible = True AndAlso quest.CurrentAnswer IsNot Nothing Then
                Dim thisAnswer As String = ""
                Dim thisValue As String
                Dim thisDesc As String
                Dim longDesc As String
                Dim additionalQuestToCheck As String
                Dim doAdditionalQuestToCheck As Boolean
                Dim additionalQuestValue As String

                thisAnswer = quest.CurrentAnswer.BackendName.ToUpper 'get the backend value
                thisValue = quest.CurrentAnswer.StringValue
                thisDesc = quest.DisplayName
                longDesc = ""
                additionalQuestToCheck = ""
                doAdditionalQuestToCheck = False
                additionalQuestValue = ""

                Select Case thisAnswer
                    Case "UNANSWERED"
                        Return RVal_Temp
                    Case Else
                        'Special Case:
                        Dim PaintCodeAnswer As String = ""
                        ' Maps each colour question's backend name to the companion question that
                        ' holds a free-text colour description. Slab and glass moulding colours
                        ' also get the painting question checked below. Unlisted questions get no
                        ' companion.
                        Select Case quest.BackendName
                            Case qCOLORFINISHPaintColor
                                longDesc = "Color Match Description"
                            Case "Exterior Paint Color"
                                longDesc = "Exterior Color Match Description"
                            Case "Exterior Color"
                                longDesc = "Exterior Color Match Description"
                            Case "Exterior Frame Stopper Color"
                                longDesc = "Exterior Frame Stopper Color Description"
                            Case "Exterior Frame Paint Colors"
                                longDesc = "Exterior Frame Color Match Description"
                            Case "Exterior Slab Standard Color"
                                longDesc = "Exterior Slab Color Match Description"
                                additionalQuestToCheck = "Exterior Fiberglass Slab Painting"
                            Case "Exterior Glass Moulding Paint Colors"
                                longDesc = "Exterior Glass Moulding Color Match Description"
                                additionalQuestToCheck = "Exterior Glass Moulding Painting"
                            Case "Exterior Post Color", "Interior Post Color"
                                longDesc = "Exterior Post Color Match Description"
                            Case "Screen Color"
                                longDesc = "Screen Color Description"
                            Case "Interior Paint Color"
                                longDesc = "Interior Frame Capping Color Description"
                            Case "Interior Color"
                                longDesc = "Interior Color Match Description"
                            Case "Interior Frame Paint Colors"
                                longDesc = "Interior Frame Color Match Description"
                            Case "Exterior Kick Panel Color"
                                longDesc = "Exterior Kick Panel Color Match Description"
                            Case "Interior Kick Panel Color"
                                longDesc = "Interior Kick Panel Color Match Description"
                            Case "Interior Slab Color"
                                longDesc = "Interior Slab Color Match Description"
                                additionalQuestToCheck = "Interior Fiberglass Slab Painting"
                            Case "Interior Glass Moulding Paint Colors"
                                longDesc = "Interior Glass Moulding Color Match Description"
                                additionalQuestToCheck = "Interior Glass Moulding Painting"
                            Case "Brickmould Paint Colors"
                                longDesc = "Brickmould Color Description"
                            Case Else

                                longDesc = ""
                        End Select
                        If longDesc <> "" Then
                            ' The companion text is read only for the three colour-match answers
                            ' listed, compared in upper case against the backend answer name. For
                            ' example, answer "Color match" with companion text "ABC123" later
                            ' yields "... = Color match (ABC123)".
                            Select Case thisAnswer.ToUpper
                                Case "Color match".ToUpper, "Other Gentek Color".ToUpper, "Reproduction of Color Match".ToUpper
                                    If oW.QuestionGroups(qgCOLORANDFINISH).Questions(longDesc) IsNot Nothing Then
                                        PaintCodeAnswer = oW.QuestionGroups(qgCOLORANDFINISH).Questions(longDesc).CurrentStringValue
                                    End If
                            End Select
                        End If
                        '----end special case
                        'special case- check answer of another question
                        GenerateDescription_QuestionFormatter(qgCOLORANDFINISH, quest.BackendName, thisDesc, thisValue, quest.CurrentAnswer.BackendName)
                        ' When the linked painting question is visible and answered, and its
                        ' backend name reads NOPAINT once spaces are removed and case is ignored,
                        ' its display text is kept in additionalQuestValue, translated when the
                        ' output is French.
                        If additionalQuestToCheck <> "" Then
                            If oW.QuestionGroups(qgCOLORANDFINISH).Questions(additionalQuestToCheck) IsNot Nothing Then
                                If oW.QuestionGroups(qgCOLORANDFINISH).Questions(additionalQuestToCheck).Visible = True Then
                                    If oW.QuestionGroups(qgCOLORANDFINISH).Questions(additionalQuestToCheck).CurrentAnswer IsNot Nothing Then
                                        If oW.QuestionGroups(qgCOLORANDFINISH).Questions(additionalQuestToCheck).CurrentAnswerBackendName.Replace(" ", "").ToUpper = "NOPAINT" Then
                                            If TranslateTo = DescriptionLanguage.French Then
                                                additionalQuestValue = TranslateValuetoFrench_Answer(oW.QuestionGroups(qgCOLORANDFINISH).Questions(additionalQuestToCheck).CurrentAnswer.StringValue)
                                            Else
                                                additionalQuestValue = oW.QuestionGroups(qgCOLORANDFINISH).Questions(additionalQuestToCheck).CurrentAnswer.StringValue
                                            End If

                                        End If
                                    End If
                                End If
                            End If
                        End If
                        ' A question whose backend name contains COLOR and whose answer is NO
                        ' PAINT has both its value and its description cleared, so it adds no
                        ' text.
                        If quest.BackendName.ToUpper.Contains("COLOR") And thisAnswer = "NO PAINT" Then
                            thisValue = ""
                            thisDesc = ""
                        End If
                        'end special check.

                        If thisValue <> "" Then
                            If RVal_Temp.Length > 0 Then
                                RVal_Temp = RVal_Temp & ", "
                            End If

                            If TranslateTo = DescriptionLanguage.French Then
                                If thisDesc <> "" Then
                                    ' When No Paint text was captured and doAdditionalQuestToCheck
                                    ' is False, that text replaces the colour value. The result
                                    ' reads, for example, "Exterior Slab Standard Color = No
                                    ' Paint".
                                    If additionalQuestValue <> "" Then
                                        If doAdditionalQuestToCheck = True Then
                                            thisValue = TranslateValuetoFrench_Answer(thisValue)
                                            thisValue = thisValue & ", " & additionalQuestValue
                                        Else
                                            thisValue = additionalQuestValue
                                        End If
                                        RVal_Temp = RVal_Temp & TranslateValuetoFrench_Question(thisDesc) & " = " & thisValue
                                    Else
                                        RVal_Temp = RVal_Temp & TranslateValuetoFrench_Question(thisDesc) & " = " & TranslateValuetoFrench_Answer(thisValue)
                                    End If
                                    ' The paint code is appended only for questions with a
                                    ' companion description question and a non-empty companion
                                    ' answer. A value without a description is written alone, with
                                    ' no code.
                                    If longDesc <> "" And PaintCodeAnswer <> "" Then
                                        RVal_Temp = RVal_Temp & " (" & PaintCodeAnswer & ")"
                                    End If
                                Else
                                    RVal_Temp = RVal_Temp & TranslateValuetoFrench_Answer(thisValue)
                                End If
                            Else
                                ' The English branch mirrors the French one, except that
                                ' descriptions and values are not translated. The captured No
                                ' Paint text replaces the value in the same way.
                                If thisDesc <> "" Then
                                    If additionalQuestValue <> "" Then
                                        If doAdditionalQuestToCheck = True Then
                                            thisValue = thisValue & ", " & additionalQuestValue
                                        Else
                                            thisValue = additionalQuestValue
                                        End If
                                    End If
                                    RVal_Temp = RVal_Temp & thisDesc & " = " & thisValue
                                    If longDesc <> "" And PaintCodeAnswer <> "" Then
                                        RVal_Temp = RVal_Temp & " (" & PaintCodeAnswer & ")"
                                    End If
                                Else
                                    RVal_Temp = RVal_Temp & thisValue
                                End If

                            End If

                        End If
                End Select

            End If

        End If

        Return RVal_Temp
    End Function
End Class
