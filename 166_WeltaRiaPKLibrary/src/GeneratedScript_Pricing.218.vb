' Pricing rules for price book 8 of a partial pricing class. Each private routine reads one
' window's answers (winProps) and, when conditions on product type, answer text and question
' visibility hold, writes a price modifier into the shared winPMC container and logs the change
' with AddPricingHistory. Some routines assign a modifier outright, while others scale or reduce
' the value already in the container, so the order the routines run in changes the result. Custom
' conditions are computed through CustomCondition once per window and cached in paired CF_ and
' CFNotSet_ fields on winProps, so the routines here that test the same condition reuse the first
' answer.
Imports WeltaRia
Imports WeltaRia.VSAPKLibrary

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "PriceBook 8 Generated Script"
    ''' <summary>
    ''' Sets the "Paint - Slab, Glass Moulding and Sweep (U)" modifier from a looked-up price
    ''' attribute, choosing one of three lookup keys from the exterior and interior slab painting
    ''' answers. The three blocks run in sequence and each assigns with "=", so when more than one
    ''' matches, the last one to run decides the stored value.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB8_R74176(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Both working values are Single, and in each block sngUnScaledPM simply copies the
        ' looked-up number, because no scaling is applied here.
        Dim sngUnScaledPM, dbl_ScaleFactor As Single
        Dim sPriceModVals As String = ""
        Dim sValDelim As String = ""
        Dim sPriceModType As String = ""
        With winProps
            ' The first block's condition is an OR of four alternatives built one at a time, and
            ' each later alternative is tried only while PBCondition is still False. The
            ' alternatives are: the Interior paint answer with interior slab "Paint"; Exterior
            ' with exterior slab "Paint"; exterior "Paint" with interior "No Paint"; or exterior
            ' "No Paint" with interior "Paint". A slab painting answer counts only if its question
            ' is visible.
            Dim PBCondition As Boolean = (.QV66_ColorFinish_PaintAnswer = "Interior")
            PBCondition = PBCondition AndAlso (.QV82_ColorFinish_InteriorFiberglassSlabPaintingAnswer = "Paint") AndAlso IsVisible(.Q82_ColorFinish_InteriorFiberglassSlabPainting)
            If Not PBCondition Then
                PBCondition = (.QV66_ColorFinish_PaintAnswer = "Exterior")
                PBCondition = PBCondition AndAlso (.QV80_ColorFinish_ExteriorFiberglassSlabPaintingAnswer = "Paint") AndAlso IsVisible(.Q80_ColorFinish_ExteriorFiberglassSlabPainting)
            End If
            If Not PBCondition Then
                PBCondition = (.QV80_ColorFinish_ExteriorFiberglassSlabPaintingAnswer = "Paint") AndAlso IsVisible(.Q80_ColorFinish_ExteriorFiberglassSlabPainting)
                PBCondition = PBCondition AndAlso (.QV82_ColorFinish_InteriorFiberglassSlabPaintingAnswer = "No Paint") AndAlso IsVisible(.Q82_ColorFinish_InteriorFiberglassSlabPainting)
            End If
            If Not PBCondition Then
                PBCondition = (.QV80_ColorFinish_ExteriorFiberglassSlabPaintingAnswer = "No Paint") AndAlso IsVisible(.Q80_ColorFinish_ExteriorFiberglassSlabPainting)
                PBCondition = PBCondition AndAlso (.QV82_ColorFinish_InteriorFiberglassSlabPaintingAnswer = "Paint") AndAlso IsVisible(.Q82_ColorFinish_InteriorFiberglassSlabPainting)
            End If
            ' Any one of the four alternatives selects the one-color lookup key.
            If PBCondition Then
                sPriceModVals = CStr(.iPType)
                sValDelim = String.Empty
                sPriceModType = "Paint - One Color (New)"
                ' Looks up the modifier value in the current price book by attribute name, "0",
                ' the product type code converted to text and an empty delimiter.
                dbl_ScaleFactor = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sPriceModType, "0", sPriceModVals, sValDelim, m_iPriceBookID)
                sngUnScaledPM = dbl_ScaleFactor
                ' Assigns over any earlier value of this modifier. The lookup key changes from
                ' block to block, but the modifier name written stays the same in all three.
                winPMC.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep (U)", dbl_ScaleFactor)
                ' History records an "=" assignment with this block's rule number, and the same
                ' looked-up value fills both the scaled and unscaled slots.
                AddPricingHistory("Paint - Slab, Glass Moulding and Sweep (U)", dbl_ScaleFactor, iUnit, -1.0F, -1, -1.0F, "=", 74173, sngUnScaledPM, Nothing)
            End If
            ' The second and third blocks share one test: both slab faces answered "Paint" with
            ' visible questions. They then split on the cached IsProductOneColor_Slab_CompareEI
            ' result, where True selects the one-color lookup and False selects the two-color
            ' lookup.
            PBCondition = (.QV80_ColorFinish_ExteriorFiberglassSlabPaintingAnswer = "Paint") AndAlso IsVisible(.Q80_ColorFinish_ExteriorFiberglassSlabPainting)
            PBCondition = PBCondition AndAlso (.QV82_ColorFinish_InteriorFiberglassSlabPaintingAnswer = "Paint") AndAlso IsVisible(.Q82_ColorFinish_InteriorFiberglassSlabPainting)
            If PBCondition Then
                ' The custom condition is evaluated only the first time a rule needs it for this
                ' window. Clearing CFNotSet keeps the result in CF_ for every later check,
                ' including the third block below.
                If .CFNotSet_IsProductOneColor_Slab_CompareEI Then
                    .CF_IsProductOneColor_Slab_CompareEI = CustomCondition("IsProductOneColor_Slab_CompareEI", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    .CFNotSet_IsProductOneColor_Slab_CompareEI = False
                End If
                PBCondition = .CF_IsProductOneColor_Slab_CompareEI
            End If
            If PBCondition Then
                sPriceModVals = CStr(.iPType)
                sValDelim = String.Empty
                sPriceModType = "Paint - Ext_Int One Color (New)"
                dbl_ScaleFactor = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sPriceModType, "0", sPriceModVals, sValDelim, m_iPriceBookID)
                sngUnScaledPM = dbl_ScaleFactor
                winPMC.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep (U)", dbl_ScaleFactor)
                AddPricingHistory("Paint - Slab, Glass Moulding and Sweep (U)", dbl_ScaleFactor, iUnit, -1.0F, -1, -1.0F, "=", 74174, sngUnScaledPM, Nothing)
            End If
            PBCondition = (.QV80_ColorFinish_ExteriorFiberglassSlabPaintingAnswer = "Paint") AndAlso IsVisible(.Q80_ColorFinish_ExteriorFiberglassSlabPainting)
            PBCondition = PBCondition AndAlso (.QV82_ColorFinish_InteriorFiberglassSlabPaintingAnswer = "Paint") AndAlso IsVisible(.Q82_ColorFinish_InteriorFiberglassSlabPainting)
            If PBCondition Then
                If .CFNotSet_IsProductOneColor_Slab_CompareEI Then
                    .CF_IsProductOneColor_Slab_CompareEI = CustomCondition("IsProductOneColor_Slab_CompareEI", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    .CFNotSet_IsProductOneColor_Slab_CompareEI = False
                End If
                ' Negates the cached value, so when the shared paint test passes, exactly one of
                ' this block and the previous one assigns the modifier.
                PBCondition = Not .CF_IsProductOneColor_Slab_CompareEI
            End If
            ' Runs last, so if it matches, it replaces any value the first block assigned.
            If PBCondition Then
                sPriceModVals = CStr(.iPType)
                sValDelim = String.Empty
                sPriceModType = "Paint - Ext_Int 2 Colors (New)"
                dbl_ScaleFactor = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sPriceModType, "0", sPriceModVals, sValDelim, m_iPriceBookID)
                sngUnScaledPM = dbl_ScaleFactor
                winPMC.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep (U)", dbl_ScaleFactor)
                AddPricingHistory("Paint - Slab, Glass Moulding and Sweep (U)", dbl_ScaleFactor, iUnit, -1.0F, -1, -1.0F, "=", 74175, sngUnScaledPM, Nothing)
            End If
        End With
    End Sub
    ''' <summary>
    ''' Doubles the existing "Paint - Dynastie Moulding" modifier when Dynastie moulding is
    ''' installed on both sides and both faces are painted. The doubling reads the value already in
    ''' winPMC, so the result depends on what earlier steps left there; for example, 40 becomes 80.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB8_R71963(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        With winProps
            ' AndAlso binds tighter than OrElse, so this condition reads as two complete groups
            ' joined by OrElse. The groups differ only in the paint answer ("Same" or "Different")
            ' and in the order of the two product type exclusions. This door panel path excludes
            ' the replacement slab and HyPerSteel CP types.
            If (.iPType <> ProductTypes.S_Replacement_Slab) AndAlso (.iPType <> ProductTypes.S_HyPerSteel_CP) AndAlso (.QV32_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern") AndAlso IsVisible(.Q32_DoorPanel_SteelSlabStyle) AndAlso (.QV134_DoorPanel_DynastieMouldingInstallationAnswer = "Both Sides") AndAlso IsVisible(.Q134_DoorPanel_DynastieMouldingInstallation) AndAlso (.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)") AndAlso IsVisible(.Q66_ColorFinish_Paint) OrElse (.iPType <> ProductTypes.S_HyPerSteel_CP) AndAlso (.iPType <> ProductTypes.S_Replacement_Slab) AndAlso (.QV32_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern") AndAlso IsVisible(.Q32_DoorPanel_SteelSlabStyle) AndAlso (.QV134_DoorPanel_DynastieMouldingInstallationAnswer = "Both Sides") AndAlso IsVisible(.Q134_DoorPanel_DynastieMouldingInstallation) AndAlso (.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)") AndAlso IsVisible(.Q66_ColorFinish_Paint) Then
                Dim fPriceMod As Single = 0.0
                fPriceMod += 2
                Dim fUnScaledPriceMod As Single = fPriceMod
                ' fUnScaledPriceMod keeps the factor 2 for the history record, while fPriceMod
                ' becomes that factor times the current container value.
                fPriceMod *= winPMC.GetPriceModValue("Paint - Dynastie Moulding")
                winPMC.SetPriceModValue("Paint - Dynastie Moulding", fPriceMod)
                AddPricingHistory("Paint - Dynastie Moulding", fPriceMod, iUnit, -1.0F, -1, -1.0F, "x", 71965, fUnScaledPriceMod, Nothing)
            End If
            ' The HyPerSteel CP type uses the sidelite questions instead of the door panel ones.
            ' Because the first block excludes that type, at most one of the two blocks doubles
            ' the modifier for a given window.
            If (.iPType = ProductTypes.S_HyPerSteel_CP) AndAlso (.QV33_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern") AndAlso IsVisible(.Q33_SidelitePanel_SteelSideliteStyle) AndAlso (.QV136_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Both Sides") AndAlso IsVisible(.Q136_SidelitePanel_SideliteDynastieMouldingInstallationOption) AndAlso (.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)") AndAlso IsVisible(.Q66_ColorFinish_Paint) OrElse (.iPType = ProductTypes.S_HyPerSteel_CP) AndAlso (.QV33_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern") AndAlso IsVisible(.Q33_SidelitePanel_SteelSideliteStyle) AndAlso (.QV136_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Both Sides") AndAlso IsVisible(.Q136_SidelitePanel_SideliteDynastieMouldingInstallationOption) AndAlso (.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)") AndAlso IsVisible(.Q66_ColorFinish_Paint) Then
                Dim fPriceMod As Single = 0.0
                fPriceMod += 2
                Dim fUnScaledPriceMod As Single = fPriceMod
                fPriceMod *= winPMC.GetPriceModValue("Paint - Dynastie Moulding")
                winPMC.SetPriceModValue("Paint - Dynastie Moulding", fPriceMod)
                AddPricingHistory("Paint - Dynastie Moulding", fPriceMod, iUnit, -1.0F, -1, -1.0F, "x", 71966, fUnScaledPriceMod, Nothing)
            End If
        End With
    End Sub
    ''' <summary>
    ''' Adjusts "Base Jamb Depth" for windows that have the standard 4 5/8" jamb answer and whose
    ''' frame the IsFrameExtended custom condition reports as not extended. The first part subtracts
    ''' 72, and the second part, for slider and triple windows only, then doubles the already
    ''' reduced value.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB8_R71944(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        With winProps
            ' This first alternative tests the specific product type (iPType) for Aegis slab,
            ' while the later alternatives test the base product type (iBasePType). The casement
            ' alternative also requires the single configuration.
            Dim PBCondition As Boolean = (.iPType = ProductTypes.S_Aegis_Slab) AndAlso (.QV4_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)") AndAlso IsVisible(.Q4_Frame_JambWidth)
            If PBCondition Then
                ' Only the first alternative that reaches this point calls CustomCondition, and
                ' every later check in this routine reads CF_IsFrameExtended.
                If .CFNotSet_IsFrameExtended Then
                    .CF_IsFrameExtended = CustomCondition("IsFrameExtended", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    .CFNotSet_IsFrameExtended = False
                End If
                PBCondition = Not .CF_IsFrameExtended
            End If
            ' Each fallback runs only if the previous alternative failed. Every alternative ends
            ' with the same cached Not CF_IsFrameExtended, so an extended frame makes all of them
            ' fail.
            If Not PBCondition Then
                PBCondition = (.iBasePType = ProductTypes.F_1PC_SliderWindow) AndAlso (.QV4_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)") AndAlso IsVisible(.Q4_Frame_JambWidth)
                If PBCondition Then
                    If .CFNotSet_IsFrameExtended Then
                        .CF_IsFrameExtended = CustomCondition("IsFrameExtended", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                        .CFNotSet_IsFrameExtended = False
                    End If
                    PBCondition = Not .CF_IsFrameExtended
                End If
            End If
            If Not PBCondition Then
                PBCondition = (.iBasePType = ProductTypes.F_1PC_TripleWindow) AndAlso (.QV4_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)") AndAlso IsVisible(.Q4_Frame_JambWidth)
                If PBCondition Then
                    If .CFNotSet_IsFrameExtended Then
                        .CF_IsFrameExtended = CustomCondition("IsFrameExtended", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                        .CFNotSet_IsFrameExtended = False
                    End If
                    PBCondition = Not .CF_IsFrameExtended
                End If
            End If
            If Not PBCondition Then
                PBCondition = (.iBasePType = ProductTypes.F_1Pc_Clad_Casement) AndAlso (.iPConf = ProductConfigurations.S_Single) AndAlso (.QV4_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)") AndAlso IsVisible(.Q4_Frame_JambWidth)
                If PBCondition Then
                    If .CFNotSet_IsFrameExtended Then
                        .CF_IsFrameExtended = CustomCondition("IsFrameExtended", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                        .CFNotSet_IsFrameExtended = False
                    End If
                    PBCondition = Not .CF_IsFrameExtended
                End If
            End If
            ' Uses a fixed amount of 72, which the history records as the unscaled value with the
            ' "-" operator.
            If PBCondition Then
                Dim fPriceMod As Single = 0.0
                fPriceMod += 72
                Dim fUnScaledPriceMod As Single = fPriceMod
                ' Subtracts from the current container value rather than assigning, so 300 becomes
                ' 228.
                fPriceMod = winPMC.GetPriceModValue("Base Jamb Depth") - fPriceMod
                winPMC.SetPriceModValue("Base Jamb Depth", fPriceMod)
                AddPricingHistory("Base Jamb Depth", fPriceMod, iUnit, -1.0F, -1, -1.0F, "-", 71958, fUnScaledPriceMod, Nothing)
            End If
            ' The second test is rebuilt from scratch and covers slider and triple windows only,
            ' so Aegis slabs and single casements get the subtraction but not the doubling.
            PBCondition = (.iBasePType = ProductTypes.F_1PC_SliderWindow) AndAlso (.QV4_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)") AndAlso IsVisible(.Q4_Frame_JambWidth)
            If PBCondition Then
                If .CFNotSet_IsFrameExtended Then
                    .CF_IsFrameExtended = CustomCondition("IsFrameExtended", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    .CFNotSet_IsFrameExtended = False
                End If
                PBCondition = Not .CF_IsFrameExtended
            End If
            If Not PBCondition Then
                PBCondition = (.iBasePType = ProductTypes.F_1PC_TripleWindow) AndAlso (.QV4_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)") AndAlso IsVisible(.Q4_Frame_JambWidth)
                If PBCondition Then
                    If .CFNotSet_IsFrameExtended Then
                        .CF_IsFrameExtended = CustomCondition("IsFrameExtended", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                        .CFNotSet_IsFrameExtended = False
                    End If
                    PBCondition = Not .CF_IsFrameExtended
                End If
            End If
            If PBCondition Then
                Dim fPriceMod As Single = 0.0
                fPriceMod += 2
                Dim fUnScaledPriceMod As Single = fPriceMod
                ' Applied after the subtraction above, so a slider or triple window starting at
                ' 300 ends at (300 − 72) × 2 = 456.
                fPriceMod *= winPMC.GetPriceModValue("Base Jamb Depth")
                winPMC.SetPriceModValue("Base Jamb Depth", fPriceMod)
                AddPricingHistory("Base Jamb Depth", fPriceMod, iUnit, -1.0F, -1, -1.0F, "x", 71959, fUnScaledPriceMod, Nothing)
            End If
        End With
    End Sub
    ''' <summary>
    ''' Resets a fixed set of modifiers for the window, then applies shipping and glass moulding
    ''' paint charges. Shipping is first set to 387 and is overwritten with 105 if any of five
    ''' client custom conditions holds. Glass moulding paint is 144 for one painted face and 289 for
    ''' both.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB8_R70993(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        With winProps
            ' This block always runs. Each modifier in it gets 0 except Shipping and Handling, and
            ' each assignment is logged with "=" and its own rule number.
            If True Then
                Dim fUnScaledPriceMod As Single = 0.0
                Dim fPriceMod As Single = fUnScaledPriceMod
                winPMC.SetPriceModValue("Base Price", fUnScaledPriceMod)
                AddPricingHistory("Base Price", fUnScaledPriceMod, iUnit, -1.0F, -1, -1.0F, "=", 71592, fPriceMod, Nothing)
                fUnScaledPriceMod = 0.0
                fPriceMod = fUnScaledPriceMod
                winPMC.SetPriceModValue("Non-Stock Slab Upcharge", fUnScaledPriceMod)
                AddPricingHistory("Non-Stock Slab Upcharge", fUnScaledPriceMod, iUnit, -1.0F, -1, -1.0F, "=", 71593, fPriceMod, Nothing)
                fUnScaledPriceMod = 0.0
                fPriceMod = fUnScaledPriceMod
                winPMC.SetPriceModValue("Hinge Price", fUnScaledPriceMod)
                AddPricingHistory("Hinge Price", fUnScaledPriceMod, iUnit, -1.0F, -1, -1.0F, "=", 71594, fPriceMod, Nothing)
                fUnScaledPriceMod = 0.0
                fPriceMod = fUnScaledPriceMod
                winPMC.SetPriceModValue("Door Knocker Price", fUnScaledPriceMod)
                AddPricingHistory("Door Knocker Price", fUnScaledPriceMod, iUnit, -1.0F, -1, -1.0F, "=", 71595, fPriceMod, Nothing)
                fUnScaledPriceMod = 0.0
                fPriceMod = fUnScaledPriceMod
                winPMC.SetPriceModValue("Finial Price", fUnScaledPriceMod)
                AddPricingHistory("Finial Price", fUnScaledPriceMod, iUnit, -1.0F, -1, -1.0F, "=", 71596, fPriceMod, Nothing)
                fUnScaledPriceMod = 0.0
                fPriceMod = fUnScaledPriceMod
                winPMC.SetPriceModValue("Pref. Selection Disc.:Preferred QC pricing in ON", fUnScaledPriceMod)
                ' Only this entry passes True as the last history argument; the others pass
                ' Nothing.
                AddPricingHistory("Pref. Selection Disc.:Preferred QC pricing in ON", fUnScaledPriceMod, iUnit, -1.0F, -1, -1.0F, "=", 71597, fPriceMod, True)
                fUnScaledPriceMod = 0.0
                fPriceMod = fUnScaledPriceMod
                winPMC.SetPriceModValue("Pref. Selection Disc.", fUnScaledPriceMod)
                AddPricingHistory("Pref. Selection Disc.", fUnScaledPriceMod, iUnit, -1.0F, -1, -1.0F, "=", 71598, fPriceMod, Nothing)
                fUnScaledPriceMod = 0.0
                fPriceMod = fUnScaledPriceMod
                winPMC.SetPriceModValue("Custom Slab Width", fUnScaledPriceMod)
                AddPricingHistory("Custom Slab Width", fUnScaledPriceMod, iUnit, -1.0F, -1, -1.0F, "=", 71599, fPriceMod, Nothing)
                fUnScaledPriceMod = 0.0
                fPriceMod = fUnScaledPriceMod
                winPMC.SetPriceModValue("Peep Site Price", fUnScaledPriceMod)
                AddPricingHistory("Peep Site Price", fUnScaledPriceMod, iUnit, -1.0F, -1, -1.0F, "=", 71600, fPriceMod, Nothing)
                fUnScaledPriceMod = 0.0
                ' 0 + 387 sets the default shipping charge, which the client check below may
                ' replace.
                fUnScaledPriceMod += 387
                fPriceMod = fUnScaledPriceMod
                winPMC.SetPriceModValue("Shipping and Handling", fUnScaledPriceMod)
                AddPricingHistory("Shipping and Handling", fUnScaledPriceMod, iUnit, -1.0F, -1, -1.0F, "=", 71601, fPriceMod, Nothing)
            End If
            ' The client conditions are tested in this fixed order and short-circuit: a later
            ' CustomCondition is called only when every earlier one is False. Unreached conditions
            ' therefore keep their CFNotSet flag True for later rules.
            If .CFNotSet_IsClientIDA8000 Then
                .CF_IsClientIDA8000 = CustomCondition("IsClientIDA8000", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                .CFNotSet_IsClientIDA8000 = False
            End If
            Dim PBCondition As Boolean = .CF_IsClientIDA8000
            If Not PBCondition Then
                If .CFNotSet_IsClientGroupN1285 Then
                    .CF_IsClientGroupN1285 = CustomCondition("IsClientGroupN1285", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    .CFNotSet_IsClientGroupN1285 = False
                End If
                PBCondition = .CF_IsClientGroupN1285
            End If
            If Not PBCondition Then
                If .CFNotSet_IsClientIDV1047 Then
                    .CF_IsClientIDV1047 = CustomCondition("IsClientIDV1047", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    .CFNotSet_IsClientIDV1047 = False
                End If
                PBCondition = .CF_IsClientIDV1047
            End If
            If Not PBCondition Then
                If .CFNotSet_IsClientIDA2040 Then
                    .CF_IsClientIDA2040 = CustomCondition("IsClientIDA2040", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    .CFNotSet_IsClientIDA2040 = False
                End If
                PBCondition = .CF_IsClientIDA2040
            End If
            If Not PBCondition Then
                If .CFNotSet_IsClientIDS3800 Then
                    .CF_IsClientIDS3800 = CustomCondition("IsClientIDS3800", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    .CFNotSet_IsClientIDS3800 = False
                End If
                PBCondition = .CF_IsClientIDS3800
            End If
            ' Overwrites the 387 default with 105. For example, a window whose client matches only
            ' IsClientIDS3800 still passes through the four earlier checks before getting 105.
            If PBCondition Then
                Dim fUnScaledPriceMod As Single = 0.0
                fUnScaledPriceMod += 105
                Dim fPriceMod As Single = fUnScaledPriceMod
                winPMC.SetPriceModValue("Shipping and Handling", fUnScaledPriceMod)
                AddPricingHistory("Shipping and Handling", fUnScaledPriceMod, iUnit, -1.0F, -1, -1.0F, "=", 84661, fPriceMod, Nothing)
            End If
            ' One painted face (Exterior or Interior) gives 144, and the "Yes" answers below give
            ' 289. The answers are distinct text values, so at most one of the two blocks assigns.
            ' If neither matches, the modifier keeps whatever value it already held in the
            ' container.
            If (.QV66_ColorFinish_PaintAnswer = "Exterior") AndAlso IsVisible(.Q66_ColorFinish_Paint) OrElse (.QV66_ColorFinish_PaintAnswer = "Interior") AndAlso IsVisible(.Q66_ColorFinish_Paint) Then
                Dim fUnScaledPriceMod As Single = 0.0
                fUnScaledPriceMod += 144
                Dim fPriceMod As Single = fUnScaledPriceMod
                winPMC.SetPriceModValue("Paint - Glass Moulding", fUnScaledPriceMod)
                AddPricingHistory("Paint - Glass Moulding", fUnScaledPriceMod, iUnit, -1.0F, -1, -1.0F, "=", 71603, fPriceMod, Nothing)
            End If
            ' Both "Yes" answers cost the same here, so Same and Different are priced alike for
            ' glass moulding.
            If (.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)") AndAlso IsVisible(.Q66_ColorFinish_Paint) OrElse (.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)") AndAlso IsVisible(.Q66_ColorFinish_Paint) Then
                Dim fUnScaledPriceMod As Single = 0.0
                fUnScaledPriceMod += 289
                Dim fPriceMod As Single = fUnScaledPriceMod
                winPMC.SetPriceModValue("Paint - Glass Moulding", fUnScaledPriceMod)
                AddPricingHistory("Paint - Glass Moulding", fUnScaledPriceMod, iUnit, -1.0F, -1, -1.0F, "=", 71604, fPriceMod, Nothing)
            End If
        End With
    End Sub
#End Region

End Class
