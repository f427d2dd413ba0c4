' Sets price modifiers on a window's PriceModContainer from the window's answered options and
' frame sizes, and records each assignment through AddPricingHistory. The width-band routine picks
' a height routine, which in turn picks a leaf routine; each leaf sets "Base Price" to a fixed
' amount chosen by the jamb depth answer. Other routines price interior trim and capping by
' looking up a named pricing table with the unit width, or set hardware lock amounts from lock
' type and keyed option and then dispatch on product type numbers. The IsAllPVCSill custom
' condition is computed the first time a height routine needs it and is cached on winProps through
' the CFNotSet_IsAllPVCSill flag, so later checks in any routine reuse it. All routines take the
' same five arguments, and a later SetPriceModValue call on the same name sets that name again.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

   ''' <summary>
   ''' Leaf routine that sets "Base Price" by jamb depth: 13514 when the answer is 5 3/8" or 5 1/2",
   ''' and 13688 when it is 6 5/8" or 7 1/4". Any other answer, including an empty one, leaves Base
   ''' Price unset here.
   ''' </summary>
   <WeltaRia.JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB7_R79910(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
       
       ' The match is on the exact literal, inch mark included; the doubled quote in the literal
       ' is one quote character, so the answer must read 5 3/8 followed by a quote.
       If ((winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""")) Then
           Dim fValue As Single = 0
           fValue += 13514
           ' Holds the value as it stands just before it is stored; nothing changes it in between,
           ' so the before and after values given to AddPricingHistory are equal.
           Dim NCS_AddPricingHistory_lstPI_fBefore_TMP As Single = fValue
           winPMC.SetPriceModValue("Base Price", fValue)
           ' Logs an "=" entry under the same modifier name as the container, so the history shows
           ' the assigned amount rather than an increment.
           AddPricingHistory("Base Price", fValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 74984, NCS_AddPricingHistory_lstPI_fBefore_TMP, False)
       End If
       ' An answer can equal only one literal, so at most one of the two blocks runs.
       If ((winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
           Dim fValue As Single = 0
           fValue += 13688
           Dim NCS_AddPricingHistory_lstPI_fBefore_TMP As Single = fValue
           winPMC.SetPriceModValue("Base Price", fValue)
           AddPricingHistory("Base Price", fValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 74985, NCS_AddPricingHistory_lstPI_fBefore_TMP, False)
       End If
   End Sub

   ''' <summary>
   ''' Sends a window to a height routine by frame width band: above 0 up to 116.1875 goes to
   ''' R64983, and above 116.1875 up to 138.1875 goes to R64986. A width of 0 or less, a width above
   ''' 138.1875, or a hidden free width field sets no Base Price here. For example, a width of 120
   ''' fails the first test and passes the second, so R64986 runs.
   ''' </summary>
   <WeltaRia.JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB7_R64982(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
       
       ' The visibility test appears twice in each band but returns the same result, so a band
       ' requires only that the width is in range and the width field is visible.
       If (((winProps.DV5_FrameWidthValue > 0) AndAlso (IsVisible(winProps.D5_FrameWidthFree))) AndAlso ((winProps.DV5_FrameWidthValue <= 116.1875) AndAlso (IsVisible(winProps.D5_FrameWidthFree)))) Then
           GeneratePriceMods_PB7_R64983(wsProps, winProps, gaProps, winPMC, iUnit)
       End If
       
       ' A width of exactly 116.1875 satisfies the first band's <= and fails this band's >, so the
       ' bands never overlap.
       If (((winProps.DV5_FrameWidthValue > 116.1875) AndAlso (IsVisible(winProps.D5_FrameWidthFree))) AndAlso ((winProps.DV5_FrameWidthValue <= 138.1875) AndAlso (IsVisible(winProps.D5_FrameWidthFree)))) Then
           GeneratePriceMods_PB7_R64986(wsProps, winProps, gaProps, winPMC, iUnit)
       End If
   End Sub

   ''' <summary>
   ''' Chooses between two leaf routines by frame height, and the height cut depends on the sill:
   ''' without an all-PVC sill the cut is 81.1875, with one it is 81.5. Example at height 81.3
   ''' without an all-PVC sill: the first test fails, the fallback passes on height but takes
   ''' CF_IsAllPVCSill (False), so R79911 is skipped; the upper test passes and Not False is True,
   ''' so R79912 runs. With an all-PVC sill at 81.3, R79911 runs and R79912 does not. A hidden
   ''' height field runs neither.
   ''' </summary>
   <WeltaRia.JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB7_R64983(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
       
       ' First test for the lower leaf: the height is at most 81.1875 and, once the condition is
       ' known, the sill is not all PVC.
       Dim bCondition As Boolean = (winProps.DV24_FrameHeightValue <= 81.1875) AndAlso (IsVisible(winProps.D24_FrameHeightFree))
       If bCondition Then
           ' The custom condition is computed only while the flag is set. Clearing the flag
           ' afterward makes every later check in this and the other height routine read the
           ' cached CF_IsAllPVCSill instead of calling CustomCondition again.
           If winProps.CFNotSet_IsAllPVCSill Then
               winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
               winProps.CFNotSet_IsAllPVCSill = False
           End If
           bCondition = Not winProps.CF_IsAllPVCSill
       End If
       ' Fallback for the lower leaf: an all-PVC sill with a height of at most 81.5. Heights from
       ' above 81.1875 up to 81.5 reach the lower leaf only this way.
       If Not bCondition Then
           bCondition = (winProps.DV24_FrameHeightValue <= 81.5) AndAlso (IsVisible(winProps.D24_FrameHeightFree))
           If bCondition Then
               If winProps.CFNotSet_IsAllPVCSill Then
                   winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                   winProps.CFNotSet_IsAllPVCSill = False
               End If
               ' If the sill is not all PVC, this leaves bCondition False, and the lower leaf is
               ' skipped.
               bCondition = winProps.CF_IsAllPVCSill
           End If
       End If
       If bCondition Then
           GeneratePriceMods_PB7_R79911(wsProps, winProps, gaProps, winPMC, iUnit)
       End If
       
       ' bCondition is reused and overwritten, so the upper-leaf decision does not depend on
       ' whether the lower leaf ran.
       bCondition = (winProps.DV24_FrameHeightValue > 81.1875) AndAlso (IsVisible(winProps.D24_FrameHeightFree))
       If bCondition Then
           If winProps.CFNotSet_IsAllPVCSill Then
               winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
               winProps.CFNotSet_IsAllPVCSill = False
           End If
           ' Without an all-PVC sill, any height above 81.1875 selects the upper leaf.
           bCondition = Not winProps.CF_IsAllPVCSill
       End If
       ' With an all-PVC sill, the upper leaf needs a height above 81.5. A height of exactly 81.5
       ' therefore goes to the lower leaf only, so for a visible height at most one leaf runs.
       If Not bCondition Then
           bCondition = (winProps.DV24_FrameHeightValue > 81.5) AndAlso (IsVisible(winProps.D24_FrameHeightFree))
           If bCondition Then
               If winProps.CFNotSet_IsAllPVCSill Then
                   winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                   winProps.CFNotSet_IsAllPVCSill = False
               End If
               bCondition = winProps.CF_IsAllPVCSill
           End If
       End If
       If bCondition Then
           GeneratePriceMods_PB7_R79912(wsProps, winProps, gaProps, winPMC, iUnit)
       End If
   End Sub

   ''' <summary>
   ''' Leaf for the narrower width band and lower height: Base Price is 8808 for the 5 3/8" or 5
   ''' 1/2" depths, and 8955 for 6 5/8" or 7 1/4". Other depth answers set nothing.
   ''' </summary>
   <WeltaRia.JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB7_R79911(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
       
       If ((winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""")) Then
           Dim fValue As Single = 0
           fValue += 8808
           Dim NCS_AddPricingHistory_lstPI_fBefore_TMP As Single = fValue
           winPMC.SetPriceModValue("Base Price", fValue)
           AddPricingHistory("Base Price", fValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 64984, NCS_AddPricingHistory_lstPI_fBefore_TMP, False)
       End If
       If ((winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
           Dim fValue As Single = 0
           fValue += 8955
           Dim NCS_AddPricingHistory_lstPI_fBefore_TMP As Single = fValue
           winPMC.SetPriceModValue("Base Price", fValue)
           AddPricingHistory("Base Price", fValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 64981, NCS_AddPricingHistory_lstPI_fBefore_TMP, False)
       End If
   End Sub

   ''' <summary>
   ''' Leaf for the narrower width band and upper height: Base Price is 13232 for the 5 3/8" or 5
   ''' 1/2" depths, and 13379 for 6 5/8" or 7 1/4".
   ''' </summary>
   <WeltaRia.JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB7_R79912(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
       
       If ((winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""")) Then
           Dim fValue As Single = 0
           fValue += 13232
           Dim NCS_AddPricingHistory_lstPI_fBefore_TMP As Single = fValue
           winPMC.SetPriceModValue("Base Price", fValue)
           AddPricingHistory("Base Price", fValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 74987, NCS_AddPricingHistory_lstPI_fBefore_TMP, False)
       End If
       If ((winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
           Dim fValue As Single = 0
           fValue += 13379
           Dim NCS_AddPricingHistory_lstPI_fBefore_TMP As Single = fValue
           winPMC.SetPriceModValue("Base Price", fValue)
           AddPricingHistory("Base Price", fValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 74986, NCS_AddPricingHistory_lstPI_fBefore_TMP, False)
       End If
   End Sub

   ''' <summary>
   ''' Same height and sill selection as R64983, with the same cuts of 81.1875 and 81.5 and the same
   ''' shared cache, but for the wider width band. It picks R79913 for the lower height and R79914
   ''' for the upper height.
   ''' </summary>
   <WeltaRia.JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB7_R64986(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
       
       Dim bCondition As Boolean = (winProps.DV24_FrameHeightValue <= 81.1875) AndAlso (IsVisible(winProps.D24_FrameHeightFree))
       If bCondition Then
           ' If R64983 or an earlier check has already cleared the flag, this reads the cached
           ' value and does not call CustomCondition.
           If winProps.CFNotSet_IsAllPVCSill Then
               winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
               winProps.CFNotSet_IsAllPVCSill = False
           End If
           bCondition = Not winProps.CF_IsAllPVCSill
       End If
       If Not bCondition Then
           bCondition = (winProps.DV24_FrameHeightValue <= 81.5) AndAlso (IsVisible(winProps.D24_FrameHeightFree))
           If bCondition Then
               If winProps.CFNotSet_IsAllPVCSill Then
                   winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                   winProps.CFNotSet_IsAllPVCSill = False
               End If
               bCondition = winProps.CF_IsAllPVCSill
           End If
       End If
       If bCondition Then
           GeneratePriceMods_PB7_R79913(wsProps, winProps, gaProps, winPMC, iUnit)
       End If
       
       bCondition = (winProps.DV24_FrameHeightValue > 81.1875) AndAlso (IsVisible(winProps.D24_FrameHeightFree))
       If bCondition Then
           If winProps.CFNotSet_IsAllPVCSill Then
               winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
               winProps.CFNotSet_IsAllPVCSill = False
           End If
           bCondition = Not winProps.CF_IsAllPVCSill
       End If
       ' For an all-PVC sill, heights from above 81.1875 up to 81.5 fail this test, so only R79913
       ' runs for them.
       If Not bCondition Then
           bCondition = (winProps.DV24_FrameHeightValue > 81.5) AndAlso (IsVisible(winProps.D24_FrameHeightFree))
           If bCondition Then
               If winProps.CFNotSet_IsAllPVCSill Then
                   winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                   winProps.CFNotSet_IsAllPVCSill = False
               End If
               bCondition = winProps.CF_IsAllPVCSill
           End If
       End If
       If bCondition Then
           GeneratePriceMods_PB7_R79914(wsProps, winProps, gaProps, winPMC, iUnit)
       End If
   End Sub

   ''' <summary>
   ''' Leaf for the wider width band and lower height: Base Price is 9442 for the 5 3/8" or 5 1/2"
   ''' depths, and 9616 for 6 5/8" or 7 1/4".
   ''' </summary>
   <WeltaRia.JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB7_R79913(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
       
       If ((winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""")) Then
           Dim fValue As Single = 0
           fValue += 9442
           Dim NCS_AddPricingHistory_lstPI_fBefore_TMP As Single = fValue
           winPMC.SetPriceModValue("Base Price", fValue)
           AddPricingHistory("Base Price", fValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 64985, NCS_AddPricingHistory_lstPI_fBefore_TMP, False)
       End If
       If ((winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
           Dim fValue As Single = 0
           fValue += 9616
           Dim NCS_AddPricingHistory_lstPI_fBefore_TMP As Single = fValue
           winPMC.SetPriceModValue("Base Price", fValue)
           AddPricingHistory("Base Price", fValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 64987, NCS_AddPricingHistory_lstPI_fBefore_TMP, False)
       End If
   End Sub

   ''' <summary>
   ''' Leaf for the wider width band and upper height: Base Price is 14776 for the 5 3/8" or 5 1/2"
   ''' depths, and 14950 for 6 5/8" or 7 1/4".
   ''' </summary>
   <WeltaRia.JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB7_R79914(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
       
       If ((winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""")) Then
           Dim fValue As Single = 0
           fValue += 14776
           Dim NCS_AddPricingHistory_lstPI_fBefore_TMP As Single = fValue
           winPMC.SetPriceModValue("Base Price", fValue)
           AddPricingHistory("Base Price", fValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 74988, NCS_AddPricingHistory_lstPI_fBefore_TMP, False)
       End If
       If ((winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
           Dim fValue As Single = 0
           fValue += 14950
           Dim NCS_AddPricingHistory_lstPI_fBefore_TMP As Single = fValue
           winPMC.SetPriceModValue("Base Price", fValue)
           AddPricingHistory("Base Price", fValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 74989, NCS_AddPricingHistory_lstPI_fBefore_TMP, False)
       End If
   End Sub

   ''' <summary>
   ''' Sets Base Price to 999998 with no test, because the condition is the constant True, and logs
   ''' it with the "=" operation.
   ''' </summary>
   <WeltaRia.JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB7_R65739(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
       
       If (True) Then
           Dim fValue As Single = 0
           fValue += 999998
           Dim NCS_AddPricingHistory_lstPI_fBefore_TMP As Single = fValue
           winPMC.SetPriceModValue("Base Price", fValue)
           AddPricingHistory("Base Price", fValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 65738, NCS_AddPricingHistory_lstPI_fBefore_TMP, False)
       End If
   End Sub

   ''' <summary>
   ''' Prices interior PVC J trim for three or four sides, and interior capping, each from a named
   ''' pricing table looked up with the containing unit's width. The two J trim literals differ in
   ''' case ("3 sides" and "4 Sides") and are matched exactly as written. The capping block is
   ''' independent, so a window can get both a J trim price and a capping price.
   ''' </summary>
   <WeltaRia.JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB7_R62997(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
       
       If ((winProps.QV18_Frame_InteriorPVCJTrim34Answer = "3 sides") AndAlso (IsVisible(winProps.Q18_Frame_InteriorPVCJTrim34))) Then
           ' The unit width is only the lookup key; the next line replaces fValue with the table
           ' result, so the stored modifier is the looked-up price, not the width.
           Dim fValue As Single = winPMC.ContainingUnit.Width
           fValue = DataAccess.LookupPricingDim("Panel SL Ren S2 Interior J 3 Sd", "0", fValue, 0, Nothing, m_iPriceBookID)
           Dim NCS_AddPricingHistory_lstPI_fBefore_TMP As Single = fValue
           winPMC.SetPriceModValue("Interior PVC J Trim", fValue)
           AddPricingHistory("Interior PVC J Trim", fValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 63873, NCS_AddPricingHistory_lstPI_fBefore_TMP, False)
       End If
       
       ' Writes to the same "Interior PVC J Trim" name as the three-side block; the answer can
       ' match only one literal, so one price is kept.
       If ((winProps.QV18_Frame_InteriorPVCJTrim34Answer = "4 Sides") AndAlso (IsVisible(winProps.Q18_Frame_InteriorPVCJTrim34))) Then
           Dim fValue As Single = winPMC.ContainingUnit.Width
           fValue = DataAccess.LookupPricingDim("Panel SL Ren S2 Interior J 4 Sd", "0", fValue, 0, Nothing, m_iPriceBookID)
           Dim NCS_AddPricingHistory_lstPI_fBefore_TMP As Single = fValue
           winPMC.SetPriceModValue("Interior PVC J Trim", fValue)
           AddPricingHistory("Interior PVC J Trim", fValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 63874, NCS_AddPricingHistory_lstPI_fBefore_TMP, False)
       End If
       
       If ((winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside") AndAlso (IsVisible(winProps.Q15_Frame_InteriorFrameMaterial))) Then
           Dim fValue As Single = winPMC.ContainingUnit.Width
           fValue = DataAccess.LookupPricingDim("Panel SL Ren S2 Interior Capping", "0", fValue, 0, Nothing, m_iPriceBookID)
           Dim NCS_AddPricingHistory_lstPI_fBefore_TMP As Single = fValue
           winPMC.SetPriceModValue("Interior Capping", fValue)
           AddPricingHistory("Interior Capping", fValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 63875, NCS_AddPricingHistory_lstPI_fBefore_TMP, False)
       End If
   End Sub

   ''' <summary>
   ''' Same pattern as R62997 with different tables: J trim for three or four sides, plus interior
   ''' capping that also depends on the jamb width answer. Here too, the J trim literals "3 sides"
   ''' and "4 Sides" are matched exactly as written.
   ''' </summary>
   <WeltaRia.JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB7_R62998(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
       
       If ((winProps.QV18_Frame_InteriorPVCJTrim34Answer = "3 sides") AndAlso (IsVisible(winProps.Q18_Frame_InteriorPVCJTrim34))) Then
           Dim fValue As Single = winPMC.ContainingUnit.Width
           fValue = DataAccess.LookupPricingDim("Slider Odyssey Interior J Trim 3 sides", "0", fValue, 0, Nothing, m_iPriceBookID)
           Dim NCS_AddPricingHistory_lstPI_fBefore_TMP As Single = fValue
           winPMC.SetPriceModValue("Interior PVC J Trim", fValue)
           AddPricingHistory("Interior PVC J Trim", fValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 63870, NCS_AddPricingHistory_lstPI_fBefore_TMP, False)
       End If
       
       ' Capping is priced only when the jamb width question is visible, has been answered, and is
       ' not the jamb extension option, and the interior material is PVC capped inside.
       If ((Not winProps.QV25_Frame_JambWidthAnswer = "Unanswered") AndAlso (IsVisible(winProps.Q25_Frame_JambWidth))) AndAlso ((Not winProps.QV25_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") AndAlso (IsVisible(winProps.Q25_Frame_JambWidth))) AndAlso ((winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside") AndAlso (IsVisible(winProps.Q15_Frame_InteriorFrameMaterial))) Then
           Dim fValue As Single = winPMC.ContainingUnit.Width
           fValue = DataAccess.LookupPricingDim("Slider Odyssey Interior Capping PVC", "0", fValue, 0, Nothing, m_iPriceBookID)
           Dim NCS_AddPricingHistory_lstPI_fBefore_TMP As Single = fValue
           winPMC.SetPriceModValue("Interior Capping", fValue)
           AddPricingHistory("Interior Capping", fValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 63871, NCS_AddPricingHistory_lstPI_fBefore_TMP, False)
       End If
       
       If ((winProps.QV18_Frame_InteriorPVCJTrim34Answer = "4 Sides") AndAlso (IsVisible(winProps.Q18_Frame_InteriorPVCJTrim34))) Then
           Dim fValue As Single = winPMC.ContainingUnit.Width
           fValue = DataAccess.LookupPricingDim("Slider Odyssey Interior J Trim 4 sides", "0", fValue, 0, Nothing, m_iPriceBookID)
           Dim NCS_AddPricingHistory_lstPI_fBefore_TMP As Single = fValue
           winPMC.SetPriceModValue("Interior PVC J Trim", fValue)
           AddPricingHistory("Interior PVC J Trim", fValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 63872, NCS_AddPricingHistory_lstPI_fBefore_TMP, False)
       End If
   End Sub

   ''' <summary>
   ''' Sets fixed hardware amounts from the lock type and keyed option: regular backplate with
   ''' keylock is 81, D backplate without keylock is 39, and D backplate with keylock is 120. Each
   ''' goes under its own modifier name. Regular backplate without keylock sets nothing. It then
   ''' dispatches on product type numbers to further routines.
   ''' </summary>
   <WeltaRia.JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB7_R88410(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
       
       If ((winProps.QV40_Hardware_LockTypeAnswer = "Standard w/ Regular Backplate") AndAlso (IsVisible(winProps.Q40_Hardware_LockType))) AndAlso ((winProps.QV20_Hardware_KeyedOptionAnswer = "With Keylock") AndAlso (IsVisible(winProps.Q20_Hardware_KeyedOption))) Then
           Dim fValue As Single = 0
           fValue += 81
           Dim NCS_AddPricingHistory_lstPI_fBefore_TMP As Single = fValue
           winPMC.SetPriceModValue("Keylock", fValue)
           AddPricingHistory("Keylock", fValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 89168, NCS_AddPricingHistory_lstPI_fBefore_TMP, False)
       End If
       
       ' The doubled quotes are quote characters inside the literal, so the answer must read
       ' Standard w/ "D" Backplate exactly.
       If ((winProps.QV40_Hardware_LockTypeAnswer = "Standard w/ ""D"" Backplate") AndAlso (IsVisible(winProps.Q40_Hardware_LockType))) AndAlso ((winProps.QV20_Hardware_KeyedOptionAnswer = "No Key Lock") AndAlso (IsVisible(winProps.Q20_Hardware_KeyedOption))) Then
           Dim fValue As Single = 0
           fValue += 39
           Dim NCS_AddPricingHistory_lstPI_fBefore_TMP As Single = fValue
           winPMC.SetPriceModValue("D No Keylock", fValue)
           AddPricingHistory("D No Keylock", fValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 89167, NCS_AddPricingHistory_lstPI_fBefore_TMP, False)
       End If
       
       If ((winProps.QV40_Hardware_LockTypeAnswer = "Standard w/ ""D"" Backplate") AndAlso (IsVisible(winProps.Q40_Hardware_LockType))) AndAlso ((winProps.QV20_Hardware_KeyedOptionAnswer = "With Keylock") AndAlso (IsVisible(winProps.Q20_Hardware_KeyedOption))) Then
           Dim fValue As Single = 0
           fValue += 120
           Dim NCS_AddPricingHistory_lstPI_fBefore_TMP As Single = fValue
           winPMC.SetPriceModValue("D With Keylock", fValue)
           AddPricingHistory("D With Keylock", fValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 89166, NCS_AddPricingHistory_lstPI_fBefore_TMP, False)
       End If
       
       ' The three dispatch tests are separate Ifs. The 24 and 26 tests read the same window field
       ' and cannot both pass, but the 25 test reads the window set's type, so it can run
       ' alongside either.
       If winProps.iPType = 24 Then
           GeneratePriceMods_PB7_R88555(wsProps, winProps, gaProps, winPMC, iUnit)
       End If
       
       ' This test reads wsProps rather than winProps, so it depends on the window set's type, not
       ' the window's.
       If wsProps.iWSPType = 25 Then
           GeneratePriceMods_PB7_R88557(wsProps, winProps, gaProps, winPMC, iUnit)
       End If
       
       If winProps.iPType = 26 Then
           GeneratePriceMods_PB7_R88600(wsProps, winProps, gaProps, winPMC, iUnit)
       End If
   End Sub


End Class
