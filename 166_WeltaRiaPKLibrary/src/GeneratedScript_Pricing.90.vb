' Sets the "Base Price" price mod for door units in price book 7 using a two-level choice. Each of
' the three dispatcher routines reads the glazing-method answer. Only when that question is
' visible does it pass the unit, with all parameters unchanged, to one of three child routines:
' one shared by five answers, one for "Thermo Exterior & Interior" and one for "Single Exterior &
' Interior". Each child then picks one of two lookup tables by whether the frame height is at most
' 81 or above it. It looks up a price by the containing unit's width, writes it to the container
' and logs it to the pricing history. When either question is hidden, or the answer matches none
' of the seven listed strings, this code leaves Base Price untouched.
Imports System
Imports WeltaRia.VSAPKLibrary
Imports WeltaRia.Data

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Generated Script 5/23/2023 7:47:06 AM"
#Region " PriceBookID = 7 - SYBERIO - Fibrex ELD Series Price "
#Region " Width Calculations "
#End Region
#Region " Height Calcs "
#End Region
#Region " Single Unit (Price Mods) "
    ''' <summary>
    ''' Chooses which Double Doors child prices the unit. Every test compares the same answer
    ''' against distinct strings, so at most one child runs per call. If none matches, the call does
    ''' nothing.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R64525(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' AndAlso binds tighter than OrElse, so each answer is paired with its own visibility
        ' check. The whole condition is therefore true only when the question is visible and the
        ' answer is one of these five.
        If winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo" AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) _
             OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Single" AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) _
             OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior" AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) _
             OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo" AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) _
             OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) _
             Then
            ' Example: the answer "Exterior Set Only, Single" with the question visible lands
            ' here, as do the other four answers listed above.
            GeneratePriceMods_PB7_R90057(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Exact string equality on the stored answer, so a value that differs only in spacing or
        ' wording prices nothing.
        If winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior" AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
            GeneratePriceMods_PB7_R90056(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Tested after the other two blocks, but since the answers are mutually exclusive the
        ' order does not change which child runs.
        If winProps.QV4_Glass_GlazingMethodAnswer = "Single Exterior & Interior" AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
            GeneratePriceMods_PB7_R90054(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
#Region " Door Style Adders and Standard Pricing "
    ''' <summary>
    ''' Prices a unit from the Double Doors TS tables. While the height field is visible, its two
    ''' tests are complementary, so exactly one table is read and Base Price is written once. If the
    ''' field is hidden, neither branch runs.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R90057(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The bound is inclusive: a height of exactly 81 uses the "610" table here, while 81.5
        ' falls through to the next block.
        If winProps.DV24_FrameHeightValue <= 81 AndAlso (IsVisible(winProps.D24_FrameHeightFree)) Then
            Dim dWidth As Single, dValue As Single
            ' Only the containing unit's width feeds the lookup; the height matters only for
            ' choosing which table to read.
            dWidth = winPMC.ContainingUnit.Width
            ' The table is named by literal text, so it must match the pricing data stored for
            ' m_iPriceBookID exactly. The remaining fixed arguments are the same in every child in
            ' this class.
            dValue = DataAccess.LookupPricingDim("2023 SYBERIO Double Doors Base Price TS 610", "0", dWidth, 0, , m_iPriceBookID)
            ' Sets rather than adds, so the looked-up value replaces any Base Price the container
            ' already held.
            winPMC.SetPriceModValue("Base Price", dValue)
            ' Records the value twice with the "=" operator and a branch-specific id. Each of the
            ' six branches across these children passes a different id, so history entries can be
            ' traced back to the table that produced them.
            AddPricingHistory("Base Price", dValue, iUnit, , , , "=", 90051, dValue)
        End If
        ' Heights above 81 read the "80" table instead and log id 90059.
        If winProps.DV24_FrameHeightValue > 81 AndAlso (IsVisible(winProps.D24_FrameHeightFree)) Then
            Dim dWidth As Single, dValue As Single
            dWidth = winPMC.ContainingUnit.Width
            dValue = DataAccess.LookupPricingDim("2023 SYBERIO Double Doors Base Price TS 80", "0", dWidth, 0, , m_iPriceBookID)
            winPMC.SetPriceModValue("Base Price", dValue)
            AddPricingHistory("Base Price", dValue, iUnit, , , , "=", 90059, dValue)
        End If
    End Sub
#End Region
#Region " Door Style Adders and Standard Pricing "
    ''' <summary>
    ''' Same two-branch pattern as the TS child, but for "Thermo Exterior &amp; Interior". Example:
    ''' a visible height of 80 satisfies 80 &lt;= 81, so the TT 610 table is read at the unit width
    ''' and logged as 90052.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R90056(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV24_FrameHeightValue <= 81 AndAlso (IsVisible(winProps.D24_FrameHeightFree)) Then
            Dim dWidth As Single, dValue As Single
            dWidth = winPMC.ContainingUnit.Width
            ' Only the TT table names distinguish this child from its siblings; the width argument
            ' and the other arguments are identical.
            dValue = DataAccess.LookupPricingDim("2023 SYBERIO Double Doors Base Price TT 610", "0", dWidth, 0, , m_iPriceBookID)
            winPMC.SetPriceModValue("Base Price", dValue)
            AddPricingHistory("Base Price", dValue, iUnit, , , , "=", 90052, dValue)
        End If
        ' Example: a visible height of 82 skips the first block and reads the TT 80 table, logging
        ' id 90058.
        If winProps.DV24_FrameHeightValue > 81 AndAlso (IsVisible(winProps.D24_FrameHeightFree)) Then
            Dim dWidth As Single, dValue As Single
            dWidth = winPMC.ContainingUnit.Width
            dValue = DataAccess.LookupPricingDim("2023 SYBERIO Double Doors Base Price TT 80", "0", dWidth, 0, , m_iPriceBookID)
            winPMC.SetPriceModValue("Base Price", dValue)
            ' The ids are not in table order (90052 for 610, 90058 for 80), so match entries by
            ' the literal id rather than by sequence.
            AddPricingHistory("Base Price", dValue, iUnit, , , , "=", 90058, dValue)
        End If
    End Sub
#End Region
#Region " Door Style Adders and Standard Pricing "
    ''' <summary>
    ''' Handles "Single Exterior &amp; Interior" with the SS tables, again using one table per
    ''' height band and writing Base Price once.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R90054(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV24_FrameHeightValue <= 81 AndAlso (IsVisible(winProps.D24_FrameHeightFree)) Then
            Dim dWidth As Single, dValue As Single
            dWidth = winPMC.ContainingUnit.Width
            ' Logged as 90053 when the height is at most 81.
            dValue = DataAccess.LookupPricingDim("2023 SYBERIO Double Doors Base Price SS 610", "0", dWidth, 0, , m_iPriceBookID)
            winPMC.SetPriceModValue("Base Price", dValue)
            AddPricingHistory("Base Price", dValue, iUnit, , , , "=", 90053, dValue)
        End If
        If winProps.DV24_FrameHeightValue > 81 AndAlso (IsVisible(winProps.D24_FrameHeightFree)) Then
            Dim dWidth As Single, dValue As Single
            dWidth = winPMC.ContainingUnit.Width
            ' Logged as 90055 when the height is above 81.
            dValue = DataAccess.LookupPricingDim("2023 SYBERIO Double Doors Base Price SS 80", "0", dWidth, 0, , m_iPriceBookID)
            winPMC.SetPriceModValue("Base Price", dValue)
            AddPricingHistory("Base Price", dValue, iUnit, , , , "=", 90055, dValue)
        End If
    End Sub
#End Region
#End Region
#Region " Single Patio (Price Mods) "
    ''' <summary>
    ''' Uses the same seven glazing answers and visibility gating as the Single Unit dispatcher, but
    ''' routes to the Triple Doors children instead.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R64534(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Identical precedence to the earlier dispatcher: each answer carries its own IsVisible
        ' check, and AndAlso groups before OrElse.
        If winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo" AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) _
             OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Single" AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) _
             OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior" AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) _
             OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo" AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) _
             OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) _
             Then
            ' All five listed answers share this child.
            GeneratePriceMods_PB7_R90066(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior" AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
            GeneratePriceMods_PB7_R90060(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.QV4_Glass_GlazingMethodAnswer = "Single Exterior & Interior" AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
            GeneratePriceMods_PB7_R90063(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
#Region " Door Style Adders and Standard Pricing "
    ''' <summary>
    ''' Triple Doors TS child. Its two height bands map to ids 90067 (at most 81) and 90068 (above
    ''' 81).
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R90066(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV24_FrameHeightValue <= 81 AndAlso (IsVisible(winProps.D24_FrameHeightFree)) Then
            Dim dWidth As Single, dValue As Single
            dWidth = winPMC.ContainingUnit.Width
            ' As in every child, the width comes from winPMC.ContainingUnit rather than from the
            ' window properties.
            dValue = DataAccess.LookupPricingDim("2023 SYBERIO Triple Doors Base Price TS 610", "0", dWidth, 0, , m_iPriceBookID)
            winPMC.SetPriceModValue("Base Price", dValue)
            AddPricingHistory("Base Price", dValue, iUnit, , , , "=", 90067, dValue)
        End If
        If winProps.DV24_FrameHeightValue > 81 AndAlso (IsVisible(winProps.D24_FrameHeightFree)) Then
            Dim dWidth As Single, dValue As Single
            dWidth = winPMC.ContainingUnit.Width
            dValue = DataAccess.LookupPricingDim("2023 SYBERIO Triple Doors Base Price TS 80", "0", dWidth, 0, , m_iPriceBookID)
            winPMC.SetPriceModValue("Base Price", dValue)
            AddPricingHistory("Base Price", dValue, iUnit, , , , "=", 90068, dValue)
        End If
    End Sub
#End Region
#Region " Door Style Adders and Standard Pricing "
    ''' <summary>
    ''' Triple Doors TT child for "Thermo Exterior &amp; Interior". Its ids are 90061 for heights up
    ''' to 81 and 90062 above.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R90060(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV24_FrameHeightValue <= 81 AndAlso (IsVisible(winProps.D24_FrameHeightFree)) Then
            Dim dWidth As Single, dValue As Single
            dWidth = winPMC.ContainingUnit.Width
            dValue = DataAccess.LookupPricingDim("2023 SYBERIO Triple Doors Base Price TT 610", "0", dWidth, 0, , m_iPriceBookID)
            winPMC.SetPriceModValue("Base Price", dValue)
            AddPricingHistory("Base Price", dValue, iUnit, , , , "=", 90061, dValue)
        End If
        If winProps.DV24_FrameHeightValue > 81 AndAlso (IsVisible(winProps.D24_FrameHeightFree)) Then
            Dim dWidth As Single, dValue As Single
            dWidth = winPMC.ContainingUnit.Width
            ' Example: a visible height of 96 reads the TT 80 table and records 90062.
            dValue = DataAccess.LookupPricingDim("2023 SYBERIO Triple Doors Base Price TT 80", "0", dWidth, 0, , m_iPriceBookID)
            winPMC.SetPriceModValue("Base Price", dValue)
            AddPricingHistory("Base Price", dValue, iUnit, , , , "=", 90062, dValue)
        End If
    End Sub
#End Region
#Region " Door Style Adders and Standard Pricing "
    ''' <summary>
    ''' Triple Doors SS child for "Single Exterior &amp; Interior". Its ids are 90064 for heights up
    ''' to 81 and 90065 above.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R90063(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV24_FrameHeightValue <= 81 AndAlso (IsVisible(winProps.D24_FrameHeightFree)) Then
            Dim dWidth As Single, dValue As Single
            dWidth = winPMC.ContainingUnit.Width
            dValue = DataAccess.LookupPricingDim("2023 SYBERIO Triple Doors Base Price SS 610", "0", dWidth, 0, , m_iPriceBookID)
            winPMC.SetPriceModValue("Base Price", dValue)
            AddPricingHistory("Base Price", dValue, iUnit, , , , "=", 90064, dValue)
        End If
        ' If DV24_FrameHeightValue is hidden, neither block runs, so the dispatcher's match still
        ' leaves Base Price as it was.
        If winProps.DV24_FrameHeightValue > 81 AndAlso (IsVisible(winProps.D24_FrameHeightFree)) Then
            Dim dWidth As Single, dValue As Single
            dWidth = winPMC.ContainingUnit.Width
            dValue = DataAccess.LookupPricingDim("2023 SYBERIO Triple Doors Base Price SS 80", "0", dWidth, 0, , m_iPriceBookID)
            winPMC.SetPriceModValue("Base Price", dValue)
            AddPricingHistory("Base Price", dValue, iUnit, , , , "=", 90065, dValue)
        End If
    End Sub
#End Region
#End Region
#Region " Double Patio (Price Mods) "
    ''' <summary>
    ''' Routes to the Quad Doors routines. It tests the single-on-both-sides answer before the
    ''' thermo one, unlike the other dispatchers. Because the answers are mutually exclusive, that
    ''' ordering has no effect on the result.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R65753(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo" AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) _
             OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Single" AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) _
             OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior" AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) _
             OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo" AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) _
             OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) _
             Then
            ' The five shared answers go to the Quad TS child.
            GeneratePriceMods_PB7_R90075(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.QV4_Glass_GlazingMethodAnswer = "Single Exterior & Interior" AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
            GeneratePriceMods_PB7_R90069(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior" AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
            ' "Thermo Exterior & Interior" is handed to GeneratePriceMods_PB7_R90072 with the same
            ' arguments as the other calls.
            GeneratePriceMods_PB7_R90072(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
#Region " Door Style Adders and Standard Pricing "
    ''' <summary>
    ''' Quad Doors TS child. Its ids are 90076 for heights up to 81 and 90077 above, following the
    ''' same single-write rule.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R90075(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV24_FrameHeightValue <= 81 AndAlso (IsVisible(winProps.D24_FrameHeightFree)) Then
            Dim dWidth As Single, dValue As Single
            dWidth = winPMC.ContainingUnit.Width
            dValue = DataAccess.LookupPricingDim("2023 SYBERIO Quad Doors Base Price TS 610", "0", dWidth, 0, , m_iPriceBookID)
            winPMC.SetPriceModValue("Base Price", dValue)
            AddPricingHistory("Base Price", dValue, iUnit, , , , "=", 90076, dValue)
        End If
        If winProps.DV24_FrameHeightValue > 81 AndAlso (IsVisible(winProps.D24_FrameHeightFree)) Then
            Dim dWidth As Single, dValue As Single
            dWidth = winPMC.ContainingUnit.Width
            ' Only heights strictly above 81 reach this table.
            dValue = DataAccess.LookupPricingDim("2023 SYBERIO Quad Doors Base Price TS 80", "0", dWidth, 0, , m_iPriceBookID)
            winPMC.SetPriceModValue("Base Price", dValue)
            AddPricingHistory("Base Price", dValue, iUnit, , , , "=", 90077, dValue)
        End If
    End Sub
#End Region
#Region " Door Style Adders and Standard Pricing "
    ''' <summary>
    ''' Quad Doors SS child for "Single Exterior &amp; Interior". Its ids are 90070 for heights up
    ''' to 81 and 90071 above.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R90069(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV24_FrameHeightValue <= 81 AndAlso (IsVisible(winProps.D24_FrameHeightFree)) Then
            Dim dWidth As Single, dValue As Single
            dWidth = winPMC.ContainingUnit.Width
            dValue = DataAccess.LookupPricingDim("2023 SYBERIO Quad Doors Base Price SS 610", "0", dWidth, 0, , m_iPriceBookID)
            winPMC.SetPriceModValue("Base Price", dValue)
            ' As elsewhere, the history entry repeats dValue, so the logged price always matches
            ' what was just set.
            AddPricingHistory("Base Price", dValue, iUnit, , , , "=", 90070, dValue)
        End If
        If winProps.DV24_FrameHeightValue > 81 AndAlso (IsVisible(winProps.D24_FrameHeightFree)) Then
            Dim dWidth As Single, dValue As Single
            dWidth = winPMC.ContainingUnit.Width
            ' Example: a visible height of 90 with any width reads the SS 80 table at that width
            ' and logs 90071.
            dValue = DataAccess.LookupPricingDim("2023 SYBERIO Quad Doors Base Price SS 80", "0", dWidth, 0, , m_iPriceBookID)
            winPMC.SetPriceModValue("Base Price", dValue)
            AddPricingHistory("Base Price", dValue, iUnit, , , , "=", 90071, dValue)
        End If
    End Sub
#End Region
#End Region
#End Region
#End Region

End Class
