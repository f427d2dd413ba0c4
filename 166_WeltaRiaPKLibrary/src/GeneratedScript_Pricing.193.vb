' Computes the sill-related price modifiers for one window by walking a tree of rule methods keyed
' on the window's question answers. The entry method zeroes "Sill Type Price" in the shared
' m_CommonPriceMods store. It then passes the four property objects down to child rules chosen by
' sill type, sill finish and swing orientation. Leaf rules look up an amount with
' DataAccess.LookupPricingAttr for the current price book and either add it to the stored modifier
' ("+") or replace it ("="), logging each change with AddPricingHistory. An answer counts only
' when its question is also visible, so a hidden question turns off every rule that tests it, and
' call order matters because later assignments overwrite and later additions build on what earlier
' rules stored.
Partial Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region " Custom Pricing Condition Methods"

    ''' <summary>
    ''' Entry rule for the sill type modifier. Each branch below is a separate If, so one call can
    ''' run both a sill-type rule and a sill-finish rule, and both write into the same modifier.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB8_R74838(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8)
        Dim varPrice As Single
        Dim ltPrice As Single
        ' The reset always runs and comes first, so the "+" rules reached below add up from zero
        ' rather than from a value left in m_CommonPriceMods by an earlier pass. It is logged with
        ' "=" because it replaces the stored amount.
        If True Then
            varPrice = 0
            ltPrice = varPrice
            m_CommonPriceMods.SetPriceModValue("Sill Type Price", varPrice)
            AddPricingHistory("Sill Type Price", varPrice, -1, -1, -1, -1, "=", 72009, ltPrice, False)
        End If
        ' Low Profile and Standard sills branch further on finish or swing. The finish tests after
        ' them run whatever the sill type, so a Low Profile sill with Clear finish reaches both
        ' R81037 through R80818 and R80839.
        If winProps.QV94_Frame_SillTypeAnswer = "Low Profile Sill" AndAlso IsVisible(winProps.Q94_Frame_SillType) Then GeneratePriceMods_PB8_R80818(wrapProps, wsProps, winProps, gaProps)
        If winProps.QV94_Frame_SillTypeAnswer = "Standard" AndAlso IsVisible(winProps.Q94_Frame_SillType) Then GeneratePriceMods_PB8_R80824(wrapProps, wsProps, winProps, gaProps)
        If winProps.QV95_Frame_SillFinishAnswer = "Clear Annodized" AndAlso IsVisible(winProps.Q95_Frame_SillFinish) Then GeneratePriceMods_PB8_R80839(wrapProps, wsProps, winProps, gaProps)
        If winProps.QV95_Frame_SillFinishAnswer = "Black Anodized" AndAlso IsVisible(winProps.Q95_Frame_SillFinish) Then GeneratePriceMods_PB8_R80842(wrapProps, wsProps, winProps, gaProps)
        ' The doubled quotes are VB escapes, so the answer compared is the literal text with a
        ' single inch mark.
        If winProps.QV94_Frame_SillTypeAnswer = "Granite (7 1/4"" only)" AndAlso IsVisible(winProps.Q94_Frame_SillType) Then GeneratePriceMods_PB8_R74840(wrapProps, wsProps, winProps, gaProps)
        If winProps.QV94_Frame_SillTypeAnswer = "Handicapped" AndAlso IsVisible(winProps.Q94_Frame_SillType) Then GeneratePriceMods_PB8_R72308(wrapProps, wsProps, winProps, gaProps)
        ' Like the branches above, this test checks that the sill type question is
        ' visible. It assigns -144 outright, so for a Plywood sill any amount added by the sill
        ' finish rules above is replaced.
        If winProps.QV94_Frame_SillTypeAnswer = "Plywood Sill" AndAlso IsVisible(winProps.Q94_Frame_SillType) Then
            varPrice = 0
            varPrice += -144
            ltPrice = varPrice
            m_CommonPriceMods.SetPriceModValue("Sill Type Price", varPrice)
            AddPricingHistory("Sill Type Price", varPrice, -1, -1, -1, -1, "=", 71191, ltPrice, False)
        End If
    End Sub
    ''' <summary>
    ''' Low Profile sill: picks the clear or black rule set by finish. If the finish question is
    ''' hidden or has another answer, nothing is added here.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB8_R80818(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8)
        If winProps.QV95_Frame_SillFinishAnswer = "Clear Annodized" AndAlso IsVisible(winProps.Q95_Frame_SillFinish) Then GeneratePriceMods_PB8_R81037(wrapProps, wsProps, winProps, gaProps)
        If winProps.QV95_Frame_SillFinishAnswer = "Black Anodized" AndAlso IsVisible(winProps.Q95_Frame_SillFinish) Then GeneratePriceMods_PB8_R81038(wrapProps, wsProps, winProps, gaProps)
    End Sub
    ''' <summary>
    ''' Clear-finish Low Profile rules. The three blocks are tested independently and each adds its
    ''' looked-up amount to "Sill Type Price", so overlapping conditions stack. ltPrice keeps this
    ''' rule's own amount while varPrice becomes the running total, and both go into the history
    ''' entry.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB8_R81037(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8)
        Dim lBasePriceType As String = ""
        Dim lPriceConfig As String = ""
        Dim lPriceAttribute As String = ""
        Dim varPrice As Single
        Dim ltPrice As Single
        ' VB binds AndAlso tighter than OrElse, so this reads as four alternatives, each a jamb
        ' width plus a sill depth with both questions visible. The last alternative overlaps the
        ' third block. With jamb 5 1/2" and depth 8 1/16", this block adds the Base Regular (A)
        ' amount and the third block adds the 0-2 Clear amount, for example 40 then 15, for a
        ' total of 55 starting from 0.
        If winProps.QV4_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q4_Frame_JambWidth) AndAlso winProps.QV96_Frame_SillDepthAnswer = "6 9/16""" AndAlso IsVisible(winProps.Q96_Frame_SillDepth) OrElse winProps.QV4_Frame_JambWidthAnswer = "5 1/2"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q4_Frame_JambWidth) AndAlso winProps.QV96_Frame_SillDepthAnswer = "5 13/16"" (w/ 1 1/4"" Extended Sill)" AndAlso IsVisible(winProps.Q96_Frame_SillDepth) OrElse winProps.QV4_Frame_JambWidthAnswer = "5 1/2"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q4_Frame_JambWidth) AndAlso winProps.QV96_Frame_SillDepthAnswer = "6 9/16""" AndAlso IsVisible(winProps.Q96_Frame_SillDepth) OrElse winProps.QV4_Frame_JambWidthAnswer <> "4 5/8"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q4_Frame_JambWidth) AndAlso winProps.QV96_Frame_SillDepthAnswer = "8 1/16"" (w/ 3 1/2"" Extended Sill)" AndAlso IsVisible(winProps.Q96_Frame_SillDepth) Then
            lBasePriceType = CStr(winProps.iBasePType)
            lPriceConfig = CStr(winProps.iPConf)
            lPriceAttribute = "Sill Type - Base Regular (A)"
            ' The lookup takes the attribute name, a fixed "0", the window's base price type and
            ' price configuration as strings, and the current price book ID.
            varPrice = DataAccess.LookupPricingAttr(lPriceAttribute, "0", lBasePriceType, lPriceConfig, m_iPriceBookID)
            ltPrice = varPrice
            ' Adding the stored value before writing it back makes this a cumulative "+" step
            ' rather than a replacement.
            varPrice += m_CommonPriceMods.GetPriceModValue("Sill Type Price")
            m_CommonPriceMods.SetPriceModValue("Sill Type Price", varPrice)
            AddPricingHistory("Sill Type Price", varPrice, -1, -1, -1, -1, "+", 80817, ltPrice, False)
        End If
        ' Only the 4 5/8" jamb with the 8 1/16" depth reaches here. That pair matches none of the
        ' first block's alternatives, so it gets the 2plus Clear amount alone.
        If winProps.QV4_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q4_Frame_JambWidth) AndAlso winProps.QV96_Frame_SillDepthAnswer = "8 1/16"" (w/ 3 1/2"" Extended Sill)" AndAlso IsVisible(winProps.Q96_Frame_SillDepth) Then
            lBasePriceType = CStr(winProps.iBasePType)
            lPriceConfig = CStr(winProps.iPConf)
            lPriceAttribute = "Sill Extensions 2plus Clear"
            varPrice = DataAccess.LookupPricingAttr(lPriceAttribute, "0", lBasePriceType, lPriceConfig, m_iPriceBookID)
            ltPrice = varPrice
            varPrice += m_CommonPriceMods.GetPriceModValue("Sill Type Price")
            m_CommonPriceMods.SetPriceModValue("Sill Type Price", varPrice)
            AddPricingHistory("Sill Type Price", varPrice, -1, -1, -1, -1, "+", 80844, ltPrice, False)
        End If
        ' Mirror of the previous block on jamb width: any visible jamb other than 4 5/8" with the
        ' 8 1/16" depth. Whenever it matches, the first block's last alternative matches too, so
        ' both amounts are added.
        If winProps.QV4_Frame_JambWidthAnswer <> "4 5/8"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q4_Frame_JambWidth) AndAlso winProps.QV96_Frame_SillDepthAnswer = "8 1/16"" (w/ 3 1/2"" Extended Sill)" AndAlso IsVisible(winProps.Q96_Frame_SillDepth) Then
            lBasePriceType = CStr(winProps.iBasePType)
            lPriceConfig = CStr(winProps.iPConf)
            lPriceAttribute = "Sill Extensions 0-2 Clear"
            varPrice = DataAccess.LookupPricingAttr(lPriceAttribute, "0", lBasePriceType, lPriceConfig, m_iPriceBookID)
            ltPrice = varPrice
            varPrice += m_CommonPriceMods.GetPriceModValue("Sill Type Price")
            m_CommonPriceMods.SetPriceModValue("Sill Type Price", varPrice)
            AddPricingHistory("Sill Type Price", varPrice, -1, -1, -1, -1, "+", 81041, ltPrice, False)
        End If
    End Sub
    ''' <summary>
    ''' Black-finish Low Profile rules, using the same lookup-and-add pattern as the clear set, so
    ''' matching blocks stack in "Sill Type Price".
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB8_R81038(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8)
        Dim lBasePriceType As String = ""
        Dim lPriceConfig As String = ""
        Dim lPriceAttribute As String = ""
        Dim varPrice As Single
        Dim ltPrice As Single
        ' Two alternatives: a 4 5/8" jamb with any visible depth other than 6 9/16", or a 6 5/8"
        ' jamb with 6 9/16". The first alternative also covers 4 5/8" with 8 1/16", which the
        ' third block prices too, so that window gets Base Regular (C-B) plus 2plus Black.
        If winProps.QV4_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q4_Frame_JambWidth) AndAlso winProps.QV96_Frame_SillDepthAnswer <> "6 9/16""" AndAlso IsVisible(winProps.Q96_Frame_SillDepth) OrElse winProps.QV4_Frame_JambWidthAnswer = "6 5/8"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q4_Frame_JambWidth) AndAlso winProps.QV96_Frame_SillDepthAnswer = "6 9/16""" AndAlso IsVisible(winProps.Q96_Frame_SillDepth) Then
            lBasePriceType = CStr(winProps.iBasePType)
            lPriceConfig = CStr(winProps.iPConf)
            lPriceAttribute = "Sill Type - Base Regular (C-B)"
            varPrice = DataAccess.LookupPricingAttr(lPriceAttribute, "0", lBasePriceType, lPriceConfig, m_iPriceBookID)
            ltPrice = varPrice
            varPrice += m_CommonPriceMods.GetPriceModValue("Sill Type Price")
            m_CommonPriceMods.SetPriceModValue("Sill Type Price", varPrice)
            AddPricingHistory("Sill Type Price", varPrice, -1, -1, -1, -1, "+", 81040, ltPrice, False)
        End If
        ' This block and the first never both match, because their jamb and depth pairs do not
        ' overlap. Its second alternative is the same test as the last block, so a jamb other than
        ' 4 5/8" with the 8 1/16" depth gets the w Horn amount plus 0-2 Black.
        If winProps.QV4_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q4_Frame_JambWidth) AndAlso winProps.QV96_Frame_SillDepthAnswer = "6 9/16""" AndAlso IsVisible(winProps.Q96_Frame_SillDepth) OrElse winProps.QV4_Frame_JambWidthAnswer <> "4 5/8"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q4_Frame_JambWidth) AndAlso winProps.QV96_Frame_SillDepthAnswer = "8 1/16"" (w/ 3 1/2"" Extended Sill)" AndAlso IsVisible(winProps.Q96_Frame_SillDepth) OrElse winProps.QV4_Frame_JambWidthAnswer = "5 1/2"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q4_Frame_JambWidth) AndAlso winProps.QV96_Frame_SillDepthAnswer = "5 13/16"" (w/ 1 1/4"" Extended Sill)" AndAlso IsVisible(winProps.Q96_Frame_SillDepth) OrElse winProps.QV4_Frame_JambWidthAnswer = "5 1/2"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q4_Frame_JambWidth) AndAlso winProps.QV96_Frame_SillDepthAnswer = "6 9/16""" AndAlso IsVisible(winProps.Q96_Frame_SillDepth) Then
            lBasePriceType = CStr(winProps.iBasePType)
            lPriceConfig = CStr(winProps.iPConf)
            lPriceAttribute = "Sill Type - Base Regular w Horn (C-B)"
            varPrice = DataAccess.LookupPricingAttr(lPriceAttribute, "0", lBasePriceType, lPriceConfig, m_iPriceBookID)
            ltPrice = varPrice
            varPrice += m_CommonPriceMods.GetPriceModValue("Sill Type Price")
            m_CommonPriceMods.SetPriceModValue("Sill Type Price", varPrice)
            AddPricingHistory("Sill Type Price", varPrice, -1, -1, -1, -1, "+", 81039, ltPrice, False)
        End If
        If winProps.QV4_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q4_Frame_JambWidth) AndAlso winProps.QV96_Frame_SillDepthAnswer = "8 1/16"" (w/ 3 1/2"" Extended Sill)" AndAlso IsVisible(winProps.Q96_Frame_SillDepth) Then
            lBasePriceType = CStr(winProps.iBasePType)
            lPriceConfig = CStr(winProps.iPConf)
            lPriceAttribute = "Sill Extensions 2plus Black"
            varPrice = DataAccess.LookupPricingAttr(lPriceAttribute, "0", lBasePriceType, lPriceConfig, m_iPriceBookID)
            ltPrice = varPrice
            varPrice += m_CommonPriceMods.GetPriceModValue("Sill Type Price")
            m_CommonPriceMods.SetPriceModValue("Sill Type Price", varPrice)
            AddPricingHistory("Sill Type Price", varPrice, -1, -1, -1, -1, "+", 80845, ltPrice, False)
        End If
        If winProps.QV4_Frame_JambWidthAnswer <> "4 5/8"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q4_Frame_JambWidth) AndAlso winProps.QV96_Frame_SillDepthAnswer = "8 1/16"" (w/ 3 1/2"" Extended Sill)" AndAlso IsVisible(winProps.Q96_Frame_SillDepth) Then
            lBasePriceType = CStr(winProps.iBasePType)
            lPriceConfig = CStr(winProps.iPConf)
            lPriceAttribute = "Sill Extensions 0-2 Black"
            varPrice = DataAccess.LookupPricingAttr(lPriceAttribute, "0", lBasePriceType, lPriceConfig, m_iPriceBookID)
            ltPrice = varPrice
            varPrice += m_CommonPriceMods.GetPriceModValue("Sill Type Price")
            m_CommonPriceMods.SetPriceModValue("Sill Type Price", varPrice)
            AddPricingHistory("Sill Type Price", varPrice, -1, -1, -1, -1, "+", 81042, ltPrice, False)
        End If
    End Sub
    ''' <summary>
    ''' Standard sill: branches on swing orientation. A hidden swing question or any other answer
    ''' adds nothing.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB8_R80824(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8)
        If winProps.QV26_UnitType_SwingOrientationAnswer = "Outswing" AndAlso IsVisible(winProps.Q26_UnitType_SwingOrientation) Then GeneratePriceMods_PB8_R80825(wrapProps, wsProps, winProps, gaProps)
        If winProps.QV26_UnitType_SwingOrientationAnswer = "Inswing" AndAlso IsVisible(winProps.Q26_UnitType_SwingOrientation) Then GeneratePriceMods_PB8_R80826(wrapProps, wsProps, winProps, gaProps)
    End Sub
    ''' <summary>
    ''' Outswing rule. Unlike the others, it writes a separate modifier, "Outswing Sill Extension",
    ''' and assigns it outright, so each matching call replaces any earlier value.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB8_R80825(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8)
        Dim lBasePriceType As String = ""
        Dim lPriceConfig As String = ""
        Dim lPriceAttribute As String = ""
        Dim varPrice As Single
        Dim ltPrice As Single
        ' The swing answer is checked again here without a visibility test. The extension must
        ' have a real answer, neither "Unanswered" nor "None".
        If winProps.QV26_UnitType_SwingOrientationAnswer = "Outswing" AndAlso winProps.QV97_Frame_SillExtensionAnswer <> "Unanswered" AndAlso winProps.QV97_Frame_SillExtensionAnswer <> "None" Then
            ' The key is packed differently here: base price type and configuration are joined
            ' with "||" into one argument, and the sill finish answer goes in the configuration
            ' slot. For example, type 3 and config 7 give "3||7".
            lBasePriceType = CStr(winProps.iBasePType) + "||" + CStr(winProps.iPConf)
            lPriceConfig = winProps.QV95_Frame_SillFinishAnswer
            lPriceAttribute = "xSill Extension less or equal 2 (B-D)"
            varPrice = DataAccess.LookupPricingAttr(lPriceAttribute, "0", lBasePriceType, lPriceConfig, m_iPriceBookID)
            ltPrice = varPrice
            m_CommonPriceMods.SetPriceModValue("Outswing Sill Extension", varPrice)
            AddPricingHistory("Outswing Sill Extension", varPrice, -1, -1, -1, -1, "=", 80823, ltPrice, False)
        End If
    End Sub
    ''' <summary>
    ''' Inswing rule. It decides whether to run R80828 and, separately, R80833, from the jamb and
    ''' depth answers together with the IsSillWithHorn2015 custom condition.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB8_R80826(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8)
        ' lCondition is reused. The chained If Not lCondition blocks build a short-circuit OR for
        ' R80828, and then it is recomputed from scratch for R80833.
        Dim lCondition As Boolean
        lCondition = winProps.QV4_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q4_Frame_JambWidth) AndAlso winProps.QV96_Frame_SillDepthAnswer <> "8 9/16"" (w/ 2"" Extended Sill)" AndAlso IsVisible(winProps.Q96_Frame_SillDepth)
        If lCondition Then
            ' The custom condition is computed lazily and cached on wrapProps.
            ' CFNotSet_IsSillWithHorn2015 stays True until the first evaluation, after which every
            ' check here, and any later call sharing the same wrapProps, reads
            ' CF_IsSillWithHorn2015. It is evaluated only after a cheaper answer test has already
            ' passed.
            If wrapProps.CFNotSet_IsSillWithHorn2015 Then
                ' The parameter carries the current price modifier store and price book ID for
                ' CustomCondition to use.
                wrapProps.CF_IsSillWithHorn2015 = CustomCondition("IsSillWithHorn2015", New NonCS_Pricing.CustomPricingConditionParam(m_CommonPriceMods, m_iPriceBookID))
                wrapProps.CFNotSet_IsSillWithHorn2015 = False
            End If
            lCondition = Not wrapProps.CF_IsSillWithHorn2015
        End If
        If Not lCondition Then
            ' Second alternative: any visible jamb other than 4 5/8" with no horn, whatever the
            ' depth.
            lCondition = winProps.QV4_Frame_JambWidthAnswer <> "4 5/8"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q4_Frame_JambWidth)
            If lCondition Then
                If wrapProps.CFNotSet_IsSillWithHorn2015 Then
                    wrapProps.CF_IsSillWithHorn2015 = CustomCondition("IsSillWithHorn2015", New NonCS_Pricing.CustomPricingConditionParam(m_CommonPriceMods, m_iPriceBookID))
                    wrapProps.CFNotSet_IsSillWithHorn2015 = False
                End If
                lCondition = Not wrapProps.CF_IsSillWithHorn2015
            End If
        End If
        If Not lCondition Then
            ' Third alternative: the 6 9/16" (w/ 2") depth with a horn. For example, jamb 4 5/8"
            ' with that depth and a horn fails the first two tests (horn present, jamb is 4 5/8")
            ' but passes this one, so R80828 runs.
            lCondition = winProps.QV96_Frame_SillDepthAnswer = "6 9/16"" (w/ 2"" Extended Sill)" AndAlso IsVisible(winProps.Q96_Frame_SillDepth)
            If lCondition Then
                If wrapProps.CFNotSet_IsSillWithHorn2015 Then
                    wrapProps.CF_IsSillWithHorn2015 = CustomCondition("IsSillWithHorn2015", New NonCS_Pricing.CustomPricingConditionParam(m_CommonPriceMods, m_iPriceBookID))
                    wrapProps.CFNotSet_IsSillWithHorn2015 = False
                End If
                lCondition = wrapProps.CF_IsSillWithHorn2015
            End If
        End If
        If lCondition Then GeneratePriceMods_PB8_R80828(wrapProps, wsProps, winProps, gaProps)
        ' R80833 test: a visible depth other than 6 9/16" (w/ 2") with a horn, or failing that, a
        ' 4 5/8" jamb with the 8 9/16" (w/ 2") depth. For jamb 5 1/2", another depth and a horn,
        ' all three R80828 alternatives fail but this test passes. With jamb 5 1/2" and no horn,
        ' R80828 runs and R80833 does not.
        lCondition = winProps.QV96_Frame_SillDepthAnswer <> "6 9/16"" (w/ 2"" Extended Sill)" AndAlso IsVisible(winProps.Q96_Frame_SillDepth)
        If lCondition Then
            If wrapProps.CFNotSet_IsSillWithHorn2015 Then
                wrapProps.CF_IsSillWithHorn2015 = CustomCondition("IsSillWithHorn2015", New NonCS_Pricing.CustomPricingConditionParam(m_CommonPriceMods, m_iPriceBookID))
                wrapProps.CFNotSet_IsSillWithHorn2015 = False
            End If
            lCondition = wrapProps.CF_IsSillWithHorn2015
        End If
        If Not lCondition Then
            lCondition = winProps.QV4_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q4_Frame_JambWidth) AndAlso winProps.QV96_Frame_SillDepthAnswer = "8 9/16"" (w/ 2"" Extended Sill)" AndAlso IsVisible(winProps.Q96_Frame_SillDepth)
        End If
        If lCondition Then GeneratePriceMods_PB8_R80833(wrapProps, wsProps, winProps, gaProps)
    End Sub
    ''' <summary>
    ''' Standard inswing sill: picks the clear or black finish rule. Other or hidden finish answers
    ''' add nothing.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB8_R80828(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8)
        If winProps.QV95_Frame_SillFinishAnswer = "Clear Annodized" AndAlso IsVisible(winProps.Q95_Frame_SillFinish) Then GeneratePriceMods_PB8_R80829(wrapProps, wsProps, winProps, gaProps)
        If winProps.QV95_Frame_SillFinishAnswer = "Black Anodized" AndAlso IsVisible(winProps.Q95_Frame_SillFinish) Then GeneratePriceMods_PB8_R80831(wrapProps, wsProps, winProps, gaProps)
    End Sub

#End Region
End Class
