' Builds price modifiers for one window unit by walking a tree of condition checks over the unit's
' answers and dimensions. Each matching rule writes a named value into the shared
' PriceModContainer and logs the write through AddPricingHistory, using the same key that tags its
' If. R84305 and R77039 are not called from within this file. R77039 zeroes the screen price and
' picks a branding branch; the Oreana branch dispatches on iPType, and type 24 narrows by frame
' width, then by frame height, then by base jamb depth to set a single "Base Price". Blocks run
' top to bottom, so a later "=" write replaces an earlier one for the same name, and a rule that
' matches nothing leaves the container untouched.
Imports System.Math
Imports ZALDETIA.Language

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Sets "Interior Frame Extension" from frame height and iPType. The three blocks are
    ''' independent and run in order, so for iPType 24, 25 or 26 a later "=" write replaces any +98
    ''' added by the first block. For example, a height of 90 with iPType 25 first gives the prior
    ''' value plus 98, and then 588 overwrites it.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R84305(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Only a visible height strictly above 81 counts here, so a height of exactly 81 adds
        ' nothing.
        If (winProps.DV3_FrameHeightValue > 81) AndAlso (IsVisible(winProps.D3_FrameHeightFree)) Then     '! key=84302
            Dim dblCost, dblBasePrice As Single
            dblCost = 0

            ' This is an additive rule: the container's current value for the name is read and 98
            ' is added to it, so a prior 50 becomes 148. The history records 98 as the base and
            ' "+" as the operation, while the cost passed is the new total.
            dblCost = 98
            dblBasePrice = dblCost  'Save base price for pricing history 
            'Adds
            dblCost += winPMC.GetPriceModValue("Interior Frame Extension")
            'Sets
            winPMC.SetPriceModValue("Interior Frame Extension", dblCost)

            AddPricingHistory("Interior Frame Extension", dblCost, iUnit, -1, pksNA, -1, "+", 84302, dblBasePrice, False)

        End If


        ' This overwrites the value whatever the height is. Types 25 and 26 share the fixed 588.
        If (winProps.iPType = 25) OrElse (winProps.iPType = 26) Then     '! key=84303
            Dim dblCost, dblBasePrice As Single
            dblCost = 0

            dblCost = 588
            dblBasePrice = dblCost  'Save base price for pricing history 
            'Sets
            winPMC.SetPriceModValue("Interior Frame Extension", dblCost)


            AddPricingHistory("Interior Frame Extension", dblCost, iUnit, -1, pksNA, -1, "=", 84303, dblBasePrice, False)


        End If


        ' Type 24 gets its own fixed value, 441. The overwrite works the same way as for types 25
        ' and 26.
        If (winProps.iPType = 24) Then     '! key=84304
            Dim dblCost, dblBasePrice As Single
            dblCost = 0

            dblCost = 441
            dblBasePrice = dblCost  'Save base price for pricing history 
            'Sets
            winPMC.SetPriceModValue("Interior Frame Extension", dblCost)


            AddPricingHistory("Interior Frame Extension", dblCost, iUnit, -1, pksNA, -1, "=", 84304, dblBasePrice, False)


        End If

    End Sub


    ''' <summary>
    ''' Handles the screen and branding rules. The screen modifier is always reset to 0 first. After
    ''' that, at most one branding branch can run, because a single answer string can equal only one
    ''' of the compared values.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77039(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' The constant True condition makes this block unconditional, and both the cost and the
        ' logged base are 0.
        If (True) Then     '! key=77903
            Dim dblCost, dblBasePrice As Single
            dblCost = 0
            dblBasePrice = dblCost  'Save base price for pricing history 
            'Sets
            winPMC.SetPriceModValue("Screen", dblCost)

            AddPricingHistory("Screen", dblCost, iUnit, -1, pksNA, -1, "=", 77903, dblBasePrice, False)

        End If

        ' The Oreana and Classic branches require the branding question to be visible.
        If (winProps.QV46_UnitType_ProductBrandingAnswer = "Oreana") AndAlso (IsVisible(winProps.Q46_UnitType_ProductBranding)) AndAlso (True) Then     '! key=77904
            GeneratePriceMods_PB9_R77090(wsProps, winProps, gaProps, winPMC, iUnit)


        End If


        If (winProps.QV46_UnitType_ProductBrandingAnswer = "Classic") AndAlso (IsVisible(winProps.Q46_UnitType_ProductBranding)) AndAlso (True) Then     '! key=77905
            GeneratePriceMods_PB9_R77091(wsProps, winProps, gaProps, winPMC, iUnit)


        End If


        ' Unlike the two branches above, this one checks only the answer text and not whether the
        ' question is visible.
        If ((winProps.QV46_UnitType_ProductBrandingAnswer = "Omega") OrElse (winProps.QV46_UnitType_ProductBrandingAnswer = "Nuance")) AndAlso (True) Then     '! key=77906
            GeneratePriceMods_PB9_R77092(wsProps, winProps, gaProps, winPMC, iUnit)


        End If

    End Sub


    ''' <summary>
    ''' Handles the Oreana branch. It first dispatches on iPType: 24 goes to the width tiers, and 25
    ''' and 26 go to their own rules. It then writes the security bar, mortise lock and Low-E glass
    ''' modifiers directly.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77090(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If (winProps.iPType = 24) AndAlso (True) Then     '! key=77277
            GeneratePriceMods_PB9_R77277(wsProps, winProps, gaProps, winPMC, iUnit)


        End If


        If (winProps.iPType = 25) AndAlso (True) Then     '! key=77278
            GeneratePriceMods_PB9_R77278(wsProps, winProps, gaProps, winPMC, iUnit)


        End If


        ' iPType 26 is dispatched only when the height is visible and at most 81.188. Taller
        ' type-26 units reach no rule from here.
        If (winProps.iPType = 26) AndAlso (winProps.DV3_FrameHeightValue <= 81.188F) AndAlso (IsVisible(winProps.D3_FrameHeightFree)) AndAlso (True) Then     '! key=77279
            GeneratePriceMods_PB9_R77279(wsProps, winProps, gaProps, winPMC, iUnit)


        End If


        ' The security bar is always written as 0 on this branch, and 0 is logged as the base.
        If (True) Then     '! key=78087
            Dim dblCost, dblBasePrice As Single
            dblCost = 0
            dblBasePrice = dblCost  'Save base price for pricing history 
            'Sets
            winPMC.SetPriceModValue("Security Bar", dblCost)

            AddPricingHistory("Security Bar", dblCost, iUnit, -1, pksNA, -1, "=", 78087, dblBasePrice, False)

        End If

        ' Lock type, keyed option and branding must all match before "Mortise No Keylock" is set
        ' to 0.
        If (winProps.QV46_UnitType_ProductBrandingAnswer = "Oreana") AndAlso (winProps.QV14_Hardware_LockTypeAnswer = "Mortise One Point") AndAlso (winProps.QV15_Hardware_KeyedOptionAnswer = "No Key Lock") AndAlso (True) Then     '! key=78088
            Dim dblCost, dblBasePrice As Single
            dblCost = 0
            dblBasePrice = dblCost  'Save base price for pricing history 
            'Sets
            winPMC.SetPriceModValue("Mortise No Keylock", dblCost)

            AddPricingHistory("Mortise No Keylock", dblCost, iUnit, -1, pksNA, -1, "=", 78088, dblBasePrice, False)

        End If

        If (winProps.QV46_UnitType_ProductBrandingAnswer = "Oreana") AndAlso (winProps.QV14_Hardware_LockTypeAnswer = "Mortise One Point") AndAlso (winProps.QV15_Hardware_KeyedOptionAnswer = "With Keylock") AndAlso (True) Then     '! key=78089
            Dim dblCost, dblBasePrice As Single
            dblCost = 0

            ' This is a subtractive rule. 147 is taken off the container's current "Mortise With
            ' Keylock" value, so a prior 400 becomes 253. The history keeps 147 as the base with
            ' "-" as the operation.
            dblCost = 147
            dblBasePrice = dblCost  'Save base price for pricing history 
            'Adds
            dblCost = (winPMC.GetPriceModValue("Mortise With Keylock") - dblCost)
            'Sets
            winPMC.SetPriceModValue("Mortise With Keylock", dblCost)


            AddPricingHistory("Mortise With Keylock", dblCost, iUnit, -1, pksNA, -1, "-", 78089, dblBasePrice, False)


        End If

        ' This is the first Low-E glass tier. It needs a visible width in (0, 59.375], a glass
        ' answer containing "Low-E" in any letter case, and an answer other than "V-Groove,
        ' Low-E/Argon". The null-or-empty check comes first, so IndexOf is never reached on a null
        ' answer.
        If (winProps.DV9_FrameWidthValue > 0) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 59.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (Not String.IsNullOrEmpty(winProps.QV2_Glass_GlassTypeAnswer) AndAlso (winProps.QV2_Glass_GlassTypeAnswer.IndexOf("Low-E", StringComparison.InvariantCultureIgnoreCase) >= 0)) AndAlso (IsVisible(winProps.Q2_Glass_GlassType)) AndAlso (winProps.QV2_Glass_GlassTypeAnswer <> "V-Groove, Low-E/Argon") AndAlso (IsVisible(winProps.Q2_Glass_GlassType)) AndAlso (True) Then     '! key=78090
            Dim dblCost, dblBasePrice As Single
            dblCost = 0

            dblCost = 311
            dblBasePrice = dblCost  'Save base price for pricing history 
            'Sets
            winPMC.SetPriceModValue("Low E Argon Glass", dblCost)

            AddPricingHistory("Low E Argon Glass", dblCost, iUnit, -1, pksNA, -1, "=", 78090, dblBasePrice, False)

        End If

        ' This is the second Low-E tier, for widths in (59.375, 70.375], with the same glass
        ' filter and a price of 358. For example, a width of 65 with an answer containing "low-e"
        ' in lower case still matches. Widths above 70.375 match neither tier and leave "Low E
        ' Argon Glass" unset.
        If (winProps.DV9_FrameWidthValue > 59.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 70.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (Not String.IsNullOrEmpty(winProps.QV2_Glass_GlassTypeAnswer) AndAlso (winProps.QV2_Glass_GlassTypeAnswer.IndexOf("Low-E", StringComparison.InvariantCultureIgnoreCase) >= 0)) AndAlso (IsVisible(winProps.Q2_Glass_GlassType)) AndAlso (winProps.QV2_Glass_GlassTypeAnswer <> "V-Groove, Low-E/Argon") AndAlso (IsVisible(winProps.Q2_Glass_GlassType)) AndAlso (True) Then     '! key=78091
            Dim dblCost, dblBasePrice As Single
            dblCost = 0

            dblCost = 358
            dblBasePrice = dblCost  'Save base price for pricing history 
            'Sets
            winPMC.SetPriceModValue("Low E Argon Glass", dblCost)

            AddPricingHistory("Low E Argon Glass", dblCost, iUnit, -1, pksNA, -1, "=", 78091, dblBasePrice, False)

        End If

    End Sub


    ''' <summary>
    ''' Splits iPType 24 into four contiguous frame-width tiers, each with an exclusive lower bound
    ''' and an inclusive upper bound: (0, 59.375], (59.375, 70.375], (70.375, 83.375] and (83.375,
    ''' 94.25]. A width of exactly 70.375 goes to the second tier and 70.4 goes to the third. A
    ''' hidden width, a width of zero or below, or one above 94.25 reaches no tier, and no base
    ''' price is set.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77277(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If (winProps.DV9_FrameWidthValue <= 59.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue > 0) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (True) Then     '! key=77434
            GeneratePriceMods_PB9_R77434(wsProps, winProps, gaProps, winPMC, iUnit)


        End If


        If (winProps.DV9_FrameWidthValue > 59.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 70.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (True) Then     '! key=77435
            GeneratePriceMods_PB9_R77435(wsProps, winProps, gaProps, winPMC, iUnit)


        End If


        If (winProps.DV9_FrameWidthValue <= 83.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue > 70.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (True) Then     '! key=77436
            GeneratePriceMods_PB9_R77436(wsProps, winProps, gaProps, winPMC, iUnit)


        End If


        If (winProps.DV9_FrameWidthValue <= 94.25) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue > 83.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (True) Then     '! key=77437
            GeneratePriceMods_PB9_R77437(wsProps, winProps, gaProps, winPMC, iUnit)


        End If

    End Sub


    ''' <summary>
    ''' Splits the narrowest width tier by frame height. A visible height at or below 81.1875 goes
    ''' to R77463, and one above it goes to R77464. A hidden height reaches neither.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77434(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If (winProps.DV3_FrameHeightValue <= 81.1875) AndAlso (IsVisible(winProps.D3_FrameHeightFree)) AndAlso (True) Then     '! key=77463
            GeneratePriceMods_PB9_R77463(wsProps, winProps, gaProps, winPMC, iUnit)


        End If


        If (winProps.DV3_FrameHeightValue > 81.1875) AndAlso (IsVisible(winProps.D3_FrameHeightFree)) AndAlso (True) Then     '! key=77464
            GeneratePriceMods_PB9_R77464(wsProps, winProps, gaProps, winPMC, iUnit)


        End If

    End Sub


    ''' <summary>
    ''' Sets "Base Price" for a narrow, short unit from its base jamb depth. The two depth groups
    ''' are exclusive, so at most one block writes. Any depth outside the four listed leaves the
    ''' base price unset.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77463(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' The doubled quotes are VB escapes, so the answer must read, for example, 5 1/2 followed
        ' by an inch mark. AndAlso binds tighter than OrElse, but the trailing True makes this
        ' test simply either depth matching.
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") AndAlso (True) Then     '! key=78848
            Dim dblCost, dblBasePrice As Single
            dblCost = 0

            dblCost = 2100
            dblBasePrice = dblCost  'Save base price for pricing history 
            'Sets
            winPMC.SetPriceModValue("Base Price", dblCost)

            AddPricingHistory("Base Price", dblCost, iUnit, -1, pksNA, -1, "=", 78848, dblBasePrice, False)

        End If

        ' The deeper jambs, 6 5/8 and 7 1/4, cost 2183, which is 83 more than the shallower group.
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") AndAlso (True) Then     '! key=78849
            Dim dblCost, dblBasePrice As Single
            dblCost = 0

            dblCost = 2183
            dblBasePrice = dblCost  'Save base price for pricing history 
            'Sets
            winPMC.SetPriceModValue("Base Price", dblCost)

            AddPricingHistory("Base Price", dblCost, iUnit, -1, pksNA, -1, "=", 78849, dblBasePrice, False)

        End If

    End Sub


    ''' <summary>
    ''' This is the taller counterpart of R77463, with the same depth groups. It sets 3675 for 5 1/2
    ''' or 5 3/8 and 3773 for 6 5/8 or 7 1/4. For example, a width of 50, a height of 84 and a depth
    ''' of 7 1/4 give 3773.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77464(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") AndAlso (True) Then     '! key=78850
            Dim dblCost, dblBasePrice As Single
            dblCost = 0

            dblCost = 3675
            dblBasePrice = dblCost  'Save base price for pricing history 
            'Sets
            winPMC.SetPriceModValue("Base Price", dblCost)

            AddPricingHistory("Base Price", dblCost, iUnit, -1, pksNA, -1, "=", 78850, dblBasePrice, False)

        End If

        If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") AndAlso (True) Then     '! key=78851
            Dim dblCost, dblBasePrice As Single
            dblCost = 0

            dblCost = 3773
            dblBasePrice = dblCost  'Save base price for pricing history 
            'Sets
            winPMC.SetPriceModValue("Base Price", dblCost)

            AddPricingHistory("Base Price", dblCost, iUnit, -1, pksNA, -1, "=", 78851, dblBasePrice, False)

        End If

    End Sub


    ''' <summary>
    ''' Splits the second width tier at the same 81.1875 height used by the first tier. Short units
    ''' go to R77465 and tall ones go to R77466.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77435(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If (winProps.DV3_FrameHeightValue <= 81.1875) AndAlso (IsVisible(winProps.D3_FrameHeightFree)) AndAlso (True) Then     '! key=77534
            GeneratePriceMods_PB9_R77465(wsProps, winProps, gaProps, winPMC, iUnit)


        End If


        If (winProps.DV3_FrameHeightValue > 81.1875) AndAlso (IsVisible(winProps.D3_FrameHeightFree)) AndAlso (True) Then     '! key=77535
            GeneratePriceMods_PB9_R77466(wsProps, winProps, gaProps, winPMC, iUnit)


        End If

    End Sub


    ''' <summary>
    ''' For a width in (59.375, 70.375] and a height up to 81.1875, the base price is 2252 or 2340,
    ''' depending on the depth group.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77465(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") AndAlso (True) Then     '! key=78852
            Dim dblCost, dblBasePrice As Single
            dblCost = 0

            dblCost = 2252
            dblBasePrice = dblCost  'Save base price for pricing history 
            'Sets
            winPMC.SetPriceModValue("Base Price", dblCost)

            AddPricingHistory("Base Price", dblCost, iUnit, -1, pksNA, -1, "=", 78852, dblBasePrice, False)

        End If

        If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") AndAlso (True) Then     '! key=78853
            Dim dblCost, dblBasePrice As Single
            dblCost = 0

            dblCost = 2340
            dblBasePrice = dblCost  'Save base price for pricing history 
            'Sets
            winPMC.SetPriceModValue("Base Price", dblCost)

            AddPricingHistory("Base Price", dblCost, iUnit, -1, pksNA, -1, "=", 78853, dblBasePrice, False)

        End If

    End Sub


    ''' <summary>
    ''' For the same width tier with a height above 81.1875, the base price is 3969 or 4067. For
    ''' example, a width of 65, a height of 90 and a depth of 5 3/8 give 3969.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77466(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") AndAlso (True) Then     '! key=78854
            Dim dblCost, dblBasePrice As Single
            dblCost = 0

            dblCost = 3969
            dblBasePrice = dblCost  'Save base price for pricing history 
            'Sets
            winPMC.SetPriceModValue("Base Price", dblCost)

            AddPricingHistory("Base Price", dblCost, iUnit, -1, pksNA, -1, "=", 78854, dblBasePrice, False)

        End If

        If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") AndAlso (True) Then     '! key=78855
            Dim dblCost, dblBasePrice As Single
            dblCost = 0

            dblCost = 4067
            dblBasePrice = dblCost  'Save base price for pricing history 
            'Sets
            winPMC.SetPriceModValue("Base Price", dblCost)

            AddPricingHistory("Base Price", dblCost, iUnit, -1, pksNA, -1, "=", 78855, dblBasePrice, False)

        End If

    End Sub


    ''' <summary>
    ''' The third width tier has no height split into separate methods. Both blocks require a
    ''' visible height of at most 81.188, so a taller unit in this tier gets no base price from this
    ''' path.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77436(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Because AndAlso binds tighter than OrElse, this reads as (height, visible, 5 3/8) OrElse
        ' (height, visible, 5 1/2), with the height test repeated for each depth. A match sets
        ' 2688.
        If (winProps.DV3_FrameHeightValue <= 81.188F) AndAlso (IsVisible(winProps.D3_FrameHeightFree)) AndAlso (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") AndAlso (True) OrElse (winProps.DV3_FrameHeightValue <= 81.188F) AndAlso (IsVisible(winProps.D3_FrameHeightFree)) AndAlso (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") AndAlso (True) Then     '! key=78846
            Dim dblCost, dblBasePrice As Single
            dblCost = 0

            dblCost = 2688
            dblBasePrice = dblCost  'Save base price for pricing history 
            'Sets
            winPMC.SetPriceModValue("Base Price", dblCost)

            AddPricingHistory("Base Price", dblCost, iUnit, -1, pksNA, -1, "=", 78846, dblBasePrice, False)

        End If


        ' This uses the same shape for 6 5/8 or 7 1/4 and sets 2786. For example, a width of 80, a
        ' height of 70 and a depth of 6 5/8 give 2786.
        If (winProps.DV3_FrameHeightValue <= 81.188F) AndAlso (IsVisible(winProps.D3_FrameHeightFree)) AndAlso (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") AndAlso (True) OrElse (winProps.DV3_FrameHeightValue <= 81.188F) AndAlso (IsVisible(winProps.D3_FrameHeightFree)) AndAlso (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") AndAlso (True) Then     '! key=78847
            Dim dblCost, dblBasePrice As Single
            dblCost = 0

            dblCost = 2786
            dblBasePrice = dblCost  'Save base price for pricing history 
            'Sets
            winPMC.SetPriceModValue("Base Price", dblCost)

            AddPricingHistory("Base Price", dblCost, iUnit, -1, pksNA, -1, "=", 78847, dblBasePrice, False)

        End If

    End Sub


    ''' <summary>
    ''' Splits the widest tier, (83.375, 94.25], at a height of 81.1875. Short units go to R77782
    ''' and tall ones go to R77783.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77437(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If (winProps.DV3_FrameHeightValue <= 81.1875) AndAlso (IsVisible(winProps.D3_FrameHeightFree)) AndAlso (True) Then     '! key=77782
            GeneratePriceMods_PB9_R77782(wsProps, winProps, gaProps, winPMC, iUnit)


        End If


        If (winProps.DV3_FrameHeightValue > 81.1875) AndAlso (IsVisible(winProps.D3_FrameHeightFree)) AndAlso (True) Then     '! key=77783
            GeneratePriceMods_PB9_R77783(wsProps, winProps, gaProps, winPMC, iUnit)


        End If

    End Sub


    ''' <summary>
    ''' For the widest, short units, the base price is 3516 or 3614, depending on the depth group.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77782(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") AndAlso (True) Then     '! key=78858
            Dim dblCost, dblBasePrice As Single
            dblCost = 0

            dblCost = 3516
            dblBasePrice = dblCost  'Save base price for pricing history 
            'Sets
            winPMC.SetPriceModValue("Base Price", dblCost)

            AddPricingHistory("Base Price", dblCost, iUnit, -1, pksNA, -1, "=", 78858, dblBasePrice, False)

        End If

        If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") AndAlso (True) Then     '! key=78859
            Dim dblCost, dblBasePrice As Single
            dblCost = 0

            dblCost = 3614
            dblBasePrice = dblCost  'Save base price for pricing history 
            'Sets
            winPMC.SetPriceModValue("Base Price", dblCost)

            AddPricingHistory("Base Price", dblCost, iUnit, -1, pksNA, -1, "=", 78859, dblBasePrice, False)

        End If

    End Sub


    ''' <summary>
    ''' For the widest, tall units, the base price is 5292 or 5400. For example, a width of 90, a
    ''' height of 85 and a depth of 6 5/8 give 5400, the highest base price in this file.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77783(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") AndAlso (True) Then     '! key=78856
            Dim dblCost, dblBasePrice As Single
            dblCost = 0

            dblCost = 5292
            dblBasePrice = dblCost  'Save base price for pricing history 
            'Sets
            winPMC.SetPriceModValue("Base Price", dblCost)

            AddPricingHistory("Base Price", dblCost, iUnit, -1, pksNA, -1, "=", 78856, dblBasePrice, False)

        End If

        If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") AndAlso (True) Then     '! key=78857
            Dim dblCost, dblBasePrice As Single
            dblCost = 0

            dblCost = 5400
            dblBasePrice = dblCost  'Save base price for pricing history 
            'Sets
            winPMC.SetPriceModValue("Base Price", dblCost)

            AddPricingHistory("Base Price", dblCost, iUnit, -1, pksNA, -1, "=", 78857, dblBasePrice, False)

        End If

    End Sub


End Class
