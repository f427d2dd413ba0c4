' Applies one set of visibility rules to a window's configuration questions, driven by earlier
' answers such as slab material, product type and fiberglass door manufacturer. The single method
' reads answer strings from the window's property bag (winProps) and shows, hides or unlocks whole
' questions or single answer choices. Some rules depend on costly named custom conditions. Their
' results are cached on winProps behind "CFNotSet" flags, so each one is evaluated at most once
' per property bag, and only by the first guard whose test passes. Steps run top to bottom, and a
' later SetVisible on the same answer overrides an earlier one, so the order of the blocks decides
' the final state.
Imports WeltaRia.Interface
Imports WeltaRia.PartsKeeper10
Imports WeltaRia.CommonLibrary

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

#Region "Filter_WindowQuestionFiltering"

 ''' <summary>
 ''' Runs the filter rules for one window. The answer strings it compares (for example "Unanswered")
 ''' must already be filled in on winProps. When ParadigmPlusAppConfig.CanViewQAScriptHistory is on,
 ''' each visibility change is also written to the QA script history with its numeric rule ID,
 ''' section, question, answer, action and the window. That logging does not feed back into the
 ''' filtering. Only winProps and SourceWindow are read in this body.
 ''' </summary>
 <JitInPKCaching()> _
Private Sub WindowQuestionFiltering_R76037(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        ' For a fiberglass slab, first show and unlock the manufacturer question and show the full
        ' list of texture and manufacturer choices. The blocks further down then hide the choices
        ' that don't fit the chosen manufacturer or slab size. If this block ran after them,
        ' hidden choices would come back.
        If (winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass") Then
            ' Each question object can be Nothing when that question isn't on this window, so
            ' every change is guarded by its own null check. Without it, a missing question would
            ' throw.
            If (winProps.Q29_UnitType_FiberglassDoorManufacturer IsNot Nothing) Then
                winProps.Q29_UnitType_FiberglassDoorManufacturer.Visible = True
                ' Unlocking as well as showing lets the user change the manufacturer answer, which
                ' the texture rules below read.
                winProps.Q29_UnitType_FiberglassDoorManufacturer.Locked = false
                ' History entries are logging only. Turning the flag off skips the logging but
                ' leaves every visibility change in place.
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76036, "Unit Type", "Fiberglass Door Manufacturer", "", SharedLibrary.QAHistoryActions.Enable, "", winProps.oWindow)
                End If
            End If
            ' The texture question is null-checked again in each repeated block, one per answer,
            ' so each block can be moved or removed without affecting the others.
            If (winProps.Q30_UnitType_FiberglassDoorTexture IsNot Nothing) Then
                winProps.Q30_UnitType_FiberglassDoorTexture.Answers.SetVisible(true, "Cherry")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76059, "Unit Type", "Fiberglass Door Texture", "Cherry", SharedLibrary.QAHistoryActions.Enable, "", winProps.oWindow)
                End If
            End If
            If (winProps.Q30_UnitType_FiberglassDoorTexture IsNot Nothing) Then
                winProps.Q30_UnitType_FiberglassDoorTexture.Answers.SetVisible(true, "Contemporary Cherry")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76057, "Unit Type", "Fiberglass Door Texture", "Contemporary Cherry", SharedLibrary.QAHistoryActions.Enable, "", winProps.oWindow)
                End If
            End If
            If (winProps.Q30_UnitType_FiberglassDoorTexture IsNot Nothing) Then
                winProps.Q30_UnitType_FiberglassDoorTexture.Answers.SetVisible(true, "Contemporary Stainless Steel")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76060, "Unit Type", "Fiberglass Door Texture", "Contemporary Stainless Steel", SharedLibrary.QAHistoryActions.Enable, "", winProps.oWindow)
                End If
            End If
            If (winProps.Q30_UnitType_FiberglassDoorTexture IsNot Nothing) Then
                winProps.Q30_UnitType_FiberglassDoorTexture.Answers.SetVisible(true, "Fir")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76061, "Unit Type", "Fiberglass Door Texture", "Fir", SharedLibrary.QAHistoryActions.Enable, "", winProps.oWindow)
                End If
            End If
            If (winProps.Q30_UnitType_FiberglassDoorTexture IsNot Nothing) Then
                winProps.Q30_UnitType_FiberglassDoorTexture.Answers.SetVisible(true, "Rustic Cherry")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76062, "Unit Type", "Fiberglass Door Texture", "Rustic Cherry", SharedLibrary.QAHistoryActions.Enable, "", winProps.oWindow)
                End If
            End If
            If (winProps.Q30_UnitType_FiberglassDoorTexture IsNot Nothing) Then
                winProps.Q30_UnitType_FiberglassDoorTexture.Answers.SetVisible(true, "Rustic Knotty Adler")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76063, "Unit Type", "Fiberglass Door Texture", "Rustic Knotty Adler", SharedLibrary.QAHistoryActions.Enable, "", winProps.oWindow)
                End If
            End If
            If (winProps.Q30_UnitType_FiberglassDoorTexture IsNot Nothing) Then
                winProps.Q30_UnitType_FiberglassDoorTexture.Answers.SetVisible(true, "Traditionnal Cherry")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76064, "Unit Type", "Fiberglass Door Texture", "Traditionnal Cherry", SharedLibrary.QAHistoryActions.Enable, "", winProps.oWindow)
                End If
            End If
            If (winProps.Q30_UnitType_FiberglassDoorTexture IsNot Nothing) Then
                winProps.Q30_UnitType_FiberglassDoorTexture.Answers.SetVisible(true, "Traditionnal Oak")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76065, "Unit Type", "Fiberglass Door Texture", "Traditionnal Oak", SharedLibrary.QAHistoryActions.Enable, "", winProps.oWindow)
                End If
            End If
            If (winProps.Q30_UnitType_FiberglassDoorTexture IsNot Nothing) Then
                winProps.Q30_UnitType_FiberglassDoorTexture.Answers.SetVisible(true, "Traditionnal Mahogany")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76066, "Unit Type", "Fiberglass Door Texture", "Traditionnal Mahogany", SharedLibrary.QAHistoryActions.Enable, "", winProps.oWindow)
                End If
            End If
            ' The Door Panel and Sidelite Panel manufacturer questions get the "MasterGrain"
            ' choice shown here. Nothing below hides it again.
            If (winProps.Q26_DoorPanel_FiberglassSlabManufacturer IsNot Nothing) Then
                winProps.Q26_DoorPanel_FiberglassSlabManufacturer.Answers.SetVisible(true, "MasterGrain")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76067, "Door Panel", "Fiberglass Slab Manufacturer", "MasterGrain", SharedLibrary.QAHistoryActions.Enable, "", winProps.oWindow)
                End If
            End If
            If (winProps.Q24_SidelitePanel_FiberglassSideliteManufacturer IsNot Nothing) Then
                winProps.Q24_SidelitePanel_FiberglassSideliteManufacturer.Answers.SetVisible(true, "MasterGrain")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76068, "Sidelite Panel", "Fiberglass Sidelite Manufacturer", "MasterGrain", SharedLibrary.QAHistoryActions.Enable, "", winProps.oWindow)
                End If
            End If
        End If
        ' The cached IsFiberglassSlabSizeAvailable condition is computed only for a door whose
        ' manufacturer answer is "MasterGrain". The two blocks that read it test the same pair
        ' first, so they never read the flag when this guard was skipped.
        If ((winProps.iPType = ProductTypes.Door) _
                    AndAlso (winProps.QV29_UnitType_FiberglassDoorManufacturerAnswer = "MasterGrain")) Then
            If winProps.CFNotSet_IsFiberglassSlabSizeAvailable Then
                ' CustomCondition is given a new parameter object wrapping SourceWindow each time.
                ' Clearing the NotSet flag right after storing the result is what keeps the
                ' repeated guard further down from evaluating the condition a second time.
                winProps.CF_IsFiberglassSlabSizeAvailable = Me.CustomCondition("IsFiberglassSlabSizeAvailable", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsFiberglassSlabSizeAvailable = False
            End If
        End If
        ' For a MasterGrain door when the slab size is not available, the "Steel Sidelite" choice
        ' is hidden from the direct set sidelite options.
        If ((winProps.iPType = ProductTypes.Door) _
                    AndAlso (winProps.QV29_UnitType_FiberglassDoorManufacturerAnswer = "MasterGrain") _
                    AndAlso Not winProps.CF_IsFiberglassSlabSizeAvailable) Then
            If (winProps.Q34_UnitType_DirectSetSideliteOptions IsNot Nothing) Then
                winProps.Q34_UnitType_DirectSetSideliteOptions.Answers.SetVisible(false, "Steel Sidelite")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76806, "Unit Type", "Direct Set Sidelite Options", "Steel Sidelite", SharedLibrary.QAHistoryActions.Disable, "", winProps.oWindow)
                End If
            End If
        End If
        ' This repeats the guard above. Because the NotSet flag was cleared there, it only
        ' evaluates the condition if winProps arrived with the flag still set and this path had
        ' not already run.
        If ((winProps.iPType = ProductTypes.Door) _
                    AndAlso (winProps.QV29_UnitType_FiberglassDoorManufacturerAnswer = "MasterGrain")) Then
            If winProps.CFNotSet_IsFiberglassSlabSizeAvailable Then
                winProps.CF_IsFiberglassSlabSizeAvailable = Me.CustomCondition("IsFiberglassSlabSizeAvailable", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsFiberglassSlabSizeAvailable = False
            End If
        End If
        ' The whole texture question is hidden for a MasterGrain door in two cases: the slab size
        ' is unavailable, or a sidelite option other than "Steel Sidelite" has been chosen.
        ' Example: a MasterGrain door with the size available and the sidelite answer "Unanswered"
        ' keeps the texture question. With the answer "Wood Sidelite" and the size available, only
        ' the second branch matches, so the question is hidden.
        If (((winProps.iPType = ProductTypes.Door) _
                    AndAlso (winProps.QV29_UnitType_FiberglassDoorManufacturerAnswer = "MasterGrain") _
                    AndAlso Not winProps.CF_IsFiberglassSlabSizeAvailable) _
                    OrElse ((winProps.iPType = ProductTypes.Door) _
                    AndAlso (winProps.QV29_UnitType_FiberglassDoorManufacturerAnswer = "MasterGrain") _
                    AndAlso (winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer <> "Unanswered") _
                    AndAlso (winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer <> "Steel Sidelite"))) Then
            If (winProps.Q30_UnitType_FiberglassDoorTexture IsNot Nothing) Then
                ' This hides the question itself, not single answers, so the texture choices shown
                ' at the top are no longer offered at all.
                winProps.Q30_UnitType_FiberglassDoorTexture.Visible = false
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76808, "Unit Type", "Fiberglass Door Texture", "", SharedLibrary.QAHistoryActions.Disable, "", winProps.oWindow)
                End If
            End If
        End If
        ' The width-42 condition is cached only for a fiberglass slab. The two blocks that read
        ' CF_IsSlabCallWidth42 both require "Fiberglass" first, so AndAlso stops them before they
        ' read an unset value.
        If (winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass") Then
            If winProps.CFNotSet_IsSlabCallWidth42 Then
                winProps.CF_IsSlabCallWidth42 = Me.CustomCondition("IsSlabCallWidth42", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsSlabCallWidth42 = False
            End If
        End If
        ' This block null-checks the question inside its condition, unlike most blocks here. The
        ' result is the same: nothing happens when the question is absent.
        If ((winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass") AndAlso winProps.CF_IsSlabCallWidth42 AndAlso (winProps.Q29_UnitType_FiberglassDoorManufacturer IsNot Nothing)) Then
            ' Masonite can also be hidden by the internal-only rule below. Either block alone is
            ' enough to hide it, and neither block ever shows it again.
            winProps.Q29_UnitType_FiberglassDoorManufacturer.Answers.SetVisible(false, "Masonite")
            If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(76105, "Unit Type", "Fiberglass Door Manufacturer", "Masonite", SharedLibrary.QAHistoryActions.Disable, "", winProps.oWindow)
            End If
        End If
        ' Unless the internal-only "show additional options" answer is exactly "Yes", the
        ' MasterGrain, Masonite and Dusco manufacturer choices are hidden. Any other value,
        ' including "Unanswered", hides all three.
        If ((winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass") _
                    AndAlso (winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes")) Then
            If (winProps.Q29_UnitType_FiberglassDoorManufacturer IsNot Nothing) Then
                winProps.Q29_UnitType_FiberglassDoorManufacturer.Answers.SetVisible(false, "MasterGrain")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(84696, "Unit Type", "Fiberglass Door Manufacturer", "MasterGrain", SharedLibrary.QAHistoryActions.Disable, "", winProps.oWindow)
                End If
            End If
            If (winProps.Q29_UnitType_FiberglassDoorManufacturer IsNot Nothing) Then
                winProps.Q29_UnitType_FiberglassDoorManufacturer.Answers.SetVisible(false, "Masonite")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(86229, "Unit Type", "Fiberglass Door Manufacturer", "Masonite", SharedLibrary.QAHistoryActions.Disable, "", winProps.oWindow)
                End If
            End If
            If (winProps.Q29_UnitType_FiberglassDoorManufacturer IsNot Nothing) Then
                winProps.Q29_UnitType_FiberglassDoorManufacturer.Answers.SetVisible(false, "Dusco")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(86458, "Unit Type", "Fiberglass Door Manufacturer", "Dusco", SharedLibrary.QAHistoryActions.Disable, "", winProps.oWindow)
                End If
            End If
        End If
        ' This is the same cached width-42 guard again. It is a no-op once the flag was cleared
        ' above, and it is kept so the Verre-Select rule below still has a computed value if it
        ' runs on its own.
        If (winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass") Then
            If winProps.CFNotSet_IsSlabCallWidth42 Then
                winProps.CF_IsSlabCallWidth42 = Me.CustomCondition("IsSlabCallWidth42", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsSlabCallWidth42 = False
            End If
        End If
        ' At width 42, "Verre-Select" is hidden as a manufacturer choice, alongside Masonite
        ' above.
        If ((winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass") AndAlso winProps.CF_IsSlabCallWidth42 AndAlso (winProps.Q29_UnitType_FiberglassDoorManufacturer IsNot Nothing)) Then
            winProps.Q29_UnitType_FiberglassDoorManufacturer.Answers.SetVisible(false, "Verre-Select")
            If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(76106, "Unit Type", "Fiberglass Door Manufacturer", "Verre-Select", SharedLibrary.QAHistoryActions.Disable, "", winProps.oWindow)
            End If
        End If
        ' From here on, texture choices are hidden according to the chosen manufacturer. While the
        ' manufacturer is "Unanswered", none of these rules fire, so every texture shown at the
        ' top stays visible. "Climatec (Woodgrain)" survives only for "Verre-Select".
        If ((winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass") _
                    AndAlso (winProps.QV29_UnitType_FiberglassDoorManufacturerAnswer <> "Verre-Select") _
                    AndAlso (winProps.QV29_UnitType_FiberglassDoorManufacturerAnswer <> "Unanswered")) Then
            If (winProps.Q30_UnitType_FiberglassDoorTexture IsNot Nothing) Then
                winProps.Q30_UnitType_FiberglassDoorTexture.Answers.SetVisible(false, "Climatec (Woodgrain)")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76040, "Unit Type", "Fiberglass Door Texture", "Climatec (Woodgrain)", SharedLibrary.QAHistoryActions.Disable, "", winProps.oWindow)
                End If
            End If
        End If
        ' The three Woodgrain textures survive only for "Masonite". Example: with "MasterGrain"
        ' chosen, this block hides Woodgrain Fir, Mahogany and Oak.
        If ((winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass") _
                    AndAlso (winProps.QV29_UnitType_FiberglassDoorManufacturerAnswer <> "Masonite") _
                    AndAlso (winProps.QV29_UnitType_FiberglassDoorManufacturerAnswer <> "Unanswered")) Then
            If (winProps.Q30_UnitType_FiberglassDoorTexture IsNot Nothing) Then
                winProps.Q30_UnitType_FiberglassDoorTexture.Answers.SetVisible(false, "Woodgrain Fir")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76041, "Unit Type", "Fiberglass Door Texture", "Woodgrain Fir", SharedLibrary.QAHistoryActions.Disable, "", winProps.oWindow)
                End If
            End If
            If (winProps.Q30_UnitType_FiberglassDoorTexture IsNot Nothing) Then
                winProps.Q30_UnitType_FiberglassDoorTexture.Answers.SetVisible(false, "Woodgrain Mahogany")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76042, "Unit Type", "Fiberglass Door Texture", "Woodgrain Mahogany", SharedLibrary.QAHistoryActions.Disable, "", winProps.oWindow)
                End If
            End If
            If (winProps.Q30_UnitType_FiberglassDoorTexture IsNot Nothing) Then
                winProps.Q30_UnitType_FiberglassDoorTexture.Answers.SetVisible(false, "Woodgrain Oak")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76043, "Unit Type", "Fiberglass Door Texture", "Woodgrain Oak", SharedLibrary.QAHistoryActions.Disable, "", winProps.oWindow)
                End If
            End If
        End If
        ' Cherry, Contemporary Cherry and Contemporary Stainless Steel survive only for
        ' "MasterGrain". They override the enable calls at the top for every other answered
        ' manufacturer.
        If ((winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass") _
                    AndAlso (winProps.QV29_UnitType_FiberglassDoorManufacturerAnswer <> "MasterGrain") _
                    AndAlso (winProps.QV29_UnitType_FiberglassDoorManufacturerAnswer <> "Unanswered")) Then
            If (winProps.Q30_UnitType_FiberglassDoorTexture IsNot Nothing) Then
                winProps.Q30_UnitType_FiberglassDoorTexture.Answers.SetVisible(false, "Cherry")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76044, "Unit Type", "Fiberglass Door Texture", "Cherry", SharedLibrary.QAHistoryActions.Disable, "", winProps.oWindow)
                End If
            End If
            If (winProps.Q30_UnitType_FiberglassDoorTexture IsNot Nothing) Then
                winProps.Q30_UnitType_FiberglassDoorTexture.Answers.SetVisible(false, "Contemporary Cherry")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76045, "Unit Type", "Fiberglass Door Texture", "Contemporary Cherry", SharedLibrary.QAHistoryActions.Disable, "", winProps.oWindow)
                End If
            End If
            If (winProps.Q30_UnitType_FiberglassDoorTexture IsNot Nothing) Then
                winProps.Q30_UnitType_FiberglassDoorTexture.Answers.SetVisible(false, "Contemporary Stainless Steel")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76046, "Unit Type", "Fiberglass Door Texture", "Contemporary Stainless Steel", SharedLibrary.QAHistoryActions.Disable, "", winProps.oWindow)
                End If
            End If
        End If
        ' For MasterGrain, the width-34 and width-36 conditions are cached. The width-36 check is
        ' evaluated only when width 34 is false, because the Fir rule below needs it only in that
        ' case.
        If ((winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass") _
                    AndAlso (winProps.QV29_UnitType_FiberglassDoorManufacturerAnswer = "MasterGrain")) Then
            If winProps.CFNotSet_IsSlabCallWidth34 Then
                winProps.CF_IsSlabCallWidth34 = Me.CustomCondition("IsSlabCallWidth34", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsSlabCallWidth34 = False
            End If
            ' Skipping the width-36 evaluation leaves CF_IsSlabCallWidth36 unset when width 34 is
            ' true. That is safe because the reader below stops at "Not CF_IsSlabCallWidth34"
            ' before it reaches the width-36 flag.
            If Not winProps.CF_IsSlabCallWidth34 Then
                If winProps.CFNotSet_IsSlabCallWidth36 Then
                    winProps.CF_IsSlabCallWidth36 = Me.CustomCondition("IsSlabCallWidth36", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsSlabCallWidth36 = False
                End If
            End If
        End If
        ' "Fir" is hidden for any answered non-MasterGrain manufacturer, and for MasterGrain
        ' unless the slab call width is 34 or 36. Example: MasterGrain at width 36 gives Not 34 =
        ' True and Not 36 = False, so the second branch fails and Fir stays visible.
        If (((winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass") _
                    AndAlso (winProps.QV29_UnitType_FiberglassDoorManufacturerAnswer <> "MasterGrain") _
                    AndAlso (winProps.QV29_UnitType_FiberglassDoorManufacturerAnswer <> "Unanswered")) _
                    OrElse ((winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass") _
                    AndAlso (winProps.QV29_UnitType_FiberglassDoorManufacturerAnswer = "MasterGrain") _
                    AndAlso Not winProps.CF_IsSlabCallWidth34 _
                    AndAlso Not winProps.CF_IsSlabCallWidth36)) Then
            If (winProps.Q30_UnitType_FiberglassDoorTexture IsNot Nothing) Then
                winProps.Q30_UnitType_FiberglassDoorTexture.Answers.SetVisible(false, "Fir")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76047, "Unit Type", "Fiberglass Door Texture", "Fir", SharedLibrary.QAHistoryActions.Disable, "", winProps.oWindow)
                End If
            End If
        End If
        ' Rustic Cherry and Rustic Knotty Adler survive only for "MasterGrain". Unlike Fir, they
        ' have no width exception.
        If ((winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass") _
                    AndAlso (winProps.QV29_UnitType_FiberglassDoorManufacturerAnswer <> "MasterGrain") _
                    AndAlso (winProps.QV29_UnitType_FiberglassDoorManufacturerAnswer <> "Unanswered")) Then
            If (winProps.Q30_UnitType_FiberglassDoorTexture IsNot Nothing) Then
                winProps.Q30_UnitType_FiberglassDoorTexture.Answers.SetVisible(false, "Rustic Cherry")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76048, "Unit Type", "Fiberglass Door Texture", "Rustic Cherry", SharedLibrary.QAHistoryActions.Disable, "", winProps.oWindow)
                End If
            End If
            If (winProps.Q30_UnitType_FiberglassDoorTexture IsNot Nothing) Then
                winProps.Q30_UnitType_FiberglassDoorTexture.Answers.SetVisible(false, "Rustic Knotty Adler")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76049, "Unit Type", "Fiberglass Door Texture", "Rustic Knotty Adler", SharedLibrary.QAHistoryActions.Disable, "", winProps.oWindow)
                End If
            End If
        End If
        ' "Smooth" is kept for both MasterGrain and Masonite. It is hidden for any other answered
        ' manufacturer, such as "Verre-Select" or "Dusco".
        If ((winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass") _
                    AndAlso (winProps.QV29_UnitType_FiberglassDoorManufacturerAnswer <> "MasterGrain") _
                    AndAlso (winProps.QV29_UnitType_FiberglassDoorManufacturerAnswer <> "Masonite") _
                    AndAlso (winProps.QV29_UnitType_FiberglassDoorManufacturerAnswer <> "Unanswered")) Then
            If (winProps.Q30_UnitType_FiberglassDoorTexture IsNot Nothing) Then
                winProps.Q30_UnitType_FiberglassDoorTexture.Answers.SetVisible(false, "Smooth")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76050, "Unit Type", "Fiberglass Door Texture", "Smooth", SharedLibrary.QAHistoryActions.Disable, "", winProps.oWindow)
                End If
            End If
        End If
        ' The three "Traditionnal" textures follow the MasterGrain-only rule. The spelling must
        ' match the answer names exactly, both here and in the enable calls at the top.
        If ((winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass") _
                    AndAlso (winProps.QV29_UnitType_FiberglassDoorManufacturerAnswer <> "MasterGrain") _
                    AndAlso (winProps.QV29_UnitType_FiberglassDoorManufacturerAnswer <> "Unanswered")) Then
            If (winProps.Q30_UnitType_FiberglassDoorTexture IsNot Nothing) Then
                winProps.Q30_UnitType_FiberglassDoorTexture.Answers.SetVisible(false, "Traditionnal Cherry")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76051, "Unit Type", "Fiberglass Door Texture", "Traditionnal Cherry", SharedLibrary.QAHistoryActions.Disable, "", winProps.oWindow)
                End If
            End If
            If (winProps.Q30_UnitType_FiberglassDoorTexture IsNot Nothing) Then
                winProps.Q30_UnitType_FiberglassDoorTexture.Answers.SetVisible(false, "Traditionnal Mahogany")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76052, "Unit Type", "Fiberglass Door Texture", "Traditionnal Mahogany", SharedLibrary.QAHistoryActions.Disable, "", winProps.oWindow)
                End If
            End If
            If (winProps.Q30_UnitType_FiberglassDoorTexture IsNot Nothing) Then
                winProps.Q30_UnitType_FiberglassDoorTexture.Answers.SetVisible(false, "Traditionnal Oak")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76053, "Unit Type", "Fiberglass Door Texture", "Traditionnal Oak", SharedLibrary.QAHistoryActions.Disable, "", winProps.oWindow)
                End If
            End If
        End If
        ' This rule does not check slab material or product type. Any window with MasterGrain and
        ' a "Smooth" texture hides the whole Mastergrain Frame question.
        If ((winProps.QV29_UnitType_FiberglassDoorManufacturerAnswer = "MasterGrain") _
                    AndAlso (winProps.QV30_UnitType_FiberglassDoorTextureAnswer = "Smooth")) Then
            If (winProps.Q28_UnitType_MastergrainFrame IsNot Nothing) Then
                winProps.Q28_UnitType_MastergrainFrame.Visible = false
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76921, "Unit Type", "Mastergrain Frame", "", SharedLibrary.QAHistoryActions.Disable, "", winProps.oWindow)
                End If
            End If
        End If
        ' The branches look at different panels depending on product type. For a non-door they
        ' read the Door Panel style and texture, and for a door they read the Sidelite Panel ones.
        ' A "Craftsman MG" style with "Fir" texture in the relevant panel hides both shelf choices
        ' that include an interior shelf.
        If (((winProps.iPType <> ProductTypes.Door) _
                    AndAlso (winProps.QV36_DoorPanel_FiberglassSlabStyleAnswer = "Craftsman MG") _
                    AndAlso (winProps.QV37_DoorPanel_FiberglassSlabTextureAnswer = "Fir")) _
                    OrElse ((winProps.iPType = ProductTypes.Door) _
                    AndAlso (winProps.QV38_SidelitePanel_FiberglassSideliteStyleAnswer = "Craftsman MG") _
                    AndAlso (winProps.QV39_SidelitePanel_FiberglassSideliteTextureAnswer = "Fir"))) Then
            ' Only the two interior-shelf answers are hidden. Any other answers of the Decorative
            ' Shelf question are left as they were.
            If (winProps.Q40_DoorPanel_DecorativeShelf IsNot Nothing) Then
                winProps.Q40_DoorPanel_DecorativeShelf.Answers.SetVisible(false, "Exterior And Interior Decorative Shelves")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76985, "Door Panel", "Decorative Shelf", "Exterior And Interior Decorative Shelves", SharedLibrary.QAHistoryActions.Disable, "", winProps.oWindow)
                End If
            End If
            If (winProps.Q40_DoorPanel_DecorativeShelf IsNot Nothing) Then
                winProps.Q40_DoorPanel_DecorativeShelf.Answers.SetVisible(false, "Interior Decorative Shelf")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76986, "Door Panel", "Decorative Shelf", "Interior Decorative Shelf", SharedLibrary.QAHistoryActions.Disable, "", winProps.oWindow)
                End If
            End If
        End If
        ' For a fiberglass MasterGrain slab, all three door closer and panic bar prep choices are
        ' hidden. The answer strings, including the "Recieve" spelling, must match the question's
        ' answer names for SetVisible to find them.
        If ((winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass") _
                    AndAlso (winProps.QV29_UnitType_FiberglassDoorManufacturerAnswer = "MasterGrain")) Then
            If (winProps.Q41_Hardware_SlabPrepforDoorCloserPanicBar IsNot Nothing) Then
                winProps.Q41_Hardware_SlabPrepforDoorCloserPanicBar.Answers.SetVisible(false, "Prep to Recieve Door Closer and Panic Bar")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76918, "Hardware", "Slab Prep for Door Closer/Panic Bar", "Prep to Recieve Door Closer and Panic Bar", SharedLibrary.QAHistoryActions.Disable, "", winProps.oWindow)
                End If
            End If
            If (winProps.Q41_Hardware_SlabPrepforDoorCloserPanicBar IsNot Nothing) Then
                winProps.Q41_Hardware_SlabPrepforDoorCloserPanicBar.Answers.SetVisible(false, "Prep to Recieve Door Closer")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76919, "Hardware", "Slab Prep for Door Closer/Panic Bar", "Prep to Recieve Door Closer", SharedLibrary.QAHistoryActions.Disable, "", winProps.oWindow)
                End If
            End If
            If (winProps.Q41_Hardware_SlabPrepforDoorCloserPanicBar IsNot Nothing) Then
                winProps.Q41_Hardware_SlabPrepforDoorCloserPanicBar.Answers.SetVisible(false, "Prep to Recieve Panic Bar")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76920, "Hardware", "Slab Prep for Door Closer/Panic Bar", "Prep to Recieve Panic Bar", SharedLibrary.QAHistoryActions.Disable, "", winProps.oWindow)
                End If
            End If
        End If
    End Sub

#End Region

End Class
