' Computes wrap-level sill prices and per-window panel, glass moulding and Dynastie moulding
' prices from the answers held in each window's info record. Amounts come from price-book lookups
' through DataAccess.LookupPricingAttr, or from fixed amounts and factors. The sill blocks run
' once, against the first window, and write Sill Type Price and Outswing Sill Extension into
' m_CommonPriceMods. The loop then visits each window index and writes Noble Panel, Glass Moulding
' and Dynastie Moulding into that window's entry of m_lUnitPriceMods. Within each mod the block
' order is the pricing rule: "=" blocks replace the value, "+" blocks add to it and "x" blocks
' scale it, so later blocks see, and may overwrite, earlier results. Each write is paired with an
' AddPricingHistory call, and the IsSillWithHorn result is cached on the WrapInfo_PB1 passed in.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Works out the sill, panel, paint and moulding price mods for one wrap. Sill prices are
    ''' set once on m_CommonPriceMods, and panel and moulding prices are set per unit in
    ''' m_lUnitPriceMods. Every change writes a history entry whose operator ("=", "+" or "x")
    ''' says how it combined with the earlier value.
    ''' </summary>
    <JitInPKCachingAttribute()>
    Private Sub GeneratePriceMods_PB1_S4(ByVal wrapProps As WrapInfo_PB1, ByVal lWsInfos() As WindowSetInfo_PB1, ByVal lWinInfos() As WindowInfo_PB1, ByVal lGaInfos() As GrilleAppInfo_PB1, ByVal lGlassInfos As GlassInfo_PB1()())

        ' fVal1 is the value that gets stored. fVal2 is the amount logged in the history as
        ' this step's own part: the lookup before anything is added, or the factor before it
        ' multiplies.
        Dim fVal1, fVal2 As Single
        ' r indexes windows in the unit loop, and i indexes window sets while the loop looks for
        ' the set that holds window r.
        Dim r As Integer
        Dim i As Integer
        Dim gaInfo As GrilleAppInfo_PB1

#Region "Declarations"
        ' These hold the two lookup keys and the price-book field name passed to
        ' LookupPricingAttr. Every lookup block sets all three before its call, so no value
        ' carries over from one block into the next block's lookup.
        Dim sLookupValue, sLookupValue2, sLookupField As String

        ' Holds the container for window r, taken from m_lUnitPriceMods at the top of each pass.
        ' The sill mods bypass it and go to m_CommonPriceMods instead.
        Dim currentPriceMods As PriceModContainer
        Dim wininfo As WindowInfo_PB1
        Dim wsInfo As WindowSetInfo_PB1
