' Applies window pricing rules to a per-window PriceModContainer (winPMC). Each rule method tests
' window, grille and hardware properties such as frame height, product type, series, grille
' placement and grille profile. When a test passes, the rule sets, multiplies or adds to named
' price mods and logs the change through AddPricingHistory. Some methods only dispatch: R62975
' branches on product type, R62958 on grille placement, and R64782 on series. Because every rule
' edits the same container in place, call order matters, since multiplying and adding rules read
' whatever value earlier rules left. The IsAllPVCSill custom condition is computed at most once
' per window and cached on winProps.
Imports WeltaRia.PKData
Imports WeltaRia.VSAPKLibrary
Imports WeltaRia.Data

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing


    ''' <summary>
    ''' Multiplies eleven glass and panel price mods by 1.2 for tall frames. The threshold depends
    ''' on the sill: above 81.1875 when the window is not all-PVC-sill, and above 81.5 when it is.
    ''' With a visible height of 81.25, a non-PVC-sill window matches, a PVC-sill window does not,
    ''' and at 82 both match.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB7_R64924(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Both branches also require the frame-height field to be visible, so a hidden height
        ' never triggers the surcharge, whatever its value.
        Dim isMatch As Boolean = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If isMatch Then
            ' The custom condition is evaluated lazily. It is called only when the CFNotSet flag
            ' is still true, and the flag is cleared in the same single-line If, so later rules on
            ' the same winProps reuse the cached CF_IsAllPVCSill.
            If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
            ' The lower threshold applies only to windows that are not all-PVC-sill, so a PVC-sill
            ' window falls through to the stricter test below.
            isMatch = Not winProps.CF_IsAllPVCSill
        End If
        ' Second chance for PVC-sill windows. It is reached both when the height is at or below
        ' 81.1875 and when the first test failed only because of the sill, so the 81.5 check is
        ' made again from scratch.
        If Not isMatch Then
            isMatch = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If isMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
                ' Here the sill condition must be true, the mirror of the first branch, so each
                ' window is judged by exactly one threshold.
                isMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        ' Each block below follows the same pattern. It starts from 0 and adds the factor 1.2,
        ' keeps the factor in finalValue for the history, then replaces the mod with factor times
        ' its current value. A current Grey Glass value of 50 becomes 60.
        If isMatch Then
            Dim prevValue As Single
            prevValue = 0.0F
            prevValue += 1.2F
            Dim finalValue As Single = prevValue
            prevValue = prevValue * winPMC.GetPriceModValue("Grey Glass")
            winPMC.SetPriceModValue("Grey Glass", prevValue)
            ' The history entry records the mod name, the new value, the unit, the operator "x"
            ' and the factor (finalValue). The -1 placeholders and a per-rule number identify the
            ' entry.
            AddPricingHistory("Grey Glass", prevValue, iUnit, -1, -1, -1.0F, "x", 64923, finalValue, False)
            prevValue = 0.0F
            prevValue += 1.2F
            finalValue = prevValue
            prevValue = prevValue * winPMC.GetPriceModValue("Laminated Glass")
            winPMC.SetPriceModValue("Laminated Glass", prevValue)
            ' Every mod is scaled independently, so a mod whose current value is 0 stays 0 after
            ' the multiplication.
            AddPricingHistory("Laminated Glass", prevValue, iUnit, -1, -1, -1.0F, "x", 64925, finalValue, False)
            prevValue = 0.0F
            prevValue += 1.2F
            finalValue = prevValue
            prevValue = prevValue * winPMC.GetPriceModValue("Sandblast Glass")
            winPMC.SetPriceModValue("Sandblast Glass", prevValue)
            AddPricingHistory("Sandblast Glass", prevValue, iUnit, -1, -1, -1.0F, "x", 64926, finalValue, False)
            prevValue = 0.0F
            prevValue += 1.2F
            finalValue = prevValue
            prevValue = prevValue * winPMC.GetPriceModValue("Triple Thermo")
            winPMC.SetPriceModValue("Triple Thermo", prevValue)
            AddPricingHistory("Triple Thermo", prevValue, iUnit, -1, -1, -1.0F, "x", 64927, finalValue, False)
            prevValue = 0.0F
            prevValue += 1.2F
            finalValue = prevValue
            prevValue = prevValue * winPMC.GetPriceModValue("V-Groove Glass")
            winPMC.SetPriceModValue("V-Groove Glass", prevValue)
            AddPricingHistory("V-Groove Glass", prevValue, iUnit, -1, -1, -1.0F, "x", 64928, finalValue, False)
            prevValue = 0.0F
            prevValue += 1.2F
            finalValue = prevValue
            prevValue = prevValue * winPMC.GetPriceModValue("Bronze Glass")
            winPMC.SetPriceModValue("Bronze Glass", prevValue)
            AddPricingHistory("Bronze Glass", prevValue, iUnit, -1, -1, -1.0F, "x", 64929, finalValue, False)
            prevValue = 0.0F
            prevValue += 1.2F
            finalValue = prevValue
            prevValue = prevValue * winPMC.GetPriceModValue("Custom Glass Price")
            winPMC.SetPriceModValue("Custom Glass Price", prevValue)
            AddPricingHistory("Custom Glass Price", prevValue, iUnit, -1, -1, -1.0F, "x", 64930, finalValue, False)
            prevValue = 0.0F
            prevValue += 1.2F
            finalValue = prevValue
            prevValue = prevValue * winPMC.GetPriceModValue("Garden Panel")
            winPMC.SetPriceModValue("Garden Panel", prevValue)
            AddPricingHistory("Garden Panel", prevValue, iUnit, -1, -1, -1.0F, "x", 64931, finalValue, False)
            prevValue = 0.0F
            prevValue += 1.2F
            finalValue = prevValue
            prevValue = prevValue * winPMC.GetPriceModValue("Glue Chip Glass")
            winPMC.SetPriceModValue("Glue Chip Glass", prevValue)
            AddPricingHistory("Glue Chip Glass", prevValue, iUnit, -1, -1, -1.0F, "x", 64932, finalValue, False)
            prevValue = 0.0F
            prevValue += 1.2F
            finalValue = prevValue
            prevValue = prevValue * winPMC.GetPriceModValue("Low E Argon Glass")
            winPMC.SetPriceModValue("Low E Argon Glass", prevValue)
            AddPricingHistory("Low E Argon Glass", prevValue, iUnit, -1, -1, -1.0F, "x", 64934, finalValue, False)
            prevValue = 0.0F
            prevValue += 1.2F
            finalValue = prevValue
            prevValue = prevValue * winPMC.GetPriceModValue("Embossed Garden Panel")
            winPMC.SetPriceModValue("Embossed Garden Panel", prevValue)
            ' This is the last of the eleven scaled mods. No mod outside this list is touched,
            ' even when isMatch is true.
            AddPricingHistory("Embossed Garden Panel", prevValue, iUnit, -1, -1, -1.0F, "x", 64935, finalValue, False)
        End If
    End Sub
    ''' <summary>
    ''' Applies the same 1.2 multiplier to thirteen glass and panel mods. This set adds Prime LowE
    ''' Glass and LowE-Plus Glass to those scaled above. The only test is a visible frame height
    ''' above 81.5, with no sill check, so a window at 81.3 is left unchanged here.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB7_R89634(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The comparison is strict. A height of exactly 81.5 does not match.
        If winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
            Dim prevValue As Single
            prevValue = 0.0F
            prevValue += 1.2F
            Dim finalValue As Single = prevValue
            ' Multiplying reads the mod's current value, so any rule that set these mods earlier
            ' determines the base that gets scaled.
            prevValue = prevValue * winPMC.GetPriceModValue("Grey Glass")
            winPMC.SetPriceModValue("Grey Glass", prevValue)
            AddPricingHistory("Grey Glass", prevValue, iUnit, -1, -1, -1.0F, "x", 89636, finalValue, False)
            prevValue = 0.0F
            prevValue += 1.2F
            finalValue = prevValue
            prevValue = prevValue * winPMC.GetPriceModValue("Laminated Glass")
            winPMC.SetPriceModValue("Laminated Glass", prevValue)
            AddPricingHistory("Laminated Glass", prevValue, iUnit, -1, -1, -1.0F, "x", 89637, finalValue, False)
            prevValue = 0.0F
            prevValue += 1.2F
            finalValue = prevValue
            prevValue = prevValue * winPMC.GetPriceModValue("Sandblast Glass")
            winPMC.SetPriceModValue("Sandblast Glass", prevValue)
            AddPricingHistory("Sandblast Glass", prevValue, iUnit, -1, -1, -1.0F, "x", 89638, finalValue, False)
            prevValue = 0.0F
            prevValue += 1.2F
            finalValue = prevValue
            prevValue = prevValue * winPMC.GetPriceModValue("Triple Thermo")
            winPMC.SetPriceModValue("Triple Thermo", prevValue)
            AddPricingHistory("Triple Thermo", prevValue, iUnit, -1, -1, -1.0F, "x", 89639, finalValue, False)
            prevValue = 0.0F
            prevValue += 1.2F
            finalValue = prevValue
            prevValue = prevValue * winPMC.GetPriceModValue("Prime LowE Glass")
            winPMC.SetPriceModValue("Prime LowE Glass", prevValue)
            ' Prime LowE Glass sits between Triple Thermo and V-Groove in the sequence. Each block
            ' is self-contained, so the order of blocks does not change the results.
            AddPricingHistory("Prime LowE Glass", prevValue, iUnit, -1, -1, -1.0F, "x", 90444, finalValue, False)
            prevValue = 0.0F
            prevValue += 1.2F
            finalValue = prevValue
            prevValue = prevValue * winPMC.GetPriceModValue("V-Groove Glass")
            winPMC.SetPriceModValue("V-Groove Glass", prevValue)
            AddPricingHistory("V-Groove Glass", prevValue, iUnit, -1, -1, -1.0F, "x", 89640, finalValue, False)
            prevValue = 0.0F
            prevValue += 1.2F
            finalValue = prevValue
            prevValue = prevValue * winPMC.GetPriceModValue("Bronze Glass")
            winPMC.SetPriceModValue("Bronze Glass", prevValue)
            AddPricingHistory("Bronze Glass", prevValue, iUnit, -1, -1, -1.0F, "x", 89641, finalValue, False)
            prevValue = 0.0F
            prevValue += 1.2F
            finalValue = prevValue
            prevValue = prevValue * winPMC.GetPriceModValue("Custom Glass Price")
            winPMC.SetPriceModValue("Custom Glass Price", prevValue)
            AddPricingHistory("Custom Glass Price", prevValue, iUnit, -1, -1, -1.0F, "x", 89642, finalValue, False)
            prevValue = 0.0F
            prevValue += 1.2F
            finalValue = prevValue
            prevValue = prevValue * winPMC.GetPriceModValue("Garden Panel")
            winPMC.SetPriceModValue("Garden Panel", prevValue)
            AddPricingHistory("Garden Panel", prevValue, iUnit, -1, -1, -1.0F, "x", 89643, finalValue, False)
            prevValue = 0.0F
            prevValue += 1.2F
            finalValue = prevValue
            prevValue = prevValue * winPMC.GetPriceModValue("Glue Chip Glass")
            winPMC.SetPriceModValue("Glue Chip Glass", prevValue)
            AddPricingHistory("Glue Chip Glass", prevValue, iUnit, -1, -1, -1.0F, "x", 89644, finalValue, False)
            prevValue = 0.0F
            prevValue += 1.2F
            finalValue = prevValue
            prevValue = prevValue * winPMC.GetPriceModValue("Low E Argon Glass")
            winPMC.SetPriceModValue("Low E Argon Glass", prevValue)
            AddPricingHistory("Low E Argon Glass", prevValue, iUnit, -1, -1, -1.0F, "x", 89645, finalValue, False)
            prevValue = 0.0F
            prevValue += 1.2F
            finalValue = prevValue
            prevValue = prevValue * winPMC.GetPriceModValue("LowE-Plus Glass")
            winPMC.SetPriceModValue("LowE-Plus Glass", prevValue)
            ' LowE-Plus Glass is scaled only by this rule, not by the frame-height-and-sill rule
            ' above.
            AddPricingHistory("LowE-Plus Glass", prevValue, iUnit, -1, -1, -1.0F, "x", 90589, finalValue, False)
            prevValue = 0.0F
            prevValue += 1.2F
            finalValue = prevValue
            prevValue = prevValue * winPMC.GetPriceModValue("Embossed Garden Panel")
            winPMC.SetPriceModValue("Embossed Garden Panel", prevValue)
            AddPricingHistory("Embossed Garden Panel", prevValue, iUnit, -1, -1, -1.0F, "x", 89646, finalValue, False)
        End If
    End Sub
    ''' <summary>
    ''' Builds the Exterior Frame Extension price. It first sets a base of 441 for SDL or 588 for
    ''' SH2 and SDH, then adds 98 when the frame-height-and-sill test passes. For example, an SH2
    ''' window with a visible height of 82 and a PVC sill ends at 588 + 98 = 686.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB7_R84356(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.iPType = ProductTypes.SDL Then
            Dim prevValue As Single
            prevValue = 0.0F
            ' The "=" operator marks a plain assignment. Any earlier value of this mod is
            ' discarded, not combined.
            prevValue += 441
            Dim finalValue As Single = prevValue
            winPMC.SetPriceModValue("Exterior Frame Extension", prevValue)
            AddPricingHistory("Exterior Frame Extension", prevValue, iUnit, -1, -1, -1.0F, "=", 84355, finalValue, False)
        End If
        ' SDL and SH2/SDH exclude each other because iPType holds one value, so at most one base
        ' assignment runs.
        If winProps.iPType = ProductTypes.SH2 OrElse winProps.iPType = ProductTypes.SDH Then
            Dim prevValue As Single
            prevValue = 0.0F
            prevValue += 588
            Dim finalValue As Single = prevValue
            winPMC.SetPriceModValue("Exterior Frame Extension", prevValue)
            AddPricingHistory("Exterior Frame Extension", prevValue, iUnit, -1, -1, -1.0F, "=", 84357, finalValue, False)
        End If
        ' This uses the same two-threshold sill logic as R64924. If an earlier rule already
        ' evaluated IsAllPVCSill for this winProps, the cached result is used and CustomCondition
        ' is not called again.
        Dim isMatch As Boolean = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If isMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
            isMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not isMatch Then
            isMatch = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If isMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
                isMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        ' For product types other than SDL, SH2 and SDH, no base is set here. The 98 is then added
        ' to whatever value the container already held for this mod.
        If isMatch Then
            Dim prevValue As Single
            prevValue = 0.0F
            prevValue += 98
            Dim finalValue As Single = prevValue
            ' The addition must follow the base assignment above. Reversing the order would let
            ' the assignment overwrite the 98.
            prevValue = prevValue + winPMC.GetPriceModValue("Exterior Frame Extension")
            winPMC.SetPriceModValue("Exterior Frame Extension", prevValue)
            AddPricingHistory("Exterior Frame Extension", prevValue, iUnit, -1, -1, -1.0F, "+", 84358, finalValue, False)
        End If
    End Sub
    ''' <summary>
    ''' Zeroes hardware price mods. Footlock and D No Keylock are set to 0 on every call, because
    ''' their conditions are constant True. Keylock is zeroed only for one exact combination of
    ''' branding, lock-type and keyed-option answers.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB7_R89075(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If True Then
            Dim prevValue As Single
            prevValue = 0.0F
            ' finalValue equals the assigned 0, so the history shows both the operand and the
            ' result as 0.
            Dim finalValue As Single = prevValue
            winPMC.SetPriceModValue("Footlock", prevValue)
            AddPricingHistory("Footlock", prevValue, iUnit, -1, -1, -1.0F, "=", 89076, finalValue, False)
        End If
        ' All three answers must match these literal strings exactly, including the embedded quote
        ' characters around D in the lock-type answer. Any other combination leaves Keylock at its
        ' existing value.
        If winProps.QV35_UnitType_ProductBrandingAnswer = "Nuance" AndAlso winProps.QV40_Hardware_LockTypeAnswer = "Standard w/ ""D"" Backplate" AndAlso winProps.QV20_Hardware_KeyedOptionAnswer = "No Key Lock" Then
            Dim prevValue As Single
            prevValue = 0.0F
            Dim finalValue As Single = prevValue
            winPMC.SetPriceModValue("Keylock", prevValue)
            AddPricingHistory("Keylock", prevValue, iUnit, -1, -1, -1.0F, "=", 89077, finalValue, False)
        End If
        ' This block runs regardless of the Keylock test above, so D No Keylock is zeroed even
        ' when Keylock is not.
        If True Then
            Dim prevValue As Single
            prevValue = 0.0F
            Dim finalValue As Single = prevValue
            winPMC.SetPriceModValue("D No Keylock", prevValue)
            AddPricingHistory("D No Keylock", prevValue, iUnit, -1, -1, -1.0F, "=", 89078, finalValue, False)
        End If
    End Sub
    ''' <summary>
    ''' Routes grille pricing by product type. The two tests are complementary, so exactly one of
    ''' R62958 and R62959 runs for every window.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB7_R62975(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.iPType <> ProductTypes.SH1 Then
            GeneratePriceMods_PB7_R62958(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.iPType = ProductTypes.SH1 Then
            GeneratePriceMods_PB7_R62959(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Sets Grille Price through the placement-specific rules, then scales it by product type:
    ''' times 2 for SDL, 3 for SH2 and 4 for SDH, rounded upward. For example, a looked-up price of
    ''' 40.25 on an SH2 window becomes 120.75 before rounding.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB7_R62958(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Placement values are tested one by one. Both and Interior share R64791, and a placement
        ' matching none of these cases leaves Grille Price untouched by this step.
        If gaProps.iGAI = GrilleAppInfo.Exterior Then
            GeneratePriceMods_PB7_R64782(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If gaProps.iGAI = GrilleAppInfo.Both OrElse gaProps.iGAI = GrilleAppInfo.Interior Then
            GeneratePriceMods_PB7_R64791(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If gaProps.iGAI = GrilleAppInfo.Internal_Items Then
            GeneratePriceMods_PB7_R64802(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The multipliers come after the placement rules on purpose: they scale the price those
        ' rules just stored. Moving them earlier would scale a stale value that the later
        ' assignment would then overwrite.
        If winProps.iPType = ProductTypes.SDL Then
            Dim prevValue As Single
            prevValue = 0.0F
            prevValue += 2
            Dim finalValue As Single = prevValue
            prevValue = prevValue * winPMC.GetPriceModValue("Grille Price")
            ' Rounding is applied to the product before it is stored, so the history records the
            ' rounded value, while finalValue keeps the raw factor.
            prevValue = Round(prevValue, 1, RoundingDirections.Up)
            winPMC.SetPriceModValue("Grille Price", prevValue)
            AddPricingHistory("Grille Price", prevValue, iUnit, -1, -1, -1.0F, "x", 90672, finalValue, False)
        End If
        ' At most one of the three product-type blocks can match. Other types keep the unscaled
        ' placement price.
        If winProps.iPType = ProductTypes.SH2 Then
            Dim prevValue As Single
            prevValue = 0.0F
            prevValue += 3
            Dim finalValue As Single = prevValue
            prevValue = prevValue * winPMC.GetPriceModValue("Grille Price")
            prevValue = Round(prevValue, 1, RoundingDirections.Up)
            winPMC.SetPriceModValue("Grille Price", prevValue)
            AddPricingHistory("Grille Price", prevValue, iUnit, -1, -1, -1.0F, "x", 90673, finalValue, False)
        End If
        If winProps.iPType = ProductTypes.SDH Then
            Dim prevValue As Single
            prevValue = 0.0F
            prevValue += 4
            Dim finalValue As Single = prevValue
            prevValue = prevValue * winPMC.GetPriceModValue("Grille Price")
            prevValue = Round(prevValue, 1, RoundingDirections.Up)
            winPMC.SetPriceModValue("Grille Price", prevValue)
            AddPricingHistory("Grille Price", prevValue, iUnit, -1, -1, -1.0F, "x", 90674, finalValue, False)
        End If
    End Sub
    ''' <summary>
    ''' Chooses the exterior-grille pricing rule by series. Three groups map to R90657, R90658 and
    ''' R90675, and a series outside all groups leaves Grille Price unchanged.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB7_R64782(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Each series appears in only one group, so no window triggers two of these lookups.
        If winProps.iSeriesID = Series.Series5500 OrElse winProps.iSeriesID = Series.Series5800 OrElse winProps.iSeriesID = Series.SeriesE40000 OrElse winProps.iSeriesID = Series.SeriesE70000 OrElse winProps.iSeriesID = Series.Series5100 Then
            GeneratePriceMods_PB7_R90657(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.iSeriesID = Series.Series6800DH OrElse winProps.iSeriesID = Series.SeriesE81000 OrElse winProps.iSeriesID = Series.SeriesE91000 OrElse winProps.iSeriesID = Series.Series6400 OrElse winProps.iSeriesID = Series.Series6800 Then
            GeneratePriceMods_PB7_R90658(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.iSeriesID = Series.Series4800 Then
            GeneratePriceMods_PB7_R90675(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Prices exterior grilles for the first series group. For each of three grille profiles, it
    ''' applies an exception transform named by option level, computes the glass width, looks that
    ''' width up in a profile-specific dimensional table and assigns the result to Grille Price.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB7_R90657(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The profile checks are separate If blocks, but iGPI holds one value, so at most one
        ' lookup replaces Grille Price. Other profiles leave it as it was.
        If winProps.iGPI = GrilleProfileInfo.PVC_Extruded_2 Then
            Dim prevValue As Double
            ' HandleTransform runs before the width is computed and the lookup is made. It
            ' receives the container, so it can affect the unit the following calculations read.
            Me.ExceptionLogic.HandleTransform("Grille Option Level 2", winPMC)
            ' Glass width is derived from the containing unit's width dimension set, with Down and
            ' 0.01 passed for both rounding steps. A width of 23.4567 is therefore cut to a value
            ' such as 23.45 rather than rounded to nearest.
            prevValue = CalculateOtherPricingVariable(Me, winPMC.ContainingUnit, CType(DimensionSets.Width, WeltaRia.DimensionSets), RoundingDirections.Down, 0.01, RoundingDirections.Down, 0.01, "GlassWidthCalculated")
            Dim retCode45 As WeltaRia.Data.PricingReturnCodes
            ' The lookup uses the width as the varying key, with "0" and 0.0 as the fixed keys,
            ' and is scoped to the current price book. A return code comes back by reference
            ' alongside the price.
            prevValue = Me.DataAccess.LookupPricingDim("2023 PVC Grille Option Georg1inch Border", "0", prevValue, 0.0#, retCode45, m_iPriceBookID)
            Dim finalValue As Double = prevValue
            winPMC.SetPriceModValue("Grille Price", prevValue)
            ' The assignment ("=") overwrites any earlier Grille Price, and the multiplier rules
            ' in R62958 then scale this value.
            AddPricingHistory("Grille Price", prevValue, iUnit, -1, -1, -1.0#, "=", 90645, finalValue, False)
        End If
        If winProps.iGPI = GrilleProfileInfo.PVC_Extruded_1 Then
            Dim prevValue As Double
            Me.ExceptionLogic.HandleTransform("Grille Option Level 1", winPMC)
            prevValue = CalculateOtherPricingVariable(Me, winPMC.ContainingUnit, CType(DimensionSets.Width, WeltaRia.DimensionSets), RoundingDirections.Down, 0.01, RoundingDirections.Down, 0.01, "GlassWidthCalculated")
            Dim retCode55 As WeltaRia.Data.PricingReturnCodes
            prevValue = Me.DataAccess.LookupPricingDim("2023 PVC Grille Option Georg1inch STD", "0", prevValue, 0.0#, retCode55, m_iPriceBookID)
            Dim finalValue As Double = prevValue
            winPMC.SetPriceModValue("Grille Price", prevValue)
            AddPricingHistory("Grille Price", prevValue, iUnit, -1, -1, -1.0#, "=", 90647, finalValue, False)
        End If
        If winProps.iGPI = GrilleProfileInfo.PVC_Extruded_5 Then
            Dim prevValue As Double
            ' The Valencia profile is passed the "Grille Option Level 1" transform, the same as
            ' the STD profile. Only the table name differs.
            Me.ExceptionLogic.HandleTransform("Grille Option Level 1", winPMC)
            prevValue = CalculateOtherPricingVariable(Me, winPMC.ContainingUnit, CType(DimensionSets.Width, WeltaRia.DimensionSets), RoundingDirections.Down, 0.01, RoundingDirections.Down, 0.01, "GlassWidthCalculated")
            Dim retCode65 As WeltaRia.Data.PricingReturnCodes
            prevValue = Me.DataAccess.LookupPricingDim("2023 PVC Grille Option Georg1inch Valencia", "0", prevValue, 0.0#, retCode65, m_iPriceBookID)
            Dim finalValue As Double = prevValue
            winPMC.SetPriceModValue("Grille Price", prevValue)
            AddPricingHistory("Grille Price", prevValue, iUnit, -1, -1, -1.0#, "=", 90648, finalValue, False)
        End If
    End Sub
    ''' <summary>
    ''' Mirrors R90657 for the second series group. It uses the same transform, width calculation
    ''' and assignment steps, but looks up prices in a separate set of tables with WS in their
    ''' names, so the same width can yield a different Grille Price.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB7_R90658(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.iGPI = GrilleProfileInfo.PVC_Extruded_2 Then
            Dim prevValue As Double
            Me.ExceptionLogic.HandleTransform("Grille Option Level 2", winPMC)
            ' The width calculation matches R90657 exactly, so any difference in price between the
            ' two series groups comes only from the table contents.
            prevValue = CalculateOtherPricingVariable(Me, winPMC.ContainingUnit, CType(DimensionSets.Width, WeltaRia.DimensionSets), RoundingDirections.Down, 0.01, RoundingDirections.Down, 0.01, "GlassWidthCalculated")
            Dim retCode85 As WeltaRia.Data.PricingReturnCodes
            ' Changing a table name here affects only the second series group. The first group's
            ' tables are named separately in R90657.
            prevValue = Me.DataAccess.LookupPricingDim("2023 PVC WS Grille Option Georg1in Border", "0", prevValue, 0.0#, retCode85, m_iPriceBookID)
            Dim finalValue As Double = prevValue
            winPMC.SetPriceModValue("Grille Price", prevValue)
            AddPricingHistory("Grille Price", prevValue, iUnit, -1, -1, -1.0#, "=", 90659, finalValue, False)
        End If
        If winProps.iGPI = GrilleProfileInfo.PVC_Extruded_1 Then
            Dim prevValue As Double
            Me.ExceptionLogic.HandleTransform("Grille Option Level 1", winPMC)
            prevValue = CalculateOtherPricingVariable(Me, winPMC.ContainingUnit, CType(DimensionSets.Width, WeltaRia.DimensionSets), RoundingDirections.Down, 0.01, RoundingDirections.Down, 0.01, "GlassWidthCalculated")
            Dim retCode95 As WeltaRia.Data.PricingReturnCodes
            prevValue = Me.DataAccess.LookupPricingDim("2023 PVC WS Grille Option Georg1in STD", "0", prevValue, 0.0#, retCode95, m_iPriceBookID)
            Dim finalValue As Double = prevValue
            winPMC.SetPriceModValue("Grille Price", prevValue)
            AddPricingHistory("Grille Price", prevValue, iUnit, -1, -1, -1.0#, "=", 90660, finalValue, False)
        End If
        ' If none of the three profiles matches, this method changes nothing, and Grille Price
        ' keeps the value it held before R64782 dispatched here.
        If winProps.iGPI = GrilleProfileInfo.PVC_Extruded_5 Then
            Dim prevValue As Double
            Me.ExceptionLogic.HandleTransform("Grille Option Level 1", winPMC)
            prevValue = CalculateOtherPricingVariable(Me, winPMC.ContainingUnit, CType(DimensionSets.Width, WeltaRia.DimensionSets), RoundingDirections.Down, 0.01, RoundingDirections.Down, 0.01, "GlassWidthCalculated")
            Dim retCode105 As WeltaRia.Data.PricingReturnCodes
            prevValue = Me.DataAccess.LookupPricingDim("2023 PVC WS Grille Option Georg1in Valencia", "0", prevValue, 0.0#, retCode105, m_iPriceBookID)
            Dim finalValue As Double = prevValue
            winPMC.SetPriceModValue("Grille Price", prevValue)
            ' The history logs the looked-up price as both the value and finalValue, because no
            ' operand is combined with it.
            AddPricingHistory("Grille Price", prevValue, iUnit, -1, -1, -1.0#, "=", 90661, finalValue, False)
        End If
    End Sub

End Class
