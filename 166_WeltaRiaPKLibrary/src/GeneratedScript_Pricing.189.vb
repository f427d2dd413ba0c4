' Prices the frame-extension options of one window. It reads the answers on the first
' WindowInfo_PB8 passed in and tests them against a fixed series of condition blocks. For each
' block that holds, it looks up an adder with DataAccess.LookupPricingAttr, stores it in
' m_CommonPriceMods under "Exterior Frame Extension" or "Interior Frame Extension", and records it
' with AddPricingHistory. The exterior blocks cover wood, PVC and "Aluminum Capped Outside"
' frames, split by custom versus preset extension widths and by single versus other
' configurations; the interior blocks split by material and at a 2 inch width. Blocks run top to
' bottom without stopping one another, so several can fire for one window and write the same
' price-mod key in turn. Apart from m_CommonPriceMods, the only state carried between blocks is
' the IsFrameExtended result cached on wrapProps.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region " *** FORMULAS *** "

#Region " *** DEFAULTS *** "

    ''' <summary>
    ''' The method returns nothing; its results are the values written to m_CommonPriceMods and the
    ''' entries added to the pricing history. Only element 0 of lWinInfos is read for the
    ''' conditions. wrapProps is both read and written, because it holds the once-only cache of the
    ''' IsFrameExtended custom condition.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB8_S2(ByVal wrapProps As WrapInfo_PB8, _
        ByVal lWsInfos As WindowSetInfo_PB8(), _
        ByVal lWinInfos As WindowInfo_PB8(), _
        ByVal lGaInfos As GrilleAppInfo_PB8(), _
        ByVal lGlassInfos As GlassInfo_PB8()())
        ' Holds the adder looked up by the block that just matched. It is declared As Single, so
        ' SetPriceModValue and AddPricingHistory both receive a Single.
        Dim dblAdderPrice As Single
        ' Copy of the adder taken right after the lookup and passed to AddPricingHistory as the
        ' before-CF amount. Nothing changes dblAdderPrice between the copy and the history call,
        ' so both amounts recorded by each block are equal.
        Dim dblAdderPriceBeforeCF As Single
        ' sgt, sgv and sat are the three keys passed to LookupPricingAttr. Every matching block
        ' assigns all three before its lookup, so no key from one block carries into the next. sgt
        ' and sgv receive integers through implicit conversion to String; for example, an enum
        ' value of 2 becomes "2".
        Dim sgt As String = ""
        Dim sgv As String = ""
        Dim sat As String = ""
        ' Shared by every block. Each block starts with a plain assignment rather than an AndAlso
        ' on the previous value, so one block's outcome never feeds the next block's test.
        Dim bCondition As Boolean
        Dim winInfo As WindowInfo_PB8
        Dim grilleAppInfo As GrilleAppInfo_PB8
        Dim wsInfo As WindowSetInfo_PB8 = Nothing
        ' Indexing element 0 means lWinInfos, lGaInfos and lWsInfos must each hold at least one
        ' element. Otherwise an IndexOutOfRangeException is thrown before any pricing happens.
        winInfo = lWinInfos(0)
        grilleAppInfo = lGaInfos(0)
        wsInfo = lWsInfos(0)

        'Exterior Extension
        bCondition = (winInfo.iPConf = ProductConfigurations.Single AndAlso Not (String.IsNullOrEmpty(winInfo.sPType) = False AndAlso winInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0))
        ' These answers are compared with the VB = operator, which treats Nothing as an empty
        ' string. An unanswered question therefore just fails the match instead of throwing.
        bCondition = bCondition AndAlso winInfo.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
        ' The bound is inclusive: an overall width of exactly 9.75 passes here. A width of 9.76
        ' fails, and it can only qualify through the "over 2" blocks further down, which test >
        ' 9.75.
        bCondition = bCondition AndAlso winInfo.QV31_Frame_CustomJambOverallWidthFloatValue <= 9.75
        bCondition = bCondition AndAlso winInfo.QV30_Frame_CustomExteriorJambExtensionWidthAnswer = "Extend all to the exterior"
        bCondition = bCondition AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Wood"
        ' Alternative B runs only when A failed. It rebuilds bCondition from scratch rather than
        ' extending A's result.
        If Not bCondition Then
            bCondition = (winInfo.iPConf = ProductConfigurations.Single AndAlso Not (String.IsNullOrEmpty(winInfo.sPType) = False AndAlso winInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0))
            ' B ignores the jamb-width answer and the exterior-width choice. Only configuration,
            ' product type, depth and material gate it, and the custom condition decides the rest.
            ' Example: a depth of 2.5 passes this test, 2.51 fails it.
            bCondition = bCondition AndAlso winInfo.QV28_Frame_CustomExteriorJambExtensionDepthFloatValue <= 2.5
            bCondition = bCondition AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Wood"
            If bCondition Then
                ' CFNotSet_IsFrameExtended works as a not-yet-computed flag on wrapProps.
                ' CustomCondition is called only while the flag is True, and the flag is then
                ' cleared. Every later B alternative in this method therefore reuses
                ' CF_IsFrameExtended instead of calling CustomCondition again.
                If wrapProps.CFNotSet_IsFrameExtended Then
                    ' The evaluation happens at whichever block first reaches this point, using
                    ' m_CommonPriceMods and m_iPriceBookID as they stand then. Earlier blocks may
                    ' already have written to m_CommonPriceMods, so reordering blocks changes the
                    ' state present when the condition is first computed.
                    wrapProps.CF_IsFrameExtended = CustomCondition("IsFrameExtended", New NonCS_Pricing.CustomPricingConditionParam(m_CommonPriceMods, m_iPriceBookID))
                    wrapProps.CFNotSet_IsFrameExtended = False
                End If
                ' Once B's gating tests pass, the cached custom result alone decides the block. A
                ' False here falls through to alternative C.
                bCondition = wrapProps.CF_IsFrameExtended
            End If
        End If
        ' Alternative C is tried when A and B both failed, including when B's gate passed but the
        ' custom condition returned False.
        If Not bCondition Then
            bCondition = (winInfo.iPConf = ProductConfigurations.Single AndAlso Not (String.IsNullOrEmpty(winInfo.sPType) = False AndAlso winInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0))
            bCondition = bCondition AndAlso winInfo.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
            bCondition = bCondition AndAlso winInfo.QV30_Frame_CustomExteriorJambExtensionWidthAnswer = "Custom"
            ' C needs a depth strictly above 2.5, the complement of B's depth test. It also
            ' requires the "Custom" exterior-width choice instead of "Extend all to the exterior".
            bCondition = bCondition AndAlso winInfo.QV28_Frame_CustomExteriorJambExtensionDepthFloatValue > 2.5
            bCondition = bCondition AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Wood"
        End If
        ' There is no Else. A block that fails leaves the price mod as earlier blocks left it.
        If bCondition Then
            ' Single configurations key the lookup on the base product type alone, with sgv empty.
            ' The non-single wood and aluminum blocks put the configuration in sgt and the base
            ' type in sgv.
            sgt = CInt(winInfo.iBasePType)
            sgv = String.Empty
            sat = "Ext Extension - Wood half to 2"
            ' sat names the price attribute, the "0" argument is the same in every lookup here,
            ' and m_iPriceBookID is passed with each lookup.
            dblAdderPrice = DataAccess.LookupPricingAttr(sat, "0", sgt, sgv, m_iPriceBookID)
            dblAdderPriceBeforeCF = dblAdderPrice
            ' Every exterior block writes the same "Exterior Frame Extension" key. If two blocks
            ' both match, SetPriceModValue is called twice, and the later call comes from the
            ' block further down.
            m_CommonPriceMods.SetPriceModValue("Exterior Frame Extension", dblAdderPrice)
            ' Only the price name, the two amounts and the integer constant vary between blocks;
            ' each block passes its own constant. The -1 values, SubUnitTypes.Undefined, "=" and
            ' False are identical across all calls in this method.
            Me.AddPricingHistory("Exterior Frame Extension", dblAdderPrice, -1, -1, SubUnitTypes.Undefined, -1, "=", 71587, dblAdderPriceBeforeCF, False)
        End If

        ' Non-single counterpart of the block above, with the same three alternatives. The first
        ' block requires Single in every alternative and this one requires not Single, so at most
        ' one of the pair can match a window.
        bCondition = (winInfo.iPConf <> ProductConfigurations.Single AndAlso Not (String.IsNullOrEmpty(winInfo.sPType) = False AndAlso winInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0))
        bCondition = bCondition AndAlso winInfo.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
        bCondition = bCondition AndAlso winInfo.QV31_Frame_CustomJambOverallWidthFloatValue <= 9.75
        bCondition = bCondition AndAlso winInfo.QV30_Frame_CustomExteriorJambExtensionWidthAnswer = "Extend all to the exterior"
        bCondition = bCondition AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Wood"
        If Not bCondition Then
            bCondition = (winInfo.iPConf <> ProductConfigurations.Single AndAlso Not (String.IsNullOrEmpty(winInfo.sPType) = False AndAlso winInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0))
            bCondition = bCondition AndAlso winInfo.QV28_Frame_CustomExteriorJambExtensionDepthFloatValue <= 2.5
            bCondition = bCondition AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Wood"
            If bCondition Then
                ' Shares the cache with the first block: if the single wood block already
                ' evaluated the condition, this reuses the stored result.
                If wrapProps.CFNotSet_IsFrameExtended Then
                    wrapProps.CF_IsFrameExtended = CustomCondition("IsFrameExtended", New NonCS_Pricing.CustomPricingConditionParam(m_CommonPriceMods, m_iPriceBookID))
                    wrapProps.CFNotSet_IsFrameExtended = False
                End If
                bCondition = wrapProps.CF_IsFrameExtended
            End If
        End If
        If Not bCondition Then
            bCondition = (winInfo.iPConf <> ProductConfigurations.Single AndAlso Not (String.IsNullOrEmpty(winInfo.sPType) = False AndAlso winInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0))
            bCondition = bCondition AndAlso winInfo.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
            bCondition = bCondition AndAlso winInfo.QV30_Frame_CustomExteriorJambExtensionWidthAnswer = "Custom"
            bCondition = bCondition AndAlso winInfo.QV28_Frame_CustomExteriorJambExtensionDepthFloatValue > 2.5
            bCondition = bCondition AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Wood"
        End If
        If bCondition Then
            ' The non-single lookup puts the configuration in sgt and the base product type in
            ' sgv. For example, a configuration with enum value 3 and a base type of 5 looks up
            ' sgt "3" and sgv "5".
            sgt = CInt(winInfo.iPConf)
            sgv = CInt(winInfo.iBasePType)
            sat = "Ext Extension - Wood w.Sidelite under "
            dblAdderPrice = DataAccess.LookupPricingAttr(sat, "0", sgt, sgv, m_iPriceBookID)
            dblAdderPriceBeforeCF = dblAdderPrice
            m_CommonPriceMods.SetPriceModValue("Exterior Frame Extension", dblAdderPrice)
            Me.AddPricingHistory("Exterior Frame Extension", dblAdderPrice, -1, -1, SubUnitTypes.Undefined, -1, "=", 71588, dblAdderPriceBeforeCF, False)
        End If

        ' PVC block for a visible frame-thickness answer of exactly 1 1/4 inch. It has no Single
        ' test, so it applies to every configuration; its three alternatives otherwise mirror the
        ' wood blocks.
        bCondition = Not (String.IsNullOrEmpty(winInfo.sPType) = False AndAlso winInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
        ' The doubled quote inside the literal is one quote character, so the expected answer is 1
        ' 1/4 followed by an inch mark. IsVisible must also hold for the thickness question; a
        ' hidden question with that answer does not match.
        bCondition = bCondition AndAlso winInfo.QV17_Frame_FrameThicknessAnswer = "1 1/4""" AndAlso IsVisible(winInfo.Q17_Frame_FrameThickness)
        bCondition = bCondition AndAlso winInfo.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
        bCondition = bCondition AndAlso winInfo.QV31_Frame_CustomJambOverallWidthFloatValue <= 9.75
        bCondition = bCondition AndAlso winInfo.QV30_Frame_CustomExteriorJambExtensionWidthAnswer = "Extend all to the exterior"
        bCondition = bCondition AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC"
        If Not bCondition Then
            bCondition = Not (String.IsNullOrEmpty(winInfo.sPType) = False AndAlso winInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
            bCondition = bCondition AndAlso winInfo.QV17_Frame_FrameThicknessAnswer = "1 1/4""" AndAlso IsVisible(winInfo.Q17_Frame_FrameThickness)
            ' Same depth-only gate as the wood blocks, plus the thickness test. The shared
            ' IsFrameExtended cache is reused if an earlier block already computed it.
            bCondition = bCondition AndAlso winInfo.QV28_Frame_CustomExteriorJambExtensionDepthFloatValue <= 2.5
            bCondition = bCondition AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC"
            If bCondition Then
                If wrapProps.CFNotSet_IsFrameExtended Then
                    wrapProps.CF_IsFrameExtended = CustomCondition("IsFrameExtended", New NonCS_Pricing.CustomPricingConditionParam(m_CommonPriceMods, m_iPriceBookID))
                    wrapProps.CFNotSet_IsFrameExtended = False
                End If
                bCondition = wrapProps.CF_IsFrameExtended
            End If
        End If
        If Not bCondition Then
            bCondition = Not (String.IsNullOrEmpty(winInfo.sPType) = False AndAlso winInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
            bCondition = bCondition AndAlso winInfo.QV17_Frame_FrameThicknessAnswer = "1 1/4""" AndAlso IsVisible(winInfo.Q17_Frame_FrameThickness)
            bCondition = bCondition AndAlso winInfo.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
            bCondition = bCondition AndAlso winInfo.QV30_Frame_CustomExteriorJambExtensionWidthAnswer = "Custom"
            ' As in the wood blocks, C needs the "Custom" exterior-width choice with depth above
            ' 2.5, here combined with the 1 1/4 inch thickness.
            bCondition = bCondition AndAlso winInfo.QV28_Frame_CustomExteriorJambExtensionDepthFloatValue > 2.5
            bCondition = bCondition AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC"
        End If
        If bCondition Then
            ' Here the base product type goes in sgt and the configuration in sgv, the reverse of
            ' the non-single wood and aluminum blocks. Swapping them changes which row the lookup
            ' asks for.
            sgt = CInt(winInfo.iBasePType)
            sgv = CInt(winInfo.iPConf)
            sat = "Ext Extension - PVC under 2 1 1_4"
            dblAdderPrice = DataAccess.LookupPricingAttr(sat, "0", sgt, sgv, m_iPriceBookID)
            dblAdderPriceBeforeCF = dblAdderPrice
            m_CommonPriceMods.SetPriceModValue("Exterior Frame Extension", dblAdderPrice)
            Me.AddPricingHistory("Exterior Frame Extension", dblAdderPrice, -1, -1, SubUnitTypes.Undefined, -1, "=", 71589, dblAdderPriceBeforeCF, False)
        End If

        ' Counterpart of the previous PVC block for any visible thickness answer other than 1 1/4
        ' inch, including an empty one, as long as the question is visible. One block requires the
        ' answer to be equal and the other unequal, so they never both match.
        bCondition = Not (String.IsNullOrEmpty(winInfo.sPType) = False AndAlso winInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
        bCondition = bCondition AndAlso winInfo.QV17_Frame_FrameThicknessAnswer <> "1 1/4""" AndAlso IsVisible(winInfo.Q17_Frame_FrameThickness)
        bCondition = bCondition AndAlso winInfo.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
        bCondition = bCondition AndAlso winInfo.QV31_Frame_CustomJambOverallWidthFloatValue <= 9.75
        bCondition = bCondition AndAlso winInfo.QV30_Frame_CustomExteriorJambExtensionWidthAnswer = "Extend all to the exterior"
        bCondition = bCondition AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC"
        If Not bCondition Then
            bCondition = Not (String.IsNullOrEmpty(winInfo.sPType) = False AndAlso winInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
            bCondition = bCondition AndAlso winInfo.QV17_Frame_FrameThicknessAnswer <> "1 1/4""" AndAlso IsVisible(winInfo.Q17_Frame_FrameThickness)
            ' The depth bound is inclusive here too, so a depth of exactly 2.5 goes through the
            ' custom condition rather than alternative C.
            bCondition = bCondition AndAlso winInfo.QV28_Frame_CustomExteriorJambExtensionDepthFloatValue <= 2.5
            bCondition = bCondition AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC"
            If bCondition Then
                If wrapProps.CFNotSet_IsFrameExtended Then
                    wrapProps.CF_IsFrameExtended = CustomCondition("IsFrameExtended", New NonCS_Pricing.CustomPricingConditionParam(m_CommonPriceMods, m_iPriceBookID))
                    wrapProps.CFNotSet_IsFrameExtended = False
                End If
                bCondition = wrapProps.CF_IsFrameExtended
            End If
        End If
        If Not bCondition Then
            bCondition = Not (String.IsNullOrEmpty(winInfo.sPType) = False AndAlso winInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
            bCondition = bCondition AndAlso winInfo.QV17_Frame_FrameThicknessAnswer <> "1 1/4""" AndAlso IsVisible(winInfo.Q17_Frame_FrameThickness)
            bCondition = bCondition AndAlso winInfo.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
            bCondition = bCondition AndAlso winInfo.QV30_Frame_CustomExteriorJambExtensionWidthAnswer = "Custom"
            bCondition = bCondition AndAlso winInfo.QV28_Frame_CustomExteriorJambExtensionDepthFloatValue > 2.5
            bCondition = bCondition AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC"
        End If
        ' Same key order as the 1 1/4 inch PVC block, base type first and configuration second;
        ' only the attribute name differs.
        If bCondition Then
            sgt = CInt(winInfo.iBasePType)
            sgv = CInt(winInfo.iPConf)
            sat = "Ext Extension - PVC under 2 1 1_2 and thicker"
            dblAdderPrice = DataAccess.LookupPricingAttr(sat, "0", sgt, sgv, m_iPriceBookID)
            dblAdderPriceBeforeCF = dblAdderPrice
            m_CommonPriceMods.SetPriceModValue("Exterior Frame Extension", dblAdderPrice)
            Me.AddPricingHistory("Exterior Frame Extension", dblAdderPrice, -1, -1, SubUnitTypes.Undefined, -1, "=", 72296, dblAdderPriceBeforeCF, False)
        End If

        ' Aluminum-capped block for Single configurations. It has the same alternatives and Single
        ' split as the wood blocks, with "Aluminum Capped Outside" as the exterior material.
        bCondition = (winInfo.iPConf = ProductConfigurations.Single AndAlso Not (String.IsNullOrEmpty(winInfo.sPType) = False AndAlso winInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0))
        bCondition = bCondition AndAlso winInfo.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
        bCondition = bCondition AndAlso winInfo.QV31_Frame_CustomJambOverallWidthFloatValue <= 9.75
        bCondition = bCondition AndAlso winInfo.QV30_Frame_CustomExteriorJambExtensionWidthAnswer = "Extend all to the exterior"
        bCondition = bCondition AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside"
        If Not bCondition Then
            bCondition = (winInfo.iPConf = ProductConfigurations.Single AndAlso Not (String.IsNullOrEmpty(winInfo.sPType) = False AndAlso winInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0))
            ' If a wood or PVC block already triggered the evaluation, this gate reuses that
            ' stored IsFrameExtended value even though the material differs.
            bCondition = bCondition AndAlso winInfo.QV28_Frame_CustomExteriorJambExtensionDepthFloatValue <= 2.5
            bCondition = bCondition AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside"
            If bCondition Then
                If wrapProps.CFNotSet_IsFrameExtended Then
                    wrapProps.CF_IsFrameExtended = CustomCondition("IsFrameExtended", New NonCS_Pricing.CustomPricingConditionParam(m_CommonPriceMods, m_iPriceBookID))
                    wrapProps.CFNotSet_IsFrameExtended = False
                End If
                bCondition = wrapProps.CF_IsFrameExtended
            End If
        End If
        If Not bCondition Then
            bCondition = (winInfo.iPConf = ProductConfigurations.Single AndAlso Not (String.IsNullOrEmpty(winInfo.sPType) = False AndAlso winInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0))
            bCondition = bCondition AndAlso winInfo.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
            bCondition = bCondition AndAlso winInfo.QV30_Frame_CustomExteriorJambExtensionWidthAnswer = "Custom"
            bCondition = bCondition AndAlso winInfo.QV28_Frame_CustomExteriorJambExtensionDepthFloatValue > 2.5
            bCondition = bCondition AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside"
        End If
        ' Like the single wood block, this keys on the base product type alone with an empty sgv.
        If bCondition Then
            sgt = CInt(winInfo.iBasePType)
            sgv = String.Empty
            sat = "Ext Extension - White ALUM under 2"
            dblAdderPrice = DataAccess.LookupPricingAttr(sat, "0", sgt, sgv, m_iPriceBookID)
            dblAdderPriceBeforeCF = dblAdderPrice
            m_CommonPriceMods.SetPriceModValue("Exterior Frame Extension", dblAdderPrice)
            Me.AddPricingHistory("Exterior Frame Extension", dblAdderPrice, -1, -1, SubUnitTypes.Undefined, -1, "=", 71590, dblAdderPriceBeforeCF, False)
        End If

        ' Non-single aluminum counterpart. It excludes Single, so it and the block above never
        ' both match.
        bCondition = (winInfo.iPConf <> ProductConfigurations.Single AndAlso Not (String.IsNullOrEmpty(winInfo.sPType) = False AndAlso winInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0))
        bCondition = bCondition AndAlso winInfo.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
        bCondition = bCondition AndAlso winInfo.QV31_Frame_CustomJambOverallWidthFloatValue <= 9.75
        bCondition = bCondition AndAlso winInfo.QV30_Frame_CustomExteriorJambExtensionWidthAnswer = "Extend all to the exterior"
        bCondition = bCondition AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside"
        If Not bCondition Then
            bCondition = (winInfo.iPConf <> ProductConfigurations.Single AndAlso Not (String.IsNullOrEmpty(winInfo.sPType) = False AndAlso winInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0))
            bCondition = bCondition AndAlso winInfo.QV28_Frame_CustomExteriorJambExtensionDepthFloatValue <= 2.5
            bCondition = bCondition AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside"
            If bCondition Then
                If wrapProps.CFNotSet_IsFrameExtended Then
                    wrapProps.CF_IsFrameExtended = CustomCondition("IsFrameExtended", New NonCS_Pricing.CustomPricingConditionParam(m_CommonPriceMods, m_iPriceBookID))
                    wrapProps.CFNotSet_IsFrameExtended = False
                End If
                bCondition = wrapProps.CF_IsFrameExtended
            End If
        End If
        If Not bCondition Then
            bCondition = (winInfo.iPConf <> ProductConfigurations.Single AndAlso Not (String.IsNullOrEmpty(winInfo.sPType) = False AndAlso winInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0))
            bCondition = bCondition AndAlso winInfo.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
            bCondition = bCondition AndAlso winInfo.QV30_Frame_CustomExteriorJambExtensionWidthAnswer = "Custom"
            bCondition = bCondition AndAlso winInfo.QV28_Frame_CustomExteriorJambExtensionDepthFloatValue > 2.5
            bCondition = bCondition AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside"
        End If
        If bCondition Then
            ' Configuration first, base type second, matching the other non-single blocks except
            ' PVC.
            sgt = CInt(winInfo.iPConf)
            sgv = CInt(winInfo.iBasePType)
            sat = "Ext Extension - White ALUM w.Sidelite under 2"
            dblAdderPrice = DataAccess.LookupPricingAttr(sat, "0", sgt, sgv, m_iPriceBookID)
            dblAdderPriceBeforeCF = dblAdderPrice
            m_CommonPriceMods.SetPriceModValue("Exterior Frame Extension", dblAdderPrice)
            Me.AddPricingHistory("Exterior Frame Extension", dblAdderPrice, -1, -1, SubUnitTypes.Undefined, -1, "=", 71591, dblAdderPriceBeforeCF, False)
        End If

        ' Preset-width wood block for the 9 3/4 inch answer extended to the exterior. Unlike the
        ' custom-width blocks, it has a single alternative, no Single split and no custom
        ' condition, and it does not look at frame thickness.
        bCondition = Not (String.IsNullOrEmpty(winInfo.sPType) = False AndAlso winInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
        bCondition = bCondition AndAlso winInfo.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
        ' The preset answer contains an escaped inch mark. It must match the stored answer text
        ' exactly, 9 3/4" (Extended to Exterior), under the = operator.
        bCondition = bCondition AndAlso winInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "9 3/4"" (Extended to Exterior)"
        bCondition = bCondition AndAlso winInfo.QV30_Frame_CustomExteriorJambExtensionWidthAnswer = "Extend all to the exterior"
        bCondition = bCondition AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Wood"
        If bCondition Then
            ' For preset widths, every configuration, single or not, passes the configuration in
            ' sgt and the base product type in sgv.
            sgt = CInt(winInfo.iPConf)
            sgv = CInt(winInfo.iBasePType)
            sat = "Ext Extension 975 Wood 1.25"
            dblAdderPrice = DataAccess.LookupPricingAttr(sat, "0", sgt, sgv, m_iPriceBookID)
            dblAdderPriceBeforeCF = dblAdderPrice
            m_CommonPriceMods.SetPriceModValue("Exterior Frame Extension", dblAdderPrice)
            Me.AddPricingHistory("Exterior Frame Extension", dblAdderPrice, -1, -1, SubUnitTypes.Undefined, -1, "=", 79626, dblAdderPriceBeforeCF, False)
        End If

        ' Same as the previous block for the 9 1/4 inch preset. The two preset answers exclude
        ' each other, so at most one of the pair fires.
        bCondition = Not (String.IsNullOrEmpty(winInfo.sPType) = False AndAlso winInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
        bCondition = bCondition AndAlso winInfo.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
        bCondition = bCondition AndAlso winInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "9 1/4"" (Extended to Exterior)"
        bCondition = bCondition AndAlso winInfo.QV30_Frame_CustomExteriorJambExtensionWidthAnswer = "Extend all to the exterior"
        bCondition = bCondition AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Wood"
        If bCondition Then
            sgt = CInt(winInfo.iPConf)
            sgv = CInt(winInfo.iBasePType)
            sat = "Ext Extension 925 Wood 1.25"
            dblAdderPrice = DataAccess.LookupPricingAttr(sat, "0", sgt, sgv, m_iPriceBookID)
            dblAdderPriceBeforeCF = dblAdderPrice
            m_CommonPriceMods.SetPriceModValue("Exterior Frame Extension", dblAdderPrice)
            Me.AddPricingHistory("Exterior Frame Extension", dblAdderPrice, -1, -1, SubUnitTypes.Undefined, -1, "=", 79633, dblAdderPriceBeforeCF, False)
        End If

        ' PVC preset blocks split by thickness. This block and the next require the thickness
        ' answer to be exactly 1 1/4 inch and the question to be visible.
        bCondition = Not (String.IsNullOrEmpty(winInfo.sPType) = False AndAlso winInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
        bCondition = bCondition AndAlso winInfo.QV17_Frame_FrameThicknessAnswer = "1 1/4""" AndAlso IsVisible(winInfo.Q17_Frame_FrameThickness)
        bCondition = bCondition AndAlso winInfo.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
        bCondition = bCondition AndAlso winInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "9 3/4"" (Extended to Exterior)"
        bCondition = bCondition AndAlso winInfo.QV30_Frame_CustomExteriorJambExtensionWidthAnswer = "Extend all to the exterior"
        bCondition = bCondition AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC"
        If bCondition Then
            sgt = CInt(winInfo.iPConf)
            sgv = CInt(winInfo.iBasePType)
            sat = "Ext Extension 975 PVC 1.25"
            dblAdderPrice = DataAccess.LookupPricingAttr(sat, "0", sgt, sgv, m_iPriceBookID)
            dblAdderPriceBeforeCF = dblAdderPrice
            m_CommonPriceMods.SetPriceModValue("Exterior Frame Extension", dblAdderPrice)
            Me.AddPricingHistory("Exterior Frame Extension", dblAdderPrice, -1, -1, SubUnitTypes.Undefined, -1, "=", 79627, dblAdderPriceBeforeCF, False)
        End If

        ' The 9 1/4 inch PVC preset at 1 1/4 inch thickness. It differs from the block above only
        ' in the preset answer and the attribute name.
        bCondition = Not (String.IsNullOrEmpty(winInfo.sPType) = False AndAlso winInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
        bCondition = bCondition AndAlso winInfo.QV17_Frame_FrameThicknessAnswer = "1 1/4""" AndAlso IsVisible(winInfo.Q17_Frame_FrameThickness)
        bCondition = bCondition AndAlso winInfo.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
        bCondition = bCondition AndAlso winInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "9 1/4"" (Extended to Exterior)"
        bCondition = bCondition AndAlso winInfo.QV30_Frame_CustomExteriorJambExtensionWidthAnswer = "Extend all to the exterior"
        bCondition = bCondition AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC"
        If bCondition Then
            sgt = CInt(winInfo.iPConf)
            sgv = CInt(winInfo.iBasePType)
            sat = "Ext Extension 925 PVC 1.25"
            dblAdderPrice = DataAccess.LookupPricingAttr(sat, "0", sgt, sgv, m_iPriceBookID)
            dblAdderPriceBeforeCF = dblAdderPrice
            m_CommonPriceMods.SetPriceModValue("Exterior Frame Extension", dblAdderPrice)
            Me.AddPricingHistory("Exterior Frame Extension", dblAdderPrice, -1, -1, SubUnitTypes.Undefined, -1, "=", 79634, dblAdderPriceBeforeCF, False)
        End If

        ' PVC preset blocks for other thicknesses. Unlike the custom-width PVC blocks, this block
        ' and the next test only that the thickness answer differs from 1 1/4 inch and do not call
        ' IsVisible. A hidden thickness question with any other answer, or none, still qualifies.
        bCondition = Not (String.IsNullOrEmpty(winInfo.sPType) = False AndAlso winInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
        bCondition = bCondition AndAlso winInfo.QV17_Frame_FrameThicknessAnswer <> "1 1/4"""
        bCondition = bCondition AndAlso winInfo.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
        bCondition = bCondition AndAlso winInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "9 1/4"" (Extended to Exterior)"
        bCondition = bCondition AndAlso winInfo.QV30_Frame_CustomExteriorJambExtensionWidthAnswer = "Extend all to the exterior"
        bCondition = bCondition AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC"
        If bCondition Then
            sgt = CInt(winInfo.iPConf)
            sgv = CInt(winInfo.iBasePType)
            sat = "Ext Extension 925 PVC 1.365 1.625"
            dblAdderPrice = DataAccess.LookupPricingAttr(sat, "0", sgt, sgv, m_iPriceBookID)
            dblAdderPriceBeforeCF = dblAdderPrice
            m_CommonPriceMods.SetPriceModValue("Exterior Frame Extension", dblAdderPrice)
            Me.AddPricingHistory("Exterior Frame Extension", dblAdderPrice, -1, -1, SubUnitTypes.Undefined, -1, "=", 79636, dblAdderPriceBeforeCF, False)
        End If

        ' The 9 3/4 inch counterpart of the block above. Its thickness test and key layout are the
        ' same.
        bCondition = Not (String.IsNullOrEmpty(winInfo.sPType) = False AndAlso winInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
        bCondition = bCondition AndAlso winInfo.QV17_Frame_FrameThicknessAnswer <> "1 1/4"""
        bCondition = bCondition AndAlso winInfo.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
        bCondition = bCondition AndAlso winInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "9 3/4"" (Extended to Exterior)"
        bCondition = bCondition AndAlso winInfo.QV30_Frame_CustomExteriorJambExtensionWidthAnswer = "Extend all to the exterior"
        bCondition = bCondition AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC"
        If bCondition Then
            sgt = CInt(winInfo.iPConf)
            sgv = CInt(winInfo.iBasePType)
            sat = "Ext Extension 975 PVC 1.365 1.625"
            dblAdderPrice = DataAccess.LookupPricingAttr(sat, "0", sgt, sgv, m_iPriceBookID)
            dblAdderPriceBeforeCF = dblAdderPrice
            m_CommonPriceMods.SetPriceModValue("Exterior Frame Extension", dblAdderPrice)
            Me.AddPricingHistory("Exterior Frame Extension", dblAdderPrice, -1, -1, SubUnitTypes.Undefined, -1, "=", 79637, dblAdderPriceBeforeCF, False)
        End If

        ' Aluminum preset blocks, 9 1/4 inch here and 9 3/4 inch next. There is no thickness test,
        ' and keys follow the other preset blocks.
        bCondition = Not (String.IsNullOrEmpty(winInfo.sPType) = False AndAlso winInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
        bCondition = bCondition AndAlso winInfo.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
        bCondition = bCondition AndAlso winInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "9 1/4"" (Extended to Exterior)"
        bCondition = bCondition AndAlso winInfo.QV30_Frame_CustomExteriorJambExtensionWidthAnswer = "Extend all to the exterior"
        bCondition = bCondition AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside"
        If bCondition Then
            sgt = CInt(winInfo.iPConf)
            sgv = CInt(winInfo.iBasePType)
            sat = "Ext Extension 925 ALU"
            dblAdderPrice = DataAccess.LookupPricingAttr(sat, "0", sgt, sgv, m_iPriceBookID)
            dblAdderPriceBeforeCF = dblAdderPrice
            m_CommonPriceMods.SetPriceModValue("Exterior Frame Extension", dblAdderPrice)
            Me.AddPricingHistory("Exterior Frame Extension", dblAdderPrice, -1, -1, SubUnitTypes.Undefined, -1, "=", 79628, dblAdderPriceBeforeCF, False)
        End If

        bCondition = Not (String.IsNullOrEmpty(winInfo.sPType) = False AndAlso winInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
        bCondition = bCondition AndAlso winInfo.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
        bCondition = bCondition AndAlso winInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "9 3/4"" (Extended to Exterior)"
        bCondition = bCondition AndAlso winInfo.QV30_Frame_CustomExteriorJambExtensionWidthAnswer = "Extend all to the exterior"
        bCondition = bCondition AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside"
        If bCondition Then
            sgt = CInt(winInfo.iPConf)
            sgv = CInt(winInfo.iBasePType)
            sat = "Ext Extension 975 ALU"
            dblAdderPrice = DataAccess.LookupPricingAttr(sat, "0", sgt, sgv, m_iPriceBookID)
            dblAdderPriceBeforeCF = dblAdderPrice
            m_CommonPriceMods.SetPriceModValue("Exterior Frame Extension", dblAdderPrice)
            Me.AddPricingHistory("Exterior Frame Extension", dblAdderPrice, -1, -1, SubUnitTypes.Undefined, -1, "=", 79635, dblAdderPriceBeforeCF, False)
        End If

        ' "Over" wood block for Single configurations. Every alternative requires the
        ' extension-width question to be answered "Custom" and be visible. A needs an overall
        ' custom width strictly above 9.75 extended all to the exterior; B needs depth above 2.5
        ' plus the custom condition; C needs a custom exterior width with depth above 2.5.
        bCondition = (winInfo.iPConf = ProductConfigurations.Single AndAlso Not (String.IsNullOrEmpty(winInfo.sPType) = False AndAlso winInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0))
        bCondition = bCondition AndAlso winInfo.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
        bCondition = bCondition AndAlso winInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso IsVisible(winInfo.Q29_Frame_OtherJambExtensionWidth)
        ' Strictly greater, so 9.75 itself belongs to the "under" blocks' A alternative. The A
        ' alternatives of the two groups split at 9.75 with no overlap.
        bCondition = bCondition AndAlso winInfo.QV31_Frame_CustomJambOverallWidthFloatValue > 9.75
        bCondition = bCondition AndAlso winInfo.QV30_Frame_CustomExteriorJambExtensionWidthAnswer = "Extend all to the exterior"
        bCondition = bCondition AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Wood"
        ' B here requires depth above 2.5, the opposite of the "under" blocks' B. The two B gates
        ' never both pass for one window, yet both read the same cached IsFrameExtended value.
        If Not bCondition Then
            bCondition = (winInfo.iPConf = ProductConfigurations.Single AndAlso Not (String.IsNullOrEmpty(winInfo.sPType) = False AndAlso winInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0))
            bCondition = bCondition AndAlso winInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso IsVisible(winInfo.Q29_Frame_OtherJambExtensionWidth)
            ' Example: a depth of 2.5 fails here but passes the single wood "under" block's B; a
            ' depth of 3.0 passes only here.
            bCondition = bCondition AndAlso winInfo.QV28_Frame_CustomExteriorJambExtensionDepthFloatValue > 2.5
            bCondition = bCondition AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Wood"
            If bCondition Then
                If wrapProps.CFNotSet_IsFrameExtended Then
                    wrapProps.CF_IsFrameExtended = CustomCondition("IsFrameExtended", New NonCS_Pricing.CustomPricingConditionParam(m_CommonPriceMods, m_iPriceBookID))
                    wrapProps.CFNotSet_IsFrameExtended = False
                End If
                bCondition = wrapProps.CF_IsFrameExtended
            End If
        End If
        ' This C is the "under" block's C plus the visible "Custom" width test. A window meeting
        ' it also meets that earlier C: for example, with a visible "Custom" width, "Custom"
        ' exterior choice and depth 3.0, both blocks fire, and this block's SetPriceModValue call
        ' comes later.
        If Not bCondition Then
            bCondition = (winInfo.iPConf = ProductConfigurations.Single AndAlso Not (String.IsNullOrEmpty(winInfo.sPType) = False AndAlso winInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0))
            bCondition = bCondition AndAlso winInfo.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
            bCondition = bCondition AndAlso winInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso IsVisible(winInfo.Q29_Frame_OtherJambExtensionWidth)
            bCondition = bCondition AndAlso winInfo.QV30_Frame_CustomExteriorJambExtensionWidthAnswer = "Custom"
            bCondition = bCondition AndAlso winInfo.QV28_Frame_CustomExteriorJambExtensionDepthFloatValue > 2.5
            bCondition = bCondition AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Wood"
        End If
        ' Single layout again: the base product type in sgt and an empty sgv.
        If bCondition Then
            sgt = CInt(winInfo.iBasePType)
            sgv = String.Empty
            sat = "Ext Extension - Wood over 2"
            dblAdderPrice = DataAccess.LookupPricingAttr(sat, "0", sgt, sgv, m_iPriceBookID)
            dblAdderPriceBeforeCF = dblAdderPrice
            m_CommonPriceMods.SetPriceModValue("Exterior Frame Extension", dblAdderPrice)
            Me.AddPricingHistory("Exterior Frame Extension", dblAdderPrice, -1, -1, SubUnitTypes.Undefined, -1, "=", 71582, dblAdderPriceBeforeCF, False)
        End If

        ' Non-single wood "over" block, the mirror of the one above. Single is excluded, so the
        ' two never both match.
        bCondition = (winInfo.iPConf <> ProductConfigurations.Single AndAlso Not (String.IsNullOrEmpty(winInfo.sPType) = False AndAlso winInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0))
        bCondition = bCondition AndAlso winInfo.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
        bCondition = bCondition AndAlso winInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso IsVisible(winInfo.Q29_Frame_OtherJambExtensionWidth)
        bCondition = bCondition AndAlso winInfo.QV31_Frame_CustomJambOverallWidthFloatValue > 9.75
        bCondition = bCondition AndAlso winInfo.QV30_Frame_CustomExteriorJambExtensionWidthAnswer = "Extend all to the exterior"
        bCondition = bCondition AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Wood"
        If Not bCondition Then
            bCondition = (winInfo.iPConf <> ProductConfigurations.Single AndAlso Not (String.IsNullOrEmpty(winInfo.sPType) = False AndAlso winInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0))
            bCondition = bCondition AndAlso winInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso IsVisible(winInfo.Q29_Frame_OtherJambExtensionWidth)
            bCondition = bCondition AndAlso winInfo.QV28_Frame_CustomExteriorJambExtensionDepthFloatValue > 2.5
            bCondition = bCondition AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Wood"
            If bCondition Then
                If wrapProps.CFNotSet_IsFrameExtended Then
                    wrapProps.CF_IsFrameExtended = CustomCondition("IsFrameExtended", New NonCS_Pricing.CustomPricingConditionParam(m_CommonPriceMods, m_iPriceBookID))
                    wrapProps.CFNotSet_IsFrameExtended = False
                End If
                bCondition = wrapProps.CF_IsFrameExtended
            End If
        End If
        If Not bCondition Then
            bCondition = (winInfo.iPConf <> ProductConfigurations.Single AndAlso Not (String.IsNullOrEmpty(winInfo.sPType) = False AndAlso winInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0))
            bCondition = bCondition AndAlso winInfo.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
            bCondition = bCondition AndAlso winInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso IsVisible(winInfo.Q29_Frame_OtherJambExtensionWidth)
            bCondition = bCondition AndAlso winInfo.QV30_Frame_CustomExteriorJambExtensionWidthAnswer = "Custom"
            bCondition = bCondition AndAlso winInfo.QV28_Frame_CustomExteriorJambExtensionDepthFloatValue > 2.5
            bCondition = bCondition AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Wood"
        End If
        If bCondition Then
            ' Non-single keys: the configuration in sgt and the base product type in sgv.
            sgt = CInt(winInfo.iPConf)
            sgv = CInt(winInfo.iBasePType)
            sat = "Ext Extension - Wood w.Sidelite over 2"
            dblAdderPrice = DataAccess.LookupPricingAttr(sat, "0", sgt, sgv, m_iPriceBookID)
            dblAdderPriceBeforeCF = dblAdderPrice
            m_CommonPriceMods.SetPriceModValue("Exterior Frame Extension", dblAdderPrice)
            Me.AddPricingHistory("Exterior Frame Extension", dblAdderPrice, -1, -1, SubUnitTypes.Undefined, -1, "=", 71583, dblAdderPriceBeforeCF, False)
        End If

        ' PVC "over" block. It has no Single test and no thickness test, unlike the PVC "under"
        ' blocks, which split at 1 1/4 inch.
        bCondition = Not (String.IsNullOrEmpty(winInfo.sPType) = False AndAlso winInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
        bCondition = bCondition AndAlso winInfo.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
        bCondition = bCondition AndAlso winInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso IsVisible(winInfo.Q29_Frame_OtherJambExtensionWidth)
        bCondition = bCondition AndAlso winInfo.QV31_Frame_CustomJambOverallWidthFloatValue > 9.75
        bCondition = bCondition AndAlso winInfo.QV30_Frame_CustomExteriorJambExtensionWidthAnswer = "Extend all to the exterior"
        bCondition = bCondition AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC"
        If Not bCondition Then
            bCondition = Not (String.IsNullOrEmpty(winInfo.sPType) = False AndAlso winInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
            bCondition = bCondition AndAlso winInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso IsVisible(winInfo.Q29_Frame_OtherJambExtensionWidth)
            bCondition = bCondition AndAlso winInfo.QV28_Frame_CustomExteriorJambExtensionDepthFloatValue > 2.5
            bCondition = bCondition AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC"
            If bCondition Then
                If wrapProps.CFNotSet_IsFrameExtended Then
                    wrapProps.CF_IsFrameExtended = CustomCondition("IsFrameExtended", New NonCS_Pricing.CustomPricingConditionParam(m_CommonPriceMods, m_iPriceBookID))
                    wrapProps.CFNotSet_IsFrameExtended = False
                End If
                bCondition = wrapProps.CF_IsFrameExtended
            End If
        End If
        If Not bCondition Then
            bCondition = Not (String.IsNullOrEmpty(winInfo.sPType) = False AndAlso winInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
            bCondition = bCondition AndAlso winInfo.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
            bCondition = bCondition AndAlso winInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso IsVisible(winInfo.Q29_Frame_OtherJambExtensionWidth)
            bCondition = bCondition AndAlso winInfo.QV30_Frame_CustomExteriorJambExtensionWidthAnswer = "Custom"
            bCondition = bCondition AndAlso winInfo.QV28_Frame_CustomExteriorJambExtensionDepthFloatValue > 2.5
            bCondition = bCondition AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC"
        End If
        If bCondition Then
            ' Base type in sgt and configuration in sgv, as in the other custom-width PVC blocks.
            sgt = CInt(winInfo.iBasePType)
            sgv = CInt(winInfo.iPConf)
            sat = "Ext Extension - PVC over 2"
            dblAdderPrice = DataAccess.LookupPricingAttr(sat, "0", sgt, sgv, m_iPriceBookID)
            dblAdderPriceBeforeCF = dblAdderPrice
            m_CommonPriceMods.SetPriceModValue("Exterior Frame Extension", dblAdderPrice)
            Me.AddPricingHistory("Exterior Frame Extension", dblAdderPrice, -1, -1, SubUnitTypes.Undefined, -1, "=", 71584, dblAdderPriceBeforeCF, False)
        End If

        ' Aluminum-capped "over" block for Single configurations. It has the same three
        ' alternatives as the wood "over" block.
        bCondition = (winInfo.iPConf = ProductConfigurations.Single AndAlso Not (String.IsNullOrEmpty(winInfo.sPType) = False AndAlso winInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0))
        bCondition = bCondition AndAlso winInfo.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
        bCondition = bCondition AndAlso winInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso IsVisible(winInfo.Q29_Frame_OtherJambExtensionWidth)
        bCondition = bCondition AndAlso winInfo.QV31_Frame_CustomJambOverallWidthFloatValue > 9.75
        bCondition = bCondition AndAlso winInfo.QV30_Frame_CustomExteriorJambExtensionWidthAnswer = "Extend all to the exterior"
        bCondition = bCondition AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside"
        If Not bCondition Then
            bCondition = (winInfo.iPConf = ProductConfigurations.Single AndAlso Not (String.IsNullOrEmpty(winInfo.sPType) = False AndAlso winInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0))
            bCondition = bCondition AndAlso winInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso IsVisible(winInfo.Q29_Frame_OtherJambExtensionWidth)
            bCondition = bCondition AndAlso winInfo.QV28_Frame_CustomExteriorJambExtensionDepthFloatValue > 2.5
            bCondition = bCondition AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside"
            If bCondition Then
                If wrapProps.CFNotSet_IsFrameExtended Then
                    wrapProps.CF_IsFrameExtended = CustomCondition("IsFrameExtended", New NonCS_Pricing.CustomPricingConditionParam(m_CommonPriceMods, m_iPriceBookID))
                    wrapProps.CFNotSet_IsFrameExtended = False
                End If
                bCondition = wrapProps.CF_IsFrameExtended
            End If
        End If
        If Not bCondition Then
            bCondition = (winInfo.iPConf = ProductConfigurations.Single AndAlso Not (String.IsNullOrEmpty(winInfo.sPType) = False AndAlso winInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0))
            bCondition = bCondition AndAlso winInfo.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
            bCondition = bCondition AndAlso winInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso IsVisible(winInfo.Q29_Frame_OtherJambExtensionWidth)
            bCondition = bCondition AndAlso winInfo.QV30_Frame_CustomExteriorJambExtensionWidthAnswer = "Custom"
            bCondition = bCondition AndAlso winInfo.QV28_Frame_CustomExteriorJambExtensionDepthFloatValue > 2.5
            bCondition = bCondition AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside"
        End If
        If bCondition Then
            ' Single layout: the base product type alone, with sgv empty.
            sgt = CInt(winInfo.iBasePType)
            sgv = String.Empty
            sat = "Ext Extension - White ALUM over 2"
            dblAdderPrice = DataAccess.LookupPricingAttr(sat, "0", sgt, sgv, m_iPriceBookID)
            dblAdderPriceBeforeCF = dblAdderPrice
            m_CommonPriceMods.SetPriceModValue("Exterior Frame Extension", dblAdderPrice)
            Me.AddPricingHistory("Exterior Frame Extension", dblAdderPrice, -1, -1, SubUnitTypes.Undefined, -1, "=", 71585, dblAdderPriceBeforeCF, False)
        End If

        ' Non-single aluminum "over" block. Its alternatives exclude Single, so it never fires
        ' together with the block above.
        bCondition = (winInfo.iPConf <> ProductConfigurations.Single AndAlso Not (String.IsNullOrEmpty(winInfo.sPType) = False AndAlso winInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0))
        bCondition = bCondition AndAlso winInfo.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
        bCondition = bCondition AndAlso winInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso IsVisible(winInfo.Q29_Frame_OtherJambExtensionWidth)
        bCondition = bCondition AndAlso winInfo.QV31_Frame_CustomJambOverallWidthFloatValue > 9.75
        bCondition = bCondition AndAlso winInfo.QV30_Frame_CustomExteriorJambExtensionWidthAnswer = "Extend all to the exterior"
        bCondition = bCondition AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside"
        If Not bCondition Then
            bCondition = (winInfo.iPConf <> ProductConfigurations.Single AndAlso Not (String.IsNullOrEmpty(winInfo.sPType) = False AndAlso winInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0))
            bCondition = bCondition AndAlso winInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso IsVisible(winInfo.Q29_Frame_OtherJambExtensionWidth)
            bCondition = bCondition AndAlso winInfo.QV28_Frame_CustomExteriorJambExtensionDepthFloatValue > 2.5
            bCondition = bCondition AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside"
            If bCondition Then
                If wrapProps.CFNotSet_IsFrameExtended Then
                    wrapProps.CF_IsFrameExtended = CustomCondition("IsFrameExtended", New NonCS_Pricing.CustomPricingConditionParam(m_CommonPriceMods, m_iPriceBookID))
                    wrapProps.CFNotSet_IsFrameExtended = False
                End If
                bCondition = wrapProps.CF_IsFrameExtended
            End If
        End If
        If Not bCondition Then
            bCondition = (winInfo.iPConf <> ProductConfigurations.Single AndAlso Not (String.IsNullOrEmpty(winInfo.sPType) = False AndAlso winInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0))
            bCondition = bCondition AndAlso winInfo.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
            bCondition = bCondition AndAlso winInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso IsVisible(winInfo.Q29_Frame_OtherJambExtensionWidth)
            bCondition = bCondition AndAlso winInfo.QV30_Frame_CustomExteriorJambExtensionWidthAnswer = "Custom"
            bCondition = bCondition AndAlso winInfo.QV28_Frame_CustomExteriorJambExtensionDepthFloatValue > 2.5
            bCondition = bCondition AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside"
        End If
        If bCondition Then
            ' Non-single keys: the configuration first, then the base product type.
            sgt = CInt(winInfo.iPConf)
            sgv = CInt(winInfo.iBasePType)
            sat = "Ext Extension - White ALUM w.Sidelite over 2"
            dblAdderPrice = DataAccess.LookupPricingAttr(sat, "0", sgt, sgv, m_iPriceBookID)
            dblAdderPriceBeforeCF = dblAdderPrice
            m_CommonPriceMods.SetPriceModValue("Exterior Frame Extension", dblAdderPrice)
            Me.AddPricingHistory("Exterior Frame Extension", dblAdderPrice, -1, -1, SubUnitTypes.Undefined, -1, "=", 71586, dblAdderPriceBeforeCF, False)
        End If

        ' Interior blocks start here. They do not test sPType, so sliding products can get an
        ' interior adder. This block and the next three cover interior widths strictly above 2,
        ' split by Single versus other configurations and by "PVC Capped Inside" versus "Wood
        ' Inside".
        bCondition = (winInfo.iPConf = ProductConfigurations.Single AndAlso winInfo.QV21_Frame_CustomInteriorJambExtensionWidthFloatValue > 2)
        bCondition = bCondition AndAlso winInfo.QV20_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside"
        If bCondition Then
            sgt = CInt(winInfo.iBasePType)
            sgv = String.Empty
            sat = "Int Extension - PVC - more than 2 in"
            dblAdderPrice = DataAccess.LookupPricingAttr(sat, "0", sgt, sgv, m_iPriceBookID)
            dblAdderPriceBeforeCF = dblAdderPrice
            ' Interior blocks write "Interior Frame Extension", a separate key from the exterior
            ' one, so interior and exterior adders never overwrite each other.
            m_CommonPriceMods.SetPriceModValue("Interior Frame Extension", dblAdderPrice)
            Me.AddPricingHistory("Interior Frame Extension", dblAdderPrice, -1, -1, SubUnitTypes.Undefined, -1, "=", 71227, dblAdderPriceBeforeCF, False)
        End If

        ' Non-single PVC interior block for widths above 2. It and the block above cannot both
        ' hold.
        bCondition = (winInfo.iPConf <> ProductConfigurations.Single AndAlso winInfo.QV21_Frame_CustomInteriorJambExtensionWidthFloatValue > 2)
        bCondition = bCondition AndAlso winInfo.QV20_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside"
        If bCondition Then
            ' Non-single interior lookups also put the configuration in sgt and the base type in
            ' sgv.
            sgt = CInt(winInfo.iPConf)
            sgv = CInt(winInfo.iBasePType)
            sat = "Int Extension - PVC w.Sidelite - more than 2 in"
            dblAdderPrice = DataAccess.LookupPricingAttr(sat, "0", sgt, sgv, m_iPriceBookID)
            dblAdderPriceBeforeCF = dblAdderPrice
            m_CommonPriceMods.SetPriceModValue("Interior Frame Extension", dblAdderPrice)
            Me.AddPricingHistory("Interior Frame Extension", dblAdderPrice, -1, -1, SubUnitTypes.Undefined, -1, "=", 71228, dblAdderPriceBeforeCF, False)
        End If

        ' Single wood interior block for widths above 2. The material must read exactly "Wood
        ' Inside".
        bCondition = (winInfo.iPConf = ProductConfigurations.Single AndAlso winInfo.QV21_Frame_CustomInteriorJambExtensionWidthFloatValue > 2)
        bCondition = bCondition AndAlso winInfo.QV20_Frame_InteriorFrameMaterialAnswer = "Wood Inside"
        If bCondition Then
            sgt = CInt(winInfo.iBasePType)
            sgv = String.Empty
            sat = "Int Extension - Wood - more than 2 in"
            dblAdderPrice = DataAccess.LookupPricingAttr(sat, "0", sgt, sgv, m_iPriceBookID)
            dblAdderPriceBeforeCF = dblAdderPrice
            m_CommonPriceMods.SetPriceModValue("Interior Frame Extension", dblAdderPrice)
            Me.AddPricingHistory("Interior Frame Extension", dblAdderPrice, -1, -1, SubUnitTypes.Undefined, -1, "=", 71229, dblAdderPriceBeforeCF, False)
        End If

        ' Non-single wood interior block for widths above 2.
        bCondition = (winInfo.iPConf <> ProductConfigurations.Single AndAlso winInfo.QV21_Frame_CustomInteriorJambExtensionWidthFloatValue > 2)
        bCondition = bCondition AndAlso winInfo.QV20_Frame_InteriorFrameMaterialAnswer = "Wood Inside"
        If bCondition Then
            sgt = CInt(winInfo.iPConf)
            sgv = CInt(winInfo.iBasePType)
            sat = "Int Extension - Wood w.Sidelite - more than 2 in"
            dblAdderPrice = DataAccess.LookupPricingAttr(sat, "0", sgt, sgv, m_iPriceBookID)
            dblAdderPriceBeforeCF = dblAdderPrice
            m_CommonPriceMods.SetPriceModValue("Interior Frame Extension", dblAdderPrice)
            Me.AddPricingHistory("Interior Frame Extension", dblAdderPrice, -1, -1, SubUnitTypes.Undefined, -1, "=", 71230, dblAdderPriceBeforeCF, False)
        End If

        ' Interior blocks for widths up to 2 start here. The width must lie in the range greater
        ' than 0 and at most 2. Examples: 2.0 lands here, 2.01 in the "above 2" blocks, and 0 or a
        ' negative value in neither, so no interior adder is set.
        bCondition = (winInfo.iPConf = ProductConfigurations.Single AndAlso winInfo.QV21_Frame_CustomInteriorJambExtensionWidthFloatValue <= 2)
        ' The lower bound keeps a width of 0 out, so each window gets at most one interior block,
        ' chosen by width range, configuration and material.
        bCondition = bCondition AndAlso winInfo.QV21_Frame_CustomInteriorJambExtensionWidthFloatValue > 0
        bCondition = bCondition AndAlso winInfo.QV20_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside"
        If bCondition Then
            sgt = CInt(winInfo.iBasePType)
            sgv = String.Empty
            sat = "Int Extension - PVC - upto 2 in"
            dblAdderPrice = DataAccess.LookupPricingAttr(sat, "0", sgt, sgv, m_iPriceBookID)
            dblAdderPriceBeforeCF = dblAdderPrice
            m_CommonPriceMods.SetPriceModValue("Interior Frame Extension", dblAdderPrice)
            Me.AddPricingHistory("Interior Frame Extension", dblAdderPrice, -1, -1, SubUnitTypes.Undefined, -1, "=", 71231, dblAdderPriceBeforeCF, False)
        End If

        ' Non-single PVC interior block for widths up to 2, using the configuration-first key
        ' layout.
        bCondition = (winInfo.iPConf <> ProductConfigurations.Single AndAlso winInfo.QV21_Frame_CustomInteriorJambExtensionWidthFloatValue <= 2)
        bCondition = bCondition AndAlso winInfo.QV21_Frame_CustomInteriorJambExtensionWidthFloatValue > 0
        bCondition = bCondition AndAlso winInfo.QV20_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside"
        If bCondition Then
            sgt = CInt(winInfo.iPConf)
            sgv = CInt(winInfo.iBasePType)
            sat = "Int Extension - PVC w.Sidelite - upto 2in"
            dblAdderPrice = DataAccess.LookupPricingAttr(sat, "0", sgt, sgv, m_iPriceBookID)
            dblAdderPriceBeforeCF = dblAdderPrice
            m_CommonPriceMods.SetPriceModValue("Interior Frame Extension", dblAdderPrice)
            Me.AddPricingHistory("Interior Frame Extension", dblAdderPrice, -1, -1, SubUnitTypes.Undefined, -1, "=", 71232, dblAdderPriceBeforeCF, False)
        End If

        ' Single wood interior block for widths up to 2, keyed on the base type alone.
        bCondition = (winInfo.iPConf = ProductConfigurations.Single AndAlso winInfo.QV21_Frame_CustomInteriorJambExtensionWidthFloatValue <= 2)
        bCondition = bCondition AndAlso winInfo.QV21_Frame_CustomInteriorJambExtensionWidthFloatValue > 0
        bCondition = bCondition AndAlso winInfo.QV20_Frame_InteriorFrameMaterialAnswer = "Wood Inside"
        If bCondition Then
            sgt = CInt(winInfo.iBasePType)
            sgv = String.Empty
            sat = "Int Extension - Wood - upto 2 in"
            dblAdderPrice = DataAccess.LookupPricingAttr(sat, "0", sgt, sgv, m_iPriceBookID)
            dblAdderPriceBeforeCF = dblAdderPrice
            m_CommonPriceMods.SetPriceModValue("Interior Frame Extension", dblAdderPrice)
            Me.AddPricingHistory("Interior Frame Extension", dblAdderPrice, -1, -1, SubUnitTypes.Undefined, -1, "=", 71233, dblAdderPriceBeforeCF, False)
        End If

        ' Last block: non-single wood interior for widths up to 2. After it the method returns,
        ' with every matched adder already stored and logged.
        bCondition = (winInfo.iPConf <> ProductConfigurations.Single AndAlso winInfo.QV21_Frame_CustomInteriorJambExtensionWidthFloatValue <= 2)
        bCondition = bCondition AndAlso winInfo.QV21_Frame_CustomInteriorJambExtensionWidthFloatValue > 0
        bCondition = bCondition AndAlso winInfo.QV20_Frame_InteriorFrameMaterialAnswer = "Wood Inside"
        If bCondition Then
            sgt = CInt(winInfo.iPConf)
            sgv = CInt(winInfo.iBasePType)
            sat = "Int Extension - Wood w.Sidelite - upto 2in"
            dblAdderPrice = DataAccess.LookupPricingAttr(sat, "0", sgt, sgv, m_iPriceBookID)
            dblAdderPriceBeforeCF = dblAdderPrice
            m_CommonPriceMods.SetPriceModValue("Interior Frame Extension", dblAdderPrice)
            Me.AddPricingHistory("Interior Frame Extension", dblAdderPrice, -1, -1, SubUnitTypes.Undefined, -1, "=", 71234, dblAdderPriceBeforeCF, False)
        End If
    End Sub

#End Region

#End Region

End Class
