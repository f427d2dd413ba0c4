' Works out price modifiers for each unit of an order from that unit's configuration answers. Each
' amount goes into the unit's PriceModContainer, into a light sub-unit's container, or into the
' order-wide m_CommonPriceMods, and every change is logged through AddPricingHistory. The single
' method runs three passes over the windows, indexed by window position, with two order-wide
' checks between them that read only the first window's entries. Order matters: later rules
' multiply, subtract from or overwrite values that earlier rules stored, such as Commodity
' Discount, the glass moulding amounts and Grille Price. Results of the custom conditions are
' cached on the info objects through their CFNotSet flags, so each is computed once per object.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Common Type"
    ''' <summary>
    ''' Applies one group of pricing rules to the whole order. lWinInfos, lGaInfos, lGlassInfos and
    ''' m_lUnitPriceMods are read at the same window index for every window in m_Common.Windows, so
    ''' they must be at least that long and in the same order. The order-wide blocks read index 0 of
    ''' lWinInfos, lGaInfos and lWsInfos, so those arrays need at least one entry; an empty array
    ''' raises IndexOutOfRangeException there. Each rule first builds bTmpValue, then, if it is
    ''' True, computes tmpSingle and stores it.
    ''' </summary>
    <Global.WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB1_S10(wrapProps As WrapInfo_PB1, lWsInfos As WindowSetInfo_PB1(), lWinInfos As WindowInfo_PB1(), lGaInfos As GrilleAppInfo_PB1(), lGlassInfos As GlassInfo_PB1()())
        ' tmpSingleLast keeps the operand of the last operation (the constant, factor, lookup
        ' result or lite count) and is logged next to the result in tmpSingle. For "=" steps the
        ' two are equal; for "+", "-" and "x" steps tmpSingle is the new running value.
        Dim tmpSingleLast As Single
        Dim tmpSingle As Single
        Dim ga As GrilleAppInfo_PB1
        ' These three strings are the table key, field key and attribute name passed to
        ' LookupPricingAttr. Each lookup block reassigns all three right before its call, so
        ' values left over from an earlier block never reach a later lookup.
        Dim strTableName As String = ""
        Dim strFieldName As String = ""
        Dim strAttrToRetrieve As String = ""
        ' Container of one light sub-unit. It is set inside the light loop of the third pass and
        ' is used only for Grille Price and the grille pattern condition.
        Dim oPriceModUnit As PriceModContainer
        Dim bTmpValue As Boolean
        ' Container of the current window, taken from m_lUnitPriceMods at the same index as
        ' winInfo. Every window-level Get/SetPriceModValue in the passes goes through it.
        Dim oPriceModSet As PriceModContainer
        Dim winInfo As WindowInfo_PB1
        ' Starts as Nothing and is reassigned only when a window set containing the current window
        ' is found. If no set matches, it keeps the value from the previous window.
        Dim wsInfo As WindowSetInfo_PB1 = Nothing
        Dim glassInfo As GlassInfo_PB1
        ' First pass: screen charges. Each window gets at most one Screen value and at most one
        ' Custom Height Screen value, both written with "=", so running the pass again gives the
        ' same result.
        For nWinIndex As Integer = 0 To m_Common.Windows.Count - 1
            ' Fetch the per-window containers by position. The position in m_Common.Windows is the
            ' only link between a window and its entries in the parallel lists.
            oPriceModSet = m_lUnitPriceMods.Item(nWinIndex)
            winInfo = lWinInfos(nWinIndex)
            ga = lGaInfos(nWinIndex)
            ' The scan stops at the first window set whose Windows collection contains this
            ' window. It runs over m_lWindowsetPriceMods.Count, so lWsInfos must have at least
            ' that many entries.
            For k As Integer = 0 To m_lWindowsetPriceMods.Count - 1
                If lWsInfos(k).windowSet.Windows.Contains(winInfo.oWindow) Then
                    wsInfo = lWsInfos(k)
                    Exit For
                End If
            Next

            'QV109_Screen_ScreenOptionAnswer
            bTmpValue = winInfo.QV109_Screen_ScreenOptionAnswer = "One Screen"
            ' "One Screen" sets Screen to 150. This block and the "Two Screens" block compare the
            ' same answer with different strings, so at most one of them fires for a window.
            If bTmpValue Then
                tmpSingle = 0.0!
                ' Adding the constant to a freshly zeroed tmpSingle makes the result equal the
                ' constant, here 150. Because the operation is "=", the same 150 is logged as both
                ' result and operand.
                tmpSingle = tmpSingle + 150.0!
                tmpSingleLast = tmpSingle
                oPriceModSet.SetPriceModValue("Screen", tmpSingle)
                ' Window-level history entries pass nWinIndex with -1 for the sub-unit index and
                ' type. Light-level entries below pass tmpInt2 and SubUnitTypes.Light instead, and
                ' order-wide entries pass -1 as the window index.
                AddPricingHistory("Screen", tmpSingle, nWinIndex, -1, CType(-1, SubUnitTypes), -1, "=", 8745, tmpSingleLast, False)
            End If
            'QV109_Screen_ScreenOptionAnswer
            bTmpValue = winInfo.QV109_Screen_ScreenOptionAnswer = "Two Screens"
            ' "Two Screens" overwrites Screen with 300. Example: a window answered "Two Screens"
            ' gets Screen = 300 and a history entry with operator "=".
            If bTmpValue Then
                tmpSingle = 0.0!
                tmpSingle = tmpSingle + 300.0!
                tmpSingleLast = tmpSingle
                oPriceModSet.SetPriceModValue("Screen", tmpSingle)
                AddPricingHistory("Screen", tmpSingle, nWinIndex, -1, CType(-1, SubUnitTypes), -1, "=", 8746, tmpSingleLast, False)
            End If
            'Not applied
            'UpcEqn: IF(DV96_CallHeight = "Custom Frame Height 79""-99" AND Q96_CallHeight IsVisible,1,0)
            'UpcEqn: AND IF(iWPI =68,1,0)
            'UpcEqn: AND IF(QV109_Screen_ScreenOptionAnswer="One Screen",1,0)
            bTmpValue = (winInfo.DV96_CallHeightAnswer = "Custom Frame Height 79""-99" AndAlso IsVisible(winInfo.D96_CallHeight)) AndAlso (winInfo.QV109_Screen_ScreenOptionAnswer = "One Screen")
            'Not applied
            'UpcEqn: IF(DV96_CallHeight = "Custom Frame Height 95""-98" AND Q96_CallHeight IsVisible,1,0)
            'UpcEqn: AND IF(iWPI =68,1,0)
            'UpcEqn: AND IF(QV109_Screen_ScreenOptionAnswer="One Screen",1,0)
            bTmpValue = bTmpValue OrElse ((winInfo.DV96_CallHeightAnswer = "Custom Frame Height 95""-98" AndAlso IsVisible(winInfo.D96_CallHeight)) AndAlso (winInfo.QV109_Screen_ScreenOptionAnswer = "One Screen"))
            'Not applied
            'UpcEqn: IF(DV96_CallHeight = "Custom Frame Height 83""-97" AND Q96_CallHeight IsVisible,1,0)
            'UpcEqn: AND IF(iWPI =68,1,0)
            'UpcEqn: AND IF(QV109_Screen_ScreenOptionAnswer="One Screen",1,0)
            bTmpValue = bTmpValue OrElse ((winInfo.DV96_CallHeightAnswer = "Custom Frame Height 83""-97" AndAlso IsVisible(winInfo.D96_CallHeight)) AndAlso (winInfo.QV109_Screen_ScreenOptionAnswer = "One Screen"))
            ' Fires when the window has one screen and its height answer is one of the three
            ' custom frame height strings while D96_CallHeight is visible. It then sets Custom
            ' Height Screen to 86. A custom height whose question is hidden adds nothing.
            If bTmpValue Then
                tmpSingle = 0.0!
                tmpSingle = tmpSingle + 86.0!
                tmpSingleLast = tmpSingle
                oPriceModSet.SetPriceModValue("Custom Height Screen", tmpSingle)
                AddPricingHistory("Custom Height Screen", tmpSingle, nWinIndex, -1, CType(-1, SubUnitTypes), -1, "=", 8764, tmpSingleLast, False)
            End If
            'Not applied
            'UpcEqn: IF(DV96_CallHeight = "Custom Frame Height 95""-98" AND Q96_CallHeight IsVisible,1,0)
            'UpcEqn: AND IF(iWPI =68,1,0)
            'UpcEqn: AND IF(QV109_Screen_ScreenOptionAnswer="Two Screens",1,0)
            bTmpValue = (winInfo.DV96_CallHeightAnswer = "Custom Frame Height 95""-98" AndAlso IsVisible(winInfo.D96_CallHeight)) AndAlso (winInfo.QV109_Screen_ScreenOptionAnswer = "Two Screens")
            'Not applied
            'UpcEqn: IF(DV96_CallHeight = "Custom Frame Height 79""-99" AND Q96_CallHeight IsVisible,1,0)
            'UpcEqn: AND IF(iWPI =68,1,0)
            'UpcEqn: AND IF(QV109_Screen_ScreenOptionAnswer="Two Screens",1,0)
            bTmpValue = bTmpValue OrElse ((winInfo.DV96_CallHeightAnswer = "Custom Frame Height 79""-99" AndAlso IsVisible(winInfo.D96_CallHeight)) AndAlso (winInfo.QV109_Screen_ScreenOptionAnswer = "Two Screens"))
            'Not applied
            'UpcEqn: IF(DV96_CallHeight = "Custom Frame Height 83""-97" AND Q96_CallHeight IsVisible,1,0)
            'UpcEqn: AND IF(iWPI =68,1,0)
            'UpcEqn: AND IF(QV109_Screen_ScreenOptionAnswer="Two Screens",1,0)
            bTmpValue = bTmpValue OrElse ((winInfo.DV96_CallHeightAnswer = "Custom Frame Height 83""-97" AndAlso IsVisible(winInfo.D96_CallHeight)) AndAlso (winInfo.QV109_Screen_ScreenOptionAnswer = "Two Screens"))
            ' The same height test, but with "Two Screens", gives 172, twice the one-screen
            ' amount. Example: "Two Screens" with "Custom Frame Height 83""-97" visible leaves
            ' Screen = 300 and Custom Height Screen = 172 in the window's set.
            If bTmpValue Then
                tmpSingle = 0.0!
                tmpSingle = tmpSingle + 172.0!
                tmpSingleLast = tmpSingle
                oPriceModSet.SetPriceModValue("Custom Height Screen", tmpSingle)
                AddPricingHistory("Custom Height Screen", tmpSingle, nWinIndex, -1, CType(-1, SubUnitTypes), -1, "=", 8766, tmpSingleLast, False)
            End If
        Next

        ' Point the shared locals at the first window's entries. The order-wide block that follows
        ' judges the whole order by window 0's answers alone.
        winInfo = lWinInfos(0)
        ga = lGaInfos(0)
        wsInfo = lWsInfos(0)

        'UpcEqn: IF(QV125_UnitType_CommodityDoorAnswer="Commodity Door",1,0) AND IF(QV17_Frame_JambWidthAnswer="Other (Jamb Extension Included)",1,0) AND IF(QV28_Frame_CustomExteriorJambExtensionWidthAnswer<>"None",1,0) AND IF(QV25_Frame_ExteriorFrameMaterialAnswer="PVC",1,0) OR (IF(QV125_UnitType_CommodityDoorAnswer="Commodity Door",1,0) AND IF(QV17_Frame_JambWidthAnswer<>"Other (Jamb Extension Included)",1,0) AND IF(QV25_Frame_ExteriorFrameMaterialAnswer="PVC",1,0)) OR (IF(QV125_UnitType_CommodityDoorAnswer="Promo Plus",1,0) AND IF(QV17_Frame_JambWidthAnswer="Other (Jamb Extension Included)",1,0) AND IF(QV28_Frame_CustomExteriorJambExtensionWidthAnswer<>"None",1,0) AND IF(QV25_Frame_ExteriorFrameMaterialAnswer="PVC",1,0)) OR (IF(QV125_UnitType_CommodityDoorAnswer="Promo Plus",1,0) AND IF(QV17_Frame_JambWidthAnswer<>"Other (Jamb Extension Included)",1,0) AND IF(QV25_Frame_ExteriorFrameMaterialAnswer="PVC",1,0))
        bTmpValue = (winInfo.QV125_UnitType_CommodityDoorAnswer = "Commodity Door" AndAlso winInfo.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") AndAlso (winInfo.QV28_Frame_CustomExteriorJambExtensionWidthAnswer <> "None") AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC" OrElse ((winInfo.QV125_UnitType_CommodityDoorAnswer = "Commodity Door" AndAlso winInfo.QV17_Frame_JambWidthAnswer <> "Other (Jamb Extension Included)") AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC") OrElse ((winInfo.QV125_UnitType_CommodityDoorAnswer = "Promo Plus" AndAlso winInfo.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") AndAlso (winInfo.QV28_Frame_CustomExteriorJambExtensionWidthAnswer <> "None") AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC") OrElse ((winInfo.QV125_UnitType_CommodityDoorAnswer = "Promo Plus" AndAlso winInfo.QV17_Frame_JambWidthAnswer <> "Other (Jamb Extension Included)") AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC")
        ' The four OR'd clauses reduce to this: the commodity answer is "Commodity Door" or "Promo
        ' Plus", the exterior frame material is PVC, and either the jamb width is not "Other (Jamb
        ' Extension Included)" or the custom extension width is not "None". Example: Promo Plus,
        ' PVC, jamb "Other…" and extension "None" gives False; the same order with any other jamb
        ' width gives True.
        If bTmpValue Then
            ' The capping price is looked up with the base product type as the table key and
            ' iPConf as the field key, both converted to strings. This differs from the jamb depth
            ' lookup below, which keys on iPType.
            strTableName = CStr(winInfo.iBasePType)
            strFieldName = CStr(winInfo.iPConf)
            strAttrToRetrieve = "Commodity Capping Price"
            ' DirectCast requires this object to be a VSAPKLibrary at run time; otherwise it
            ' throws InvalidCastException. The price book in m_iPriceBookID selects which prices
            ' the lookup reads.
            tmpSingle = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(strAttrToRetrieve, "0", strTableName, strFieldName, m_iPriceBookID)
            tmpSingleLast = tmpSingle
            ' The value goes to m_CommonPriceMods, not to a window's set. Its history entry
            ' therefore carries -1 as the window index.
            m_CommonPriceMods.SetPriceModValue("PVC Exterior Capping", tmpSingle)
            AddPricingHistory("PVC Exterior Capping", tmpSingle, -1, -1, CType(-1, SubUnitTypes), -1, "=", 51000, tmpSingleLast, False)
        End If
        ' Second pass: commodity and promotional adjustments. Within each window its steps must
        ' keep this order, because the later Commodity Discount steps read the value the lookup
        ' step stored.
        For nWinIndex As Integer = 0 To m_Common.Windows.Count - 1
            oPriceModSet = m_lUnitPriceMods.Item(nWinIndex)
            winInfo = lWinInfos(nWinIndex)
            ga = lGaInfos(nWinIndex)
            For k As Integer = 0 To m_lWindowsetPriceMods.Count - 1
                If lWsInfos(k).windowSet.Windows.Contains(winInfo.oWindow) Then
                    wsInfo = lWsInfos(k)
                    Exit For
                End If
            Next

            'UpcEqn: IF(iPType =36,1,0) AND IF(QV125_UnitType_CommodityDoorAnswer="Commodity Door",1,0)
            bTmpValue = (winInfo.iPType = CType(36, ProductTypes)) AndAlso (winInfo.QV125_UnitType_CommodityDoorAnswer = "Commodity Door")
            'UpcEqn: IF(iPType =36,1,0) AND IF(QV125_UnitType_CommodityDoorAnswer="Promo Plus",1,0)
            bTmpValue = bTmpValue OrElse ((winInfo.iPType = CType(36, ProductTypes)) AndAlso (winInfo.QV125_UnitType_CommodityDoorAnswer = "Promo Plus"))
            ' Product type 36 with "Commodity Door" or "Promo Plus" adds 50 to the Base Price
            ' already in the set.
            If bTmpValue Then
                tmpSingle = 0.0!
                tmpSingle = tmpSingle + 50.0!
                tmpSingleLast = tmpSingle
                ' The addition reads the current Base Price, so its result depends on whatever
                ' earlier code stored there. Example: 1200 becomes 1250, logged as "+" with
                ' operand 50.
                tmpSingle = tmpSingle + oPriceModSet.GetPriceModValue("Base Price")
                oPriceModSet.SetPriceModValue("Base Price", tmpSingle)
                AddPricingHistory("Base Price", tmpSingle, nWinIndex, -1, CType(-1, SubUnitTypes), -1, "+", 50989, tmpSingleLast, False)
            End If
            'UpcEqn: IF(QV125_UnitType_CommodityDoorAnswer="Commodity Door",1,0) AND IF(QV49_DoorPanel_DoorGlassFamilyAnswer="Cut Out - No Glass, With Glass Moulding",1,0) AND IF(QV53_DoorPanel_GlassSizeAnswer="22 x 36",1,0)
            bTmpValue = (winInfo.QV125_UnitType_CommodityDoorAnswer = "Commodity Door") AndAlso (winInfo.QV49_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") AndAlso (winInfo.QV53_DoorPanel_GlassSizeAnswer = "22 x 36")
            'UpcEqn: IF(QV125_UnitType_CommodityDoorAnswer="Promo Plus",1,0) AND IF(QV49_DoorPanel_DoorGlassFamilyAnswer="Cut Out - No Glass, With Glass Moulding",1,0) AND IF(QV53_DoorPanel_GlassSizeAnswer="22 x 36",1,0)
            bTmpValue = bTmpValue OrElse ((winInfo.QV125_UnitType_CommodityDoorAnswer = "Promo Plus") AndAlso (winInfo.QV49_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") AndAlso (winInfo.QV53_DoorPanel_GlassSizeAnswer = "22 x 36"))
            ' Commodity or promo doors with the cut-out glass family and size "22 x 36" get Glass
            ' Moulding set to 38, replacing any earlier value.
            If bTmpValue Then
                tmpSingle = 0.0!
                tmpSingle = tmpSingle + 38.0!
                tmpSingleLast = tmpSingle
                oPriceModSet.SetPriceModValue("Glass Moulding", tmpSingle)
                AddPricingHistory("Glass Moulding", tmpSingle, nWinIndex, -1, CType(-1, SubUnitTypes), -1, "=", 51039, tmpSingleLast, False)
            End If

            'UpcEqn: IF(QV125_UnitType_CommodityDoorAnswer="Commodity Door",1,0) AND IF(QV68_Frame_BaseJambDepthFloatValue <=5.5,1,0) AND IF(QV68_Frame_BaseJambDepthFloatValue >= 0,1,0)
            bTmpValue = (winInfo.QV125_UnitType_CommodityDoorAnswer = "Commodity Door") AndAlso (winInfo.QV68_Frame_BaseJambDepthFloatValue <= CType(5.5!, Single)) AndAlso (winInfo.QV68_Frame_BaseJambDepthFloatValue >= CType(0!, Single))
            'UpcEqn: IF(QV125_UnitType_CommodityDoorAnswer="Promo Plus",1,0) AND IF(QV68_Frame_BaseJambDepthFloatValue <=5.5,1,0) AND IF(QV68_Frame_BaseJambDepthFloatValue >= 0,1,0)
            bTmpValue = bTmpValue OrElse ((winInfo.QV125_UnitType_CommodityDoorAnswer = "Promo Plus") AndAlso (winInfo.QV68_Frame_BaseJambDepthFloatValue <= CType(5.5!, Single)) AndAlso (winInfo.QV68_Frame_BaseJambDepthFloatValue >= CType(0!, Single)))
            ' Both bounds are inclusive. A base jamb depth of 0 or 5.5 qualifies, while 5.6 or a
            ' negative depth does not. The single-precision literals keep the comparison in
            ' Single.
            If bTmpValue Then
                ' This lookup keys on the product type as the table key and an empty field key, so
                ' it returns one price per product type.
                strTableName = CStr(winInfo.iPType)
                strFieldName = String.Empty
                strAttrToRetrieve = "Commodity Jamb Depth Price"
                tmpSingle = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(strAttrToRetrieve, "0", strTableName, strFieldName, m_iPriceBookID)
                ' The looked-up price is stored negated, as a deduction. Example: a lookup result
                ' of 12 stores Base Jamb Depth = -12.
                tmpSingle = tmpSingle * CType(-1, Single)
                tmpSingleLast = tmpSingle
                oPriceModSet.SetPriceModValue("Base Jamb Depth", tmpSingle)
                AddPricingHistory("Base Jamb Depth", tmpSingle, nWinIndex, -1, CType(-1, SubUnitTypes), -1, "=", 51001, tmpSingleLast, False)
            End If
            'Not applied
            'UpcEqn: NOT(IF(iPType =1,1,0))
            'UpcEqn: AND NOT(IF(iPType =39,1,0)) AND IF(QV125_UnitType_CommodityDoorAnswer="Commodity Door",1,0) AND NOT(IF(QV49_DoorPanel_DoorGlassFamilyAnswer="Unanswered",1,0))
            bTmpValue = (winInfo.iPType <> CType(1, ProductTypes)) AndAlso (winInfo.iPType <> CType(39, ProductTypes)) AndAlso (winInfo.QV125_UnitType_CommodityDoorAnswer = "Commodity Door") AndAlso (winInfo.QV49_DoorPanel_DoorGlassFamilyAnswer <> "Unanswered")
            'Not applied
            'UpcEqn: NOT(IF(iPType =39,1,0))
            'UpcEqn: AND NOT(IF(iPType =1,1,0)) AND IF(QV125_UnitType_CommodityDoorAnswer="Promo Plus",1,0) AND NOT(IF(QV49_DoorPanel_DoorGlassFamilyAnswer="Unanswered",1,0))
            bTmpValue = bTmpValue OrElse ((winInfo.iPType <> CType(39, ProductTypes)) AndAlso (winInfo.iPType <> CType(1, ProductTypes)) AndAlso (winInfo.QV125_UnitType_CommodityDoorAnswer = "Promo Plus") AndAlso (winInfo.QV49_DoorPanel_DoorGlassFamilyAnswer <> "Unanswered"))
            ' Applies to commodity or promo units of any product type except 1 and 39, once the
            ' door glass family has been answered. The discount amount comes from a lookup keyed
            ' on the glass answers.
            If bTmpValue Then
                ' Composite keys join the answers with "||". Example: family "Standard Complete
                ' Line", type "Clear" and energetic glass "Low E/Argon" give the table key
                ' "Standard Complete Line||Clear||Low E/Argon". The field key joins glazing method
                ' and glass size the same way.
                strTableName = winInfo.QV49_DoorPanel_DoorGlassFamilyAnswer + "||" + winInfo.QV52_DoorPanel_StandardGlazingTypeAnswer + "||" + winInfo.QV54_DoorPanel_EnergeticGlassAnswer
                strFieldName = winInfo.QV51_DoorPanel_StandardGlazingMethodAnswer + "||" + winInfo.QV53_DoorPanel_GlassSizeAnswer
                strAttrToRetrieve = "Commodity Discount"
                tmpSingle = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(strAttrToRetrieve, "0", strTableName, strFieldName, m_iPriceBookID)
                ' The discount is stored negated. Example: a lookup result of 40 stores Commodity
                ' Discount = -40, overwriting any earlier value.
                tmpSingle = tmpSingle * CType(-1, Single)
                tmpSingleLast = tmpSingle
                oPriceModSet.SetPriceModValue("Commodity Discount", tmpSingle)
                AddPricingHistory("Commodity Discount", tmpSingle, nWinIndex, -1, CType(-1, SubUnitTypes), -1, "=", 32655, tmpSingleLast, False)
            End If
            'UpcEqn: IF(iPType =36,1,0) AND IF(QV125_UnitType_CommodityDoorAnswer="Commodity Door",1,0)
            bTmpValue = (winInfo.iPType = CType(36, ProductTypes)) AndAlso (winInfo.QV125_UnitType_CommodityDoorAnswer = "Commodity Door")
            'UpcEqn: IF(iPType =31,1,0) AND IF(QV125_UnitType_CommodityDoorAnswer="Commodity Door",1,0)
            bTmpValue = bTmpValue OrElse ((winInfo.iPType = CType(31, ProductTypes)) AndAlso (winInfo.QV125_UnitType_CommodityDoorAnswer = "Commodity Door"))
            'UpcEqn: IF(iPType =28,1,0) AND IF(QV125_UnitType_CommodityDoorAnswer="Commodity Door",1,0)
            bTmpValue = bTmpValue OrElse ((winInfo.iPType = CType(28, ProductTypes)) AndAlso (winInfo.QV125_UnitType_CommodityDoorAnswer = "Commodity Door"))
            'UpcEqn: IF(iPType =36,1,0) AND IF(QV125_UnitType_CommodityDoorAnswer="Promo Plus",1,0)
            bTmpValue = bTmpValue OrElse ((winInfo.iPType = CType(36, ProductTypes)) AndAlso (winInfo.QV125_UnitType_CommodityDoorAnswer = "Promo Plus"))
            'UpcEqn: IF(iPType =31,1,0) AND IF(QV125_UnitType_CommodityDoorAnswer="Promo Plus",1,0)
            bTmpValue = bTmpValue OrElse ((winInfo.iPType = CType(31, ProductTypes)) AndAlso (winInfo.QV125_UnitType_CommodityDoorAnswer = "Promo Plus"))
            'UpcEqn: IF(iPType =28,1,0) AND IF(QV125_UnitType_CommodityDoorAnswer="Promo Plus",1,0)
            bTmpValue = bTmpValue OrElse ((winInfo.iPType = CType(28, ProductTypes)) AndAlso (winInfo.QV125_UnitType_CommodityDoorAnswer = "Promo Plus"))
            ' For product types 36, 31 and 28 with a commodity or promo answer, the current
            ' Commodity Discount is doubled. The history logs factor 2 with operator "x".
            If bTmpValue Then
                tmpSingle = 0.0!
                tmpSingle = tmpSingle + 2.0!
                tmpSingleLast = tmpSingle
                ' The multiplication reads whatever the set holds at this point. If the lookup
                ' block above did not fire for this window, that is the value stored before this
                ' pass.
                tmpSingle = tmpSingle * oPriceModSet.GetPriceModValue("Commodity Discount")
                oPriceModSet.SetPriceModValue("Commodity Discount", tmpSingle)
                AddPricingHistory("Commodity Discount", tmpSingle, nWinIndex, -1, CType(-1, SubUnitTypes), -1, "x", 51048, tmpSingleLast, False)
            End If
            'UpcEqn: IF(iPType =36,1,0) AND IF(QV125_UnitType_CommodityDoorAnswer="Commodity Door",1,0)
            bTmpValue = (winInfo.iPType = CType(36, ProductTypes)) AndAlso (winInfo.QV125_UnitType_CommodityDoorAnswer = "Commodity Door")
            'UpcEqn: IF(iPType =31,1,0) AND IF(QV125_UnitType_CommodityDoorAnswer="Commodity Door",1,0)
            bTmpValue = bTmpValue OrElse ((winInfo.iPType = CType(31, ProductTypes)) AndAlso (winInfo.QV125_UnitType_CommodityDoorAnswer = "Commodity Door"))
            'UpcEqn: IF(iPType =28,1,0) AND IF(QV125_UnitType_CommodityDoorAnswer="Commodity Door",1,0)
            bTmpValue = bTmpValue OrElse ((winInfo.iPType = CType(28, ProductTypes)) AndAlso (winInfo.QV125_UnitType_CommodityDoorAnswer = "Commodity Door"))
            'UpcEqn: IF(iPType =36,1,0) AND IF(QV125_UnitType_CommodityDoorAnswer="Promo Plus",1,0)
            bTmpValue = bTmpValue OrElse ((winInfo.iPType = CType(36, ProductTypes)) AndAlso (winInfo.QV125_UnitType_CommodityDoorAnswer = "Promo Plus"))
            'UpcEqn: IF(iPType =31,1,0) AND IF(QV125_UnitType_CommodityDoorAnswer="Promo Plus",1,0)
            bTmpValue = bTmpValue OrElse ((winInfo.iPType = CType(31, ProductTypes)) AndAlso (winInfo.QV125_UnitType_CommodityDoorAnswer = "Promo Plus"))
            'UpcEqn: IF(iPType =28,1,0) AND IF(QV125_UnitType_CommodityDoorAnswer="Promo Plus",1,0)
            bTmpValue = bTmpValue OrElse ((winInfo.iPType = CType(28, ProductTypes)) AndAlso (winInfo.QV125_UnitType_CommodityDoorAnswer = "Promo Plus"))
            ' The same product types then have 57 subtracted from the discount. Doubling comes
            ' first, so a lookup result of 40 goes -40, then -80, then -137. Swapping the two
            ' blocks would give -194 instead.
            If bTmpValue Then
                tmpSingle = 0.0!
                tmpSingle = tmpSingle + 57.0!
                tmpSingleLast = tmpSingle
                ' The stored value is the minuend: current discount minus 57, not 57 minus the
                ' discount.
                tmpSingle = oPriceModSet.GetPriceModValue("Commodity Discount") - tmpSingle
                oPriceModSet.SetPriceModValue("Commodity Discount", tmpSingle)
                AddPricingHistory("Commodity Discount", tmpSingle, nWinIndex, -1, CType(-1, SubUnitTypes), -1, "-", 57398, tmpSingleLast, False)
            End If
        Next

        ' Reset the shared locals to the first window again for the second order-wide block.
        winInfo = lWinInfos(0)
        ga = lGaInfos(0)
        wsInfo = lWsInfos(0)

        'UpcEqn: IF(QV125_UnitType_CommodityDoorAnswer="Commodity Door",1,0) AND IF(QV17_Frame_JambWidthAnswer="Other (Jamb Extension Included)",1,0) AND IF(QV25_Frame_ExteriorFrameMaterialAnswer="PVC",1,0) OR (IF(QV125_UnitType_CommodityDoorAnswer="Promo Plus",1,0) AND IF(QV17_Frame_JambWidthAnswer="Other (Jamb Extension Included)",1,0) AND IF(QV25_Frame_ExteriorFrameMaterialAnswer="PVC",1,0))
        bTmpValue = (winInfo.QV125_UnitType_CommodityDoorAnswer = "Commodity Door") AndAlso (winInfo.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC" OrElse ((winInfo.QV125_UnitType_CommodityDoorAnswer = "Promo Plus") AndAlso (winInfo.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") AndAlso winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC")
        ' This test is narrower than the capping test above: it requires jamb width "Other (Jamb
        ' Extension Included)" and does not look at the custom extension width. So a PVC commodity
        ' order with extension "None" skips capping but still reaches this step.
        If bTmpValue Then
            tmpSingle = 0.0!
            tmpSingle = tmpSingle + 38.0!
            tmpSingleLast = tmpSingle
            ' Takes 38 off the order-wide Exterior Frame Extension. Example: 120 becomes 82,
            ' logged with operator "-" and operand 38.
            tmpSingle = m_CommonPriceMods.GetPriceModValue("Exterior Frame Extension") - tmpSingle
            m_CommonPriceMods.SetPriceModValue("Exterior Frame Extension", tmpSingle)
            AddPricingHistory("Exterior Frame Extension", tmpSingle, -1, -1, CType(-1, SubUnitTypes), -1, "-", 55949, tmpSingleLast, False)
        End If
        ' Third pass: glass moulding, light-level grille prices, lite price and stain. The
        ' moulding multipliers here scale values set earlier in the same window iteration, so the
        ' set steps must stay ahead of them.
        For nWinIndex As Integer = 0 To m_Common.Windows.Count - 1
            oPriceModSet = m_lUnitPriceMods.Item(nWinIndex)
            winInfo = lWinInfos(nWinIndex)
            ga = lGaInfos(nWinIndex)
            For k As Integer = 0 To m_lWindowsetPriceMods.Count - 1
                If lWsInfos(k).windowSet.Windows.Contains(winInfo.oWindow) Then
                    wsInfo = lWsInfos(k)
                    Exit For
                End If
            Next

            'UpcEqn: IF(QV49_DoorPanel_DoorGlassFamilyAnswer="Standard Complete Line",1,0) AND IF(QV52_DoorPanel_StandardGlazingTypeAnswer="Esta",1,0) AND IF(QV54_DoorPanel_EnergeticGlassAnswer <> "Clear",1,0) AND IF(QV37_DoorPanel_GlassMouldingAnswer="PVC Interior / PVC Exterior",1,0)
            bTmpValue = (winInfo.QV49_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line") AndAlso (winInfo.QV52_DoorPanel_StandardGlazingTypeAnswer = "Esta") AndAlso (winInfo.QV54_DoorPanel_EnergeticGlassAnswer <> "Clear") AndAlso winInfo.QV37_DoorPanel_GlassMouldingAnswer = "PVC Interior / PVC Exterior"
            'UpcEqn: IF(QV49_DoorPanel_DoorGlassFamilyAnswer="Standard Complete Line",1,0) AND IF(QV52_DoorPanel_StandardGlazingTypeAnswer <> "Esta",1,0) AND IF(QV37_DoorPanel_GlassMouldingAnswer="PVC Interior / PVC Exterior",1,0)
            bTmpValue = bTmpValue OrElse ((winInfo.QV49_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line") AndAlso (winInfo.QV52_DoorPanel_StandardGlazingTypeAnswer <> "Esta") AndAlso winInfo.QV37_DoorPanel_GlassMouldingAnswer = "PVC Interior / PVC Exterior")
            'UpcEqn: IF(QV50_SidelitePanel_SideliteGlassFamilyAnswer="Standard Complete Line",1,0) AND IF(QV40_SidelitePanel_SideliteGlassMouldingAnswer="PVC Interior / PVC Exterior",1,0)
            bTmpValue = bTmpValue OrElse ((winInfo.QV50_SidelitePanel_SideliteGlassFamilyAnswer = "Standard Complete Line") AndAlso winInfo.QV40_SidelitePanel_SideliteGlassMouldingAnswer = "PVC Interior / PVC Exterior")
            ' Any of three cases sets Contour Glass Moulding to 20. In two of them the door panel
            ' family is "Standard Complete Line" with PVC-both-sides moulding; the "Esta" glazing
            ' case also needs energetic glass other than "Clear". In the third, the sidelite
            ' family and sidelite moulding match the same values.
            If bTmpValue Then
                tmpSingle = 0.0!
                tmpSingle = tmpSingle + 20.0!
                tmpSingleLast = tmpSingle
                oPriceModSet.SetPriceModValue("Contour Glass Moulding", tmpSingle)
                AddPricingHistory("Contour Glass Moulding", tmpSingle, nWinIndex, -1, CType(-1, SubUnitTypes), -1, "=", 56354, tmpSingleLast, False)
            End If
            'UpcEqn: IF(iPType <> 39,1,0) AND IF(QV37_DoorPanel_GlassMouldingAnswer="Contemporary PVC",1,0)
            bTmpValue = (winInfo.iPType <> CType(39, ProductTypes)) AndAlso (winInfo.QV37_DoorPanel_GlassMouldingAnswer = "Contemporary PVC")
            'UpcEqn: IF(iPType = 39,1,0) AND IF(QV40_SidelitePanel_SideliteGlassMouldingAnswer="Contemporary PVC",1,0)
            bTmpValue = bTmpValue OrElse ((winInfo.iPType = CType(39, ProductTypes)) AndAlso (winInfo.QV40_SidelitePanel_SideliteGlassMouldingAnswer = "Contemporary PVC"))
            ' The product type decides which answer counts. For product type 39 the sidelite
            ' moulding answer is checked; for every other type the door panel moulding answer is
            ' checked.
            If bTmpValue Then
                ' CustomValue computes the amount from the window's set and price book. Its result
                ' overwrites Contemporary Glass Moulding.
                tmpSingle = CustomValue("GetPVCGlassMouldingUpcharge_Contemporain", New CustomPricingValueParam(oPriceModSet, m_iPriceBookID))
                tmpSingleLast = tmpSingle
                oPriceModSet.SetPriceModValue("Contemporary Glass Moulding", tmpSingle)
                AddPricingHistory("Contemporary Glass Moulding", tmpSingle, nWinIndex, -1, CType(-1, SubUnitTypes), -1, "=", 76725, tmpSingleLast, False)
            End If
            'UpcEqn: IF(QV59_DoorPanel_GlassQuantityAnswer="2",1,0) AND Q59_DoorPanel_GlassQuantity  IsVisible
            bTmpValue = (winInfo.QV59_DoorPanel_GlassQuantityAnswer = "2") AndAlso IsVisible(winInfo.Q59_DoorPanel_GlassQuantity)
            ' Glass quantity "2" doubles both moulding amounts. It counts only while Q59 is
            ' visible, so a hidden quantity answer leaves both amounts as they are.
            If bTmpValue Then
                tmpSingle = 0.0!
                tmpSingle = tmpSingle + 2.0!
                tmpSingleLast = tmpSingle
                ' The factor is applied to the amount currently stored, including one left from
                ' earlier code when neither set step above fired in this pass.
                tmpSingle = tmpSingle * oPriceModSet.GetPriceModValue("Contour Glass Moulding")
                oPriceModSet.SetPriceModValue("Contour Glass Moulding", tmpSingle)
                AddPricingHistory("Contour Glass Moulding", tmpSingle, nWinIndex, -1, CType(-1, SubUnitTypes), -1, "x", 56355, tmpSingleLast, False)
                tmpSingle = 0.0!
                tmpSingle = tmpSingle + 2.0!
                tmpSingleLast = tmpSingle
                tmpSingle = tmpSingle * oPriceModSet.GetPriceModValue("Contemporary Glass Moulding")
                oPriceModSet.SetPriceModValue("Contemporary Glass Moulding", tmpSingle)
                AddPricingHistory("Contemporary Glass Moulding", tmpSingle, nWinIndex, -1, CType(-1, SubUnitTypes), -1, "x", 76733, tmpSingleLast, False)
            End If
            'UpcEqn: IF(QV59_DoorPanel_GlassQuantityAnswer="3",1,0) AND Q59_DoorPanel_GlassQuantity  IsVisible
            bTmpValue = (winInfo.QV59_DoorPanel_GlassQuantityAnswer = "3") AndAlso IsVisible(winInfo.Q59_DoorPanel_GlassQuantity)
            ' For quantities 2, 3 and 4, both the contour and contemporary mouldings are multiplied.
            If bTmpValue Then
                ' Quantity "3" triples both amounts. Example: Contour 20 becomes 60. The quantity
                ' blocks compare one answer with different strings, so at most one of them fires.
                tmpSingle = 0.0!
                tmpSingle = tmpSingle + 3.0!
                tmpSingleLast = tmpSingle
                tmpSingle = tmpSingle * oPriceModSet.GetPriceModValue("Contour Glass Moulding")
                oPriceModSet.SetPriceModValue("Contour Glass Moulding", tmpSingle)
                AddPricingHistory("Contour Glass Moulding", tmpSingle, nWinIndex, -1, CType(-1, SubUnitTypes), -1, "x", 56356, tmpSingleLast, False)
                tmpSingle = 0.0!
                tmpSingle = tmpSingle + 3.0!
                tmpSingleLast = tmpSingle
                tmpSingle = tmpSingle * oPriceModSet.GetPriceModValue("Contemporary Glass Moulding")
                oPriceModSet.SetPriceModValue("Contemporary Glass Moulding", tmpSingle)
                AddPricingHistory("Contemporary Glass Moulding", tmpSingle, nWinIndex, -1, CType(-1, SubUnitTypes), -1, "x", 76734, tmpSingleLast, False)
            End If
            'UpcEqn: IF(QV59_DoorPanel_GlassQuantityAnswer="4",1,0) AND Q59_DoorPanel_GlassQuantity  IsVisible
            bTmpValue = (winInfo.QV59_DoorPanel_GlassQuantityAnswer = "4") AndAlso IsVisible(winInfo.Q59_DoorPanel_GlassQuantity)
            ' Quantity "4" multiplies both amounts by 4. Example: Contour 20 becomes 80.
            If bTmpValue Then
                tmpSingle = 0.0!
                tmpSingle = tmpSingle + 4.0!
                tmpSingleLast = tmpSingle
                tmpSingle = tmpSingle * oPriceModSet.GetPriceModValue("Contour Glass Moulding")
                oPriceModSet.SetPriceModValue("Contour Glass Moulding", tmpSingle)
                AddPricingHistory("Contour Glass Moulding", tmpSingle, nWinIndex, -1, CType(-1, SubUnitTypes), -1, "x", 60276, tmpSingleLast, False)
                tmpSingle = 0.0!
                tmpSingle = tmpSingle + 4.0!
                tmpSingleLast = tmpSingle
                tmpSingle = tmpSingle * oPriceModSet.GetPriceModValue("Contemporary Glass Moulding")
                oPriceModSet.SetPriceModValue("Contemporary Glass Moulding", tmpSingle)
                AddPricingHistory("Contemporary Glass Moulding", tmpSingle, nWinIndex, -1, CType(-1, SubUnitTypes), -1, "x", 76735, tmpSingleLast, False)
            End If
            'UpcEqn: IF(iPType =36,1,0)
            bTmpValue = (winInfo.iPType = CType(36, ProductTypes))
            'UpcEqn: OR IF(iPType =31,1,0)
            If Not bTmpValue Then bTmpValue = (winInfo.iPType = CType(31, ProductTypes))
            'UpcEqn: OR IF(iPType =28,1,0)
            If Not bTmpValue Then bTmpValue = (winInfo.iPType = CType(28, ProductTypes))
            ' For product types 36, 31 and 28, both amounts are doubled once more, on top of any
            ' quantity factor. Example: Contour 20 with quantity "3" on product type 31 ends at
            ' 120. The chained If Not lines form a plain OR.
            If bTmpValue Then
                tmpSingle = 0.0!
                tmpSingle = tmpSingle + 2.0!
                tmpSingleLast = tmpSingle
                tmpSingle = tmpSingle * oPriceModSet.GetPriceModValue("Contour Glass Moulding")
                oPriceModSet.SetPriceModValue("Contour Glass Moulding", tmpSingle)
                AddPricingHistory("Contour Glass Moulding", tmpSingle, nWinIndex, -1, CType(-1, SubUnitTypes), -1, "x", 56380, tmpSingleLast, False)
                tmpSingle = 0.0!
                tmpSingle = tmpSingle + 2.0!
                tmpSingleLast = tmpSingle
                tmpSingle = tmpSingle * oPriceModSet.GetPriceModValue("Contemporary Glass Moulding")
                oPriceModSet.SetPriceModValue("Contemporary Glass Moulding", tmpSingle)
                AddPricingHistory("Contemporary Glass Moulding", tmpSingle, nWinIndex, -1, CType(-1, SubUnitTypes), -1, "x", 76736, tmpSingleLast, False)
            End If
            'Not applied
            'UpcEqn: IF(QV51_DoorPanel_StandardGlazingMethodAnswer="Mini-Blinds, Raise/Lower and Tilt, Low E",1,0) AND Q51_DoorPanel_StandardGlazingMethod  IsVisible
            'UpcEqn: OR IF(QV53_DoorPanel_GlassSizeAnswer="Custom",1,0) AND Q53_DoorPanel_GlassSize  IsVisible
            bTmpValue = (winInfo.QV51_DoorPanel_StandardGlazingMethodAnswer = "Mini-Blinds, Raise/Lower and Tilt, Low E") AndAlso IsVisible(winInfo.Q51_DoorPanel_StandardGlazingMethod)
            bTmpValue = bTmpValue OrElse ((winInfo.QV53_DoorPanel_GlassSizeAnswer = "Custom") AndAlso IsVisible(winInfo.Q53_DoorPanel_GlassSize))
            ' A visible mini-blinds glazing method or a visible "Custom" glass size sets Commodity
            ' Discount to 0. This runs after the second pass, so it replaces the looked-up,
            ' doubled and reduced discount for this window.
            If bTmpValue Then
                tmpSingle = 0.0!
                tmpSingleLast = tmpSingle
                oPriceModSet.SetPriceModValue("Commodity Discount", tmpSingle)
                AddPricingHistory("Commodity Discount", tmpSingle, nWinIndex, -1, CType(-1, SubUnitTypes), -1, "=", 57317, tmpSingleLast, False)
            End If
            ' Loops over the window's light sub-units. lGlassInfos(nWinIndex) must have at least
            ' as many entries as oPriceModSet.lSubUnits(SubUnitTypes.Light), in the same order,
            ' because both are read with tmpInt2.
            For tmpInt2 As Integer = 0 To oPriceModSet.lSubUnits(SubUnitTypes.Light).Count - 1
                oPriceModUnit = oPriceModSet.lSubUnits(SubUnitTypes.Light)(tmpInt2)
                ' glassInfo holds this light's answers, while ga is still the window-level entry
                ' read from lGaInfos at nWinIndex.
                glassInfo = lGlassInfos(nWinIndex)(tmpInt2)
                'Not applied
                'UpcEqn: IF(QV127_UnitType_CommodityDoorAnswer="Commodity Door",1,0) AND Q127_UnitType_CommodityDoor  IsVisible
                'UpcEqn: AND IF(QV129_DoorPanel_DoorGlassFamilyAnswer="Standard Complete Line",1,0) AND Q129_DoorPanel_DoorGlassFamily  IsVisible
                'UpcEqn: AND IF(iGAI =1,1,0) AND .CF_IsTypicalGrillePattern <> 0
                bTmpValue = (glassInfo.QV127_UnitType_CommodityDoorAnswer = "Commodity Door") AndAlso IsVisible(glassInfo.Q127_UnitType_CommodityDoor) AndAlso (glassInfo.QV129_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line") AndAlso IsVisible(glassInfo.Q129_DoorPanel_DoorGlassFamily) AndAlso (ga.iGAI = 1)
                ' The custom grille pattern condition is computed only after the cheaper answer
                ' and visibility tests pass. The CFNotSet flag stores its result on glassInfo, so
                ' later checks and later rules reuse it without recomputing.
                If bTmpValue Then
                    If glassInfo.CFNotSet_IsTypicalGrillePattern Then
                        glassInfo.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(oPriceModUnit, m_iPriceBookID))
                        glassInfo.CFNotSet_IsTypicalGrillePattern = False
                    End If
                    bTmpValue = glassInfo.CF_IsTypicalGrillePattern
                End If
                'UpcEqn: AND IF(iGAI =2,1,0) AND .CF_IsTypicalGrillePattern <> 0
                If Not bTmpValue Then
                    ' Tried only when the previous variant failed. Variants differ only in the
                    ' commodity answer and the required iGAI, so at most one of them passes its
                    ' answer and iGAI tests. The grille pattern condition is therefore computed at
                    ' most once per light.
                    bTmpValue = (glassInfo.QV127_UnitType_CommodityDoorAnswer = "Commodity Door") AndAlso IsVisible(glassInfo.Q127_UnitType_CommodityDoor) AndAlso (glassInfo.QV129_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line") AndAlso IsVisible(glassInfo.Q129_DoorPanel_DoorGlassFamily) AndAlso (ga.iGAI = 2)
                    If bTmpValue Then
                        If glassInfo.CFNotSet_IsTypicalGrillePattern Then
                            glassInfo.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(oPriceModUnit, m_iPriceBookID))
                            glassInfo.CFNotSet_IsTypicalGrillePattern = False
                        End If
                        bTmpValue = glassInfo.CF_IsTypicalGrillePattern
                    End If
                End If
                'UpcEqn: AND IF(QV127_UnitType_CommodityDoorAnswer="Promo Plus",1,0) AND Q127_UnitType_CommodityDoor  IsVisible
                'UpcEqn: AND IF(QV129_DoorPanel_DoorGlassFamilyAnswer="Standard Complete Line",1,0) AND Q129_DoorPanel_DoorGlassFamily  IsVisible
                'UpcEqn: AND IF(iGAI =1,1,0) AND .CF_IsTypicalGrillePattern <> 0
                If Not bTmpValue Then
                    ' The same check again, for "Promo Plus" with iGAI equal to 1.
                    bTmpValue = (glassInfo.QV127_UnitType_CommodityDoorAnswer = "Promo Plus") AndAlso IsVisible(glassInfo.Q127_UnitType_CommodityDoor) AndAlso (glassInfo.QV129_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line") AndAlso IsVisible(glassInfo.Q129_DoorPanel_DoorGlassFamily) AndAlso (ga.iGAI = 1)
                    If bTmpValue Then
                        If glassInfo.CFNotSet_IsTypicalGrillePattern Then
                            glassInfo.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(oPriceModUnit, m_iPriceBookID))
                            glassInfo.CFNotSet_IsTypicalGrillePattern = False
                        End If
                        bTmpValue = glassInfo.CF_IsTypicalGrillePattern
                    End If
                End If
                'UpcEqn: AND IF(iGAI =2,1,0) AND .CF_IsTypicalGrillePattern <> 0
                If Not bTmpValue Then
                    ' The last variant, "Promo Plus" with iGAI equal to 2. If it fails, bTmpValue
                    ' stays False and no grille price is set.
                    bTmpValue = (glassInfo.QV127_UnitType_CommodityDoorAnswer = "Promo Plus") AndAlso IsVisible(glassInfo.Q127_UnitType_CommodityDoor) AndAlso (glassInfo.QV129_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line") AndAlso IsVisible(glassInfo.Q129_DoorPanel_DoorGlassFamily) AndAlso (ga.iGAI = 2)
                    If bTmpValue Then
                        If glassInfo.CFNotSet_IsTypicalGrillePattern Then
                            glassInfo.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(oPriceModUnit, m_iPriceBookID))
                            glassInfo.CFNotSet_IsTypicalGrillePattern = False
                        End If
                        bTmpValue = glassInfo.CF_IsTypicalGrillePattern
                    End If
                End If
                ' Grille Price is first set to a flat 9 for the light and then scaled by the
                ' number of lites.
                If bTmpValue Then
                    tmpSingle = 0.0!
                    tmpSingle = tmpSingle + 9.0!
                    tmpSingleLast = tmpSingle
                    oPriceModUnit.SetPriceModValue("Grille Price", tmpSingle)
                    AddPricingHistory("Grille Price", tmpSingle, nWinIndex, tmpInt2, SubUnitTypes.Light, -1, "=", 60535, tmpSingleLast, False)
                    ' The lite count comes from the sub-unit's containing unit and glass. It is
                    ' logged as the operand of the "x" step that follows.
                    tmpSingle = GetNumberOfLitesRectangle(oPriceModUnit.ContainingUnit, oPriceModUnit.ContainingGlass)
                    tmpSingleLast = tmpSingle
                    ' Multiplies the 9 just stored. Example: 6 lites store Grille Price = 54,
                    ' logged as "x" with operand 6.
                    tmpSingle = tmpSingle * oPriceModUnit.GetPriceModValue("Grille Price")
                    oPriceModUnit.SetPriceModValue("Grille Price", tmpSingle)
                    AddPricingHistory("Grille Price", tmpSingle, nWinIndex, tmpInt2, SubUnitTypes.Light, -1, "x", 61145, tmpSingleLast, False)
                End If
                'UpcEqn: IF(QV127_UnitType_CommodityDoorAnswer="Commodity Door",1,0) AND Q127_UnitType_CommodityDoor  IsVisible
                'UpcEqn: AND IF(QV129_DoorPanel_DoorGlassFamilyAnswer="Standard Complete Line",1,0) AND Q129_DoorPanel_DoorGlassFamily  IsVisible
                'UpcEqn: AND IF(QV130_DoorPanel_StandardGlazingMethodAnswer="Double Sealed Unit",1,0) AND Q130_DoorPanel_StandardGlazingMethod  IsVisible
                'UpcEqn: AND IF(QV131_DoorPanel_StandardGlazingTypeAnswer="Clear",1,0) AND Q131_DoorPanel_StandardGlazingType  IsVisible
                'UpcEqn: AND IF(QV132_DoorPanel_GlassSizeAnswer="21 5/8 x 9 3/4 Half Moon",1,0) AND Q132_DoorPanel_GlassSize  IsVisible
                'UpcEqn: AND IF(QV133_DoorPanel_EnergeticGlassAnswer="Low E/Argon",1,0) AND Q133_DoorPanel_EnergeticGlass  IsVisible
                'UpcEqn: AND IF(QV134_ga_GrilleColorAnswer="White",1,0) AND Q134_ga_GrilleColor  IsVisible
                'UpcEqn: AND IF(iGAI =2,1,0)
                'UpcEqn: AND IF(iGPI =10,1,0)
                bTmpValue = (glassInfo.QV127_UnitType_CommodityDoorAnswer = "Commodity Door") AndAlso IsVisible(glassInfo.Q127_UnitType_CommodityDoor) AndAlso (glassInfo.QV129_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line") AndAlso IsVisible(glassInfo.Q129_DoorPanel_DoorGlassFamily) AndAlso (glassInfo.QV130_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit") AndAlso IsVisible(glassInfo.Q130_DoorPanel_StandardGlazingMethod) AndAlso (glassInfo.QV131_DoorPanel_StandardGlazingTypeAnswer = "Clear") AndAlso IsVisible(glassInfo.Q131_DoorPanel_StandardGlazingType) AndAlso (glassInfo.QV132_DoorPanel_GlassSizeAnswer = "21 5/8 x 9 3/4 Half Moon") AndAlso IsVisible(glassInfo.Q132_DoorPanel_GlassSize) AndAlso (glassInfo.QV133_DoorPanel_EnergeticGlassAnswer = "Low E/Argon") AndAlso IsVisible(glassInfo.Q133_DoorPanel_EnergeticGlass) AndAlso (ga.QV134_ga_GrilleColorAnswer = "White") AndAlso IsVisible(ga.Q134_ga_GrilleColor) AndAlso (ga.iGAI = 2) AndAlso (glassInfo.iGPI = 10)
                'UpcEqn: AND IF(QV127_UnitType_CommodityDoorAnswer="Commodity Door",1,0) AND Q127_UnitType_CommodityDoor  IsVisible
                'UpcEqn: AND IF(QV129_DoorPanel_DoorGlassFamilyAnswer="Standard Complete Line",1,0) AND Q129_DoorPanel_DoorGlassFamily  IsVisible
                'UpcEqn: AND IF(QV130_DoorPanel_StandardGlazingMethodAnswer="Double Sealed Unit",1,0) AND Q130_DoorPanel_StandardGlazingMethod  IsVisible
                'UpcEqn: AND IF(QV131_DoorPanel_StandardGlazingTypeAnswer="Clear",1,0) AND Q131_DoorPanel_StandardGlazingType  IsVisible
                'UpcEqn: AND IF(QV132_DoorPanel_GlassSizeAnswer="21 5/8 x 9 3/4 Half Moon",1,0) AND Q132_DoorPanel_GlassSize  IsVisible
                'UpcEqn: AND IF(QV133_DoorPanel_EnergeticGlassAnswer="Low E/Argon",1,0) AND Q133_DoorPanel_EnergeticGlass  IsVisible
                'UpcEqn: AND IF(QV134_ga_GrilleColorAnswer="White",1,0) AND Q134_ga_GrilleColor  IsVisible
                'UpcEqn: AND IF(iGAI =1,1,0)
                'UpcEqn: AND IF(iGPI =10,1,0)
                If Not bTmpValue Then
                    ' Same combination of answers as the previous test, but with iGAI equal to 1.
                    ' Only the "Commodity Door" answer is tested at the light level.
                    bTmpValue = (glassInfo.QV127_UnitType_CommodityDoorAnswer = "Commodity Door") AndAlso IsVisible(glassInfo.Q127_UnitType_CommodityDoor) AndAlso (glassInfo.QV129_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line") AndAlso IsVisible(glassInfo.Q129_DoorPanel_DoorGlassFamily) AndAlso (glassInfo.QV130_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit") AndAlso IsVisible(glassInfo.Q130_DoorPanel_StandardGlazingMethod) AndAlso (glassInfo.QV131_DoorPanel_StandardGlazingTypeAnswer = "Clear") AndAlso IsVisible(glassInfo.Q131_DoorPanel_StandardGlazingType) AndAlso (glassInfo.QV132_DoorPanel_GlassSizeAnswer = "21 5/8 x 9 3/4 Half Moon") AndAlso IsVisible(glassInfo.Q132_DoorPanel_GlassSize) AndAlso (glassInfo.QV133_DoorPanel_EnergeticGlassAnswer = "Low E/Argon") AndAlso IsVisible(glassInfo.Q133_DoorPanel_EnergeticGlass) AndAlso (ga.QV134_ga_GrilleColorAnswer = "White") AndAlso IsVisible(ga.Q134_ga_GrilleColor) AndAlso (ga.iGAI = 1) AndAlso (glassInfo.iGPI = 10)
                End If
                ' For this exact combination (double sealed, clear, half moon, Low E/Argon, white
                ' grille, iGPI 10), Grille Price is set to 0. It runs after the 9 × lites step, so
                ' it replaces that price for the light.
                If bTmpValue Then
                    tmpSingle = 0.0!
                    tmpSingleLast = tmpSingle
                    oPriceModUnit.SetPriceModValue("Grille Price", tmpSingle)
                    AddPricingHistory("Grille Price", tmpSingle, nWinIndex, tmpInt2, SubUnitTypes.Light, -1, "=", 61428, tmpSingleLast, False)
                End If
            Next
            'UpcEqn: IF(QV125_UnitType_CommodityDoorAnswer="Commodity Door",1,0) AND Q125_UnitType_CommodityDoor  IsVisible
            'UpcEqn: AND IF(QV49_DoorPanel_DoorGlassFamilyAnswer="Standard Complete Line",1,0) AND Q49_DoorPanel_DoorGlassFamily  IsVisible
            'UpcEqn: AND IF(QV51_DoorPanel_StandardGlazingMethodAnswer="Double Sealed Unit",1,0) AND Q51_DoorPanel_StandardGlazingMethod  IsVisible
            'UpcEqn: AND IF(QV52_DoorPanel_StandardGlazingTypeAnswer="Clear",1,0) AND Q52_DoorPanel_StandardGlazingType  IsVisible
            'UpcEqn: AND IF(QV53_DoorPanel_GlassSizeAnswer="21 5/8 x 9 3/4 Half Moon",1,0) AND Q53_DoorPanel_GlassSize  IsVisible
            'UpcEqn: AND IF(QV54_DoorPanel_EnergeticGlassAnswer="Low E/Argon",1,0) AND Q54_DoorPanel_EnergeticGlass  IsVisible
            'UpcEqn: AND IF(QV134_ga_GrilleColorAnswer="White",1,0) AND Q134_ga_GrilleColor  IsVisible
            'UpcEqn: AND IF(iGAI =2,1,0)
            'UpcEqn: AND IF(iGPI =10,1,0)
            bTmpValue = (winInfo.QV125_UnitType_CommodityDoorAnswer = "Commodity Door") AndAlso IsVisible(winInfo.Q125_UnitType_CommodityDoor) AndAlso (winInfo.QV49_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line") AndAlso IsVisible(winInfo.Q49_DoorPanel_DoorGlassFamily) AndAlso (winInfo.QV51_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit") AndAlso IsVisible(winInfo.Q51_DoorPanel_StandardGlazingMethod) AndAlso (winInfo.QV52_DoorPanel_StandardGlazingTypeAnswer = "Clear") AndAlso IsVisible(winInfo.Q52_DoorPanel_StandardGlazingType) AndAlso (winInfo.QV53_DoorPanel_GlassSizeAnswer = "21 5/8 x 9 3/4 Half Moon") AndAlso IsVisible(winInfo.Q53_DoorPanel_GlassSize) AndAlso (winInfo.QV54_DoorPanel_EnergeticGlassAnswer = "Low E/Argon") AndAlso IsVisible(winInfo.Q54_DoorPanel_EnergeticGlass) AndAlso (ga.QV134_ga_GrilleColorAnswer = "White") AndAlso IsVisible(ga.Q134_ga_GrilleColor) AndAlso (ga.iGAI = 2) AndAlso (winInfo.iGPI = 10)
            'UpcEqn: AND IF(QV125_UnitType_CommodityDoorAnswer="Commodity Door",1,0) AND Q125_UnitType_CommodityDoor  IsVisible
            'UpcEqn: AND IF(QV49_DoorPanel_DoorGlassFamilyAnswer="Standard Complete Line",1,0) AND Q49_DoorPanel_DoorGlassFamily  IsVisible
            'UpcEqn: AND IF(QV51_DoorPanel_StandardGlazingMethodAnswer="Double Sealed Unit",1,0) AND Q51_DoorPanel_StandardGlazingMethod  IsVisible
            'UpcEqn: AND IF(QV52_DoorPanel_StandardGlazingTypeAnswer="Clear",1,0) AND Q52_DoorPanel_StandardGlazingType  IsVisible
            'UpcEqn: AND IF(QV53_DoorPanel_GlassSizeAnswer="21 5/8 x 9 3/4 Half Moon",1,0) AND Q53_DoorPanel_GlassSize  IsVisible
            'UpcEqn: AND IF(QV54_DoorPanel_EnergeticGlassAnswer="Low E/Argon",1,0) AND Q54_DoorPanel_EnergeticGlass  IsVisible
            'UpcEqn: AND IF(QV134_ga_GrilleColorAnswer="White",1,0) AND Q134_ga_GrilleColor  IsVisible
            'UpcEqn: AND IF(iGAI =1,1,0)
            'UpcEqn: AND IF(iGPI =10,1,0)
            If Not bTmpValue Then
                ' Window-level version of the same combination, using winInfo's answers and iGPI
                ' with iGAI equal to 1. Four variants, Commodity Door or Promo Plus with iGAI 1 or
                ' 2, are tried in turn until one passes.
                bTmpValue = (winInfo.QV125_UnitType_CommodityDoorAnswer = "Commodity Door") AndAlso IsVisible(winInfo.Q125_UnitType_CommodityDoor) AndAlso (winInfo.QV49_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line") AndAlso IsVisible(winInfo.Q49_DoorPanel_DoorGlassFamily) AndAlso (winInfo.QV51_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit") AndAlso IsVisible(winInfo.Q51_DoorPanel_StandardGlazingMethod) AndAlso (winInfo.QV52_DoorPanel_StandardGlazingTypeAnswer = "Clear") AndAlso IsVisible(winInfo.Q52_DoorPanel_StandardGlazingType) AndAlso (winInfo.QV53_DoorPanel_GlassSizeAnswer = "21 5/8 x 9 3/4 Half Moon") AndAlso IsVisible(winInfo.Q53_DoorPanel_GlassSize) AndAlso (winInfo.QV54_DoorPanel_EnergeticGlassAnswer = "Low E/Argon") AndAlso IsVisible(winInfo.Q54_DoorPanel_EnergeticGlass) AndAlso (ga.QV134_ga_GrilleColorAnswer = "White") AndAlso IsVisible(ga.Q134_ga_GrilleColor) AndAlso (ga.iGAI = 1) AndAlso (winInfo.iGPI = 10)
            End If
            'UpcEqn: IF(QV125_UnitType_CommodityDoorAnswer="Promo Plus",1,0) AND Q125_UnitType_CommodityDoor  IsVisible
            'UpcEqn: AND IF(QV49_DoorPanel_DoorGlassFamilyAnswer="Standard Complete Line",1,0) AND Q49_DoorPanel_DoorGlassFamily  IsVisible
            'UpcEqn: AND IF(QV51_DoorPanel_StandardGlazingMethodAnswer="Double Sealed Unit",1,0) AND Q51_DoorPanel_StandardGlazingMethod  IsVisible
            'UpcEqn: AND IF(QV52_DoorPanel_StandardGlazingTypeAnswer="Clear",1,0) AND Q52_DoorPanel_StandardGlazingType  IsVisible
            'UpcEqn: AND IF(QV53_DoorPanel_GlassSizeAnswer="21 5/8 x 9 3/4 Half Moon",1,0) AND Q53_DoorPanel_GlassSize  IsVisible
            'UpcEqn: AND IF(QV54_DoorPanel_EnergeticGlassAnswer="Low E/Argon",1,0) AND Q54_DoorPanel_EnergeticGlass  IsVisible
            'UpcEqn: AND IF(QV134_ga_GrilleColorAnswer="White",1,0) AND Q134_ga_GrilleColor  IsVisible
            'UpcEqn: AND IF(iGAI =2,1,0)
            'UpcEqn: AND IF(iGPI =10,1,0)
            If Not bTmpValue Then
                ' "Promo Plus" variant with iGAI equal to 2. It is tried only after both Commodity
                ' Door variants failed.
                bTmpValue = (winInfo.QV125_UnitType_CommodityDoorAnswer = "Promo Plus") AndAlso IsVisible(winInfo.Q125_UnitType_CommodityDoor) AndAlso (winInfo.QV49_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line") AndAlso IsVisible(winInfo.Q49_DoorPanel_DoorGlassFamily) AndAlso (winInfo.QV51_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit") AndAlso IsVisible(winInfo.Q51_DoorPanel_StandardGlazingMethod) AndAlso (winInfo.QV52_DoorPanel_StandardGlazingTypeAnswer = "Clear") AndAlso IsVisible(winInfo.Q52_DoorPanel_StandardGlazingType) AndAlso (winInfo.QV53_DoorPanel_GlassSizeAnswer = "21 5/8 x 9 3/4 Half Moon") AndAlso IsVisible(winInfo.Q53_DoorPanel_GlassSize) AndAlso (winInfo.QV54_DoorPanel_EnergeticGlassAnswer = "Low E/Argon") AndAlso IsVisible(winInfo.Q54_DoorPanel_EnergeticGlass) AndAlso (ga.QV134_ga_GrilleColorAnswer = "White") AndAlso IsVisible(ga.Q134_ga_GrilleColor) AndAlso (ga.iGAI = 2) AndAlso (winInfo.iGPI = 10)
            End If
            'UpcEqn: IF(QV125_UnitType_CommodityDoorAnswer="Promo Plus",1,0) AND Q125_UnitType_CommodityDoor  IsVisible
            'UpcEqn: AND IF(QV49_DoorPanel_DoorGlassFamilyAnswer="Standard Complete Line",1,0) AND Q49_DoorPanel_DoorGlassFamily  IsVisible
            'UpcEqn: AND IF(QV51_DoorPanel_StandardGlazingMethodAnswer="Double Sealed Unit",1,0) AND Q51_DoorPanel_StandardGlazingMethod  IsVisible
            'UpcEqn: AND IF(QV52_DoorPanel_StandardGlazingTypeAnswer="Clear",1,0) AND Q52_DoorPanel_StandardGlazingType  IsVisible
            'UpcEqn: AND IF(QV53_DoorPanel_GlassSizeAnswer="21 5/8 x 9 3/4 Half Moon",1,0) AND Q53_DoorPanel_GlassSize  IsVisible
            'UpcEqn: AND IF(QV54_DoorPanel_EnergeticGlassAnswer="Low E/Argon",1,0) AND Q54_DoorPanel_EnergeticGlass  IsVisible
            'UpcEqn: AND IF(QV134_ga_GrilleColorAnswer="White",1,0) AND Q134_ga_GrilleColor  IsVisible
            'UpcEqn: AND IF(iGAI =1,1,0)
            'UpcEqn: AND IF(iGPI =10,1,0)
            If Not bTmpValue Then
                ' Last variant, "Promo Plus" with iGAI equal to 1.
                bTmpValue = (winInfo.QV125_UnitType_CommodityDoorAnswer = "Promo Plus") AndAlso IsVisible(winInfo.Q125_UnitType_CommodityDoor) AndAlso (winInfo.QV49_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line") AndAlso IsVisible(winInfo.Q49_DoorPanel_DoorGlassFamily) AndAlso (winInfo.QV51_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit") AndAlso IsVisible(winInfo.Q51_DoorPanel_StandardGlazingMethod) AndAlso (winInfo.QV52_DoorPanel_StandardGlazingTypeAnswer = "Clear") AndAlso IsVisible(winInfo.Q52_DoorPanel_StandardGlazingType) AndAlso (winInfo.QV53_DoorPanel_GlassSizeAnswer = "21 5/8 x 9 3/4 Half Moon") AndAlso IsVisible(winInfo.Q53_DoorPanel_GlassSize) AndAlso (winInfo.QV54_DoorPanel_EnergeticGlassAnswer = "Low E/Argon") AndAlso IsVisible(winInfo.Q54_DoorPanel_EnergeticGlass) AndAlso (ga.QV134_ga_GrilleColorAnswer = "White") AndAlso IsVisible(ga.Q134_ga_GrilleColor) AndAlso (ga.iGAI = 1) AndAlso (winInfo.iGPI = 10)
            End If
            ' When any variant matched, 29 is subtracted from the window's Lite Price.
            If bTmpValue Then
                tmpSingle = 0.0!
                tmpSingle = tmpSingle + 29.0!
                tmpSingleLast = tmpSingle
                ' The stored value is the current Lite Price minus 29. Example: 150 becomes 121.
                tmpSingle = oPriceModSet.GetPriceModValue("Lite Price") - tmpSingle
                oPriceModSet.SetPriceModValue("Lite Price", tmpSingle)
                AddPricingHistory("Lite Price", tmpSingle, nWinIndex, -1, CType(-1, SubUnitTypes), -1, "-", 61429, tmpSingleLast, False)
            End If
            'UpcEqn: IF(QV78_UnitType_SlabMaterialAnswer="Fiberglass",1,0) AND Q78_UnitType_SlabMaterial  IsVisible
            'UpcEqn: AND IF(QV135_ColorFinish_StainAnswer="Yes (Interior and Exterior)",1,0) AND Q135_ColorFinish_Stain  IsVisible
            '        AND Not(.CF_IsSlabCallWidth12) <> 0 AND Not(.CF_IsSlabCallWidth14) <> 0
            bTmpValue = (winInfo.QV78_UnitType_SlabMaterialAnswer = "Fiberglass") AndAlso IsVisible(winInfo.Q78_UnitType_SlabMaterial)
            ' The slab and stain tests are chained with AndAlso. If the slab material test fails,
            ' the stain question is not checked.
            bTmpValue = bTmpValue AndAlso (winInfo.QV135_ColorFinish_StainAnswer = "Yes (Interior and Exterior)") AndAlso IsVisible(winInfo.Q135_ColorFinish_Stain)
            ' The two width conditions are evaluated lazily and cached on winInfo through their
            ' CFNotSet flags. Each is computed only if every earlier test for this rule has
            ' passed.
            If bTmpValue Then
                If winInfo.CFNotSet_IsSlabCallWidth12 Then
                    winInfo.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New CustomPricingConditionParam(oPriceModSet, m_iPriceBookID))
                    winInfo.CFNotSet_IsSlabCallWidth12 = False
                End If
                ' The rule requires the slab not to be call width 12, so a True condition turns
                ' bTmpValue to False and stops the chain.
                bTmpValue = Not (winInfo.CF_IsSlabCallWidth12)
            End If
            ' Runs only if the width-12 check let the rule through. Otherwise IsSlabCallWidth14 is
            ' never computed in this pass.
            If bTmpValue Then
                If winInfo.CFNotSet_IsSlabCallWidth14 Then
                    winInfo.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New CustomPricingConditionParam(oPriceModSet, m_iPriceBookID))
                    winInfo.CFNotSet_IsSlabCallWidth14 = False
                End If
                bTmpValue = Not (winInfo.CF_IsSlabCallWidth14)
            End If
            ' A fiberglass slab stained inside and out, at neither width, adds 677 to the existing
            ' Stain Charges. Example: 100 becomes 777, logged as "+" with operand 677.
            If bTmpValue Then
                tmpSingle = 0.0!
                tmpSingle = tmpSingle + 677.0!
                tmpSingleLast = tmpSingle
                tmpSingle = tmpSingle + oPriceModSet.GetPriceModValue("Stain Charges")
                oPriceModSet.SetPriceModValue("Stain Charges", tmpSingle)
                AddPricingHistory("Stain Charges", tmpSingle, nWinIndex, -1, CType(-1, SubUnitTypes), -1, "+", 60421, tmpSingleLast, False)
            End If
        Next

    End Sub
#End Region
End Class
