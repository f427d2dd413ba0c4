' Hides fixed answer options on a window's configuration questions. Each routine reads the
' window's question set from winProps and marks a list of answer texts on one question as not
' visible. Each hide has its own Nothing check because the question property may be absent for the
' current window, and in that case the block does nothing. When the app configuration allows
' viewing QA script history, each hide is also logged through AddQAScriptHistory. The log entry
' carries a per-answer id, the question's group and caption, the answer text and the window.
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.Interface
Imports WeltaRia.Data
Imports WeltaRia.Action
Imports WeltaRia.Attributes
Imports WeltaRia.EventManagement
Imports WeltaRia.CommonLibrary
Imports WeltaRia.CalculationObject
Imports WeltaRia.ExcelClass

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

#Region "QuestionFiltering Routines"

#Region "Generated Question Filter for Question 322"

    ''' <summary>
    ''' Some possible products can't use this color.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_R73472(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        ' The condition is constant, so every call hides all four colors below when the question
        ' exists; the routine applies no further test of its own.
        If True Then
            'White #141
            If winProps.Q322_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then
                ' The answer is named by its display text, so this literal has to follow the
                ' wording in the answer list.
                winProps.Q322_BaseColor_ExteriorAluminumBaseColor.Answers.SetVisible(False, "White #141")
                ' History is written only when this configuration flag is on; the hide above
                ' happens either way.
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' The arguments are the history id 73471, the group and question captions, the
                    ' hidden answer text, a fixed 3, an omitted optional argument, and the window
                    ' being filtered.
                    AddQAScriptHistory(73471, "Base Color", "Exterior Aluminum Base Color", "White #141", 3, , winProps.oWindow)
                End If
            End If
            'Black (A23)
            If winProps.Q322_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then
                winProps.Q322_BaseColor_ExteriorAluminumBaseColor.Answers.SetVisible(False, "Black (A23)")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' Each answer has its own history id, so 73473 here and 73471 above let a
                    ' history entry be traced to the specific hidden color.
                    AddQAScriptHistory(73473, "Base Color", "Exterior Aluminum Base Color", "Black (A23)", 3, , winProps.oWindow)
                End If
            End If
            'Clear Anodized
            If winProps.Q322_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then
                winProps.Q322_BaseColor_ExteriorAluminumBaseColor.Answers.SetVisible(False, "Clear Anodized")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(73474, "Base Color", "Exterior Aluminum Base Color", "Clear Anodized", 3, , winProps.oWindow)
                End If
            End If
            'Slate (A33)
            If winProps.Q322_BaseColor_ExteriorAluminumBaseColor IsNot Nothing Then
                ' Slate is the last color hidden; any other base color answers are not touched by
                ' this routine.
                winProps.Q322_BaseColor_ExteriorAluminumBaseColor.Answers.SetVisible(False, "Slate (A33)")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(73475, "Base Color", "Exterior Aluminum Base Color", "Slate (A33)", 3, , winProps.oWindow)
                End If
            End If
        End If
    End Sub

#End Region 'Generated Question Filter for Question 322

#Region "Generated Question Filter for Question 140"

    ''' <summary>
    ''' Some possible products can't use this glazing type.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_R74906(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        ' As in the color routine, the constant condition means every call hides each listed
        ' glazing answer that Question 140 has.
        If True Then
            'Pinhead
            If winProps.Q140_DoorPanel_StandardGlazingType IsNot Nothing Then
                ' Each glazing block repeats the Nothing check instead of testing once, so every
                ' block stands alone and can be moved or removed without affecting the others.
                winProps.Q140_DoorPanel_StandardGlazingType.Answers.SetVisible(False, "Pinhead")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(74905, "Door Panel", "Standard Glazing Type", "Pinhead", 3, , winProps.oWindow)
                End If
            End If
            'Bronze
            If winProps.Q140_DoorPanel_StandardGlazingType IsNot Nothing Then
                winProps.Q140_DoorPanel_StandardGlazingType.Answers.SetVisible(False, "Bronze")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(74907, "Door Panel", "Standard Glazing Type", "Bronze", 3, , winProps.oWindow)
                End If
            End If
            'Glue Chip
            If winProps.Q140_DoorPanel_StandardGlazingType IsNot Nothing Then
                winProps.Q140_DoorPanel_StandardGlazingType.Answers.SetVisible(False, "Glue Chip")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(74908, "Door Panel", "Standard Glazing Type", "Glue Chip", 3, , winProps.oWindow)
                End If
            End If
            'Grey
            If winProps.Q140_DoorPanel_StandardGlazingType IsNot Nothing Then
                winProps.Q140_DoorPanel_StandardGlazingType.Answers.SetVisible(False, "Grey")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(74909, "Door Panel", "Standard Glazing Type", "Grey", 3, , winProps.oWindow)
                End If
            End If
            'Sandblast
            If winProps.Q140_DoorPanel_StandardGlazingType IsNot Nothing Then
                winProps.Q140_DoorPanel_StandardGlazingType.Answers.SetVisible(False, "Sandblast")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(74910, "Door Panel", "Standard Glazing Type", "Sandblast", 3, , winProps.oWindow)
                End If
            End If
            'Niagara
            If winProps.Q140_DoorPanel_StandardGlazingType IsNot Nothing Then
                winProps.Q140_DoorPanel_StandardGlazingType.Answers.SetVisible(False, "Niagara")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' Niagara is hidden here with history id 87050 and again in the last block
                    ' with 87049, so with history enabled two entries are logged for the same
                    ' answer text.
                    AddQAScriptHistory(87050, "Door Panel", "Standard Glazing Type", "Niagara", 3, , winProps.oWindow)
                End If
            End If
            'Niagara Vertical
            If winProps.Q140_DoorPanel_StandardGlazingType IsNot Nothing Then
                winProps.Q140_DoorPanel_StandardGlazingType.Answers.SetVisible(False, "Niagara Vertical")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(87051, "Door Panel", "Standard Glazing Type", "Niagara Vertical", 3, , winProps.oWindow)
                End If
            End If
            'Niagara
            If winProps.Q140_DoorPanel_StandardGlazingType IsNot Nothing Then
                ' Repeats the Niagara hide from above under history id 87049.
                winProps.Q140_DoorPanel_StandardGlazingType.Answers.SetVisible(False, "Niagara")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(87049, "Door Panel", "Standard Glazing Type", "Niagara", 3, , winProps.oWindow)
                End If
            End If
        End If
    End Sub

