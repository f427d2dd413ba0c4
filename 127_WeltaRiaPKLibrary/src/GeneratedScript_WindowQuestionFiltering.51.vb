' Holds rule routines that hide answers of window questions. R88548 and R88541 each test a chain
' of alternative conditions on product type, call width and height, base product type text and
' earlier answers. When any alternative holds, each calls its own group routine (R88542 or
' R66552), which hides five Garden door model answers. The routines share one cached
' custom-condition result on winProps: a "not set" flag plus a stored value, so later checks on
' the same winProps reuse it instead of calling CustomCondition again. R84381 hides one base jamb
' depth answer when the jamb width answer matches a given text, and R70941 hides a jamb answer in
' two frame questions with no condition.
Imports WeltaRia.DALLibrary
Imports WeltaRia.Exceptions
Imports WeltaRia.Interface
Imports WeltaRia.PKException
Imports System.Drawing

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

#Region "Begin Main Script"

    ''' <summary>
    ''' Works as one OR chain: `a` takes the first clause, and each later clause runs only while `a`
    ''' is still False, so the first clause that holds decides the result. For example,
    ''' PentAWingFixed with width 60 passes at once, because 60 is positive and is none of 59.25,
    ''' 70.25 or 58.375. With width 59.25 the first clause fails and the later clauses are tried.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub WindowQuestionFiltering_R88548(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)

        'Conditions entry
        Dim a As Boolean = (winProps.iPType = ProductTypes.PentAWingFixed AndAlso winProps.DV43_CallWidthValue <> 59.25 AndAlso winProps.DV43_CallWidthValue <> 70.25 AndAlso winProps.DV43_CallWidthValue > 0 AndAlso winProps.DV43_CallWidthValue <> 58.375)
        If Not a Then
            ' HalfARoundFixed passes for any positive width except 86 and 102.5. A width of 90
            ' passes, while 86, 0 or a negative width falls through to the next clause.
            a = (winProps.iPType = ProductTypes.HalfARoundFixed AndAlso winProps.DV43_CallWidthValue <> 86 AndAlso winProps.DV43_CallWidthValue <> 102.5 AndAlso winProps.DV43_CallWidthValue > 0)
        End If
        If Not a Then
            a = (winProps.iPType = ProductTypes.CircleFixed AndAlso winProps.DV43_CallWidthValue <> 138.0625 AndAlso winProps.DV43_CallWidthValue <> 116.0625 AndAlso winProps.DV43_CallWidthValue > 0)
        End If
        If Not a Then
            ' IsNullOrEmpty runs first, so IndexOf is never called on a null or empty base type.
            ' "Sliding" is found anywhere in the text, ignoring case, and the width must then be
            ' below -90, for example -100.
            a = (Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso winProps.DV43_CallWidthValue < -90)
        End If
        If Not a Then
            ' Same as the clause above, but it tests the call height instead of the width.
            a = (Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso winProps.DV45_CallHeightValue < -90)
        End If
        If Not a Then
            ' This clause does not look at product type. Any positive height other than 81, 79.5
            ' and 81.5 passes it, but only as a first step, because the shared custom condition
            ' must also hold.
            a = (winProps.DV45_CallHeightValue > 0 AndAlso winProps.DV45_CallHeightValue <> 81 AndAlso winProps.DV45_CallHeightValue <> 79.5 AndAlso winProps.DV45_CallHeightValue <> 81.5)
            If a Then
                ' Lazy cache: the custom condition is evaluated only when the flag says it has not
                ' been computed yet. Clearing the flag afterwards lets the next clause, and the
                ' other condition routine on the same winProps, reuse the stored result.
                If winProps.CFNotSet_IsAssociatedWithCommon Then
                    winProps.CF_IsAssociatedWithCommon = CustomCondition("IsAssociatedWithCommon", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsAssociatedWithCommon = False
                End If
                ' If the custom condition is False, `a` goes back to False and the chain continues
                ' with the next clause.
                a = winProps.CF_IsAssociatedWithCommon
            End If
        End If
        If Not a Then
            ' The TriATiltTransom width test excludes 32.8125, 38.3125, 44.8125 and 50.25 and
            ' requires a positive width. When it passes, the cached custom condition decides the
            ' result, as in the height clause.
            a = (winProps.iPType = ProductTypes.TriATiltTransom AndAlso winProps.DV43_CallWidthValue <> 32.8125 AndAlso winProps.DV43_CallWidthValue > 0 AndAlso winProps.DV43_CallWidthValue <> 38.3125 AndAlso winProps.DV43_CallWidthValue <> 44.8125 AndAlso winProps.DV43_CallWidthValue <> 50.25)
            If a Then
                If winProps.CFNotSet_IsAssociatedWithCommon Then
                    winProps.CF_IsAssociatedWithCommon = CustomCondition("IsAssociatedWithCommon", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsAssociatedWithCommon = False
                End If
                a = winProps.CF_IsAssociatedWithCommon
            End If
        End If
        If Not a Then
            ' Passes for TriATiltTransom whenever the internal-only options answer is anything
            ' other than exactly "Yes".
            a = (winProps.iPType = ProductTypes.TriATiltTransom AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes")
        End If
        If Not a Then
            a = (winProps.iPType = ProductTypes.TriATiltTransom AndAlso winProps.QV264_UnitType_SliderPanelSetsAnswer = "Exterior and Interior")
        End If
        If Not a Then
            ' The answer comparisons in these three clauses are exact, case-sensitive string
            ' matches on the operating panel text.
            a = (winProps.iPType = ProductTypes.HalfARoundFixed AndAlso winProps.DV43_CallWidthValue <> 102.5 AndAlso winProps.DV43_CallWidthValue > 0 AndAlso winProps.DV43_CallWidthValue <> 86 AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels")
        End If
        If Not a Then
            a = (winProps.iPType = ProductTypes.HalfARoundFixed AndAlso winProps.DV43_CallWidthValue <> 86 AndAlso winProps.DV43_CallWidthValue <> 102.5 AndAlso winProps.DV43_CallWidthValue > 0 AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)")
        End If
        If Not a Then
            a = (winProps.iPType = ProductTypes.HalfARoundFixed AndAlso winProps.DV43_CallWidthValue > 0 AndAlso winProps.DV43_CallWidthValue <> 86 AndAlso winProps.DV43_CallWidthValue <> 102.5 AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)")
        End If

        ' When no clause held, control falls through to the empty filters entry and nothing is
        ' hidden.
        If a Then

            ' Only the group routine does the hiding; returning right after it keeps the empty
            ' filters entry below from running.
            WindowQuestionFiltering_R88542(SourceWindow, wrapProps, winProps, wsProps)


            Exit Sub
        End If

        'Filters entry
    End Sub

    ''' <summary>
    ''' Hides five Door Model answers with no further condition. Each hide is guarded by its own
    ''' null check, because the question object may be absent on this window. SetVisible gets the
    ''' literal answer text, so it must match the answer as stored. A history entry is written only
    ''' when the application config allows viewing QA script history, and each entry has its own
    ''' numeric id.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub WindowQuestionFiltering_R88542(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)

        'Group filters

        If True Then

            If winProps.Q258_Garden_DoorModel IsNot Nothing Then
                winProps.Q258_Garden_DoorModel.Answers.SetVisible(False, "Eclispe")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(88543, "Garden", "Door Model", "Eclispe", QAHistoryActions.Made_Not_Visible, String.Empty, winProps.oWindow)
                End If
            End If

            If winProps.Q258_Garden_DoorModel IsNot Nothing Then
                winProps.Q258_Garden_DoorModel.Answers.SetVisible(False, "Deluxe")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(88547, "Garden", "Door Model", "Deluxe", QAHistoryActions.Made_Not_Visible, String.Empty, winProps.oWindow)
                End If
            End If

            If winProps.Q258_Garden_DoorModel IsNot Nothing Then
                winProps.Q258_Garden_DoorModel.Answers.SetVisible(False, "Extra")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(88544, "Garden", "Door Model", "Extra", QAHistoryActions.Made_Not_Visible, String.Empty, winProps.oWindow)
                End If
            End If

            If winProps.Q258_Garden_DoorModel IsNot Nothing Then
                winProps.Q258_Garden_DoorModel.Answers.SetVisible(False, "Pro")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(88545, "Garden", "Door Model", "Pro", QAHistoryActions.Made_Not_Visible, String.Empty, winProps.oWindow)
                End If
            End If

            If winProps.Q258_Garden_DoorModel IsNot Nothing Then
                winProps.Q258_Garden_DoorModel.Answers.SetVisible(False, "Select")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(88546, "Garden", "Door Model", "Select", QAHistoryActions.Made_Not_Visible, String.Empty, winProps.oWindow)
                End If
            End If


            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Has the same clause structure as R88548, but with different excluded sizes. For example, a
    ''' PentAWingFixed width of 59.25 fails the first clause in R88548 but passes here, because this
    ''' routine excludes 59.375, 70.375 and 58.5 instead.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub WindowQuestionFiltering_R88541(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)

        'Conditions entry
        Dim a As Boolean = (winProps.iPType = ProductTypes.PentAWingFixed AndAlso winProps.DV43_CallWidthValue <> 59.375 AndAlso winProps.DV43_CallWidthValue <> 70.375 AndAlso winProps.DV43_CallWidthValue > 0 AndAlso winProps.DV43_CallWidthValue <> 58.5)
        If Not a Then
            a = (winProps.iPType = ProductTypes.HalfARoundFixed AndAlso winProps.DV43_CallWidthValue > 0 AndAlso winProps.DV43_CallWidthValue <> 86.125 AndAlso winProps.DV43_CallWidthValue <> 102.625)
        End If
        If Not a Then
            a = (winProps.iPType = ProductTypes.CircleFixed AndAlso winProps.DV43_CallWidthValue > 0 AndAlso winProps.DV43_CallWidthValue <> 116.1875 AndAlso winProps.DV43_CallWidthValue <> 138.1875)
        End If
        If Not a Then
            a = (Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso winProps.DV43_CallWidthValue < -90)
        End If
        If Not a Then
            a = (Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso winProps.DV45_CallHeightValue < -90)
        End If
        If Not a Then
            ' Only heights 81.1875 and 79.1875 are excluded here, so a height of 81 passes this
            ' step although R88548 rejects it.
            a = (winProps.DV45_CallHeightValue > 0 AndAlso winProps.DV45_CallHeightValue <> 81.1875 AndAlso winProps.DV45_CallHeightValue <> 79.1875)
            If a Then
                ' Reads and writes the same cache fields as R88548, so when both routines run on
                ' one winProps, CustomCondition is called at most once.
                If winProps.CFNotSet_IsAssociatedWithCommon Then
                    winProps.CF_IsAssociatedWithCommon = CustomCondition("IsAssociatedWithCommon", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsAssociatedWithCommon = False
                End If
                a = winProps.CF_IsAssociatedWithCommon
            End If
        End If
        If Not a Then
            a = (winProps.iPType = ProductTypes.TriATiltTransom AndAlso winProps.DV43_CallWidthValue <> 32.8125 AndAlso winProps.DV43_CallWidthValue <> 50.25 AndAlso winProps.DV43_CallWidthValue <> 44.8125 AndAlso winProps.DV43_CallWidthValue > 0 AndAlso winProps.DV43_CallWidthValue <> 38.3125)
            If a Then
                If winProps.CFNotSet_IsAssociatedWithCommon Then
                    winProps.CF_IsAssociatedWithCommon = CustomCondition("IsAssociatedWithCommon", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsAssociatedWithCommon = False
                End If
                a = winProps.CF_IsAssociatedWithCommon
            End If
        End If
        If Not a Then
            a = (winProps.iPType = ProductTypes.TriATiltTransom AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes")
        End If
        If Not a Then
            a = (winProps.iPType = ProductTypes.TriATiltTransom AndAlso winProps.QV264_UnitType_SliderPanelSetsAnswer = "Exterior and Interior")
        End If
        If Not a Then
            a = (winProps.iPType = ProductTypes.HalfARoundFixed AndAlso winProps.DV43_CallWidthValue <> 86.125 AndAlso winProps.DV43_CallWidthValue > 0 AndAlso winProps.DV43_CallWidthValue <> 102.625 AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels")
        End If
        If Not a Then
            a = (winProps.iPType = ProductTypes.HalfARoundFixed AndAlso winProps.DV43_CallWidthValue <> 86.125 AndAlso winProps.DV43_CallWidthValue <> 102.625 AndAlso winProps.DV43_CallWidthValue > 0 AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)")
        End If
        If Not a Then
            a = (winProps.iPType = ProductTypes.HalfARoundFixed AndAlso winProps.DV43_CallWidthValue > 0 AndAlso winProps.DV43_CallWidthValue <> 102.625 AndAlso winProps.DV43_CallWidthValue <> 86.125 AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)")
        End If

        ' A match sends control to R66552 instead of R88542. Both routines hide the same five
        ' answers but log different history ids.
        If a Then

            WindowQuestionFiltering_R66552(SourceWindow, wrapProps, winProps, wsProps)


            Exit Sub
        End If

        'Filters entry
    End Sub

    ''' <summary>
    ''' Hides the same five Door Model answers as R88542, in a different order and with different
    ''' history ids. Each hide again depends only on the question being present.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub WindowQuestionFiltering_R66552(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)

        'Group filters

        If True Then

            If winProps.Q258_Garden_DoorModel IsNot Nothing Then
                winProps.Q258_Garden_DoorModel.Answers.SetVisible(False, "Eclispe")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(66554, "Garden", "Door Model", "Eclispe", QAHistoryActions.Made_Not_Visible, String.Empty, winProps.oWindow)
                End If
            End If

            If winProps.Q258_Garden_DoorModel IsNot Nothing Then
                winProps.Q258_Garden_DoorModel.Answers.SetVisible(False, "Extra")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(66555, "Garden", "Door Model", "Extra", QAHistoryActions.Made_Not_Visible, String.Empty, winProps.oWindow)
                End If
            End If

            If winProps.Q258_Garden_DoorModel IsNot Nothing Then
                winProps.Q258_Garden_DoorModel.Answers.SetVisible(False, "Pro")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(66556, "Garden", "Door Model", "Pro", QAHistoryActions.Made_Not_Visible, String.Empty, winProps.oWindow)
                End If
            End If

            If winProps.Q258_Garden_DoorModel IsNot Nothing Then
                winProps.Q258_Garden_DoorModel.Answers.SetVisible(False, "Deluxe")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(66553, "Garden", "Door Model", "Deluxe", QAHistoryActions.Made_Not_Visible, String.Empty, winProps.oWindow)
                End If
            End If

            If winProps.Q258_Garden_DoorModel IsNot Nothing Then
                winProps.Q258_Garden_DoorModel.Answers.SetVisible(False, "Select")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(59303, "Garden", "Door Model", "Select", QAHistoryActions.Made_Not_Visible, String.Empty, winProps.oWindow)
                End If
            End If


            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Runs its filter only when the jamb width answer exactly equals the "Other (Jamb Extension
    ''' Included)" text. Any other answer, including a different case, leaves Base Jamb Depth
    ''' unchanged.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub WindowQuestionFiltering_R84381(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)

        'Conditions entry
        If (winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") Then

            'Filters entry
            If winProps.Q79_Frame_BaseJambDepth IsNot Nothing Then
                ' The doubled quote inside the literal produces one inch-mark character, so the
                ' answer text compared is 6 5/8 followed by a quote.
                winProps.Q79_Frame_BaseJambDepth.Answers.SetVisible(False, "6 5/8""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(84380, "Frame", "Base Jamb Depth", "6 5/8""", QAHistoryActions.Made_Not_Visible, String.Empty, winProps.oWindow)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Has no condition: it always hides the 3 3/4" answer in both Jamb Width and Base Jamb Depth.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub WindowQuestionFiltering_R70941(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)

        'Group filters

        If True Then

            If winProps.Q76_Frame_JambWidth IsNot Nothing Then
                winProps.Q76_Frame_JambWidth.Answers.SetVisible(False, "3 3/4""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(70940, "Frame", "Jamb Width", "3 3/4""", QAHistoryActions.Made_Not_Visible, String.Empty, winProps.oWindow)
                End If
            End If

            ' This null check is separate from the one above, so a missing Jamb Width question
            ' does not stop Base Jamb Depth from being filtered.
            If winProps.Q79_Frame_BaseJambDepth IsNot Nothing Then
                winProps.Q79_Frame_BaseJambDepth.Answers.SetVisible(False, "3 3/4""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(70948, "Frame", "Base Jamb Depth", "3 3/4""", QAHistoryActions.Made_Not_Visible, String.Empty, winProps.oWindow)
                End If
            End If


            Exit Sub
        End If

    End Sub

#End Region

End Class
