' Builds the comma-separated colour and finish text of a product description from the answered,
' visible questions in a window's colour-and-finish group, and reads unit-type and panel answers
' used elsewhere in the description. GenerateDescription_ColorFinishBySide filters the group's
' questions by side through GenerateDescription_ColorFinishBySide_GetQuestionType, while
' GenerateDescription_ColorFinish takes every question and also consults linked painting
' questions. Both pass each answer through GenerateDescription_QuestionFormatter, drop "No Paint"
' colour answers and append any colour-match description in parentheses, translating to French
' when TranslateTo asks for it. The small getters return an empty string when the group, question
' or answer is absent, and the windowset readers let the last window's unit-type answer decide the
' result.
Imports System.Text.RegularExpressions

Partial Public Class Description
   Inherits GeneratedScript_Description

#Region "CONSTANTS"
#End Region

#Region "GENERATE DESCRIPTION FUNCTIONS"
   ''' <summary>
   ''' Returns the colour entries for one side, joined with ", ", or an empty string when the group
   ''' is missing or nothing qualifies. A question is kept when its side from
   ''' GenerateDescription_ColorFinishBySide_GetQuestionType is both or equals mode. For example,
   ''' with mode Exterior, "Exterior Color" (Exterior) and "Exterior Frame Stopper Color" (both, by
   ''' the default case) are kept, while "Interior Color" (Interior) is skipped. descMode only
   ''' matters for the "Paint Mortise Handle" question.
   ''' </summary>
   Private Function GenerateDescription_ColorFinishBySide(ByVal ow As Window, ByVal mode As ColorFinishBySideMode, Optional ByVal descMode As SliderDescriptionType = SliderDescriptionType.CompleteUnit) As String
       Dim item As Question
       Dim ColorMatchRef As String = ""
       Dim value, question, BackEndname As String
       value = ""
       question = ""
       BackEndname = ""
       Dim qtype As ColorFinishBySideMode
       Dim result As String = ""

       If ow.QuestionGroups(qgCOLORANDFINISH) IsNot Nothing Then
           For Each item In ow.QuestionGroups(qgCOLORANDFINISH).Questions
               If item IsNot Nothing AndAlso item.Visible Then
                   ' The side is looked up by the question's backend name, so the result depends
                   ' on exact, case-sensitive name matches in that lookup.
                   qtype = GenerateDescription_ColorFinishBySide_GetQuestionType(item.BackendName)
                   If (qtype = ColorFinishBySideMode.both) Or (qtype = mode) Then
                       ' A question with no answer object is skipped before any of its answer
                       ' properties are read.
                       If item.CurrentAnswer Is Nothing Then
                           Continue For
                       End If
                       Dim value_BackendName As String = ""
                       ' The answer backend name is uppercased once here, so the "UNANSWERED",
                       ' colour-match and "NO PAINT" tests below all compare against uppercase
                       ' text.
                       value_BackendName = item.CurrentAnswer.BackendName.ToUpper
                       Dim value_StringValue As String = item.CurrentAnswer.StringValue
                       Dim value_DisplayName As String = item.DisplayName
                       Dim ColorMatchQuestion As String = ""
                       Dim ColorMatchQuestionValue As String = ""
                       Dim ColorMatchbackendname As String = ""
                       ' A local copy of the slider mode, read only by the mortise-handle test
                       ' further down.
                       Dim descMode_Local As SliderDescriptionType = descMode
                       ' A placeholder "UNANSWERED" answer adds nothing; every other answer goes
                       ' on to find the colour-match sub-question that belongs to this colour
                       ' question.
                       Select Case value_BackendName
                           Case "UNANSWERED"
                               Continue For
                           Case Else
                               ' Maps each colour question to the name of the question in the same
                               ' group that holds its free-text colour-match description; names
                               ' not listed get an empty string and never show match text.
                               Select Case item.BackendName
                                   Case qCOLORFINISHPaintColor
                                       ColorMatchQuestion = "Color Match Description" 'Sub-Question of Paint Color
                                   Case "Exterior Paint Color"
                                       ColorMatchQuestion = "Exterior Color Match Description" 'Sub-Question of Paint Color
                                   Case "Exterior Color"
                                       ColorMatchQuestion = "Exterior Color Match Description" 'Sub-Question of Paint Color
                                   Case "Exterior Frame Stopper Color"
                                       ColorMatchQuestion = "Exterior Frame Stopper Color Description" 'Sub-Question of Paint Color
                                   Case "Exterior Frame Paint Colors"
                                       ColorMatchQuestion = "Exterior Frame Color Match Description" 'Sub-Question of Paint Color
                                   Case "Exterior Post Color", "Interior Post Color"
                                       ColorMatchQuestion = "Exterior Post Color Match Description" 'Sub-Question of Paint Color
                                   Case "Screen Color"
                                       ColorMatchQuestion = "Screen Color Description" 'Sub-Question of Paint Color
                                   Case "Interior Paint Color"
                                       ColorMatchQuestion = "Interior Frame Capping Color Description" 'Sub-Question of Paint Color

                                   Case "Interior Color"
                                       ColorMatchQuestion = "Interior Color Match Description" 'Sub-Question of Paint Color
                                   Case "Interior Frame Paint Colors"
                                       ColorMatchQuestion = "Interior Frame Color Match Description" 'Sub-Question of Paint Color
                                   Case "Exterior Kick Panel Color"
                                       ColorMatchQuestion = "Exterior Kick Panel Color Match Description" 'Sub-Question of Paint Color
                                   Case "Interior Kick Panel Color"
                                       ColorMatchQuestion = "Interior Kick Panel Color Match Description" 'Sub-Question of Paint Color
                                   Case "Brickmould Paint Colors"
                                       ColorMatchQuestion = "Brickmould Color Description" 'Sub-Question of Paint Color
                                   Case Else
                                       ColorMatchQuestion = ""
                               End Select
                               If ColorMatchQuestion <> "" Then
                                   ' The match text is fetched only when the answer is one of
                                   ' these three colour-match style choices; any other colour
                                   ' answer is listed without parentheses even if a description
                                   ' question exists.
                                   If (value_BackendName.ToUpper() = "Color match".ToUpper() OrElse value_BackendName.ToUpper() = "Other Gentek Color".ToUpper() OrElse value_BackendName.ToUpper() = "Reproduction of Color Match".ToUpper()) Then
                                       ' The sub-question may not exist in this window's group, in
                                       ' which case ColorMatchbackendname stays empty and nothing
                                       ' is appended.
                                       If (ow.QuestionGroups(qgCOLORANDFINISH).Questions(ColorMatchQuestion) IsNot Nothing) Then
                                           ColorMatchbackendname = ow.QuestionGroups(qgCOLORANDFINISH).Questions(ColorMatchQuestion).CurrentStringValue
                                       End If
                                   End If
                               End If
                       End Select

                       ' The formatter receives the group, question name, display name, answer
                       ' text and raw answer backend name; the blanking tests that follow use the
                       ' local uppercase copy of the answer backend name.
                       GenerateDescription_QuestionFormatter(qgCOLORANDFINISH, item.BackendName, value_DisplayName, value_StringValue, item.CurrentAnswer.BackendName)
                       ' A colour question answered "No Paint" is removed by emptying its text;
                       ' the name test is case-insensitive through ToUpper. For example "Exterior
                       ' Paint Color" answered "No Paint" contributes no entry.
                       If (item.BackendName.ToUpper.Contains("COLOR")) And (value_BackendName = "NO PAINT") Then
                           value_StringValue = ""
                           value_DisplayName = ""
                       ElseIf (item.BackendName = "Paint Mortise Handle") And (descMode_Local = SliderDescriptionType.ScreenOnly) Then
                           value_StringValue = ""
                           value_DisplayName = ""
                       End If

                       ' Clearing the display name means each entry is written as the answer text
                       ' alone, followed by the colour-match text in parentheses when there is
                       ' one.
                       value_DisplayName = ""
                       ' An empty answer text, including one blanked above, adds neither a value
                       ' nor a separator.
                       If value_StringValue <> "" Then
                           ' The separator is added only before the second and later entries, so
                           ' the text never starts with a comma. Two entries "White" and "Black
                           ' (match)" give "White, Black (match)".
                           If result.Length > 0 Then result &= ", "
                           ' In French the question and answer texts go through the translation
                           ' helpers, but the colour-match description is appended as entered,
                           ' untranslated.
                           If TranslateTo = DescriptionLanguage.French Then
                               If value_DisplayName <> "" Then
                                   result &= TranslateValuetoFrench_Question(value_DisplayName) & " = " & TranslateValuetoFrench_Answer(value_StringValue)
                                   If ColorMatchQuestion <> "" And ColorMatchbackendname <> "" Then
                                       result &= " (" & ColorMatchbackendname & ")"
                                   End If
                               Else
                                   result &= TranslateValuetoFrench_Answer(value_StringValue)
                                   If ColorMatchQuestion <> "" And ColorMatchbackendname <> "" Then
                                       result &= " (" & ColorMatchbackendname & ")"
                                   End If
                               End If
                           Else
                               If value_DisplayName <> "" Then
                                   result &= value_DisplayName & " = " & value_StringValue
                                   If ColorMatchQuestion <> "" And ColorMatchbackendname <> "" Then
                                       result &= " (" & ColorMatchbackendname & ")"
                                   End If
                               Else
                                   result &= value_StringValue
                                   If ColorMatchQuestion <> "" And ColorMatchbackendname <> "" Then
                                       result &= " (" & ColorMatchbackendname & ")"
                                   End If
                               End If
                           End If
                       End If
                   End If
               End If
           Next
       End If
       ' Empty when the group is absent or no question produced text.
       Return result
   End Function

   ''' <summary>
   ''' Classifies a colour question by side. The paint and paint-colour constants and any name not
   ''' listed return both, so they appear in every side's description. "Glazing Vinyl Color" returns
   ''' None and is included only when the caller asks for None.
   ''' </summary>
   Private Function GenerateDescription_ColorFinishBySide_GetQuestionType(ByVal QuestionBackEndName As String) As ColorFinishBySideMode
       Select Case QuestionBackEndName
           Case qCOLORFINISHPaint, qCOLORFINISHPaintColor
               Return ColorFinishBySideMode.both
           Case "Exterior Paint Color", "Exterior Color"
               Return ColorFinishBySideMode.Exterior
           Case "Screen Color"
               Return ColorFinishBySideMode.Exterior
           Case "Interior Paint Color", "Interior Color"
               Return ColorFinishBySideMode.Interior
           Case "Brickmould Paint Colors"
               Return ColorFinishBySideMode.Exterior
           Case "Glazing Vinyl Color"
               Return ColorFinishBySideMode.None
           Case Else
               Return ColorFinishBySideMode.both
       End Select
   End Function

   ''' <summary>
   ''' Returns the full colour and finish text for a window, without any side filtering, as entries
   ''' joined with ", ". Unlike the by-side version it keeps the display name, giving entries like
   ''' "Question = Answer (match text)", and it also checks linked slab and glass-moulding painting
   ''' questions.
   ''' </summary>
   Private Function GenerateDescription_ColorFinish(ByVal ow As Window) As String
       Dim item As Question
       Dim ExteriorlowerglassDisplayName As Object
       Dim ColorMatchRef As String = ""
       Dim value, question, BackEndname As String
       value = ""
       question = ""
       BackEndname = ""
       Dim result As String = ""

       If ow.QuestionGroups(qgCOLORANDFINISH) IsNot Nothing Then
           For Each item In ow.QuestionGroups(qgCOLORANDFINISH).Questions
               If item IsNot Nothing AndAlso item.Visible Then
                   ' Unanswered questions are skipped before their answer properties are read.
                   If item.CurrentAnswer Is Nothing Then
                       Continue For
                   End If
                   Dim value_BackendName As String = ""
                   value_BackendName = item.CurrentAnswer.BackendName.ToUpper
                   Dim value_StringValue As String = item.CurrentAnswer.StringValue
                   Dim value_DisplayName As String = item.DisplayName
                   Dim ColorMatchQuestion As String = ""
                   Dim ColorMatchQuestionValue As String = ""
                   Dim ColorMatchbackendname As String = ""
                   Dim ExteriorlowerglassColorMatch As String = ""
                   Select Case value_BackendName
                       Case "UNANSWERED"
                           Continue For
                       Case Else
                           ' Besides the colour-match description, slab and glass-moulding colour
                           ' questions also name a linked painting question, stored in
                           ' ExteriorlowerglassColorMatch, that can override the answer below.
                           Select Case item.BackendName
                               Case qCOLORFINISHPaintColor
                                   ColorMatchQuestion = "Color Match Description" 'Sub-Question of Paint Color
                               Case "Exterior Paint Color"
                                   ColorMatchQuestion = "Exterior Color Match Description" 'Sub-Question of Paint Color
                               Case "Exterior Color"
                                   ColorMatchQuestion = "Exterior Color Match Description" 'Sub-Question of Paint Color
                               Case "Exterior Frame Stopper Color"
                                   ColorMatchQuestion = "Exterior Frame Stopper Color Description" 'Sub-Question of Paint Color
                               Case "Exterior Frame Paint Colors"
                                   ColorMatchQuestion = "Exterior Frame Color Match Description" 'Sub-Question of Paint Color
                               Case "Exterior Slab Standard Color"
                                   ColorMatchQuestion = "Exterior Slab Color Match Description" 'Sub-Question of Paint Color
                                   ExteriorlowerglassColorMatch = "Exterior Fiberglass Slab Painting"
                               Case "Exterior Glass Moulding Paint Colors"
                                   ColorMatchQuestion = "Exterior Glass Moulding Color Match Description" 'Sub-Question of Paint Color
                                   ExteriorlowerglassColorMatch = "Exterior Glass Moulding Painting"
                               Case "Exterior Post Color", "Interior Post Color"
                                   ColorMatchQuestion = "Exterior Post Color Match Description" 'Sub-Question of Paint Color
                               Case "Screen Color"
                                   ColorMatchQuestion = "Screen Color Description" 'Sub-Question of Paint Color
                               Case "Interior Paint Color"
                                   ColorMatchQuestion = "Interior Frame Capping Color Description" 'Sub-Question of Paint Color

                               Case "Interior Color"
                                   ColorMatchQuestion = "Interior Color Match Description" 'Sub-Question of Paint Color
                               Case "Interior Frame Paint Colors"
                                   ColorMatchQuestion = "Interior Frame Color Match Description" 'Sub-Question of Paint Color
                               Case "Exterior Kick Panel Color"
                                   ColorMatchQuestion = "Exterior Kick Panel Color Match Description" 'Sub-Question of Paint Color
                               Case "Interior Kick Panel Color"
                                   ColorMatchQuestion = "Interior Kick Panel Color Match Description" 'Sub-Question of Paint Color
                               Case "Interior Slab Color"
                                   ColorMatchQuestion = "Interior Slab Color Match Description" 'Sub-Question of Paint Color
                                   ExteriorlowerglassColorMatch = "Interior Fiberglass Slab Painting"
                               Case "Interior Glass Moulding Paint Colors"
                                   ColorMatchQuestion = "Interior Glass Moulding Color Match Description" 'Sub-Question of Paint Color
                                   ExteriorlowerglassColorMatch = "Interior Glass Moulding Painting"
                               Case "Brickmould Paint Colors"
                                   ColorMatchQuestion = "Brickmould Color Description"
                               Case Else
                                   ColorMatchQuestion = ""
                           End Select

                   End Select
                   ' The formatter runs before the French fix-up and the painting override, so
                   ' those later steps see the answer text after formatting.
                   GenerateDescription_QuestionFormatter(qgCOLORANDFINISH, item.BackendName, value_DisplayName, value_StringValue, item.CurrentAnswer.BackendName)
                   If TranslateTo = DescriptionLanguage.French Then
                       ' This one combined-side label is translated by a literal comparison rather
                       ' than through the translation helper.
                       If value_StringValue = "(Interior & Exterior)" Then
                           value_StringValue = "(Intérieur & Extérieur)"
                       End If
                   End If
                   ' The linked painting question counts only if it exists, is visible and has an
                   ' answer; each condition is checked in turn before its properties are read.
                   If ExteriorlowerglassColorMatch <> "" AndAlso ow.QuestionGroups(qgCOLORANDFINISH).Questions(ExteriorlowerglassColorMatch) IsNot Nothing Then
                       If ow.QuestionGroups(qgCOLORANDFINISH).Questions(ExteriorlowerglassColorMatch).Visible Then
                           If ow.QuestionGroups(qgCOLORANDFINISH).Questions(ExteriorlowerglassColorMatch).CurrentAnswer IsNot Nothing Then
                               ' Spaces are removed before the comparison, so backend names "No
                               ' Paint" and "NoPaint" both match "NOPAINT" here.
                               If ow.QuestionGroups(qgCOLORANDFINISH).Questions(ExteriorlowerglassColorMatch).CurrentAnswerBackendName.Replace(" ", "").ToUpper = "NOPAINT" Then
                                   ' The colour question's answer is replaced by the painting
                                   ' question's answer, and the formatter is run again with the
                                   ' painting question's display name; the colour question's own
                                   ' name and answer backend name are still passed.
                                   value_BackendName = ow.QuestionGroups(qgCOLORANDFINISH).Questions(ExteriorlowerglassColorMatch).CurrentAnswerBackendName.ToUpper
                                   value_StringValue = ow.QuestionGroups(qgCOLORANDFINISH).Questions(ExteriorlowerglassColorMatch).CurrentAnswer.StringValue
                                   ExteriorlowerglassDisplayName = ow.QuestionGroups(qgCOLORANDFINISH).Questions(ExteriorlowerglassColorMatch).DisplayName
                                   GenerateDescription_QuestionFormatter(qgCOLORANDFINISH, item.BackendName, ExteriorlowerglassDisplayName, value_StringValue, item.CurrentAnswer.BackendName)

                               End If
                           End If
                       End If
                   End If

                   ' Every slab and moulding question in the mapping has "COLOR" in its name, so
                   ' when its painting question was answered "No Paint" (backend name "NO PAINT"
                   ' after uppercasing) the entry is blanked here and omitted.
                   If (item.BackendName.ToUpper.Contains("COLOR")) And (value_BackendName = "NO PAINT") Then
                       value_StringValue = ""
                       value_DisplayName = ""
                   End If

                   ' Entries with empty text are skipped entirely, so no stray separator is added.
                   If value_StringValue <> "" Then
                       ' The colour-match description is read for any non-empty colour answer, not
                       ' only colour-match choices; any exception during the lookup is ignored and
                       ' leaves the match text empty.
                       Try
                           If ColorMatchQuestion <> "" Then
                               If ow.QuestionGroups(qgCOLORANDFINISH).Questions(ColorMatchQuestion) IsNot Nothing Then
                                   ColorMatchbackendname = ow.QuestionGroups(qgCOLORANDFINISH).Questions(ColorMatchQuestion).CurrentStringValue
                               End If
                           End If
                       Catch ex As Exception

                       End Try
                       ' A comma separator goes only between entries.
                       If result.Length > 0 Then result &= ", "
                       If TranslateTo = DescriptionLanguage.French Then
                           If value_DisplayName <> "" Then
                               result &= TranslateValuetoFrench_Question(value_DisplayName) & " = " & TranslateValuetoFrench_Answer(value_StringValue)
                               ' Match text is appended only when a display name is present; an
                               ' entry written as the bare answer gets no parentheses.
                               If ColorMatchQuestion <> "" And ColorMatchbackendname <> "" Then
                                   result &= " (" & ColorMatchbackendname & ")"
                               End If
                           Else
                               result &= TranslateValuetoFrench_Answer(value_StringValue)
                           End If
                       Else
                           If value_DisplayName <> "" Then
                               result &= value_DisplayName & " = " & value_StringValue
                               If ColorMatchQuestion <> "" And ColorMatchbackendname <> "" Then
                                   result &= " (" & ColorMatchbackendname & ")"
                               End If
                           Else
                               result &= value_StringValue
                           End If
                       End If
                   End If
               End If
           Next
       End If

       ' Empty when the group is absent or nothing qualified.
       Return result
   End Function
   ''' <summary>
   ''' Returns the raw backend name of the current answer, or an empty string when the group, the
   ''' question or the answer is missing, so callers can compare without null checks.
   ''' </summary>
   Private Function GetCurrentAnswerBackendName(ByVal ow As Window, ByVal questionGroup As String, ByVal question As String) As String
       Dim result As String = ""
       If ow.QuestionGroups(questionGroup) IsNot Nothing AndAlso ow.QuestionGroups(questionGroup).Questions(question) IsNot Nothing AndAlso ow.QuestionGroups(questionGroup).Questions(question).CurrentAnswer IsNot Nothing Then
           result = ow.QuestionGroups(questionGroup).Questions(question).CurrentAnswer.BackendName
       End If
       Return result
   End Function
   ''' <summary>
   ''' Despite the name, returns the answer's StringValue (its shown text), with the same
   ''' empty-string result for a missing group, question or answer.
   ''' </summary>
   Private Function GetCurrentAnswerDisplayName(ByVal ow As Window, ByVal questionGroup As String, ByVal question As String) As String
       Dim result As String = ""
       If ow.QuestionGroups(questionGroup) IsNot Nothing AndAlso ow.QuestionGroups(questionGroup).Questions(question) IsNot Nothing AndAlso ow.QuestionGroups(questionGroup).Questions(question).CurrentAnswer IsNot Nothing Then
           result = ow.QuestionGroups(questionGroup).Questions(question).CurrentAnswer.StringValue
       End If
       Return result
   End Function
   ''' <summary>
   ''' Reads the unit-type answer text for each window in turn and keeps only the last one, so with
   ''' several windows the last window decides and an empty windowset gives an empty string. The
   ''' group and the question share the name qgUNITTYPE.
   ''' </summary>
   Private Function GenerateDescription_Get_unit_type(ByVal ows As Windowset) As String
       Dim result As String = ""
       For Each ow As Window In ows.Windows
           result = GetCurrentAnswerDisplayName(ow, qgUNITTYPE, qgUNITTYPE)
           ' Translation is applied to each window's value as it is read, so the returned value is
           ' already in French when TranslateTo is French.
           If TranslateTo = DescriptionLanguage.French Then result = TranslateValuetoFrench_Answer(result)
       Next
       Return result
   End Function
   ''' <summary>
   ''' Reports whether a door or sidelite panel is required; it defaults to True, so a null window,
   ''' an unlisted product type or a missing question or answer all give True.
   ''' </summary>
   Private Function GenerateDescription_IsPanelNeeded(ByVal ow As Window) As Boolean
       Dim result As Boolean = True
       Dim GroupQG As String = ""
       Dim GroupQ As String = ""
       If ow IsNot Nothing Then
           ' Product types 1 and 35 to 38 read the door panel question, and 39 reads the sidelite
           ' question; any other type leaves GroupQG empty and skips the lookup.
           Select Case ow.ProductType
               Case 35, 36, 37, 38
                   GroupQG = "Door Panel"
                   GroupQ = "Panel Needed"
               Case 39
                   GroupQG = "Sidelite Panel"
                   GroupQ = "Sidelite Panel Needed"
               Case 1
                   GroupQG = "Door Panel"
                   GroupQ = "Panel Needed"
           End Select
           ' Each level is checked for Nothing in order so the chained lookups never dereference a
           ' missing group, collection, question or answer.
           If GroupQG <> "" AndAlso ow.QuestionGroups(GroupQG) IsNot Nothing AndAlso ow.QuestionGroups(GroupQG).Questions IsNot Nothing AndAlso ow.QuestionGroups(GroupQG).Questions(GroupQ) IsNot Nothing AndAlso ow.QuestionGroups(GroupQG).Questions(GroupQ).CurrentAnswer IsNot Nothing Then
               ' Only the exact backend names "None" and "Panel Not Needed" turn the result False;
               ' any other answer keeps True.
               Select Case ow.QuestionGroups(GroupQG).Questions(GroupQ).CurrentAnswerBackendName
                   Case "None"
                       result = False
                   Case "Panel Not Needed"
                       result = False
                   Case Else
                       result = True
               End Select
           End If
       End If
       Return result
   End Function
   ''' <summary>
   ''' Maps the unit-type backend name to a HingeDescriptionType. As with the text version, the loop
   ''' overwrites the result per window, so the last window wins.
   ''' </summary>
   Private Function GenerateDescription_Get_unit_type_parser(ByVal ows As Windowset) As HingeDescriptionType
       Dim result As HingeDescriptionType = HingeDescriptionType.CompleteUnit
       For Each ow As Window In ows.Windows
           Dim result_Backendname As String = GetCurrentAnswerBackendName(ow, qgUNITTYPE, qgUNITTYPE)
           ' Matching is exact and case-sensitive. A missing answer gives an empty backend name,
           ' which falls to the default like any unrecognised value.
           Select Case result_Backendname
               Case "Complete Unit"
                   result = HingeDescriptionType.CompleteUnit
               Case "Slab Only"
                   result = HingeDescriptionType.SlabOnly
               Case "Sweep"
                   result = HingeDescriptionType.Sweep
               Case "Glass Only"
                   result = HingeDescriptionType.GlassOnly
               Case "Glass Moulding Only"
                   result = HingeDescriptionType.GlassMouldingOnly
               Case "Screen Only"
                   result = HingeDescriptionType.ScreenOnly
               Case "Brickmould"
                   result = HingeDescriptionType.Brickmould
               Case "Frame Only"
                   result = HingeDescriptionType.FrameOnly
               Case "Interior Capping"
                   result = HingeDescriptionType.InteriorCapping
               Case "Exterior Capping"
                   result = HingeDescriptionType.ExteriorCapping
               Case "Left Post"
                   result = HingeDescriptionType.LeftPost
               Case "Right Post"
                   result = HingeDescriptionType.RightPost
               Case "Center Post"
                   result = HingeDescriptionType.CenterPost
               Case "Posts"
                   result = HingeDescriptionType.Posts
               Case "Sill Extension"
                   result = HingeDescriptionType.SillExtension
               Case "Panel Only"
                   result = HingeDescriptionType.PanelOnly
               Case "Head"
                   result = HingeDescriptionType.Head
               Case "Sill"
                   result = HingeDescriptionType.Sill
               Case "Right Jamb"
                   result = HingeDescriptionType.RightJamb
               Case "Left Jamb"
                   result = HingeDescriptionType.LeftJamb
               Case "Jambs"
                   result = HingeDescriptionType.Jambs
               Case Else
                   ' Unknown or empty unit types are treated as a complete unit, which is also the
                   ' result for a windowset with no windows.
                   result = HingeDescriptionType.CompleteUnit
           End Select
       Next
       Return result
   End Function
#End Region

End Class