#End Region 'Generated Question Filter for Question 140

#Region "Generated Question Filter for Question 76"

    ''' <summary>
    ''' Set visible false for jamb widths that this size can't use.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_R66484(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        ' Constant condition again, so every call hides the jamb widths below on Question 76 and
        ' two extension widths on Question 75.
        If True Then
            '5 3/8"
            If winProps.Q76_Frame_JambWidth IsNot Nothing Then
                ' The doubled quote is the VB escape for a quote mark, so the answer text is 5 3/8
                ' followed by a single inch mark.
                winProps.Q76_Frame_JambWidth.Answers.SetVisible(False, "5 3/8""")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(66255, "Frame", "Jamb Width", "5 3/8""", 3, , winProps.oWindow)
                End If
            End If
            '5 1/2" (Standard Jamb Width - No Extension)
            If winProps.Q76_Frame_JambWidth IsNot Nothing Then
                ' Matching is on the whole text, so "5 1/2"" (Standard Jamb Width - No Extension)"
                ' is a different answer from a plain 5 1/2 width; only the labeled one is hidden
                ' here.
                winProps.Q76_Frame_JambWidth.Answers.SetVisible(False, "5 1/2"" (Standard Jamb Width - No Extension)")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(66252, "Frame", "Jamb Width", "5 1/2"" (Standard Jamb Width - No Extension)", 3, , winProps.oWindow)
                End If
            End If
            '6 5/8" (Standard Jamb Width - No Extension)
            If winProps.Q76_Frame_JambWidth IsNot Nothing Then
                ' Both 6 5/8 answers are hidden: this labeled one and the plain "6 5/8"" in the
                ' next block, because each is a distinct text.
                winProps.Q76_Frame_JambWidth.Answers.SetVisible(False, "6 5/8"" (Standard Jamb Width - No Extension)")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(66254, "Frame", "Jamb Width", "6 5/8"" (Standard Jamb Width - No Extension)", 3, , winProps.oWindow)
                End If
            End If
            '6 5/8"
            If winProps.Q76_Frame_JambWidth IsNot Nothing Then
                winProps.Q76_Frame_JambWidth.Answers.SetVisible(False, "6 5/8""")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(66256, "Frame", "Jamb Width", "6 5/8""", 3, , winProps.oWindow)
                End If
            End If
            '7 1/4" (Standard Jamb Width - No Extension)
            If winProps.Q76_Frame_JambWidth IsNot Nothing Then
                ' For 7 1/4 only the labeled standard answer is hidden; no plain 7 1/4 text
                ' appears in this routine.
                winProps.Q76_Frame_JambWidth.Answers.SetVisible(False, "7 1/4"" (Standard Jamb Width - No Extension)")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(66253, "Frame", "Jamb Width", "7 1/4"" (Standard Jamb Width - No Extension)", 3, , winProps.oWindow)
                End If
            End If
            '8 1/4" (Extended to Interior)
            If winProps.Q75_Frame_OtherJambExtensionWidth IsNot Nothing Then
                ' This block switches to Question 75, Other Jamb Extension Width, with its own
                ' Nothing check, so these hides still run when Question 76 is absent and the
                ' reverse.
                winProps.Q75_Frame_OtherJambExtensionWidth.Answers.SetVisible(False, "8 1/4"" (Extended to Interior)")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' The history records group "Frame" with the Question 75 caption, so these
                    ' entries appear under the extension question rather than Jamb Width.
                    AddQAScriptHistory(66257, "Frame", "Other Jamb Extension Width", "8 1/4"" (Extended to Interior)", 3, , winProps.oWindow)
                End If
            End If
            '9 1/4" (Extended to Interior)
            If winProps.Q75_Frame_OtherJambExtensionWidth IsNot Nothing Then
                winProps.Q75_Frame_OtherJambExtensionWidth.Answers.SetVisible(False, "9 1/4"" (Extended to Interior)")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' 9 1/4 extended is the last answer hidden; the routine's history ids span
                    ' 66252 to 66258 but do not follow block order, for example 66255 comes first
                    ' and 66252 second.
                    AddQAScriptHistory(66258, "Frame", "Other Jamb Extension Width", "9 1/4"" (Extended to Interior)", 3, , winProps.oWindow)
                End If
            End If
        End If
    End Sub

#End Region 'Generated Question Filter for Question 76

#End Region 'QuestionFiltering Routines

End Class
