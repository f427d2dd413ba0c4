' Prices a unit's frame extension, post interior capping and sill extension options for one
' pricing pass. It runs a fixed sequence of independent rule blocks. Each block tests answers on
' the window info and, on a match, looks up a price by record name and product keys, stores it
' under a modifier name and adds a pricing history entry. The exterior extension, interior
' extension and sill rules read only the first window and write to m_CommonPriceMods. The capping
' rules loop over every window and write to that window's own container in m_lUnitPriceMods.
' Several exterior rules share one "IsFrameExtended" custom condition, computed at most once per
' call and cached on wrapProps; because blocks run in order and several can write the same
' modifier name, block order is part of the result.
Option Strict Off
Option Explicit On

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region " Non-CS Script Methods "

#Region " Generate Script Methods - Run every time pricing runs "

    ''' <summary>
    ''' lWinInfos and lGaInfos are indexed by window, and lWsInfos by window set. Each must have at
    ''' least one entry. lWinInfos and lGaInfos also need an entry for every window in
    ''' m_Common.Windows. wrapProps carries the cached IsFrameExtended result and its not-set flag,
    ''' so a value computed in this call stays on wrapProps afterwards.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB1_S3(ByVal wrapProps As WrapInfo_PB1, ByVal lWsInfos As WindowSetInfo_PB1(), ByVal lWinInfos As WindowInfo_PB1(), ByVal lGaInfos As GrilleAppInfo_PB1(), ByVal lGlassInfos As GlassInfo_PB1()())
        ' fPriceValue is the amount written to a price modifier, and fAdjustValue is the operand
        ' passed to AddPricingHistory beside it. For "=" rules the two are equal. For the "x" and
        ' "-" capping rules, fAdjustValue keeps the factor or the subtracted amount while
        ' fPriceValue becomes the new total.
        Dim fAdjustValue, fPriceValue As Single
        Dim oGaInfo As GrilleAppInfo_PB1
        ' Each matching block reassigns the record name and both lookup keys before its lookup, so
        ' values left by an earlier block never reach a later lookup.
        Dim sLookupKey1 As String = ""
        Dim sLookupKey2 As String = ""
        Dim sRecordName As String = ""
        Dim bCondition As Boolean
        ' oUnitPriceMods is only assigned inside the capping loop, where it points at the current
        ' window's own modifier container.
        Dim oUnitPriceMods As PriceModContainer
        Dim oWinInfo As WindowInfo_PB1
        ' Starts as the first window set and may be replaced by the window set search inside the
        ' capping loop.
        Dim oWsInfo As WindowSetInfo_PB1 = Nothing
        ' Unit-level rules read only element 0 of each array. An empty array makes this indexing
        ' throw IndexOutOfRangeException before any rule runs.
        oWinInfo = lWinInfos(0)
        oGaInfo = lGaInfos(0)
        oWsInfo = lWsInfos(0)

        'Ext Extension - PVC under 2
        bCondition = String.IsNullOrEmpty(oWinInfo.sPType) OrElse oWinInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0
        ' This is the first of three alternatives, and each AndAlso stops the chain once
        ' bCondition is False. The sliding test above is a case-insensitive substring check, so a
        ' null or empty sPType counts as not sliding, and any sPType containing "SLIDING" in any
        ' case counts as sliding. The overall width limit is inclusive: 9.0 and 9.25 pass, while
        ' 9.26 fails and sends the unit to the next alternative.
        bCondition = bCondition AndAlso oWinInfo.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
        bCondition = bCondition AndAlso oWinInfo.QV27_Frame_CustomJambOverallWidthFloatValue <= 9.25F
        bCondition = bCondition AndAlso oWinInfo.QV28_Frame_CustomExteriorJambExtensionWidthAnswer = "Extend all to the exterior"
        bCondition = bCondition AndAlso oWinInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC"
        ' The second alternative runs only when the first failed. It ignores the jamb width
        ' answers and needs a non-sliding PVC unit with exterior extension depth of at most 2.0,
        ' after which it defers to the IsFrameExtended custom condition.
        If Not bCondition Then
            bCondition = String.IsNullOrEmpty(oWinInfo.sPType) OrElse oWinInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0
            bCondition = bCondition AndAlso oWinInfo.QV26_Frame_CustomExteriorJambExtensionDepthFloatValue <= 2.0F
            bCondition = bCondition AndAlso oWinInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC"
            If bCondition Then
                ' CustomCondition is called only the first time any rule reaches this point with
                ' the flag still set. The result is stored on wrapProps before the flag is
                ' cleared, so every later rule in this call reuses it. Because the call sits
                ' inside If bCondition, a unit whose cheaper checks fail never triggers the
                ' evaluation.
                If wrapProps.CFNotSet_IsFrameExtended Then
                    ' The condition parameter is built from m_CommonPriceMods and the price book
                    ' ID. Blocks earlier in this method may already have written to
                    ' m_CommonPriceMods, so whichever rule first reaches this point fixes the
                    ' moment of evaluation.
                    wrapProps.CF_IsFrameExtended = CustomCondition("IsFrameExtended", New CustomPricingConditionParam(m_CommonPriceMods, m_iPriceBookID))
                    wrapProps.CFNotSet_IsFrameExtended = False
                End If
                ' When the depth checks pass, the alternative's result is exactly the cached
                ' custom condition. A False result here still lets the third alternative run.
                bCondition = wrapProps.CF_IsFrameExtended
            End If
        End If
        ' The third alternative needs a "Custom" exterior extension width with depth strictly
        ' above 2.0. A depth of 2.0 can only qualify through the second alternative and 2.01 only
        ' through this one, so the two depth tests never overlap.
        If Not bCondition Then
            bCondition = String.IsNullOrEmpty(oWinInfo.sPType) OrElse oWinInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0
            bCondition = bCondition AndAlso oWinInfo.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
            bCondition = bCondition AndAlso oWinInfo.QV28_Frame_CustomExteriorJambExtensionWidthAnswer = "Custom"
            bCondition = bCondition AndAlso oWinInfo.QV26_Frame_CustomExteriorJambExtensionDepthFloatValue > 2.0F
            bCondition = bCondition AndAlso oWinInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC"
        End If
        ' On a match the price comes from this rule's record, keyed by base product type first and
        ' configuration second, both converted with CStr. For example, iBasePType 12 and iPConf 0
        ' give the keys "12" and "0".
        If bCondition Then
            sLookupKey1 = CStr(oWinInfo.iBasePType)
            sLookupKey2 = CStr(oWinInfo.iPConf)
            sRecordName = "Ext Extension - PVC under 2"
            ' DirectCast requires this instance to be a VSAPKLibrary at runtime and throws
            ' InvalidCastException otherwise. Every lookup in this method passes the literal "0"
            ' and m_iPriceBookID unchanged.
            fPriceValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sRecordName, "0", sLookupKey1, sLookupKey2, m_iPriceBookID)
            fAdjustValue = fPriceValue
            ' Every exterior rule writes this same "Exterior Frame Extension" name. When two rules
            ' match one unit, both lookups run and both write the key, in block order.
            m_CommonPriceMods.SetPriceModValue("Exterior Frame Extension", fPriceValue)
            ' Unit-level history entries pass -1 for all four index arguments and "=" as the
            ' operation, followed by an integer that differs from rule to rule and the operand.
            AddPricingHistory("Exterior Frame Extension", fPriceValue, -1, -1, -1, -1, "=", 66103, fAdjustValue, False)
        End If

        'Ext Extension - White ALUM under 2
        bCondition = oWinInfo.iPConf = 0 AndAlso (String.IsNullOrEmpty(oWinInfo.sPType) OrElse oWinInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0)
        ' This is the aluminium counterpart of the PVC rule, split by iPConf: zero selects this
        ' record and any non-zero value selects the sidelite record below. For identical answers,
        ' at most one of the pair can match. The parentheses around the sliding test are needed
        ' because AndAlso binds tighter than OrElse in Visual Basic. Without them, a unit with an
        ' empty sPType would pass whatever its iPConf.
        bCondition = bCondition AndAlso oWinInfo.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
        bCondition = bCondition AndAlso oWinInfo.QV27_Frame_CustomJambOverallWidthFloatValue <= 9.25F
        bCondition = bCondition AndAlso oWinInfo.QV28_Frame_CustomExteriorJambExtensionWidthAnswer = "Extend all to the exterior"
        bCondition = bCondition AndAlso oWinInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside"
        If Not bCondition Then
            bCondition = oWinInfo.iPConf = 0 AndAlso (String.IsNullOrEmpty(oWinInfo.sPType) OrElse oWinInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0)
            bCondition = bCondition AndAlso oWinInfo.QV26_Frame_CustomExteriorJambExtensionDepthFloatValue <= 2.0F
            bCondition = bCondition AndAlso oWinInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside"
            If bCondition Then
                ' This reads the same cache as the PVC rule. If that rule already computed
                ' IsFrameExtended, this branch takes the stored value without calling
                ' CustomCondition again.
                If wrapProps.CFNotSet_IsFrameExtended Then
                    wrapProps.CF_IsFrameExtended = CustomCondition("IsFrameExtended", New CustomPricingConditionParam(m_CommonPriceMods, m_iPriceBookID))
                    wrapProps.CFNotSet_IsFrameExtended = False
                End If
                bCondition = wrapProps.CF_IsFrameExtended
            End If
        End If
        ' The third alternative is the same Custom-width, depth-over-2.0 test as in the PVC rule,
        ' restricted to iPConf 0 and aluminium.
        If Not bCondition Then
            bCondition = oWinInfo.iPConf = 0 AndAlso (String.IsNullOrEmpty(oWinInfo.sPType) OrElse oWinInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0)
            bCondition = bCondition AndAlso oWinInfo.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
            bCondition = bCondition AndAlso oWinInfo.QV28_Frame_CustomExteriorJambExtensionWidthAnswer = "Custom"
            bCondition = bCondition AndAlso oWinInfo.QV26_Frame_CustomExteriorJambExtensionDepthFloatValue > 2.0F
            bCondition = bCondition AndAlso oWinInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside"
        End If
        If bCondition Then
            sLookupKey1 = CStr(oWinInfo.iBasePType)
            ' This record is looked up by base product type alone. The second key is String.Empty,
            ' unlike the PVC rule, which also passes iPConf.
            sLookupKey2 = String.Empty
            sRecordName = "Ext Extension - White ALUM under 2"
            fPriceValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sRecordName, "0", sLookupKey1, sLookupKey2, m_iPriceBookID)
            fAdjustValue = fPriceValue
            m_CommonPriceMods.SetPriceModValue("Exterior Frame Extension", fPriceValue)
            ' The history entry matches the PVC rule's shape; only the rule integer and the
            ' looked-up value differ.
            AddPricingHistory("Exterior Frame Extension", fPriceValue, -1, -1, -1, -1, "=", 34795, fAdjustValue, False)
        End If

        'Ext Extension - White ALUM w.Sidelite under 2
        bCondition = oWinInfo.iPConf <> 0 AndAlso (String.IsNullOrEmpty(oWinInfo.sPType) OrElse oWinInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0)
        ' This is the sidelite variant, reached only when iPConf is non-zero. Its three
        ' alternatives repeat the white aluminium rule above.
        bCondition = bCondition AndAlso oWinInfo.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
        bCondition = bCondition AndAlso oWinInfo.QV27_Frame_CustomJambOverallWidthFloatValue <= 9.25F
        bCondition = bCondition AndAlso oWinInfo.QV28_Frame_CustomExteriorJambExtensionWidthAnswer = "Extend all to the exterior"
        bCondition = bCondition AndAlso oWinInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside"
        If Not bCondition Then
            bCondition = oWinInfo.iPConf <> 0 AndAlso (String.IsNullOrEmpty(oWinInfo.sPType) OrElse oWinInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0)
            bCondition = bCondition AndAlso oWinInfo.QV26_Frame_CustomExteriorJambExtensionDepthFloatValue <= 2.0F
            bCondition = bCondition AndAlso oWinInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside"
            If bCondition Then
                ' This reuses the IsFrameExtended value cached by whichever earlier rule evaluated
                ' it first.
                If wrapProps.CFNotSet_IsFrameExtended Then
                    wrapProps.CF_IsFrameExtended = CustomCondition("IsFrameExtended", New CustomPricingConditionParam(m_CommonPriceMods, m_iPriceBookID))
                    wrapProps.CFNotSet_IsFrameExtended = False
                End If
                bCondition = wrapProps.CF_IsFrameExtended
            End If
        End If
        If Not bCondition Then
            bCondition = oWinInfo.iPConf <> 0 AndAlso (String.IsNullOrEmpty(oWinInfo.sPType) OrElse oWinInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0)
            bCondition = bCondition AndAlso oWinInfo.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
            bCondition = bCondition AndAlso oWinInfo.QV28_Frame_CustomExteriorJambExtensionWidthAnswer = "Custom"
            bCondition = bCondition AndAlso oWinInfo.QV26_Frame_CustomExteriorJambExtensionDepthFloatValue > 2.0F
            bCondition = bCondition AndAlso oWinInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside"
        End If
        If bCondition Then
            ' The keys here are configuration first, then base product type, the reverse of the
            ' PVC rules' order. Because LookupPricingAttr receives them by position, the order
            ' must match how this record is keyed.
            sLookupKey1 = CStr(oWinInfo.iPConf)
            sLookupKey2 = CStr(oWinInfo.iBasePType)
            sRecordName = "Ext Extension - White ALUM w.Sidelite under 2"
            fPriceValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sRecordName, "0", sLookupKey1, sLookupKey2, m_iPriceBookID)
            fAdjustValue = fPriceValue
            m_CommonPriceMods.SetPriceModValue("Exterior Frame Extension", fPriceValue)
            AddPricingHistory("Exterior Frame Extension", fPriceValue, -1, -1, -1, -1, "=", 34853, fAdjustValue, False)
        End If

        'Ext Extension 975 Wood 1.25
        bCondition = String.IsNullOrEmpty(oWinInfo.sPType) OrElse oWinInfo.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) < 0
        ' Fixed-width exterior rules have a single path. The QV29 answer must equal the literal
        ' text exactly, where a doubled quote inside the string stands for one inch mark, so any
        ' change in answer wording stops the match. "Sliding" with a capital S behaves like
        ' "sliding" because the comparison ignores case.
        bCondition = bCondition AndAlso oWinInfo.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
        bCondition = bCondition AndAlso oWinInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "9 3/4"" (Extended to Exterior)"
        bCondition = bCondition AndAlso oWinInfo.QV28_Frame_CustomExteriorJambExtensionWidthAnswer = "Extend all to the exterior"
        bCondition = bCondition AndAlso oWinInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Wood"
        ' These fixed-width rules have no iPConf split: every configuration matches, and the
        ' configuration is passed as the first key instead.
        If bCondition Then
            sLookupKey1 = CStr(oWinInfo.iPConf)
            sLookupKey2 = CStr(oWinInfo.iBasePType)
            sRecordName = "Ext Extension 975 Wood 1.25"
            fPriceValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sRecordName, "0", sLookupKey1, sLookupKey2, m_iPriceBookID)
            fAdjustValue = fPriceValue
            m_CommonPriceMods.SetPriceModValue("Exterior Frame Extension", fPriceValue)
            AddPricingHistory("Exterior Frame Extension", fPriceValue, -1, -1, -1, -1, "=", 79629, fAdjustValue, False)
        End If

        'Ext Extension 925 Wood 1.25
        bCondition = String.IsNullOrEmpty(oWinInfo.sPType) OrElse oWinInfo.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) < 0
        bCondition = bCondition AndAlso oWinInfo.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
        ' This rule differs from the 975 Wood rule only in the QV29 answer, so the two cannot both
        ' match one unit.
        bCondition = bCondition AndAlso oWinInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "9 1/4"" (Extended to Exterior)"
        bCondition = bCondition AndAlso oWinInfo.QV28_Frame_CustomExteriorJambExtensionWidthAnswer = "Extend all to the exterior"
        bCondition = bCondition AndAlso oWinInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Wood"
        If bCondition Then
            sLookupKey1 = CStr(oWinInfo.iPConf)
            sLookupKey2 = CStr(oWinInfo.iBasePType)
            sRecordName = "Ext Extension 925 Wood 1.25"
            fPriceValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sRecordName, "0", sLookupKey1, sLookupKey2, m_iPriceBookID)
            fAdjustValue = fPriceValue
            m_CommonPriceMods.SetPriceModValue("Exterior Frame Extension", fPriceValue)
            AddPricingHistory("Exterior Frame Extension", fPriceValue, -1, -1, -1, -1, "=", 79640, fAdjustValue, False)
        End If

        'Ext Extension 975 PVC 1.25
        bCondition = String.IsNullOrEmpty(oWinInfo.sPType) OrElse oWinInfo.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) < 0
        bCondition = bCondition AndAlso oWinInfo.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
        ' This is the PVC counterpart of the 975 Wood rule. It differs only in the exterior
        ' material answer, so a unit matches at most one of the two.
        bCondition = bCondition AndAlso oWinInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "9 3/4"" (Extended to Exterior)"
        bCondition = bCondition AndAlso oWinInfo.QV28_Frame_CustomExteriorJambExtensionWidthAnswer = "Extend all to the exterior"
        bCondition = bCondition AndAlso oWinInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC"
        If bCondition Then
            sLookupKey1 = CStr(oWinInfo.iPConf)
            sLookupKey2 = CStr(oWinInfo.iBasePType)
            sRecordName = "Ext Extension 975 PVC 1.25"
            fPriceValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sRecordName, "0", sLookupKey1, sLookupKey2, m_iPriceBookID)
            fAdjustValue = fPriceValue
            m_CommonPriceMods.SetPriceModValue("Exterior Frame Extension", fPriceValue)
            AddPricingHistory("Exterior Frame Extension", fPriceValue, -1, -1, -1, -1, "=", 79630, fAdjustValue, False)
        End If

        'Ext Extension 925 PVC 1.25
        bCondition = String.IsNullOrEmpty(oWinInfo.sPType) OrElse oWinInfo.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) < 0
        bCondition = bCondition AndAlso oWinInfo.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
        ' This differs from the 975 PVC rule only in the QV29 answer. Of the four PVC and Wood
        ' 1.25 rules, at most one can match a given unit.
        bCondition = bCondition AndAlso oWinInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "9 1/4"" (Extended to Exterior)"
        bCondition = bCondition AndAlso oWinInfo.QV28_Frame_CustomExteriorJambExtensionWidthAnswer = "Extend all to the exterior"
        bCondition = bCondition AndAlso oWinInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC"
        If bCondition Then
            sLookupKey1 = CStr(oWinInfo.iPConf)
            sLookupKey2 = CStr(oWinInfo.iBasePType)
            sRecordName = "Ext Extension 925 PVC 1.25"
            fPriceValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sRecordName, "0", sLookupKey1, sLookupKey2, m_iPriceBookID)
            fAdjustValue = fPriceValue
            m_CommonPriceMods.SetPriceModValue("Exterior Frame Extension", fPriceValue)
            AddPricingHistory("Exterior Frame Extension", fPriceValue, -1, -1, -1, -1, "=", 79641, fAdjustValue, False)
        End If

        'Ext Extension 975 ALU
        bCondition = String.IsNullOrEmpty(oWinInfo.sPType) OrElse oWinInfo.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) < 0
        bCondition = bCondition AndAlso oWinInfo.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
        ' This is the aluminium counterpart with the same fixed 9 3/4 answer. The material answer
        ' "Aluminum Capped Outside" keeps it apart from the PVC and Wood rules.
        bCondition = bCondition AndAlso oWinInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "9 3/4"" (Extended to Exterior)"
        bCondition = bCondition AndAlso oWinInfo.QV28_Frame_CustomExteriorJambExtensionWidthAnswer = "Extend all to the exterior"
        bCondition = bCondition AndAlso oWinInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside"
        If bCondition Then
            sLookupKey1 = CStr(oWinInfo.iPConf)
            sLookupKey2 = CStr(oWinInfo.iBasePType)
            sRecordName = "Ext Extension 975 ALU"
            fPriceValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sRecordName, "0", sLookupKey1, sLookupKey2, m_iPriceBookID)
            fAdjustValue = fPriceValue
            m_CommonPriceMods.SetPriceModValue("Exterior Frame Extension", fPriceValue)
            AddPricingHistory("Exterior Frame Extension", fPriceValue, -1, -1, -1, -1, "=", 79631, fAdjustValue, False)
        End If

        'Ext Extension 925 ALU
        bCondition = String.IsNullOrEmpty(oWinInfo.sPType) OrElse oWinInfo.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) < 0
        bCondition = bCondition AndAlso oWinInfo.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
        ' This is the 9 1/4 aluminium variant. Its lookup keys follow the same
        ' configuration-then-base order as the other fixed-width rules.
        bCondition = bCondition AndAlso oWinInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "9 1/4"" (Extended to Exterior)"
        bCondition = bCondition AndAlso oWinInfo.QV28_Frame_CustomExteriorJambExtensionWidthAnswer = "Extend all to the exterior"
        bCondition = bCondition AndAlso oWinInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside"
        If bCondition Then
            sLookupKey1 = CStr(oWinInfo.iPConf)
            sLookupKey2 = CStr(oWinInfo.iBasePType)
            sRecordName = "Ext Extension 925 ALU"
            fPriceValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sRecordName, "0", sLookupKey1, sLookupKey2, m_iPriceBookID)
            fAdjustValue = fPriceValue
            m_CommonPriceMods.SetPriceModValue("Exterior Frame Extension", fPriceValue)
            AddPricingHistory("Exterior Frame Extension", fPriceValue, -1, -1, -1, -1, "=", 79643, fAdjustValue, False)
        End If

        'Ext Extension 925 PVC 1.365 1.625
        bCondition = String.IsNullOrEmpty(oWinInfo.sPType) OrElse oWinInfo.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) < 0
        ' The thickness test excludes only units whose QV14 answer is exactly "1 1/4""; any other
        ' answer passes. The "Ext Extension 925 PVC 1.25" block above has no thickness test, so a
        ' unit that passes here also passed that block. Both lookups then run, and this later
        ' block writes the key last.
        bCondition = bCondition AndAlso oWinInfo.QV14_Frame_FrameThicknessAnswer <> "1 1/4"""
        bCondition = bCondition AndAlso oWinInfo.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
        bCondition = bCondition AndAlso oWinInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "9 1/4"" (Extended to Exterior)"
        bCondition = bCondition AndAlso oWinInfo.QV28_Frame_CustomExteriorJambExtensionWidthAnswer = "Extend all to the exterior"
        bCondition = bCondition AndAlso oWinInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC"
        If bCondition Then
            sLookupKey1 = CStr(oWinInfo.iPConf)
            sLookupKey2 = CStr(oWinInfo.iBasePType)
            sRecordName = "Ext Extension 925 PVC 1.365 1.625"
            fPriceValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sRecordName, "0", sLookupKey1, sLookupKey2, m_iPriceBookID)
            fAdjustValue = fPriceValue
            m_CommonPriceMods.SetPriceModValue("Exterior Frame Extension", fPriceValue)
            AddPricingHistory("Exterior Frame Extension", fPriceValue, -1, -1, -1, -1, "=", 79642, fAdjustValue, False)
        End If

        'Ext Extension 975 PVC 1.365 1.625
        bCondition = String.IsNullOrEmpty(oWinInfo.sPType) OrElse oWinInfo.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) < 0
        ' This relates to "Ext Extension 975 PVC 1.25" in the same way: that earlier block also
        ' matches any unit that passes here, so both write the key and this one writes last.
        bCondition = bCondition AndAlso oWinInfo.QV14_Frame_FrameThicknessAnswer <> "1 1/4"""
        bCondition = bCondition AndAlso oWinInfo.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
        bCondition = bCondition AndAlso oWinInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "9 3/4"" (Extended to Exterior)"
        bCondition = bCondition AndAlso oWinInfo.QV28_Frame_CustomExteriorJambExtensionWidthAnswer = "Extend all to the exterior"
        bCondition = bCondition AndAlso oWinInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC"
        If bCondition Then
            sLookupKey1 = CStr(oWinInfo.iPConf)
            sLookupKey2 = CStr(oWinInfo.iBasePType)
            sRecordName = "Ext Extension 975 PVC 1.365 1.625"
            fPriceValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sRecordName, "0", sLookupKey1, sLookupKey2, m_iPriceBookID)
            fAdjustValue = fPriceValue
            m_CommonPriceMods.SetPriceModValue("Exterior Frame Extension", fPriceValue)
            AddPricingHistory("Exterior Frame Extension", fPriceValue, -1, -1, -1, -1, "=", 79645, fAdjustValue, False)
        End If

        'Ext Extension - Wood over 2
        bCondition = oWinInfo.iPConf = 0 AndAlso (String.IsNullOrEmpty(oWinInfo.sPType) OrElse oWinInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0)
        ' Over-2 rules require the QV29 answer "Custom" and pass the Q29 question object to
        ' IsVisible. They also require an overall custom width strictly above 9.25, the complement
        ' of the inclusive 9.25 bound in the under-2 rules. When the other answers fit both, 9.25
        ' falls under 2 and 9.3 over 2.
        bCondition = bCondition AndAlso oWinInfo.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
        bCondition = bCondition AndAlso oWinInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso IsVisible(oWinInfo.Q29_Frame_OtherJambExtensionWidth)
        bCondition = bCondition AndAlso oWinInfo.QV27_Frame_CustomJambOverallWidthFloatValue > 9.25F
        bCondition = bCondition AndAlso oWinInfo.QV28_Frame_CustomExteriorJambExtensionWidthAnswer = "Extend all to the exterior"
        bCondition = bCondition AndAlso oWinInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Wood"
        ' Unlike the under-2 second alternative, this one needs depth strictly above 2.0 and the
        ' Custom, visible QV29 answer. It does not test the jamb width answer before deferring to
        ' IsFrameExtended.
        If Not bCondition Then
            bCondition = oWinInfo.iPConf = 0 AndAlso (String.IsNullOrEmpty(oWinInfo.sPType) OrElse oWinInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0)
            bCondition = bCondition AndAlso oWinInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso IsVisible(oWinInfo.Q29_Frame_OtherJambExtensionWidth)
            bCondition = bCondition AndAlso oWinInfo.QV26_Frame_CustomExteriorJambExtensionDepthFloatValue > 2.0F
            bCondition = bCondition AndAlso oWinInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Wood"
            If bCondition Then
                ' This uses the same cache again. Within one call, every rule that reaches this
                ' point sees the same IsFrameExtended value.
                If wrapProps.CFNotSet_IsFrameExtended Then
                    wrapProps.CF_IsFrameExtended = CustomCondition("IsFrameExtended", New CustomPricingConditionParam(m_CommonPriceMods, m_iPriceBookID))
                    wrapProps.CFNotSet_IsFrameExtended = False
                End If
                bCondition = wrapProps.CF_IsFrameExtended
            End If
        End If
        If Not bCondition Then
            ' The third alternative adds the jamb width answer and a "Custom" exterior extension
            ' width to the second alternative's depth test, without consulting the custom
            ' condition.
            bCondition = oWinInfo.iPConf = 0 AndAlso (String.IsNullOrEmpty(oWinInfo.sPType) OrElse oWinInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0)
            bCondition = bCondition AndAlso oWinInfo.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
            bCondition = bCondition AndAlso oWinInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso IsVisible(oWinInfo.Q29_Frame_OtherJambExtensionWidth)
            bCondition = bCondition AndAlso oWinInfo.QV28_Frame_CustomExteriorJambExtensionWidthAnswer = "Custom"
            bCondition = bCondition AndAlso oWinInfo.QV26_Frame_CustomExteriorJambExtensionDepthFloatValue > 2.0F
            bCondition = bCondition AndAlso oWinInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Wood"
        End If
        If bCondition Then
            ' Only the base product type is a key here; the second key is String.Empty, matching
            ' the white aluminium non-sidelite rules.
            sLookupKey1 = CStr(oWinInfo.iBasePType)
            sLookupKey2 = String.Empty
            sRecordName = "Ext Extension - Wood over 2"
            fPriceValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sRecordName, "0", sLookupKey1, sLookupKey2, m_iPriceBookID)
            fAdjustValue = fPriceValue
            m_CommonPriceMods.SetPriceModValue("Exterior Frame Extension", fPriceValue)
            AddPricingHistory("Exterior Frame Extension", fPriceValue, -1, -1, -1, -1, "=", 34768, fAdjustValue, False)
        End If

        'Ext Extension - Wood w.Sidelite over 2
        bCondition = oWinInfo.iPConf <> 0 AndAlso (String.IsNullOrEmpty(oWinInfo.sPType) OrElse oWinInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0)
        ' This is the sidelite Wood variant for non-zero iPConf. Its tests mirror the rule above,
        ' so for identical answers exactly one of the pair can match.
        bCondition = bCondition AndAlso oWinInfo.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
        bCondition = bCondition AndAlso oWinInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso IsVisible(oWinInfo.Q29_Frame_OtherJambExtensionWidth)
        bCondition = bCondition AndAlso oWinInfo.QV27_Frame_CustomJambOverallWidthFloatValue > 9.25F
        bCondition = bCondition AndAlso oWinInfo.QV28_Frame_CustomExteriorJambExtensionWidthAnswer = "Extend all to the exterior"
        bCondition = bCondition AndAlso oWinInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Wood"
        If Not bCondition Then
            bCondition = oWinInfo.iPConf <> 0 AndAlso (String.IsNullOrEmpty(oWinInfo.sPType) OrElse oWinInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0)
            bCondition = bCondition AndAlso oWinInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso IsVisible(oWinInfo.Q29_Frame_OtherJambExtensionWidth)
            bCondition = bCondition AndAlso oWinInfo.QV26_Frame_CustomExteriorJambExtensionDepthFloatValue > 2.0F
            bCondition = bCondition AndAlso oWinInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Wood"
            If bCondition Then
                If wrapProps.CFNotSet_IsFrameExtended Then
                    wrapProps.CF_IsFrameExtended = CustomCondition("IsFrameExtended", New CustomPricingConditionParam(m_CommonPriceMods, m_iPriceBookID))
                    wrapProps.CFNotSet_IsFrameExtended = False
                End If
                bCondition = wrapProps.CF_IsFrameExtended
            End If
        End If
        If Not bCondition Then
            bCondition = oWinInfo.iPConf <> 0 AndAlso (String.IsNullOrEmpty(oWinInfo.sPType) OrElse oWinInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0)
            bCondition = bCondition AndAlso oWinInfo.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
            bCondition = bCondition AndAlso oWinInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso IsVisible(oWinInfo.Q29_Frame_OtherJambExtensionWidth)
            bCondition = bCondition AndAlso oWinInfo.QV28_Frame_CustomExteriorJambExtensionWidthAnswer = "Custom"
            bCondition = bCondition AndAlso oWinInfo.QV26_Frame_CustomExteriorJambExtensionDepthFloatValue > 2.0F
            bCondition = bCondition AndAlso oWinInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Wood"
        End If
        If bCondition Then
            ' Configuration comes first and base product type second, as in the other sidelite
            ' exterior records.
            sLookupKey1 = CStr(oWinInfo.iPConf)
            sLookupKey2 = CStr(oWinInfo.iBasePType)
            sRecordName = "Ext Extension - Wood w.Sidelite over 2"
            fPriceValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sRecordName, "0", sLookupKey1, sLookupKey2, m_iPriceBookID)
            fAdjustValue = fPriceValue
            m_CommonPriceMods.SetPriceModValue("Exterior Frame Extension", fPriceValue)
            AddPricingHistory("Exterior Frame Extension", fPriceValue, -1, -1, -1, -1, "=", 34825, fAdjustValue, False)
        End If

        'Ext Extension - PVC over 2
        bCondition = String.IsNullOrEmpty(oWinInfo.sPType) OrElse oWinInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0
        ' The PVC over-2 rule has no iPConf test, so it covers units with and without sidelites.
        ' Both identifiers are passed as keys instead.
        bCondition = bCondition AndAlso oWinInfo.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
        bCondition = bCondition AndAlso oWinInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso IsVisible(oWinInfo.Q29_Frame_OtherJambExtensionWidth)
        bCondition = bCondition AndAlso oWinInfo.QV27_Frame_CustomJambOverallWidthFloatValue > 9.25F
        bCondition = bCondition AndAlso oWinInfo.QV28_Frame_CustomExteriorJambExtensionWidthAnswer = "Extend all to the exterior"
        bCondition = bCondition AndAlso oWinInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC"
        If Not bCondition Then
            bCondition = String.IsNullOrEmpty(oWinInfo.sPType) OrElse oWinInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0
            ' The second alternative has the same structure as in the Wood rules. The
            ' IsFrameExtended value it uses may already have been cached by any rule above.
            bCondition = bCondition AndAlso oWinInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso IsVisible(oWinInfo.Q29_Frame_OtherJambExtensionWidth)
            bCondition = bCondition AndAlso oWinInfo.QV26_Frame_CustomExteriorJambExtensionDepthFloatValue > 2.0F
            bCondition = bCondition AndAlso oWinInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC"
            If bCondition Then
                If wrapProps.CFNotSet_IsFrameExtended Then
                    wrapProps.CF_IsFrameExtended = CustomCondition("IsFrameExtended", New CustomPricingConditionParam(m_CommonPriceMods, m_iPriceBookID))
                    wrapProps.CFNotSet_IsFrameExtended = False
                End If
                bCondition = wrapProps.CF_IsFrameExtended
            End If
        End If
        If Not bCondition Then
            bCondition = String.IsNullOrEmpty(oWinInfo.sPType) OrElse oWinInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0
            bCondition = bCondition AndAlso oWinInfo.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
            bCondition = bCondition AndAlso oWinInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso IsVisible(oWinInfo.Q29_Frame_OtherJambExtensionWidth)
            bCondition = bCondition AndAlso oWinInfo.QV28_Frame_CustomExteriorJambExtensionWidthAnswer = "Custom"
            bCondition = bCondition AndAlso oWinInfo.QV26_Frame_CustomExteriorJambExtensionDepthFloatValue > 2.0F
            bCondition = bCondition AndAlso oWinInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC"
        End If
        If bCondition Then
            ' The key order is base product type, then configuration, as in the PVC under-2 rule.
            ' This is the reverse of the sidelite records.
            sLookupKey1 = CStr(oWinInfo.iBasePType)
            sLookupKey2 = CStr(oWinInfo.iPConf)
            sRecordName = "Ext Extension - PVC over 2"
            fPriceValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sRecordName, "0", sLookupKey1, sLookupKey2, m_iPriceBookID)
            fAdjustValue = fPriceValue
            m_CommonPriceMods.SetPriceModValue("Exterior Frame Extension", fPriceValue)
            AddPricingHistory("Exterior Frame Extension", fPriceValue, -1, -1, -1, -1, "=", 66101, fAdjustValue, False)
        End If

        'Ext Extension - White ALUM over 2
        bCondition = oWinInfo.iPConf = 0 AndAlso (String.IsNullOrEmpty(oWinInfo.sPType) OrElse oWinInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0)
        ' White aluminium over 2 is limited to iPConf 0. The sidelite record below covers non-zero
        ' values.
        bCondition = bCondition AndAlso oWinInfo.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
        bCondition = bCondition AndAlso oWinInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso IsVisible(oWinInfo.Q29_Frame_OtherJambExtensionWidth)
        bCondition = bCondition AndAlso oWinInfo.QV27_Frame_CustomJambOverallWidthFloatValue > 9.25F
        bCondition = bCondition AndAlso oWinInfo.QV28_Frame_CustomExteriorJambExtensionWidthAnswer = "Extend all to the exterior"
        bCondition = bCondition AndAlso oWinInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside"
        If Not bCondition Then
            bCondition = oWinInfo.iPConf = 0 AndAlso (String.IsNullOrEmpty(oWinInfo.sPType) OrElse oWinInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0)
            bCondition = bCondition AndAlso oWinInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso IsVisible(oWinInfo.Q29_Frame_OtherJambExtensionWidth)
            bCondition = bCondition AndAlso oWinInfo.QV26_Frame_CustomExteriorJambExtensionDepthFloatValue > 2.0F
            bCondition = bCondition AndAlso oWinInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside"
            If bCondition Then
                If wrapProps.CFNotSet_IsFrameExtended Then
                    wrapProps.CF_IsFrameExtended = CustomCondition("IsFrameExtended", New CustomPricingConditionParam(m_CommonPriceMods, m_iPriceBookID))
                    wrapProps.CFNotSet_IsFrameExtended = False
                End If
                bCondition = wrapProps.CF_IsFrameExtended
            End If
        End If
        ' The third alternative is the Custom-width path, with depth strictly above 2.0, for
        ' aluminium units without sidelites.
        If Not bCondition Then
            bCondition = oWinInfo.iPConf = 0 AndAlso (String.IsNullOrEmpty(oWinInfo.sPType) OrElse oWinInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0)
            bCondition = bCondition AndAlso oWinInfo.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
            bCondition = bCondition AndAlso oWinInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso IsVisible(oWinInfo.Q29_Frame_OtherJambExtensionWidth)
            bCondition = bCondition AndAlso oWinInfo.QV28_Frame_CustomExteriorJambExtensionWidthAnswer = "Custom"
            bCondition = bCondition AndAlso oWinInfo.QV26_Frame_CustomExteriorJambExtensionDepthFloatValue > 2.0F
            bCondition = bCondition AndAlso oWinInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside"
        End If
        If bCondition Then
            ' Base product type is the only key, as in the under-2 white aluminium rule.
            sLookupKey1 = CStr(oWinInfo.iBasePType)
            sLookupKey2 = String.Empty
            sRecordName = "Ext Extension - White ALUM over 2"
            fPriceValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sRecordName, "0", sLookupKey1, sLookupKey2, m_iPriceBookID)
            fAdjustValue = fPriceValue
            m_CommonPriceMods.SetPriceModValue("Exterior Frame Extension", fPriceValue)
            AddPricingHistory("Exterior Frame Extension", fPriceValue, -1, -1, -1, -1, "=", 8720, fAdjustValue, False)
        End If

        'Ext Extension - White ALUM w.Sidelite over 2
        bCondition = oWinInfo.iPConf <> 0 AndAlso (String.IsNullOrEmpty(oWinInfo.sPType) OrElse oWinInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0)
        ' This is the last exterior rule in block order. If it matches, its lookup is the last
        ' write to "Exterior Frame Extension" in this call.
        bCondition = bCondition AndAlso oWinInfo.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
        bCondition = bCondition AndAlso oWinInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso IsVisible(oWinInfo.Q29_Frame_OtherJambExtensionWidth)
        bCondition = bCondition AndAlso oWinInfo.QV27_Frame_CustomJambOverallWidthFloatValue > 9.25F
        bCondition = bCondition AndAlso oWinInfo.QV28_Frame_CustomExteriorJambExtensionWidthAnswer = "Extend all to the exterior"
        bCondition = bCondition AndAlso oWinInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside"
        If Not bCondition Then
            bCondition = oWinInfo.iPConf <> 0 AndAlso (String.IsNullOrEmpty(oWinInfo.sPType) OrElse oWinInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0)
            bCondition = bCondition AndAlso oWinInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso IsVisible(oWinInfo.Q29_Frame_OtherJambExtensionWidth)
            bCondition = bCondition AndAlso oWinInfo.QV26_Frame_CustomExteriorJambExtensionDepthFloatValue > 2.0F
            bCondition = bCondition AndAlso oWinInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside"
            If bCondition Then
                If wrapProps.CFNotSet_IsFrameExtended Then
                    wrapProps.CF_IsFrameExtended = CustomCondition("IsFrameExtended", New CustomPricingConditionParam(m_CommonPriceMods, m_iPriceBookID))
                    wrapProps.CFNotSet_IsFrameExtended = False
                End If
                bCondition = wrapProps.CF_IsFrameExtended
            End If
        End If
        If Not bCondition Then
            bCondition = oWinInfo.iPConf <> 0 AndAlso (String.IsNullOrEmpty(oWinInfo.sPType) OrElse oWinInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0)
            bCondition = bCondition AndAlso oWinInfo.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
            bCondition = bCondition AndAlso oWinInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso IsVisible(oWinInfo.Q29_Frame_OtherJambExtensionWidth)
            bCondition = bCondition AndAlso oWinInfo.QV28_Frame_CustomExteriorJambExtensionWidthAnswer = "Custom"
            bCondition = bCondition AndAlso oWinInfo.QV26_Frame_CustomExteriorJambExtensionDepthFloatValue > 2.0F
            bCondition = bCondition AndAlso oWinInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside"
        End If
        If bCondition Then
            ' Configuration first and base product type second, consistent with the other sidelite
            ' records.
            sLookupKey1 = CStr(oWinInfo.iPConf)
            sLookupKey2 = CStr(oWinInfo.iBasePType)
            sRecordName = "Ext Extension - White ALUM w.Sidelite over 2"
            fPriceValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sRecordName, "0", sLookupKey1, sLookupKey2, m_iPriceBookID)
            fAdjustValue = fPriceValue
            m_CommonPriceMods.SetPriceModValue("Exterior Frame Extension", fPriceValue)
            AddPricingHistory("Exterior Frame Extension", fPriceValue, -1, -1, -1, -1, "=", 34817, fAdjustValue, False)
        End If

        'Int Extension - PVC - more than 2 in
        bCondition = oWinInfo.iPConf = 0 AndAlso oWinInfo.QV19_Frame_CustomInteriorJambExtensionWidthFloatValue > 2.0F
        ' Interior extension rules test neither sliding status nor any exterior answer. A custom
        ' interior width strictly above 2.0 leads here: for example, 2.5 matches this rule, while
        ' exactly 2.0 belongs to the "upto 2 in" rules below.
        bCondition = bCondition AndAlso oWinInfo.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside"
        If bCondition Then
            sLookupKey1 = CStr(oWinInfo.iBasePType)
            sLookupKey2 = String.Empty
            sRecordName = "Int Extension - PVC - more than 2 in"
            fPriceValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sRecordName, "0", sLookupKey1, sLookupKey2, m_iPriceBookID)
            fAdjustValue = fPriceValue
            ' Interior rules write "Interior Frame Extension", a name separate from the exterior
            ' one, so a single unit can carry both an exterior and an interior extension price.
            m_CommonPriceMods.SetPriceModValue("Interior Frame Extension", fPriceValue)
            AddPricingHistory("Interior Frame Extension", fPriceValue, -1, -1, -1, -1, "=", 8649, fAdjustValue, False)
        End If

        'Int Extension - PVC w.Sidelite - more than 2 in
        bCondition = oWinInfo.iPConf <> 0 AndAlso oWinInfo.QV19_Frame_CustomInteriorJambExtensionWidthFloatValue > 2.0F
        ' This is the sidelite counterpart for non-zero iPConf. Its keys are configuration first,
        ' then base product type.
        bCondition = bCondition AndAlso oWinInfo.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside"
        If bCondition Then
            sLookupKey1 = CStr(oWinInfo.iPConf)
            sLookupKey2 = CStr(oWinInfo.iBasePType)
            sRecordName = "Int Extension - PVC w.Sidelite - more than 2 in"
            fPriceValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sRecordName, "0", sLookupKey1, sLookupKey2, m_iPriceBookID)
            fAdjustValue = fPriceValue
            m_CommonPriceMods.SetPriceModValue("Interior Frame Extension", fPriceValue)
            AddPricingHistory("Interior Frame Extension", fPriceValue, -1, -1, -1, -1, "=", 15440, fAdjustValue, False)
        End If

        'Int Extension - Wood - more than 2 in
        bCondition = oWinInfo.iPConf = 0 AndAlso oWinInfo.QV19_Frame_CustomInteriorJambExtensionWidthFloatValue > 2.0F
        ' This is the Wood counterpart of the PVC rule, selected by the interior material answer
        ' "Wood Inside".
        bCondition = bCondition AndAlso oWinInfo.QV18_Frame_InteriorFrameMaterialAnswer = "Wood Inside"
        If bCondition Then
            sLookupKey1 = CStr(oWinInfo.iBasePType)
            sLookupKey2 = String.Empty
            sRecordName = "Int Extension - Wood - more than 2 in"
            fPriceValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sRecordName, "0", sLookupKey1, sLookupKey2, m_iPriceBookID)
            fAdjustValue = fPriceValue
            m_CommonPriceMods.SetPriceModValue("Interior Frame Extension", fPriceValue)
            AddPricingHistory("Interior Frame Extension", fPriceValue, -1, -1, -1, -1, "=", 15465, fAdjustValue, False)
        End If

        'Int Extension - Wood w.Sidelite - more than 2 in
        bCondition = oWinInfo.iPConf <> 0 AndAlso oWinInfo.QV19_Frame_CustomInteriorJambExtensionWidthFloatValue > 2.0F
        ' This is the Wood sidelite variant. The iPConf and material tests make the four "more
        ' than 2 in" rules mutually exclusive.
        bCondition = bCondition AndAlso oWinInfo.QV18_Frame_InteriorFrameMaterialAnswer = "Wood Inside"
        If bCondition Then
            sLookupKey1 = CStr(oWinInfo.iPConf)
            sLookupKey2 = CStr(oWinInfo.iBasePType)
            sRecordName = "Int Extension - Wood w.Sidelite - more than 2 in"
            fPriceValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sRecordName, "0", sLookupKey1, sLookupKey2, m_iPriceBookID)
            fAdjustValue = fPriceValue
            m_CommonPriceMods.SetPriceModValue("Interior Frame Extension", fPriceValue)
            AddPricingHistory("Interior Frame Extension", fPriceValue, -1, -1, -1, -1, "=", 15471, fAdjustValue, False)
        End If

        'Int Extension - PVC - upto 2 in
        bCondition = oWinInfo.iPConf = 0 AndAlso oWinInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom"
        ' "Upto" rules accept three alternatives. The first is a QV29 answer of "Custom" with an
        ' interior width greater than 0 and at most 2.0. The other two are the fixed "Extended to
        ' Interior" answers, which have no width test. A width of exactly 0 fails the first
        ' alternative, so a Custom answer with a zero interior width sets no interior price here.
        bCondition = bCondition AndAlso oWinInfo.QV19_Frame_CustomInteriorJambExtensionWidthFloatValue <= 2.0F
        bCondition = bCondition AndAlso oWinInfo.QV19_Frame_CustomInteriorJambExtensionWidthFloatValue > 0.0F
        bCondition = bCondition AndAlso oWinInfo.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside"
        If Not bCondition Then
            ' The fixed answers are exact string matches with a doubled quote for the inch mark. A
            ' unit matching either one is priced regardless of its numeric interior width.
            bCondition = oWinInfo.iPConf = 0 AndAlso oWinInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "8 1/4"" (Extended to Interior)"
            bCondition = bCondition AndAlso oWinInfo.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside"
        End If
        If Not bCondition Then
            bCondition = oWinInfo.iPConf = 0 AndAlso oWinInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "9 1/4"" (Extended to Interior)"
            bCondition = bCondition AndAlso oWinInfo.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside"
        End If
        If bCondition Then
            ' Base product type is the only key for the non-sidelite interior records.
            sLookupKey1 = CStr(oWinInfo.iBasePType)
            sLookupKey2 = String.Empty
            sRecordName = "Int Extension - PVC - upto 2 in"
            fPriceValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sRecordName, "0", sLookupKey1, sLookupKey2, m_iPriceBookID)
            fAdjustValue = fPriceValue
            m_CommonPriceMods.SetPriceModValue("Interior Frame Extension", fPriceValue)
            AddPricingHistory("Interior Frame Extension", fPriceValue, -1, -1, -1, -1, "=", 8651, fAdjustValue, False)
        End If

        'Int Extension - PVC w.Sidelite - upto 2in
        bCondition = oWinInfo.iPConf <> 0 AndAlso oWinInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom"
        ' The PVC sidelite variant uses the same three alternatives, restricted to non-zero
        ' iPConf.
        bCondition = bCondition AndAlso oWinInfo.QV19_Frame_CustomInteriorJambExtensionWidthFloatValue <= 2.0F
        bCondition = bCondition AndAlso oWinInfo.QV19_Frame_CustomInteriorJambExtensionWidthFloatValue > 0.0F
        bCondition = bCondition AndAlso oWinInfo.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside"
        If Not bCondition Then
            bCondition = oWinInfo.iPConf <> 0 AndAlso oWinInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "8 1/4"" (Extended to Interior)"
            bCondition = bCondition AndAlso oWinInfo.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside"
        End If
        If Not bCondition Then
            bCondition = oWinInfo.iPConf <> 0 AndAlso oWinInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "9 1/4"" (Extended to Interior)"
            bCondition = bCondition AndAlso oWinInfo.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside"
        End If
        If bCondition Then
            ' Configuration first and base product type second, as in the other sidelite interior
            ' records.
            sLookupKey1 = CStr(oWinInfo.iPConf)
            sLookupKey2 = CStr(oWinInfo.iBasePType)
            sRecordName = "Int Extension - PVC w.Sidelite - upto 2in"
            fPriceValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sRecordName, "0", sLookupKey1, sLookupKey2, m_iPriceBookID)
            fAdjustValue = fPriceValue
            m_CommonPriceMods.SetPriceModValue("Interior Frame Extension", fPriceValue)
            AddPricingHistory("Interior Frame Extension", fPriceValue, -1, -1, -1, -1, "=", 15459, fAdjustValue, False)
        End If

        'Int Extension - Wood - upto 2 in
        bCondition = oWinInfo.iPConf = 0 AndAlso oWinInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom"
        ' The Wood counterpart accepts the same three alternatives as the PVC rule, with interior
        ' material "Wood Inside".
        bCondition = bCondition AndAlso oWinInfo.QV19_Frame_CustomInteriorJambExtensionWidthFloatValue <= 2.0F
        bCondition = bCondition AndAlso oWinInfo.QV19_Frame_CustomInteriorJambExtensionWidthFloatValue > 0.0F
        bCondition = bCondition AndAlso oWinInfo.QV18_Frame_InteriorFrameMaterialAnswer = "Wood Inside"
        If Not bCondition Then
            bCondition = oWinInfo.iPConf = 0 AndAlso oWinInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "8 1/4"" (Extended to Interior)"
            bCondition = bCondition AndAlso oWinInfo.QV18_Frame_InteriorFrameMaterialAnswer = "Wood Inside"
        End If
        If Not bCondition Then
            bCondition = oWinInfo.iPConf = 0 AndAlso oWinInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "9 1/4"" (Extended to Interior)"
            bCondition = bCondition AndAlso oWinInfo.QV18_Frame_InteriorFrameMaterialAnswer = "Wood Inside"
        End If
        If bCondition Then
            sLookupKey1 = CStr(oWinInfo.iBasePType)
            sLookupKey2 = String.Empty
            sRecordName = "Int Extension - Wood - upto 2 in"
            fPriceValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sRecordName, "0", sLookupKey1, sLookupKey2, m_iPriceBookID)
            fAdjustValue = fPriceValue
            m_CommonPriceMods.SetPriceModValue("Interior Frame Extension", fPriceValue)
            AddPricingHistory("Interior Frame Extension", fPriceValue, -1, -1, -1, -1, "=", 15490, fAdjustValue, False)
        End If

        'Int Extension - Wood w.Sidelite - upto 2in
        bCondition = oWinInfo.iPConf <> 0 AndAlso oWinInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom"
        ' This rule tests only the Custom-width alternative. The two fixed QV29 answers accepted
        ' by the three "upto" rules above are not tested here.
        bCondition = bCondition AndAlso oWinInfo.QV19_Frame_CustomInteriorJambExtensionWidthFloatValue <= 2.0F
        bCondition = bCondition AndAlso oWinInfo.QV19_Frame_CustomInteriorJambExtensionWidthFloatValue > 0.0F
        bCondition = bCondition AndAlso oWinInfo.QV18_Frame_InteriorFrameMaterialAnswer = "Wood Inside"
        If bCondition Then
            sLookupKey1 = CStr(oWinInfo.iPConf)
            sLookupKey2 = CStr(oWinInfo.iBasePType)
            sRecordName = "Int Extension - Wood w.Sidelite - upto 2in"
            fPriceValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sRecordName, "0", sLookupKey1, sLookupKey2, m_iPriceBookID)
            fAdjustValue = fPriceValue
            m_CommonPriceMods.SetPriceModValue("Interior Frame Extension", fPriceValue)
            AddPricingHistory("Interior Frame Extension", fPriceValue, -1, -1, -1, -1, "=", 15509, fAdjustValue, False)
        End If

        'Post Interior Capping
        For iWin As Integer = 0 To m_Common.Windows.Count - 1
            ' Each window's capping price goes into its own container, m_lUnitPriceMods(iWin), and
            ' the history entries pass iWin in place of -1. oWinInfo and oGaInfo are reassigned
            ' here for each window, which is why they are restored to the first window after the
            ' loop.
            oUnitPriceMods = m_lUnitPriceMods(iWin)
            oWinInfo = lWinInfos(iWin)
            oGaInfo = lGaInfos(iWin)
            ' This finds the first window set whose Windows collection contains the current
            ' window. The loop bound comes from m_lWindowsetPriceMods while the index goes into
            ' lWsInfos, so lWsInfos needs at least that many entries. If no set contains the
            ' window, oWsInfo keeps its previous value.
            For iWs As Integer = 0 To m_lWindowsetPriceMods.Count - 1
                If lWsInfos(iWs).windowSet.Windows.Contains(oWinInfo.oWindow) Then
                    oWsInfo = lWsInfos(iWs)
                    Exit For
                End If
            Next

            ' The base capping amount applies to iPType 39, 36, 31 or 28 with interior material
            ' "PVC Capped Inside". The four tests differ only in iPType, so at most one of them
            ' can be true for a window.
            bCondition = oWinInfo.iPType = 39 AndAlso oWinInfo.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside"
            If Not bCondition Then
                bCondition = oWinInfo.iPType = 36 AndAlso oWinInfo.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside"
            End If
            If Not bCondition Then
                bCondition = oWinInfo.iPType = 31 AndAlso oWinInfo.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside"
            End If
            If Not bCondition Then
                bCondition = oWinInfo.iPType = 28 AndAlso oWinInfo.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside"
            End If
            If bCondition Then
                ' The price starts from 0 and adds 38, giving 38, and is recorded with the "="
                ' operation.
                fPriceValue = 0
                fPriceValue += 38
                fAdjustValue = fPriceValue
                oUnitPriceMods.SetPriceModValue("Post Interior Capping", fPriceValue)
                AddPricingHistory("Post Interior Capping", fPriceValue, iWin, -1, -1, -1, "=", 56340, fAdjustValue, False)
            End If

            ' iPType 37 is not among the four types above, so the value multiplied here is
            ' whatever this window's container already held under "Post Interior Capping". For
            ' example, a stored 38 becomes 76, and the entry is recorded as "x" with factor 2.
            bCondition = oWinInfo.iPType = 37 AndAlso oWinInfo.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside"
            If bCondition Then
                fPriceValue = 0
                fPriceValue += 2
                fAdjustValue = fPriceValue
                fPriceValue *= oUnitPriceMods.GetPriceModValue("Post Interior Capping")
                oUnitPriceMods.SetPriceModValue("Post Interior Capping", fPriceValue)
                AddPricingHistory("Post Interior Capping", fPriceValue, iWin, -1, -1, -1, "x", 56400, fAdjustValue, False)
            End If

            ' iPType 38 triples the stored value, so a stored 38 becomes 114. A window has a
            ' single iPType, so at most one of the 37 and 38 blocks runs.
            bCondition = oWinInfo.iPType = 38 AndAlso oWinInfo.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside"
            If bCondition Then
                fPriceValue = 0
                fPriceValue += 3
                fAdjustValue = fPriceValue
                fPriceValue *= oUnitPriceMods.GetPriceModValue("Post Interior Capping")
                oUnitPriceMods.SetPriceModValue("Post Interior Capping", fPriceValue)
                AddPricingHistory("Post Interior Capping", fPriceValue, iWin, -1, -1, -1, "x", 56342, fAdjustValue, False)
            End If

            ' Any window with a PVC capped interior qualifies for this deduction, whatever its
            ' iPType, if its operation venting answer contains "Semi" or "Passive" in any case. A
            ' null or empty answer fails before IndexOf is called, so it cannot throw.
            bCondition = Not String.IsNullOrEmpty(oWinInfo.QV9_UnitType_OperationVentingAnswer) AndAlso oWinInfo.QV9_UnitType_OperationVentingAnswer.IndexOf("Semi", StringComparison.InvariantCultureIgnoreCase) >= 0
            bCondition = bCondition AndAlso oWinInfo.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside"
            If Not bCondition Then
                bCondition = Not String.IsNullOrEmpty(oWinInfo.QV9_UnitType_OperationVentingAnswer) AndAlso oWinInfo.QV9_UnitType_OperationVentingAnswer.IndexOf("Passive", StringComparison.InvariantCultureIgnoreCase) >= 0
                bCondition = bCondition AndAlso oWinInfo.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside"
            End If
            If bCondition Then
                fPriceValue = 0
                fPriceValue += 38
                fAdjustValue = fPriceValue
                ' This subtracts 38 from the current stored value. For iPType 39 with a "Semi"
                ' venting answer, 38 − 38 gives 0. For iPType 38 starting from a stored 38, 114 −
                ' 38 gives 76. fAdjustValue stays 38 for the "-" history entry.
                fPriceValue = oUnitPriceMods.GetPriceModValue("Post Interior Capping") - fPriceValue
                oUnitPriceMods.SetPriceModValue("Post Interior Capping", fPriceValue)
                AddPricingHistory("Post Interior Capping", fPriceValue, iWin, -1, -1, -1, "-", 56401, fAdjustValue, False)
            End If
        Next

        ' This restores the first window's infos, because the loop left oWinInfo and oGaInfo on
        ' the last window and oWsInfo on the last set it matched. Without this reset, the sill
        ' rule would price from the last window's answers.
        oWinInfo = lWinInfos(0)
        oGaInfo = lGaInfos(0)
        oWsInfo = lWsInfos(0)

        'Sill Extension
        bCondition = oWinInfo.QV30_Frame_SillDepthAnswer = "5 13/16"" (w/ 1 1/4"" Extended Sill)"
        ' The sill rule matches any of four exact sill depth answers. Each is an exact string with
        ' doubled quotes for inch marks, so every other depth answer leaves "Sill Type Price"
        ' unwritten by this method.
        If Not bCondition Then
            bCondition = oWinInfo.QV30_Frame_SillDepthAnswer = "6 3/4"" (w/ 1 1/4"" Extended Sill)"
        End If
        If Not bCondition Then
            bCondition = oWinInfo.QV30_Frame_SillDepthAnswer = "7 13/16"" (w/ 1 1/4"" Extended Sill)"
        End If
        If Not bCondition Then
            bCondition = oWinInfo.QV30_Frame_SillDepthAnswer = "8 1/2"" (w/ 1 1/4"" Extended Sill)"
        End If
        If bCondition Then
            ' The first key joins base product type and configuration with "||": for example,
            ' iBasePType 12 and iPConf 2 give "12||2". The second key is the sill finish answer as
            ' it stands, so an empty or Nothing finish reaches the lookup unchanged.
            sLookupKey1 = CStr(oWinInfo.iBasePType) & "||" & CStr(oWinInfo.iPConf)
            sLookupKey2 = oWinInfo.QV31_Frame_SillFinishAnswer
            sRecordName = "Sill Extension"
            fPriceValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sRecordName, "0", sLookupKey1, sLookupKey2, m_iPriceBookID)
            fAdjustValue = fPriceValue
            ' The sill price goes to the common container under "Sill Type Price" and is recorded
            ' with "=" and -1 indices, like the other unit-level rules.
            m_CommonPriceMods.SetPriceModValue("Sill Type Price", fPriceValue)
            AddPricingHistory("Sill Type Price", fPriceValue, -1, -1, -1, -1, "=", 40533, fAdjustValue, False)
        End If
    End Sub

#End Region

#End Region

End Class
