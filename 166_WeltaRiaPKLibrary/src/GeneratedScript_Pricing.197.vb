' Pricing rules for one window unit that build the "Lite Price" modifier held in the
' PriceModContainer passed as winPMC. Each method is a chain of guarded rules that read answers
' from winProps and then either set the modifier outright or add to or subtract from its current
' value. Every change is logged through AddPricingHistory with the rule number, an operator symbol
' and the rule's own amount. Later rules read and overwrite the same "Lite Price" entry, so the
' order of rules within a method decides the final figure. GeneratePriceMods_PB8_R74761 first sets
' a starting value and then dispatches to size-specific methods such as R74770 to R74773, which
' replace that value when the glass size answer matches.
Imports ZALDETIA.PK35
Imports ZALDETIA.DataLayer
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Applies the sidelite rules for units whose venting answer is "Direct Set Sidelite": a
    ''' looked-up base price, fixed and looked-up upcharges added on top, and a final override when
    ''' the size limits are exceeded. The steps must stay in this order because each "+" rule reads
    ''' the running "Lite Price", and the last rule replaces whatever the earlier rules accumulated.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB8_R71001(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim priceModValue As Single
        ' temp keeps only this rule's own amount, captured before the running "Lite Price" is
        ' added in. That way each history entry records both the step and the resulting total.
        Dim temp As Single
        'Declare variables for pricing lookups
        Dim strBPKey As String = ""
        Dim strFNKey As String = ""
        Dim strPriceLabel As String = ""

        '######################################################################################################
        'ZALDETIA_71519 Operation Venting (Direct Set Sidelite Pricing)
        ' from cell AO102 To AP106 In PB "New Stuff"

        If winProps.QV13_UnitType_OperationVentingAnswer = "Direct Set Sidelite" AndAlso winProps.QV109_SidelitePanel_SideliteGlassFamilyAnswer = "Standard Complete Line" Then
            ' The BP key joins the glazing method and the glass strength with "||", and the FN key
            ' is the glazing type. Together with the label and the price book ID they select the
            ' pricing row. Rule 71521 builds the same two keys under a different label.
            strBPKey = winProps.QV110_SidelitePanel_SideliteStandardGlazingMethodAnswer & "||" & winProps.QV112_SidelitePanel_SideliteStandardGlassStrengthAnswer
            strFNKey = winProps.QV111_SidelitePanel_SideliteStandardGlazingTypeAnswer
            strPriceLabel = "Direct Set Sidelite Pricing"
            priceModValue = DataAccess.LookupPricingAttr(strPriceLabel, "0", strBPKey, strFNKey, Me.m_iPriceBookID)
            temp = priceModValue
            ' This is an "=" rule, so it replaces any earlier Lite Price instead of adding to it.
            ' That makes it the base that the following "+" rules build on.
            winPMC.SetPriceModValue("Lite Price", priceModValue)
            ' The three -1 arguments and the final False are the same in every history call in
            ' this file. Only the label, the total, the operator symbol, the rule number and temp
            ' vary.
            AddPricingHistory("Lite Price", priceModValue, iUnit, -1, -1, -1, "=", 71519, temp, False)
        End If

        '######################################################################################################
        'ZALDETIA_71520 Operation Venting (Direct Set Sidelite (Low E Upcharge))
        ' from cell AO102 To AP106 In PB "New Stuff"

        If winProps.QV13_UnitType_OperationVentingAnswer = "Direct Set Sidelite" AndAlso winProps.QV109_SidelitePanel_SideliteGlassFamilyAnswer = "Standard Complete Line" AndAlso winProps.QV113_SidelitePanel_SideliteEnergeticGlassAnswer = "Low E/Argon" Then
            ' This rule's condition is the condition of 71519 plus the Low E/Argon answer, so
            ' whenever it fires it lands on top of the looked-up base. Example: with a base of
            ' 120, priceModValue becomes 53, temp records 53, and 173 is stored and logged with
            ' "+".
            priceModValue = 0
            priceModValue += 53
            temp = priceModValue
            priceModValue += winPMC.GetPriceModValue("Lite Price")
            winPMC.SetPriceModValue("Lite Price", priceModValue)
            AddPricingHistory("Lite Price", priceModValue, iUnit, -1, -1, -1, "+", 71520, temp, False)
        End If

        '######################################################################################################
        'ZALDETIA_71521 Operation Venting (Direct Set Sidelite PVC Frame upcharge)
        ' from cell AO102 To AP106 In PB "New Stuff"

        Dim bApplies As Boolean = winProps.QV15_UnitType_DirectSetSideliteOptionsAnswer = "PVC Direct Set" AndAlso winProps.QV13_UnitType_OperationVentingAnswer = "Direct Set Sidelite"
        If bApplies Then
            ' The custom condition result is cached on winProps. After the first evaluation the
            ' CFNotSet flag is cleared, so later checks on the same winProps reuse
            ' CF_IsFullSideliteWithFixedSizeDecorativeGlass instead of calling CustomCondition
            ' again.
            If winProps.CFNotSet_IsFullSideliteWithFixedSizeDecorativeGlass Then
                ' The condition is given winPMC and the price book ID wrapped in a
                ' CustomPricingConditionParam, the same pair that the custom value rules in this
                ' file receive.
                winProps.CF_IsFullSideliteWithFixedSizeDecorativeGlass = CustomCondition("IsFullSideliteWithFixedSizeDecorativeGlass", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsFullSideliteWithFixedSizeDecorativeGlass = False
            End If
            ' When the custom condition is true, the upcharge is skipped. When the plain answers
            ' fail, bApplies is already False, and the condition is neither evaluated nor cached.
            bApplies = Not winProps.CF_IsFullSideliteWithFixedSizeDecorativeGlass
        End If
        If bApplies Then
            strBPKey = winProps.QV110_SidelitePanel_SideliteStandardGlazingMethodAnswer & "||" & winProps.QV112_SidelitePanel_SideliteStandardGlassStrengthAnswer
            strFNKey = winProps.QV111_SidelitePanel_SideliteStandardGlazingTypeAnswer
            strPriceLabel = "Direct Set Sidelite PVC Frame upcharge"
            ' The looked-up amount is added to the running Lite Price. Rule 71522 cannot also fire
            ' for the same unit, because it requires a different DirectSetSideliteOptions answer
            ' than "PVC Direct Set".
            priceModValue = DataAccess.LookupPricingAttr(strPriceLabel, "0", strBPKey, strFNKey, Me.m_iPriceBookID)
            temp = priceModValue
            priceModValue += winPMC.GetPriceModValue("Lite Price")
            winPMC.SetPriceModValue("Lite Price", priceModValue)
            AddPricingHistory("Lite Price", priceModValue, iUnit, -1, -1, -1, "+", 71521, temp, False)
        End If

        '######################################################################################################
        'ZALDETIA_71522 Operation Venting (Direct Set Sidelite Upcharge)
        ' from cell AO102 To AP106 In PB "New Stuff"

        If winProps.QV15_UnitType_DirectSetSideliteOptionsAnswer = "1/2 Lite" AndAlso winProps.QV13_UnitType_OperationVentingAnswer = "Direct Set Sidelite" OrElse _
           winProps.QV15_UnitType_DirectSetSideliteOptionsAnswer = "3/4 Lite" AndAlso winProps.QV13_UnitType_OperationVentingAnswer = "Direct Set Sidelite" OrElse _
           winProps.QV15_UnitType_DirectSetSideliteOptionsAnswer = "53" AndAlso winProps.QV13_UnitType_OperationVentingAnswer = "Direct Set Sidelite" OrElse _
           winProps.QV15_UnitType_DirectSetSideliteOptionsAnswer = "64" AndAlso winProps.QV13_UnitType_OperationVentingAnswer = "Direct Set Sidelite" OrElse _
           winProps.QV15_UnitType_DirectSetSideliteOptionsAnswer = "Other" AndAlso winProps.QV13_UnitType_OperationVentingAnswer = "Direct Set Sidelite" Then
            ' AndAlso binds tighter than OrElse, so the condition above is five alternatives, each
            ' pairing one sidelite option answer with the Direct Set Sidelite venting. Any one of
            ' them adds a flat 217; for example, a running 173 becomes 390.
            priceModValue = 0
            priceModValue += 217
            temp = priceModValue
            priceModValue += winPMC.GetPriceModValue("Lite Price")
            winPMC.SetPriceModValue("Lite Price", priceModValue)
            AddPricingHistory("Lite Price", priceModValue, iUnit, -1, -1, -1, "+", 71522, temp, False)
        End If

        '######################################################################################################
        'ZALDETIA_71523 Operation Venting (Direct Set Sidelite Illegal Combination)
        ' from cell AO102 To AP106 In PB "New Stuff"

        If winProps.iPType = ProductTypes.DirectSetSideliteMedusa AndAlso winProps.DV114_PanelWidthValue > 14 AndAlso Me.IsVisible(winProps.D114_PanelWidthFree) AndAlso _
           winProps.QV15_UnitType_DirectSetSideliteOptionsAnswer = "Full Lite" AndAlso Me.IsVisible(winProps.Q15_UnitType_DirectSetSideliteOptions) AndAlso _
           winProps.QV109_SidelitePanel_SideliteGlassFamilyAnswer = "Standard Complete Line" AndAlso Me.IsVisible(winProps.Q109_SidelitePanel_SideliteGlassFamily) OrElse _
           winProps.iPType = ProductTypes.DirectSetSideliteMedusa AndAlso winProps.DV115_PanelHeightValue > 82.625 AndAlso Me.IsVisible(winProps.D115_PanelHeightFree) AndAlso _
           winProps.QV15_UnitType_DirectSetSideliteOptionsAnswer = "Full Lite" AndAlso Me.IsVisible(winProps.Q15_UnitType_DirectSetSideliteOptions) AndAlso _
           winProps.QV109_SidelitePanel_SideliteGlassFamilyAnswer = "Standard Complete Line" AndAlso Me.IsVisible(winProps.Q109_SidelitePanel_SideliteGlassFamily) OrElse _
           winProps.iPType = ProductTypes.DirectSetSideliteMedusa AndAlso winProps.DV114_PanelWidthValue > 14 AndAlso Me.IsVisible(winProps.D114_PanelWidthFree) AndAlso _
           winProps.QV15_UnitType_DirectSetSideliteOptionsAnswer = "PVC Direct Set" AndAlso Me.IsVisible(winProps.Q15_UnitType_DirectSetSideliteOptions) AndAlso _
           winProps.QV109_SidelitePanel_SideliteGlassFamilyAnswer = "Standard Complete Line" AndAlso Me.IsVisible(winProps.Q109_SidelitePanel_SideliteGlassFamily) OrElse _
           winProps.iPType = ProductTypes.DirectSetSideliteMedusa AndAlso winProps.DV115_PanelHeightValue > 82.625 AndAlso Me.IsVisible(winProps.D115_PanelHeightFree) AndAlso _
           winProps.QV15_UnitType_DirectSetSideliteOptionsAnswer = "PVC Direct Set" AndAlso Me.IsVisible(winProps.Q15_UnitType_DirectSetSideliteOptions) AndAlso _
           winProps.QV109_SidelitePanel_SideliteGlassFamilyAnswer = "Standard Complete Line" AndAlso Me.IsVisible(winProps.Q109_SidelitePanel_SideliteGlassFamily) Then
            ' The condition above is four AndAlso groups joined by OrElse: panel width over 14 or
            ' panel height over 82.625, for either "Full Lite" or "PVC Direct Set". Each group
            ' also requires the product type, the glass family and the visibility of every
            ' question it reads. When any group matches, 999998 replaces the Lite Price with "=".
            ' This discards everything the earlier rules in this method added, which is why the
            ' rule runs last.
            priceModValue = 0
            priceModValue += 999998
            temp = priceModValue
            winPMC.SetPriceModValue("Lite Price", priceModValue)
            AddPricingHistory("Lite Price", priceModValue, iUnit, -1, -1, -1, "=", 71523, temp, False)
        End If

    End Sub

    ''' <summary>
    ''' Holds a single rule. For the DirectSetSideliteMedusa product type with the Full Lite option,
    ''' the Double Sealed Unit method and Satine glazing, all three questions visible, it sets Lite
    ''' Price to 171 with "=".
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB8_R80054(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim priceModValue As Single
        Dim temp As Single
        '######################################################################################################
        'ZALDETIA_80053 Operation Venting (Full Lite Double Sealed Unit Upcharge.)
        ' from cell AN17 To AP23 In PB "New Stuff"

        If winProps.iPType = ProductTypes.DirectSetSideliteMedusa AndAlso winProps.QV15_UnitType_DirectSetSideliteOptionsAnswer = "Full Lite" AndAlso Me.IsVisible(winProps.Q15_UnitType_DirectSetSideliteOptions) AndAlso _
           winProps.QV110_SidelitePanel_SideliteStandardGlazingMethodAnswer = "Double Sealed Unit" AndAlso Me.IsVisible(winProps.Q110_SidelitePanel_SideliteStandardGlazingMethod) AndAlso _
           winProps.QV111_SidelitePanel_SideliteStandardGlazingTypeAnswer = "Satine" AndAlso Me.IsVisible(winProps.Q111_SidelitePanel_SideliteStandardGlazingType) Then
            priceModValue = 0
            priceModValue += 171
            temp = priceModValue
            winPMC.SetPriceModValue("Lite Price", priceModValue)
            AddPricingHistory("Lite Price", priceModValue, iUnit, -1, -1, -1, "=", 80053, temp, False)
        End If

    End Sub

    ''' <summary>
    ''' Builds the Lite Price in three ordered steps: a computed base set outright, an optional flat
    ''' upcharge, and a discount subtraction. Both "If True" rules always run, so the discount step
    ''' is applied every time; a zero discount leaves the price unchanged.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB8_R74782(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim priceModValue As Single
        Dim temp As Single
        '######################################################################################################
        'ZALDETIA_71123 Lite Price (Lite Price)
        ' from cell AN127 To AP137 In PB "New Stuff"

        If True Then
            ' CustomValue computes the base from winPMC and the price book ID. The "=" rule then
            ' replaces whatever Lite Price earlier methods left behind.
            priceModValue = CustomValue("GetLitePrice", New CustomPricingValueParam(winPMC, Me.m_iPriceBookID))
            temp = priceModValue
            ' Only the rounded value is stored. temp keeps the unrounded custom value, so the
            ' history entry shows both.
            priceModValue = Round(priceModValue, 1, RoundingDirections.Up)
            winPMC.SetPriceModValue("Lite Price", priceModValue)
            AddPricingHistory("Lite Price", priceModValue, iUnit, -1, -1, -1, "=", 71123, temp, False)
        End If

        '######################################################################################################
        'ZALDETIA_71305 Lite Price (Novatech - Patina Lite on Door)
        ' from cell AO102 To AP106 In PB "New Stuff"

        If winProps.iPType = ProductTypes.Door AndAlso winProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Novatech Complete Line Glass" AndAlso winProps.QV116_DoorPanel_CamingOptionsAnswer = "Patina" Then
            ' For doors with the named glass family and Patina caming, 353 is added on top of the
            ' rounded base. For example, a base of 400.5 becomes 753.5.
            priceModValue = 0
            priceModValue += 353
            temp = priceModValue
            priceModValue += winPMC.GetPriceModValue("Lite Price")
            winPMC.SetPriceModValue("Lite Price", priceModValue)
            AddPricingHistory("Lite Price", priceModValue, iUnit, -1, -1, -1, "+", 71305, temp, False)
        End If

        '######################################################################################################
        'ZALDETIA_80740 Lite Price (Deduct Decorative Lite Multipack Discount (upcharge code))
        ' from cell AN206 To AP209 In PB "New Stuff"

        If True Then
            priceModValue = CustomValue("GetDecliteDiscount", New CustomPricingValueParam(winPMC, Me.m_iPriceBookID))
            ' The discount is scaled by 3.8 in Single arithmetic. Example: a discount of 10 gives
            ' 38, temp records 38, and a running Lite Price of 500 becomes 462, logged with "-".
            priceModValue *= 3.8F
            temp = priceModValue
            ' The subtraction reads the Lite Price after the base and the optional upcharge, so
            ' the discount comes off their combined total.
            priceModValue = winPMC.GetPriceModValue("Lite Price") - priceModValue
            winPMC.SetPriceModValue("Lite Price", priceModValue)
            AddPricingHistory("Lite Price", priceModValue, iUnit, -1, -1, -1, "-", 80740, temp, False)
        End If

    End Sub

    ''' <summary>
    ''' Dispatches door lite pricing. It first sets Lite Price to 999998 with "=", then calls the
    ''' method for the matching glazing method answer. Those methods overwrite the value only when
    ''' the glass size answer also matches, so an unmatched combination keeps 999998. The glazing
    ''' branches compare one answer against distinct strings, so at most one of them runs. The final
    ''' branch tests other questions and may run in addition, after them.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB8_R74761(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim priceModValue As Single
        Dim temp As Single
        '######################################################################################################
        'ZALDETIA_71122 Lite Price (Set Lite Pricing)
        ' from cell AO102 To AP106 In PB "New Stuff"

        If True Then
            priceModValue = 0
            priceModValue += 999998
            temp = priceModValue
            ' This starting value is set first so that every unit reaching this method has a Lite
            ' Price, even when none of the branches below match.
            winPMC.SetPriceModValue("Lite Price", priceModValue)
            AddPricingHistory("Lite Price", priceModValue, iUnit, -1, -1, -1, "=", 71122, temp, False)
        End If

        '######################################################################################################
        'ZALDETIA_71123 Lite Price
        ' from cell AO108 To AP18 In PB "New Stuff"

        If winProps.QV117_DoorPanel_StandardGlazingMethodAnswer = "Low E/Argon Vent" AndAlso Me.IsVisible(winProps.Q117_DoorPanel_StandardGlazingMethod) Then
            ' Each dispatch passes every argument through unchanged, so the called method writes
            ' into the same winPMC and logs under the same iUnit.
            GeneratePriceMods_PB8_R74770(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        '######################################################################################################
        'ZALDETIA_71124 Lite Price
        ' from cell AO109 To AP109 In PB "New Stuff"

        If winProps.QV117_DoorPanel_StandardGlazingMethodAnswer = "Clear Vent" AndAlso Me.IsVisible(winProps.Q117_DoorPanel_StandardGlazingMethod) Then
            GeneratePriceMods_PB8_R74771(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        '######################################################################################################
        'ZALDETIA_71125 Lite Price
        ' from cell AO110 To AP110 In PB "New Stuff"

        If winProps.QV117_DoorPanel_StandardGlazingMethodAnswer = "Mini-Blinds, Raise/Lower and Tilt, Low E" AndAlso Me.IsVisible(winProps.Q117_DoorPanel_StandardGlazingMethod) Then
            GeneratePriceMods_PB8_R74772(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        '######################################################################################################
        'ZALDETIA_71127 Lite Price
        ' from cell AO112 To AP112 In PB "New Stuff"

        If winProps.QV117_DoorPanel_StandardGlazingMethodAnswer = "Elevation Vent" AndAlso Me.IsVisible(winProps.Q117_DoorPanel_StandardGlazingMethod) Then
            GeneratePriceMods_PB8_R74773(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        '######################################################################################################
        'ZALDETIA_71128 Lite Price
        ' from cell AO113 To AP113 In PB "New Stuff"

        If winProps.QV117_DoorPanel_StandardGlazingMethodAnswer = "Elevation Vent With Georgian Grills" AndAlso Me.IsVisible(winProps.Q117_DoorPanel_StandardGlazingMethod) OrElse _
           winProps.QV117_DoorPanel_StandardGlazingMethodAnswer = "Elevation Vent With Rectangular Grills" AndAlso Me.IsVisible(winProps.Q117_DoorPanel_StandardGlazingMethod) Then
            ' Either the Georgian or the Rectangular grille answer leads to the same method.
            GeneratePriceMods_PB8_R74774(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        '######################################################################################################
        'ZALDETIA_73203 Lite Price
        ' from cell AO114 To AP114 In PB "New Stuff"

        If winProps.QV117_DoorPanel_StandardGlazingMethodAnswer = "Half Moon With Georgian Grills" AndAlso Me.IsVisible(winProps.Q117_DoorPanel_StandardGlazingMethod) Then
            GeneratePriceMods_PB8_R74869(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        '######################################################################################################
        'ZALDETIA_73204 Lite Price
        ' from cell AO115 To AP115 In PB "New Stuff"

        If winProps.QV117_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit" Then
            GeneratePriceMods_PB8_R74776(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        '######################################################################################################
        'ZALDETIA_73205 Lite Price
        ' from cell AO116 To AP116 In PB "New Stuff"

        If winProps.QV117_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit" AndAlso Me.IsVisible(winProps.Q117_DoorPanel_StandardGlazingMethod) Then
            GeneratePriceMods_PB8_R74775(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        '######################################################################################################
        'ZALDETIA_74620 Lite Price
        ' from cell AO119 To AP119 In PB "New Stuff"

        If winProps.QV121_UnitType_UnitTypeAnswer = "Complete Unit" AndAlso winProps.QV39_UnitType_CommodityDoorAnswer = "Special Order" AndAlso Me.IsVisible(winProps.Q39_UnitType_CommodityDoor) Then
            ' This branch depends on the unit type and commodity door answers rather than the
            ' glazing method. It is therefore called after, and independently of, whichever
            ' glazing branch ran.
            GeneratePriceMods_PB8_R74694(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Sets Lite Price for the "Low E/Argon Vent" branch: 707 for "22 x 36" or 1478 for "22 x 48",
    ''' both with the size question visible. Any other size leaves the caller's 999998 in place.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB8_R74770(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim priceModValue As Single
        Dim temp As Single
        '######################################################################################################
        'ZALDETIA_71127 Lite Price
        ' from cell AN18 To AP20 In PB "New Stuff"

        If winProps.QV118_DoorPanel_GlassSizeAnswer = "22 x 36" AndAlso Me.IsVisible(winProps.Q118_DoorPanel_GlassSize) Then
            priceModValue = 0
            priceModValue += 707
            temp = priceModValue
            winPMC.SetPriceModValue("Lite Price", priceModValue)
            AddPricingHistory("Lite Price", priceModValue, iUnit, -1, -1, -1, "=", 71127, temp, False)
        End If

        '######################################################################################################
        'ZALDETIA_71130 Lite Price
        ' from cell AO20 To AP20 In PB "New Stuff"

        If winProps.QV118_DoorPanel_GlassSizeAnswer = "22 x 48" AndAlso Me.IsVisible(winProps.Q118_DoorPanel_GlassSize) Then
            priceModValue = 0
            priceModValue += 1478
            temp = priceModValue
            winPMC.SetPriceModValue("Lite Price", priceModValue)
            AddPricingHistory("Lite Price", priceModValue, iUnit, -1, -1, -1, "=", 71130, temp, False)
        End If

    End Sub

    ''' <summary>
    ''' Handles the "Clear Vent" branch: 1330 for "22 x 48" and 616 for "22 x 36". The two size
    ''' strings are distinct, so at most one rule fires, and each replaces the value rather than
    ''' adding to it.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB8_R74771(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim priceModValue As Single
        Dim temp As Single
        '######################################################################################################
        'ZALDETIA_71131 Lite Price
        ' from cell AN21 To AP21 In PB "New Stuff"

        If winProps.QV118_DoorPanel_GlassSizeAnswer = "22 x 48" AndAlso Me.IsVisible(winProps.Q118_DoorPanel_GlassSize) Then
            priceModValue = 0
            priceModValue += 1330
            temp = priceModValue
            winPMC.SetPriceModValue("Lite Price", priceModValue)
            AddPricingHistory("Lite Price", priceModValue, iUnit, -1, -1, -1, "=", 71131, temp, False)
        End If

        '######################################################################################################
        'ZALDETIA_71126 Lite Price
        ' from cell AO22 To AP22 In PB "New Stuff"

        If winProps.QV118_DoorPanel_GlassSizeAnswer = "22 x 36" AndAlso Me.IsVisible(winProps.Q118_DoorPanel_GlassSize) Then
            priceModValue = 0
            priceModValue += 616
            temp = priceModValue
            winPMC.SetPriceModValue("Lite Price", priceModValue)
            AddPricingHistory("Lite Price", priceModValue, iUnit, -1, -1, -1, "=", 71126, temp, False)
        End If

    End Sub

    ''' <summary>
    ''' Handles the mini-blind branch: 1478 for "20 x 64" and 973 for "22 x 36", each set with "=".
    ''' At most one of the two size rules matches.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB8_R74772(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim priceModValue As Single
        Dim temp As Single
        '######################################################################################################
        'ZALDETIA_71129 Lite Price
        ' from cell AO23 To AP24 In PB "New Stuff"

        If winProps.QV118_DoorPanel_GlassSizeAnswer = "20 x 64" Then
            priceModValue = 0
            priceModValue += 1478
            temp = priceModValue
            winPMC.SetPriceModValue("Lite Price", priceModValue)
            AddPricingHistory("Lite Price", priceModValue, iUnit, -1, -1, -1, "=", 71129, temp, False)
        End If

        '######################################################################################################
        'ZALDETIA_71128 Lite Price
        ' from cell AO23 To AP23 In PB "New Stuff"

        If winProps.QV118_DoorPanel_GlassSizeAnswer = "22 x 36" Then
            priceModValue = 0
            priceModValue += 973
            temp = priceModValue
            winPMC.SetPriceModValue("Lite Price", priceModValue)
            AddPricingHistory("Lite Price", priceModValue, iUnit, -1, -1, -1, "=", 71128, temp, False)
        End If

    End Sub

    ''' <summary>
    ''' Handles the "Elevation Vent" branch: 1809 for "20 x 64" and 1497 for "22 x 48", each
    ''' requiring the size question to be visible. Both are "=" rules, so the caller's starting
    ''' value is replaced, not increased.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB8_R74773(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim priceModValue As Single
        Dim temp As Single
        '######################################################################################################
        'ZALDETIA_74620 Lite Price
        ' from cell AN30 To AP32 In PB "New Stuff"

        If winProps.QV118_DoorPanel_GlassSizeAnswer = "20 x 64" AndAlso Me.IsVisible(winProps.Q118_DoorPanel_GlassSize) Then
            priceModValue = 0
            priceModValue += 1809
            temp = priceModValue
            winPMC.SetPriceModValue("Lite Price", priceModValue)
            AddPricingHistory("Lite Price", priceModValue, iUnit, -1, -1, -1, "=", 74620, temp, False)
        End If

        '######################################################################################################
        'ZALDETIA_74683 Lite Price
        ' from cell AO43 To AP43 In PB "New Stuff"

        If winProps.QV118_DoorPanel_GlassSizeAnswer = "22 x 48" AndAlso Me.IsVisible(winProps.Q118_DoorPanel_GlassSize) Then
            priceModValue = 0
            priceModValue += 1497
            temp = priceModValue
            winPMC.SetPriceModValue("Lite Price", priceModValue)
            AddPricingHistory("Lite Price", priceModValue, iUnit, -1, -1, -1, "=", 74683, temp, False)
        End If

    End Sub

End Class
