' Hides configuration questions, or single answer choices within them, on one window's property
' set. Where the config flag allows, it also records each hide in the QA script history. R59903
' hides five hardware questions outright. R79390 hides answer choices in blocks, most of them
' gated on winProps.iSeriesID. Its last block calls R79395, which hides three brickmould answers.
' Every step first checks that the question object is not Nothing, so a window that lacks a
' question simply skips that step.
Imports System.Math
Imports WeltaRia
Imports ZALDETIA.AIMSInterface


Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

#Region "Window Question Filtering"

    ''' <summary>
    ''' Hides the Lock Type, Lock Color, Footlock, Security Bar and Keyed Option questions as whole
    ''' questions rather than single answers; the If True wrapper places no series condition on it,
    ''' so it acts on every window it is given.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_R59903(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        If True Then
            'Filter Hardware Questions
            '=================================================
            'Hardware.Lock Type
            If Not winProps.Q20_Hardware_LockType Is Nothing Then
                ' Setting Visible on the question itself takes the entire question off the window,
                ' unlike the Answers.SetVisible calls further down, which hide one labelled choice
                ' at a time.
                winProps.Q20_Hardware_LockType.Visible = False
                ' Only the history record depends on CanViewQAScriptHistory; the hide on the
                ' previous line happens whether or not the flag is set, so turning the flag off
                ' changes logging, not filtering.
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' The answer argument is an empty string here because the whole question is
                    ' filtered, not one answer; group, question name, the VisibilityFiltered
                    ' action and winProps.oWindow identify the entry.
                    AddQAScriptHistory(59898, "Hardware", "Lock Type", "", QAHistoryActions.VisibilityFiltered, "", winProps.oWindow)
                End If
            End If

            'Hardware.Lock Color
            If Not winProps.Q328_Hardware_LockColor Is Nothing Then
                winProps.Q328_Hardware_LockColor.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(59899, "Hardware", "Lock Color", "", QAHistoryActions.VisibilityFiltered, "", winProps.oWindow)
                End If
            End If

            'Hardware.Footlock
            If Not winProps.Q342_Hardware_Footlock Is Nothing Then
                winProps.Q342_Hardware_Footlock.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(59900, "Hardware", "Footlock", "", QAHistoryActions.VisibilityFiltered, "", winProps.oWindow)
                End If
            End If

            'Hardware.Security Bar
            If Not winProps.Q346_Hardware_SecurityBar Is Nothing Then
                winProps.Q346_Hardware_SecurityBar.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(59901, "Hardware", "Security Bar", "", QAHistoryActions.VisibilityFiltered, "", winProps.oWindow)
                End If
            End If

            'Hardware.Keyed Option
            If Not winProps.Q341_Hardware_KeyedOption Is Nothing Then
                winProps.Q341_Hardware_KeyedOption.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(59902, "Hardware", "Keyed Option", "", QAHistoryActions.VisibilityFiltered, "", winProps.oWindow)
                End If
            End If

        End If

    End Sub
    ''' <summary>
    ''' Hides answer choices in blocks, each gated on a set of series IDs: {5,6}, {5,6,21}, {5,21},
    ''' or none. For example, a series 21 window loses jamb 7 1/4", 8 1/4", 10 1/4" and 10",
    ''' Embossed, Flat, Aluminum Sill, both trim choices and the D backplate, then the brickmould
    ''' choices through R79395. It keeps Wood Inside and the 9 1/4" and 9 3/4" extensions, which are
    ''' gated on series 5 or 6 only.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_R79390(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        ' Series 5 and 6 share this block but 21 does not, so Wood Inside stays offered for series
        ' 21.
        If winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 6 Then
            'Filter Frame Questions
            '=================================================
            'Frame.Interior Frame Material:Wood Inside
            If Not winProps.Q97_Frame_InteriorFrameMaterial Is Nothing Then
                ' Answers.SetVisible(False, label) picks the choice by its text label, so a label
                ' edited here must still match the answer's text for the hide to take effect.
                winProps.Q97_Frame_InteriorFrameMaterial.Answers.SetVisible(False, "Wood Inside")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(79389, "Frame", "Interior Frame Material", "Wood Inside", QAHistoryActions.VisibilityFiltered, "", winProps.oWindow)
                End If
            End If
        End If

        ' Series 21 joins 5 and 6 for the standard jamb width and the 8 1/4" extension; a series 6
        ' window ends up hiding every Other Jamb Extension Width label named in this method.
        If winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 6 OrElse winProps.iSeriesID = 21 Then
            'Filter Frame Questions
            '=================================================
            'Frame.Jamb Width:7 1/4" (Standard Jamb Width - No Extension)
            If Not winProps.Q76_Frame_JambWidth Is Nothing Then
                ' The doubled quote inside a Visual Basic string literal becomes one quote
                ' character, so the label passed is 7 1/4" followed by the parenthesised text.
                winProps.Q76_Frame_JambWidth.Answers.SetVisible(False, "7 1/4"" (Standard Jamb Width - No Extension)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(79391, "Frame", "Jamb Width", "7 1/4"" (Standard Jamb Width - No Extension)", QAHistoryActions.VisibilityFiltered, "", winProps.oWindow)
                End If
            End If

            'Frame.Other Jamb Extension Width:8 1/4" (Extended to Interior)
            If Not winProps.Q75_Frame_OtherJambExtensionWidth Is Nothing Then
                winProps.Q75_Frame_OtherJambExtensionWidth.Answers.SetVisible(False, "8 1/4"" (Extended to Interior)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(79414, "Frame", "Other Jamb Extension Width", "8 1/4"" (Extended to Interior)", QAHistoryActions.VisibilityFiltered, "", winProps.oWindow)
                End If
            End If
        End If

        ' Q75 is checked for Nothing again in each block because every hide is a self-contained
        ' step; deleting one step removes only that answer's hide and its history entry.
        If winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 6 Then
            'Filter Frame Questions
            '=================================================
            'Frame.Other Jamb Extension Width:9 1/4" (Extended to Interior)
            If Not winProps.Q75_Frame_OtherJambExtensionWidth Is Nothing Then
                winProps.Q75_Frame_OtherJambExtensionWidth.Answers.SetVisible(False, "9 1/4"" (Extended to Interior)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(79415, "Frame", "Other Jamb Extension Width", "9 1/4"" (Extended to Interior)", QAHistoryActions.VisibilityFiltered, "", winProps.oWindow)
                End If
            End If

            'Frame.Other Jamb Extension Width:9 3/4" (Extended to Interior)
            If Not winProps.Q75_Frame_OtherJambExtensionWidth Is Nothing Then
                winProps.Q75_Frame_OtherJambExtensionWidth.Answers.SetVisible(False, "9 3/4"" (Extended to Interior)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(79416, "Frame", "Other Jamb Extension Width", "9 3/4"" (Extended to Interior)", QAHistoryActions.VisibilityFiltered, "", winProps.oWindow)
                End If
            End If
        End If

        ' Same series set as the earlier {5,6,21} block, split out only because the 9 1/4" and 9
        ' 3/4" steps between them use the narrower {5,6} set.
        If winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 6 OrElse winProps.iSeriesID = 21 Then
            'Filter Frame Questions
            '=================================================
            'Frame.Other Jamb Extension Width:10 1/4" (Extended to Interior)
            If Not winProps.Q75_Frame_OtherJambExtensionWidth Is Nothing Then
                winProps.Q75_Frame_OtherJambExtensionWidth.Answers.SetVisible(False, "10 1/4"" (Extended to Interior)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(79417, "Frame", "Other Jamb Extension Width", "10 1/4"" (Extended to Interior)", QAHistoryActions.VisibilityFiltered, "", winProps.oWindow)
                End If
            End If

            'Frame.Other Jamb Extension Width:10" (Extended to Interior)
            If Not winProps.Q75_Frame_OtherJambExtensionWidth Is Nothing Then
                winProps.Q75_Frame_OtherJambExtensionWidth.Answers.SetVisible(False, "10"" (Extended to Interior)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(79418, "Frame", "Other Jamb Extension Width", "10"" (Extended to Interior)", QAHistoryActions.VisibilityFiltered, "", winProps.oWindow)
                End If
            End If
        End If

        ' Series 6 is absent here and in the Flat block below, so series 6 windows keep both
        ' Embossed and Flat door models while series 5 and 21 lose them.
        If winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 21 Then
            'Filter Garden Questions
            '=================================================
            'Garden.Door Model:Embossed
            If Not winProps.Q258_Garden_DoorModel Is Nothing Then
                winProps.Q258_Garden_DoorModel.Answers.SetVisible(False, "Embossed")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(79399, "Garden", "Door Model", "Embossed", QAHistoryActions.VisibilityFiltered, "", winProps.oWindow)
                End If
            End If
        End If

        ' Unconditional block: any series, including IDs not named elsewhere in this method, loses
        ' Aluminum Sill and both Interior PVC J Trim choices. For a series such as 1, these are
        ' the only hides the method makes.
        If True Then
            'Filter Frame Questions
            '=================================================
            'Frame.Sill Type:Aluminum Sill
            If Not winProps.Q14_Frame_SillType Is Nothing Then
                winProps.Q14_Frame_SillType.Answers.SetVisible(False, "Aluminum Sill")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(79406, "Frame", "Sill Type", "Aluminum Sill", QAHistoryActions.VisibilityFiltered, "", winProps.oWindow)
                End If
            End If

            'Frame.Interior PVC "J" Trim 3/4"
            If Not winProps.Q314_Frame_InteriorPVCJTrim34 Is Nothing Then
                ' The labels are passed exactly as written, "3 sides" in lower case here and "4
                ' Sides" capitalised below, so each is matched against its own spelling.
                winProps.Q314_Frame_InteriorPVCJTrim34.Answers.SetVisible(False, "3 sides")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' The question name contains doubled quotes, which become a quoted J and a
                    ' trailing inch mark in the recorded history text.
                    AddQAScriptHistory(79407, "Frame", "Interior PVC ""J"" Trim 3/4""", "3 sides", QAHistoryActions.VisibilityFiltered, "", winProps.oWindow)
                End If
            End If

            'Frame.Interior PVC "J" Trim 3/4"
            If Not winProps.Q314_Frame_InteriorPVCJTrim34 Is Nothing Then
                winProps.Q314_Frame_InteriorPVCJTrim34.Answers.SetVisible(False, "4 Sides")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(79408, "Frame", "Interior PVC ""J"" Trim 3/4""", "4 Sides", QAHistoryActions.VisibilityFiltered, "", winProps.oWindow)
                End If
            End If
        End If

        If winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 21 Then
            'Filter Garden Questions
            '=================================================
            'Garden.Door Model:Flat
            If Not winProps.Q258_Garden_DoorModel Is Nothing Then
                winProps.Q258_Garden_DoorModel.Answers.SetVisible(False, "Flat")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(79400, "Garden", "Door Model", "Flat", QAHistoryActions.VisibilityFiltered, "", winProps.oWindow)
                End If
            End If
        End If
        ' Besides the D backplate hide, this block is where brickmould filtering is reached, so
        ' R79395 runs only for series 5, 6 or 21 when called from here.
        If winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 6 OrElse winProps.iSeriesID = 21 Then
            'Filter Hardware Questions
            '=================================================
            'Hardware.Lock Type:Standard w/ "D" Backplate
            If Not winProps.Q20_Hardware_LockType Is Nothing Then
                winProps.Q20_Hardware_LockType.Answers.SetVisible(False, "Standard w/ ""D"" Backplate")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(79398, "Hardware", "Lock Type", "Standard w/ ""D"" Backplate", QAHistoryActions.VisibilityFiltered, "", winProps.oWindow)
                End If
            End If

            ' The call sits inside the series check and after the lock-type step, passing all four
            ' arguments unchanged. For a series 6 window, the brickmould hides happen after the
            ' other Frame, Garden and Hardware steps above.
            WindowQuestionFiltering_R79395(SourceWindow, wrapProps, winProps, wsProps)
        End If
    End Sub
    ''' <summary>
    ''' Hides three Brickmould or Nail Fin answers. Its own If True places no condition on them; any
    ''' series restriction comes from where it is called, and the call in R79390 is inside the
    ''' series 5, 6 or 21 block.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_R79395(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        If True Then
            'Filter Frame Questions
            '=================================================
            'Frame.Brickmould or Nail Fin:Contour PVC Capped Wood Brickmould 2"
            If Not winProps.Q94_Frame_BrickmouldorNailFin Is Nothing Then
                ' The trailing doubled quote closes with a literal inch mark, so the label ends in
                ' 2" and must be kept that way to name the same choice.
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "Contour PVC Capped Wood Brickmould 2""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(79394, "Frame", "Brickmould or Nail Fin", "Contour PVC Capped Wood Brickmould 2""", QAHistoryActions.VisibilityFiltered, "", winProps.oWindow)
                End If
            End If

            'Frame.Brickmould or Nail Fin:PVC Capped Wood Brickmould, 1 1/2"
            If Not winProps.Q94_Frame_BrickmouldorNailFin Is Nothing Then
                ' The second and third steps hide different labels on the same question; each does
                ' its own Nothing check and writes its own history entry under its own number.
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Capped Wood Brickmould, 1 1/2""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(79396, "Frame", "Brickmould or Nail Fin", "PVC Capped Wood Brickmould, 1 1/2""", QAHistoryActions.VisibilityFiltered, "", winProps.oWindow)
                End If
            End If

            'Frame.Brickmould or Nail Fin:PVC Capped Wood Brickmould, Ext Sill 2"
            If Not winProps.Q94_Frame_BrickmouldorNailFin Is Nothing Then
                ' The Ext Sill 2" choice is hidden alongside the 1 1/2" and Contour 2" choices, so
                ' none of the three brickmould labels named here stay visible for windows reaching
                ' this method.
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Capped Wood Brickmould, Ext Sill 2""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(79397, "Frame", "Brickmould or Nail Fin", "PVC Capped Wood Brickmould, Ext Sill 2""", QAHistoryActions.VisibilityFiltered, "", winProps.oWindow)
                End If
            End If
        End If

    End Sub

#End Region

End Class
