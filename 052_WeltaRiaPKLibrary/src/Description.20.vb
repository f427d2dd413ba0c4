' Builds the text fragments of a unit description for handle colour, hardware sidelite questions,
' whole question groups and slider screens, in English or French as chosen by TranslateTo. Each
' routine reads the current answers from a Window's question groups, skips missing, hidden or
' unanswered questions, and joins display names into "Question = Answer" pairs separated by
' commas. Colour text comes from the Colour and Finish group's paint answer. A painted colour
' replaces the base colour for a side unless the base choice or an "ST-" backend name rules it
' out. GenerateDescription_Screen_Slider calls GenerateDescription_Screen_Slider_Color to replace
' the slider screen colour answer on one series.
Option Explicit On

Imports System.Type

Imports ZALDETIA.BuisnessLogic
Imports ZALDETIA.BuisnessLogic.Factories
Imports ZALDETIA.BuisnessLogic.Interfaces
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.Services
Imports ZALDETIA.DataLayer
Imports WeltaRia

Partial Public Class Description
    Inherits GeneratedScript_Description

    ''' <summary>
    ''' Rewrites realanswer, passed ByRef, into an "exterior Ext. / interior Int." phrase for a
    ''' handle colour question. The base exterior and interior colours come from the answer's
    ''' backend name and the painted colours from the Colour and Finish group. The
    ''' useExterior/useInterior flags decide, per side, whether a painted colour may replace the
    ''' base. When the answer is not one of the listed backend names, realanswer keeps the value set
    ''' by the first If chain or by the caller.
    ''' </summary>
    Private Sub GenerateDescription_Hardware_HandleColor(ByVal ow As Window, ByVal quest As Question, ByRef realanswer As String)

        ' Used only on the AWN250 and MTD_350 branch, where it holds the Exterior Aluminum Base
        ' Color display name in both languages.
        Dim frenchdefaultanswer = ""

        ' None of these three names appears in the Select below. If CurrentAnswer.BackendName
        ' carries the same value, it falls to Case Else, valid becomes False, and the text set
        ' here is left as the result.
        If quest.CurrentAnswerBackendName = "Color Match" Then
            realanswer = GetCurrentAnswerDisplayName(ow, "Base Color", "Base Color")
        ElseIf quest.CurrentAnswerBackendName = "Lift and Slide Brushed Chrome" Then
            realanswer = "Brushed Chrome Ext./Int."
        ElseIf quest.CurrentAnswerBackendName = "Lift and Slide Black" Then
            realanswer = "Black Ext. / Black Int."
        End If

        Dim translateExterior As String = String.Empty
        Dim translateInterior As String = String.Empty
        Dim translatePaint As String = String.Empty
        Dim translateInteriorPaint As String = String.Empty
        Dim PaintCode As String = ""
        ' True means a painted colour, when one is given, may show on that side. False forces the
        ' base colour chosen in the Select below.
        Dim useInterior As Boolean = True
        Dim useExterior As Boolean = True
        Dim valid As Boolean = True

        ' Maps each recognised handle answer to its base colours. Sides with a Black or Brown base
        ' get their flag cleared, so paint never overrides them; White and Cream sides keep
        ' theirs. Matching here is exact and case-sensitive, unlike the ToUpper checks later.
        Select Case quest.CurrentAnswer.BackendName
            Case "White ext White Int", "Contemporary White Ext White Int", "Euro White Ext White Int"
                translateExterior = "White"
                translateInterior = "White"
                useExterior = True
                useInterior = True

            Case "Euro Black Ext White Int", "Black Ext White Int", "Contemporary Black Ext White Int"
                translateExterior = "Black"
                translateInterior = "White"
                useExterior = False
                useInterior = True

            Case "Euro Black Ext Black Int"
                translateExterior = "Black"
                translateInterior = "Black"
                useExterior = False
                useInterior = False

            Case "Cream Ext Cream Int", "Euro Cream Ext Cream Int", "Contemporary Cream Ext Cream Int"
                translateExterior = "Cream"
                translateInterior = "Cream"
                useExterior = True
                useInterior = True

            Case "Brown Ext White Int", "Euro Brown Ext White Int", "Contemporary Brown Ext White Int"
                translateExterior = "Brown"
                translateInterior = "White"
                useExterior = False
                useInterior = True

            Case "Black Ext Black Int", "Contemporary Black Ext Black Int"
                translateExterior = "Black"
                translateInterior = "Black"
                useExterior = False
                useInterior = False

            ' Any other backend name stops the rebuild below, and realanswer is left untouched
            ' from here on.
            Case Else
                valid = False
        End Select

        ' The upper-cased paint answer selects which colour questions supply translatePaint
        ' (exterior) and translateInteriorPaint (interior).
        Dim sPaint As String = CSSharedFunctions.GetAnswerBackendName(ow, qgCOLORANDFINISH, qCOLORFINISHPaint)

        Select Case sPaint.ToUpper
            ' UNANSWERED, NO and any unlisted value leave both painted colours empty, so the base
            ' colours are used later.
            Case "UNANSWERED"
            Case "NO"
            Case "EXTERIOR"
                translatePaint = CSSharedFunctions.GetAnswerDisplayName(ow, qgCOLORANDFINISH, "Exterior Color")
                ' An exterior colour whose backend name starts with "ST-" (any case) clears
                ' useExterior, so the base exterior colour wins even though translatePaint was
                ' filled.
                If CSSharedFunctions.GetAnswerBackendName(ow, qgCOLORANDFINISH, "Exterior Color").ToUpper.StartsWith("ST-") Then
                    useExterior = False
                End If
            Case "INTERIOR"
                translateInteriorPaint = CSSharedFunctions.GetAnswerDisplayName(ow, qgCOLORANDFINISH, "Interior Color")
                If CSSharedFunctions.GetAnswerBackendName(ow, qgCOLORANDFINISH, "Interior Color").ToUpper.StartsWith("ST-") Then
                    useInterior = False
                End If
            ' One colour question feeds both sides, and an "ST-" backend name on it clears both
            ' flags.
            Case "YES (EXTERIOR AND INTERIOR SAME)"
                translatePaint = CSSharedFunctions.GetAnswerDisplayName(ow, qgCOLORANDFINISH, qCOLORFINISHPaintColor)
                translateInteriorPaint = translatePaint
                If CSSharedFunctions.GetAnswerBackendName(ow, qgCOLORANDFINISH, qCOLORFINISHPaintColor).ToUpper.StartsWith("ST-") Then
                    useInterior = False
                    useExterior = False
                End If
            ' Each side is read and tested for "ST-" on its own, so one side can keep its paint
            ' while the other falls back to its base.
            Case "YES (EXTERIOR AND INTERIOR DIFFERENT)"
                translateInteriorPaint = CSSharedFunctions.GetAnswerDisplayName(ow, qgCOLORANDFINISH, "Interior Color")
                translatePaint = CSSharedFunctions.GetAnswerDisplayName(ow, qgCOLORANDFINISH, "Exterior Color")

                If CSSharedFunctions.GetAnswerBackendName(ow, qgCOLORANDFINISH, "Interior Color").ToUpper.StartsWith("ST-") Then
                    useInterior = False
                End If
                If CSSharedFunctions.GetAnswerBackendName(ow, qgCOLORANDFINISH, "Exterior Color").ToUpper.StartsWith("ST-") Then
                    useExterior = False
                End If
        End Select

        ' Nothing is written when valid is False. Otherwise the series decides how the final
        ' phrase is assembled.
        If valid Then

            Dim defaultcolor As String
            ' On these two series the Paint Mortise Handle answer decides painting. Anything but
            ' YES clears both flags, so only base colours are shown, and a White base exterior is
            ' replaced by the exterior aluminium base colour display name. This branch always
            ' writes realanswer.
            If ow.SeriesID = SeriesLookup.AWN250 Or ow.SeriesID = SeriesLookup.MTD_350 Then
                frenchdefaultanswer = CSSharedFunctions.GetAnswerDisplayName(ow, "Base Color", "Exterior Aluminum Base Color")
                If CSSharedFunctions.GetAnswerBackendName(ow, qgCOLORANDFINISH, "Paint Mortise Handle").ToUpper <> "YES" Then
                    useExterior = False
                    useInterior = False
                ElseIf translateExterior = "White" Then
                    translateExterior = frenchdefaultanswer
                End If
                ' Per side, a set flag lets a painted colour win, with the base used only when the
                ' paint is empty; a cleared flag lets the base overwrite whatever paint was read.
                ' Example, with Paint Mortise Handle YES: Black Ext White Int plus paint YES
                ' (same) colour X, whose backend name does not start with ST-, gives
                ' translatePaint Black and translateInteriorPaint X.
                If useExterior Then
                    If translatePaint = "" Then
                        translatePaint = translateExterior
                    End If
                Else
                    translatePaint = translateExterior
                End If
                If useInterior Then
                    If translateInteriorPaint = "" Then
                        translateInteriorPaint = translateInterior
                    End If
                Else
                    translateInteriorPaint = translateInterior
                End If

                ' The prefix depends on the answer backend name: CONTEMPORARY is tested first,
                ' then "EURO " with its trailing space. In French only the colour words are
                ' translated; the "Ext. / ... Int." frame is the same in both languages.
                If TranslateTo = DescriptionLanguage.French Then
                    If quest.CurrentAnswer.BackendName.ToUpper.Contains("CONTEMPORARY") Then
                        realanswer = "Contemporain " & TranslateValuetoFrench_Answer(translatePaint) & " Ext. / " & TranslateValuetoFrench_Answer(translateInteriorPaint) & " Int."
                    ElseIf quest.CurrentAnswer.BackendName.ToUpper.Contains("EURO ") Then
                        realanswer = "Euro " & TranslateValuetoFrench_Answer(translatePaint) & " Ext. / " & TranslateValuetoFrench_Answer(translateInteriorPaint) & " Int."
                    Else
                        realanswer = TranslateValuetoFrench_Answer(translatePaint) & " Ext. / " & TranslateValuetoFrench_Answer(translateInteriorPaint) & " Int."
                    End If
                Else
                    ' Example: Contemporary Cream Ext Cream Int with paint NO gives "Contemporary
                    ' Cream Ext. / Cream Int." whichever way Paint Mortise Handle is answered.
                    If quest.CurrentAnswer.BackendName.ToUpper.Contains("CONTEMPORARY") Then
                        realanswer = "Contemporary " & translatePaint & " Ext. / " & translateInteriorPaint & " Int."
                    ElseIf quest.CurrentAnswer.BackendName.ToUpper.Contains("EURO ") Then
                        realanswer = "Euro " & translatePaint & " Ext. / " & translateInteriorPaint & " Int."
                    Else
                        realanswer = translatePaint & " Ext. / " & translateInteriorPaint & " Int."
                    End If
                End If
            Else
                'Special Case - 8/20/2009  Paint Mortise Handle
                If CSSharedFunctions.GetAnswerBackendName(ow, qgCOLORANDFINISH, "Paint Mortise Handle").ToUpper = "YES" Then
                    ' For every other series this runs only when Paint Mortise Handle is YES;
                    ' otherwise realanswer is left as it was. The side rules and wording repeat
                    ' the AWN250/MTD_350 branch, without the White substitution.
                    If useExterior Then
                        If translatePaint = "" Then
                            translatePaint = translateExterior
                        End If
                    Else
                        translatePaint = translateExterior
                    End If
                    If useInterior Then
                        If translateInteriorPaint = "" Then
                            translateInteriorPaint = translateInterior
                        End If

                    Else
                        translateInteriorPaint = translateInterior

                    End If

                    ' Example: Brown Ext White Int with paint EXTERIOR and an exterior colour not
                    ' starting with ST- still shows Brown outside, because the base cleared
                    ' useExterior, giving "Brown Ext. / White Int." in English.
                    If TranslateTo = DescriptionLanguage.French Then
                        If quest.CurrentAnswer.BackendName.ToUpper.Contains("CONTEMPORARY") Then
                            realanswer = "Contemporain " & TranslateValuetoFrench_Answer(translatePaint) & " Ext. / " & TranslateValuetoFrench_Answer(translateInteriorPaint) & " Int."
                        ElseIf quest.CurrentAnswer.BackendName.ToUpper.Contains("EURO ") Then
                            realanswer = "Euro " & TranslateValuetoFrench_Answer(translatePaint) & " Ext. / " & TranslateValuetoFrench_Answer(translateInteriorPaint) & " Int."
                        Else
                            realanswer = TranslateValuetoFrench_Answer(translatePaint) & " Ext. / " & TranslateValuetoFrench_Answer(translateInteriorPaint) & " Int."
                        End If
                    Else
                        If quest.CurrentAnswer.BackendName.ToUpper.Contains("CONTEMPORARY") Then
                            realanswer = "Contemporary " & translatePaint & " Ext. / " & translateInteriorPaint & " Int."
                        ElseIf quest.CurrentAnswer.BackendName.ToUpper.Contains("EURO ") Then
                            realanswer = "Euro " & translatePaint & " Ext. / " & translateInteriorPaint & " Int."
                        Else
                            realanswer = translatePaint & " Ext. / " & translateInteriorPaint & " Int."
                        End If
                    End If
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Returns the text for one hardware question, or an empty string when the group or question is
    ''' missing or hidden, or the answer text is empty. A type 1 question contributes its display
    ''' name and CurrentFloatValue followed by a double-quote character. Visible is then cleared, so
    ''' its answer text is not appended as well.
    ''' </summary>
    Private Function GenerateDescription_HardwareSidelite(ByVal oW As Window, ByVal QuestionName As String) As String
        Dim ReturnValue As String = ""
        Dim Visible As Boolean = True
        Dim QuestionDisplayName As String
        Dim AnswerDisplayName As String
        Dim AnswerBackendName As String

        If oW.QuestionGroups(qgHARDWARE) IsNot Nothing Then
            If oW.QuestionGroups(qgHARDWARE).Questions(QuestionName) IsNot Nothing Then
                If oW.QuestionGroups(qgHARDWARE).Questions(QuestionName).Visible Then
                    If oW.QuestionGroups(qgHARDWARE).Questions(QuestionName).QuestionType = 1 Then
                        If TranslateTo = DescriptionLanguage.French Then
                            ' In French only the question label is translated; the number is
                            ' appended exactly as ToString formats it.
                            ReturnValue = ReturnValue & TranslateValuetoFrench_Question(oW.QuestionGroups(qgHARDWARE).Questions(QuestionName).DisplayName) & " = " & _
                                      oW.QuestionGroups(qgHARDWARE).Questions(QuestionName).CurrentFloatValue.ToString & """"
                        Else
                            ReturnValue = ReturnValue & oW.QuestionGroups(qgHARDWARE).Questions(QuestionName).DisplayName & " = " & _
                                      oW.QuestionGroups(qgHARDWARE).Questions(QuestionName).CurrentFloatValue.ToString & """"
                        End If
                        Visible = False
                    End If
                    ' Answer text is added only when no float value was written. The formatter
                    ' runs first, then the pair is built as "Question = Answer", or as the answer
                    ' alone when the question has no display name.
                    If oW.QuestionGroups(qgHARDWARE).Questions(QuestionName).CurrentAnswer IsNot Nothing Then
                        AnswerBackendName = ""
                        AnswerBackendName = oW.QuestionGroups(qgHARDWARE).Questions(QuestionName).CurrentAnswer.BackendName.ToUpper
                        AnswerDisplayName = oW.QuestionGroups(qgHARDWARE).Questions(QuestionName).CurrentAnswer.StringValue
                        QuestionDisplayName = oW.QuestionGroups(qgHARDWARE).Questions(QuestionName).DisplayName
                        If Visible = True Then
                            GenerateDescription_QuestionFormatter(qgHARDWARE, oW.QuestionGroups(qgHARDWARE).Questions(QuestionName).BackendName, QuestionDisplayName, AnswerDisplayName, oW.QuestionGroups(qgHARDWARE).Questions(QuestionName).CurrentAnswer.BackendName)
                            If Not AnswerDisplayName = "" Then
                                If TranslateTo = DescriptionLanguage.French Then
                                    If Not QuestionDisplayName = "" Then
                                        ReturnValue = ReturnValue & TranslateValuetoFrench_Question(QuestionDisplayName) & " = " & TranslateValuetoFrench_Answer(AnswerDisplayName)
                                    Else
                                        ReturnValue = ReturnValue & TranslateValuetoFrench_Answer(AnswerDisplayName)
                                    End If
                                Else
                                    If Not QuestionDisplayName = "" Then
                                        ReturnValue = ReturnValue & QuestionDisplayName & " = " & AnswerDisplayName
                                    Else
                                        ReturnValue = ReturnValue & AnswerDisplayName
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        Return ReturnValue
    End Function

    ''' <summary>
    ''' Lists every visible, answered question of a group, without filtering out UNANSWERED values.
    ''' English entries read "BackendName | answer" and each ends in a line break, so the ", "
    ''' separator lands at the start of the next line, as in "A | x", newline, ", B | y", newline.
    ''' Any other language yields only translated answer values joined by ", ".
    ''' </summary>
    Private Function GenerateGroupDefaultDescription(ByVal ow As Window, ByVal QuestionGroupName As String) As String
        Dim desc As String = ""
        If ow.QuestionGroups(QuestionGroupName) IsNot Nothing Then
            For Each quest As Question In ow.QuestionGroups(QuestionGroupName).Questions

                If quest IsNot Nothing AndAlso quest.Visible AndAlso quest.CurrentAnswer IsNot Nothing Then
                    If desc.Length > 0 Then
                        desc &= ", "
                    End If

                    If TranslateTo = DescriptionLanguage.English Then
                        desc &= quest.BackendName & " | " & quest.CurrentAnswer.StringValue & vbNewLine

                    Else
                        desc &= TranslateValuetoFrench_Answer(quest.CurrentAnswer.StringValue)

                    End If

                End If
            Next
        End If
        Return desc
    End Function

    ''' <summary>
    ''' Joins the visible, answered screen questions into one comma-separated string.
    ''' DescriptionMode only changes whether Screen Handle Height goes through the formatter; that
    ''' question is still listed in both modes.
    ''' </summary>
    Private Function GenerateDescription_Screen_Slider(ByVal ow As Window, Optional ByVal DescriptionMode As SliderDescriptionType = SliderDescriptionType.CompleteUnit) As String
        Dim Tdesc As String = ""
        Dim Tcentermullion As String = ""
        Dim ScreenOnly As Boolean = False

        If ow.QuestionGroups(qgSCREEN) IsNot Nothing Then
            For Each quest As Question In ow.QuestionGroups(qgSCREEN).Questions
                If quest Is Nothing Then Continue For
                If Not quest.Visible Then Continue For
                If quest.CurrentAnswer Is Nothing Then Continue For

                Dim sAnswer As String = ""
                Dim Qname As String
                Dim Aname As String
                Dim desc As String = ""

                sAnswer = quest.CurrentAnswer.BackendName.ToUpper
                Aname = quest.CurrentAnswer.StringValue
                Qname = quest.DisplayName

                ' On the hinged stacking door the slider screen colour answer is replaced by a
                ' colour worked out from the paint and base colour answers. The backend name is
                ' compared exactly, trailing space included, as in
                ' GenerateDescription_Screen_Slider_Color.
                If ow.SeriesID = SeriesLookup.Hinged_Stacking_Door Then
                    If quest.BackendName = "Slider Screen Color " Then
                        Aname = GenerateDescription_Screen_Slider_Color(ow)
                        If DescriptionMode = SliderDescriptionType.ScreenOnly Then ScreenOnly = True
                    End If
                End If

                Select Case sAnswer
                    Case "UNANSWERED"
                        Continue For

                    Case Else

                        ' Tcentermullion holds the question's display name only when the mullion
                        ' answer is YES. The code below then shows that label alone instead of a
                        ' "Question = Answer" pair; with any other answer the question is listed
                        ' normally.
                        If quest.BackendName = "Screen Center Mullion" Then
                            If quest.CurrentAnswer.BackendName.ToUpper = "YES" Then
                                Tcentermullion = Qname
                            End If
                        End If

                        If DescriptionMode = SliderDescriptionType.ScreenOnly Then
                            If Not quest.BackendName = "Screen Handle Height" Then  ' for sliders used to have handle height in the screen, put this here just in case
                                GenerateDescription_QuestionFormatter(qgSCREEN, quest.BackendName, Qname, Aname, quest.CurrentAnswer.BackendName)
                            End If
                        Else
                            GenerateDescription_QuestionFormatter(qgSCREEN, quest.BackendName, Qname, Aname, quest.CurrentAnswer.BackendName)
                        End If


                        ' With Qname cleared, the French branch takes the already translated label
                        ' as it stands instead of translating it again as an answer.
                        If quest.BackendName = "Screen Center Mullion" AndAlso Not Tcentermullion = "" Then
                            Qname = ""
                            If TranslateTo = DescriptionLanguage.French Then
                                Aname = TranslateValuetoFrench_Question(Tcentermullion)
                            Else
                                Aname = Tcentermullion
                            End If
                        End If

                        ' An empty answer text, possibly after the colour lookup, drops the
                        ' question. The separator goes in before desc is built, because a
                        ' non-empty Aname always yields a non-empty desc.
                        If Not Aname = "" Then
                            If Tdesc.Length > 0 Then
                                Tdesc &= ", "
                            End If

                            desc = ""
                            Select Case quest.BackendName
                                ' Screen Side shows only its answer.
                                Case "Screen Side"
                                    Qname = ""
                            End Select

                            If TranslateTo = DescriptionLanguage.French Then
                                If Not Qname = "" Then
                                    desc = TranslateValuetoFrench_Question(Qname) & " = " & TranslateValuetoFrench_Answer(Aname)
                                Else
                                    If quest.BackendName = "Screen Center Mullion" Then
                                        desc = Aname
                                    Else
                                        desc = TranslateValuetoFrench_Answer(Aname)
                                    End If
                                End If

                                ' Screen Installation drops the screen word from its text:
                                ' "Moustiquaire " in French and " Screen" in English. For example,
                                ' "Installation = Interior Screen" becomes "Installation =
                                ' Interior".
                                If quest.BackendName = "Screen Installation" Then
                                    desc = desc.Replace("Moustiquaire ", "")
                                End If
                            Else
                                If Not Qname = "" Then
                                    desc = Qname & " = " & Aname
                                Else
                                    desc = Aname
                                End If

                                If quest.BackendName = "Screen Installation" Then
                                    desc = desc.Replace(" Screen", "")
                                End If
                            End If

                            If Not desc = "" Then
                                Tdesc &= desc
                            End If

                        End If

                End Select

            Next
        End If
        Return Tdesc
    End Function

    ''' <summary>
    ''' Works out the slider screen colour text from the paint answer, the screen colour answer and
    ''' the series, and returns "" when nothing applies. The function name doubles as the result
    ''' variable, so each assignment to it sets the return value.
    ''' </summary>
    Private Function GenerateDescription_Screen_Slider_Color(ByVal Ow As Window) As String
        GenerateDescription_Screen_Slider_Color = ""
        Dim value As String
        Dim sPaint As String = CSSharedFunctions.GetAnswerBackendName(Ow, qgCOLORANDFINISH, qCOLORFINISHPaint).ToUpper       'get what they answered for paint
        Dim TransA As String = ""
        Dim TransQ As String = ""
        Dim UseColorFrom_Exist As Boolean = False
        Dim screenanswer As String = ""
        ' On the hinged stacking door the painted colour is used only when the painted side
        ' matches the panel the screen follows. On other series the exterior paint is used, and an
        ' Interior-only paint falls through to the base colour.
        Select Case Ow.SeriesID
            Case SeriesLookup.Hinged_Stacking_Door
                screenanswer = CSSharedFunctions.GetAnswerBackendName(Ow, qgSCREEN, "Slider Screen Color ")                   'get what they answered for screen color
                Select Case sPaint
                    Case "Exterior".ToUpper
                        If screenanswer = "Follow Exterior Panel Color".ToUpper Then
                            UseColorFrom_Exist = True
                            TransQ = "Exterior Color"
                            TransA = "Exterior Color Match Description"
                        End If
                    Case "Interior".ToUpper
                        If screenanswer = "Follow Interior Panel Color".ToUpper Then
                            UseColorFrom_Exist = True
                            TransQ = "Interior Color"
                            TransA = "Interior Color Match Description"
                        End If
                    ' A single paint colour serves both sides, so screenanswer is not checked.
                    Case "Yes (Exterior and Interior Same)".ToUpper
                        UseColorFrom_Exist = True
                        TransQ = qCOLORFINISHPaintColor
                        TransA = "Color Match Description"
                    ' UseColorFrom_Exist is set even when the screen follows neither panel. TransQ
                    ' and TransA then stay empty, no lookup is made, and value stays empty.
                    Case "Yes (Exterior and Interior Different)".ToUpper
                        UseColorFrom_Exist = True
                        If screenanswer = "Follow Exterior Panel Color".ToUpper Then
                            TransQ = "Exterior Color"
                            TransA = "Exterior Color Match Description"
                        ElseIf screenanswer = "Follow Interior Panel Color".ToUpper Then
                            TransQ = "Interior Color"
                            TransA = "Interior Color Match Description"
                        End If
                End Select
            Case Else
                Select Case sPaint
                    Case "Exterior".ToUpper
                        UseColorFrom_Exist = True
                        TransQ = "Exterior Color"
                        TransA = "Exterior Color Match Description"
                    Case "Yes (Exterior and Interior Same)".ToUpper
                        UseColorFrom_Exist = True
                        TransQ = qCOLORFINISHPaintColor
                        TransA = "Color Match Description"
                    Case "Yes (Exterior and Interior Different)".ToUpper
                        UseColorFrom_Exist = True
                        TransQ = "Exterior Color"
                        TransA = "Exterior Color Match Description"
                End Select
        End Select

        ' TransQ names the colour question and TransA the question holding the matched colour's
        ' description text.
        If UseColorFrom_Exist = True Then
            value = ""
            If TransA <> "" And TransQ <> "" Then
                Try
                    ' Failures here, such as a missing question or answer, are swallowed, and
                    ' value stays empty. When the colour's display name contains REPR or MATCH
                    ' (any case), the text of the description question replaces it.
                    value = Ow.QuestionGroups(qgCOLORANDFINISH).Questions.Item(TransQ).CurrentAnswer.DisplayName
                Catch ex As Exception
                    'Error getting repaired value
                End Try

                If value.ToUpper.Contains("REPR") Or value.ToUpper.Contains("MATCH") Then
                    Try
                        value = Ow.QuestionGroups(qgCOLORANDFINISH).Questions.Item(TransA).CurrentStringValue
                    Catch ex As Exception
                        'Error after lookup
                    End Try
                End If
            End If

            GenerateDescription_Screen_Slider_Color = value
        Else
            ' With no painted colour, hinged stacking doors take the aluminium base colour of the
            ' panel the screen follows, or nothing if it follows neither. These three series take
            ' the exterior aluminium base colour, and all others the general base colour.
            Select Case Ow.SeriesID
                Case SeriesLookup.Hinged_Stacking_Door
                    Select Case screenanswer
                        Case "Follow Exterior Panel Color".ToUpper
                            GenerateDescription_Screen_Slider_Color = CSSharedFunctions.GetAnswerDisplayName(Ow, "Base Color", "Exterior Aluminum Base Color")
                        Case "Follow Interior Panel Color".ToUpper
                            GenerateDescription_Screen_Slider_Color = CSSharedFunctions.GetAnswerDisplayName(Ow, "Base Color", "Interior Aluminum Base Color")
                    End Select

                Case SeriesLookup.AWN250, SeriesLookup.MTD_350, SeriesLookup.Gliding_Door
                    GenerateDescription_Screen_Slider_Color = CSSharedFunctions.GetAnswerDisplayName(Ow, "Base Color", "Exterior Aluminum Base Color")

                Case Else
                    GenerateDescription_Screen_Slider_Color = CSSharedFunctions.GetAnswerDisplayName(Ow, "Base Color", "Base Color")

            End Select
        End If

        ' Translation happens before the UNANSWERED check, so the result is cleared only if the
        ' translated text still reads UNANSWERED in upper case.
        If TranslateTo = DescriptionLanguage.French Then GenerateDescription_Screen_Slider_Color = TranslateValuetoFrench_Answer(GenerateDescription_Screen_Slider_Color)
        If GenerateDescription_Screen_Slider_Color.ToUpper = "UNANSWERED" Then GenerateDescription_Screen_Slider_Color = ""


    End Function

End Class
