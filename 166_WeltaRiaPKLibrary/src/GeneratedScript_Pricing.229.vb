' Builds glass-related price modifiers for one window unit and stores them in its
' PriceModContainer. Lookup routines take a glass measurement, price it from a named table and
' assign the amount. They pick the table by series ID and by whether frame height is at most or
' above 81.5. Small dispatcher routines route by series or product type to those lookups.
' Multiplier routines scale ten existing modifiers in place by 2, 3 or 4, so where they sit in the
' call order relative to the lookups decides the result. Each change is logged through
' AddPricingHistory, with "=" for assignments and "x" for multiplications.
Imports System.Math
Imports WeltaRia
'PRODUCT TYPE: VSA 
'PROCEDURE TYPE: Pricing Mod 
Partial Public Class GeneratedScript_Pricing
	Inherits NonCS_Pricing

    ''' <summary>
    ''' Sets "Prime LowE Glass" for every unit, with no series or height test, from a single table.
    ''' The looked-up amount replaces whatever the container held for that name. The R89463, R89476
    ''' and R89483 routines in this class also scale this name, so if they run afterwards they
    ''' multiply this result.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R90377(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The If True block only scopes the two locals; its body always runs.
        If True Then
            Dim dGlassPriceModValueBEFORE As Single
            Dim dGlassPriceModValue As Single
            ' CalculateOtherPricingVariable receives the unit that owns winPMC, Nothing as its
            ' second argument, the glass dimension set, and UpToNearest rounding with a 0.01 step
            ' for both rounding pairs; the string names the variable it returns.
            dGlassPriceModValue = Me.CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Glass, RoundingDirections.UpToNearest, 0.01, RoundingDirections.UpToNearest, 0.01, "GlassWidthCalculated")
            ' The measured glass value is passed to LookupPricingDim as the dimension to look up,
            ' with "0", 0.0F and 0 as the other keys and m_iPriceBookID choosing the price book.
            ' The result overwrites the measurement, so from here the local holds a price amount
            ' rather than a size.
            dGlassPriceModValue = Me.DataAccess.LookupPricingDim("2023 PVC WS Glass Option Prime LowE 610", "0", dGlassPriceModValue, 0.0F, 0, Me.m_iPriceBookID)
            ' For "=" entries the before-value is captured after the lookup, so the history row
            ' shows the same amount in both value fields.
            dGlassPriceModValueBEFORE = dGlassPriceModValue
            winPMC.SetPriceModValue("Prime LowE Glass", dGlassPriceModValue)
            ' History gets the modifier name, the new value, the unit index, -1 for the sub-unit
            ' arguments, the "=" operator, a fixed number unique to this block, the before-value
            ' and False.
            AddPricingHistory("Prime LowE Glass", dGlassPriceModValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", 90378, dGlassPriceModValueBEFORE, False)
        End If
    End Sub

	''' <summary>
	''' Routes stock LowE-Plus pricing by series: IDs 21 and 22 go to R89698, 23 and 24 to R89697,
	''' and any other series leaves the modifier untouched. The two tests share no ID, so at most
	''' one target runs. Putting an ID in both would set the same name twice, with the second
	''' assignment kept.
	''' </summary>
	<WeltaRia.JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R89460(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 Then
			GeneratePriceMods_PB9_R89698(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		If winProps.iSeriesID = 24 OrElse winProps.iSeriesID = 23 Then
			GeneratePriceMods_PB9_R89697(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub

	''' <summary>
	''' Sets "LowE-Plus Glass - Stock" for series 21 and 22 from one of two tables chosen by frame
	''' height.
	''' </summary>
	<WeltaRia.JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R89698(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		' The threshold is inclusive here. A frame height of exactly 81.5 takes this branch and
		' the "610" table, while 81.6 takes the "80" table below.
		If winProps.DV3_FrameHeightValue <= 81.5 Then
			Dim dGlassPriceModValueBEFORE As Single
			Dim dGlassPriceModValue As Single
			' The glass-measurement call is repeated in every branch of every lookup routine
			' rather than shared, so a change to its rounding has to be made in each copy.
			dGlassPriceModValue = Me.CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Glass, RoundingDirections.UpToNearest, 0.01, RoundingDirections.UpToNearest, 0.01, "GlassWidthCalculated")
			dGlassPriceModValue = Me.DataAccess.LookupPricingDim("2023 Glass Option LowEPlus 610", "0", dGlassPriceModValue, 0.0F, 0, Me.m_iPriceBookID)
			dGlassPriceModValueBEFORE = dGlassPriceModValue
			winPMC.SetPriceModValue("LowE-Plus Glass - Stock", dGlassPriceModValue)
			AddPricingHistory("LowE-Plus Glass - Stock", dGlassPriceModValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", 89461, dGlassPriceModValueBEFORE, False)
		End If
		' A second If is used rather than Else, so only keeping the two comparisons complementary
		' guarantees one branch per ordinary height. Moving one threshold without the other would
		' leave a height range that gets no price, or one that is assigned twice.
		If winProps.DV3_FrameHeightValue > 81.5 Then
			Dim dGlassPriceModValueBEFORE As Single
			Dim dGlassPriceModValue As Single
			dGlassPriceModValue = Me.CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Glass, RoundingDirections.UpToNearest, 0.01, RoundingDirections.UpToNearest, 0.01, "GlassWidthCalculated")
			dGlassPriceModValue = Me.DataAccess.LookupPricingDim("2023 Glass Option LowEPlus 80", "0", dGlassPriceModValue, 0.0F, 0, Me.m_iPriceBookID)
			dGlassPriceModValueBEFORE = dGlassPriceModValue
			winPMC.SetPriceModValue("LowE-Plus Glass - Stock", dGlassPriceModValue)
			' This history number differs from the one in the branch above, so the record shows
			' which height band priced the unit.
			AddPricingHistory("LowE-Plus Glass - Stock", dGlassPriceModValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", 89462, dGlassPriceModValueBEFORE, False)
		End If
	End Sub

	''' <summary>
	''' Series 23 and 24 counterpart of R89698. It writes the same "LowE-Plus Glass - Stock" name,
	''' but from the PVC WS tables.
	''' </summary>
	<WeltaRia.JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R89697(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		' The boundary behaves as in R89698: heights of 81.5 and below use the "610" table.
		If winProps.DV3_FrameHeightValue <= 81.5 Then
			Dim dGlassPriceModValueBEFORE As Single
			Dim dGlassPriceModValue As Single
			dGlassPriceModValue = Me.CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Glass, RoundingDirections.UpToNearest, 0.01, RoundingDirections.UpToNearest, 0.01, "GlassWidthCalculated")
			dGlassPriceModValue = Me.DataAccess.LookupPricingDim("2023 PVC WS Glass Option Stock LowEPlus 610", "0", dGlassPriceModValue, 0.0F, 0, Me.m_iPriceBookID)
			dGlassPriceModValueBEFORE = dGlassPriceModValue
			winPMC.SetPriceModValue("LowE-Plus Glass - Stock", dGlassPriceModValue)
			' Both branches log under the same modifier name but with different numbers, so the
			' band can be told apart only by that number.
			AddPricingHistory("LowE-Plus Glass - Stock", dGlassPriceModValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", 89696, dGlassPriceModValueBEFORE, False)
		End If
		If winProps.DV3_FrameHeightValue > 81.5 Then
			Dim dGlassPriceModValueBEFORE As Single
			Dim dGlassPriceModValue As Single
			dGlassPriceModValue = Me.CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Glass, RoundingDirections.UpToNearest, 0.01, RoundingDirections.UpToNearest, 0.01, "GlassWidthCalculated")
			dGlassPriceModValue = Me.DataAccess.LookupPricingDim("2023 PVC WS Glass Option NonStock LowEPlus 80", "0", dGlassPriceModValue, 0.0F, 0, Me.m_iPriceBookID)
			dGlassPriceModValueBEFORE = dGlassPriceModValue
			winPMC.SetPriceModValue("LowE-Plus Glass - Stock", dGlassPriceModValue)
			AddPricingHistory("LowE-Plus Glass - Stock", dGlassPriceModValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", 89695, dGlassPriceModValueBEFORE, False)
		End If
	End Sub

	''' <summary>
	''' Non-stock counterpart of R89460 with the same series split: 21 and 22 go to R89702, 23 and
	''' 24 to R89701, and other series leave "LowE-Plus Glass - Non-Stock" unchanged.
	''' </summary>
	<WeltaRia.JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R89471(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 Then
			GeneratePriceMods_PB9_R89702(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		If winProps.iSeriesID = 24 OrElse winProps.iSeriesID = 23 Then
			GeneratePriceMods_PB9_R89701(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub

	''' <summary>
	''' Prices "LowE-Plus Glass - Non-Stock" for series 21 and 22 from the same two tables R89698
	''' uses for the stock name, then doubles the amount.
	''' </summary>
	<WeltaRia.JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R89702(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If winProps.DV3_FrameHeightValue <= 81.5 Then
			Dim dGlassPriceModValueBEFORE As Single
			Dim dGlassPriceModValue As Single
			dGlassPriceModValue = Me.CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Glass, RoundingDirections.UpToNearest, 0.01, RoundingDirections.UpToNearest, 0.01, "GlassWidthCalculated")
			dGlassPriceModValue = Me.DataAccess.LookupPricingDim("2023 Glass Option LowEPlus 610", "0", dGlassPriceModValue, 0.0F, 0, Me.m_iPriceBookID)
			' Doubling happens after the lookup and before the before-value is captured, so
			' history records the doubled figure twice. A looked-up 40.25 is stored and logged as
			' 80.5. Since 2.0 is a Double literal, the product is narrowed back to Single on
			' assignment.
			dGlassPriceModValue = dGlassPriceModValue * 2.0
			dGlassPriceModValueBEFORE = dGlassPriceModValue
			winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", dGlassPriceModValue)
			AddPricingHistory("LowE-Plus Glass - Non-Stock", dGlassPriceModValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", 89472, dGlassPriceModValueBEFORE, False)
		End If
		' Same 81.5 split as the branch above; only the table differs, and the doubling applies in
		' both bands.
		If winProps.DV3_FrameHeightValue > 81.5 Then
			Dim dGlassPriceModValueBEFORE As Single
			Dim dGlassPriceModValue As Single
			dGlassPriceModValue = Me.CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Glass, RoundingDirections.UpToNearest, 0.01, RoundingDirections.UpToNearest, 0.01, "GlassWidthCalculated")
			dGlassPriceModValue = Me.DataAccess.LookupPricingDim("2023 Glass Option LowEPlus 80", "0", dGlassPriceModValue, 0.0F, 0, Me.m_iPriceBookID)
			' Matches the doubling in the lower band, so both height bands give non-stock as twice
			' the table amount for these series.
			dGlassPriceModValue = dGlassPriceModValue * 2.0
			dGlassPriceModValueBEFORE = dGlassPriceModValue
			winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", dGlassPriceModValue)
			AddPricingHistory("LowE-Plus Glass - Non-Stock", dGlassPriceModValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", 89473, dGlassPriceModValueBEFORE, False)
		End If
	End Sub

	''' <summary>
	''' Series 23 and 24 non-stock pricing. Unlike R89702, it takes amounts straight from the PVC WS
	''' NonStock tables without doubling them.
	''' </summary>
	<WeltaRia.JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R89701(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		' The boundary behaves as in the other lookup routines: 81.5 and below uses the "610"
		' table, anything above uses the "80" table.
		If winProps.DV3_FrameHeightValue <= 81.5 Then
			Dim dGlassPriceModValueBEFORE As Single
			Dim dGlassPriceModValue As Single
			dGlassPriceModValue = Me.CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Glass, RoundingDirections.UpToNearest, 0.01, RoundingDirections.UpToNearest, 0.01, "GlassWidthCalculated")
			dGlassPriceModValue = Me.DataAccess.LookupPricingDim("2023 PVC WS Glass Option NonStock LowEPlus 610", "0", dGlassPriceModValue, 0.0F, 0, Me.m_iPriceBookID)
			dGlassPriceModValueBEFORE = dGlassPriceModValue
			winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", dGlassPriceModValue)
			AddPricingHistory("LowE-Plus Glass - Non-Stock", dGlassPriceModValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", 89700, dGlassPriceModValueBEFORE, False)
		End If
		If winProps.DV3_FrameHeightValue > 81.5 Then
			Dim dGlassPriceModValueBEFORE As Single
			Dim dGlassPriceModValue As Single
			dGlassPriceModValue = Me.CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Glass, RoundingDirections.UpToNearest, 0.01, RoundingDirections.UpToNearest, 0.01, "GlassWidthCalculated")
			dGlassPriceModValue = Me.DataAccess.LookupPricingDim("2023 PVC WS Glass Option NonStock LowEPlus 80", "0", dGlassPriceModValue, 0.0F, 0, Me.m_iPriceBookID)
			dGlassPriceModValueBEFORE = dGlassPriceModValue
			winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", dGlassPriceModValue)
			AddPricingHistory("LowE-Plus Glass - Non-Stock", dGlassPriceModValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", 89699, dGlassPriceModValueBEFORE, False)
		End If
	End Sub

	''' <summary>
	''' Multiplies ten modifiers by 2 in place: Low E Argon, Clear, both LowE-Plus names, Grey,
	''' Bronze, Internal Blinds, Laminated, Triple Thermo and Prime LowE. Each block reads the value
	''' current at that moment, so the outcome depends on what ran before. Calling this routine
	''' twice on one unit multiplies by 4.
	''' </summary>
	<WeltaRia.JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R89463(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If True Then
			Dim dGlassPriceModValueBEFORE As Single
			Dim dGlassPriceModValue As Single
			' The factor is built as 0 + 2 and saved as the before-value ahead of the multiply.
			' For "x" entries the history's before-field therefore holds the factor, not the old
			' amount.
			dGlassPriceModValue = 0.0
			dGlassPriceModValue = dGlassPriceModValue + 2.0
			dGlassPriceModValueBEFORE = dGlassPriceModValue
			' Worked case: if "Low E Argon Glass" holds 55.0, it becomes 110.0, and the history
			' row carries 110.0 with factor 2.0. A stored 0 stays 0.
			dGlassPriceModValue = dGlassPriceModValue * winPMC.GetPriceModValue("Low E Argon Glass")
			winPMC.SetPriceModValue("Low E Argon Glass", dGlassPriceModValue)
			AddPricingHistory("Low E Argon Glass", dGlassPriceModValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "x", 89464, dGlassPriceModValueBEFORE, False)
        End If
        If True Then
            Dim dGlassPriceModValueBEFORE As Single
            Dim dGlassPriceModValue As Single
            dGlassPriceModValue = 0.0
            dGlassPriceModValue = dGlassPriceModValue + 2.0
            dGlassPriceModValueBEFORE = dGlassPriceModValue
            ' Clear Glass follows the identical pattern with its own history number. Each block
            ' touches only its own name, so removing or reordering one leaves the others
            ' unaffected.
            dGlassPriceModValue = dGlassPriceModValue * winPMC.GetPriceModValue("Clear Glass")
            winPMC.SetPriceModValue("Clear Glass", dGlassPriceModValue)
            AddPricingHistory("Clear Glass", dGlassPriceModValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "x", 90012, dGlassPriceModValueBEFORE, False)
        End If
        If True Then
			Dim dGlassPriceModValueBEFORE As Single
			Dim dGlassPriceModValue As Single
			dGlassPriceModValue = 0.0
			dGlassPriceModValue = dGlassPriceModValue + 2.0
			dGlassPriceModValueBEFORE = dGlassPriceModValue
			' For series 21 and 22, R89702 has already doubled the looked-up non-stock amount if
			' it ran first. A table value of 40.25 then ends here at 161.0.
			dGlassPriceModValue = dGlassPriceModValue * winPMC.GetPriceModValue("LowE-Plus Glass - Non-Stock")
			winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", dGlassPriceModValue)
			AddPricingHistory("LowE-Plus Glass - Non-Stock", dGlassPriceModValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "x", 89465, dGlassPriceModValueBEFORE, False)
		End If
		If True Then
			Dim dGlassPriceModValueBEFORE As Single
			Dim dGlassPriceModValue As Single
			dGlassPriceModValue = 0.0
			dGlassPriceModValue = dGlassPriceModValue + 2.0
			dGlassPriceModValueBEFORE = dGlassPriceModValue
			dGlassPriceModValue = dGlassPriceModValue * winPMC.GetPriceModValue("LowE-Plus Glass - Stock")
			winPMC.SetPriceModValue("LowE-Plus Glass - Stock", dGlassPriceModValue)
			AddPricingHistory("LowE-Plus Glass - Stock", dGlassPriceModValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "x", 89474, dGlassPriceModValueBEFORE, False)
		End If
		If True Then
			Dim dGlassPriceModValueBEFORE As Single
			Dim dGlassPriceModValue As Single
			dGlassPriceModValue = 0.0
			dGlassPriceModValue = dGlassPriceModValue + 2.0
			dGlassPriceModValueBEFORE = dGlassPriceModValue
			dGlassPriceModValue = dGlassPriceModValue * winPMC.GetPriceModValue("Grey Glass")
			winPMC.SetPriceModValue("Grey Glass", dGlassPriceModValue)
			AddPricingHistory("Grey Glass", dGlassPriceModValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "x", 89466, dGlassPriceModValueBEFORE, False)
		End If
		If True Then
			Dim dGlassPriceModValueBEFORE As Single
			Dim dGlassPriceModValue As Single
			dGlassPriceModValue = 0.0
			dGlassPriceModValue = dGlassPriceModValue + 2.0
			dGlassPriceModValueBEFORE = dGlassPriceModValue
			dGlassPriceModValue = dGlassPriceModValue * winPMC.GetPriceModValue("Bronze Glass")
			winPMC.SetPriceModValue("Bronze Glass", dGlassPriceModValue)
			AddPricingHistory("Bronze Glass", dGlassPriceModValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "x", 89467, dGlassPriceModValueBEFORE, False)
		End If
		If True Then
			Dim dGlassPriceModValueBEFORE As Single
			Dim dGlassPriceModValue As Single
			dGlassPriceModValue = 0.0
			dGlassPriceModValue = dGlassPriceModValue + 2.0
			dGlassPriceModValueBEFORE = dGlassPriceModValue
			' Internal Blinds is scaled with the same factor as the glass names.
			dGlassPriceModValue = dGlassPriceModValue * winPMC.GetPriceModValue("Internal Blinds")
			winPMC.SetPriceModValue("Internal Blinds", dGlassPriceModValue)
			AddPricingHistory("Internal Blinds", dGlassPriceModValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "x", 89475, dGlassPriceModValueBEFORE, False)
		End If
        If True Then
            Dim dGlassPriceModValueBEFORE As Single
            Dim dGlassPriceModValue As Single
            dGlassPriceModValue = 0.0
            dGlassPriceModValue = dGlassPriceModValue + 2.0
            dGlassPriceModValueBEFORE = dGlassPriceModValue
            dGlassPriceModValue = dGlassPriceModValue * winPMC.GetPriceModValue("Laminated Glass")
            winPMC.SetPriceModValue("Laminated Glass", dGlassPriceModValue)
            AddPricingHistory("Laminated Glass", dGlassPriceModValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "x", 89705, dGlassPriceModValueBEFORE, False)
        End If
        If True Then
            Dim dGlassPriceModValueBEFORE As Single
            Dim dGlassPriceModValue As Single
            dGlassPriceModValue = 0.0
            dGlassPriceModValue = dGlassPriceModValue + 2.0
            dGlassPriceModValueBEFORE = dGlassPriceModValue
            dGlassPriceModValue = dGlassPriceModValue * winPMC.GetPriceModValue("Triple Thermo")
            winPMC.SetPriceModValue("Triple Thermo", dGlassPriceModValue)
            AddPricingHistory("Triple Thermo", dGlassPriceModValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "x", 89706, dGlassPriceModValueBEFORE, False)
        End If

        If True Then
            Dim dGlassPriceModValueBEFORE As Single
            Dim dGlassPriceModValue As Single
            dGlassPriceModValue = 0.0
            dGlassPriceModValue = dGlassPriceModValue + 2.0
            dGlassPriceModValueBEFORE = dGlassPriceModValue
            ' Prime LowE Glass set by R90377 is scaled here too: a looked-up 30.0 becomes 60.0.
            dGlassPriceModValue = dGlassPriceModValue * winPMC.GetPriceModValue("Prime LowE Glass")
            winPMC.SetPriceModValue("Prime LowE Glass", dGlassPriceModValue)
            AddPricingHistory("Prime LowE Glass", dGlassPriceModValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "x", 90382, dGlassPriceModValueBEFORE, False)
        End If
    End Sub

	''' <summary>
	''' Applies factor 3 to the same ten names as R89463. If both routines run on one unit, their
	''' factors compound: 10.0 becomes 60.0 after the ×2 and ×3 passes.
	''' </summary>
	<WeltaRia.JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R89476(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If True Then
			Dim dGlassPriceModValueBEFORE As Single
			Dim dGlassPriceModValue As Single
			dGlassPriceModValue = 0.0
			' Only this constant differs from the ×2 routine; the operator stays "x" and the
			' before-field records 3.0.
			dGlassPriceModValue = dGlassPriceModValue + 3.0
			dGlassPriceModValueBEFORE = dGlassPriceModValue
			dGlassPriceModValue = dGlassPriceModValue * winPMC.GetPriceModValue("Low E Argon Glass")
			winPMC.SetPriceModValue("Low E Argon Glass", dGlassPriceModValue)
			AddPricingHistory("Low E Argon Glass", dGlassPriceModValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "x", 89477, dGlassPriceModValueBEFORE, False)
        End If
        If True Then
            Dim dGlassPriceModValueBEFORE As Single
            Dim dGlassPriceModValue As Single
            dGlassPriceModValue = 0.0
            dGlassPriceModValue = dGlassPriceModValue + 3.0
            dGlassPriceModValueBEFORE = dGlassPriceModValue
            dGlassPriceModValue = dGlassPriceModValue * winPMC.GetPriceModValue("Clear Glass")
            winPMC.SetPriceModValue("Clear Glass", dGlassPriceModValue)
            AddPricingHistory("Clear Glass", dGlassPriceModValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "x", 90013, dGlassPriceModValueBEFORE, False)
        End If
        If True Then
			Dim dGlassPriceModValueBEFORE As Single
			Dim dGlassPriceModValue As Single
			dGlassPriceModValue = 0.0
			dGlassPriceModValue = dGlassPriceModValue + 3.0
			dGlassPriceModValueBEFORE = dGlassPriceModValue
			' A non-stock amount looked up as 40.25 and doubled by R89702 to 80.5 ends at 241.5
			' after this block.
			dGlassPriceModValue = dGlassPriceModValue * winPMC.GetPriceModValue("LowE-Plus Glass - Non-Stock")
			winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", dGlassPriceModValue)
			AddPricingHistory("LowE-Plus Glass - Non-Stock", dGlassPriceModValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "x", 89478, dGlassPriceModValueBEFORE, False)
		End If
		If True Then
			Dim dGlassPriceModValueBEFORE As Single
			Dim dGlassPriceModValue As Single
			dGlassPriceModValue = 0.0
			dGlassPriceModValue = dGlassPriceModValue + 3.0
			dGlassPriceModValueBEFORE = dGlassPriceModValue
			dGlassPriceModValue = dGlassPriceModValue * winPMC.GetPriceModValue("LowE-Plus Glass - Stock")
			winPMC.SetPriceModValue("LowE-Plus Glass - Stock", dGlassPriceModValue)
			AddPricingHistory("LowE-Plus Glass - Stock", dGlassPriceModValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "x", 89479, dGlassPriceModValueBEFORE, False)
		End If
		If True Then
			Dim dGlassPriceModValueBEFORE As Single
			Dim dGlassPriceModValue As Single
			dGlassPriceModValue = 0.0
			dGlassPriceModValue = dGlassPriceModValue + 3.0
			dGlassPriceModValueBEFORE = dGlassPriceModValue
			dGlassPriceModValue = dGlassPriceModValue * winPMC.GetPriceModValue("Grey Glass")
			winPMC.SetPriceModValue("Grey Glass", dGlassPriceModValue)
			AddPricingHistory("Grey Glass", dGlassPriceModValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "x", 89480, dGlassPriceModValueBEFORE, False)
		End If
		If True Then
			Dim dGlassPriceModValueBEFORE As Single
			Dim dGlassPriceModValue As Single
			dGlassPriceModValue = 0.0
			dGlassPriceModValue = dGlassPriceModValue + 3.0
			dGlassPriceModValueBEFORE = dGlassPriceModValue
			dGlassPriceModValue = dGlassPriceModValue * winPMC.GetPriceModValue("Bronze Glass")
			winPMC.SetPriceModValue("Bronze Glass", dGlassPriceModValue)
			AddPricingHistory("Bronze Glass", dGlassPriceModValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "x", 89481, dGlassPriceModValueBEFORE, False)
		End If
		If True Then
			Dim dGlassPriceModValueBEFORE As Single
			Dim dGlassPriceModValue As Single
			dGlassPriceModValue = 0.0
			dGlassPriceModValue = dGlassPriceModValue + 3.0
			dGlassPriceModValueBEFORE = dGlassPriceModValue
			' Internal Blinds again takes the same factor as the glass modifiers, here 3.
			dGlassPriceModValue = dGlassPriceModValue * winPMC.GetPriceModValue("Internal Blinds")
			winPMC.SetPriceModValue("Internal Blinds", dGlassPriceModValue)
			AddPricingHistory("Internal Blinds", dGlassPriceModValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "x", 89482, dGlassPriceModValueBEFORE, False)
        End If
        If True Then
            Dim dGlassPriceModValueBEFORE As Single
            Dim dGlassPriceModValue As Single
            dGlassPriceModValue = 0.0
            dGlassPriceModValue = dGlassPriceModValue + 3.0
            dGlassPriceModValueBEFORE = dGlassPriceModValue
            dGlassPriceModValue = dGlassPriceModValue * winPMC.GetPriceModValue("Laminated Glass")
            winPMC.SetPriceModValue("Laminated Glass", dGlassPriceModValue)
            AddPricingHistory("Laminated Glass", dGlassPriceModValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "x", 89707, dGlassPriceModValueBEFORE, False)
        End If
        If True Then
            Dim dGlassPriceModValueBEFORE As Single
            Dim dGlassPriceModValue As Single
            dGlassPriceModValue = 0.0
            dGlassPriceModValue = dGlassPriceModValue + 3.0
            dGlassPriceModValueBEFORE = dGlassPriceModValue
            dGlassPriceModValue = dGlassPriceModValue * winPMC.GetPriceModValue("Triple Thermo")
            winPMC.SetPriceModValue("Triple Thermo", dGlassPriceModValue)
            AddPricingHistory("Triple Thermo", dGlassPriceModValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "x", 89708, dGlassPriceModValueBEFORE, False)
        End If

        If True Then
            Dim dGlassPriceModValueBEFORE As Single
            Dim dGlassPriceModValue As Single
            dGlassPriceModValue = 0.0
            dGlassPriceModValue = dGlassPriceModValue + 3.0
            dGlassPriceModValueBEFORE = dGlassPriceModValue
            ' A Prime LowE value of 30.0 becomes 90.0 here, or 180.0 if the ×2 routine already
            ' ran.
            dGlassPriceModValue = dGlassPriceModValue * winPMC.GetPriceModValue("Prime LowE Glass")
            winPMC.SetPriceModValue("Prime LowE Glass", dGlassPriceModValue)
            AddPricingHistory("Prime LowE Glass", dGlassPriceModValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "x", 90381, dGlassPriceModValueBEFORE, False)
        End If
    End Sub

	''' <summary>
	''' Applies factor 4 to the same ten names. Here Triple Thermo is handled before Laminated;
	''' because each block touches one name, that order shows only in the sequence of history rows.
	''' </summary>
	<WeltaRia.JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R89483(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If True Then
			Dim dGlassPriceModValueBEFORE As Single
			Dim dGlassPriceModValue As Single
			dGlassPriceModValue = 0.0
			' The factor of 4 is stored as the before-value, as in the ×2 and ×3 routines.
			dGlassPriceModValue = dGlassPriceModValue + 4.0
			dGlassPriceModValueBEFORE = dGlassPriceModValue
			dGlassPriceModValue = dGlassPriceModValue * winPMC.GetPriceModValue("Low E Argon Glass")
			winPMC.SetPriceModValue("Low E Argon Glass", dGlassPriceModValue)
			AddPricingHistory("Low E Argon Glass", dGlassPriceModValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "x", 89484, dGlassPriceModValueBEFORE, False)
        End If
        If True Then
            Dim dGlassPriceModValueBEFORE As Single
            Dim dGlassPriceModValue As Single
            dGlassPriceModValue = 0.0
            dGlassPriceModValue = dGlassPriceModValue + 4.0
            dGlassPriceModValueBEFORE = dGlassPriceModValue
            dGlassPriceModValue = dGlassPriceModValue * winPMC.GetPriceModValue("Clear Glass")
            winPMC.SetPriceModValue("Clear Glass", dGlassPriceModValue)
            AddPricingHistory("Clear Glass", dGlassPriceModValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "x", 90014, dGlassPriceModValueBEFORE, False)
        End If
        If True Then
			Dim dGlassPriceModValueBEFORE As Single
			Dim dGlassPriceModValue As Single
			dGlassPriceModValue = 0.0
			dGlassPriceModValue = dGlassPriceModValue + 4.0
			dGlassPriceModValueBEFORE = dGlassPriceModValue
			' Worked case: a non-stock value of 80.5 becomes 322.0.
			dGlassPriceModValue = dGlassPriceModValue * winPMC.GetPriceModValue("LowE-Plus Glass - Non-Stock")
			winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", dGlassPriceModValue)
			AddPricingHistory("LowE-Plus Glass - Non-Stock", dGlassPriceModValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "x", 89485, dGlassPriceModValueBEFORE, False)
		End If
		If True Then
			Dim dGlassPriceModValueBEFORE As Single
			Dim dGlassPriceModValue As Single
			dGlassPriceModValue = 0.0
			dGlassPriceModValue = dGlassPriceModValue + 4.0
			dGlassPriceModValueBEFORE = dGlassPriceModValue
			dGlassPriceModValue = dGlassPriceModValue * winPMC.GetPriceModValue("LowE-Plus Glass - Stock")
			winPMC.SetPriceModValue("LowE-Plus Glass - Stock", dGlassPriceModValue)
			AddPricingHistory("LowE-Plus Glass - Stock", dGlassPriceModValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "x", 89486, dGlassPriceModValueBEFORE, False)
		End If
		If True Then
			Dim dGlassPriceModValueBEFORE As Single
			Dim dGlassPriceModValue As Single
			dGlassPriceModValue = 0.0
			dGlassPriceModValue = dGlassPriceModValue + 4.0
			dGlassPriceModValueBEFORE = dGlassPriceModValue
			dGlassPriceModValue = dGlassPriceModValue * winPMC.GetPriceModValue("Grey Glass")
			winPMC.SetPriceModValue("Grey Glass", dGlassPriceModValue)
			AddPricingHistory("Grey Glass", dGlassPriceModValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "x", 89487, dGlassPriceModValueBEFORE, False)
		End If
		If True Then
			Dim dGlassPriceModValueBEFORE As Single
			Dim dGlassPriceModValue As Single
			dGlassPriceModValue = 0.0
			dGlassPriceModValue = dGlassPriceModValue + 4.0
			dGlassPriceModValueBEFORE = dGlassPriceModValue
			dGlassPriceModValue = dGlassPriceModValue * winPMC.GetPriceModValue("Bronze Glass")
			winPMC.SetPriceModValue("Bronze Glass", dGlassPriceModValue)
			AddPricingHistory("Bronze Glass", dGlassPriceModValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "x", 89488, dGlassPriceModValueBEFORE, False)
		End If
		If True Then
			Dim dGlassPriceModValueBEFORE As Single
			Dim dGlassPriceModValue As Single
			dGlassPriceModValue = 0.0
			dGlassPriceModValue = dGlassPriceModValue + 4.0
			dGlassPriceModValueBEFORE = dGlassPriceModValue
			dGlassPriceModValue = dGlassPriceModValue * winPMC.GetPriceModValue("Internal Blinds")
			winPMC.SetPriceModValue("Internal Blinds", dGlassPriceModValue)
			AddPricingHistory("Internal Blinds", dGlassPriceModValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "x", 89489, dGlassPriceModValueBEFORE, False)
		End If
		If True Then
			Dim dGlassPriceModValueBEFORE As Single
			Dim dGlassPriceModValue As Single
			dGlassPriceModValue = 0.0
			dGlassPriceModValue = dGlassPriceModValue + 4.0
			dGlassPriceModValueBEFORE = dGlassPriceModValue
			dGlassPriceModValue = dGlassPriceModValue * winPMC.GetPriceModValue("Triple Thermo")
			winPMC.SetPriceModValue("Triple Thermo", dGlassPriceModValue)
			AddPricingHistory("Triple Thermo", dGlassPriceModValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "x", 89709, dGlassPriceModValueBEFORE, False)
		End If
		If True Then
			Dim dGlassPriceModValueBEFORE As Single
			Dim dGlassPriceModValue As Single
			dGlassPriceModValue = 0.0
			dGlassPriceModValue = dGlassPriceModValue + 4.0
			dGlassPriceModValueBEFORE = dGlassPriceModValue
			dGlassPriceModValue = dGlassPriceModValue * winPMC.GetPriceModValue("Laminated Glass")
			winPMC.SetPriceModValue("Laminated Glass", dGlassPriceModValue)
            AddPricingHistory("Laminated Glass", dGlassPriceModValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "x", 89710, dGlassPriceModValueBEFORE, False)
        End If

        If True Then
            Dim dGlassPriceModValueBEFORE As Single
            Dim dGlassPriceModValue As Single
            dGlassPriceModValue = 0.0
            dGlassPriceModValue = dGlassPriceModValue + 4.0
            dGlassPriceModValueBEFORE = dGlassPriceModValue
            ' Prime LowE is scaled last in all three multiplier routines, so its history row is
            ' always the final one each routine writes.
            dGlassPriceModValue = dGlassPriceModValue * winPMC.GetPriceModValue("Prime LowE Glass")
            winPMC.SetPriceModValue("Prime LowE Glass", dGlassPriceModValue)
            AddPricingHistory("Prime LowE Glass", dGlassPriceModValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "x", 90380, dGlassPriceModValueBEFORE, False)
        End If
    End Sub

    ''' <summary>
    ''' Chooses glass pricing routines by product type. The first test excludes only Europane, and
    ''' the second admits Europane or Endura. So Europane runs only R77196, Endura runs R77195 and
    ''' then R77196, and every other type runs only R77195.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77051(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.iPType <> ProductTypes.Europane Then
            GeneratePriceMods_PB9_R77195(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Endura passes both tests, so R77196 runs after R77195 on the same container. Swapping
        ' these two If blocks would change the order in which they touch winPMC for that type.
        If winProps.iPType = ProductTypes.Europane OrElse winProps.iPType = ProductTypes.Endura Then
            GeneratePriceMods_PB9_R77196(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

 End Class
