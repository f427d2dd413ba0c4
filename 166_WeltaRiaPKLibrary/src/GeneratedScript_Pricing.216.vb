' Computes price modifiers for price book 8 products as a chain of rule methods, each testing the
' window's stored answers (with IsVisible confirming the question is shown) and then either
' calling the next rule method or writing an amount into a price-mod container. Per-window rules
' write into the supplied winPMC and record iUnit in the pricing history, while the Mastergrain
' rule writes into the shared m_CommonPriceMods and records -1 for the unit. Amounts are either
' constants or come from DataAccess.LookupPricingAttr, keyed by an attribute name, a configuration
' string, a product-type string and m_iPriceBookID. Custom conditions are evaluated at most once
' per winProps: a CFNotSet flag marks whether the matching CF field has been filled, and it is
' cleared after the first CustomCondition call. Each write is paired with an AddPricingHistory
' entry carrying the rule's numeric id and the "=" operator.
Imports WeltaRia.DB
Imports System.Security.Cryptography
Imports WeltaRia.PKLibrary.CalcUtility


Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "PriceBook 8 Full Products"
    ''' <summary>
    ''' Passes control to R74607 when any slab width condition holds. The 32, 34 and 36 conditions
    ''' are tried in that order, each only while the earlier ones were False. The 29 and 35
    ''' conditions are tried only when the call height is exactly 79.5 and its free-entry question
    ''' is visible. Example: with 32 False and 34 True, the 36, 29 and 35 conditions are never
    ''' evaluated, so their CFNotSet flags stay set for any later rule that reads them.
    ''' </summary>
    <JitInPKCachingAttribute> _
     Private Sub GeneratePriceMods_PB8_R74605(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' On first use the condition is computed through CustomCondition and stored on winProps.
        ' Clearing the flag makes later reads reuse the stored value instead of calling again,
        ' whether those reads come from here or from other rules given the same winProps.
        If winProps.CFNotSet_IsSlabCallWidth32 Then
            winProps.CF_IsSlabCallWidth32 = CustomCondition("IsSlabCallWidth32", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_IsSlabCallWidth32 = False
        End If
        Dim bIsTrue As Boolean = winProps.CF_IsSlabCallWidth32
        If Not bIsTrue Then
            If winProps.CFNotSet_IsSlabCallWidth34 Then
                winProps.CF_IsSlabCallWidth34 = CustomCondition("IsSlabCallWidth34", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsSlabCallWidth34 = False
            End If
            bIsTrue = winProps.CF_IsSlabCallWidth34
        End If
        If Not bIsTrue Then
            If winProps.CFNotSet_IsSlabCallWidth36 Then
                winProps.CF_IsSlabCallWidth36 = CustomCondition("IsSlabCallWidth36", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsSlabCallWidth36 = False
            End If
            bIsTrue = winProps.CF_IsSlabCallWidth36
        End If
        If Not bIsTrue Then
            ' This is an exact Single comparison, so a height of 79.49 or 80 fails. In that case
            ' the IsSlabCallWidth29 condition is not evaluated and bIsTrue stays False.
            bIsTrue = ((winProps.DV5_CallHeightValue = 79.5F AndAlso IsVisible(winProps.D5_CallHeightFree)))
            If bIsTrue Then

                If winProps.CFNotSet_IsSlabCallWidth29 Then
                    winProps.CF_IsSlabCallWidth29 = CustomCondition("IsSlabCallWidth29", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth29 = False
                End If
                bIsTrue = winProps.CF_IsSlabCallWidth29
            End If
        End If

        If Not bIsTrue Then
            ' This is the same height test as above. It can only pass when the 29 condition was
            ' reached and returned False, which gives the 35 condition a chance to select this
            ' branch.
            bIsTrue = ((winProps.DV5_CallHeightValue = 79.5F AndAlso IsVisible(winProps.D5_CallHeightFree)))
            If bIsTrue Then

                If winProps.CFNotSet_IsSlabCallWidth35 Then
                    winProps.CF_IsSlabCallWidth35 = CustomCondition("IsSlabCallWidth35", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth35 = False
                End If
                bIsTrue = winProps.CF_IsSlabCallWidth35
            End If
        End If
        ' bIsTrue is True here when any one of the five conditions held. Otherwise this chain
        ' writes no price mod.
        If bIsTrue Then
            GeneratePriceMods_PB8_R74607(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Continues the chain only for the two listed glass-size answers. Any other answer, or a
    ''' hidden glass-size question, ends the chain here.
    ''' </summary>
    <JitInPKCachingAttribute> _
     Private Sub GeneratePriceMods_PB8_R74607(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bIsTrue As Boolean = ((winProps.QV118_DoorPanel_GlassSizeAnswer = "22 x 64" AndAlso IsVisible(winProps.Q118_DoorPanel_GlassSize)))
        If Not bIsTrue Then
            bIsTrue = ((winProps.QV118_DoorPanel_GlassSizeAnswer = "20 x 64" AndAlso IsVisible(winProps.Q118_DoorPanel_GlassSize)))
        End If
        If bIsTrue Then
            GeneratePriceMods_PB8_R74610(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Applies two independent checks, so both, one or neither of the price mods may be written for
    ''' the same unit.
    ''' </summary>
    <JitInPKCachingAttribute> _
     Private Sub GeneratePriceMods_PB8_R74610(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bIsTrue As Boolean = ((winProps.QV64_Screen_ScreenOptionAnswer = "One Screen" AndAlso IsVisible(winProps.Q64_Screen_ScreenOption)))
        If bIsTrue Then
            Dim fltAcculate As Single = 0.0F
            fltAcculate += 152.0F
            ' fOldValueFor74836 is captured after the 152 is added, so the history entry receives
            ' 152 both as the new value and as the recorded old value.
            Dim fOldValueFor74836 As Single = fltAcculate
            winPMC.SetPriceModValue("Screen", fltAcculate)
            AddPricingHistory("Screen", fltAcculate, iUnit, -1, -1, -1, "=", 74836, fOldValueFor74836, False)
        End If
        bIsTrue = ((winProps.QV20_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q20_Frame_InteriorFrameMaterial)))
        If bIsTrue Then
            Dim fltAcculate As Single = 0.0F
            ' The amount stays 0 rather than the call being skipped. A 0 is therefore set and
            ' logged under rule 76239 whenever the interior frame answer is "PVC Capped Inside"
            ' and that question is visible.
            Dim fOldValueFor76239 As Single = fltAcculate
            winPMC.SetPriceModValue("Post Interior Capping", fltAcculate)
            AddPricingHistory("Post Interior Capping", fltAcculate, iUnit, -1, -1, -1, "=", 76239, fOldValueFor76239, False)
        End If
    End Sub
    ''' <summary>
    ''' Works on the shared m_CommonPriceMods rather than a per-unit container and takes no unit, so
    ''' its history rows carry -1 for the unit. The mod is first set to 999999 on every call. It is
    ''' then overwritten by a looked-up amount when the Mastergrain Frame answer is chosen and
    ''' visible; with any other answer the first value remains.
    ''' </summary>
    <JitInPKCachingAttribute> _
     Private Sub GeneratePriceMods_PB8_R76983(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8)
        Dim strPricingConf As String = ""
        Dim strPType As String = ""
        Dim strColor As String = ""
        Dim bIsTrue As Boolean = False
        ' The condition is a constant True, so the first write runs on every call.
        bIsTrue = True
        If bIsTrue Then
            Dim fltAcculate As Single = 0.0F
            fltAcculate += 999999.0F
            Dim fOldValueFor76070 As Single = fltAcculate
            m_CommonPriceMods.SetPriceModValue("Mastergrain Frame", fltAcculate)
            ' When the second branch also runs, a second history row for rule 76976 follows this
            ' one, so both values are recorded in order.
            AddPricingHistory("Mastergrain Frame", fltAcculate, -1, -1, -1, -1, "=", 76070, fOldValueFor76070, False)
        End If
        bIsTrue = ((winProps.QV149_UnitType_MastergrainFrameAnswer = "Mastergrain Frame" AndAlso IsVisible(winProps.Q149_UnitType_MastergrainFrame)))
        If bIsTrue Then
            ' The configuration key joins iPConf and iBasePType with "||"; for example, 12 and 3
            ' give "12||3". The jamb width answer is passed as the product-type argument.
            strPricingConf = winProps.iPConf & "||" & winProps.iBasePType
            strPType = winProps.QV4_Frame_JambWidthAnswer
            strColor = "Mastergrain Frame Upcharge 79"

            Dim fltAcculate As Single = 0.0F
            ' The looked-up value replaces the accumulator outright. The mod therefore becomes
            ' whatever LookupPricingAttr returns for these keys, not a sum with the earlier
            ' 999999.
            fltAcculate = CType(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(strColor, "0", strPricingConf, strPType, m_iPriceBookID)
            Dim fOldValueFor76976 As Single = fltAcculate
            m_CommonPriceMods.SetPriceModValue("Mastergrain Frame", fltAcculate)
            AddPricingHistory("Mastergrain Frame", fltAcculate, -1, -1, -1, -1, "=", 76976, fOldValueFor76976, False)
        End If
    End Sub
    ''' <summary>
    ''' Dispatches on the single paint answer. The four compared strings all differ, so at most one
    ''' of the four sub-rules runs. None runs when the paint question is hidden or holds another
    ''' answer.
    ''' </summary>
    <JitInPKCachingAttribute> _
     Private Sub GeneratePriceMods_PB8_R74143(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bIsTrue As Boolean = ((winProps.QV66_ColorFinish_PaintAnswer = "Exterior" AndAlso IsVisible(winProps.Q66_ColorFinish_Paint)))
        If bIsTrue Then
            GeneratePriceMods_PB8_R74144(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        bIsTrue = ((winProps.QV66_ColorFinish_PaintAnswer = "Interior" AndAlso IsVisible(winProps.Q66_ColorFinish_Paint)))
        If bIsTrue Then
            GeneratePriceMods_PB8_R74146(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        bIsTrue = ((winProps.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q66_ColorFinish_Paint)))
        If bIsTrue Then
            GeneratePriceMods_PB8_R74148(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        bIsTrue = ((winProps.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(winProps.Q66_ColorFinish_Paint)))
        If bIsTrue Then
            GeneratePriceMods_PB8_R74150(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Prices a one-color paint charge for the exterior case. It applies when the exterior paint
    ''' color answer is "Exterior painted all same color" and visible. Failing that, it applies when
    ''' the exterior slab standard color holds any answer other than "Unanswered" or "No Paint".
    ''' </summary>
    <JitInPKCachingAttribute> _
     Private Sub GeneratePriceMods_PB8_R74144(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim strPricingConf As String = ""
        Dim strPType As String = ""
        Dim strColor As String = ""
        Dim bIsTrue As Boolean = ((winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color" AndAlso IsVisible(winProps.Q69_ColorFinish_ExteriorPaintColor)))
        Dim BIsTrueBK1 = bIsTrue
        If Not bIsTrue Then
            ' The slab fallback tests only the stored answer, with no IsVisible check. Both
            ' "Unanswered" and "No Paint" leave bIsTrue False.
            BIsTrueBK1 = (winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer <> "Unanswered")
            bIsTrue = ((BIsTrueBK1 AndAlso winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer <> "No Paint"))
        End If
        If bIsTrue Then
            ' The lookup is keyed by the attribute name, iPType as the configuration, an empty
            ' product type and the price book.
            strPricingConf = winProps.iPType
            strPType = ""
            strColor = "Paint - One Color (New)"

            Dim fltAcculate As Single = 0.0F
            fltAcculate = CType(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(strColor, "0", strPricingConf, strPType, m_iPriceBookID)
            Dim fOldValueFor74141 As Single = fltAcculate
            winPMC.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep (U)", fltAcculate)
            AddPricingHistory("Paint - Slab, Glass Moulding and Sweep (U)", fltAcculate, iUnit, -1, -1, -1, "=", 74141, fOldValueFor74141, False)
        End If
    End Sub
    ''' <summary>
    ''' Mirrors the exterior rule for the interior side. It tests the interior paint color and
    ''' interior slab color answers, but looks up the same "Paint - One Color (New)" attribute,
    ''' writes the same mod key and logs under rule 74145.
    ''' </summary>
    <JitInPKCachingAttribute> _
     Private Sub GeneratePriceMods_PB8_R74146(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim strPricingConf As String = ""
        Dim strPType As String = ""
        Dim strColor As String = ""
        Dim bIsTrue As Boolean = ((winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color" AndAlso IsVisible(winProps.Q71_ColorFinish_InteriorPaintColor)))
        Dim BIsTrueBK1 = bIsTrue
        If Not bIsTrue Then
            BIsTrueBK1 = (winProps.QV76_ColorFinish_InteriorSlabColorAnswer <> "Unanswered")
            bIsTrue = ((BIsTrueBK1 AndAlso winProps.QV76_ColorFinish_InteriorSlabColorAnswer <> "No Paint"))
        End If
        If bIsTrue Then
            strPricingConf = winProps.iPType
            strPType = ""
            strColor = "Paint - One Color (New)"

            Dim fltAcculate As Single = 0.0F
            fltAcculate = CType(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(strColor, "0", strPricingConf, strPType, m_iPriceBookID)
            Dim fOldValueFor74145 As Single = fltAcculate
            winPMC.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep (U)", fltAcculate)
            AddPricingHistory("Paint - Slab, Glass Moulding and Sweep (U)", fltAcculate, iUnit, -1, -1, -1, "=", 74145, fOldValueFor74145, False)
        End If
    End Sub
    ''' <summary>
    ''' The only route here is the same-color paint answer dispatched by R74143. Its own condition
    ''' is fixed True, so it always looks up the two-sided one-color attribute and writes the slab
    ''' paint mod.
    ''' </summary>
    <JitInPKCachingAttribute> _
     Private Sub GeneratePriceMods_PB8_R74148(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim strPricingConf As String = ""
        Dim strPType As String = ""
        Dim strColor As String = ""
        Dim bIsTrue As Boolean = True
        If bIsTrue Then
            strPricingConf = winProps.iPType
            strPType = ""
            strColor = "Paint - Ext_Int One Color (New)"

            Dim fltAcculate As Single = 0.0F
            fltAcculate = CType(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(strColor, "0", strPricingConf, strPType, m_iPriceBookID)
            Dim fOldValueFor74147 As Single = fltAcculate
            winPMC.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep (U)", fltAcculate)
            AddPricingHistory("Paint - Slab, Glass Moulding and Sweep (U)", fltAcculate, iUnit, -1, -1, -1, "=", 74147, fOldValueFor74147, False)
        End If
    End Sub
    ''' <summary>
    ''' Chooses one of four sub-rules from the pair of interior and exterior color answers.
    ''' Different/different goes to R74151, interior different with exterior same goes to R74157,
    ''' interior same with exterior different goes to R74161, and same/same goes to R74164. Each
    ''' answer matches only one string, so at most one sub-rule runs.
    ''' </summary>
    <JitInPKCachingAttribute> _
     Private Sub GeneratePriceMods_PB8_R74150(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bIsTrue As Boolean = ((winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors" AndAlso IsVisible(winProps.Q71_ColorFinish_InteriorPaintColor)))
        Dim BIsTrueBK1 = bIsTrue
        ' When the interior test fails, bIsTrue is already False. Skipping the exterior test
        ' therefore leaves the sub-rule uncalled.
        If BIsTrueBK1 Then

            bIsTrue = (winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors" AndAlso IsVisible(winProps.Q69_ColorFinish_ExteriorPaintColor))
        End If
        If bIsTrue Then
            GeneratePriceMods_PB8_R74151(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        bIsTrue = ((winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors" AndAlso IsVisible(winProps.Q71_ColorFinish_InteriorPaintColor)))
        Dim BIsTrueBK2 = bIsTrue
        If BIsTrueBK2 Then

            bIsTrue = (winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color" AndAlso IsVisible(winProps.Q69_ColorFinish_ExteriorPaintColor))
        End If
        If bIsTrue Then
            GeneratePriceMods_PB8_R74157(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        bIsTrue = ((winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color" AndAlso IsVisible(winProps.Q71_ColorFinish_InteriorPaintColor)))
        Dim BIsTrueBK3 = bIsTrue
        If BIsTrueBK3 Then

            bIsTrue = (winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors" AndAlso IsVisible(winProps.Q69_ColorFinish_ExteriorPaintColor))
        End If
        If bIsTrue Then
            GeneratePriceMods_PB8_R74161(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        bIsTrue = ((winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color" AndAlso IsVisible(winProps.Q71_ColorFinish_InteriorPaintColor)))
        Dim BIsTrueBK4 = bIsTrue
        If BIsTrueBK4 Then

            bIsTrue = (winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color" AndAlso IsVisible(winProps.Q69_ColorFinish_ExteriorPaintColor))
        End If
        If bIsTrue Then
            GeneratePriceMods_PB8_R74164(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Has three stages that all write the same paint mod key. One painted side gives the one-color
    ''' price (rule 74149). Both sides painted with IsProductOneColor_Slab_CompareEI True gives the
    ''' two-sided one-color price (74152). Both painted with that condition False gives the
    ''' two-color price (74153). The stages exclude one another, so at most one write happens, and
    ''' none happens when neither side is painted.
    ''' </summary>
    <JitInPKCachingAttribute> _
     Private Sub GeneratePriceMods_PB8_R74151(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim strPricingConf As String = ""
        Dim strPType As String = ""
        Dim strColor As String = ""
        ' This is the first half of stage one: exterior "No Paint" with an interior answer other
        ' than "Unanswered" or "No Paint". Example: exterior "No Paint" with interior "Unanswered"
        ' gives False both here and in the second half.
        Dim bIsTrue As Boolean = (winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer = "No Paint")
        Dim BIsTrueBK1 = bIsTrue
        If BIsTrueBK1 Then

            bIsTrue = (winProps.QV76_ColorFinish_InteriorSlabColorAnswer <> "Unanswered")
            Dim bIsTrueBK2 = bIsTrue
            If bIsTrueBK2 Then

                bIsTrue = (winProps.QV76_ColorFinish_InteriorSlabColorAnswer <> "No Paint")
            End If
        End If
        ' This is the second half of stage one: exterior painted and interior "No Paint". Together
        ' the two halves mean exactly one side is painted.
        If Not bIsTrue Then
            bIsTrue = (winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer <> "Unanswered")
            bIsTrue = (bIsTrue AndAlso winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer <> "No Paint")
            bIsTrue = (bIsTrue AndAlso winProps.QV76_ColorFinish_InteriorSlabColorAnswer = "No Paint")
        End If
        If bIsTrue Then
            strPricingConf = winProps.iPType
            strPType = ""
            strColor = "Paint - One Color (New)"

            Dim fltAcculate As Single = 0.0F
            fltAcculate = CType(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(strColor, "0", strPricingConf, strPType, m_iPriceBookID)
            Dim fOldValueFor74149 As Single = fltAcculate
            winPMC.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep (U)", fltAcculate)
            AddPricingHistory("Paint - Slab, Glass Moulding and Sweep (U)", fltAcculate, iUnit, -1, -1, -1, "=", 74149, fOldValueFor74149, False)
        End If
        ' Stage two requires both answers to be neither "Unanswered" nor "No Paint". Each nested
        ' test runs only after the previous one passed, and bIsTrue is left False otherwise.
        bIsTrue = (winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer <> "Unanswered")
        Dim BIsTrueBK4 = bIsTrue
        If BIsTrueBK4 Then

            bIsTrue = (winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer <> "No Paint")
        End If
        Dim BIsTrueBK5 = bIsTrue
        If BIsTrueBK5 Then

            bIsTrue = (winProps.QV76_ColorFinish_InteriorSlabColorAnswer <> "Unanswered")
            Dim bIsTrueBK6 = bIsTrue
            If bIsTrueBK6 Then

                bIsTrue = (winProps.QV76_ColorFinish_InteriorSlabColorAnswer <> "No Paint")
            End If
        End If
        If bIsTrue Then
            ' The custom condition is evaluated here at most once. Stage three reads the same
            ' cached field, so its negation sees the identical result.
            If winProps.CFNotSet_IsProductOneColor_Slab_CompareEI Then
                winProps.CF_IsProductOneColor_Slab_CompareEI = CustomCondition("IsProductOneColor_Slab_CompareEI", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsProductOneColor_Slab_CompareEI = False
            End If
            bIsTrue = winProps.CF_IsProductOneColor_Slab_CompareEI
        End If
        If bIsTrue Then
            strPricingConf = winProps.iPType
            strPType = ""
            strColor = "Paint - Ext_Int One Color (New)"

            Dim fltAcculate As Single = 0.0F
            fltAcculate = CType(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(strColor, "0", strPricingConf, strPType, m_iPriceBookID)
            Dim fOldValueFor74152 As Single = fltAcculate
            winPMC.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep (U)", fltAcculate)
            AddPricingHistory("Paint - Slab, Glass Moulding and Sweep (U)", fltAcculate, iUnit, -1, -1, -1, "=", 74152, fOldValueFor74152, False)
        End If
        ' Stage three repeats the both-painted test and then takes the opposite of the cached
        ' comparison. Exactly one of stages two and three therefore fires whenever both sides are
        ' painted.
        bIsTrue = (winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer <> "Unanswered")
        Dim BIsTrueBK7 = bIsTrue
        If BIsTrueBK7 Then

            bIsTrue = (winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer <> "No Paint")
        End If
        Dim BIsTrueBK8 = bIsTrue
        If BIsTrueBK8 Then

            bIsTrue = (winProps.QV76_ColorFinish_InteriorSlabColorAnswer <> "Unanswered")
            Dim bIsTrueBK9 = bIsTrue
            If bIsTrueBK9 Then

                bIsTrue = (winProps.QV76_ColorFinish_InteriorSlabColorAnswer <> "No Paint")
            End If
        End If
        If bIsTrue Then
            If winProps.CFNotSet_IsProductOneColor_Slab_CompareEI Then
                winProps.CF_IsProductOneColor_Slab_CompareEI = CustomCondition("IsProductOneColor_Slab_CompareEI", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsProductOneColor_Slab_CompareEI = False
            End If
            bIsTrue = Not winProps.CF_IsProductOneColor_Slab_CompareEI
        End If
        If bIsTrue Then
            strPricingConf = winProps.iPType
            strPType = ""
            ' The two-color attribute is chosen only in this stage. History id 74153 distinguishes
            ' this write from the other two stages, which set the same mod key.
            strColor = "Paint - Ext_Int 2 Colors (New)"

            Dim fltAcculate As Single = 0.0F
            fltAcculate = CType(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(strColor, "0", strPricingConf, strPType, m_iPriceBookID)
            Dim fOldValueFor74153 As Single = fltAcculate
            winPMC.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep (U)", fltAcculate)
            AddPricingHistory("Paint - Slab, Glass Moulding and Sweep (U)", fltAcculate, iUnit, -1, -1, -1, "=", 74153, fOldValueFor74153, False)
        End If
    End Sub
#End Region

End Class