#End Region

        ' wrap out of windowloop
        sLookupValue = ""
        sLookupValue2 = ""
        sLookupField = ""

        ' The sill section reads only the first entry of each array, so every array needs at
        ' least one element or this throws IndexOutOfRangeException. Sill mods are stored once
        ' in the common container, not per unit.
        wininfo = lWinInfos(0)
        gaInfo = lGaInfos(0)
        wsInfo = lWsInfos(0)

        'Pricebook 2, Row 5
        If wininfo.QV30_Frame_SillDepthAnswer = "6 1/16"" (w/ 1 1/2 Extended Sill)" OrElse _
            wininfo.QV30_Frame_SillDepthAnswer = "7"" (w/ 1 1/2"" Extended Sill)" OrElse _
            wininfo.QV30_Frame_SillDepthAnswer = "8 1/16"" (w/ 1 1/2"" Extended Sill)" OrElse _
            wininfo.QV30_Frame_SillDepthAnswer = "8 3/4"" (w/ 1 1/2"" Extended Sill)" Then

            ' The extension key joins base type and configuration with "||". For example, base
            ' type 12 and configuration 3 give "12||3". The sill finish answer is the second
            ' key.
            sLookupValue = CStr(wininfo.iBasePType) & "||" & CStr(wininfo.iPConf)
            sLookupValue2 = wininfo.QV31_Frame_SillFinishAnswer
            sLookupField = "Sill Extension"

            ' The answer strings in these conditions must match the option text exactly, or no
            ' sill extension price is set.
            fVal1 = CType(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sLookupField, "0", sLookupValue, sLookupValue2, m_iPriceBookID)
            ' For a plain "=" step the stored value and the logged part are the same number.
            fVal2 = fVal1
            ' Uses "=", so each extension block replaces any earlier Sill Type Price. The sill
            ' depth answers in these four blocks are all different, so only one of them can
            ' match.
            m_CommonPriceMods.SetPriceModValue("Sill Type Price", fVal1)
            ' Wrap-level entries pass -1 in the slot where the per-unit entries in the loop pass
            ' the window index r.
            AddPricingHistory("Sill Type Price", fVal1, -1, -1, -1, -1, "=", 68710, fVal2, False)

        End If

        'Pricebook 2, Row 6
        If wininfo.QV32_Frame_BaseJambDepthAnswer = "4 9/16""" AndAlso wininfo.QV30_Frame_SillDepthAnswer = "6 9/16""" OrElse _
            wininfo.QV30_Frame_SillDepthAnswer = "7 1/2"" (w/ 2"" Extended Sill)" OrElse _
            wininfo.QV30_Frame_SillDepthAnswer = "8 9/16"" (w/ 2"" Extended Sill)" OrElse _
            wininfo.QV30_Frame_SillDepthAnswer = "9 1/4"" (w/ 2"" Extended Sill)" OrElse _
            wininfo.QV30_Frame_SillDepthAnswer = "6 9/16"" (w/ 2"" Extended Sill)" Then

            ' AndAlso binds tighter than OrElse, so the 4 9/16 base jamb depth is tested only
            ' together with the plain 6 9/16 sill answer, and each of the four 2-inch extension
            ' answers matches on its own. The field and keys are built exactly as in the 1
            ' 1/2-inch block. With the same base type, configuration and finish, both blocks
            ' therefore look up the same price and differ only in the history number they log.
            sLookupValue = CStr(wininfo.iBasePType) & "||" & CStr(wininfo.iPConf)
            sLookupValue2 = wininfo.QV31_Frame_SillFinishAnswer
            sLookupField = "Sill Extension"

            fVal1 = CType(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sLookupField, "0", sLookupValue, sLookupValue2, m_iPriceBookID)
            fVal2 = fVal1
            m_CommonPriceMods.SetPriceModValue("Sill Type Price", fVal1)
            AddPricingHistory("Sill Type Price", fVal1, -1, -1, -1, -1, "=", 68711, fVal2, False)

        End If

        'Pricebook 2, Row 7
        If wininfo.QV30_Frame_SillDepthAnswer = "7 1/16"" (w/ 2 1/2"" Extended Sill)" OrElse _
            wininfo.QV30_Frame_SillDepthAnswer = "8"" (w/ 2 1/2"" Extended Sill)" OrElse _
            wininfo.QV30_Frame_SillDepthAnswer = "9 1/16"" (w/ 2 1/2"" Extended Sill)" OrElse _
            wininfo.QV30_Frame_SillDepthAnswer = "9 3/4"" (w/ 2 1/2"" Extended Sill)" Then

            ' The 2 1/2-inch answers use the same field and keys again. The depth answer never
            ' enters the lookup, so the extension size changes only which block records the price,
            ' and so which history number appears.
            sLookupValue = CStr(wininfo.iBasePType) & "||" & CStr(wininfo.iPConf)
            sLookupValue2 = wininfo.QV31_Frame_SillFinishAnswer
            sLookupField = "Sill Extension"

            fVal1 = CType(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sLookupField, "0", sLookupValue, sLookupValue2, m_iPriceBookID)
            fVal2 = fVal1
            m_CommonPriceMods.SetPriceModValue("Sill Type Price", fVal1)
            AddPricingHistory("Sill Type Price", fVal1, -1, -1, -1, -1, "=", 68712, fVal2, False)


        End If

        'Pricebook 1, Row 54
        If wininfo.QV30_Frame_SillDepthAnswer = "8 9/16"" (w/ 4"" Extended Sill)" OrElse _
            wininfo.QV30_Frame_SillDepthAnswer = "9 1/2"" (w/ 4"" Extended Sill)" OrElse _
            wininfo.QV30_Frame_SillDepthAnswer = "10 9/16"" (w/ 4"" Extended Sill)" OrElse _
            wininfo.QV30_Frame_SillDepthAnswer = "11 1/4"" (w/ 4"" Extended Sill)" Then

            ' The 4-inch rows share that same lookup too. Their extra depth is priced by the
            ' doubling below, not by a different key.
            sLookupValue = CStr(wininfo.iBasePType) & "||" & CStr(wininfo.iPConf)
            sLookupValue2 = wininfo.QV31_Frame_SillFinishAnswer
            sLookupField = "Sill Extension"

            fVal1 = CType(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sLookupField, "0", sLookupValue, sLookupValue2, m_iPriceBookID)
            ' The 4" extension is priced at twice the table value. A lookup of 30 stores and
            ' logs 60.
            fVal1 = fVal1 * 2
            fVal2 = fVal1
            m_CommonPriceMods.SetPriceModValue("Sill Type Price", fVal1)
            AddPricingHistory("Sill Type Price", fVal1, -1, -1, -1, -1, "=", 60933, fVal2, False)


        End If

        'Pricebook 2, Row 14 and 15
        If wininfo.QV31_Frame_SillFinishAnswer = "Champagne Anodized" OrElse _
            wininfo.QV31_Frame_SillFinishAnswer = "Bronze Annodized" OrElse _
            wininfo.QV31_Frame_SillFinishAnswer = "Black Anodized" Then

            ' Unlike the extension lookup, base type and configuration go in as two separate
            ' keys here.
            sLookupValue = CStr(wininfo.iBasePType)
            ' With base type 12 and configuration 3 the keys are "12" and "3", not the single key
            ' "12||3".
            sLookupValue2 = CStr(wininfo.iPConf)
            ' All three anodized finishes read this one field, and the finish text is not a key.
            ' For a given base type and configuration they therefore all get the same added price.
            sLookupField = "Sill Finish - Champagne"

            fVal1 = CType(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sLookupField, "0", sLookupValue, sLookupValue2, m_iPriceBookID)
            fVal2 = fVal1

            ' Adds to the extension price set above, so this block must stay after the
            ' extension blocks. If the extension is 40 and the finish is 15, Sill Type Price
            ' becomes 55 and the history shows 55 with 15 as the added part.
            fVal1 += m_CommonPriceMods.GetPriceModValue("Sill Type Price")
            m_CommonPriceMods.SetPriceModValue("Sill Type Price", fVal1)

            AddPricingHistory("Sill Type Price", fVal1, -1, -1, -1, -1, "+", 57055, fVal2, False)

        End If

        'Pricebook 2, Row 16
        If wrapProps.CFNotSet_IsSillWithHorn Then
            ' The custom condition is evaluated at most once per wrap, and the NotSet flag
            ' caches the result. It receives m_CommonPriceMods as it stands after the
            ' extension and finish steps above.
            wrapProps.CF_IsSillWithHorn = Me.CustomCondition("IsSillWithHorn", New CustomPricingConditionParam(m_CommonPriceMods, m_iPriceBookID))
            ' The flag is cleared only after CustomCondition returns. If that call throws, the
            ' flag stays set and the condition is tried again on the next call. Once the flag is
            ' cleared, later calls reuse CF_IsSillWithHorn even if the sill mods have changed
            ' since.
            wrapProps.CFNotSet_IsSillWithHorn = False
        End If
        ' Reads the cached result, so this branch also runs on calls where the condition was not
        ' evaluated again.
        If wrapProps.CF_IsSillWithHorn Then
            ' Horn uses the same two separate keys as the anodized finish block: base type first,
            ' then configuration.
            sLookupValue = CStr(wininfo.iBasePType)
            sLookupValue2 = CStr(wininfo.iPConf)
            sLookupField = "Sill Type - Horn"

            fVal1 = CType(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sLookupField, "0", sLookupValue, sLookupValue2, m_iPriceBookID)
            fVal2 = fVal1

            ' Horn pricing is added on top of the extension and finish amounts already in Sill
            ' Type Price.
            fVal1 += m_CommonPriceMods.GetPriceModValue("Sill Type Price")
            m_CommonPriceMods.SetPriceModValue("Sill Type Price", fVal1)

            ' Example: an extension of 40, a finish of 15 and a horn of 20 leave Sill Type Price
            ' at 75. The history logs 75 with 20 as this step's part.
            AddPricingHistory("Sill Type Price", fVal1, -1, -1, -1, -1, "+", 57057, fVal2, False)

        End If

        'Pricebook1, Row 29
        If wininfo.QV33_Frame_SillTypeAnswer = "Granite (7 1/4"" only)" Then

            ' Granite keys on the sill type answer plus configuration, with the base type as
            ' the second key. This is the reverse of the extension key layout.
            sLookupValue = wininfo.QV33_Frame_SillTypeAnswer & "||" & CStr(wininfo.iPConf)
            sLookupValue2 = CStr(wininfo.iBasePType)
            sLookupField = "Sill Type - Granite"

            fVal1 = CType(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sLookupField, "0", sLookupValue, sLookupValue2, m_iPriceBookID)
            fVal2 = fVal1
            ' "=" replaces the whole Sill Type Price, so any extension, finish or horn amount
            ' set above is dropped for granite sills.
            m_CommonPriceMods.SetPriceModValue("Sill Type Price", fVal1)
            AddPricingHistory("Sill Type Price", fVal1, -1, -1, -1, -1, "=", 57056, fVal2, False)

        End If

        'Pricebook1, Row 35
        If wininfo.QV33_Frame_SillTypeAnswer = "Handicapped" AndAlso Me.IsVisible(wininfo.Q33_Frame_SillType) Then
            ' A fixed amount that is not looked up in the price book. It is charged only when
            ' the sill type question is visible, and it replaces any earlier Sill Type Price.
            fVal1 = 0
            ' Resetting to 0 first means fVal1 ends at exactly 104, whatever it held from the
            ' blocks above.
            fVal1 += 104
            fVal2 = fVal1
            m_CommonPriceMods.SetPriceModValue("Sill Type Price", fVal1)
            AddPricingHistory("Sill Type Price", fVal1, -1, -1, -1, -1, "=", 24389, fVal2, False)
        End If

        'Pricebook 1, Row 30
        If wininfo.QV33_Frame_SillTypeAnswer = "Plywood Sill" Then

            ' A fixed credit of -38 that replaces any earlier Sill Type Price.
            fVal1 = 0
            fVal1 += -38
            fVal2 = fVal1
            m_CommonPriceMods.SetPriceModValue("Sill Type Price", fVal1)
            AddPricingHistory("Sill Type Price", fVal1, -1, -1, -1, -1, "=", 60310, fVal2, False)

        End If

        ' Outswing units whose extension answer is Unanswered or None look up the same Sill
        ' Extension field and keys as the extension blocks above. They store the result under a
        ' mod of its own.
        If wininfo.QV23_UnitType_SwingOrientationAnswer = "Outswing" AndAlso (wininfo.QV34_Frame_SillExtensionAnswer = "Unanswered" OrElse _
            wininfo.QV34_Frame_SillExtensionAnswer = "None") Then

            sLookupValue = CStr(wininfo.iBasePType) & "||" & CStr(wininfo.iPConf)
            sLookupValue2 = wininfo.QV31_Frame_SillFinishAnswer
            sLookupField = "Sill Extension"

            fVal1 = CType(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sLookupField, "0", sLookupValue, sLookupValue2, m_iPriceBookID)
            fVal2 = fVal1
            ' This is a separate mod, so the granite, handicapped and plywood replacements never
            ' touch it, and it never changes Sill Type Price.
            m_CommonPriceMods.SetPriceModValue("Outswing Sill Extension", fVal1)
            AddPricingHistory("Outswing Sill Extension", fVal1, -1, -1, -1, -1, "=", 57198, fVal2, False)

        End If

