' Hides selected answer choices on window questions, one rule per method, working on the question
' objects held in the WindowInfo_WNF passed in. Each hide has its own null check on its question,
' so a window without that question skips both the hide and its history entry. After each hide,
' when ParadigmPlusAppConfig.CanViewQAScriptHistory is set, SharedLibrary.AddQAScriptHistory
' records a number, the category, the question caption, the choice text and a ModifyChoiceList
' action against winProps.oWindow. The methods only ever pass False to SetVisible, so nothing here
' makes a choice visible again.
Imports System.Math

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

#Region "R84574"
    <JitInPKCaching()>
    Private Sub WindowQuestionFiltering_R84574(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        ' The condition is the literal True, so this block runs on each call whatever the window's
        ' answers are.
        If True Then
            ' Each choice has its own null check, so a window without a Jamb Width question skips
            ' the hide and the history call alike.
            If (winProps.Q76_Frame_JambWidth IsNot Nothing) Then
                ' The choice is named by its display text, and the doubled quote puts a literal
                ' inch mark into the string.
                winProps.Q76_Frame_JambWidth.Answers.SetVisible(False, "6 5/8""")
                ' The history entry is written only after the hide, and only when the
                ' configuration flag allows it. The first argument is a fixed number that differs
                ' for each hidden choice.
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(84572, "Frame", "Jamb Width", "6 5/8""", SharedLibrary.QAHistoryActions.ModifyChoiceList, "", winProps.oWindow)
            End If
            If (winProps.Q76_Frame_JambWidth IsNot Nothing) Then
                winProps.Q76_Frame_JambWidth.Answers.SetVisible(False, "7 1/4"" (Standard Jamb Width - No Extension)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(84573, "Frame", "Jamb Width", "7 1/4"" (Standard Jamb Width - No Extension)", SharedLibrary.QAHistoryActions.ModifyChoiceList, "", winProps.oWindow)
            End If
        End If

        ' The answer must equal this exact literal text. Any other answer leaves the extension
        ' width choices as they were, because this method never sets them visible.
        If winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" Then
            ' This repeats the null-check pattern once per extension width. The five hides do not
            ' depend on each other, so their order affects only the order in which history entries
            ' are written.
            If (winProps.Q75_Frame_OtherJambExtensionWidth IsNot Nothing) Then
                winProps.Q75_Frame_OtherJambExtensionWidth.Answers.SetVisible(False, "8 1/4"" (Extended to Interior)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(84575, "Frame", "Other Jamb Extension Width", "8 1/4"" (Extended to Interior)", SharedLibrary.QAHistoryActions.ModifyChoiceList, "", winProps.oWindow)
            End If
            If (winProps.Q75_Frame_OtherJambExtensionWidth IsNot Nothing) Then
                winProps.Q75_Frame_OtherJambExtensionWidth.Answers.SetVisible(False, "8 3/4"" Extended to Interior")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(84576, "Frame", "Other Jamb Extension Width", "8 3/4"" Extended to Interior", SharedLibrary.QAHistoryActions.ModifyChoiceList, "", winProps.oWindow)
            End If
            If (winProps.Q75_Frame_OtherJambExtensionWidth IsNot Nothing) Then
                winProps.Q75_Frame_OtherJambExtensionWidth.Answers.SetVisible(False, "9 1/4"" (Extended to Interior)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(84577, "Frame", "Other Jamb Extension Width", "9 1/4"" (Extended to Interior)", SharedLibrary.QAHistoryActions.ModifyChoiceList, "", winProps.oWindow)
            End If
            If (winProps.Q75_Frame_OtherJambExtensionWidth IsNot Nothing) Then
                winProps.Q75_Frame_OtherJambExtensionWidth.Answers.SetVisible(False, "10"" (Extended to Interior)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(84579, "Frame", "Other Jamb Extension Width", "10"" (Extended to Interior)", SharedLibrary.QAHistoryActions.ModifyChoiceList, "", winProps.oWindow)
            End If
            If (winProps.Q75_Frame_OtherJambExtensionWidth IsNot Nothing) Then
                winProps.Q75_Frame_OtherJambExtensionWidth.Answers.SetVisible(False, "9 3/4"" (Extended to Interior)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(84578, "Frame", "Other Jamb Extension Width", "9 3/4"" (Extended to Interior)", SharedLibrary.QAHistoryActions.ModifyChoiceList, "", winProps.oWindow)
            End If
        End If
    End Sub
#End Region
#Region "R82602"
    <JitInPKCaching()>
    Private Sub WindowQuestionFiltering_R82602(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        ' The condition is again the literal True, so every hide below runs on each call.
        If True Then
            If (winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing) Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "Contour PVC Capped Wood Brickmould 2""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(82601, "Frame", "Brickmould or Nail Fin", "Contour PVC Capped Wood Brickmould 2""", SharedLibrary.QAHistoryActions.ModifyChoiceList, "", winProps.oWindow)
            End If
            If (winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing) Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Brickmould, Ext Sill 1 1/4""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(82603, "Frame", "Brickmould or Nail Fin", "PVC Brickmould, Ext Sill 1 1/4""", SharedLibrary.QAHistoryActions.ModifyChoiceList, "", winProps.oWindow)
            End If
            If (winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing) Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(82604, "Frame", "Brickmould or Nail Fin", "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""", SharedLibrary.QAHistoryActions.ModifyChoiceList, "", winProps.oWindow)
            End If
            If (winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing) Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(82605, "Frame", "Brickmould or Nail Fin", "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""", SharedLibrary.QAHistoryActions.ModifyChoiceList, "", winProps.oWindow)
            End If
            If (winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing) Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Capped Wood Brickmould, 1 1/2""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(82606, "Frame", "Brickmould or Nail Fin", "PVC Capped Wood Brickmould, 1 1/2""", SharedLibrary.QAHistoryActions.ModifyChoiceList, "", winProps.oWindow)
            End If
            If (winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing) Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Capped Wood Brickmould, Ext Sill 1 1/4""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(82607, "Frame", "Brickmould or Nail Fin", "PVC Capped Wood Brickmould, Ext Sill 1 1/4""", SharedLibrary.QAHistoryActions.ModifyChoiceList, "", winProps.oWindow)
            End If
            If (winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing) Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Capped Wood Brickmould, Ext Sill 2""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(82608, "Frame", "Brickmould or Nail Fin", "PVC Capped Wood Brickmould, Ext Sill 2""", SharedLibrary.QAHistoryActions.ModifyChoiceList, "", winProps.oWindow)
            End If
            ' This block switches to another question. If Q94 is absent but Q97 exists, this hide
            ' still happens, because each guard checks only its own question.
            If (winProps.Q97_Frame_InteriorFrameMaterial IsNot Nothing) Then
                winProps.Q97_Frame_InteriorFrameMaterial.Answers.SetVisible(False, "Wood Inside")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(82610, "Frame", "Interior Frame Material", "Wood Inside", SharedLibrary.QAHistoryActions.ModifyChoiceList, "", winProps.oWindow)
            End If
            ' The Base Color hide is logged under the Base Color category rather than Frame, so
            ' its history entry is grouped apart from the frame entries above it.
            If (winProps.Q319_BaseColor_BaseColor IsNot Nothing) Then
                winProps.Q319_BaseColor_BaseColor.Answers.SetVisible(False, "Cream White #137")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(82613, "Base Color", "Base Color", "Cream White #137", SharedLibrary.QAHistoryActions.ModifyChoiceList, "", winProps.oWindow)
            End If
        End If
    End Sub
#End Region

End Class
