' Builds price modifiers for one window unit under pricing profile PB9, inside a partial class
' that also inherits shared pricing helpers. R77103 is the entry point here. It tests the unit's
' question answers, and an answer only counts when its question is visible. Depending on the
' result it either calls deeper routines such as R77136 or writes a price directly. Each priced
' step sets a named value on the PriceModContainer passed in, then logs it through
' AddPricingHistory with its lookup number. Several blocks write the same name one after another,
' so the order of the If blocks decides which value is written last; R77136 also caches
' custom-condition results on winProps.
Imports System.Linq
Imports System.Security.Cryptography
Imports WeltaRia.NonUI
Imports WeltaRia
Imports ScriptDataAccessInterfaces
Imports WeltaRia.VSAPKPromptLibrary
Imports WeltaRia.PKLibrary.GeneratedScript_Pricing

Partial Public Class GeneratedScript_Pricing
  Inherits WeltaRia.PKLibrary.NonCS_Pricing

#Region "Price Generation"

#Region "Code for Profile: PB9, Id: 9"

#Region "Generate Priced Entities"

  ''' <summary>
  ''' Prices "Pinhead Glass" in two writes: a flat amount first, then a value looked up by the
  ''' containing unit's width. Both writes go to the same name, and each is logged with its own
  ''' lookup id (78251, then 78252).
  ''' </summary>
  <WeltaRia.JitInPKCaching>
  Private Sub GeneratePriceMods_PB9_R77133(ByVal wsProps As WeltaRia.PKLibrary.GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As WeltaRia.PKLibrary.GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As WeltaRia.PKLibrary.GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As WeltaRia.PKLibrary.NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
    'Script 77133:  
    If True Then
      ' The total starts at zero, so the flat addition yields exactly the flat amount: 0 + 999998
      ' = 999998, which Single holds exactly.
      Dim fTotalPrice As Single = 0.0

      'Pricing Lookup 78251:  
      fTotalPrice += 999998 'flat
      ' Taken right after the value is computed, so the history entry's old value always equals
      ' the value just set.
      Dim fOldPriceValue As Single = fTotalPrice
      ' First write of "Pinhead Glass"; the width lookup below writes the same name again, after
      ' this one.
      winPMC.SetPriceModValue("Pinhead Glass", fTotalPrice)
      ' Records the write under lookup 78251; the "=" and -1 arguments are passed the same way in
      ' every history call in this class part.
      AddPricingHistory("Pinhead Glass", fTotalPrice, iUnit, -1, -1, -1, "=", 78251, fOldPriceValue, False)

      'Pricing Lookup 78252: tbs
      fTotalPrice = winPMC.ContainingUnit.Width
      ' The width replaces the running total instead of adding to it, and then becomes the key
      ' into the named table for the current price book (m_iPriceBookID).
      fTotalPrice = DataAccess.LookupPricingDim("Transom Ellipse Glass - Pinhead", "0", fTotalPrice, 0, Nothing, m_iPriceBookID)
      fOldPriceValue = fTotalPrice
      ' Second write to the same name, so the looked-up value is the one written last; history
      ' keeps both steps.
      winPMC.SetPriceModValue("Pinhead Glass", fTotalPrice)
      AddPricingHistory("Pinhead Glass", fTotalPrice, iUnit, -1, -1, -1, "=", 78252, fOldPriceValue, False)
    End If


  End Sub

  ''' <summary>
  ''' Same two-step shape as R77133, for "Triple Thermo": a flat write, then a write from the triple
  ''' Low E table keyed by the containing unit's width.
  ''' </summary>
  <WeltaRia.JitInPKCaching>
  Private Sub GeneratePriceMods_PB9_R77134(ByVal wsProps As WeltaRia.PKLibrary.GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As WeltaRia.PKLibrary.GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As WeltaRia.PKLibrary.GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As WeltaRia.PKLibrary.NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
    'Script 77134:  
    If True Then
      Dim fTotalPrice As Single = 0.0

      'Pricing Lookup 78253:  
      fTotalPrice += 999998 'flat
      Dim fOldPriceValue As Single = fTotalPrice
      winPMC.SetPriceModValue("Triple Thermo", fTotalPrice)
      AddPricingHistory("Triple Thermo", fTotalPrice, iUnit, -1, -1, -1, "=", 78253, fOldPriceValue, False)

      'Pricing Lookup 78254: tbs
      fTotalPrice = winPMC.ContainingUnit.Width
      ' Unit width is the key; the result overwrites the flat amount in fTotalPrice before the
      ' second write.
      fTotalPrice = DataAccess.LookupPricingDim("Transom Ellipse Glass - Triple LowE", "0", fTotalPrice, 0, Nothing, m_iPriceBookID)
      fOldPriceValue = fTotalPrice
      winPMC.SetPriceModValue("Triple Thermo", fTotalPrice)
      AddPricingHistory("Triple Thermo", fTotalPrice, iUnit, -1, -1, -1, "=", 78254, fOldPriceValue, False)
    End If


  End Sub

  ''' <summary>
  ''' Same two-step shape for "Sandblast Glass", ending with the value from the sandblast table
  ''' keyed by unit width.
  ''' </summary>
  <WeltaRia.JitInPKCaching>
  Private Sub GeneratePriceMods_PB9_R77135(ByVal wsProps As WeltaRia.PKLibrary.GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As WeltaRia.PKLibrary.GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As WeltaRia.PKLibrary.GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As WeltaRia.PKLibrary.NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
    'Script 77135:  
    If True Then
      Dim fTotalPrice As Single = 0.0

      'Pricing Lookup 78255:  
      fTotalPrice += 999998 'flat
      Dim fOldPriceValue As Single = fTotalPrice
      winPMC.SetPriceModValue("Sandblast Glass", fTotalPrice)
      AddPricingHistory("Sandblast Glass", fTotalPrice, iUnit, -1, -1, -1, "=", 78255, fOldPriceValue, False)

      'Pricing Lookup 78256: tbs
      fTotalPrice = winPMC.ContainingUnit.Width
      ' Unit width is the lookup key, read just above from winPMC.ContainingUnit.
      fTotalPrice = DataAccess.LookupPricingDim("Transom Ellipse Glass - Sandblast", "0", fTotalPrice, 0, Nothing, m_iPriceBookID)
      fOldPriceValue = fTotalPrice
      winPMC.SetPriceModValue("Sandblast Glass", fTotalPrice)
      AddPricingHistory("Sandblast Glass", fTotalPrice, iUnit, -1, -1, -1, "=", 78256, fOldPriceValue, False)
    End If


  End Sub

#End Region

#Region "Group Processing Functions"

#End Region

#Region "Split Block: R77103 - 3/3 Levels Before Model Split"

#Region "Choke Condition: 0,1"


  ''' <summary>
  ''' Entry routine for this split block. Every Script block below is a separate If with no Else, so
  ''' any number of them can fire for one unit, in the order written. If(cond, 1, 0) turns each test
  ''' into an Integer, and that Integer is then used as a Boolean: 1 means met, 0 means not met.
  ''' </summary>
  <WeltaRia.JitInPKCaching>
  Private Sub GeneratePriceMods_PB9_R77103(ByVal wsProps As WeltaRia.PKLibrary.GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As WeltaRia.PKLibrary.GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As WeltaRia.PKLibrary.GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As WeltaRia.PKLibrary.NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
    'Script 77103:  
    If If(winProps.QV66_Frame_TransomFrameMaterialAnswer = "Wood" AndAlso IsVisible(winProps.Q66_Frame_TransomFrameMaterial), 1, 0) Then 'If: 
      ' A wood transom frame routes pricing to R77136; the welded PVC test below cannot match the
      ' same answer.
      GeneratePriceMods_PB9_R77136(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    'Script 77137:  
    If If(winProps.QV66_Frame_TransomFrameMaterialAnswer = "Welded PVC" AndAlso IsVisible(winProps.Q66_Frame_TransomFrameMaterial), 1, 0) Then 'If: 
      ' A welded PVC transom frame routes to R77137 instead.
      GeneratePriceMods_PB9_R77137(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    'Script 78258:  
    If If(winProps.QV27_Frame_BrickmouldorNailFinAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q27_Frame_BrickmouldorNailFin), 1, 0) AndAlso If(winProps.QV27_Frame_BrickmouldorNailFinAnswer <> "None" AndAlso IsVisible(winProps.Q27_Frame_BrickmouldorNailFin), 1, 0) AndAlso If(winProps.QV27_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only" AndAlso IsVisible(winProps.Q27_Frame_BrickmouldorNailFin), 1, 0) Then 'If: 
      ' An always-true wrapper that gives each block its own scope, so fTotalPrice and
      ' fOldPriceValue can be declared again in every block.
      If True Then
        Dim fTotalPrice As Single = 0.0

        'Pricing Lookup 78258:  
        fTotalPrice += 999998 'flat
        ' Reached for any visible answer except "Unanswered", "None" and "Nail Fin Only", so every
        ' brickmould answer below passes here first and gets 999998 before its own block runs.
        Dim fOldPriceValue As Single = fTotalPrice
        winPMC.SetPriceModValue("Brickmould", fTotalPrice)
        AddPricingHistory("Brickmould", fTotalPrice, iUnit, -1, -1, -1, "=", 78258, fOldPriceValue, False)
      End If
    End If

    'Script 78259:  
    If If(winProps.QV27_Frame_BrickmouldorNailFinAnswer = "Wood Brickmould, Ext Sill 1 1/4""" AndAlso IsVisible(winProps.Q27_Frame_BrickmouldorNailFin), 1, 0) Then 'If: 
      ' Example: with "Wood Brickmould, Ext Sill 1 1/4"" visible, the block above has already
      ' written 999998 to "Brickmould". This block then writes 27, which becomes the last value
      ' written.
      If True Then
        Dim fTotalPrice As Single = 0.0

        'Pricing Lookup 78259:  
        fTotalPrice += 27 'flat
        Dim fOldPriceValue As Single = fTotalPrice
        winPMC.SetPriceModValue("Brickmould", fTotalPrice)
        AddPricingHistory("Brickmould", fTotalPrice, iUnit, -1, -1, -1, "=", 78259, fOldPriceValue, False)
      End If
    End If

    'Script 78260:  
    If If(winProps.QV27_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, Ext Sill 1 1/4""" AndAlso IsVisible(winProps.Q27_Frame_BrickmouldorNailFin), 1, 0) OrElse If(winProps.QV27_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, 1 1/2""" AndAlso IsVisible(winProps.Q27_Frame_BrickmouldorNailFin), 1, 0) Then 'If: 
      ' Either PVC capped wood brickmould answer also passes the earlier general brickmould test,
      ' so this block writes 61 after that 999998.
      If True Then
        Dim fTotalPrice As Single = 0.0

        'Pricing Lookup 78260:  
        fTotalPrice += 61 'flat
        Dim fOldPriceValue As Single = fTotalPrice
        winPMC.SetPriceModValue("Brickmould", fTotalPrice)
        AddPricingHistory("Brickmould", fTotalPrice, iUnit, -1, -1, -1, "=", 78260, fOldPriceValue, False)
      End If
    End If

    'Script 78261:  
    If If(winProps.QV27_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould, Ext Sill 1 1/4""" AndAlso IsVisible(winProps.Q27_Frame_BrickmouldorNailFin), 1, 0) OrElse If(winProps.QV27_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""" AndAlso IsVisible(winProps.Q27_Frame_BrickmouldorNailFin), 1, 0) OrElse If(winProps.QV27_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""" AndAlso IsVisible(winProps.Q27_Frame_BrickmouldorNailFin), 1, 0) Then 'If: 
      ' The three PVC brickmould answers share one flat amount, 83, written after the general
      ' 999998.
      If True Then
        Dim fTotalPrice As Single = 0.0

        'Pricing Lookup 78261:  
        fTotalPrice += 83 'flat
        Dim fOldPriceValue As Single = fTotalPrice
        winPMC.SetPriceModValue("Brickmould", fTotalPrice)
        AddPricingHistory("Brickmould", fTotalPrice, iUnit, -1, -1, -1, "=", 78261, fOldPriceValue, False)
      End If
    End If

    'Script 78262:  
    If If(winProps.QV27_Frame_BrickmouldorNailFinAnswer = "Nail Fin Only" AndAlso IsVisible(winProps.Q27_Frame_BrickmouldorNailFin), 1, 0) Then 'If: 
      ' "Nail Fin Only" is excluded from the general brickmould test, so this block is the only
      ' writer of "Nail Fin" in this routine, and it writes 37.
      If True Then
        Dim fTotalPrice As Single = 0.0

        'Pricing Lookup 78262:  
        fTotalPrice += 37 'flat
        Dim fOldPriceValue As Single = fTotalPrice
        winPMC.SetPriceModValue("Nail Fin", fTotalPrice)
        AddPricingHistory("Nail Fin", fTotalPrice, iUnit, -1, -1, -1, "=", 78262, fOldPriceValue, False)
      End If
    End If

    'Script 77943:  
    If If(winProps.QV63_DoorPanel_StandardGlazingTypeAnswer = "Custom Door Glass" AndAlso IsVisible(winProps.Q63_DoorPanel_StandardGlazingType), 1, 0) OrElse If(winProps.QV63_DoorPanel_StandardGlazingTypeAnswer = "Chinchilla" AndAlso IsVisible(winProps.Q63_DoorPanel_StandardGlazingType), 1, 0) OrElse If(winProps.QV63_DoorPanel_StandardGlazingTypeAnswer = "Niagara" AndAlso IsVisible(winProps.Q63_DoorPanel_StandardGlazingType), 1, 0) Then 'If: 
      ' Any of the three listed glazing type answers writes the same flat amount to "Custom Glass
      ' Price".
      If True Then
        Dim fTotalPrice As Single = 0.0

        'Pricing Lookup 77943:  
        fTotalPrice += 999998 'flat
        Dim fOldPriceValue As Single = fTotalPrice
        winPMC.SetPriceModValue("Custom Glass Price", fTotalPrice)
        AddPricingHistory("Custom Glass Price", fTotalPrice, iUnit, -1, -1, -1, "=", 77943, fOldPriceValue, False)
      End If
    End If


  End Sub

  ''' <summary>
  ''' Called for wood transom frames. It routes by door-panel glazing type, glazing method and
  ''' toplite height to further routines. It then writes capping and frame extension prices
  ''' directly, each flat write followed by a write from a table keyed by frame width.
  ''' </summary>
  <WeltaRia.JitInPKCaching>
  Private Sub GeneratePriceMods_PB9_R77136(ByVal wsProps As WeltaRia.PKLibrary.GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As WeltaRia.PKLibrary.GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As WeltaRia.PKLibrary.GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As WeltaRia.PKLibrary.NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
    'Script 77136:  
    If If(winProps.QV63_DoorPanel_StandardGlazingTypeAnswer = "Bronze" AndAlso IsVisible(winProps.Q63_DoorPanel_StandardGlazingType), 1, 0) Then 'If: 
      ' At most one glazing type test in this routine can match a given answer; the glazing method
      ' tests are separate and can fire as well.
      GeneratePriceMods_PB9_R77440(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    'Script 77441:  
    If If(winProps.QV64_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit" AndAlso IsVisible(winProps.Q64_DoorPanel_StandardGlazingMethod), 1, 0) AndAlso If(winProps.QV65_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" AndAlso IsVisible(winProps.Q65_DoorPanel_EnergeticGlass), 1, 0) Then 'If: 
      ' Both conditions must hold: a double sealed unit with Low E/Argon energetic glass, each
      ' question visible.
      GeneratePriceMods_PB9_R77441(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    'Script 77442:  
    If If(winProps.QV63_DoorPanel_StandardGlazingTypeAnswer = "Glue Chip" AndAlso IsVisible(winProps.Q63_DoorPanel_StandardGlazingType), 1, 0) Then 'If: 
      GeneratePriceMods_PB9_R77442(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    'Script 77443:  
    If If(winProps.QV63_DoorPanel_StandardGlazingTypeAnswer = "Grey" AndAlso IsVisible(winProps.Q63_DoorPanel_StandardGlazingType), 1, 0) Then 'If: 
      GeneratePriceMods_PB9_R77443(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    'Script 77444:  
    If If(winProps.QV63_DoorPanel_StandardGlazingTypeAnswer = "Pinhead" AndAlso IsVisible(winProps.Q63_DoorPanel_StandardGlazingType), 1, 0) Then 'If: 
      GeneratePriceMods_PB9_R77444(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    'Script 77445:  
    If If(winProps.QV63_DoorPanel_StandardGlazingTypeAnswer = "Sandblast" AndAlso IsVisible(winProps.Q63_DoorPanel_StandardGlazingType), 1, 0) Then 'If: 
      GeneratePriceMods_PB9_R77445(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    'Script 77446:  
    If If(winProps.QV64_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit" AndAlso IsVisible(winProps.Q64_DoorPanel_StandardGlazingMethod), 1, 0) AndAlso If(winProps.QV65_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" AndAlso IsVisible(winProps.Q65_DoorPanel_EnergeticGlass), 1, 0) Then 'If: 
      ' Same pairing as the double sealed test, but with a triple sealed unit.
      GeneratePriceMods_PB9_R77446(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    'Script 77447:  
    If winProps.CFNotSet_isTopliteHeight61199 Then
      ' CustomCondition is evaluated only while the NotSet flag is still True; the result is
      ' stored on winProps so later calls with the same winProps reuse it.
      winProps.CF_isTopliteHeight61199 = CustomCondition("isTopliteHeight(6|11.99)", New WeltaRia.PKLibrary.NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
      ' Clearing the flag after storing the result is what stops the condition from being
      ' evaluated again on the next call.
      winProps.CFNotSet_isTopliteHeight61199 = False
    End If
    ' Uses the cached result, whether it was computed just now or on an earlier call.
    If winProps.CF_isTopliteHeight61199 Then 'If: Then
      GeneratePriceMods_PB9_R77447(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    'Script 77448:  
    If winProps.CFNotSet_isTopliteHeight121999 Then
      ' Same cache-then-flag pattern, with its own pair of fields for this height condition.
      winProps.CF_isTopliteHeight121999 = CustomCondition("isTopliteHeight(12|19.99)", New WeltaRia.PKLibrary.NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
      winProps.CFNotSet_isTopliteHeight121999 = False
    End If
    If winProps.CF_isTopliteHeight121999 Then 'If: Then
      GeneratePriceMods_PB9_R77448(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    'Script 77449:  
    If winProps.CFNotSet_isTopliteHeight202799 Then
      ' Same caching pattern; each condition keeps separate CF_ and CFNotSet_ fields, so results
      ' never mix.
      winProps.CF_isTopliteHeight202799 = CustomCondition("isTopliteHeight(20|27.99)", New WeltaRia.PKLibrary.NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
      winProps.CFNotSet_isTopliteHeight202799 = False
    End If
    If winProps.CF_isTopliteHeight202799 Then 'If: Then
      GeneratePriceMods_PB9_R77449(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    'Script 77450:  
    If winProps.CFNotSet_isTopliteHeight2836 Then
      ' Same caching pattern for the last height condition.
      winProps.CF_isTopliteHeight2836 = CustomCondition("isTopliteHeight(28|36)", New WeltaRia.PKLibrary.NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
      winProps.CFNotSet_isTopliteHeight2836 = False
    End If
    If winProps.CF_isTopliteHeight2836 Then 'If: Then
      GeneratePriceMods_PB9_R77450(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    'Script 78298:  
    If If(winProps.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q18_Frame_InteriorFrameMaterial), 1, 0) Then 'If: 
      ' Shares its condition with Script 78300 below, so both fire together: this flat write comes
      ' first, then the frame-width lookup writes "Interior Capping" again.
      If True Then
        Dim fTotalPrice As Single = 0.0

        'Pricing Lookup 78298:  
        fTotalPrice += 999998 'flat
        Dim fOldPriceValue As Single = fTotalPrice
        winPMC.SetPriceModValue("Interior Capping", fTotalPrice)
        AddPricingHistory("Interior Capping", fTotalPrice, iUnit, -1, -1, -1, "=", 78298, fOldPriceValue, False)
      End If
    End If

    'Script 78299:  
    If If(winProps.QV40_Frame_ExteriorFrameMaterialAnswer = "PVC" AndAlso IsVisible(winProps.Q40_Frame_ExteriorFrameMaterial), 1, 0) OrElse If(winProps.QV40_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside" AndAlso IsVisible(winProps.Q40_Frame_ExteriorFrameMaterial), 1, 0) Then 'If: 
      ' Covers both exterior materials with one flat write; Script 78301 or 78302 then writes
      ' "Exterior Capping" again from its own table.
      If True Then
        Dim fTotalPrice As Single = 0.0

        'Pricing Lookup 78299:  
        fTotalPrice += 999998 'flat
        Dim fOldPriceValue As Single = fTotalPrice
        winPMC.SetPriceModValue("Exterior Capping", fTotalPrice)
        AddPricingHistory("Exterior Capping", fTotalPrice, iUnit, -1, -1, -1, "=", 78299, fOldPriceValue, False)
      End If
    End If

    'Script 78300:  
    If If(winProps.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q18_Frame_InteriorFrameMaterial), 1, 0) Then 'If: 
      If True Then
        Dim fTotalPrice As Single = 0.0

        'Pricing Lookup 78300: tbs
        fTotalPrice = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.eTotalOutsideDimension, RoundingDirections.eNORMAL, 0.01, RoundingDirections.eNORMAL, 0.01, "Frame Width")
        ' The key is the "Frame Width" from CalculateOtherPricingVariable on the total outside
        ' dimension set, with normal rounding and 0.01 passed for both rounding pairs.
        fTotalPrice = DataAccess.LookupPricingDim("Transom Rect Interior Capping Wood", "0", fTotalPrice, 0, Nothing, m_iPriceBookID)
        Dim fOldPriceValue As Single = fTotalPrice
        winPMC.SetPriceModValue("Interior Capping", fTotalPrice)
        AddPricingHistory("Interior Capping", fTotalPrice, iUnit, -1, -1, -1, "=", 78300, fOldPriceValue, False)
      End If
    End If

    'Script 78301:  
    If If(winProps.QV40_Frame_ExteriorFrameMaterialAnswer = "PVC" AndAlso IsVisible(winProps.Q40_Frame_ExteriorFrameMaterial), 1, 0) Then 'If: 
      If True Then
        Dim fTotalPrice As Single = 0.0

        'Pricing Lookup 78301: tbs
        fTotalPrice = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.eTotalOutsideDimension, RoundingDirections.eNORMAL, 0.01, RoundingDirections.eNORMAL, 0.01, "Frame Width")
        ' Same frame-width key as the interior capping lookup, but read from the PVC exterior
        ' table.
        fTotalPrice = DataAccess.LookupPricingDim("Transom Rect Exterior Capping PVC", "0", fTotalPrice, 0, Nothing, m_iPriceBookID)
        Dim fOldPriceValue As Single = fTotalPrice
        winPMC.SetPriceModValue("Exterior Capping", fTotalPrice)
        AddPricingHistory("Exterior Capping", fTotalPrice, iUnit, -1, -1, -1, "=", 78301, fOldPriceValue, False)
      End If
    End If

    'Script 78302:  
    If If(winProps.QV40_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside" AndAlso IsVisible(winProps.Q40_Frame_ExteriorFrameMaterial), 1, 0) Then 'If: 
      If True Then
        Dim fTotalPrice As Single = 0.0

        'Pricing Lookup 78302: tbs
        fTotalPrice = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.eTotalOutsideDimension, RoundingDirections.eNORMAL, 0.01, RoundingDirections.eNORMAL, 0.01, "Frame Width")
        ' Same frame-width key, read from the aluminum exterior table; only the aluminum answer
        ' reaches here.
        fTotalPrice = DataAccess.LookupPricingDim("Transom Rect Exterior Capping Aluminum", "0", fTotalPrice, 0, Nothing, m_iPriceBookID)
        Dim fOldPriceValue As Single = fTotalPrice
        winPMC.SetPriceModValue("Exterior Capping", fTotalPrice)
        AddPricingHistory("Exterior Capping", fTotalPrice, iUnit, -1, -1, -1, "=", 78302, fOldPriceValue, False)
      End If
    End If

    'Script 78257:  
    If If(winProps.QV30_Frame_OtherJambExtensionWidthAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q30_Frame_OtherJambExtensionWidth), 1, 0) Then 'If: 
      ' Any visible answer other than "Unanswered" triggers this block, whatever extension width
      ' was chosen.
      If True Then
        Dim fTotalPrice As Single = 0.0

        'Pricing Lookup 78257:  
        fTotalPrice += 999998 'flat
        Dim fOldPriceValue As Single = fTotalPrice
        ' This routine writes "Interior Frame Extension" only here, with the flat amount.
        winPMC.SetPriceModValue("Interior Frame Extension", fTotalPrice)
        AddPricingHistory("Interior Frame Extension", fTotalPrice, iUnit, -1, -1, -1, "=", 78257, fOldPriceValue, False)
      End If
    End If


  End Sub

#End Region

#Region "Switch Processing Code"

#End Region

#End Region

#End Region

#End Region 'Price Generation

End Class 'GeneratedScript_Pricing
