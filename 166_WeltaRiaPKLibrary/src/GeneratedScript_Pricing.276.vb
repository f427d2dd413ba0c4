' Computes price modifiers for one unit by walking a tree of rule methods. Each rule tests answers
' and dimensions on the WindowInfo_PB9 object, writes named values into the shared
' PriceModContainer, and logs each write through AddPricingHistory. R77092 routes by series and
' branding into subtrees, which narrow by product type, frame width band, frame height band and
' finally base jamb depth, and the deepest of them set "Base Price". After those subtrees return,
' R77092 applies flat adjustments, zero overrides and glass surcharges to the same container, so
' block order matters: a later "=" write replaces an earlier one, while the "+" block adds to
' whatever base price the subtrees left. Every method takes the same five parameters and passes
' them down unchanged.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Price Generation"
    ''' <summary>
    ''' Sets the base price to a flat figure chosen only by base jamb depth, with no width or height
    ''' test: 13326 for a 5 3/8" or 5 1/2" jamb, 13453 for a 6 5/8" or 7 1/4" jamb. Any other jamb
    ''' answer leaves "Base Price" untouched.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77755(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' In VB a doubled quote inside a literal is a single quote character, so this compares
        ' against 5 3/8" with the inch mark; an answer stored without the mark matches neither
        ' block.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim rval As Single
            Dim sVal As Single
            rval = 0.0F
            rval = rval + 13326.0F           'RULE A  
            sVal = rval
            ' SetPriceModValue replaces the stored value. The history call records operator "="
            ' with rval and sVal equal, because nothing was read back from the container first.
            winPMC.SetPriceModValue("Base Price", rval)
            AddPricingHistory("Base Price", rval, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 79373, sVal, False)
        End If

        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim rval As Single
            Dim sVal As Single
            rval = 0.0F
            rval = rval + 13453.0F           'RULE A  
            sVal = rval
            winPMC.SetPriceModValue("Base Price", rval)
            AddPricingHistory("Base Price", rval, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 79374, sVal, False)
        End If

    End Sub

    ''' <summary>
    ''' Runs whichever branding and series subtrees match, then applies unit-wide adjustments. The
    ''' subtree calls must come before the "+" block further down, because that block reads the base
    ''' price they set; moved below it, the 88 would be added to whatever the container held earlier
    ''' and then overwritten by the subtree's "=" write.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77092(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Both series 5 branches require the branding question to be visible and the product type
        ' to differ from ControlSelection. The series 6 Omega branch drops only the visibility
        ' test.
        If winProps.iPType <> ProductTypes.ControlSelection AndAlso winProps.iSeriesID = 5 AndAlso winProps.QV46_UnitType_ProductBrandingAnswer = "Omega" AndAlso IsVisible(winProps.Q46_UnitType_ProductBranding) Then
            GeneratePriceMods_PB9_R77285(wsProps, winProps, gaProps, winPMC, iUnit)

        End If
        If winProps.iPType <> ProductTypes.ControlSelection AndAlso winProps.iSeriesID = 6 AndAlso winProps.QV46_UnitType_ProductBrandingAnswer = "Omega" Then
            GeneratePriceMods_PB9_R77286(wsProps, winProps, gaProps, winPMC, iUnit)

        End If
        If winProps.iPType <> ProductTypes.ControlSelection AndAlso winProps.iSeriesID = 5 AndAlso winProps.QV46_UnitType_ProductBrandingAnswer = "Nuance" AndAlso IsVisible(winProps.Q46_UnitType_ProductBranding) Then
            GeneratePriceMods_PB9_R77288(wsProps, winProps, gaProps, winPMC, iUnit)

        End If
        ' This branch has no product-type or visibility test, so a series 6 Nuance unit enters
        ' R77289 even when it is a ControlSelection or its branding question is hidden.
        If winProps.iSeriesID = 6 AndAlso winProps.QV46_UnitType_ProductBrandingAnswer = "Nuance" Then
            GeneratePriceMods_PB9_R77289(wsProps, winProps, gaProps, winPMC, iUnit)

        End If
        ' Writing 0 under a name replaces any value an earlier rule stored there and still leaves
        ' a history entry showing the zero. The Footlock and "D No Keylock" writes depend only on
        ' Nuance branding; Security Bar depends only on Omega branding.
        If winProps.QV46_UnitType_ProductBrandingAnswer = "Nuance" Then
            Dim rval As Single
            Dim sVal As Single
            rval = 0.0F
            sVal = rval
            winPMC.SetPriceModValue("Footlock", rval)
            AddPricingHistory("Footlock", rval, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 78112, sVal, False)
        End If
        ' The doubled quotes make the literal Standard w/ "D" Backplate. Keylock is zeroed only
        ' when the branding, the lock type and the keyed option all match.
        If winProps.QV46_UnitType_ProductBrandingAnswer = "Nuance" AndAlso winProps.QV14_Hardware_LockTypeAnswer = "Standard w/ ""D"" Backplate" AndAlso winProps.QV15_Hardware_KeyedOptionAnswer = "No Key Lock" Then
            Dim rval As Single
            Dim sVal As Single
            rval = 0.0F
            sVal = rval
            winPMC.SetPriceModValue("Keylock", rval)
            AddPricingHistory("Keylock", rval, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 78113, sVal, False)
        End If
        If winProps.QV46_UnitType_ProductBrandingAnswer = "Omega" Then
            Dim rval As Single
            Dim sVal As Single
            rval = 0.0F
            sVal = rval
            winPMC.SetPriceModValue("Security Bar", rval)
            AddPricingHistory("Security Bar", rval, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 78114, sVal, False)
        End If
        If winProps.QV46_UnitType_ProductBrandingAnswer = "Nuance" Then
            Dim rval As Single
            Dim sVal As Single
            rval = 0.0F
            sVal = rval
            winPMC.SetPriceModValue("D No Keylock", rval)
            AddPricingHistory("D No Keylock", rval, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 78115, sVal, False)
        End If
        ' Unlike the glass rules below, this test has no lower width bound, so any visible width
        ' up to 70.375, including 0, takes the 74 nail fin charge when the nail-fin-only answer is
        ' visible.
        If winProps.DV9_FrameWidthValue <= 70.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.QV27_Frame_BrickmouldorNailFinAnswer = "Nail Fin Only" AndAlso IsVisible(winProps.Q27_Frame_BrickmouldorNailFin) Then
            Dim rval As Single
            Dim sVal As Single
            rval = 0.0F
            rval = rval + 74.0F
            sVal = rval
            winPMC.SetPriceModValue("Nail Fin", rval)
            AddPricingHistory("Nail Fin", rval, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 78095, sVal, False)
        End If
        ' The embossed panel price splits at a width of 59.375. A width of exactly 59.375 takes
        ' 559, because the next block needs a width strictly greater than that. A width of 60
        ' takes 590, and a width above 70.375 matches neither block, leaving any earlier value in
        ' place.
        If winProps.DV9_FrameWidthValue <= 59.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.QV20_Garden_DoorModelAnswer = "Embossed" AndAlso IsVisible(winProps.Q20_Garden_DoorModel) Then
            Dim rval As Single
            Dim sVal As Single
            rval = 0.0F
            rval = rval + 559.0F
            sVal = rval
            winPMC.SetPriceModValue("Embossed Garden Panel", rval)
            AddPricingHistory("Embossed Garden Panel", rval, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 78096, sVal, False)
        End If
        If winProps.DV9_FrameWidthValue > 59.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 70.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.QV20_Garden_DoorModelAnswer = "Embossed" AndAlso IsVisible(winProps.Q20_Garden_DoorModel) Then
            Dim rval As Single
            Dim sVal As Single
            rval = 0.0F
            rval = rval + 590.0F
            sVal = rval
            winPMC.SetPriceModValue("Embossed Garden Panel", rval)
            AddPricingHistory("Embossed Garden Panel", rval, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 78097, sVal, False)
        End If
        ' This block always runs and is the only one in the method that adds rather than replaces.
        ' sVal keeps the 88 increment, and rval becomes 88 plus the current base price, logged
        ' with operator "+".
        If True Then
            Dim rval As Single
            Dim sVal As Single
            rval = 0.0F
            rval = rval + 88.0F
            sVal = rval
            ' Example: an Omega series 5 entry door, 50 wide and 80 high with a 5 1/2" jamb, gets
            ' 1803 from R77350, so this line yields 1803 + 88 = 1891.
            rval = rval + winPMC.GetPriceModValue("Base Price")
            winPMC.SetPriceModValue("Base Price", rval)
            AddPricingHistory("Base Price", rval, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "+", 78098, sVal, False)
        End If
        ' The glass answer must contain "Low-E" in any letter case but must not equal "V-Groove,
        ' Low-E/Argon" exactly. The IsNullOrEmpty test comes first, and because AndAlso
        ' short-circuits, IndexOf is never called on Nothing. A width of 50 gives 194 here.
        If winProps.DV9_FrameWidthValue > 0.0F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 59.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso Not String.IsNullOrEmpty(winProps.QV2_Glass_GlassTypeAnswer) AndAlso winProps.QV2_Glass_GlassTypeAnswer.IndexOf("Low-E", System.StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(winProps.Q2_Glass_GlassType) AndAlso winProps.QV2_Glass_GlassTypeAnswer <> "V-Groove, Low-E/Argon" AndAlso IsVisible(winProps.Q2_Glass_GlassType) Then
            Dim rval As Single
            Dim sVal As Single
            rval = 0.0F
            rval = rval + 194.0F
            sVal = rval
            winPMC.SetPriceModValue("Low E Argon Glass", rval)
            AddPricingHistory("Low E Argon Glass", rval, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 78116, sVal, False)
        End If
        ' This is the same glass test for widths above 59.375 up to 70.375: a width of 65 gives
        ' 230. Widths of 0 or less, or above 70.375, get no glass charge from either block.
        If winProps.DV9_FrameWidthValue > 59.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 70.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso Not String.IsNullOrEmpty(winProps.QV2_Glass_GlassTypeAnswer) AndAlso winProps.QV2_Glass_GlassTypeAnswer.IndexOf("Low-E", System.StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(winProps.Q2_Glass_GlassType) AndAlso winProps.QV2_Glass_GlassTypeAnswer <> "V-Groove, Low-E/Argon" AndAlso IsVisible(winProps.Q2_Glass_GlassType) Then
            Dim rval As Single
            Dim sVal As Single
            rval = 0.0F
            rval = rval + 230.0F
            sVal = rval
            winPMC.SetPriceModValue("Low E Argon Glass", rval)
            AddPricingHistory("Low E Argon Glass", rval, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 78117, sVal, False)
        End If
        ' AndAlso binds tighter than OrElse in VB, so this reads as (Plus model with Nuance
        ' branding, both visible) or (WS model with Omega branding, both visible). Because it runs
        ' after the two surcharge blocks, a match turns a 194 or 230 back into 0.
        If winProps.QV20_Garden_DoorModelAnswer = "Plus" AndAlso IsVisible(winProps.Q20_Garden_DoorModel) AndAlso winProps.QV46_UnitType_ProductBrandingAnswer = "Nuance" AndAlso IsVisible(winProps.Q46_UnitType_ProductBranding) OrElse winProps.QV20_Garden_DoorModelAnswer = "WS" AndAlso IsVisible(winProps.Q20_Garden_DoorModel) AndAlso winProps.QV46_UnitType_ProductBrandingAnswer = "Omega" AndAlso IsVisible(winProps.Q46_UnitType_ProductBranding) Then
            Dim rval As Single
            Dim sVal As Single
            rval = 0.0F
            sVal = rval
            winPMC.SetPriceModValue("Low E Argon Glass", rval)
            AddPricingHistory("Low E Argon Glass", rval, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 78118, sVal, False)
        End If
    End Sub

    ''' <summary>
    ''' Routes by product type to the entry door, patio door or entrance panel subtree. Any other
    ''' product type sets nothing in this branch.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77285(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.iPType = ProductTypes.EntryDoor Then
            GeneratePriceMods_PB9_R77296(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.iPType = ProductTypes.PatioDoor Then
            GeneratePriceMods_PB9_R77297(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.iPType = ProductTypes.EntrancePanels Then
            GeneratePriceMods_PB9_R77298(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' The width bands are (0, 59.375], (59.375, 70.375], (70.375, 83.375] and (83.375, 94.25]. The
    ''' bands meet without overlapping, so a visible width picks at most one of them; a width of 72,
    ''' for example, goes to R77345. A width of 0 or less, above 94.25, or with its question hidden
    ''' matches no band, and this branch then sets no base price.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77296(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV9_FrameWidthValue > 0.0F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 59.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            GeneratePriceMods_PB9_R77343(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.DV9_FrameWidthValue <= 70.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 59.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            GeneratePriceMods_PB9_R77344(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.DV9_FrameWidthValue > 70.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 83.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            GeneratePriceMods_PB9_R77345(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.DV9_FrameWidthValue > 83.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 94.25F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            GeneratePriceMods_PB9_R77346(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Splits the narrowest width band by frame height at 81.1875. A height of exactly 81.1875 goes
    ''' to R77350 and anything taller to R77351; a hidden height question selects neither.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77343(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV3_FrameHeightValue <= 81.1875F AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            GeneratePriceMods_PB9_R77350(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.DV3_FrameHeightValue > 81.1875F AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            GeneratePriceMods_PB9_R77351(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Sets the base price for widths up to 59.375 and heights up to 81.1875: 1803 for the 5 1/2"
    ''' and 5 3/8" jambs, 1887 for the 6 5/8" and 7 1/4" jambs.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77350(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Both jamb pairs are tested independently rather than with Else, but one answer string
        ' can equal at most one literal, so at most one block writes. An unmatched jamb leaves the
        ' base price as it was.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            Dim rval As Single
            Dim sVal As Single
            rval = 0.0F
            rval = rval + 1803.0F           'RULE A  
            sVal = rval
            winPMC.SetPriceModValue("Base Price", rval)
            AddPricingHistory("Base Price", rval, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 78801, sVal, False)
        End If

        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim rval As Single
            Dim sVal As Single
            rval = 0.0F
            rval = rval + 1887.0F           'RULE A  
            sVal = rval
            winPMC.SetPriceModValue("Base Price", rval)
            AddPricingHistory("Base Price", rval, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 78802, sVal, False)
        End If

    End Sub

    ''' <summary>
    ''' Taller units in the same width band: 3521 for the shallower jamb pair, 3619 for the deeper.
    ''' Compared with R77350 the height step adds 1718 and 1732.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77351(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            Dim rval As Single
            Dim sVal As Single
            rval = 0.0F
            rval = rval + 3521.0F           'RULE A  
            sVal = rval
            winPMC.SetPriceModValue("Base Price", rval)
            AddPricingHistory("Base Price", rval, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 78803, sVal, False)
        End If

        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim rval As Single
            Dim sVal As Single
            rval = 0.0F
            rval = rval + 3619.0F           'RULE A  
            sVal = rval
            winPMC.SetPriceModValue("Base Price", rval)
            AddPricingHistory("Base Price", rval, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 78804, sVal, False)
        End If

    End Sub

    ''' <summary>
    ''' Height split for widths above 59.375 up to 70.375, using the same 81.1875 boundary as the
    ''' other width bands.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77344(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV3_FrameHeightValue <= 81.1875F AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            GeneratePriceMods_PB9_R77352(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.DV3_FrameHeightValue > 81.1875F AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            GeneratePriceMods_PB9_R77353(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Prices of 1940 and 2029. The jamb literals appear in the opposite order from some other
    ''' leaves, but the set of matched answers is the same.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77352(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            Dim rval As Single
            Dim sVal As Single
            rval = 0.0F
            rval = rval + 1940.0F           'RULE A  
            sVal = rval
            winPMC.SetPriceModValue("Base Price", rval)
            AddPricingHistory("Base Price", rval, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 78807, sVal, False)
        End If

        If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            Dim rval As Single
            Dim sVal As Single
            rval = 0.0F
            rval = rval + 2029.0F           'RULE A  
            sVal = rval
            winPMC.SetPriceModValue("Base Price", rval)
            AddPricingHistory("Base Price", rval, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 78808, sVal, False)
        End If

    End Sub

    ''' <summary>
    ''' Tall units in the 59.375 to 70.375 width band: 3815 for the 5 1/2" or 5 3/8" jamb, 3913 for
    ''' the 6 5/8" or 7 1/4" jamb.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77353(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            Dim rval As Single
            Dim sVal As Single
            rval = 0.0F
            rval = rval + 3815.0F           'RULE A  
            sVal = rval
            winPMC.SetPriceModValue("Base Price", rval)
            AddPricingHistory("Base Price", rval, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 78805, sVal, False)
        End If

        If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            Dim rval As Single
            Dim sVal As Single
            rval = 0.0F
            rval = rval + 3913.0F           'RULE A  
            sVal = rval
            winPMC.SetPriceModValue("Base Price", rval)
            AddPricingHistory("Base Price", rval, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 78806, sVal, False)
        End If

    End Sub

    ''' <summary>
    ''' Height split for widths above 70.375 up to 83.375. A unit 80 wide and 85 high goes to R77355
    ''' rather than R77354.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77345(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV3_FrameHeightValue <= 81.1875F AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            GeneratePriceMods_PB9_R77354(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.DV3_FrameHeightValue > 81.1875F AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            GeneratePriceMods_PB9_R77355(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Sets the base price for widths above 70.375 up to 83.375 and heights up to 81.1875: 2533 for
    ''' the shallower jamb pair, 2631 for the deeper. With the always-run +88 in R77092, these
    ''' become 2621 and 2719.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB9_R77354(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            Dim rval As Single
            Dim sVal As Single
            rval = 0.0F
            rval = rval + 2533.0F           'RULE A  
            sVal = rval
            winPMC.SetPriceModValue("Base Price", rval)
            AddPricingHistory("Base Price", rval, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 79127, sVal, False)
        End If

        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim rval As Single
            Dim sVal As Single
            rval = 0.0F
            rval = rval + 2631.0F           'RULE A  
            sVal = rval
            winPMC.SetPriceModValue("Base Price", rval)
            AddPricingHistory("Base Price", rval, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 79128, sVal, False)
        End If

    End Sub

#End Region

End Class
