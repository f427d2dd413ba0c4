' Part of a pricing class that turns a window's answered options into named price modifications.
' The first routine tests a fixed sequence of independent conditions on the window's interior jamb
' extension answers. Each condition that holds looks up a price from a named table keyed by the
' unit width, stores it on the container under one shared mod name, and logs it to the pricing
' history. The second routine only dispatches by series ID to other routines, passing its
' arguments through unchanged. Neither returns a value; results leave only through the container
' and the history.
Partial Public Class GeneratedScript_Pricing : Inherits NonCS_Pricing

    ''' <summary>
    ''' Six blocks run in fixed order, each ending in its own If rather than an ElseIf chain, so
    ''' more than one can fire for a window. For example, an answer containing Interior, a custom
    ''' width of 5 and Applied 3 Sides fires both the first and the third block. In that case the
    ''' third block's SetPriceModValue call comes last.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB4_R61512(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Each block rebuilds this from scratch and then narrows it with AndAlso, so once one test
        ' fails the later checks in that block are skipped.
        Dim bCondition As Boolean
        ' Each block starts fLast as the unit width used as the lookup key, then reuses it to hold
        ' the looked-up result.
        Dim fResult As Single
        Dim fLast As Single
        ' Passed to every lookup and reset to the enum's default value before each one.
        Dim eRC As WeltaRia.Data.PricingReturnCodes

        ' Explicit single
        bCondition = Not String.IsNullOrEmpty(winProps.QV23_Frame_OtherJambExtensionWidthAnswer) AndAlso _
                        winProps.QV23_Frame_OtherJambExtensionWidthAnswer.IndexOf("Interior", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso _
                        IsVisible(winProps.Q23_Frame_OtherJambExtensionWidth)
        ' The IsNullOrEmpty test must stay first, because AndAlso then skips IndexOf on a Nothing
        ' answer, which would throw. The substring search accepts Interior anywhere in the answer,
        ' in any case. This step instead compares the whole method answer with one exact value.
        bCondition = bCondition AndAlso _
                        winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso _
                        IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod)
        If bCondition Then
            ' Every block uses the same key, the containing unit's width; only the table name
            ' differs between blocks.
            fLast = winPMC.ContainingUnit.Width
            eRC = Nothing
            ' Looks up the named table at that width within the price book held in m_iPriceBookID;
            ' the returned Single becomes the mod value.
            fResult = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. 8 1-4 or 9 1-4 PVC 3 sides" _
                               , "0" _
                               , fLast _
                               , 0 _
                               , eRC, m_iPriceBookID)
            ' After this, fLast holds the looked-up value rather than the width, so the history
            ' entry receives the result in both value positions.
            fLast = fResult
            ' All six blocks write this same mod name, so the container gets one call per block
            ' that matched.
            winPMC.SetPriceModValue("Interior Frame Extension", fResult)
            ' Logs under the same name as the mod, with a number unique to this block (61511). The
            ' -1 values and the "=" string are the same in every block.
            AddPricingHistory("Interior Frame Extension" _
                                                   , fResult _
                                                   , iUnit _
                                                   , -1 _
                                                   , CType(-1, WeltaRia.SubUnitTypes) _
                                                   , -1 _
                                                   , "=", 61511, fLast, False)
        End If

        ' Explicit single
        bCondition = Not String.IsNullOrEmpty(winProps.QV23_Frame_OtherJambExtensionWidthAnswer) AndAlso _
                        winProps.QV23_Frame_OtherJambExtensionWidthAnswer.IndexOf("Interior", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso _
                        IsVisible(winProps.Q23_Frame_OtherJambExtensionWidth)
        ' Mirrors the first block but requires Applied 4 Sides and uses the 4 sides table. The
        ' method answer cannot equal both strings, so at most one of the first two blocks fires.
        bCondition = bCondition AndAlso _
                        winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso _
                        IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod)
        If bCondition Then
            fLast = winPMC.ContainingUnit.Width
            eRC = Nothing
            fResult = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. 8 1-4 or 9 1-4 PVC 4 sides" _
                               , "0" _
                               , fLast _
                               , 0 _
                               , eRC, m_iPriceBookID)
            fLast = fResult
            winPMC.SetPriceModValue("Interior Frame Extension", fResult)
            AddPricingHistory("Interior Frame Extension" _
                                                   , fResult _
                                                   , iUnit _
                                                   , -1 _
                                                   , CType(-1, WeltaRia.SubUnitTypes) _
                                                   , -1 _
                                                   , "=", 61509, fLast, False)
        End If

        ' Explicit single
        bCondition = winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue <= 12 AndAlso _
                        IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric)
        ' The two width tests form the band above 2 up to and including 12. A custom width of 12
        ' qualifies, while exactly 2 fails here and falls to the lower band.
        bCondition = bCondition AndAlso _
                        winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue > 2 AndAlso _
                        IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric)
        bCondition = bCondition AndAlso _
                        winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso _
                        IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod)
        ' The answer-text test of the first two blocks is not checked here, so this block fires on
        ' the custom width alone even when those blocks also fire.
        If bCondition Then
            fLast = winPMC.ContainingUnit.Width
            eRC = Nothing
            fResult = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. Custom 2 to 12 3 sides" _
                               , "0" _
                               , fLast _
                               , 0 _
                               , eRC, m_iPriceBookID)
            fLast = fResult
            winPMC.SetPriceModValue("Interior Frame Extension", fResult)
            AddPricingHistory("Interior Frame Extension" _
                                                   , fResult _
                                                   , iUnit _
                                                   , -1 _
                                                   , CType(-1, WeltaRia.SubUnitTypes) _
                                                   , -1 _
                                                   , "=", 61507, fLast, False)
        End If

        ' Explicit single
        bCondition = winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue <= 12 AndAlso _
                        IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric)
        ' Same band as the previous block, paired with Applied 4 Sides.
        bCondition = bCondition AndAlso _
                        winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue > 2 AndAlso _
                        IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric)
        bCondition = bCondition AndAlso _
                        winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso _
                        IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod)
        If bCondition Then
            fLast = winPMC.ContainingUnit.Width
            eRC = Nothing
            fResult = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. Custom 2 to 12 4 sides" _
                               , "0" _
                               , fLast _
                               , 0 _
                               , eRC, m_iPriceBookID)
            fLast = fResult
            winPMC.SetPriceModValue("Interior Frame Extension", fResult)
            AddPricingHistory("Interior Frame Extension" _
                                                   , fResult _
                                                   , iUnit _
                                                   , -1 _
                                                   , CType(-1, WeltaRia.SubUnitTypes) _
                                                   , -1 _
                                                   , "=", 61506, fLast, False)
        End If

        ' Explicit single
        bCondition = winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue <= 2 AndAlso _
                        IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric)
        ' This lower band runs above 0.75 up to and including 2. Together with the upper band it
        ' covers 0.75 to 12 with no overlap, so a given width fires at most one custom block per
        ' side count. A width of 0.75 or less, or above 12, fires none of the four custom blocks.
        bCondition = bCondition AndAlso _
                        winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue > 0.75F AndAlso _
                        IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric)
        bCondition = bCondition AndAlso _
                        winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso _
                        IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod)
        If bCondition Then
            fLast = winPMC.ContainingUnit.Width
            eRC = Nothing
            ' For a custom width of 1.5 with Applied 3 Sides, the test on 1.5 <= 2 passes and the
            ' test on 1.5 > 0.75 passes, so this table is read at the unit width.
            fResult = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. Custom 3-4 a 2 PVC 3 sides" _
                               , "0" _
                               , fLast _
                               , 0 _
                               , eRC, m_iPriceBookID)
            fLast = fResult
            winPMC.SetPriceModValue("Interior Frame Extension", fResult)
            AddPricingHistory("Interior Frame Extension" _
                                                   , fResult _
                                                   , iUnit _
                                                   , -1 _
                                                   , CType(-1, WeltaRia.SubUnitTypes) _
                                                   , -1 _
                                                   , "=", 61505, fLast, False)
        End If

        ' Explicit single
        bCondition = winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue <= 2 AndAlso _
                        IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric)
        bCondition = bCondition AndAlso _
                        winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue > 0.75F AndAlso _
                        IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric)
        bCondition = bCondition AndAlso _
                        winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso _
                        IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod)
        If bCondition Then
            fLast = winPMC.ContainingUnit.Width
            eRC = Nothing
            ' This is the last block to run, so when it fires alongside an earlier block, its
            ' SetPriceModValue call on the shared mod name is the final one.
            fResult = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. Custom 3-4 a 2 PVC 4 sides" _
                               , "0" _
                               , fLast _
                               , 0 _
                               , eRC, m_iPriceBookID)
            fLast = fResult
            winPMC.SetPriceModValue("Interior Frame Extension", fResult)
            AddPricingHistory("Interior Frame Extension" _
                                                   , fResult _
                                                   , iUnit _
                                                   , -1 _
                                                   , CType(-1, WeltaRia.SubUnitTypes) _
                                                   , -1 _
                                                   , "=", 61503, fLast, False)
        End If
    End Sub

    ''' <summary>
    ''' Dispatches by series ID to one of two routines and forwards all five arguments unchanged.
    ''' IDs 4 and 5 go to R60190, and IDs 2, 19 and 6 go to R60179. Any other ID makes no call here.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB4_R60178(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 5 Then
            GeneratePriceMods_PB4_R60190(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' This is a separate If rather than an ElseIf, but the two ID sets are disjoint, so at
        ' most one of the two calls runs for a window.
        If winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 6 Then
            GeneratePriceMods_PB4_R60179(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

End Class
