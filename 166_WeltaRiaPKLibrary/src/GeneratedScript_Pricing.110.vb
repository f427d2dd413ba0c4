' Sets the "Base Price" price mod of a double door unit from its jamb depth, frame height, unit
' width, product branding and per-client custom conditions. The entry routine picks a depth family
' from the jamb depth answer. Each family routine first looks up a default price by width, in a
' table chosen by frame height, and then calls narrower routines that set the same mod from their
' own tables when their branding or client test passes. Custom condition results are cached on the
' WindowInfo_PB7 object through paired CFNotSet_ and CF_ fields, so the shown code computes each
' one at most once per window object and both families share it. Every price set is also written
' to pricing history with its own numeric identifier.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Routes to one depth family by the jamb depth answer text, which is compared exactly,
    ''' including the trailing inch mark. The two tests use different strings, so at most one family
    ''' runs. An answer matching none of the four leaves the price mods untouched here.
    ''' </summary>
    <JitInPKCachingAttribute()>
    Private Sub GeneratePriceMods_PB7_R88555(wsProps As WindowSetInfo_PB7, winProps As WindowInfo_PB7, gaProps As GrilleAppInfo_PB7, winPMC As PriceModContainer, iUnit As Integer)

        ' "5 1/2"" counts only while question Q39_Frame_BaseJambDepth is visible, but "5 3/8""
        ' counts regardless; both lead to the 5 family. Because of AndAlso, IsVisible is only
        ' called when the answer is "5 1/2"".
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" AndAlso IsVisible(winProps.Q39_Frame_BaseJambDepth)) OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") Then
            GeneratePriceMods_PB7_R88573(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' "7 1/4"" and "6 5/8"" both lead to the 7 family, with no visibility check.
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") Then
            GeneratePriceMods_PB7_R88574(wsProps, winProps, gaProps, winPMC, iUnit)
        End If


    End Sub


    ''' <summary>
    ''' Prices the 5 family: sets a default "Base Price" by width, then runs each routine whose test
    ''' passes, in the order brand, Oreana, client group, B6045. These routines set the same mod
    ''' name after the default. When several pass, for example Nuance branding and the CASTLE group,
    ''' each sets it in turn in that order.
    ''' </summary>
    <JitInPKCachingAttribute()>
    Private Sub GeneratePriceMods_PB7_R88573(wsProps As WindowSetInfo_PB7, winProps As WindowInfo_PB7, gaProps As GrilleAppInfo_PB7, winPMC As PriceModContainer, iUnit As Integer)

        ' val2 carries the width into the lookup and then holds the looked-up price; val1 keeps a
        ' copy of that price for the history call.
        Dim val1 As Single
        Dim val2 As Single
        Dim bCondition As Boolean

        ' Frame height splits at 81.5. A height of exactly 81.5 takes this branch and the "610"
        ' table, while 81.6 falls to the next branch and the "80" table.
        If (winProps.DV24_FrameHeightValue <= 81.5) Then
            val2 = winPMC.ContainingUnit.Width()

            ' Looks up the price in the named table for the current price book m_iPriceBookID,
            ' keyed by the containing unit's width rather than a value on winProps; the other
            ' arguments are fixed as written.
            val2 = DataAccess.LookupPricingDim("2023 ODY Double Doors Base Price 5 610", "0", val2, 0.0F, 0, m_iPriceBookID)
            val1 = val2

            ' Sets the default first, so any routine called further down writes the same name
            ' after it.
            winPMC.SetPriceModValue("Base Price", val2)

            ' Records the value with the "=" operator and identifier 88408; each branch of each
            ' routine passes its own identifier, such as 88411 for the taller branch here.
            AddPricingHistory("Base Price", val2, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", 88408, val1, False)

        End If
        If (winProps.DV24_FrameHeightValue > 81.5) Then
            val2 = winPMC.ContainingUnit.Width()

            val2 = DataAccess.LookupPricingDim("2023 ODY Double Doors Base Price 5 80", "0", val2, 0.0F, 0, m_iPriceBookID)
            val1 = val2

            winPMC.SetPriceModValue("Base Price", val2)

            AddPricingHistory("Base Price", val2, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", 88411, val1, False)

        End If

        ' The brand test is Nuance OR Omega OR (Standard AND client R1478) OR (Standard AND client
        ' R1618). It is built step by step so the custom conditions are evaluated only when the
        ' brand is Standard.
        bCondition = (winProps.QV35_UnitType_ProductBrandingAnswer = "Nuance")
        If Not bCondition Then
            bCondition = (winProps.QV35_UnitType_ProductBrandingAnswer = "Omega")
        End If
        If Not bCondition Then
            bCondition = (winProps.QV35_UnitType_ProductBrandingAnswer = "Standard")
            If bCondition Then
                If winProps.CFNotSet_IsClientIDR1478 Then
                    ' Computes the condition once and clears the NotSet flag, so later calls, here
                    ' or in the 7 family, reuse the cached CF_ value.
                    winProps.CF_IsClientIDR1478 = CustomCondition("IsClientIDR1478", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsClientIDR1478 = False
                End If
                bCondition = winProps.CF_IsClientIDR1478
            End If
        End If
        ' Reached only when nothing above held. The Standard test repeats and, if true, R1618
        ' decides. Example: Standard with R1478 false and R1618 true gives True and R88820 runs;
        ' Omega gives True without any custom condition being evaluated.
        If Not bCondition Then
            bCondition = (winProps.QV35_UnitType_ProductBrandingAnswer = "Standard")
            If bCondition Then
                If winProps.CFNotSet_IsClientIDR1618 Then
                    winProps.CF_IsClientIDR1618 = CustomCondition("IsClientIDR1618", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsClientIDR1618 = False
                End If
                bCondition = winProps.CF_IsClientIDR1618
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB7_R88820(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Oreana is a separate brand answer, so this and R88820 never both run for one call.
        If (winProps.QV35_UnitType_ProductBrandingAnswer = "Oreana") Then
            GeneratePriceMods_PB7_R88822(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' Client group chain: CASTLE OR TIMBR OR BMR OR ILDC-O OR R5080, evaluated in that order
        ' and stopping at the first true one. Conditions after a true one stay uncomputed and
        ' uncached.
        If winProps.CFNotSet_IsClientGroupCASTLE Then
            winProps.CF_IsClientGroupCASTLE = CustomCondition("IsClientGroupCASTLE", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_IsClientGroupCASTLE = False
        End If
        bCondition = winProps.CF_IsClientGroupCASTLE
        If Not bCondition Then
            If winProps.CFNotSet_IsClientGroupTIMBR Then
                winProps.CF_IsClientGroupTIMBR = CustomCondition("IsClientGroupTIMBR", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsClientGroupTIMBR = False
            End If
            bCondition = winProps.CF_IsClientGroupTIMBR
        End If
        If Not bCondition Then
            If winProps.CFNotSet_IsClientGroupBMR Then
                winProps.CF_IsClientGroupBMR = CustomCondition("IsClientGroupBMR", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsClientGroupBMR = False
            End If
            bCondition = winProps.CF_IsClientGroupBMR
        End If
        If Not bCondition Then
            If winProps.CFNotSet_IsClientGroupILDCO Then
                ' CustomCondition receives the hyphenated name "IsClientGroupILDC-O"; the cache
                ' fields drop the hyphen.
                winProps.CF_IsClientGroupILDCO = CustomCondition("IsClientGroupILDC-O", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsClientGroupILDCO = False
            End If
            bCondition = winProps.CF_IsClientGroupILDCO
        End If
        If Not bCondition Then
            If winProps.CFNotSet_isClientIDR5080 Then
                winProps.CF_isClientIDR5080 = CustomCondition("isClientIDR5080", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_isClientIDR5080 = False
            End If
            bCondition = winProps.CF_isClientIDR5080
        End If
        ' Runs the TMBR routine, which sets the mod after any brand or Oreana routine above.
        If bCondition Then
            GeneratePriceMods_PB7_R88903(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' B6045 is tested on its own, whatever the earlier results. Its routine runs last, so when
        ' it applies its value is set after all others in this routine.
        If winProps.CFNotSet_IsClientIDB6045 Then
            winProps.CF_IsClientIDB6045 = CustomCondition("IsClientIDB6045", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_IsClientIDB6045 = False
        End If
        If winProps.CF_IsClientIDB6045 Then
            GeneratePriceMods_PB7_R89384(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub


    ''' <summary>
    ''' Used in the 5 family when the brand test passes. It has the same height split and width
    ''' lookup as the default, but reads the NUA tables and uses its own history identifiers.
    ''' </summary>
    <JitInPKCachingAttribute()>
    Private Sub GeneratePriceMods_PB7_R88820(wsProps As WindowSetInfo_PB7, winProps As WindowInfo_PB7, gaProps As GrilleAppInfo_PB7, winPMC As PriceModContainer, iUnit As Integer)

        Dim val1 As Single
        Dim val2 As Single

        ' 81.5 again chooses between the "610" and "80" tables, matching the split in the calling
        ' routine.
        If (winProps.DV24_FrameHeightValue <= 81.5) Then
            val2 = winPMC.ContainingUnit.Width()

            val2 = DataAccess.LookupPricingDim("2023 ODYNUA Double Doors Base Price 5 610", "0", val2, 0.0F, 0, m_iPriceBookID)
            val1 = val2

            winPMC.SetPriceModValue("Base Price", val2)

            AddPricingHistory("Base Price", val2, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", 88821, val1, False)

        End If
        If (winProps.DV24_FrameHeightValue > 81.5) Then
            val2 = winPMC.ContainingUnit.Width()

            val2 = DataAccess.LookupPricingDim("2023 ODYNUA Double Doors Base Price 5 80", "0", val2, 0.0F, 0, m_iPriceBookID)
            val1 = val2

            winPMC.SetPriceModValue("Base Price", val2)

            AddPricingHistory("Base Price", val2, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", 88819, val1, False)

        End If

    End Sub


    ''' <summary>
    ''' Used in the 5 family when branding is Oreana, reading the OREA tables with the same height
    ''' split and width key.
    ''' </summary>
    <JitInPKCachingAttribute()>
    Private Sub GeneratePriceMods_PB7_R88822(wsProps As WindowSetInfo_PB7, winProps As WindowInfo_PB7, gaProps As GrilleAppInfo_PB7, winPMC As PriceModContainer, iUnit As Integer)

        Dim val1 As Single
        Dim val2 As Single

        If (winProps.DV24_FrameHeightValue <= 81.5) Then
            val2 = winPMC.ContainingUnit.Width()

            val2 = DataAccess.LookupPricingDim("2023 ODYOREA Double Doors Base Price 5 610", "0", val2, 0.0F, 0, m_iPriceBookID)
            val1 = val2

            winPMC.SetPriceModValue("Base Price", val2)

            AddPricingHistory("Base Price", val2, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", 88823, val1, False)

        End If
        If (winProps.DV24_FrameHeightValue > 81.5) Then
            val2 = winPMC.ContainingUnit.Width()

            val2 = DataAccess.LookupPricingDim("2023 ODYOREA Double Doors Base Price 5 80", "0", val2, 0.0F, 0, m_iPriceBookID)
            val1 = val2

            winPMC.SetPriceModValue("Base Price", val2)

            AddPricingHistory("Base Price", val2, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", 88824, val1, False)

        End If

    End Sub


    ''' <summary>
    ''' Used in the 5 family when any client group condition in the chain holds, reading the TMBR
    ''' tables.
    ''' </summary>
    <JitInPKCachingAttribute()>
    Private Sub GeneratePriceMods_PB7_R88903(wsProps As WindowSetInfo_PB7, winProps As WindowInfo_PB7, gaProps As GrilleAppInfo_PB7, winPMC As PriceModContainer, iUnit As Integer)

        Dim val1 As Single
        Dim val2 As Single

        If (winProps.DV24_FrameHeightValue <= 81.5) Then
            val2 = winPMC.ContainingUnit.Width()

            val2 = DataAccess.LookupPricingDim("2023 ODYTMBR Double Doors Base Price 5 610", "0", val2, 0.0F, 0, m_iPriceBookID)
            val1 = val2

            winPMC.SetPriceModValue("Base Price", val2)

            AddPricingHistory("Base Price", val2, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", 88904, val1, False)

        End If
        If (winProps.DV24_FrameHeightValue > 81.5) Then
            val2 = winPMC.ContainingUnit.Width()

            val2 = DataAccess.LookupPricingDim("2023 ODYTMBR Double Doors Base Price 5 80", "0", val2, 0.0F, 0, m_iPriceBookID)
            val1 = val2

            winPMC.SetPriceModValue("Base Price", val2)

            AddPricingHistory("Base Price", val2, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", 88905, val1, False)

        End If

    End Sub


    ''' <summary>
    ''' Used in the 5 family when client condition B6045 holds. R88573 calls it last, so its value
    ''' is set after any other routine's.
    ''' </summary>
    <JitInPKCachingAttribute()>
    Private Sub GeneratePriceMods_PB7_R89384(wsProps As WindowSetInfo_PB7, winProps As WindowInfo_PB7, gaProps As GrilleAppInfo_PB7, winPMC As PriceModContainer, iUnit As Integer)

        Dim val1 As Single
        Dim val2 As Single

        If (winProps.DV24_FrameHeightValue <= 81.5) Then
            val2 = winPMC.ContainingUnit.Width()

            val2 = DataAccess.LookupPricingDim("2023 ODYB6045 Double Doors Base Price 5 610", "0", val2, 0.0F, 0, m_iPriceBookID)
            val1 = val2

            winPMC.SetPriceModValue("Base Price", val2)

            AddPricingHistory("Base Price", val2, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", 89385, val1, False)

        End If
        ' Heights above 81.5 use the "80" table. A unit 82 high is looked up by its width in
        ' "ODYB6045 ... 5 80".
        If (winProps.DV24_FrameHeightValue > 81.5) Then
            val2 = winPMC.ContainingUnit.Width()

            val2 = DataAccess.LookupPricingDim("2023 ODYB6045 Double Doors Base Price 5 80", "0", val2, 0.0F, 0, m_iPriceBookID)
            val1 = val2

            winPMC.SetPriceModValue("Base Price", val2)

            AddPricingHistory("Base Price", val2, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", 89386, val1, False)

        End If

    End Sub


    ''' <summary>
    ''' Prices the 7 family, reached for 7 1/4" and 6 5/8" jamb depths. It follows the same order as
    ''' R88573 (default by height, brand, Oreana, client group, B6045), but with "7" tables and its
    ''' own set of routines to call. It reads and writes the same cached condition fields on
    ''' winProps.
    ''' </summary>
    <JitInPKCachingAttribute()>
    Private Sub GeneratePriceMods_PB7_R88574(wsProps As WindowSetInfo_PB7, winProps As WindowInfo_PB7, gaProps As GrilleAppInfo_PB7, winPMC As PriceModContainer, iUnit As Integer)

        Dim val1 As Single
        Dim val2 As Single
        Dim bCondition As Boolean

        ' Same 81.5 split: at or below uses the "7 610" table, above uses "7 80".
        If (winProps.DV24_FrameHeightValue <= 81.5) Then
            val2 = winPMC.ContainingUnit.Width()

            val2 = DataAccess.LookupPricingDim("2023 ODY Double Doors Base Price 7 610", "0", val2, 0.0F, 0, m_iPriceBookID)
            val1 = val2

            winPMC.SetPriceModValue("Base Price", val2)

            AddPricingHistory("Base Price", val2, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", 88415, val1, False)

        End If
        If (winProps.DV24_FrameHeightValue > 81.5) Then
            val2 = winPMC.ContainingUnit.Width()

            val2 = DataAccess.LookupPricingDim("2023 ODY Double Doors Base Price 7 80", "0", val2, 0.0F, 0, m_iPriceBookID)
            val1 = val2

            winPMC.SetPriceModValue("Base Price", val2)

            AddPricingHistory("Base Price", val2, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", 88825, val1, False)

        End If

        ' Same brand test as the 5 family. If a condition was already computed for this window
        ' object, its cached CF_ value is reused.
        bCondition = (winProps.QV35_UnitType_ProductBrandingAnswer = "Nuance")
        If Not bCondition Then
            bCondition = (winProps.QV35_UnitType_ProductBrandingAnswer = "Omega")
        End If
        If Not bCondition Then
            bCondition = (winProps.QV35_UnitType_ProductBrandingAnswer = "Standard")
            If bCondition Then
                If winProps.CFNotSet_IsClientIDR1478 Then
                    winProps.CF_IsClientIDR1478 = CustomCondition("IsClientIDR1478", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsClientIDR1478 = False
                End If
                bCondition = winProps.CF_IsClientIDR1478
            End If
        End If
        If Not bCondition Then
            bCondition = (winProps.QV35_UnitType_ProductBrandingAnswer = "Standard")
            If bCondition Then
                If winProps.CFNotSet_IsClientIDR1618 Then
                    winProps.CF_IsClientIDR1618 = CustomCondition("IsClientIDR1618", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsClientIDR1618 = False
                End If
                bCondition = winProps.CF_IsClientIDR1618
            End If
        End If
        ' Brand routine for the 7 family; it and the Oreana routine below need different brand
        ' answers, so at most one of them runs.
        If bCondition Then
            GeneratePriceMods_PB7_R88827(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.QV35_UnitType_ProductBrandingAnswer = "Oreana") Then
            GeneratePriceMods_PB7_R88828(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' Client group chain identical to the 5 family's, leading to the 7 family TMBR routine.
        If winProps.CFNotSet_IsClientGroupCASTLE Then
            winProps.CF_IsClientGroupCASTLE = CustomCondition("IsClientGroupCASTLE", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_IsClientGroupCASTLE = False
        End If
        bCondition = winProps.CF_IsClientGroupCASTLE
        If Not bCondition Then
            If winProps.CFNotSet_IsClientGroupTIMBR Then
                winProps.CF_IsClientGroupTIMBR = CustomCondition("IsClientGroupTIMBR", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsClientGroupTIMBR = False
            End If
            bCondition = winProps.CF_IsClientGroupTIMBR
        End If
        If Not bCondition Then
            If winProps.CFNotSet_IsClientGroupBMR Then
                winProps.CF_IsClientGroupBMR = CustomCondition("IsClientGroupBMR", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsClientGroupBMR = False
            End If
            bCondition = winProps.CF_IsClientGroupBMR
        End If
        If Not bCondition Then
            If winProps.CFNotSet_IsClientGroupILDCO Then
                winProps.CF_IsClientGroupILDCO = CustomCondition("IsClientGroupILDC-O", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsClientGroupILDCO = False
            End If
            bCondition = winProps.CF_IsClientGroupILDCO
        End If
        If Not bCondition Then
            If winProps.CFNotSet_isClientIDR5080 Then
                winProps.CF_isClientIDR5080 = CustomCondition("isClientIDR5080", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_isClientIDR5080 = False
            End If
            bCondition = winProps.CF_isClientIDR5080
        End If
        If bCondition Then
            GeneratePriceMods_PB7_R88906(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' B6045 is tested last, so its routine sets the mod after every other one that applied.
        If winProps.CFNotSet_IsClientIDB6045 Then
            winProps.CF_IsClientIDB6045 = CustomCondition("IsClientIDB6045", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_IsClientIDB6045 = False
        End If
        If winProps.CF_IsClientIDB6045 Then
            GeneratePriceMods_PB7_R89387(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub


    ''' <summary>
    ''' Used in the 7 family when the brand test passes, reading the NUA "7" tables.
    ''' </summary>
    <JitInPKCachingAttribute()>
    Private Sub GeneratePriceMods_PB7_R88827(wsProps As WindowSetInfo_PB7, winProps As WindowInfo_PB7, gaProps As GrilleAppInfo_PB7, winPMC As PriceModContainer, iUnit As Integer)

        Dim val1 As Single
        Dim val2 As Single

        If (winProps.DV24_FrameHeightValue <= 81.5) Then
            val2 = winPMC.ContainingUnit.Width()

            val2 = DataAccess.LookupPricingDim("2023 ODYNUA Double Doors Base Price 7 610", "0", val2, 0.0F, 0, m_iPriceBookID)
            val1 = val2

            winPMC.SetPriceModValue("Base Price", val2)

            AddPricingHistory("Base Price", val2, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", 88826, val1, False)

        End If
        If (winProps.DV24_FrameHeightValue > 81.5) Then
            val2 = winPMC.ContainingUnit.Width()

            val2 = DataAccess.LookupPricingDim("2023 ODYNUA Double Doors Base Price 7 80", "0", val2, 0.0F, 0, m_iPriceBookID)
            val1 = val2

            winPMC.SetPriceModValue("Base Price", val2)

            AddPricingHistory("Base Price", val2, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", 88568, val1, False)

        End If

    End Sub


    ''' <summary>
    ''' Used in the 7 family when branding is Oreana, reading the OREA "7" tables.
    ''' </summary>
    <JitInPKCachingAttribute()>
    Private Sub GeneratePriceMods_PB7_R88828(wsProps As WindowSetInfo_PB7, winProps As WindowInfo_PB7, gaProps As GrilleAppInfo_PB7, winPMC As PriceModContainer, iUnit As Integer)

        Dim val1 As Single
        Dim val2 As Single

        If (winProps.DV24_FrameHeightValue <= 81.5) Then
            val2 = winPMC.ContainingUnit.Width()

            val2 = DataAccess.LookupPricingDim("2023 ODYOREA Double Doors Base Price 7 610", "0", val2, 0.0F, 0, m_iPriceBookID)
            val1 = val2

            winPMC.SetPriceModValue("Base Price", val2)

            AddPricingHistory("Base Price", val2, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", 88829, val1, False)

        End If
        If (winProps.DV24_FrameHeightValue > 81.5) Then
            val2 = winPMC.ContainingUnit.Width()

            val2 = DataAccess.LookupPricingDim("2023 ODYOREA Double Doors Base Price 7 80", "0", val2, 0.0F, 0, m_iPriceBookID)
            val1 = val2

            winPMC.SetPriceModValue("Base Price", val2)

            AddPricingHistory("Base Price", val2, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", 88830, val1, False)

        End If

    End Sub


    ''' <summary>
    ''' Used in the 7 family when a client group condition holds, reading the TMBR "7" tables with
    ''' the same height split.
    ''' </summary>
    <JitInPKCachingAttribute()>
    Private Sub GeneratePriceMods_PB7_R88906(wsProps As WindowSetInfo_PB7, winProps As WindowInfo_PB7, gaProps As GrilleAppInfo_PB7, winPMC As PriceModContainer, iUnit As Integer)

        Dim val1 As Single
        Dim val2 As Single

        If (winProps.DV24_FrameHeightValue <= 81.5) Then
            val2 = winPMC.ContainingUnit.Width()

            val2 = DataAccess.LookupPricingDim("2023 ODYTMBR Double Doors Base Price 7 610", "0", val2, 0.0F, 0, m_iPriceBookID)
            val1 = val2

            winPMC.SetPriceModValue("Base Price", val2)

            AddPricingHistory("Base Price", val2, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", 88907, val1, False)

        End If
        If (winProps.DV24_FrameHeightValue > 81.5) Then
            val2 = winPMC.ContainingUnit.Width()

            val2 = DataAccess.LookupPricingDim("2023 ODYTMBR Double Doors Base Price 7 80", "0", val2, 0.0F, 0, m_iPriceBookID)
            val1 = val2

            winPMC.SetPriceModValue("Base Price", val2)

            AddPricingHistory("Base Price", val2, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", 88908, val1, False)

        End If

    End Sub


End Class