#Region "-----For Each Loops-----"
        ' m_lUnitPriceMods, lWinInfos and lGaInfos are indexed by window position, so each
        ' must have at least m_Common.Windows.Count entries.
        For r = 0 To m_Common.Windows.Count - 1
            ' Each pass reads and writes only the container at index r, so units never share panel
            ' or moulding values through this method.
            currentPriceMods = Me.m_lUnitPriceMods(r)
            wininfo = lWinInfos(r)
            gaInfo = lGaInfos(r)

            ' Takes the first window set that contains this window. If none matches, wsInfo
            ' keeps its value from the previous unit, or lWsInfos(0) for the first unit.
            For i = 0 To Me.m_lWindowsetPriceMods.Count - 1
                If lWsInfos(i).windowSet.Windows.Contains(wininfo.oWindow) Then
                    wsInfo = lWsInfos(i)
                    Exit For
                End If
            Next i

            'Executive Panel - 2x prices / per door / all sides / Pricebook 3
            If wininfo.QV35_DoorPanel_SteelSlabStyleAnswer = "Executive Panel" AndAlso Me.IsVisible(wininfo.Q35_DoorPanel_SteelSlabStyle) Then
                ' Door panel lookups key on the executive panel answer and the glass moulding
                ' answer. The matching sidelite blocks use the corresponding sidelite answers
                ' instead.
                sLookupValue = wininfo.QV36_DoorPanel_ExecutivePanelAnswer
                sLookupValue2 = wininfo.QV37_DoorPanel_GlassMouldingAnswer
                sLookupField = "Noble Panel - White141"

                fVal1 = CType(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sLookupField, "0", sLookupValue, sLookupValue2, m_iPriceBookID)
                fVal2 = fVal1
                currentPriceMods.SetPriceModValue("Noble Panel", fVal1)
                ' Per-unit history entries pass r, so each window's Noble Panel steps are recorded
                ' against that window.
                AddPricingHistory("Noble Panel", fVal1, r, -1, -1, -1, "=", 8904, fVal2, False)
            End If

            ' Writes the same "Noble Panel" mod as the door block. When both the door and the
            ' sidelite are Executive Panel, the sidelite price replaces the door price.
            If wininfo.QV38_SidelitePanel_SteelSideliteStyleAnswer = "Executive Panel" AndAlso Me.IsVisible(wininfo.Q38_SidelitePanel_SteelSideliteStyle) Then
                sLookupValue = wininfo.QV39_SidelitePanel_SideliteExecutivePanelAnswer
                sLookupValue2 = wininfo.QV40_SidelitePanel_SideliteGlassMouldingAnswer
                sLookupField = "Noble Panel - White141 - Sidelite"

                ' The sidelite reads a separate field from the door, so the same answer strings
                ' can carry a different price here.
                fVal1 = CType(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sLookupField, "0", sLookupValue, sLookupValue2, m_iPriceBookID)
                fVal2 = fVal1
                currentPriceMods.SetPriceModValue("Noble Panel", fVal1)
                ' Example: a door lookup of 80 followed by a sidelite lookup of 70 leaves Noble
                ' Panel at 70 for this unit.
                AddPricingHistory("Noble Panel", fVal1, r, -1, -1, -1, "=", 20518, fVal2, False)
            End If

            'Row 37- White #141 (paint one side) - per door  / Pricebook 3
            If wininfo.QV35_DoorPanel_SteelSlabStyleAnswer = "Executive Panel" AndAlso Me.IsVisible(wininfo.Q35_DoorPanel_SteelSlabStyle) AndAlso _
                wininfo.QV42_ColorFinish_PaintAnswer = "Exterior" AndAlso Me.IsVisible(wininfo.Q42_ColorFinish_Paint) OrElse _
                    wininfo.QV35_DoorPanel_SteelSlabStyleAnswer = "Executive Panel" AndAlso Me.IsVisible(wininfo.Q35_DoorPanel_SteelSlabStyle) AndAlso _
                wininfo.QV42_ColorFinish_PaintAnswer = "Interior" AndAlso Me.IsVisible(wininfo.Q42_ColorFinish_Paint) Then
                ' Because AndAlso binds before OrElse, this condition is (Executive Panel visible
                ' and paint Exterior visible) or (the same with paint Interior). Any other paint
                ' answer skips the block.
                sLookupValue = wininfo.QV36_DoorPanel_ExecutivePanelAnswer
                sLookupValue2 = wininfo.QV37_DoorPanel_GlassMouldingAnswer
                sLookupField = "Noble Panel - White141 - Paint One Side"

                ' One-side paint has its own field but uses the same door keys as the base panel
                ' lookup.
                fVal1 = CType(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sLookupField, "0", sLookupValue, sLookupValue2, m_iPriceBookID)
                fVal2 = fVal1
                ' "=" replaces the base White #141 panel price with the one-side paint price
                ' rather than adding to it.
                currentPriceMods.SetPriceModValue("Noble Panel", fVal1)
                AddPricingHistory("Noble Panel", fVal1, r, -1, -1, -1, "=", 8909, fVal2, False)
            End If

            'Pricebook 3, row 47
            If wininfo.QV38_SidelitePanel_SteelSideliteStyleAnswer = "Executive Panel" AndAlso Me.IsVisible(wininfo.Q38_SidelitePanel_SteelSideliteStyle) AndAlso _
                wininfo.QV42_ColorFinish_PaintAnswer = "Exterior" AndAlso Me.IsVisible(wininfo.Q42_ColorFinish_Paint) OrElse _
                    wininfo.QV38_SidelitePanel_SteelSideliteStyleAnswer = "Executive Panel" AndAlso Me.IsVisible(wininfo.Q38_SidelitePanel_SteelSideliteStyle) AndAlso _
                wininfo.QV42_ColorFinish_PaintAnswer = "Interior" AndAlso Me.IsVisible(wininfo.Q42_ColorFinish_Paint) Then
                ' Every Noble Panel block up to the multipliers uses "=", so for one unit the last
                ' matching block sets the value. The order is door base, sidelite base, door
                ' one-side paint and sidelite one-side paint, then the two-colour pair and the
                ' same-colour pair.
                sLookupValue = wininfo.QV39_SidelitePanel_SideliteExecutivePanelAnswer
                sLookupValue2 = wininfo.QV40_SidelitePanel_SideliteGlassMouldingAnswer
                sLookupField = "Noble Panel - White141 - Paint One Side - Sidelite"

                fVal1 = CType(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sLookupField, "0", sLookupValue, sLookupValue2, m_iPriceBookID)
                fVal2 = fVal1
                currentPriceMods.SetPriceModValue("Noble Panel", fVal1)
                AddPricingHistory("Noble Panel", fVal1, r, -1, -1, -1, "=", 20524, fVal2, False)
            End If

            'Paint both sides, different colors - per door
            If wininfo.QV35_DoorPanel_SteelSlabStyleAnswer = "Executive Panel" AndAlso Me.IsVisible(wininfo.Q35_DoorPanel_SteelSlabStyle) AndAlso _
                wininfo.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso Me.IsVisible(wininfo.Q42_ColorFinish_Paint) Then
                ' The paint answers tested in these blocks are distinct strings: Exterior,
                ' Interior, two colours and same colour. At most one paint pair can therefore
                ' match a unit, and within a pair the sidelite block runs after the door block and
                ' wins if both match.
                sLookupValue = wininfo.QV36_DoorPanel_ExecutivePanelAnswer
                sLookupValue2 = wininfo.QV37_DoorPanel_GlassMouldingAnswer
                sLookupField = "Noble Panel - Paint Ext_Int - 2 Colors"

                fVal1 = CType(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sLookupField, "0", sLookupValue, sLookupValue2, m_iPriceBookID)
                fVal2 = fVal1
                ' The two-colour paint price also replaces any earlier Noble Panel value for
                ' this unit.
                currentPriceMods.SetPriceModValue("Noble Panel", fVal1)
                AddPricingHistory("Noble Panel", fVal1, r, -1, -1, -1, "=", 20512, fVal2, False)
            End If

            If wininfo.QV38_SidelitePanel_SteelSideliteStyleAnswer = "Executive Panel" AndAlso Me.IsVisible(wininfo.Q38_SidelitePanel_SteelSideliteStyle) AndAlso _
                wininfo.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso Me.IsVisible(wininfo.Q42_ColorFinish_Paint) Then
                sLookupValue = wininfo.QV39_SidelitePanel_SideliteExecutivePanelAnswer
                sLookupValue2 = wininfo.QV40_SidelitePanel_SideliteGlassMouldingAnswer
                sLookupField = "Noble Panel - Paint Ext_Int - 2 Colors - Sidelite"

                fVal1 = CType(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sLookupField, "0", sLookupValue, sLookupValue2, m_iPriceBookID)
                fVal2 = fVal1
                currentPriceMods.SetPriceModValue("Noble Panel", fVal1)
                AddPricingHistory("Noble Panel", fVal1, r, -1, -1, -1, "=", 20527, fVal2, False)
            End If

            'Paint both sides, all same color - per door
            If wininfo.QV35_DoorPanel_SteelSlabStyleAnswer = "Executive Panel" AndAlso Me.IsVisible(wininfo.Q35_DoorPanel_SteelSlabStyle) AndAlso _
                wininfo.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso Me.IsVisible(wininfo.Q42_ColorFinish_Paint) Then
                ' Example: a door with Executive Panel and same-colour paint first stores the base
                ' lookup of 80. This lookup of 110 then replaces it, and the STEELDOOR multiplier
                ' below makes 220.
                sLookupValue = wininfo.QV36_DoorPanel_ExecutivePanelAnswer
                sLookupValue2 = wininfo.QV37_DoorPanel_GlassMouldingAnswer
                sLookupField = "Noble Panel - Paint Ext_Int - Same Color"

                fVal1 = CType(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sLookupField, "0", sLookupValue, sLookupValue2, m_iPriceBookID)
                fVal2 = fVal1
                currentPriceMods.SetPriceModValue("Noble Panel", fVal1)
                AddPricingHistory("Noble Panel", fVal1, r, -1, -1, -1, "=", 20515, fVal2, False)
            End If

            If wininfo.QV38_SidelitePanel_SteelSideliteStyleAnswer = "Executive Panel" AndAlso Me.IsVisible(wininfo.Q38_SidelitePanel_SteelSideliteStyle) AndAlso _
                wininfo.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso Me.IsVisible(wininfo.Q42_ColorFinish_Paint) Then
                sLookupValue = wininfo.QV39_SidelitePanel_SideliteExecutivePanelAnswer
                sLookupValue2 = wininfo.QV40_SidelitePanel_SideliteGlassMouldingAnswer
                sLookupField = "Noble Panel - Paint Ext_Int - Same Color -Sidelite"

                fVal1 = CType(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sLookupField, "0", sLookupValue, sLookupValue2, m_iPriceBookID)
                fVal2 = fVal1
                currentPriceMods.SetPriceModValue("Noble Panel", fVal1)
                AddPricingHistory("Noble Panel", fVal1, r, -1, -1, -1, "=", 20530, fVal2, False)
            End If

            'Pricebook 3, row 50 - 2x price of a double door
            If wininfo.iPType = ProductTypes.STEELDOOR Then
                ' The factor is built in fVal1 first so fVal2 can log it before the
                ' multiplication.
                fVal1 = 0
                fVal1 += 2
                fVal2 = fVal1
                ' Scales whatever Noble Panel holds for this unit after the "=" blocks, so 110
                ' becomes 220.
                fVal1 *= currentPriceMods.GetPriceModValue("Noble Panel")
                currentPriceMods.SetPriceModValue("Noble Panel", fVal1)
                ' The "x" operator records that the stored 220 came from scaling the earlier value
                ' by the logged factor 2.
                AddPricingHistory("Noble Panel", fVal1, r, -1, -1, -1, "x", 8795, fVal2, False)
            End If

            'Pricebook 3, row 51 - 3x price of a double door
            If wininfo.iPType = ProductTypes.FULLLITE_STEELDOOR Then
                fVal1 = 0
                ' Full-lite doors use factor 3 in the same way, so a Noble Panel of 110 becomes
                ' 330.
                fVal1 += 3
                fVal2 = fVal1
                fVal1 *= currentPriceMods.GetPriceModValue("Noble Panel")
                currentPriceMods.SetPriceModValue("Noble Panel", fVal1)
                AddPricingHistory("Noble Panel", fVal1, r, -1, -1, -1, "x", 8796, fVal2, False)
            End If

            'Pricebook 3, row 52 - 4x price of a double door
            If wininfo.iPType = ProductTypes.STEELTHREEFOURTHLITE_DOOR Then
                fVal1 = 0
                ' Three-quarter-lite doors use factor 4, so 110 becomes 440.
                fVal1 += 4
                fVal2 = fVal1
                fVal1 *= currentPriceMods.GetPriceModValue("Noble Panel")
                currentPriceMods.SetPriceModValue("Noble Panel", fVal1)
                ' After these checks Noble Panel is final for this unit, because no later block in
                ' the pass writes it.
                AddPricingHistory("Noble Panel", fVal1, r, -1, -1, -1, "x", 8797, fVal2, False)
            End If

            'Glass Moulding - PVC Interior / Aluminum Ext
            If wininfo.QV35_DoorPanel_SteelSlabStyleAnswer = "Executive Panel" AndAlso Me.IsVisible(wininfo.Q35_DoorPanel_SteelSlabStyle) AndAlso _
                wininfo.QV37_DoorPanel_GlassMouldingAnswer = "PVC Interior / Aluminum Ext" AndAlso Me.IsVisible(wininfo.Q37_DoorPanel_GlassMoulding) OrElse _
                    wininfo.QV38_SidelitePanel_SteelSideliteStyleAnswer = "Executive Panel" AndAlso Me.IsVisible(wininfo.Q38_SidelitePanel_SteelSideliteStyle) AndAlso _
                wininfo.QV40_SidelitePanel_SideliteGlassMouldingAnswer = "PVC Interior / Aluminum Ext" AndAlso Me.IsVisible(wininfo.Q40_SidelitePanel_SideliteGlassMoulding) Then
                ' Aluminum exterior glass moulding on an Executive Panel is set to zero
                ' explicitly and logged, so it always appears in the history.
                fVal1 = 0
                fVal2 = fVal1
                ' Both the door alternative and the sidelite alternative write the same Glass
                ' Moulding mod, so a unit matching either one gets 0. No multiplier in this method
                ' scales it.
                currentPriceMods.SetPriceModValue("Glass Moulding", fVal1)
                AddPricingHistory("Glass Moulding", fVal1, r, -1, -1, -1, "=", 34150, fVal2, False)
            End If

            'Row 75 - Dynastie white - Both Sides - All same color - per door
            If wininfo.QV35_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern" AndAlso wininfo.QV43_DoorPanel_DynastieMouldingInstallationAnswer = "Both Sides" AndAlso _
                wininfo.QV42_ColorFinish_PaintAnswer = "No" OrElse _
                    wininfo.QV35_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern" AndAlso wininfo.QV43_DoorPanel_DynastieMouldingInstallationAnswer = "Both Sides" AndAlso _
                wininfo.QV42_ColorFinish_PaintAnswer = "Interior" OrElse _
                    wininfo.QV35_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern" AndAlso wininfo.QV43_DoorPanel_DynastieMouldingInstallationAnswer = "Both Sides" AndAlso _
                wininfo.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors" AndAlso wininfo.QV45_ColorFinish_ExteriorSlabStandardColorAnswer = "Primed" OrElse _
                    wininfo.QV35_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern" AndAlso wininfo.QV43_DoorPanel_DynastieMouldingInstallationAnswer = "Both Sides" AndAlso _
                wininfo.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors" AndAlso wininfo.QV45_ColorFinish_ExteriorSlabStandardColorAnswer = "White #141" OrElse _
                    wininfo.QV35_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern" AndAlso wininfo.QV43_DoorPanel_DynastieMouldingInstallationAnswer = "Exterior Only" AndAlso wininfo.QV42_ColorFinish_PaintAnswer = "No" OrElse _
                    wininfo.QV35_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern" AndAlso wininfo.QV43_DoorPanel_DynastieMouldingInstallationAnswer = "Exterior Only" AndAlso wininfo.QV42_ColorFinish_PaintAnswer = "Interior" OrElse _
                    wininfo.QV35_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern" AndAlso wininfo.QV43_DoorPanel_DynastieMouldingInstallationAnswer = "Exterior Only" AndAlso wininfo.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors" AndAlso wininfo.QV45_ColorFinish_ExteriorSlabStandardColorAnswer = "White #141" OrElse _
                    wininfo.QV35_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern" AndAlso wininfo.QV43_DoorPanel_DynastieMouldingInstallationAnswer = "Exterior Only" AndAlso wininfo.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors" AndAlso wininfo.QV45_ColorFinish_ExteriorSlabStandardColorAnswer = "Primed" Then
                ' The Dynastie lookups use the executive panel answer as their only key.
                sLookupValue = wininfo.QV36_DoorPanel_ExecutivePanelAnswer
                sLookupValue2 = String.Empty
                ' This exterior block matches a door Dynastie pattern installed Both Sides or
                ' Exterior Only in two cases: the paint answer is No or Interior, or the exterior
                ' is painted different colours on a Primed or White #141 slab. The door Dynastie
                ' conditions test answers only and make no IsVisible checks.
                sLookupField = "Dynastie White"

                fVal1 = CType(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sLookupField, "0", sLookupValue, sLookupValue2, m_iPriceBookID)
                fVal2 = fVal1
                currentPriceMods.SetPriceModValue("Dynastie Moulding", fVal1)
                ' This is the first write to Dynastie Moulding in the pass. When it matches, it
                ' sets the base that the interior "+" blocks add to; a lookup of 30 stores 30.
                AddPricingHistory("Dynastie Moulding", fVal1, r, -1, -1, -1, "=", 57041, fVal2, False)
            End If

            'Dynastie "White" 1x + All same color - per door
            If wininfo.QV35_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern" AndAlso wininfo.QV43_DoorPanel_DynastieMouldingInstallationAnswer = "Both Sides" AndAlso _
                wininfo.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors" AndAlso Not wininfo.QV45_ColorFinish_ExteriorSlabStandardColorAnswer = "Unanswered" AndAlso Not wininfo.QV45_ColorFinish_ExteriorSlabStandardColorAnswer = "Primed" AndAlso Not wininfo.QV45_ColorFinish_ExteriorSlabStandardColorAnswer = "White #141" OrElse _
                    wininfo.QV35_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern" AndAlso wininfo.QV43_DoorPanel_DynastieMouldingInstallationAnswer = "Both Sides" AndAlso wininfo.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color" OrElse _
                     wininfo.QV35_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern" AndAlso wininfo.QV43_DoorPanel_DynastieMouldingInstallationAnswer = "Exterior Only" AndAlso wininfo.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors" AndAlso Not wininfo.QV45_ColorFinish_ExteriorSlabStandardColorAnswer = "White #141" AndAlso Not wininfo.QV45_ColorFinish_ExteriorSlabStandardColorAnswer = "Unanswered" AndAlso Not wininfo.QV45_ColorFinish_ExteriorSlabStandardColorAnswer = "Primed" OrElse _
                     wininfo.QV35_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern" AndAlso wininfo.QV43_DoorPanel_DynastieMouldingInstallationAnswer = "Exterior Only" AndAlso wininfo.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color" OrElse _
                      wininfo.QV35_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern" AndAlso wininfo.QV43_DoorPanel_DynastieMouldingInstallationAnswer <> "Interior Only" AndAlso wininfo.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" Then
                ' Painted exterior matches any of three cases. The first is Both Sides or Exterior
                ' Only with different exterior colours on a slab other than Unanswered, Primed or
                ' White #141. The second is Both Sides or Exterior Only with all exterior panels
                ' the same colour. The third is any installation except Interior Only with paint
                ' Yes (Exterior and Interior Same).
                sLookupValue = wininfo.QV36_DoorPanel_ExecutivePanelAnswer
                sLookupValue2 = String.Empty
                sLookupField = "Dynastie Painted"

                fVal1 = CType(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sLookupField, "0", sLookupValue, sLookupValue2, m_iPriceBookID)
                fVal2 = fVal1
                ' This block also uses "=". If both exterior blocks match, for example paint No
                ' with the exterior painted all the same colour, this Painted price replaces the
                ' White one.
                currentPriceMods.SetPriceModValue("Dynastie Moulding", fVal1)
                AddPricingHistory("Dynastie Moulding", fVal1, r, -1, -1, -1, "=", 57042, fVal2, False)
            End If

            'Dynastie "white" 2x - per door
            If wininfo.QV35_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern" AndAlso wininfo.QV43_DoorPanel_DynastieMouldingInstallationAnswer = "Both Sides" AndAlso _
                wininfo.QV42_ColorFinish_PaintAnswer = "No" OrElse _
                    wininfo.QV35_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern" AndAlso wininfo.QV43_DoorPanel_DynastieMouldingInstallationAnswer = "Both Sides" AndAlso _
                wininfo.QV42_ColorFinish_PaintAnswer = "Exterior" OrElse _
                    wininfo.QV35_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern" AndAlso wininfo.QV43_DoorPanel_DynastieMouldingInstallationAnswer = "Both Sides" AndAlso _
                wininfo.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors" AndAlso wininfo.QV47_ColorFinish_InteriorSlabColorAnswer = "White #141" OrElse _
                    wininfo.QV35_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern" AndAlso wininfo.QV43_DoorPanel_DynastieMouldingInstallationAnswer = "Both Sides" AndAlso _
                wininfo.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors" AndAlso wininfo.QV47_ColorFinish_InteriorSlabColorAnswer = "Primed" OrElse _
                    wininfo.QV35_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern" AndAlso wininfo.QV43_DoorPanel_DynastieMouldingInstallationAnswer = "Interior Only" AndAlso wininfo.QV42_ColorFinish_PaintAnswer = "No" OrElse _
                    wininfo.QV35_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern" AndAlso wininfo.QV43_DoorPanel_DynastieMouldingInstallationAnswer = "Interior Only" AndAlso wininfo.QV42_ColorFinish_PaintAnswer = "Exterior" OrElse _
                    wininfo.QV35_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern" AndAlso wininfo.QV43_DoorPanel_DynastieMouldingInstallationAnswer = "Interior Only" AndAlso wininfo.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors" AndAlso wininfo.QV47_ColorFinish_InteriorSlabColorAnswer = "Primed" OrElse _
                    wininfo.QV35_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern" AndAlso wininfo.QV43_DoorPanel_DynastieMouldingInstallationAnswer = "Interior Only" AndAlso wininfo.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors" AndAlso wininfo.QV47_ColorFinish_InteriorSlabColorAnswer = "White #141" Then
                ' Interior white matches Both Sides or Interior Only in two cases: the paint
                ' answer is No or Exterior, or the interior is painted different colours on a
                ' White #141 or Primed slab.
                sLookupValue = wininfo.QV36_DoorPanel_ExecutivePanelAnswer
                sLookupValue2 = String.Empty
                sLookupField = "Dynastie White"

                fVal1 = CType(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sLookupField, "0", sLookupValue, sLookupValue2, m_iPriceBookID)
                fVal2 = fVal1
                ' If no exterior block matched, this adds to whatever Dynastie Moulding
                ' already holds for this unit.
                fVal1 += currentPriceMods.GetPriceModValue("Dynastie Moulding")
                ' With Both Sides and paint No, the Row 75 block and this one both match the same
                ' field and key. A lookup of 30 therefore gives 30 and then 60, logged here with
                ' 30 as the added part.
                currentPriceMods.SetPriceModValue("Dynastie Moulding", fVal1)
                AddPricingHistory("Dynastie Moulding", fVal1, r, -1, -1, -1, "+", 57044, fVal2, False)
            End If

            'Dynastie "white" 2x - per door
            If wininfo.QV35_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern" AndAlso wininfo.QV43_DoorPanel_DynastieMouldingInstallationAnswer = "Both Sides" AndAlso _
                wininfo.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors" AndAlso Not wininfo.QV47_ColorFinish_InteriorSlabColorAnswer = "Unanswered" AndAlso Not wininfo.QV47_ColorFinish_InteriorSlabColorAnswer = "Primed" AndAlso Not wininfo.QV47_ColorFinish_InteriorSlabColorAnswer = "White #141" OrElse _
                    wininfo.QV35_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern" AndAlso wininfo.QV43_DoorPanel_DynastieMouldingInstallationAnswer = "Both Sides" AndAlso wininfo.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color" OrElse _
                    wininfo.QV35_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern" AndAlso wininfo.QV43_DoorPanel_DynastieMouldingInstallationAnswer = "Interior Only" AndAlso wininfo.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors" AndAlso Not wininfo.QV47_ColorFinish_InteriorSlabColorAnswer = "White #141" AndAlso Not wininfo.QV47_ColorFinish_InteriorSlabColorAnswer = "Primed" AndAlso Not wininfo.QV47_ColorFinish_InteriorSlabColorAnswer = "Unanswered" OrElse _
                    wininfo.QV35_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern" AndAlso wininfo.QV43_DoorPanel_DynastieMouldingInstallationAnswer = "Interior Only" AndAlso wininfo.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color" OrElse _
                     wininfo.QV35_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern" AndAlso wininfo.QV43_DoorPanel_DynastieMouldingInstallationAnswer <> "Exterior Only" AndAlso wininfo.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" Then
                ' Painted interior mirrors the exterior Painted conditions, using Interior Only
                ' where the exterior block uses Exterior Only. For the same-colour paint case it
                ' excludes Exterior Only instead.
                sLookupValue = wininfo.QV36_DoorPanel_ExecutivePanelAnswer
                sLookupValue2 = String.Empty
                sLookupField = "Dynastie Painted"

                fVal1 = CType(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sLookupField, "0", sLookupValue, sLookupValue2, m_iPriceBookID)
                fVal2 = fVal1
                ' Both Sides with paint Yes (Exterior and Interior Same) matches the exterior
                ' Painted block and this one, so the Painted price is counted twice: 25 + 25 = 50.
                fVal1 += currentPriceMods.GetPriceModValue("Dynastie Moulding")
                currentPriceMods.SetPriceModValue("Dynastie Moulding", fVal1)
                AddPricingHistory("Dynastie Moulding", fVal1, r, -1, -1, -1, "+", 57045, fVal2, False)
            End If

            'Dynastie Panel Cost-x Double/half / per door
            If wininfo.iPType = ProductTypes.STEELDOOR OrElse wininfo.iPType = ProductTypes.HALFLITE_STEELDOOR OrElse wininfo.iPType = ProductTypes.STEELPANEL_DOOR Then
                ' Standard, half-lite and panel doors double the Dynastie total built above, so
                ' the 60 from the two White blocks becomes 120. STEELDOOR is also doubled in the
                ' Noble Panel step, but the two mods scale independently.
                fVal1 = 0
                fVal1 += 2
                fVal2 = fVal1
                ' Like the Noble Panel multipliers, this runs whenever the product type
                ' matches, whether or not a Dynastie condition matched.
                fVal1 = fVal1 * currentPriceMods.GetPriceModValue("Dynastie Moulding")
                currentPriceMods.SetPriceModValue("Dynastie Moulding", fVal1)
                AddPricingHistory("Dynastie Moulding", fVal1, r, -1, -1, -1, "x", 57058, fVal2, False)
            End If

            'Dynastie Panel Cost -x Triple / per door
            If wininfo.iPType = ProductTypes.FULLLITE_STEELDOOR Then
                ' Full-lite doors triple the Dynastie total, so 60 becomes 180.
                fVal1 = 0
                fVal1 += 3
                fVal2 = fVal1
                fVal1 = fVal1 * currentPriceMods.GetPriceModValue("Dynastie Moulding")
                currentPriceMods.SetPriceModValue("Dynastie Moulding", fVal1)
                AddPricingHistory("Dynastie Moulding", fVal1, r, -1, -1, -1, "x", 57059, fVal2, False)
            End If

            'Dynastie Panel Cost -x Quad / per door
            If wininfo.iPType = ProductTypes.STEELTHREEFOURTHLITE_DOOR Then
                ' Three-quarter-lite doors quadruple the Dynastie total, so 60 becomes 240.
                fVal1 = 0
                fVal1 += 4
                fVal2 = fVal1
                fVal1 = fVal1 * currentPriceMods.GetPriceModValue("Dynastie Moulding")
                currentPriceMods.SetPriceModValue("Dynastie Moulding", fVal1)
                AddPricingHistory("Dynastie Moulding", fVal1, r, -1, -1, -1, "x", 57060, fVal2, False)
            End If

            'Dynastie White Sidelites - per door
            If wininfo.QV38_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern" AndAlso Me.IsVisible(wininfo.Q38_SidelitePanel_SteelSideliteStyle) AndAlso wininfo.QV48_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Both Sides" AndAlso Me.IsVisible(wininfo.Q48_SidelitePanel_SideliteDynastieMouldingInstallationOption) AndAlso _
                wininfo.QV42_ColorFinish_PaintAnswer = "No" OrElse _
                 wininfo.QV38_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern" AndAlso Me.IsVisible(wininfo.Q38_SidelitePanel_SteelSideliteStyle) AndAlso wininfo.QV48_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Both Sides" AndAlso Me.IsVisible(wininfo.Q48_SidelitePanel_SideliteDynastieMouldingInstallationOption) AndAlso _
                wininfo.QV42_ColorFinish_PaintAnswer = "Interior" OrElse _
                     wininfo.QV38_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern" AndAlso Me.IsVisible(wininfo.Q38_SidelitePanel_SteelSideliteStyle) AndAlso wininfo.QV48_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Both Sides" AndAlso Me.IsVisible(wininfo.Q48_SidelitePanel_SideliteDynastieMouldingInstallationOption) AndAlso _
                wininfo.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors" AndAlso wininfo.QV45_ColorFinish_ExteriorSlabStandardColorAnswer = "Primed" OrElse _
                    wininfo.QV38_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern" AndAlso Me.IsVisible(wininfo.Q38_SidelitePanel_SteelSideliteStyle) AndAlso wininfo.QV48_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Both Sides" AndAlso Me.IsVisible(wininfo.Q48_SidelitePanel_SideliteDynastieMouldingInstallationOption) AndAlso _
                wininfo.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors" AndAlso wininfo.QV45_ColorFinish_ExteriorSlabStandardColorAnswer = "White #141" OrElse _
                    wininfo.QV38_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern" AndAlso Me.IsVisible(wininfo.Q38_SidelitePanel_SteelSideliteStyle) AndAlso wininfo.QV48_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Exterior Only" AndAlso Me.IsVisible(wininfo.Q48_SidelitePanel_SideliteDynastieMouldingInstallationOption) AndAlso _
                wininfo.QV42_ColorFinish_PaintAnswer = "No" OrElse _
                    wininfo.QV38_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern" AndAlso Me.IsVisible(wininfo.Q38_SidelitePanel_SteelSideliteStyle) AndAlso wininfo.QV48_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Exterior Only" AndAlso Me.IsVisible(wininfo.Q48_SidelitePanel_SideliteDynastieMouldingInstallationOption) AndAlso _
                    wininfo.QV42_ColorFinish_PaintAnswer = "Interior" OrElse _
                    wininfo.QV38_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern" AndAlso Me.IsVisible(wininfo.Q38_SidelitePanel_SteelSideliteStyle) AndAlso wininfo.QV48_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Exterior Only" AndAlso Me.IsVisible(wininfo.Q48_SidelitePanel_SideliteDynastieMouldingInstallationOption) AndAlso _
                    wininfo.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors" AndAlso wininfo.QV45_ColorFinish_ExteriorSlabStandardColorAnswer = "White #141" OrElse _
                    wininfo.QV38_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern" AndAlso Me.IsVisible(wininfo.Q38_SidelitePanel_SteelSideliteStyle) AndAlso wininfo.QV48_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Exterior Only" AndAlso Me.IsVisible(wininfo.Q48_SidelitePanel_SideliteDynastieMouldingInstallationOption) AndAlso _
             wininfo.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors" AndAlso wininfo.QV45_ColorFinish_ExteriorSlabStandardColorAnswer = "Primed" Then
                ' Unlike the door blocks, each sidelite white alternative also requires the
                ' sidelite style question and the installation question to be visible. It matches
                ' Both Sides or Exterior Only when the paint answer is No or Interior, or when the
                ' exterior is painted different colours on a Primed or White #141 slab. It runs
                ' after the door multipliers, so they never scale its price.
                sLookupValue = wininfo.QV39_SidelitePanel_SideliteExecutivePanelAnswer
                sLookupValue2 = String.Empty
                sLookupField = "Dynastie White Sidelites"

                ' The lookup keys on the sidelite executive panel answer, with an empty second
                ' key.
                fVal1 = CType(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sLookupField, "0", sLookupValue, sLookupValue2, m_iPriceBookID)
                fVal2 = fVal1
                ' "=" on the same Dynastie Moulding mod means a matching sidelite replaces the
                ' door total computed above, multiplier included.
                currentPriceMods.SetPriceModValue("Dynastie Moulding", fVal1)
                AddPricingHistory("Dynastie Moulding", fVal1, r, -1, -1, -1, "=", 57046, fVal2, False)
            End If

            'Dynastie Painted "White" Sidelites - per door
            If wininfo.QV38_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern" AndAlso _
                wininfo.QV48_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Both Sides" AndAlso _
                wininfo.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors" AndAlso _
                Not wininfo.QV45_ColorFinish_ExteriorSlabStandardColorAnswer = "Unanswered" AndAlso _
                Not wininfo.QV45_ColorFinish_ExteriorSlabStandardColorAnswer = "Primed" AndAlso _
                Not wininfo.QV45_ColorFinish_ExteriorSlabStandardColorAnswer = "White #141" OrElse _
                wininfo.QV38_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern" AndAlso _
                wininfo.QV48_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Both Sides" AndAlso _
                wininfo.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color" OrElse _
                wininfo.QV38_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern" AndAlso wininfo.QV48_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Exterior Only" AndAlso _
                wininfo.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors" AndAlso _
                Not wininfo.QV45_ColorFinish_ExteriorSlabStandardColorAnswer = "White #141" AndAlso _
                Not wininfo.QV45_ColorFinish_ExteriorSlabStandardColorAnswer = "Unanswered" AndAlso _
                Not wininfo.QV45_ColorFinish_ExteriorSlabStandardColorAnswer = "Primed" OrElse _
                wininfo.QV38_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern" AndAlso wininfo.QV48_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Exterior Only" AndAlso _
                wininfo.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color" OrElse _
                wininfo.QV38_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern" AndAlso _
                wininfo.QV48_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer <> "Interior Only" AndAlso _
                wininfo.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" Then
                ' The sidelite lookups key on the sidelite executive panel answer.
                sLookupValue = wininfo.QV39_SidelitePanel_SideliteExecutivePanelAnswer
                sLookupValue2 = String.Empty
                sLookupField = "Dynastie Painted Sidelites"

                ' The sidelite painted block makes no visibility checks, and its alternatives
                ' mirror the door Painted exterior conditions. When both sidelite blocks match,
                ' this later "=" replaces the White sidelite price.
                fVal1 = CType(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sLookupField, "0", sLookupValue, sLookupValue2, m_iPriceBookID)
                fVal2 = fVal1
                currentPriceMods.SetPriceModValue("Dynastie Moulding", fVal1)
                ' This is the last write in the pass. The loop then moves to the next window and
                ' takes that window's own container from m_lUnitPriceMods.
                AddPricingHistory("Dynastie Moulding", fVal1, r, -1, -1, -1, "=", 57047, fVal2, False)
            End If

        Next r
#End Region

    End Sub

End Class
