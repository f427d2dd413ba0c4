Option Strict Off
Option Explicit On

Imports WeltaRia.Core
Imports WeltaRia.Data
Imports WeltaRia.Interface
Imports WeltaRia.PKLibrary.Common
Imports WeltaRia.PKLibrary.Interface
Imports ZALDETIA.PortableUtilityFunctions

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "CallPriceModGenerationMethods Methods"

    ''' <summary>
    ''' This method prices the transom lite from the H14-26 tables. A matching glazing-type rule
    ''' sets the Lite Price, and tempered glass then adds its amount through R74664.
    ''' </summary>
    <JitInPKCaching>
  Private Sub GeneratePriceMods_PB8_R74665(ByVal wrapProps As WrapInfo_PB8, _
            ByVal wsProps As WindowSetInfo_PB8, _
             ByVal winProps As WindowInfo_PB8, _
             ByVal gaProps As GrilleAppInfo_PB8, _
             ByVal winPMC As PriceModContainer, _
             ByVal iUnit As Integer)

    ' QV119 holds a single answer, so at most one of the glazing-type rules in this method can
    ' match. The Lite Price is therefore set once and never overwritten by a sibling rule.
    If ((winProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line") _
                AndAlso IsVisible(winProps.Q108_DoorPanel_DoorGlassFamily) _
                AndAlso (winProps.QV119_DoorPanel_StandardGlazingTypeAnswer = "Grey") _
                AndAlso IsVisible(winProps.Q119_DoorPanel_StandardGlazingType)) _
            OrElse ((winProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line") _
                AndAlso IsVisible(winProps.Q108_DoorPanel_DoorGlassFamily) _
                AndAlso (winProps.QV119_DoorPanel_StandardGlazingTypeAnswer = "Bronze") _
                AndAlso IsVisible(winProps.Q119_DoorPanel_StandardGlazingType)) Then

      ' Values are kept in Single, so prices and their sums carry about seven significant digits.
      Dim dblDimVal As Single
      Dim dOrigDimVal As Single

      ' get the dimension-based value
        dblDimVal = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Unit, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
      Dim lookupReturn As WeltaRia.Data.PricingReturnCodes

      ' The frame width is requested rounded to the closest 0.01, for example 30.456 becomes
      ' 30.46. It is then used as the key into the named table of the active price book. The
      ' looked-up price replaces the width in dblDimVal.
      dblDimVal = Me.DataAccess.LookupPricingDim("Transom Rect Wood Bronze Grey H14-26", "0", dblDimVal, 0, lookupReturn, m_iPriceBookID)

      ' save the original value so that we can log it to the log file
      dOrigDimVal = dblDimVal

      ' Load the dblDimVal into the price mod container price.
      winPMC.SetPriceModValue("Lite Price", dblDimVal)

      ' Call AddPricingHistory to log the calculations that are performed above.
      AddPricingHistory("Lite Price", dblDimVal, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 71442, CSng(dOrigDimVal), False)

    End If


    ' The Pinhead rule sets the Lite Price outright. Any value present before this method ran is
    ' replaced.
    If ((winProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line") _
                AndAlso IsVisible(winProps.Q108_DoorPanel_DoorGlassFamily) _
                AndAlso (winProps.QV119_DoorPanel_StandardGlazingTypeAnswer = "Pinhead") _
                AndAlso IsVisible(winProps.Q119_DoorPanel_StandardGlazingType)) Then

      Dim dblDimVal As Single
      Dim dOrigDimVal As Single

      ' get the dimension-based value
        dblDimVal = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Unit, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
      Dim lookupReturn As WeltaRia.Data.PricingReturnCodes

      dblDimVal = Me.DataAccess.LookupPricingDim("Transom Rect Wood Pinhead H14-26", "0", dblDimVal, 0, lookupReturn, m_iPriceBookID)

      ' save the original value so that we can log it to the log file
      dOrigDimVal = dblDimVal

      ' Load the dblDimVal into the price mod container price.
      winPMC.SetPriceModValue("Lite Price", dblDimVal)

      ' Call AddPricingHistory to log the calculations that are performed above.
      AddPricingHistory("Lite Price", dblDimVal, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 71450, CSng(dOrigDimVal), False)

    End If


    If ((winProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line") _
                AndAlso IsVisible(winProps.Q108_DoorPanel_DoorGlassFamily) _
                AndAlso (winProps.QV119_DoorPanel_StandardGlazingTypeAnswer = "Glue Chip") _
                AndAlso IsVisible(winProps.Q119_DoorPanel_StandardGlazingType)) Then

      Dim dblDimVal As Single
      Dim dOrigDimVal As Single

      ' get the dimension-based value
        dblDimVal = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Unit, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
      Dim lookupReturn As WeltaRia.Data.PricingReturnCodes

      dblDimVal = Me.DataAccess.LookupPricingDim("Transom Rect Wood Glue Chip H14-26", "0", dblDimVal, 0, lookupReturn, m_iPriceBookID)

      ' save the original value so that we can log it to the log file
      dOrigDimVal = dblDimVal

      ' Load the dblDimVal into the price mod container price.
      winPMC.SetPriceModValue("Lite Price", dblDimVal)

      ' Call AddPricingHistory to log the calculations that are performed above.
      AddPricingHistory("Lite Price", dblDimVal, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 71454, CSng(dOrigDimVal), False)

    End If


    If ((winProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line") _
                AndAlso IsVisible(winProps.Q108_DoorPanel_DoorGlassFamily) _
                AndAlso (winProps.QV119_DoorPanel_StandardGlazingTypeAnswer = "Sandblast") _
                AndAlso IsVisible(winProps.Q119_DoorPanel_StandardGlazingType)) Then

      Dim dblDimVal As Single
      Dim dOrigDimVal As Single

      ' get the dimension-based value
        dblDimVal = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Unit, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
      Dim lookupReturn As WeltaRia.Data.PricingReturnCodes

      dblDimVal = Me.DataAccess.LookupPricingDim("Transom Rect Wood Sandblast H14-26", "0", dblDimVal, 0, lookupReturn, m_iPriceBookID)

      ' save the original value so that we can log it to the log file
      dOrigDimVal = dblDimVal

      ' Load the dblDimVal into the price mod container price.
      winPMC.SetPriceModValue("Lite Price", dblDimVal)

      ' Call AddPricingHistory to log the calculations that are performed above.
      AddPricingHistory("Lite Price", dblDimVal, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 71446, CSng(dOrigDimVal), False)

    End If


    ' Clear glass gets a price from this method only when the glazing method is Triple Sealed
    ' Unit. Any other method leaves the Lite Price as it was.
    If ((winProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line") _
                AndAlso IsVisible(winProps.Q108_DoorPanel_DoorGlassFamily) _
                AndAlso (winProps.QV117_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit") _
                AndAlso IsVisible(winProps.Q117_DoorPanel_StandardGlazingMethod) _
                AndAlso (winProps.QV119_DoorPanel_StandardGlazingTypeAnswer = "Clear") _
                AndAlso IsVisible(winProps.Q119_DoorPanel_StandardGlazingType)) Then

      Dim dblDimVal As Single
      Dim dOrigDimVal As Single

      ' get the dimension-based value
        dblDimVal = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Unit, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
      Dim lookupReturn As WeltaRia.Data.PricingReturnCodes

      dblDimVal = Me.DataAccess.LookupPricingDim("Transom Rect Wood Triple Low e H14-26", "0", dblDimVal, 0, lookupReturn, m_iPriceBookID)

      ' save the original value so that we can log it to the log file
      dOrigDimVal = dblDimVal

      ' Load the dblDimVal into the price mod container price.
      winPMC.SetPriceModValue("Lite Price", dblDimVal)

      ' Call AddPricingHistory to log the calculations that are performed above.
      AddPricingHistory("Lite Price", dblDimVal, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 71462, CSng(dOrigDimVal), False)

    End If


    ' This check comes after every rule that sets the Lite Price. If it ran earlier, a later "="
    ' rule would overwrite the tempering amount.
    If ((winProps.QV148_DoorPanel_StandardGlassStrengthAnswer = "Tempered") _
                AndAlso IsVisible(winProps.Q148_DoorPanel_StandardGlassStrength)) Then

      ' The call does not check the glass family. A tempered, visible strength answer adds its
      ' amount even when no glazing-type rule above matched, so it adds to whatever Lite Price the
      ' container already holds.
      GeneratePriceMods_PB8_R74664(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)

    End If
  End Sub


    ''' <summary>
    ''' This method only adds a tempering amount for the chosen sealed-unit method to the current
    ''' Lite Price. It never sets the price on its own.
    ''' </summary>
    <JitInPKCaching>
  Private Sub GeneratePriceMods_PB8_R74664(ByVal wrapProps As WrapInfo_PB8, _
            ByVal wsProps As WindowSetInfo_PB8, _
             ByVal winProps As WindowInfo_PB8, _
             ByVal gaProps As GrilleAppInfo_PB8, _
             ByVal winPMC As PriceModContainer, _
             ByVal iUnit As Integer)

    ' QV117 holds a single answer, so at most one of the Triple or Double additions runs, and
    ' tempering is added once.
    If ((winProps.QV117_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit") _
                AndAlso IsVisible(winProps.Q117_DoorPanel_StandardGlazingMethod)) Then

      Dim dblDimVal As Single
      Dim dOrigDimVal As Single

      ' get the dimension-based value
        dblDimVal = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Unit, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
      Dim lookupReturn As WeltaRia.Data.PricingReturnCodes

      ' The table name is passed exactly as written, including its spelling. Changing the text
      ' changes which price book table is looked up.
      dblDimVal = Me.DataAccess.LookupPricingDim("Transom Rect. Wood - Tempring Triple H14-26", "0", dblDimVal, 0, lookupReturn, m_iPriceBookID)

      ' save the original value so that we can log it to the log file
      dOrigDimVal = dblDimVal
      ' The tempering amount is added to the Lite Price already held by the container, so it only
      ' makes sense after a base price was set. For example, a base of 120.00 plus a looked-up
      ' 35.50 stores 155.50, while the history records 35.50 with "+".
      dblDimVal += winPMC.GetPriceModValue("Lite Price")

      ' Load the dblDimVal into the price mod container price.
      winPMC.SetPriceModValue("Lite Price", dblDimVal)

      ' Call AddPricingHistory to log the calculations that are performed above.
      AddPricingHistory("Lite Price", dblDimVal, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "+", 74663, CSng(dOrigDimVal), False)

    End If


    ' The Double Sealed Unit rule adds its own table amount in the same way as the Triple rule
    ' above.
    If ((winProps.QV117_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit") _
                AndAlso IsVisible(winProps.Q117_DoorPanel_StandardGlazingMethod)) Then

      Dim dblDimVal As Single
      Dim dOrigDimVal As Single

      ' get the dimension-based value
        dblDimVal = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Unit, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
      Dim lookupReturn As WeltaRia.Data.PricingReturnCodes

      dblDimVal = Me.DataAccess.LookupPricingDim("Transom Rect. Wood - Tempring Double H14-26", "0", dblDimVal, 0, lookupReturn, m_iPriceBookID)

      ' save the original value so that we can log it to the log file
      dOrigDimVal = dblDimVal
      dblDimVal += winPMC.GetPriceModValue("Lite Price")

      ' Load the dblDimVal into the price mod container price.
      winPMC.SetPriceModValue("Lite Price", dblDimVal)

      ' Call AddPricingHistory to log the calculations that are performed above.
      AddPricingHistory("Lite Price", dblDimVal, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "+", 74666, CSng(dOrigDimVal), False)

    End If

  End Sub

    ''' <summary>
    ''' This method prices the transom lite from the H26-38 tables. A matching glazing-type rule
    ''' sets the Lite Price, and tempered glass then adds its amount through R74668.
    ''' </summary>
    <JitInPKCaching>
  Private Sub GeneratePriceMods_PB8_R74670(ByVal wrapProps As WrapInfo_PB8, _
            ByVal wsProps As WindowSetInfo_PB8, _
             ByVal winProps As WindowInfo_PB8, _
             ByVal gaProps As GrilleAppInfo_PB8, _
             ByVal winPMC As PriceModContainer, _
             ByVal iUnit As Integer)

    ' Only one glazing-type answer can match here too, so only one "=" rule sets the Lite Price
    ' per call.
    If ((winProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line") _
                AndAlso IsVisible(winProps.Q108_DoorPanel_DoorGlassFamily) _
                AndAlso (winProps.QV119_DoorPanel_StandardGlazingTypeAnswer = "Grey") _
                AndAlso IsVisible(winProps.Q119_DoorPanel_StandardGlazingType)) _
            OrElse ((winProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line") _
                AndAlso IsVisible(winProps.Q108_DoorPanel_DoorGlassFamily) _
                AndAlso (winProps.QV119_DoorPanel_StandardGlazingTypeAnswer = "Bronze") _
                AndAlso IsVisible(winProps.Q119_DoorPanel_StandardGlazingType)) Then

      Dim dblDimVal As Single
      Dim dOrigDimVal As Single

      ' get the dimension-based value
        dblDimVal = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Unit, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
      Dim lookupReturn As WeltaRia.Data.PricingReturnCodes

      ' This uses the same lookup as in R74665, but against the H26-38 table.
      dblDimVal = Me.DataAccess.LookupPricingDim("Transom Rect Wood Bronze Grey H26-38", "0", dblDimVal, 0, lookupReturn, m_iPriceBookID)

      ' save the original value so that we can log it to the log file
      dOrigDimVal = dblDimVal

      ' Load the dblDimVal into the price mod container price.
      winPMC.SetPriceModValue("Lite Price", dblDimVal)

      ' Call AddPricingHistory to log the calculations that are performed above.
      AddPricingHistory("Lite Price", dblDimVal, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 71444, CSng(dOrigDimVal), False)

    End If


    If ((winProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line") _
                AndAlso IsVisible(winProps.Q108_DoorPanel_DoorGlassFamily) _
                AndAlso (winProps.QV119_DoorPanel_StandardGlazingTypeAnswer = "Sandblast") _
                AndAlso IsVisible(winProps.Q119_DoorPanel_StandardGlazingType)) Then

      Dim dblDimVal As Single
      Dim dOrigDimVal As Single

      ' get the dimension-based value
        dblDimVal = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Unit, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
      Dim lookupReturn As WeltaRia.Data.PricingReturnCodes

      dblDimVal = Me.DataAccess.LookupPricingDim("Transom Rect Wood Sandblast H26-38", "0", dblDimVal, 0, lookupReturn, m_iPriceBookID)

      ' save the original value so that we can log it to the log file
      dOrigDimVal = dblDimVal

      ' Load the dblDimVal into the price mod container price.
      winPMC.SetPriceModValue("Lite Price", dblDimVal)

      ' Call AddPricingHistory to log the calculations that are performed above.
      AddPricingHistory("Lite Price", dblDimVal, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 71448, CSng(dOrigDimVal), False)

    End If


    If ((winProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line") _
                AndAlso IsVisible(winProps.Q108_DoorPanel_DoorGlassFamily) _
                AndAlso (winProps.QV119_DoorPanel_StandardGlazingTypeAnswer = "Pinhead") _
                AndAlso IsVisible(winProps.Q119_DoorPanel_StandardGlazingType)) Then

      Dim dblDimVal As Single
      Dim dOrigDimVal As Single

      ' get the dimension-based value
        dblDimVal = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Unit, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
      Dim lookupReturn As WeltaRia.Data.PricingReturnCodes

      dblDimVal = Me.DataAccess.LookupPricingDim("Transom Rect Wood Pinhead H26-38", "0", dblDimVal, 0, lookupReturn, m_iPriceBookID)

      ' save the original value so that we can log it to the log file
      dOrigDimVal = dblDimVal

      ' Load the dblDimVal into the price mod container price.
      winPMC.SetPriceModValue("Lite Price", dblDimVal)

      ' Call AddPricingHistory to log the calculations that are performed above.
      AddPricingHistory("Lite Price", dblDimVal, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 71452, CSng(dOrigDimVal), False)

    End If


    If ((winProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line") _
                AndAlso IsVisible(winProps.Q108_DoorPanel_DoorGlassFamily) _
                AndAlso (winProps.QV119_DoorPanel_StandardGlazingTypeAnswer = "Glue Chip") _
                AndAlso IsVisible(winProps.Q119_DoorPanel_StandardGlazingType)) Then

      Dim dblDimVal As Single
      Dim dOrigDimVal As Single

      ' get the dimension-based value
        dblDimVal = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Unit, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
      Dim lookupReturn As WeltaRia.Data.PricingReturnCodes

      dblDimVal = Me.DataAccess.LookupPricingDim("Transom Rect Wood Glue Chip H26-38", "0", dblDimVal, 0, lookupReturn, m_iPriceBookID)

      ' save the original value so that we can log it to the log file
      dOrigDimVal = dblDimVal

      ' Load the dblDimVal into the price mod container price.
      winPMC.SetPriceModValue("Lite Price", dblDimVal)

      ' Call AddPricingHistory to log the calculations that are performed above.
      AddPricingHistory("Lite Price", dblDimVal, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 71456, CSng(dOrigDimVal), False)

    End If


    ' Clear glass is priced only with a Triple Sealed Unit, as in R74665. Otherwise this method
    ' sets no Lite Price for Clear.
    If ((winProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line") _
                AndAlso IsVisible(winProps.Q108_DoorPanel_DoorGlassFamily) _
                AndAlso (winProps.QV117_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit") _
                AndAlso IsVisible(winProps.Q117_DoorPanel_StandardGlazingMethod) _
                AndAlso (winProps.QV119_DoorPanel_StandardGlazingTypeAnswer = "Clear") _
                AndAlso IsVisible(winProps.Q119_DoorPanel_StandardGlazingType)) Then

      Dim dblDimVal As Single
      Dim dOrigDimVal As Single

      ' get the dimension-based value
        dblDimVal = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Unit, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
      Dim lookupReturn As WeltaRia.Data.PricingReturnCodes

      dblDimVal = Me.DataAccess.LookupPricingDim("Transom Rect Wood Triple Low e H26-38", "0", dblDimVal, 0, lookupReturn, m_iPriceBookID)

      ' save the original value so that we can log it to the log file
      dOrigDimVal = dblDimVal

      ' Load the dblDimVal into the price mod container price.
      winPMC.SetPriceModValue("Lite Price", dblDimVal)

      ' Call AddPricingHistory to log the calculations that are performed above.
      AddPricingHistory("Lite Price", dblDimVal, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 71464, CSng(dOrigDimVal), False)

    End If


    ' This must stay after the set rules for the same reason as in R74665, because the tempering
    ' rules add to the price those rules store.
    If ((winProps.QV148_DoorPanel_StandardGlassStrengthAnswer = "Tempered") _
                AndAlso IsVisible(winProps.Q148_DoorPanel_StandardGlassStrength)) Then

      ' The tempering addition for this method reads from the H26-38 tables, and the glass family
      ' is not checked here either.
      GeneratePriceMods_PB8_R74668(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)

    End If
  End Sub


    ''' <summary>
    ''' This method adds the H26-38 tempering amount for the chosen sealed-unit method to the
    ''' current Lite Price. It never sets the price on its own.
    ''' </summary>
    <JitInPKCaching>
  Private Sub GeneratePriceMods_PB8_R74668(ByVal wrapProps As WrapInfo_PB8, _
            ByVal wsProps As WindowSetInfo_PB8, _
             ByVal winProps As WindowInfo_PB8, _
             ByVal gaProps As GrilleAppInfo_PB8, _
             ByVal winPMC As PriceModContainer, _
             ByVal iUnit As Integer)

    ' At most one of this rule and the Triple Sealed Unit rule below can match, because they test
    ' the same answer.
    If ((winProps.QV117_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit") _
                AndAlso IsVisible(winProps.Q117_DoorPanel_StandardGlazingMethod)) Then

      Dim dblDimVal As Single
      Dim dOrigDimVal As Single

      ' get the dimension-based value
        dblDimVal = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Unit, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
      Dim lookupReturn As WeltaRia.Data.PricingReturnCodes

      ' The H26-38 tempering tables are used here, and their names must match the price book
      ' entries character for character.
      dblDimVal = Me.DataAccess.LookupPricingDim("Transom Rect. Wood - Tempring Double H26-38", "0", dblDimVal, 0, lookupReturn, m_iPriceBookID)

      ' save the original value so that we can log it to the log file
      dOrigDimVal = dblDimVal
      ' As in R74664, this adds to the existing Lite Price instead of replacing it. The history
      ' logs only the looked-up increment, because dOrigDimVal was taken before the addition.
      dblDimVal += winPMC.GetPriceModValue("Lite Price")

      ' Load the dblDimVal into the price mod container price.
      winPMC.SetPriceModValue("Lite Price", dblDimVal)

      ' Call AddPricingHistory to log the calculations that are performed above.
      AddPricingHistory("Lite Price", dblDimVal, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "+", 74667, CSng(dOrigDimVal), False)

    End If


    ' The Triple Sealed Unit rule adds its amount to the Lite Price set by the R74670 rules.
    If ((winProps.QV117_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit") _
                AndAlso IsVisible(winProps.Q117_DoorPanel_StandardGlazingMethod)) Then

      Dim dblDimVal As Single
      Dim dOrigDimVal As Single

      ' get the dimension-based value
        dblDimVal = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Unit, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
      Dim lookupReturn As WeltaRia.Data.PricingReturnCodes

      dblDimVal = Me.DataAccess.LookupPricingDim("Transom Rect. Wood - Tempring Triple H26-38", "0", dblDimVal, 0, lookupReturn, m_iPriceBookID)

      ' save the original value so that we can log it to the log file
      dOrigDimVal = dblDimVal
      ' The addition works the same way as the Double Sealed Unit rule above. The logged value is
      ' the increment, and the stored value is the running total.
      dblDimVal += winPMC.GetPriceModValue("Lite Price")

      ' Load the dblDimVal into the price mod container price.
      winPMC.SetPriceModValue("Lite Price", dblDimVal)

      ' Call AddPricingHistory to log the calculations that are performed above.
      AddPricingHistory("Lite Price", dblDimVal, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "+", 74669, CSng(dOrigDimVal), False)

    End If

  End Sub

#End Region

End Class
