' Computes price modifiers for one window or door unit, writing each into the unit's
' PriceModContainer under a named key and logging each write through AddPricingHistory.
' GeneratePriceMods_PB9_R77047 tests configuration answers, each paired with an IsVisible check on
' its question. It either sets a price directly or passes the same five arguments down to shape
' routines such as GeneratePriceMods_PB9_R77099, which in turn calls the glass routines R77108 to
' R77110. Blocks run strictly top to bottom, so a later match writes a shared key after an earlier
' one, and the paint multiplier reads back a charge set above it. Custom conditions are cached in
' CF_ fields on winProps and evaluated only while their CFNotSet_ flag is still true, so routines
' share each result through that object.
Option Strict Off
Option Explicit On
Imports ZALDETIA.PK1591.DALC
Imports WeltaRia.Data
Imports WeltaRia.UnitData

Partial Public Class GeneratedScript_Pricing
    Inherits WeltaRia.PKLibrary.NonCS_Pricing

    ''' <summary>
    ''' Runs flat charges first, then the shape routines, then door glass and paint charges, and the
    ''' lite price last. Each If is independent, so several can fire for one unit, and the order of
    ''' the blocks decides which write to a shared key such as "Base Price" comes last.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77047(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
        ' Both the answer match and IsVisible on the matching question must hold; every condition
        ' in this file uses the same answer-plus-visibility pairing.
        If winProps.QV61_UnitType_OperationVentingAnswer = "Transom" AndAlso IsVisible(winProps.Q61_UnitType_OperationVenting) = True Then
            ' These are Single locals while literals such as 0.0# are Double; Option Strict Off
            ' lets the Double values narrow implicitly on assignment.
            Dim fBasePrice As Single
            Dim fStoredBasePrice As Single
            'Label
            fBasePrice = 0.0#

            'Evaluating Generic Price
            fBasePrice = fBasePrice + 999998.0#
            ' fStoredBasePrice holds the operand that is logged in history; in "=" steps it equals
            ' the final value, and it differs only in the multiply step further down.
            fStoredBasePrice = fBasePrice
            winPMC.SetPriceModValue("Base Price", fBasePrice)
            ' Logs the key, the resulting value, the unit, the operator "=", an integer used by no
            ' other call in this file, and the stored operand. Every call in this file passes the
            ' -1 arguments and False the same way.
            AddPricingHistory("Base Price", fBasePrice, iUnit, -1.0#, CType(-1, WeltaRia.SubUnitTypes), -1.0#, "=", 77920, fStoredBasePrice, False)
        End If
        ' Shape dispatch: each iShape value has its own routine. iShape holds a single value, so
        ' at most one of these five shape-specific calls runs for a unit.
        If winProps.iShape = WeltaRia.WindowTypes.Transom Then
            GeneratePriceMods_PB9_R77099(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.iShape = WeltaRia.WindowTypes.TransomHalfMoon Then
            GeneratePriceMods_PB9_R77100(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.iShape = WeltaRia.WindowTypes.TransomRectangle Then
            GeneratePriceMods_PB9_R77101(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.iShape = WeltaRia.WindowTypes.TransomTrilight Then
            GeneratePriceMods_PB9_R77102(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.iShape = WeltaRia.WindowTypes.Directional Then
            GeneratePriceMods_PB9_R77103(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Runs after the shape-specific routine, and only for the four transom shapes, so anything
        ' R77104 writes follows what R77099 to R77102 wrote; Directional units skip it.
        If winProps.iShape = WeltaRia.WindowTypes.TransomTrilight OrElse winProps.iShape = WeltaRia.WindowTypes.TransomRectangle OrElse winProps.iShape = WeltaRia.WindowTypes.Transom OrElse winProps.iShape = WeltaRia.WindowTypes.TransomHalfMoon Then
            GeneratePriceMods_PB9_R77104(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Doors whose glass family is neither "No Glass" nor "Standard Complete Line" get the
        ' fixed Base Price. It is written after the shape routines, so it follows any Base Price
        ' they set.
        If winProps.iPType = WeltaRia.ProductTypes.Door AndAlso winProps.QV67_DoorPanel_DoorGlassFamilyAnswer <> "No Glass" AndAlso IsVisible(winProps.Q67_DoorPanel_DoorGlassFamily) = True AndAlso winProps.QV67_DoorPanel_DoorGlassFamilyAnswer <> "Standard Complete Line" AndAlso IsVisible(winProps.Q67_DoorPanel_DoorGlassFamily) = True Then
            Dim fBasePrice As Single
            Dim fStoredBasePrice As Single
            'Label
            fBasePrice = 0.0#

            'Evaluating Generic Price
            fBasePrice = fBasePrice + 999998.0#
            fStoredBasePrice = fBasePrice
            winPMC.SetPriceModValue("Base Price", fBasePrice)
            AddPricingHistory("Base Price", fBasePrice, iUnit, -1.0#, CType(-1, WeltaRia.SubUnitTypes), -1.0#, "=", 77924, fStoredBasePrice, False)
        End If
        ' Evaluates the custom condition only for doors and only while the not-set flag is true.
        ' Clearing the flag keeps the result in CF_, so later reads skip CustomCondition.
        If winProps.iPType = WeltaRia.ProductTypes.Door Then
            If (winProps.CFNotSet_ConfigurationContainsQuadSlider) Then
                winProps.CF_ConfigurationContainsQuadSlider = CustomCondition("ConfigurationContainsQuadSlider", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_ConfigurationContainsQuadSlider = False
            End If
        End If
        ' The Door test comes first, so AndAlso reads CF_ only for doors, which is exactly when
        ' the block above has filled it.
        If winProps.iPType = WeltaRia.ProductTypes.Door AndAlso winProps.CF_ConfigurationContainsQuadSlider Then
            Dim fBasePrice As Single
            Dim fStoredBasePrice As Single
            'Label
            fBasePrice = 0.0#

            'Evaluating Generic Price
            fBasePrice = fBasePrice + 999998.0#
            fStoredBasePrice = fBasePrice
            winPMC.SetPriceModValue("Base Price", fBasePrice)
            AddPricingHistory("Base Price", fBasePrice, iUnit, -1.0#, CType(-1, WeltaRia.SubUnitTypes), -1.0#, "=", 77925, fStoredBasePrice, False)
        End If
        ' Standard-line transom doors with triple sealed clear glass get a separate "Custom Glass
        ' Price" key rather than Base Price.
        If winProps.iPType = WeltaRia.ProductTypes.Door AndAlso winProps.QV61_UnitType_OperationVentingAnswer = "Transom" AndAlso IsVisible(winProps.Q61_UnitType_OperationVenting) = True AndAlso winProps.QV67_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line" AndAlso IsVisible(winProps.Q67_DoorPanel_DoorGlassFamily) = True AndAlso winProps.QV64_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit" AndAlso IsVisible(winProps.Q64_DoorPanel_StandardGlazingMethod) = True AndAlso winProps.QV65_DoorPanel_EnergeticGlassAnswer = "Clear" AndAlso IsVisible(winProps.Q65_DoorPanel_EnergeticGlass) = True Then
            Dim fBasePrice As Single
            Dim fStoredBasePrice As Single
            'Label
            fBasePrice = 0.0#

            'Evaluating Generic Price
            fBasePrice = fBasePrice + 999998.0#
            fStoredBasePrice = fBasePrice
            winPMC.SetPriceModValue("Custom Glass Price", fBasePrice)
            AddPricingHistory("Custom Glass Price", fBasePrice, iUnit, -1.0#, CType(-1, WeltaRia.SubUnitTypes), -1.0#, "=", 77926, fStoredBasePrice, False)
        End If
        ' AndAlso binds tighter than OrElse, so this is two complete groups joined by OrElse. Both
        ' require a door with a welded PVC transom frame; one requires exterior paint all one
        ' color, the other interior paint all one color.
        If winProps.iPType = WeltaRia.ProductTypes.Door AndAlso winProps.QV66_Frame_TransomFrameMaterialAnswer = "Welded PVC" AndAlso IsVisible(winProps.Q66_Frame_TransomFrameMaterial) = True AndAlso winProps.QV48_ColorFinish_PaintAnswer = "Exterior" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) = True AndAlso winProps.QV68_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color" AndAlso IsVisible(winProps.Q68_ColorFinish_ExteriorPaintColor) = True OrElse winProps.iPType = WeltaRia.ProductTypes.Door AndAlso winProps.QV66_Frame_TransomFrameMaterialAnswer = "Welded PVC" AndAlso IsVisible(winProps.Q66_Frame_TransomFrameMaterial) = True AndAlso winProps.QV48_ColorFinish_PaintAnswer = "Interior" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) = True AndAlso winProps.QV69_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color" AndAlso IsVisible(winProps.Q69_ColorFinish_InteriorPaintColor) = True Then
            Dim fBasePrice As Single
            Dim fStoredBasePrice As Single
            'Label
            fBasePrice = 0.0#

            'Evaluating Generic Price
            fBasePrice = fBasePrice + 404.0#
            fStoredBasePrice = fBasePrice
            winPMC.SetPriceModValue("Transom Paint Charge", fBasePrice)
            AddPricingHistory("Transom Paint Charge", fBasePrice, iUnit, -1.0#, CType(-1, WeltaRia.SubUnitTypes), -1.0#, "=", 77927, fStoredBasePrice, False)
        End If
        ' The three paint blocks test different Paint answers, so at most one of them sets
        ' "Transom Paint Charge", to 404, 679 or 850.
        If winProps.iPType = WeltaRia.ProductTypes.Door AndAlso winProps.QV66_Frame_TransomFrameMaterialAnswer = "Welded PVC" AndAlso IsVisible(winProps.Q66_Frame_TransomFrameMaterial) = True AndAlso winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) = True Then
            Dim fBasePrice As Single
            Dim fStoredBasePrice As Single
            'Label
            fBasePrice = 0.0#

            'Evaluating Generic Price
            fBasePrice = fBasePrice + 679.0#
            fStoredBasePrice = fBasePrice
            winPMC.SetPriceModValue("Transom Paint Charge", fBasePrice)
            AddPricingHistory("Transom Paint Charge", fBasePrice, iUnit, -1.0#, CType(-1, WeltaRia.SubUnitTypes), -1.0#, "=", 77928, fStoredBasePrice, False)
        End If
        If winProps.iPType = WeltaRia.ProductTypes.Door AndAlso winProps.QV66_Frame_TransomFrameMaterialAnswer = "Welded PVC" AndAlso IsVisible(winProps.Q66_Frame_TransomFrameMaterial) = True AndAlso winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) = True Then
            Dim fBasePrice As Single
            Dim fStoredBasePrice As Single
            'Label
            fBasePrice = 0.0#

            'Evaluating Generic Price
            fBasePrice = fBasePrice + 850.0#
            fStoredBasePrice = fBasePrice
            winPMC.SetPriceModValue("Transom Paint Charge", fBasePrice)
            AddPricingHistory("Transom Paint Charge", fBasePrice, iUnit, -1.0#, CType(-1, WeltaRia.SubUnitTypes), -1.0#, "=", 77929, fStoredBasePrice, False)
        End If
        ' Five OrElse groups, each pairing a Paint answer with a color answer that starts with
        ' "ST-" under an invariant, case-insensitive comparison. IsNullOrEmpty comes first in each
        ' group, so StartsWith is never called on Nothing. Unlike the paint blocks above, no group
        ' here requires a door.
        If Not (String.IsNullOrEmpty(winProps.QV50_ColorFinish_ExteriorColorAnswer)) AndAlso (winProps.QV50_ColorFinish_ExteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase)) AndAlso IsVisible(winProps.Q50_ColorFinish_ExteriorColor) = True AndAlso winProps.QV48_ColorFinish_PaintAnswer = "Exterior" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) = True OrElse winProps.QV48_ColorFinish_PaintAnswer = "Interior" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) = True AndAlso Not (String.IsNullOrEmpty(winProps.QV49_ColorFinish_InteriorColorAnswer)) AndAlso (winProps.QV49_ColorFinish_InteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase)) AndAlso IsVisible(winProps.Q49_ColorFinish_InteriorColor) = True OrElse winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) = True AndAlso Not (String.IsNullOrEmpty(winProps.QV52_ColorFinish_PaintColorAnswer)) AndAlso (winProps.QV52_ColorFinish_PaintColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase)) AndAlso IsVisible(winProps.Q52_ColorFinish_PaintColor) = True OrElse winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) = True AndAlso Not (String.IsNullOrEmpty(winProps.QV50_ColorFinish_ExteriorColorAnswer)) AndAlso (winProps.QV50_ColorFinish_ExteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase)) AndAlso IsVisible(winProps.Q50_ColorFinish_ExteriorColor) = True OrElse winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) = True AndAlso Not (String.IsNullOrEmpty(winProps.QV49_ColorFinish_InteriorColorAnswer)) AndAlso (winProps.QV49_ColorFinish_InteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase)) AndAlso IsVisible(winProps.Q49_ColorFinish_InteriorColor) = True Then
            Dim fBasePrice As Single
            Dim fStoredBasePrice As Single
            'Label
            fBasePrice = 0.0#

            'Evaluating Generic Price
            fBasePrice = fBasePrice + 2.0#
            fStoredBasePrice = fBasePrice
            ' Doubles the charge already in the container, so this step must stay after the three
            ' paint blocks. Example: a welded PVC door with "Yes (Exterior and Interior Same)"
            ' gets 679, and a paint color starting with "ST-" then makes it 2 × 679 = 1358.
            fBasePrice = fBasePrice * winPMC.GetPriceModValue("Transom Paint Charge")
            winPMC.SetPriceModValue("Transom Paint Charge", fBasePrice)
            ' Operator "x" with stored operand 2 records the multiplier, while fBasePrice carries
            ' the product.
            AddPricingHistory("Transom Paint Charge", fBasePrice, iUnit, -1.0#, CType(-1, WeltaRia.SubUnitTypes), -1.0#, "x", 77930, fStoredBasePrice, False)
        End If
        ' Five glass families qualify, each with the same visibility check. The price comes from
        ' the GetLitePrice custom value rather than a constant.
        If winProps.QV67_DoorPanel_DoorGlassFamilyAnswer = "Novatech Complete Line Glass" AndAlso IsVisible(winProps.Q67_DoorPanel_DoorGlassFamily) = True OrElse winProps.QV67_DoorPanel_DoorGlassFamilyAnswer = "Trimlite Complete Line Glass" AndAlso IsVisible(winProps.Q67_DoorPanel_DoorGlassFamily) = True OrElse winProps.QV67_DoorPanel_DoorGlassFamilyAnswer = "Specialty Complete Line Glass" AndAlso IsVisible(winProps.Q67_DoorPanel_DoorGlassFamily) = True OrElse winProps.QV67_DoorPanel_DoorGlassFamilyAnswer = "Verre Complete Line Select" AndAlso IsVisible(winProps.Q67_DoorPanel_DoorGlassFamily) = True OrElse winProps.QV67_DoorPanel_DoorGlassFamilyAnswer = "Vitre-Art Complete Line Glass" AndAlso IsVisible(winProps.Q67_DoorPanel_DoorGlassFamily) = True Then
            Dim fBasePrice As Single
            Dim fStoredBasePrice As Single
            'Receive Value From Script And Can Override Later
            'START build-in pricing custom value script: GetLitePrice
            'START SMALL CUSTOM customvaluescript
            fBasePrice = CustomValue("GetLitePrice", New CustomPricingValueParam(winPMC, m_iPriceBookID))
            'END SMALL CUSTOM customvaluescript
            'END build-in pricing custom value script: GetLitePrice

            fStoredBasePrice = fBasePrice
            ' The CustomValue result is written unchanged; nothing between the call and this write
            ' adjusts it.
            winPMC.SetPriceModValue("Lite Price", fBasePrice)
            AddPricingHistory("Lite Price", fBasePrice, iUnit, -1.0#, CType(-1, WeltaRia.SubUnitTypes), -1.0#, "=", 77931, fStoredBasePrice, False)
        End If
    End Sub

    ''' <summary>
    ''' Prices a unit of shape Transom. It first sets a width-based Base Price chosen by two custom
    ''' conditions, then calls glass routines selected by the glazing type, glazing method and
    ''' energy glass answers.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77099(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
        ' Uses the same caching pattern as the quad slider condition: CustomCondition runs once,
        ' then the CF_ value is reused.
        If (winProps.CFNotSet_isTopliteJamb55925) Then
            winProps.CF_isTopliteJamb55925 = CustomCondition("isTopliteJamb(5.5|9.25)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb55925 = False
        End If
        If winProps.CF_isTopliteJamb55925 Then
            Dim fBasePrice As Single
            Dim fStoredBasePrice As Single
            'Label
            'RS Pricing Dimension lookup
            fBasePrice = winPMC.ContainingUnit.Width
            ' DirectCast needs this instance to be a VSAPKLibrary and throws InvalidCastException
            ' otherwise. The table name, the unit width and m_iPriceBookID drive the lookup, and
            ' its result becomes Base Price.
            fBasePrice = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Half Moon 5-9", "0", fBasePrice, 0.0!, CType(0, PricingReturnCodes), m_iPriceBookID)
            fStoredBasePrice = fBasePrice
            winPMC.SetPriceModValue("Base Price", fBasePrice)
            AddPricingHistory("Base Price", fBasePrice, iUnit, -1.0#, CType(-1, WeltaRia.SubUnitTypes), -1.0#, "=", 77935, fStoredBasePrice, False)
        End If
        ' Evaluated independently of the first condition, so if both held, this lookup's Base
        ' Price would be written second and be the one left in the container.
        If (winProps.CFNotSet_isTopliteJamb9261225) Then
            winProps.CF_isTopliteJamb9261225 = CustomCondition("isTopliteJamb(9.26|12.25)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb9261225 = False
        End If
        If winProps.CF_isTopliteJamb9261225 Then
            Dim fBasePrice As Single
            Dim fStoredBasePrice As Single
            'Label
            'RS Pricing Dimension lookup
            fBasePrice = winPMC.ContainingUnit.Width
            fBasePrice = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Half Moon 9-12", "0", fBasePrice, 0.0!, CType(0, PricingReturnCodes), m_iPriceBookID)
            fStoredBasePrice = fBasePrice
            winPMC.SetPriceModValue("Base Price", fBasePrice)
            AddPricingHistory("Base Price", fBasePrice, iUnit, -1.0#, CType(-1, WeltaRia.SubUnitTypes), -1.0#, "=", 77936, fStoredBasePrice, False)
        End If
        ' Each glazing type test compares the same answer against a different string, so at most
        ' one of the Pinhead, Glue Chip, Grey, Sandblast or Bronze routines runs. The two Low
        ' E/Argon routines depend on the sealed-unit method instead and can run alongside one of
        ' them.
        If winProps.QV63_DoorPanel_StandardGlazingTypeAnswer = "Pinhead" AndAlso IsVisible(winProps.Q63_DoorPanel_StandardGlazingType) = True Then
            GeneratePriceMods_PB9_R77108(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.QV63_DoorPanel_StandardGlazingTypeAnswer = "Glue Chip" AndAlso IsVisible(winProps.Q63_DoorPanel_StandardGlazingType) = True Then
            GeneratePriceMods_PB9_R77109(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.QV63_DoorPanel_StandardGlazingTypeAnswer = "Grey" AndAlso IsVisible(winProps.Q63_DoorPanel_StandardGlazingType) = True Then
            GeneratePriceMods_PB9_R77110(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.QV64_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit" AndAlso IsVisible(winProps.Q64_DoorPanel_StandardGlazingMethod) = True AndAlso winProps.QV65_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" AndAlso IsVisible(winProps.Q65_DoorPanel_EnergeticGlass) = True Then
            GeneratePriceMods_PB9_R77111(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.QV63_DoorPanel_StandardGlazingTypeAnswer = "Sandblast" AndAlso IsVisible(winProps.Q63_DoorPanel_StandardGlazingType) = True Then
            GeneratePriceMods_PB9_R77112(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.QV63_DoorPanel_StandardGlazingTypeAnswer = "Bronze" AndAlso IsVisible(winProps.Q63_DoorPanel_StandardGlazingType) = True Then
            GeneratePriceMods_PB9_R77113(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.QV65_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" AndAlso IsVisible(winProps.Q65_DoorPanel_EnergeticGlass) = True AndAlso winProps.QV64_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit" AndAlso IsVisible(winProps.Q64_DoorPanel_StandardGlazingMethod) = True Then
            GeneratePriceMods_PB9_R77114(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Pinhead glass price. "If True" makes the body run whenever the routine is called, because
    ''' R77099 has already tested the Pinhead answer.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77108(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
        If True Then
            Dim fBasePrice As Single
            Dim fStoredBasePrice As Single
            'Label
            fBasePrice = 0.0#

            'Evaluating Generic Price
            fBasePrice = fBasePrice + 999998.0#
            ' The constant is written and logged first, then replaced by the width lookup below,
            ' so history shows two entries for this key.
            fStoredBasePrice = fBasePrice
            winPMC.SetPriceModValue("Pinhead Glass", fBasePrice)
            AddPricingHistory("Pinhead Glass", fBasePrice, iUnit, -1.0#, CType(-1, WeltaRia.SubUnitTypes), -1.0#, "=", 78215, fStoredBasePrice, False)
            'RS Pricing Dimension lookup
            fBasePrice = winPMC.ContainingUnit.Width
            ' The width lookup in the pinhead table overwrites the constant; the final "Pinhead
            ' Glass" value is the lookup result.
            fBasePrice = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Half Moon Glass Pinhead", "0", fBasePrice, 0.0!, CType(0, PricingReturnCodes), m_iPriceBookID)
            fStoredBasePrice = fBasePrice
            winPMC.SetPriceModValue("Pinhead Glass", fBasePrice)
            AddPricingHistory("Pinhead Glass", fBasePrice, iUnit, -1.0#, CType(-1, WeltaRia.SubUnitTypes), -1.0#, "=", 78216, fStoredBasePrice, False)
        End If
    End Sub

    ''' <summary>
    ''' Uses the same two-step pattern as the pinhead routine, writing "Glue Chip Glass" from its
    ''' own table.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77109(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
        If True Then
            Dim fBasePrice As Single
            Dim fStoredBasePrice As Single
            'Label
            fBasePrice = 0.0#

            'Evaluating Generic Price
            fBasePrice = fBasePrice + 999998.0#
            fStoredBasePrice = fBasePrice
            winPMC.SetPriceModValue("Glue Chip Glass", fBasePrice)
            AddPricingHistory("Glue Chip Glass", fBasePrice, iUnit, -1.0#, CType(-1, WeltaRia.SubUnitTypes), -1.0#, "=", 78217, fStoredBasePrice, False)
            'RS Pricing Dimension lookup
            fBasePrice = winPMC.ContainingUnit.Width
            fBasePrice = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Half Moon Glass Glue Chip", "0", fBasePrice, 0.0!, CType(0, PricingReturnCodes), m_iPriceBookID)
            fStoredBasePrice = fBasePrice
            winPMC.SetPriceModValue("Glue Chip Glass", fBasePrice)
            AddPricingHistory("Glue Chip Glass", fBasePrice, iUnit, -1.0#, CType(-1, WeltaRia.SubUnitTypes), -1.0#, "=", 78218, fStoredBasePrice, False)
        End If
    End Sub

    ''' <summary>
    ''' Uses the same two-step pattern, writing "Grey Glass" from a width lookup.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77110(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
        If True Then
            Dim fBasePrice As Single
            Dim fStoredBasePrice As Single
            'Label
            fBasePrice = 0.0#

            'Evaluating Generic Price
            fBasePrice = fBasePrice + 999998.0#
            fStoredBasePrice = fBasePrice
            winPMC.SetPriceModValue("Grey Glass", fBasePrice)
            AddPricingHistory("Grey Glass", fBasePrice, iUnit, -1.0#, CType(-1, WeltaRia.SubUnitTypes), -1.0#, "=", 78219, fStoredBasePrice, False)
            'RS Pricing Dimension lookup
            fBasePrice = winPMC.ContainingUnit.Width
            ' The table name covers both bronze and grey glass, but the key written here is "Grey
            ' Glass".
            fBasePrice = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Half Moon Glass Bronze Or Grey", "0", fBasePrice, 0.0!, CType(0, PricingReturnCodes), m_iPriceBookID)
            fStoredBasePrice = fBasePrice
            winPMC.SetPriceModValue("Grey Glass", fBasePrice)
            AddPricingHistory("Grey Glass", fBasePrice, iUnit, -1.0#, CType(-1, WeltaRia.SubUnitTypes), -1.0#, "=", 78220, fStoredBasePrice, False)
        End If
    End Sub

End Class
