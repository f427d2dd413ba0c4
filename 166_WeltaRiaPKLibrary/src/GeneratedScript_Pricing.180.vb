' Sets price mod values for one window unit in price book 7 through a set of rule methods, each
' writing into the PriceModContainer it is given. A rule reads answers and cached condition flags
' from the WindowInfo_PB7 and derives a value. That value is either a fixed constant or a
' dimension-table lookup keyed on the unit's frame width. The rule then passes the same value to
' SetPriceModValue on winPMC and to AddPricingHistory, along with an integer that differs per
' branch. Within a method, branches run in order and every match calls SetPriceModValue again for
' the same mod name, so the last matching branch makes the final call. Custom condition results
' are cached on the WindowInfo_PB7 object, so rules that test the same condition share one
' evaluation per window object.
Imports WeltaRia.Common
Imports WeltaRia.Data
Imports System


' Partial Class
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing


#Region "     _PriceMod_ Functions which set pricing variables   "

    '******************************************************************************
    ' Generated pricing mod functions.  For each price/cost book, these routines 
    ' can be called to set variable price mods according to the pricing engine 
    ' script and the specified unit info.  The WinPMC is the target of the
    ' function - what we are essentially doing is populating a product library object
    ' for the unit based on the pricing engine script.
    '******************************************************************************

    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R63250(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' Sets the "Sandblast Glass" mod by writing 999999 first, then writing again from the
        ' "Transom Rect Sandblast Wood" table for each toplite-height condition that holds.
        ' Example: if only isTopliteHeight(12|19.99) is true, the container receives 999999 and
        ' then the H12 lookup, and history gets two entries, 64154 then 64156. If no condition
        ' holds, 999999 is the only value written.
        Dim appliedValue, modValue As Single
        ' The If True block always runs, so every call writes the constant before any condition is
        ' tested; without it this method would make no call for the mod when no height range
        ' matches.
        If True Then
            modValue = 0
            modValue += 999999
            ' appliedValue is a straight copy of modValue here, in line with the "=" operator
            ' recorded in history, so both history arguments carry the same number.
            appliedValue = modValue
            winPMC.SetPriceModValue("Sandblast Glass", modValue)
            ' History records the mod name, unit index iUnit, the value, the operator and a
            ' branch-specific integer, so each write can be traced to the branch that made it; the
            ' -1 and NotSpecified arguments are the same in every call in this file.
            AddPricingHistory("Sandblast Glass", modValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 64154, appliedValue, False)
        End If
        ' The CFNotSet flag guards a lazy cache: the custom condition runs only the first time it
        ' is needed for this WindowInfo_PB7, its result is stored in the matching CF_ field, and
        ' the flag is cleared so later rules reuse the stored result. The parameter object hands
        ' the container and m_iPriceBookID to the evaluator.
        If winProps.CFNotSet_isTopliteHeight61199 Then
            winProps.CF_isTopliteHeight61199 = CustomCondition("isTopliteHeight(6|11.99)", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight61199 = False
        End If
        If winProps.CF_isTopliteHeight61199 Then
            ' Frame width is taken from the Frame dimension set with Up rounding and a 0.01 step
            ' passed for both rounding arguments, then used as the lookup key.
            modValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Frame, RoundingDirections.Up, 0.01, RoundingDirections.Up, 0.01, "Frame Width")
            ' The lookup result overwrites modValue, so the frame width is not kept. The table
            ' name selects the height band: the unsuffixed name serves the 6|11.99 band, and the
            ' H12, H20 and H28 suffixes serve the others. The "0" and 0 arguments are fixed in
            ' every lookup here.
            modValue = DataAccess.LookupPricingDim("Transom Rect Sandblast Wood", "0", modValue, 0, Nothing, m_iPriceBookID)
            appliedValue = modValue
            winPMC.SetPriceModValue("Sandblast Glass", modValue)
            AddPricingHistory("Sandblast Glass", modValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 64155, appliedValue, False)
        End If
        ' Nothing in this method stops more than one height branch from running; if two conditions
        ' were true, both would write and the later branch makes the final SetPriceModValue call.
        If winProps.CFNotSet_isTopliteHeight121999 Then
            winProps.CF_isTopliteHeight121999 = CustomCondition("isTopliteHeight(12|19.99)", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight121999 = False
        End If
        If winProps.CF_isTopliteHeight121999 Then
            modValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Frame, RoundingDirections.Up, 0.01, RoundingDirections.Up, 0.01, "Frame Width")
            modValue = DataAccess.LookupPricingDim("Transom Rect Sandblast Wood H12", "0", modValue, 0, Nothing, m_iPriceBookID)
            appliedValue = modValue
            winPMC.SetPriceModValue("Sandblast Glass", modValue)
            AddPricingHistory("Sandblast Glass", modValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 64156, appliedValue, False)
        End If
        If winProps.CFNotSet_isTopliteHeight202799 Then
            winProps.CF_isTopliteHeight202799 = CustomCondition("isTopliteHeight(20|27.99)", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight202799 = False
        End If
        If winProps.CF_isTopliteHeight202799 Then
            modValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Frame, RoundingDirections.Up, 0.01, RoundingDirections.Up, 0.01, "Frame Width")
            modValue = DataAccess.LookupPricingDim("Transom Rect Sandblast Wood H20", "0", modValue, 0, Nothing, m_iPriceBookID)
            appliedValue = modValue
            winPMC.SetPriceModValue("Sandblast Glass", modValue)
            AddPricingHistory("Sandblast Glass", modValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 64157, appliedValue, False)
        End If
        ' The top band is written as 28|36 with no .99 ending, unlike the three lower bands, and
        ' its field name follows that string.
        If winProps.CFNotSet_isTopliteHeight2836 Then
            winProps.CF_isTopliteHeight2836 = CustomCondition("isTopliteHeight(28|36)", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight2836 = False
        End If
        If winProps.CF_isTopliteHeight2836 Then
            modValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Frame, RoundingDirections.Up, 0.01, RoundingDirections.Up, 0.01, "Frame Width")
            modValue = DataAccess.LookupPricingDim("Transom Rect Sandblast Wood H28", "0", modValue, 0, Nothing, m_iPriceBookID)
            appliedValue = modValue
            winPMC.SetPriceModValue("Sandblast Glass", modValue)
            AddPricingHistory("Sandblast Glass", modValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 64158, appliedValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the Sandblast rule for the "Triple Thermo" mod, using the "Transom Rect Triple LowE
    ''' Wood" tables and history numbers 64276 to 64280. It reads the same four cached condition
    ''' fields, so calling it after R63250 on the same winProps triggers no new CustomCondition
    ''' evaluation.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R63251(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim appliedValue, modValue As Single
        If True Then
            modValue = 0
            modValue += 999999
            appliedValue = modValue
            winPMC.SetPriceModValue("Triple Thermo", modValue)
            AddPricingHistory("Triple Thermo", modValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 64276, appliedValue, False)
        End If
        ' If R63250 has already run for this winProps, this flag is cleared and the cached CF_
        ' value is used directly.
        If winProps.CFNotSet_isTopliteHeight61199 Then
            winProps.CF_isTopliteHeight61199 = CustomCondition("isTopliteHeight(6|11.99)", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight61199 = False
        End If
        ' The lookup key is again the rounded frame width, so the two rules differ only in table
        ' name, mod name and history number.
        If winProps.CF_isTopliteHeight61199 Then
            modValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Frame, RoundingDirections.Up, 0.01, RoundingDirections.Up, 0.01, "Frame Width")
            modValue = DataAccess.LookupPricingDim("Transom Rect Triple LowE Wood", "0", modValue, 0, Nothing, m_iPriceBookID)
            appliedValue = modValue
            winPMC.SetPriceModValue("Triple Thermo", modValue)
            AddPricingHistory("Triple Thermo", modValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 64277, appliedValue, False)
        End If
        If winProps.CFNotSet_isTopliteHeight121999 Then
            winProps.CF_isTopliteHeight121999 = CustomCondition("isTopliteHeight(12|19.99)", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight121999 = False
        End If
        If winProps.CF_isTopliteHeight121999 Then
            modValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Frame, RoundingDirections.Up, 0.01, RoundingDirections.Up, 0.01, "Frame Width")
            modValue = DataAccess.LookupPricingDim("Transom Rect Triple LowE Wood H12", "0", modValue, 0, Nothing, m_iPriceBookID)
            appliedValue = modValue
            winPMC.SetPriceModValue("Triple Thermo", modValue)
            AddPricingHistory("Triple Thermo", modValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 64278, appliedValue, False)
        End If
        If winProps.CFNotSet_isTopliteHeight202799 Then
            winProps.CF_isTopliteHeight202799 = CustomCondition("isTopliteHeight(20|27.99)", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight202799 = False
        End If
        If winProps.CF_isTopliteHeight202799 Then
            modValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Frame, RoundingDirections.Up, 0.01, RoundingDirections.Up, 0.01, "Frame Width")
            modValue = DataAccess.LookupPricingDim("Transom Rect Triple LowE Wood H20", "0", modValue, 0, Nothing, m_iPriceBookID)
            appliedValue = modValue
            winPMC.SetPriceModValue("Triple Thermo", modValue)
            AddPricingHistory("Triple Thermo", modValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 64279, appliedValue, False)
        End If
        If winProps.CFNotSet_isTopliteHeight2836 Then
            winProps.CF_isTopliteHeight2836 = CustomCondition("isTopliteHeight(28|36)", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight2836 = False
        End If
        If winProps.CF_isTopliteHeight2836 Then
            modValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Frame, RoundingDirections.Up, 0.01, RoundingDirections.Up, 0.01, "Frame Width")
            modValue = DataAccess.LookupPricingDim("Transom Rect Triple LowE Wood H28", "0", modValue, 0, Nothing, m_iPriceBookID)
            appliedValue = modValue
            winPMC.SetPriceModValue("Triple Thermo", modValue)
            AddPricingHistory("Triple Thermo", modValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 64280, appliedValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Sets "Base Price" from one of two frame-width tables chosen by the jamb answers: the 4-5
    ''' table for the smaller answers and the 6-7 table for the larger ones. If no answer matches,
    ''' this rule makes no SetPriceModValue call and adds no history entry.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R66069(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim appliedValue, modValue As Single
        ' Answers are matched against literal strings in which a doubled quote is one inch mark,
        ' so "5 3/8""" means 5 3/8 followed by a single ". The QV25 strings include the "(Standard
        ' Jamb Width - No Extension)" text, so any change to that answer wording stops them
        ' matching.
        If winProps.QV25_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)" OrElse winProps.QV25_Frame_JambWidthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "4 9/16""" Then
            modValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Frame, RoundingDirections.Up, 0.01, RoundingDirections.Up, 0.01, "Frame Width")
            ' The unsuffixed 4-5 table belongs to this rule; the H12, H20 and H28 variants are
            ' used by the three rules that follow.
            modValue = DataAccess.LookupPricingDim("Transom Rect Base Price 4-5", "0", modValue, 0, Nothing, m_iPriceBookID)
            appliedValue = modValue
            winPMC.SetPriceModValue("Base Price", modValue)
            AddPricingHistory("Base Price", modValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 64115, appliedValue, False)
        End If
        ' The two tests are separate Ifs, not ElseIf. Example: with QV25 = "5 3/8"" and QV39 = "7
        ' 1/2"", both blocks run, history records 64115 then 64120, and the 6-7 lookup makes the
        ' last SetPriceModValue call.
        If winProps.QV25_Frame_JambWidthAnswer = "6 5/8"" (Standard Jamb Width - No Extension)" OrElse winProps.QV25_Frame_JambWidthAnswer = "7 1/4"" (Standard Jamb Width - No Extension)" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            modValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Frame, RoundingDirections.Up, 0.01, RoundingDirections.Up, 0.01, "Frame Width")
            modValue = DataAccess.LookupPricingDim("Transom Rect Base Price 6-7", "0", modValue, 0, Nothing, m_iPriceBookID)
            appliedValue = modValue
            winPMC.SetPriceModValue("Base Price", modValue)
            AddPricingHistory("Base Price", modValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 64120, appliedValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Same jamb-based selection as R66069, but against the H12 tables, with history numbers 64117
    ''' and 64121.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R66070(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim appliedValue, modValue As Single
        ' The order of answers inside these OrElse chains differs between the four Base Price
        ' rules, but OrElse only stops at the first true test, so the set of matching inputs is
        ' the same.
        If winProps.QV25_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)" OrElse winProps.QV25_Frame_JambWidthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "4 9/16""" Then
            modValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Frame, RoundingDirections.Up, 0.01, RoundingDirections.Up, 0.01, "Frame Width")
            modValue = DataAccess.LookupPricingDim("Transom Rect Base Price 4-5 H12", "0", modValue, 0, Nothing, m_iPriceBookID)
            appliedValue = modValue
            winPMC.SetPriceModValue("Base Price", modValue)
            AddPricingHistory("Base Price", modValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 64117, appliedValue, False)
        End If
        ' Here 7 1/4 is tested before 7 1/2, the reverse of R66069; the result is unchanged.
        If winProps.QV25_Frame_JambWidthAnswer = "6 5/8"" (Standard Jamb Width - No Extension)" OrElse winProps.QV25_Frame_JambWidthAnswer = "7 1/4"" (Standard Jamb Width - No Extension)" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/2""" Then
            modValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Frame, RoundingDirections.Up, 0.01, RoundingDirections.Up, 0.01, "Frame Width")
            modValue = DataAccess.LookupPricingDim("Transom Rect Base Price 6-7 H12", "0", modValue, 0, Nothing, m_iPriceBookID)
            appliedValue = modValue
            winPMC.SetPriceModValue("Base Price", modValue)
            AddPricingHistory("Base Price", modValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 64121, appliedValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Same selection against the H20 tables, with history numbers 64118 and 64122.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R66071(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim appliedValue, modValue As Single
        ' QV39 "4 9/16"" is tested before "5 3/8"" here, which changes evaluation order only.
        If winProps.QV25_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)" OrElse winProps.QV25_Frame_JambWidthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "4 9/16""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            modValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Frame, RoundingDirections.Up, 0.01, RoundingDirections.Up, 0.01, "Frame Width")
            modValue = DataAccess.LookupPricingDim("Transom Rect Base Price 4-5 H20", "0", modValue, 0, Nothing, m_iPriceBookID)
            appliedValue = modValue
            winPMC.SetPriceModValue("Base Price", modValue)
            AddPricingHistory("Base Price", modValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 64118, appliedValue, False)
        End If
        ' As in the other Base Price rules, a unit whose QV25 and QV39 answers fall in different
        ' groups gets both writes, and the 6-7 value comes last.
        If winProps.QV25_Frame_JambWidthAnswer = "6 5/8"" (Standard Jamb Width - No Extension)" OrElse winProps.QV25_Frame_JambWidthAnswer = "7 1/4"" (Standard Jamb Width - No Extension)" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/2""" Then
            modValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Frame, RoundingDirections.Up, 0.01, RoundingDirections.Up, 0.01, "Frame Width")
            modValue = DataAccess.LookupPricingDim("Transom Rect Base Price 6-7 H20", "0", modValue, 0, Nothing, m_iPriceBookID)
            appliedValue = modValue
            winPMC.SetPriceModValue("Base Price", modValue)
            AddPricingHistory("Base Price", modValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 64122, appliedValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Same selection against the H28 tables, with history numbers 64119 and 64123. Which of the
    ''' four Base Price rules applies is decided by the caller; nothing in these methods checks
    ''' height.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R66072(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim appliedValue, modValue As Single
        ' The jamb answer sets are identical to those in R66071, so a unit matching here would
        ' match the same branch in every Base Price rule.
        If winProps.QV25_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)" OrElse winProps.QV25_Frame_JambWidthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "4 9/16""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            modValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Frame, RoundingDirections.Up, 0.01, RoundingDirections.Up, 0.01, "Frame Width")
            modValue = DataAccess.LookupPricingDim("Transom Rect Base Price 4-5 H28", "0", modValue, 0, Nothing, m_iPriceBookID)
            appliedValue = modValue
            winPMC.SetPriceModValue("Base Price", modValue)
            AddPricingHistory("Base Price", modValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 64119, appliedValue, False)
        End If
        ' When only this branch matches, Base Price is set once from the 6-7 H28 table and history
        ' gets the single entry 64123.
        If winProps.QV25_Frame_JambWidthAnswer = "6 5/8"" (Standard Jamb Width - No Extension)" OrElse winProps.QV25_Frame_JambWidthAnswer = "7 1/4"" (Standard Jamb Width - No Extension)" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/2""" Then
            modValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Frame, RoundingDirections.Up, 0.01, RoundingDirections.Up, 0.01, "Frame Width")
            modValue = DataAccess.LookupPricingDim("Transom Rect Base Price 6-7 H28", "0", modValue, 0, Nothing, m_iPriceBookID)
            appliedValue = modValue
            winPMC.SetPriceModValue("Base Price", modValue)
            AddPricingHistory("Base Price", modValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 64123, appliedValue, False)
        End If
    End Sub

#End Region 'Generated Price Mods

End Class
