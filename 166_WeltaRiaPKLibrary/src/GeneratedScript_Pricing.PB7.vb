' Computes per-unit price modifications for price book 7 and chooses a price book number for the
' current order. Each GeneratePriceMods routine reads answered options from a WindowInfo_PB7 and
' writes named values into the unit's PriceModContainer through SetPriceModValue. Every write is
' also logged through AddPricingHistory with the unit index, an operator string and a numeric tag.
' Routines chain: some call others when a condition holds. Later writes to the same named mod
' replace earlier ones, so call order decides the final value. Client conditions are evaluated
' through CustomCondition and cached on winProps behind CFNotSet flags, and ChoosePriceBook_PB8
' looks only at the first window in m_Common.
Imports WeltaRia
Imports WeltaRia.UserProfiles
Imports WeltaRia.Data
Imports WeltaRia.Attributes
Imports WeltaRia.SystemMessaging
Imports WeltaRia.BuiltInEnums
Imports WeltaRia.Primitives

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "PriceModGeneration"

    ' PriceMods from triggers
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB7_R62926(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'R62520 - Price grilles for Fibreglass doors.
        If gaProps.iGAI <> 10 AndAlso gaProps.iGAI <> 0 _
        AndAlso (winProps.iGPI <> 0 AndAlso winProps.iGPI <> 100) Then
            ' Grilles are priced only when the grille application index is neither 0 nor 10 and
            ' the window's iGPI is neither 0 nor 100. R63266 then writes the Grille Price mod into
            ' the same container before the brickmould and glass checks below run.
            GeneratePriceMods_PB7_R63266(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        'R62926 - If brickmould is selected price it at 999998
        If winProps.QV12_Frame_BrickmouldorNailFinAnswer <> "None" AndAlso _
            WeltaRia.PKLibrary.NonCS_Pricing.IsVisible(winProps.Q12_Frame_BrickmouldorNailFin) AndAlso _
            winProps.QV12_Frame_BrickmouldorNailFinAnswer <> "Unanswered" AndAlso _
            WeltaRia.PKLibrary.NonCS_Pricing.IsVisible(winProps.Q12_Frame_BrickmouldorNailFin) Then

            ' The flat value is built by adding to zero and is recorded both as the mod and as the
            ' history input. "PVC Brickmould, Ext Sill 1 1/4"" is neither "None" nor "Unanswered",
            ' so when that answer is chosen this block and the one below both run. The later width
            ' lookup then replaces this Brickmould value.
            Dim decPrice As Single = 0
            decPrice += 999998
            Dim fInput As Single = decPrice
            winPMC.SetPriceModValue("Brickmould", decPrice)
            ' Logged with the "=" operator string because the mod is assigned directly rather than
            ' scaled; each rule in this class passes its own numeric tag.
            AddPricingHistory("Brickmould", decPrice, iUnit, -1, -1, -1, "=", 64265, fInput, False)
        End If
        'R65685 - Custom door glass types are priced at 999998
        If winProps.QV65_DoorPanel_StandardGlazingTypeAnswer = "Custom Door Glass" AndAlso _
            WeltaRia.PKLibrary.NonCS_Pricing.IsVisible(winProps.Q65_DoorPanel_StandardGlazingType) _
            OrElse winProps.QV65_DoorPanel_StandardGlazingTypeAnswer = "Niagara" AndAlso _
            WeltaRia.PKLibrary.NonCS_Pricing.IsVisible(winProps.Q65_DoorPanel_StandardGlazingType) _
            OrElse winProps.QV65_DoorPanel_StandardGlazingTypeAnswer = "Chinchilla" AndAlso _
            WeltaRia.PKLibrary.NonCS_Pricing.IsVisible(winProps.Q65_DoorPanel_StandardGlazingType) Then

            ' AndAlso binds tighter than OrElse, so each of the three glass answers is paired with
            ' its own visibility check. Any one matching answer on a visible question is enough to
            ' set the Custom Glass Price mod.
            Dim decPrice As Single = 0
            decPrice += 999998
            Dim fInput As Single = decPrice
            winPMC.SetPriceModValue("Custom Glass Price", decPrice)
            AddPricingHistory("Custom Glass Price", decPrice, iUnit, -1, -1, -1, "=", 64266, fInput, False)
        End If
        'R65687 - PVC Brickmould, Ext Sill 1 1/4" on a shaped transom is priced by the unit width
        If winProps.QV12_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould, Ext Sill 1 1/4""" AndAlso WeltaRia.PKLibrary.NonCS_Pricing.IsVisible(winProps.Q12_Frame_BrickmouldorNailFin) Then

            ' The unit width goes into LookupPricingDim as the dimension, and decPrice is then
            ' replaced by the looked-up price. As a result, fInput records that price rather than
            ' the width. The lookup uses the current price book through m_iPriceBookID.
            Dim decPrice As Single = winPMC.ContainingUnit.Width
            Dim returnCode As PricingReturnCodes
            decPrice = DataAccess.LookupPricingDim("Transom Shaped - Brickmould", "0", decPrice, 0, returnCode, m_iPriceBookID)
            Dim fInput As Single = decPrice
            winPMC.SetPriceModValue("Brickmould", decPrice)
            AddPricingHistory("Brickmould", decPrice, iUnit, -1, -1, -1, "=", 64267, fInput, False)
        End If

    End Sub

    ' PriceMods from triggers
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB7_R63266(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'R63266 - Price Grilles
        If True Then
            ' Grille Price is first set to the flat value and logged, then overwritten by the
            ' custom shaped-transom grille price. Both writes appear in the history, and only the
            ' second remains in the container.
            Dim decPrice As Single = 0
            decPrice += 999998
            Dim preMultiplicationPrice As Single = decPrice
            winPMC.SetPriceModValue("Grille Price", decPrice)
            AddPricingHistory("Grille Price", decPrice, iUnit, -1, -1, -1, "=", 64294, preMultiplicationPrice, False)
            ' The container and the current price book are handed to the custom routine, which
            ' supplies the base grille amount before scaling.
            decPrice = CustomValue("GetShapedTransomGrillePrice", New CustomPricingValueParam(winPMC, m_iPriceBookID))
            ' Worked example: a custom value of 12.5 becomes 42.0 after the 3.36 factor, and
            ' rounding to zero decimals stores 42. The history entry keeps the unrounded product
            ' as its input.
            decPrice *= 3.36F
            preMultiplicationPrice = decPrice  'pre-rounding price for price history table
            decPrice = Round(decPrice, 0, RoundingDirections.RoundToNearest)
            winPMC.SetPriceModValue("Grille Price", decPrice)
            AddPricingHistory("Grille Price", decPrice, iUnit, -1, -1, -1, "=", 64295, preMultiplicationPrice, False)
        End If

    End Sub

    ' PriceMods from triggers
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB7_R74303(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'R64307 - Resell Price mod for Parts and Services
        If winProps.iPType = ProductTypes.Parts Then
            ' Only parts products get a resell-based Part Price from the custom routine; other
            ' product types leave Part Price untouched here.
            Dim fResell As Single = CustomValue("GetTrackpointPartResellValue", New CustomPricingValueParam(winPMC, m_iPriceBookID))
            Dim fInput As Single = fResell
            winPMC.SetPriceModValue("Part Price", fResell)
            AddPricingHistory("Part Price", fResell, iUnit, -1, -1, -1, "=", 74299, fInput, False)
        End If

        '--------------
        ' Part Price set to 0.00 for warranty and gratuity parts
        '--------------

        If winProps.QV73_Parts_PartReasonAnswer = "Waranty" AndAlso WeltaRia.PKLibrary.NonCS_Pricing.IsVisible(winProps.Q73_Parts_PartReason) _
            OrElse winProps.QV73_Parts_PartReasonAnswer = "Gratuity" AndAlso WeltaRia.PKLibrary.NonCS_Pricing.IsVisible(winProps.Q73_Parts_PartReason) Then
            ' This check runs after the resell assignment, so a visible "Waranty" or "Gratuity"
            ' reason overrides the resell value with zero. The answers are compared by plain
            ' string equality, so they must match these literals exactly.
            Dim decPrice As Single = 0D
            Dim fInput As Single = decPrice
            winPMC.SetPriceModValue("Part Price", decPrice)
            AddPricingHistory("Part Price", decPrice, iUnit, -1, -1, -1, "=", 74304, fInput, False)
        End If

        '--------------
        ' Base Price set to 0.00
        '--------------

        'R74303 - Resell Price mod for Parts and Services
        If True Then
            ' Base Price is zeroed for every unit that reaches this routine, whatever its product
            ' type or part reason.
            Dim decPrice As Single = 0D
            Dim fInput As Single = decPrice
            winPMC.SetPriceModValue("Base Price", decPrice)
            AddPricingHistory("Base Price", decPrice, iUnit, -1, -1, -1, "=", 75473, fInput, False)
        End If

    End Sub

    ' PriceMods from triggers
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB7_R88728(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Each CustomCondition result is cached on winProps behind a CFNotSet flag. The first call
        ' evaluates it and clears the flag; later calls with the same winProps read the stored
        ' Boolean without calling CustomCondition again.
        If winProps.CFNotSet_IsClientGroupVERD Then
            winProps.CF_IsClientGroupVERD = CustomCondition("IsClientGroupVERD", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_IsClientGroupVERD = False
        End If
        ' The VERD group alone decides whether the first promo routine, R88720, runs; it runs
        ' before either client-specific routine below.
        Dim bApply As Boolean = winProps.CF_IsClientGroupVERD
        If bApply Then
            GeneratePriceMods_PB7_R88720(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' The next four conditions form an OR chain built from Not bApply guards. MATERIO is
        ' checked first, and N1285, R1521 and V1045 are each evaluated only if every earlier one
        ' was False. A True result therefore skips the later custom conditions and leaves their
        ' flags set.
        If winProps.CFNotSet_IsClientGroupMATERIO Then
            winProps.CF_IsClientGroupMATERIO = CustomCondition("IsClientGroupMATERIO", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_IsClientGroupMATERIO = False
        End If
        bApply = winProps.CF_IsClientGroupMATERIO
        If Not bApply Then
            If winProps.CFNotSet_IsClientGroupN1285 Then
                winProps.CF_IsClientGroupN1285 = CustomCondition("IsClientGroupN1285", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsClientGroupN1285 = False
            End If
            bApply = winProps.CF_IsClientGroupN1285
        End If
        If Not bApply Then
            If winProps.CFNotSet_IsClientIDR1521 Then
                winProps.CF_IsClientIDR1521 = CustomCondition("IsClientIDR1521", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsClientIDR1521 = False
            End If
            bApply = winProps.CF_IsClientIDR1521
        End If
        If Not bApply Then
            If winProps.CFNotSet_IsClientIDV1045 Then
                winProps.CF_IsClientIDV1045 = CustomCondition("IsClientIDV1045", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsClientIDV1045 = False
            End If
            bApply = winProps.CF_IsClientIDV1045
        End If
        ' bApply is True here if any condition in the chain was True; in that case R90461 applies
        ' its client-specific promo.
        If bApply Then
            GeneratePriceMods_PB7_R90461(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' A second, independent OR chain over S9101, B9679 and I4400 decides R90596. R88720,
        ' R90461 and R90596 can all run for one unit. Each later routine scales the Black Promo
        ' left by the earlier one unless its own paint match reloads it first.
        If winProps.CFNotSet_IsClientIDS9101 Then
            winProps.CF_IsClientIDS9101 = CustomCondition("IsClientIDS9101", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_IsClientIDS9101 = False
        End If
        bApply = winProps.CF_IsClientIDS9101
        If Not bApply Then
            If winProps.CFNotSet_IsClientIDB9679 Then
                winProps.CF_IsClientIDB9679 = CustomCondition("IsClientIDB9679", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsClientIDB9679 = False
            End If
            bApply = winProps.CF_IsClientIDB9679
        End If
        If Not bApply Then
            If winProps.CFNotSet_IsClientIDI4400 Then
                winProps.CF_IsClientIDI4400 = CustomCondition("IsClientIDI4400", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsClientIDI4400 = False
            End If
            bApply = winProps.CF_IsClientIDI4400
        End If
        If bApply Then
            GeneratePriceMods_PB7_R90596(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ' PriceMods from triggers
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB7_R88720(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'R88441 - Black Promo
        If winProps.QV48_ColorFinish_PaintAnswer = "Exterior" AndAlso winProps.QV50_ColorFinish_ExteriorColorAnswer = "A-23 gentek black" AndAlso WeltaRia.PKLibrary.NonCS_Pricing.IsVisible(winProps.Q50_ColorFinish_ExteriorColor) _
            OrElse winProps.QV48_ColorFinish_PaintAnswer = "Interior" AndAlso winProps.QV49_ColorFinish_InteriorColorAnswer = "A-23 gentek black" AndAlso WeltaRia.PKLibrary.NonCS_Pricing.IsVisible(winProps.Q49_ColorFinish_InteriorColor) Then
            'R126218 - Quantity beside Black Finish option
            GeneratePriceMods_PB7_R88721(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' The both-sides paint answer loads Black Promo from the two-sided paint mod instead of
        ' the one-sided one. The paint answer cannot equal both strings at once, so at most one of
        ' the two loaders runs.
        If winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso winProps.QV52_ColorFinish_PaintColorAnswer = "A-23 gentek black" AndAlso WeltaRia.PKLibrary.NonCS_Pricing.IsVisible(winProps.Q52_ColorFinish_PaintColor) Then
            'R126219 - Quantity beside Black Finish option (Both Sides)
            GeneratePriceMods_PB7_R88723(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' Series 5 and 21 do not overlap series 4 and 22, so at most one of the two scaling blocks
        ' runs. Example: with Black Promo at 200, 0.15 × 200 = 30, rounded to one decimal gives
        ' 30.0. If neither paint loader ran, the multiplication acts on whatever Black Promo
        ' already holds.
        If winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 21 Then
            'R125976 - Marginal Sliding Doors
            Dim decPrice As Single = 0D
            decPrice += 0.15F
            Dim fInput As Single = decPrice
            decPrice *= winPMC.GetPriceModValue("Black Promo")
            decPrice = Round(decPrice, 1, RoundingDirections.RoundToNearest)
            winPMC.SetPriceModValue("Black Promo", decPrice)
            AddPricingHistory("Black Promo", decPrice, iUnit, -1, -1, -1, "x", 88724, fInput, False)
        End If

        ' Same 0.15 factor as the block above, logged under a different numeric tag so the two
        ' series groups are distinguishable in history.
        If winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 22 Then
            'R125976 - Marginal Sliding Doors
            Dim decPrice As Single = 0D
            decPrice += 0.15F
            Dim fInput As Single = decPrice
            decPrice *= winPMC.GetPriceModValue("Black Promo")
            decPrice = Round(decPrice, 1, RoundingDirections.RoundToNearest)
            winPMC.SetPriceModValue("Black Promo", decPrice)
            AddPricingHistory("Black Promo", decPrice, iUnit, -1, -1, -1, "x", 88725, fInput, False)
        End If

        'R125977 - No Marginal Charge
        If True Then
            ' The multiply by -1 always runs last and turns the promo into a negative amount. The
            ' 30.0 from the example above becomes -30.0, and an unscaled 200 from a paint loader
            ' becomes -200. The "x" operator string with input -1 records a scaling rather than an
            ' assignment.
            Dim decPrice As Single = 0D
            decPrice += -1
            Dim fInput As Single = decPrice
            decPrice *= winPMC.GetPriceModValue("Black Promo")
            decPrice = Round(decPrice, 1, RoundingDirections.RoundToNearest)
            winPMC.SetPriceModValue("Black Promo", decPrice)
            AddPricingHistory("Black Promo", decPrice, iUnit, -1, -1, -1, "x", 88726, fInput, False)
        End If

    End Sub

    ''' <summary>
    ''' Copies the one-sided paint mod into Black Promo so the caller's scaling steps start from the
    ''' paint charge. If Paint - 1 Side holds zero, every later multiplication also yields zero.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB7_R88721(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If True Then
            Dim decPrice As Single = winPMC.GetPriceModValue("Paint - 1 Side")
            Dim fPrice As Single = decPrice
            winPMC.SetPriceModValue("Black Promo", decPrice)
            AddPricingHistory("Black Promo", decPrice, iUnit, -1, -1, -1, "=", 88719, fPrice, False)
        End If
    End Sub

    ''' <summary>
    ''' Copies the two-sided paint mod into Black Promo under its own history tag; otherwise it
    ''' works like R88721.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB7_R88723(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If True Then
            Dim decPrice As Single = winPMC.GetPriceModValue("Paint - 2 Sides")
            Dim fPrice As Single = decPrice
            winPMC.SetPriceModValue("Black Promo", decPrice)
            AddPricingHistory("Black Promo", decPrice, iUnit, -1, -1, -1, "=", 88722, fPrice, False)
        End If
    End Sub

    ' PriceMods from triggers
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB7_R90461(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'R90205 - Client Specific Black Promo
        If winProps.QV48_ColorFinish_PaintAnswer = "Exterior" AndAlso winProps.QV50_ColorFinish_ExteriorColorAnswer = "A-23 gentek black" AndAlso WeltaRia.PKLibrary.NonCS_Pricing.IsVisible(winProps.Q50_ColorFinish_ExteriorColor) _
            OrElse winProps.QV48_ColorFinish_PaintAnswer = "Interior" AndAlso winProps.QV49_ColorFinish_InteriorColorAnswer = "A-23 gentek black" AndAlso WeltaRia.PKLibrary.NonCS_Pricing.IsVisible(winProps.Q49_ColorFinish_InteriorColor) Then
            ' Loads Black Promo from the paint charge the same way R88720 does, but through its
            ' own copy routines with separate history tags.
            GeneratePriceMods_PB7_R90462(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso winProps.QV52_ColorFinish_PaintColorAnswer = "A-23 gentek black" AndAlso WeltaRia.PKLibrary.NonCS_Pricing.IsVisible(winProps.Q52_ColorFinish_PaintColor) Then
            GeneratePriceMods_PB7_R90464(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        'R90207 - Client Specific Marginal Sliding Doors
        If winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 21 Then
            ' The factor here is 0.1 instead of 0.15. With Black Promo at 155, 0.1 × 155 = 15.5,
            ' which becomes -15.5 after the sign flip below.
            Dim decPrice As Single = 0D
            decPrice += 0.1F
            Dim fInput As Single = decPrice
            decPrice *= winPMC.GetPriceModValue("Black Promo")
            decPrice = Round(decPrice, 1, RoundingDirections.RoundToNearest)
            winPMC.SetPriceModValue("Black Promo", decPrice)
            AddPricingHistory("Black Promo", decPrice, iUnit, -1, -1, -1, "x", 90466, fInput, False)
        End If

        If winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 22 Then
            Dim decPrice As Single = 0D
            decPrice += 0.1F
            Dim fInput As Single = decPrice
            decPrice *= winPMC.GetPriceModValue("Black Promo")
            decPrice = Round(decPrice, 1, RoundingDirections.RoundToNearest)
            winPMC.SetPriceModValue("Black Promo", decPrice)
            AddPricingHistory("Black Promo", decPrice, iUnit, -1, -1, -1, "x", 90467, fInput, False)
        End If

        ' The sign flip runs unconditionally and last, as in R88720.
        If True Then
            Dim decPrice As Single = 0D
            decPrice += -1
            Dim fInput As Single = decPrice
            decPrice *= winPMC.GetPriceModValue("Black Promo")
            decPrice = Round(decPrice, 1, RoundingDirections.RoundToNearest)
            winPMC.SetPriceModValue("Black Promo", decPrice)
            AddPricingHistory("Black Promo", decPrice, iUnit, -1, -1, -1, "x", 90468, fInput, False)
        End If

    End Sub

    ''' <summary>
    ''' One-sided paint copy used by R90461, logged with its own tag.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB7_R90462(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If True Then
            Dim decPrice As Single = winPMC.GetPriceModValue("Paint - 1 Side")
            Dim fPrice As Single = decPrice
            winPMC.SetPriceModValue("Black Promo", decPrice)
            AddPricingHistory("Black Promo", decPrice, iUnit, -1, -1, -1, "=", 90463, fPrice, False)
        End If
    End Sub

    ''' <summary>
    ''' Two-sided paint copy used by R90461, logged with its own tag.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB7_R90464(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If True Then
            Dim decPrice As Single = winPMC.GetPriceModValue("Paint - 2 Sides")
            Dim fPrice As Single = decPrice
            winPMC.SetPriceModValue("Black Promo", decPrice)
            AddPricingHistory("Black Promo", decPrice, iUnit, -1, -1, -1, "=", 90465, fPrice, False)
        End If
    End Sub

    ' PriceMods from triggers
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB7_R90596(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'R90205 - Client Specific Black Promo
        If winProps.QV48_ColorFinish_PaintAnswer = "Exterior" AndAlso winProps.QV50_ColorFinish_ExteriorColorAnswer = "A-23 gentek black" AndAlso WeltaRia.PKLibrary.NonCS_Pricing.IsVisible(winProps.Q50_ColorFinish_ExteriorColor) _
            OrElse winProps.QV48_ColorFinish_PaintAnswer = "Interior" AndAlso winProps.QV49_ColorFinish_InteriorColorAnswer = "A-23 gentek black" AndAlso WeltaRia.PKLibrary.NonCS_Pricing.IsVisible(winProps.Q49_ColorFinish_InteriorColor) Then
            ' Same black-finish detection as R88720 and R90461; only the loader routines, the
            ' history tags and the scaling factor differ.
            GeneratePriceMods_PB7_R90597(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso winProps.QV52_ColorFinish_PaintColorAnswer = "A-23 gentek black" AndAlso WeltaRia.PKLibrary.NonCS_Pricing.IsVisible(winProps.Q52_ColorFinish_PaintColor) Then
            GeneratePriceMods_PB7_R90599(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        'R90468 - Client Specific Marginal Sliding Doors
        If winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 21 Then
            ' Factor 0.08: with Black Promo at 250, 0.08 × 250 = 20.0, which becomes -20.0 after
            ' the final step.
            Dim decPrice As Single = 0D
            decPrice += 0.08F
            Dim fInput As Single = decPrice
            decPrice *= winPMC.GetPriceModValue("Black Promo")
            decPrice = Round(decPrice, 1, RoundingDirections.RoundToNearest)
            winPMC.SetPriceModValue("Black Promo", decPrice)
            AddPricingHistory("Black Promo", decPrice, iUnit, -1, -1, -1, "x", 90601, fInput, False)
        End If

        If winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 22 Then
            Dim decPrice As Single = 0D
            decPrice += 0.08F
            Dim fInput As Single = decPrice
            decPrice *= winPMC.GetPriceModValue("Black Promo")
            decPrice = Round(decPrice, 1, RoundingDirections.RoundToNearest)
            winPMC.SetPriceModValue("Black Promo", decPrice)
            AddPricingHistory("Black Promo", decPrice, iUnit, -1, -1, -1, "x", 90602, fInput, False)
        End If

        ' Negates unconditionally. If no loader or scaling block ran in this routine, it negates
        ' whatever Black Promo already held, including a value left by R88720 or R90461.
        If True Then
            Dim decPrice As Single = 0D
            decPrice += -1
            Dim fInput As Single = decPrice
            decPrice *= winPMC.GetPriceModValue("Black Promo")
            decPrice = Round(decPrice, 1, RoundingDirections.RoundToNearest)
            winPMC.SetPriceModValue("Black Promo", decPrice)
            AddPricingHistory("Black Promo", decPrice, iUnit, -1, -1, -1, "x", 90603, fInput, False)
        End If

    End Sub

    ''' <summary>
    ''' One-sided paint copy used by R90596, logged with its own tag.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB7_R90597(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If True Then
            Dim decPrice As Single = winPMC.GetPriceModValue("Paint - 1 Side")
            Dim fPrice As Single = decPrice
            winPMC.SetPriceModValue("Black Promo", decPrice)
            AddPricingHistory("Black Promo", decPrice, iUnit, -1, -1, -1, "=", 90598, fPrice, False)
        End If
    End Sub

    ''' <summary>
    ''' Two-sided paint copy used by R90596, logged with its own tag.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB7_R90599(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If True Then
            Dim decPrice As Single = winPMC.GetPriceModValue("Paint - 2 Sides")
            Dim fPrice As Single = decPrice
            winPMC.SetPriceModValue("Black Promo", decPrice)
            AddPricingHistory("Black Promo", decPrice, iUnit, -1, -1, -1, "=", 90600, fPrice, False)
        End If
    End Sub

#End Region

#Region "Price Book Selection"

    ''' <summary>
    ''' Chooses the book from the first window only. Entry, swinging or garden products, or series
    ''' 20, get book 1. Sliding products, or a windowset series other than 13 or 14, get book 7;
    ''' anything else gets 8. With no windows it returns 8 without building any info objects.
    ''' </summary>
    <JitInPKCaching>
    Public Function ChoosePriceBook_PB8() As Integer
        If m_Common.Windows.Count = 0 Then
            Return 8
        Else
            Dim win As AWindow = Nothing
            Dim ws As AWindowset = Nothing
            ' This branch is reached only when Count is nonzero, so win is always the first window
            ' and ws its parent windowset.
            If m_Common.Windows.Count > 0 Then
                win = m_Common.Windows(0)
                ws = win.ParentWindowset

            End If
            ' Info wrappers are built around that one window and windowset; later windows in
            ' m_Common play no part in the choice.
            Dim winProps As New WindowInfo_ChoosePB8(win)
            Dim wsProps As New WindowSetInfo_ChoosePB8(ws)


            ' Matching is a case-insensitive substring search, so types such as "Garden Door" or
            ' "entry system" match. The IsNullOrEmpty guards keep IndexOf from running on a
            ' missing type. These checks come first, so a type containing both "Entry" and
            ' "Sliding" gets book 1.
            If (Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Entry", StringComparison.InvariantCultureIgnoreCase) >= 0) _
                OrElse (Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Swinging", StringComparison.InvariantCultureIgnoreCase) >= 0) _
                OrElse (Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Garden", StringComparison.InvariantCultureIgnoreCase) >= 0) _
                OrElse winProps.iSeriesID = 20 Then
                Return 1
            End If
            ' Book 7 is selected when either the window's own type or the windowset's base type
            ' contains "Sliding".
            If Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 _
                OrElse (Not String.IsNullOrEmpty(wsProps.sWSBasePType) AndAlso wsProps.sWSBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
                Return 7
            End If
            ' A non-sliding product in a windowset series other than 13 or 14 also goes to book 7.
            ' For example, series 12 returns 7, while series 13 falls through to 8.
            If wsProps.iWSSeries <> 14 AndAlso wsProps.iWSSeries <> 13 _
            Then
                Return 7
            End If
            Return 8 ' US Pricebook
        End If
    End Function

#End Region

End Class
