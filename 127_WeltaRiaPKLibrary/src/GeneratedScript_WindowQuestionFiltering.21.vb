' Hides answer choices, and in one case a whole question, in a door-and-sidelite configuration
' form, based on the answers, frame dimensions and named custom conditions already held for one
' window. One rule method reads the current answer strings and measured values from the window's
' property object. For each rule whose condition holds, it changes visibility on the matching
' combo question, after first checking that the question object exists. Each visibility change is
' paired with a history entry, which is written only when the application configuration allows QA
' script history to be viewed. Custom conditions are evaluated at most once per property object
' through NotSet flags stored on it, so later rules, and any other code holding the same object,
' reuse the cached result.
Imports WeltaRia

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

    ''' <summary>
    ''' Applies one fixed sequence of visibility rules to a window's questions. Conditions come from
    ''' winProps answer strings compared with literal option text, from numeric dimension values and
    ''' from cached custom conditions. Actions go to winProps question objects. SourceWindow is used
    ''' only to build the parameter passed to CustomCondition. Visibility is changed in place, so
    ''' the combined effect depends on the order of the blocks below, and a later block can undo an
    ''' earlier one.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_S11(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        ' Both 'No Glass' and the placeholder 'Unanswered' hide the whole sidelite glass quantity
        ' question, not just one of its answers. Under VB string equality a Nothing answer
        ' compares equal to an empty string, so it matches neither literal and leaves the question
        ' as it is.
        If winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass" OrElse winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = "Unanswered" Then
            ' #46945 - If 0 Glass is selected; hide the glass quantity as it has to be 0. #
            If (winProps.Q159_SidelitePanel_SideliteGlassQuantity IsNot Nothing) Then
                winProps.Q159_SidelitePanel_SideliteGlassQuantity.Visible = False
                ' DirectCast requires the running instance to be a VSAPKLibrary and throws
                ' InvalidCastException otherwise. The flag only decides whether a history entry is
                ' written; the visibility change above has already happened either way.
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' The history call takes a numeric id (each rule in this method passes a
                    ' different one), the section, the question text, the affected answer, the
                    ' action and the window. The answer argument is left empty here because the
                    ' whole question was hidden rather than one answer.
                    SharedLibrary.AddQAScriptHistory(42569, "Sidelite Panel", "Sidelite Glass Quantity", "", SharedLibrary.QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
        End If

        ' Hides the door glass quantity '1' for three groups of glass size. The first is sizes
        ' starting with '7' other than '7 1/2 x 18 1/2', unless the slab is Oso Slab, Urbano or
        ' 5-Panel Linea. The second is sizes starting with '8' other than the two Round Top sizes
        ' and the Extended Arch, with the same slab exclusions. The third is '9 x 64', with no
        ' slab check. Example: '7 x 36' with a Flush slab hides '1', and '8 x 42 Round Top' keeps
        ' it. IsNullOrEmpty guards every StartsWith call so that a missing answer never calls a
        ' method on Nothing.
        If (String.IsNullOrEmpty(winProps.QV149_DoorPanel_GlassSizeAnswer) = False AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer.StartsWith("7", StringComparison.InvariantCultureIgnoreCase) _
            AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer <> "7 1/2 x 18 1/2" _
            AndAlso winProps.QV160_DoorPanel_SteelSlabStyleAnswer <> "Oso Slab" _
            AndAlso winProps.QV160_DoorPanel_SteelSlabStyleAnswer <> "Urbano" _
            AndAlso winProps.QV160_DoorPanel_SteelSlabStyleAnswer <> "5-Panel Linea") _
            OrElse (winProps.QV149_DoorPanel_GlassSizeAnswer <> "8 3/4 x 65 Extended Arch" _
            AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer <> "8 x 42 Round Top" _
            AndAlso (String.IsNullOrEmpty(winProps.QV149_DoorPanel_GlassSizeAnswer) = False AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer.StartsWith("8", StringComparison.InvariantCultureIgnoreCase)) _
            AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer <> "8 x 58 Round Top" _
            AndAlso winProps.QV160_DoorPanel_SteelSlabStyleAnswer <> "Oso Slab" _
            AndAlso winProps.QV160_DoorPanel_SteelSlabStyleAnswer <> "Urbano" _
            AndAlso winProps.QV160_DoorPanel_SteelSlabStyleAnswer <> "5-Panel Linea") _
            OrElse winProps.QV149_DoorPanel_GlassSizeAnswer = "9 x 64" Then
            ' Every action in this method is wrapped in a null check, because a question object on
            ' winProps may be Nothing. In that case both the visibility change and its history
            ' entry are skipped.
            If (winProps.Q158_DoorPanel_GlassQuantity IsNot Nothing) Then
                ' set visible to FALSE for '1' in combo '158_Glass Quantity'
                winProps.Q158_DoorPanel_GlassQuantity.Answers.SetVisible(False, "1")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' The answer text in the history entry matches the answer passed to
                    ' SetVisible, and the action matches the visibility direction, so each entry
                    ' reflects exactly what this block changed.
                    SharedLibrary.AddQAScriptHistory(39963, "Door Panel", "Glass Quantity", "1", SharedLibrary.QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
        End If

        ' Hides the door glass quantity '2' in any of these cases: the slab is one of the three
        ' styles excluded above; the glass size starts with neither '7' nor '8' and is not one of
        ' the five listed 12 x 12 and 22 x sizes; the size is one of the four listed 7 and 8
        ' special sizes; or the size contains 'Half Moon' in any letter case. Example: '9 x 64'
        ' starts with '9' and is not listed, so '2' is hidden. An empty or Nothing size passes
        ' both IsNullOrEmpty tests and every <> check, so it also hides '2'.
        If winProps.QV160_DoorPanel_SteelSlabStyleAnswer = "5-Panel Linea" _
            OrElse winProps.QV160_DoorPanel_SteelSlabStyleAnswer = "Oso Slab" _
            OrElse winProps.QV160_DoorPanel_SteelSlabStyleAnswer = "Urbano" _
            OrElse ((String.IsNullOrEmpty(winProps.QV149_DoorPanel_GlassSizeAnswer) OrElse winProps.QV149_DoorPanel_GlassSizeAnswer.StartsWith("8", StringComparison.InvariantCultureIgnoreCase) = False) _
            AndAlso (String.IsNullOrEmpty(winProps.QV149_DoorPanel_GlassSizeAnswer) OrElse winProps.QV149_DoorPanel_GlassSizeAnswer.StartsWith("7", StringComparison.InvariantCultureIgnoreCase) = False) _
            AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer <> "12 x 12" _
            AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer <> "22 x 17" _
            AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer <> "22 x 11" _
            AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer <> "22 x 10" _
            AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer <> "22 x 12") _
            OrElse winProps.QV149_DoorPanel_GlassSizeAnswer = "7 1/2 x 18 1/2" _
            OrElse winProps.QV149_DoorPanel_GlassSizeAnswer = "8 x 42 Round Top" _
            OrElse winProps.QV149_DoorPanel_GlassSizeAnswer = "8 x 58 Round Top" _
            OrElse winProps.QV149_DoorPanel_GlassSizeAnswer = "8 3/4 x 65 Extended Arch" _
            OrElse (String.IsNullOrEmpty(winProps.QV149_DoorPanel_GlassSizeAnswer) = False AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer.IndexOf("Half Moon", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
            If (winProps.Q158_DoorPanel_GlassQuantity IsNot Nothing) Then
                ' set visible to FALSE for '2' in combo '158_Glass Quantity'
                winProps.Q158_DoorPanel_GlassQuantity.Answers.SetVisible(False, "2")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(39989, "Door Panel", "Glass Quantity", "2", SharedLibrary.QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
        End If

        ' This is the only call in the method that makes an answer visible again. It re-shows '1'
        ' for a 5-Panel Linea slab. The first rule hides '1' on that slab only for a '9 x 64'
        ' size, so that is the case this block reverses. Moving it above that rule would leave '1'
        ' hidden in that case.
        If winProps.QV160_DoorPanel_SteelSlabStyleAnswer = "5-Panel Linea" Then
            If (winProps.Q158_DoorPanel_GlassQuantity IsNot Nothing) Then
                ' set visible to TRUE for '1' in combo '158_Glass Quantity'
                winProps.Q158_DoorPanel_GlassQuantity.Answers.SetVisible(True, "1")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(53548, "Door Panel", "Glass Quantity", "1", SharedLibrary.QAHistoryActions.SetVisible, "", winProps.oWindow)
                End If
            End If
        End If

        ' Door glass quantity '3' stays available only for the five sizes listed. Any other
        ' answer, including Unanswered, empty or Nothing, hides it.
        If winProps.QV149_DoorPanel_GlassSizeAnswer <> "22 x 17" _
            AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer <> "12 x 12" _
            AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer <> "22 x 10" _
            AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer <> "22 x 11" _
            AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer <> "22 x 12" Then
            If (winProps.Q158_DoorPanel_GlassQuantity IsNot Nothing) Then
                ' set visible to FALSE for '3' in combo '158_Glass Quantity'
                winProps.Q158_DoorPanel_GlassQuantity.Answers.SetVisible(False, "3")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(52698, "Door Panel", "Glass Quantity", "3", SharedLibrary.QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
        End If

        ' Uses the same test for '4' but drops '22 x 17' from the list. So a '22 x 17' size keeps
        ' '3' but loses '4'.
        If winProps.QV149_DoorPanel_GlassSizeAnswer <> "12 x 12" _
            AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer <> "22 x 10" _
            AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer <> "22 x 11" _
            AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer <> "22 x 12" Then
            If (winProps.Q158_DoorPanel_GlassQuantity IsNot Nothing) Then
                ' set visible to FALSE for '4' in combo '158_Glass Quantity'
                winProps.Q158_DoorPanel_GlassQuantity.Answers.SetVisible(False, "4")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(57081, "Door Panel", "Glass Quantity", "4", SharedLibrary.QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
        End If

        ' '5' is offered only when the door glass size is exactly '22 x 8 1/2'; every other size,
        ' including a missing one, hides it.
        If winProps.QV149_DoorPanel_GlassSizeAnswer <> "22 x 8 1/2" Then
            If (winProps.Q158_DoorPanel_GlassQuantity IsNot Nothing) Then
                ' set visible to FALSE for '5' in combo '158_Glass Quantity'
                winProps.Q158_DoorPanel_GlassQuantity.Answers.SetVisible(False, "5")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(66677, "Door Panel", "Glass Quantity", "5", SharedLibrary.QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
        End If

        ' Handles sidelite glass quantity '2' for frame widths below 20.375. It is hidden when the
        ' sidelite size starts with neither '7' nor '8', or when it is one of the five listed 7
        ' and 8 sizes. Below that width, '2' survives only for other sizes beginning with '7' or
        ' '8'. Example: width 18 with '7 x 52 3/8 Round Top' hides '2', while width 18 with a size
        ' such as '7 x 64' keeps it. A width of exactly 20.375 or more never triggers this block.
        If (winProps.DV95_FrameWidthValue < 20.375F _
            AndAlso (String.IsNullOrEmpty(winProps.QV65_SidelitePanel_SideliteGlassSizeAnswer) OrElse winProps.QV65_SidelitePanel_SideliteGlassSizeAnswer.StartsWith("7", StringComparison.InvariantCultureIgnoreCase) = False) _
            AndAlso (String.IsNullOrEmpty(winProps.QV65_SidelitePanel_SideliteGlassSizeAnswer) OrElse winProps.QV65_SidelitePanel_SideliteGlassSizeAnswer.StartsWith("8", StringComparison.InvariantCultureIgnoreCase) = False)) _
            OrElse (winProps.DV95_FrameWidthValue < 20.375F AndAlso winProps.QV65_SidelitePanel_SideliteGlassSizeAnswer = "7 x 52 3/8 Round Top") _
            OrElse (winProps.DV95_FrameWidthValue < 20.375F AndAlso winProps.QV65_SidelitePanel_SideliteGlassSizeAnswer = "7 1/2 x 18 1/2") _
            OrElse (winProps.DV95_FrameWidthValue < 20.375F AndAlso winProps.QV65_SidelitePanel_SideliteGlassSizeAnswer = "8 x 58 Round Top") _
            OrElse (winProps.DV95_FrameWidthValue < 20.375F AndAlso winProps.QV65_SidelitePanel_SideliteGlassSizeAnswer = "8 x 42 Round Top") _
            OrElse (winProps.DV95_FrameWidthValue < 20.375F AndAlso winProps.QV65_SidelitePanel_SideliteGlassSizeAnswer = "8 3/4 x 65 Extended Arch") Then
            If (winProps.Q159_SidelitePanel_SideliteGlassQuantity IsNot Nothing) Then
                ' set visible to FALSE for '2' in combo '159_Sidelite Glass Quantity'
                winProps.Q159_SidelitePanel_SideliteGlassQuantity.Answers.SetVisible(False, "2")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(39992, "Sidelite Panel", "Sidelite Glass Quantity", "2", SharedLibrary.QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
        End If

        ' Independently of width, '2' is also hidden when the sidelite size starts with none of
        ' '7', '8' or '9'; an empty or Nothing size counts as starting with none of them. Example:
        ' width 30 with '22 x 17' hides '2' here even though the width rule above did not apply.
        ' The two rules log under different ids, so both entries can appear for one window.
        If (String.IsNullOrEmpty(winProps.QV65_SidelitePanel_SideliteGlassSizeAnswer) OrElse winProps.QV65_SidelitePanel_SideliteGlassSizeAnswer.StartsWith("7", StringComparison.InvariantCultureIgnoreCase) = False) _
            AndAlso (String.IsNullOrEmpty(winProps.QV65_SidelitePanel_SideliteGlassSizeAnswer) OrElse winProps.QV65_SidelitePanel_SideliteGlassSizeAnswer.StartsWith("8", StringComparison.InvariantCultureIgnoreCase) = False) _
            AndAlso (String.IsNullOrEmpty(winProps.QV65_SidelitePanel_SideliteGlassSizeAnswer) OrElse winProps.QV65_SidelitePanel_SideliteGlassSizeAnswer.StartsWith("9", StringComparison.InvariantCultureIgnoreCase) = False) Then
            If (winProps.Q159_SidelitePanel_SideliteGlassQuantity IsNot Nothing) Then
                ' set visible to FALSE for '2' in combo '159_Sidelite Glass Quantity'
                winProps.Q159_SidelitePanel_SideliteGlassQuantity.Answers.SetVisible(False, "2")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(40151, "Sidelite Panel", "Sidelite Glass Quantity", "2", SharedLibrary.QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
        End If

        ' Sidelite quantity '3' follows the door '3' rule: it stays only for the five listed sizes
        ' and is hidden for every other answer.
        If winProps.QV65_SidelitePanel_SideliteGlassSizeAnswer <> "22 x 17" _
            AndAlso winProps.QV65_SidelitePanel_SideliteGlassSizeAnswer <> "12 x 12" _
            AndAlso winProps.QV65_SidelitePanel_SideliteGlassSizeAnswer <> "22 x 11" _
            AndAlso winProps.QV65_SidelitePanel_SideliteGlassSizeAnswer <> "22 x 10" _
            AndAlso winProps.QV65_SidelitePanel_SideliteGlassSizeAnswer <> "22 x 12" Then
            If (winProps.Q159_SidelitePanel_SideliteGlassQuantity IsNot Nothing) Then
                ' set visible to FALSE for '3' in combo '159_Sidelite Glass Quantity'
                winProps.Q159_SidelitePanel_SideliteGlassQuantity.Answers.SetVisible(False, "3")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(57082, "Sidelite Panel", "Sidelite Glass Quantity", "3", SharedLibrary.QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
        End If

        ' Sidelite quantity '4' follows the door '4' rule: a '22 x 17' sidelite size keeps '3' but
        ' loses '4'.
        If winProps.QV65_SidelitePanel_SideliteGlassSizeAnswer <> "12 x 12" _
            AndAlso winProps.QV65_SidelitePanel_SideliteGlassSizeAnswer <> "22 x 10" _
            AndAlso winProps.QV65_SidelitePanel_SideliteGlassSizeAnswer <> "22 x 11" _
            AndAlso winProps.QV65_SidelitePanel_SideliteGlassSizeAnswer <> "22 x 12" Then
            If (winProps.Q159_SidelitePanel_SideliteGlassQuantity IsNot Nothing) Then
                ' set visible to FALSE for '4' in combo '159_Sidelite Glass Quantity'
                winProps.Q159_SidelitePanel_SideliteGlassQuantity.Answers.SetVisible(False, "4")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(57083, "Sidelite Panel", "Sidelite Glass Quantity", "4", SharedLibrary.QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
        End If

        ' The condition is the constant True, so 'Primed' is hidden on the color question for
        ' every window in which that question object exists.
        If True Then
            If (winProps.Q162_ColorFinish_Color IsNot Nothing) Then
                ' set visible to FALSE for 'Primed' in combo '162_Color'
                winProps.Q162_ColorFinish_Color.Answers.SetVisible(False, "Primed")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(60362, "Color / Finish", "Color", "Primed", SharedLibrary.QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
        End If

        ' The edge cap answer is hidden when any of the three multipoint hardware answers is
        ' chosen, or when the color answer reads 'Primed'. Inside the literal, the doubled quote
        ' is VB's escape for one double-quote character.
        If winProps.QV163_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed" _
            OrElse winProps.QV163_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed (Active Only)" _
             OrElse winProps.QV163_Hardware_HardwareTypeAnswer = "MP Active / Dummy Handleset Semi-Active" _
             OrElse winProps.QV164_ColorFinish_ColorAnswer = "Primed" Then
            If (winProps.Q42_DoorPanel_EdgeCapand18lockblock IsNot Nothing) Then
                ' set visible to FALSE for 'Edge Cap and 18" lock block' in combo '42_Edge Cap and 18" lock block'
                winProps.Q42_DoorPanel_EdgeCapand18lockblock.Answers.SetVisible(False, "Edge Cap and 18"" lock block")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(33815, "Door Panel", "Edge Cap and 18"" lock block", "Edge Cap and 18"" lock block", SharedLibrary.QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
        End If

        ' Builds the condition for hiding 'Multipoint Lock Installed' as a chain of fallbacks.
        ' Each later test runs only while conditionMet is still False, so a custom condition is
        ' evaluated only when its branch is reached. The condition holds for any of the three call
        ' height answers, for a fiberglass slab that is not multipoint ready, for a 2-Panel Blank
        ' Top door or sidelite, or for the 4-Panel Blank Top, 6-Panel and 6-Panel Narrow styles
        ' when IsSlabCallWidth30 is true.
        Dim conditionMet As Boolean = winProps.DV46_CallHeightAnswer = "84""87.625" _
            OrElse winProps.DV46_CallHeightAnswer = "Custom Frame Height 84""-97" _
            OrElse winProps.DV46_CallHeightAnswer = "Custom Frame Height 84""-98"
        If Not conditionMet Then
            conditionMet = winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass"
            If conditionMet Then
                ' Lazy cache: while the NotSet flag on winProps is True, the first branch that
                ' needs the value calls CustomCondition once, stores the result and clears the
                ' flag. The two later fiberglass checks in this method then read the stored
                ' Boolean instead of evaluating it again.
                If winProps.CFNotSet_IsFiberglassSlabMultipointReady Then
                    winProps.CF_IsFiberglassSlabMultipointReady = CustomCondition("IsFiberglassSlabMultipointReady", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsFiberglassSlabMultipointReady = False
                End If
                ' The fiberglass branch is met only when the slab is not multipoint ready. A ready
                ' fiberglass slab leaves conditionMet False, so the style checks below still run.
                conditionMet = Not winProps.CF_IsFiberglassSlabMultipointReady
            End If
        End If
        If Not conditionMet Then
            conditionMet = winProps.QV160_DoorPanel_SteelSlabStyleAnswer = "2-Panel Blank Top" _
                OrElse winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "2-Panel Blank Top"
        End If
        If Not conditionMet Then
            conditionMet = winProps.QV160_DoorPanel_SteelSlabStyleAnswer = "4-Panel Blank Top"
            If conditionMet Then
                If winProps.CFNotSet_IsSlabCallWidth30 Then
                    ' The slab style can equal only one of the three style literals. So in one
                    ' call at most one of these branches evaluates IsSlabCallWidth30, and the
                    ' cached result stays on winProps for any later reader.
                    winProps.CF_IsSlabCallWidth30 = CustomCondition("IsSlabCallWidth30", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsSlabCallWidth30 = False
                End If
                conditionMet = winProps.CF_IsSlabCallWidth30
            End If
        End If
        If Not conditionMet Then
            ' Example: with no matching call height, a slab material other than Fiberglass and the
            ' style '6-Panel', the lock is hidden when IsSlabCallWidth30 is true and stays offered
            ' when it is false.
            conditionMet = winProps.QV160_DoorPanel_SteelSlabStyleAnswer = "6-Panel"
            If conditionMet Then
                If winProps.CFNotSet_IsSlabCallWidth30 Then
                    winProps.CF_IsSlabCallWidth30 = CustomCondition("IsSlabCallWidth30", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsSlabCallWidth30 = False
                End If
                conditionMet = winProps.CF_IsSlabCallWidth30
            End If
        End If
        If Not conditionMet Then
            conditionMet = winProps.QV160_DoorPanel_SteelSlabStyleAnswer = "6-Panel Narrow"
            If conditionMet Then
                If winProps.CFNotSet_IsSlabCallWidth30 Then
                    winProps.CF_IsSlabCallWidth30 = CustomCondition("IsSlabCallWidth30", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsSlabCallWidth30 = False
                End If
                conditionMet = winProps.CF_IsSlabCallWidth30
            End If
        End If
        ' conditionMet is reassigned at the start of each of the next rules, so nothing from this
        ' rule carries over into them.
        If conditionMet Then
            If (winProps.Q163_Hardware_HardwareType IsNot Nothing) Then
                ' set visible to FALSE for 'Multipoint Lock Installed' in combo '163_Hardware Type'
                winProps.Q163_Hardware_HardwareType.Answers.SetVisible(False, "Multipoint Lock Installed")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(34179, "Hardware", "Hardware Type", "Multipoint Lock Installed", SharedLibrary.QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
        End If

        ' Hides 'Multipoint Lock Installed (Active Only)' using only the call height and
        ' fiberglass tests, without the slab style fallbacks above. It reuses the cached
        ' fiberglass result if an earlier branch already computed it.
        conditionMet = winProps.DV46_CallHeightAnswer = "Custom Frame Height 84""-97" _
            OrElse winProps.DV46_CallHeightAnswer = "84""87.625" _
            OrElse winProps.DV46_CallHeightAnswer = "Custom Frame Height 84""-98"
        If Not conditionMet Then
            conditionMet = winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass"
            If conditionMet Then
                If winProps.CFNotSet_IsFiberglassSlabMultipointReady Then
                    winProps.CF_IsFiberglassSlabMultipointReady = CustomCondition("IsFiberglassSlabMultipointReady", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsFiberglassSlabMultipointReady = False
                End If
                conditionMet = Not winProps.CF_IsFiberglassSlabMultipointReady
            End If
        End If
        If conditionMet Then
            If (winProps.Q163_Hardware_HardwareType IsNot Nothing) Then
                ' set visible to FALSE for 'Multipoint Lock Installed (Active Only)' in combo '163_Hardware Type'
                winProps.Q163_Hardware_HardwareType.Answers.SetVisible(False, "Multipoint Lock Installed (Active Only)")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(34215, "Hardware", "Hardware Type", "Multipoint Lock Installed (Active Only)", SharedLibrary.QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
        End If

        ' Hides 'MP Active / Dummy Handleset Semi-Active' using the same height and fiberglass
        ' tests, plus a 2-Panel Planked Camber Top style on either the door or the sidelite.
        conditionMet = winProps.DV46_CallHeightAnswer = "Custom Frame Height 84""-97" _
            OrElse winProps.DV46_CallHeightAnswer = "84""87.625" _
            OrElse winProps.DV46_CallHeightAnswer = "Custom Frame Height 84""-98"
        If Not conditionMet Then
            conditionMet = winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass"
            If conditionMet Then
                If winProps.CFNotSet_IsFiberglassSlabMultipointReady Then
                    winProps.CF_IsFiberglassSlabMultipointReady = CustomCondition("IsFiberglassSlabMultipointReady", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsFiberglassSlabMultipointReady = False
                End If
                conditionMet = Not winProps.CF_IsFiberglassSlabMultipointReady
            End If
        End If
        If Not conditionMet Then
            conditionMet = winProps.QV160_DoorPanel_SteelSlabStyleAnswer = "2-Panel Planked Camber Top" _
                OrElse winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "2-Panel Planked Camber Top"
        End If
        If conditionMet Then
            If (winProps.Q163_Hardware_HardwareType IsNot Nothing) Then
                ' set visible to FALSE for 'MP Active / Dummy Handleset Semi-Active' in combo '163_Hardware Type'
                winProps.Q163_Hardware_HardwareType.Answers.SetVisible(False, "MP Active / Dummy Handleset Semi-Active")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(34209, "Hardware", "Hardware Type", "MP Active / Dummy Handleset Semi-Active", SharedLibrary.QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
        End If

        ' When the edge cap answer is chosen, 'Primed' is hidden on the color question and logged
        ' under this rule's own id.
        If winProps.QV166_DoorPanel_EdgeCapand18lockblockAnswer = "Edge Cap and 18"" lock block" Then
            If (winProps.Q162_ColorFinish_Color IsNot Nothing) Then
                ' set visible to FALSE for 'Primed' in combo '162_Color'
                winProps.Q162_ColorFinish_Color.Answers.SetVisible(False, "Primed")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(33818, "Color / Finish", "Color", "Primed", SharedLibrary.QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
        End If

        ' In VB, AndAlso binds tighter than OrElse. So this reads as (frame height above 82.625
        ' and a slab style answered) or (a slab style answered that is not Flush, 6-Panel, 3-Panel
        ' Scroll Top or 4-Panel Blank Top). Example: height 84 with Flush meets it. Height 80 with
        ' Flush does not, and falls through to the call width checks below.
        conditionMet = winProps.DV16_FrameHeightValue > 82.625F _
            AndAlso winProps.QV160_DoorPanel_SteelSlabStyleAnswer <> "Unanswered" _
            OrElse (winProps.QV160_DoorPanel_SteelSlabStyleAnswer <> "Flush" _
            AndAlso winProps.QV160_DoorPanel_SteelSlabStyleAnswer <> "6-Panel" _
            AndAlso winProps.QV160_DoorPanel_SteelSlabStyleAnswer <> "3-Panel Scroll Top" _
            AndAlso winProps.QV160_DoorPanel_SteelSlabStyleAnswer <> "Unanswered" _
            AndAlso winProps.QV160_DoorPanel_SteelSlabStyleAnswer <> "4-Panel Blank Top")
        ' Fallback for answered slab styles: it is met only when the slab is none of call width
        ' 32, 34 or 36. Each check runs only while the previous negation left conditionMet True,
        ' so a slab of width 32 never evaluates the 34 or 36 conditions. Example: height 80,
        ' Flush, IsSlabCallWidth32 true gives False, so this rule does not hide 'Primed'; with all
        ' three false, 'Primed' is hidden. An 'Unanswered' style makes every part False.
        If Not conditionMet Then
            conditionMet = winProps.QV160_DoorPanel_SteelSlabStyleAnswer <> "Unanswered"
            If conditionMet Then
                If winProps.CFNotSet_IsSlabCallWidth32 Then
                    winProps.CF_IsSlabCallWidth32 = CustomCondition("IsSlabCallWidth32", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsSlabCallWidth32 = False
                End If
                conditionMet = Not winProps.CF_IsSlabCallWidth32
            End If
            If conditionMet Then
                If winProps.CFNotSet_IsSlabCallWidth34 Then
                    winProps.CF_IsSlabCallWidth34 = CustomCondition("IsSlabCallWidth34", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsSlabCallWidth34 = False
                End If
                conditionMet = Not winProps.CF_IsSlabCallWidth34
            End If
            If conditionMet Then
                If winProps.CFNotSet_IsSlabCallWidth36 Then
                    winProps.CF_IsSlabCallWidth36 = CustomCondition("IsSlabCallWidth36", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsSlabCallWidth36 = False
                End If
                conditionMet = Not winProps.CF_IsSlabCallWidth36
            End If
        End If
        If conditionMet Then
            If (winProps.Q162_ColorFinish_Color IsNot Nothing) Then
                ' set visible to FALSE for 'Primed' in combo '162_Color'
                winProps.Q162_ColorFinish_Color.Answers.SetVisible(False, "Primed")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(33817, "Color / Finish", "Color", "Primed", SharedLibrary.QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
        End If

        ' Frames shorter than 75.625 lose eight steel slab styles in this block, each with its own
        ' null check and history id. The test is a strict less-than, so a height of exactly 75.625
        ' keeps all eight.
        If (winProps.DV16_FrameHeightValue < 75.625F) Then
            If (winProps.Q160_DoorPanel_SteelSlabStyle IsNot Nothing) Then
                ' set visible to FALSE for '2-Panel 36 XE Slab' in combo '160_Steel Slab Style'
                winProps.Q160_DoorPanel_SteelSlabStyle.Answers.SetVisible(False, "2-Panel 36 XE Slab")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(33823, "Door Panel", "Steel Slab Style", "2-Panel 36 XE Slab", SharedLibrary.QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If

            If (winProps.Q160_DoorPanel_SteelSlabStyle IsNot Nothing) Then
                ' set visible to FALSE for '2-Panel 48 XE Slab' in combo '160_Steel Slab Style'
                winProps.Q160_DoorPanel_SteelSlabStyle.Answers.SetVisible(False, "2-Panel 48 XE Slab")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(33827, "Door Panel", "Steel Slab Style", "2-Panel 48 XE Slab", SharedLibrary.QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If

            If (winProps.Q160_DoorPanel_SteelSlabStyle IsNot Nothing) Then
                ' set visible to FALSE for '2-Panel Blank Top' in combo '160_Steel Slab Style'
                winProps.Q160_DoorPanel_SteelSlabStyle.Answers.SetVisible(False, "2-Panel Blank Top")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(33867, "Door Panel", "Steel Slab Style", "2-Panel Blank Top", SharedLibrary.QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If

            If (winProps.Q160_DoorPanel_SteelSlabStyle IsNot Nothing) Then
                ' set visible to FALSE for '95 in 2PBT' in combo '160_Steel Slab Style'
                winProps.Q160_DoorPanel_SteelSlabStyle.Answers.SetVisible(False, "95 in 2PBT")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(57136, "Door Panel", "Steel Slab Style", "95 in 2PBT", SharedLibrary.QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If

            If (winProps.Q160_DoorPanel_SteelSlabStyle IsNot Nothing) Then
                ' set visible to FALSE for '2-Panel Camber Top' in combo '160_Steel Slab Style'
                winProps.Q160_DoorPanel_SteelSlabStyle.Answers.SetVisible(False, "2-Panel Camber Top")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(33831, "Door Panel", "Steel Slab Style", "2-Panel Camber Top", SharedLibrary.QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If

            If (winProps.Q160_DoorPanel_SteelSlabStyle IsNot Nothing) Then
                ' set visible to FALSE for '2-Panel Planked Camber Top' in combo '160_Steel Slab Style'
                winProps.Q160_DoorPanel_SteelSlabStyle.Answers.SetVisible(False, "2-Panel Planked Camber Top")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(33835, "Door Panel", "Steel Slab Style", "2-Panel Planked Camber Top", SharedLibrary.QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If

            If (winProps.Q160_DoorPanel_SteelSlabStyle IsNot Nothing) Then
                ' set visible to FALSE for '3-Panel Scroll Top' in combo '160_Steel Slab Style'
                winProps.Q160_DoorPanel_SteelSlabStyle.Answers.SetVisible(False, "3-Panel Scroll Top")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(33839, "Door Panel", "Steel Slab Style", "3-Panel Scroll Top", SharedLibrary.QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If

            If (winProps.Q160_DoorPanel_SteelSlabStyle IsNot Nothing) Then
                ' set visible to FALSE for '3-Panel XE Slab' in combo '160_Steel Slab Style'
                winProps.Q160_DoorPanel_SteelSlabStyle.Answers.SetVisible(False, "3-Panel XE Slab")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(33843, "Door Panel", "Steel Slab Style", "3-Panel XE Slab", SharedLibrary.QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
        End If

        ' A separate, higher threshold of 76.625 applies to 4-Panel Blank Top, 6-Panel Narrow and
        ' 5-Panel Linea. Example: a 76.0 frame keeps the styles hidden under the 75.625 rules but
        ' loses these three.
        If (winProps.DV16_FrameHeightValue < 76.625F) Then
            If (winProps.Q160_DoorPanel_SteelSlabStyle IsNot Nothing) Then
                ' set visible to FALSE for '4-Panel Blank Top' in combo '160_Steel Slab Style'
                winProps.Q160_DoorPanel_SteelSlabStyle.Answers.SetVisible(False, "4-Panel Blank Top")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(33847, "Door Panel", "Steel Slab Style", "4-Panel Blank Top", SharedLibrary.QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
        End If

        ' Unconditional: '4-Panel New England' is hidden whenever the slab style question exists.
        If True Then
            If (winProps.Q160_DoorPanel_SteelSlabStyle IsNot Nothing) Then
                ' set visible to FALSE for '4-Panel New England' in combo '160_Steel Slab Style'
                winProps.Q160_DoorPanel_SteelSlabStyle.Answers.SetVisible(False, "4-Panel New England")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(33851, "Door Panel", "Steel Slab Style", "4-Panel New England", SharedLibrary.QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
        End If

        If (winProps.DV16_FrameHeightValue < 76.625F) Then
            If (winProps.Q160_DoorPanel_SteelSlabStyle IsNot Nothing) Then
                ' set visible to FALSE for '6-Panel Narrow' in combo '160_Steel Slab Style'
                winProps.Q160_DoorPanel_SteelSlabStyle.Answers.SetVisible(False, "6-Panel Narrow")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(33855, "Door Panel", "Steel Slab Style", "6-Panel Narrow", SharedLibrary.QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
        End If

        ' '9-Panel' follows the 75.625 frame threshold, and is also hidden at any frame height
        ' when the panel height value is below 74.
        If winProps.DV16_FrameHeightValue < 75.625F _
            OrElse (winProps.DV62_PanelHeightValue < 74) Then
            If (winProps.Q160_DoorPanel_SteelSlabStyle IsNot Nothing) Then
                ' set visible to FALSE for '9-Panel' in combo '160_Steel Slab Style'
                winProps.Q160_DoorPanel_SteelSlabStyle.Answers.SetVisible(False, "9-Panel")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(33879, "Door Panel", "Steel Slab Style", "9-Panel", SharedLibrary.QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
        End If

        ' '6-Panel' is hidden for frames below 75.625, or when the call width and call height
        ' values are both negative; a single negative value does not trigger it.
        If winProps.DV16_FrameHeightValue < 75.625F _
            OrElse (winProps.DV43_CallWidthValue < 0 AndAlso winProps.DV45_CallHeightValue < 0) Then
            If (winProps.Q160_DoorPanel_SteelSlabStyle IsNot Nothing) Then
                ' set visible to FALSE for '6-Panel' in combo '160_Steel Slab Style'
                winProps.Q160_DoorPanel_SteelSlabStyle.Answers.SetVisible(False, "6-Panel")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(33861, "Door Panel", "Steel Slab Style", "6-Panel", SharedLibrary.QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
        End If

        ' '8-Panel Parliament' uses the lower 75.625 threshold, like the eight styles in the first
        ' height block.
        If (winProps.DV16_FrameHeightValue < 75.625F) Then
            If (winProps.Q160_DoorPanel_SteelSlabStyle IsNot Nothing) Then
                ' set visible to FALSE for '8-Panel Parliament' in combo '160_Steel Slab Style'
                winProps.Q160_DoorPanel_SteelSlabStyle.Answers.SetVisible(False, "8-Panel Parliament")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(33873, "Door Panel", "Steel Slab Style", "8-Panel Parliament", SharedLibrary.QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
        End If

        ' '5-Panel Linea' uses the 76.625 threshold. Hiding it here does not affect the glass
        ' quantity rules above, because those read the stored answer string, not the option's
        ' visibility.
        If (winProps.DV16_FrameHeightValue < 76.625F) Then
            If (winProps.Q160_DoorPanel_SteelSlabStyle IsNot Nothing) Then
                ' set visible to FALSE for '5-Panel Linea' in combo '160_Steel Slab Style'
                winProps.Q160_DoorPanel_SteelSlabStyle.Answers.SetVisible(False, "5-Panel Linea")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(33819, "Door Panel", "Steel Slab Style", "5-Panel Linea", SharedLibrary.QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
        End If

        ' The last block hides four more styles below 75.625, including Oso Slab and Urbano. The
        ' glass quantity rules above have already read the stored slab answer, so hiding these
        ' options now does not change any decision already made in this call.
        If (winProps.DV16_FrameHeightValue < 75.625F) Then
            If (winProps.Q160_DoorPanel_SteelSlabStyle IsNot Nothing) Then
                ' set visible to FALSE for 'Mundo Slab' in combo '160_Steel Slab Style'
                winProps.Q160_DoorPanel_SteelSlabStyle.Answers.SetVisible(False, "Mundo Slab")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(57132, "Door Panel", "Steel Slab Style", "Mundo Slab", SharedLibrary.QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If

            If (winProps.Q160_DoorPanel_SteelSlabStyle IsNot Nothing) Then
                ' set visible to FALSE for 'Oso Slab' in combo '160_Steel Slab Style'
                winProps.Q160_DoorPanel_SteelSlabStyle.Answers.SetVisible(False, "Oso Slab")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(57133, "Door Panel", "Steel Slab Style", "Oso Slab", SharedLibrary.QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If

            If (winProps.Q160_DoorPanel_SteelSlabStyle IsNot Nothing) Then
                ' set visible to FALSE for 'Urbano' in combo '160_Steel Slab Style'
                winProps.Q160_DoorPanel_SteelSlabStyle.Answers.SetVisible(False, "Urbano")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(57134, "Door Panel", "Steel Slab Style", "Urbano", SharedLibrary.QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If

            If (winProps.Q160_DoorPanel_SteelSlabStyle IsNot Nothing) Then
                ' set visible to FALSE for 'Crafstman Slab' in combo '160_Steel Slab Style'
                winProps.Q160_DoorPanel_SteelSlabStyle.Answers.SetVisible(False, "Crafstman Slab")
                If DirectCast(Me, VSAPKLibrary).ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(57135, "Door Panel", "Steel Slab Style", "Crafstman Slab", SharedLibrary.QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
        End If

    End Sub 'WindowQuestionFiltering_S11

End Class
