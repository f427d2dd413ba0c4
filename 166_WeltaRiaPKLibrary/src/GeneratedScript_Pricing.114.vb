' Sets the "Base Price" price mod for quad-door and double-door units by looking up a width-keyed
' pricing table, chosen from the frame height, the product branding answer, client custom
' conditions and the product or window-set type. Each lookup routine picks one of two tables at
' the 81.5 frame-height boundary, writes the result into the shared PriceModContainer and logs it
' with AddPricingHistory. Dispatch routines call these lookups in a fixed order, and each lookup
' here assigns rather than adds, so the last one to run decides the base price. Custom conditions
' are cached on the WindowInfo_PB7 object through paired CF_ and CFNotSet_ fields and reused once
' set. R88614 runs its type-specific routines first and only then adds a flat amount to whatever
' base price they left.
Option Strict Off
Option Explicit On
Imports System.Resources
Imports WeltaRia
Imports WeltaRia.Exceptions
Imports WeltaRia.Attributes
Imports WeltaRia.Collections
Imports WeltaRia.Configuration
Imports WeltaRia.Data
Imports WeltaRia.DataDictionary
Imports WeltaRia.RBPDefinitions

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region " Script "
    ''' <summary>
    ''' Prices the ODY quad door. It first sets the standard base price from the height-chosen
    ''' table, then runs the client-group, Oreana, B6045 and branding routines in that order. Each
    ''' of these overwrites "Base Price", so when several apply, the one called last wins. For
    ''' example, an Oreana unit for a CASTLE client gets the ODYTMBR price first and ends with the
    ''' ODYOREA price.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R88604(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As Global.WeltaRia.PKLibrary.NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim fLkrAnswerDimension As Single = winPMC.ContainingUnit.Width
        Dim fPreMod As Single
        Dim retcode As WeltaRia.Data.PricingReturnCodes = Nothing

        'start primary question block
        If (winProps.DV24_FrameHeightValue <= 81.5) Then
            ' The 81.5 boundary belongs to this branch. A height of exactly 81.5 uses the table
            ' ending "610", and 81.6 falls to the "80" table below. The two tests are
            ' complementary, so for an ordinary height exactly one lookup runs.
            fLkrAnswerDimension = winPMC.ContainingUnit.Width
            ' The width is the lookup key within the named table, scoped by the current price
            ' book. The returned value replaces the width held in the same variable.
            fLkrAnswerDimension = DataAccess.LookupPricingDim("2023 ODY Quad Door Base Price 7 610", "0", fLkrAnswerDimension, 0.0F, retcode, Me.m_iPriceBookID)
            ' For a plain assignment, the pre-mod value and the result are the same number, so the
            ' history entry shows both equal.
            fPreMod = fLkrAnswerDimension
            winPMC.SetPriceModValue("Base Price", fLkrAnswerDimension)
            ' The "=" operator records that the base price was replaced rather than adjusted.
            AddPricingHistory("Base Price", fLkrAnswerDimension, iUnit, -1, -1, -1, "=", 88605, fPreMod, False)
        End If

        ' This test is the complement of the one above, so it repeats the same lookup steps
        ' against the table ending "80".
        If (winProps.DV24_FrameHeightValue > 81.5) Then
            fLkrAnswerDimension = winPMC.ContainingUnit.Width
            fLkrAnswerDimension = DataAccess.LookupPricingDim("2023 ODY Quad Door Base Price 7 80", "0", fLkrAnswerDimension, 0.0F, retcode, Me.m_iPriceBookID)
            fPreMod = fLkrAnswerDimension
            winPMC.SetPriceModValue("Base Price", fLkrAnswerDimension)
            AddPricingHistory("Base Price", fLkrAnswerDimension, iUnit, -1, -1, -1, "=", 88606, fPreMod, False)
        End If

        ' A custom condition is evaluated only while its CFNotSet_ flag is True. After the first
        ' evaluation the result is stored in CF_ and the flag is cleared, so later calls on the
        ' same window reuse the cached value instead of calling CustomCondition again.
        If (winProps.CFNotSet_IsClientGroupCASTLE) Then 'condition_field_not_set
            winProps.CF_IsClientGroupCASTLE = CustomCondition("IsClientGroupCASTLE", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
            winProps.CFNotSet_IsClientGroupCASTLE = False 'condition_field_not_set (False when set)
        End If
        ' The client-group checks form a chain, and each one is evaluated only when every earlier
        ' group came back False. When CASTLE is True, TIMBR and the later groups are never
        ' evaluated here.
        If Not (winProps.CF_IsClientGroupCASTLE) Then
            If (winProps.CFNotSet_IsClientGroupTIMBR) Then 'condition_field_not_set
                winProps.CF_IsClientGroupTIMBR = CustomCondition("IsClientGroupTIMBR", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsClientGroupTIMBR = False 'condition_field_not_set (False when set)
            End If
        End If
        ' BMR is consulted only after both CASTLE and TIMBR are known to be False.
        If Not (winProps.CF_IsClientGroupCASTLE) AndAlso Not (winProps.CF_IsClientGroupTIMBR) Then
            If (winProps.CFNotSet_IsClientGroupBMR) Then 'condition_field_not_set
                winProps.CF_IsClientGroupBMR = CustomCondition("IsClientGroupBMR", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsClientGroupBMR = False 'condition_field_not_set (False when set)
            End If
        End If
        ' ILDCO is evaluated under the condition name "IsClientGroupILDC-O", which differs from
        ' the field name. Any change must keep that string as it is.
        If Not (winProps.CF_IsClientGroupCASTLE) AndAlso Not (winProps.CF_IsClientGroupTIMBR) AndAlso Not (winProps.CF_IsClientGroupBMR) Then
            If (winProps.CFNotSet_IsClientGroupILDCO) Then 'condition_field_not_set
                winProps.CF_IsClientGroupILDCO = CustomCondition("IsClientGroupILDC-O", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsClientGroupILDCO = False 'condition_field_not_set (False when set)
            End If
        End If
        ' isClientIDR5080 is the last link and is evaluated only when all four group checks are
        ' False.
        If Not (winProps.CF_IsClientGroupCASTLE) AndAlso Not (winProps.CF_IsClientGroupTIMBR) AndAlso Not (winProps.CF_IsClientGroupBMR) AndAlso Not (winProps.CF_IsClientGroupILDCO) Then
            If (winProps.CFNotSet_isClientIDR5080) Then 'condition_field_not_set
                winProps.CF_isClientIDR5080 = CustomCondition("isClientIDR5080", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_isClientIDR5080 = False 'condition_field_not_set (False when set)
            End If
        End If
        ' OrElse stops at the first True value, so group flags left unevaluated by the chain above
        ' are never read in that case. Any match replaces the standard base price with the ODYTMBR
        ' price.
        If (winProps.CF_IsClientGroupCASTLE) OrElse (winProps.CF_IsClientGroupTIMBR) OrElse (winProps.CF_IsClientGroupBMR) OrElse (winProps.CF_IsClientGroupILDCO) OrElse (winProps.CF_isClientIDR5080) Then
            GeneratePriceMods_PB7_R88926(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Runs after the client-group override, so for Oreana branding the ODYOREA price replaces
        ' any ODYTMBR price set just before.
        If winProps.QV35_UnitType_ProductBrandingAnswer = "Oreana" Then
            GeneratePriceMods_PB7_R88960(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Unlike the group chain, the B6045 condition is evaluated on every window regardless of
        ' the earlier results.
        If (winProps.CFNotSet_IsClientIDB6045) Then 'condition_field_not_set
            winProps.CF_IsClientIDB6045 = CustomCondition("IsClientIDB6045", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
            winProps.CFNotSet_IsClientIDB6045 = False 'condition_field_not_set (False when set)
        End If
        ' A B6045 match overwrites whatever base price the Oreana or client-group steps set.
        If (winProps.CF_IsClientIDB6045) Then
            GeneratePriceMods_PB7_R89405(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' R1478 is evaluated only for "Standard" branding. For other brandings its CF_ field stays
        ' as it was.
        If winProps.QV35_UnitType_ProductBrandingAnswer = "Standard" Then
            If (winProps.CFNotSet_IsClientIDR1478) Then 'condition_field_not_set
                winProps.CF_IsClientIDR1478 = CustomCondition("IsClientIDR1478", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsClientIDR1478 = False 'condition_field_not_set (False when set)
            End If
        End If
        ' R1618 is checked only when the branding is "Standard" and R1478 is False. So at most one
        ' of the two is evaluated with a True outcome.
        If winProps.QV35_UnitType_ProductBrandingAnswer = "Standard" AndAlso Not (winProps.CF_IsClientIDR1478) Then
            If (winProps.CFNotSet_IsClientIDR1618) Then 'condition_field_not_set
                winProps.CF_IsClientIDR1618 = CustomCondition("IsClientIDR1618", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsClientIDR1618 = False 'condition_field_not_set (False when set)
            End If
        End If
        ' "Nuance" and "Omega" qualify on branding alone. "Standard" qualifies only with one of
        ' the two client conditions. For example, Standard with R1478 False and R1618 True reaches
        ' the call. The AndAlso keeps the client flags from being read for non-Standard brandings.
        If winProps.QV35_UnitType_ProductBrandingAnswer = "Nuance" OrElse winProps.QV35_UnitType_ProductBrandingAnswer = "Omega" OrElse (winProps.QV35_UnitType_ProductBrandingAnswer = "Standard" AndAlso (winProps.CF_IsClientIDR1478 OrElse winProps.CF_IsClientIDR1618)) Then
            ' Called last in this routine, so the ODYNUA price wins over every earlier override.
            GeneratePriceMods_PB7_R88945(wsProps, winProps, gaProps, winPMC, iUnit)
        End If


        'end primary question block
    End Sub

    ''' <summary>
    ''' Replaces the base price with ODYTMBR table values when any client-group condition matched.
    ''' Its taller-frame table is named "...Base Price 5 80", while its shorter-frame table uses "7
    ''' 610".
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R88926(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As Global.WeltaRia.PKLibrary.NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim fLkrAnswerDimension As Single = winPMC.ContainingUnit.Width
        Dim fPreMod As Single
        Dim retcode As WeltaRia.Data.PricingReturnCodes = Nothing

        'start primary question block
        If (winProps.DV24_FrameHeightValue <= 81.5) Then
            fLkrAnswerDimension = winPMC.ContainingUnit.Width
            fLkrAnswerDimension = DataAccess.LookupPricingDim("2023 ODYTMBR Quad Door Base Price 7 610", "0", fLkrAnswerDimension, 0.0F, retcode, Me.m_iPriceBookID)
            fPreMod = fLkrAnswerDimension
            winPMC.SetPriceModValue("Base Price", fLkrAnswerDimension)
            AddPricingHistory("Base Price", fLkrAnswerDimension, iUnit, -1, -1, -1, "=", 88925, fPreMod, False)
        End If

        If (winProps.DV24_FrameHeightValue > 81.5) Then
            fLkrAnswerDimension = winPMC.ContainingUnit.Width
            fLkrAnswerDimension = DataAccess.LookupPricingDim("2023 ODYTMBR Quad Door Base Price 5 80", "0", fLkrAnswerDimension, 0.0F, retcode, Me.m_iPriceBookID)
            fPreMod = fLkrAnswerDimension
            winPMC.SetPriceModValue("Base Price", fLkrAnswerDimension)
            AddPricingHistory("Base Price", fLkrAnswerDimension, iUnit, -1, -1, -1, "=", 88924, fPreMod, False)
        End If
        'end primary question block
    End Sub

    ''' <summary>
    ''' Replaces the base price with ODYOREA table values for Oreana branding, using the same 81.5
    ''' height split.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R88960(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As Global.WeltaRia.PKLibrary.NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim fLkrAnswerDimension As Single = winPMC.ContainingUnit.Width
        Dim fPreMod As Single
        Dim retcode As WeltaRia.Data.PricingReturnCodes = Nothing

        'start primary question block
        If (winProps.DV24_FrameHeightValue <= 81.5) Then
            fLkrAnswerDimension = winPMC.ContainingUnit.Width
            fLkrAnswerDimension = DataAccess.LookupPricingDim("2023 ODYOREA Quad Door Base Price 7 610", "0", fLkrAnswerDimension, 0.0F, retcode, Me.m_iPriceBookID)
            fPreMod = fLkrAnswerDimension
            winPMC.SetPriceModValue("Base Price", fLkrAnswerDimension)
            AddPricingHistory("Base Price", fLkrAnswerDimension, iUnit, -1, -1, -1, "=", 88961, fPreMod, False)
        End If

        If (winProps.DV24_FrameHeightValue > 81.5) Then
            fLkrAnswerDimension = winPMC.ContainingUnit.Width
            fLkrAnswerDimension = DataAccess.LookupPricingDim("2023 ODYOREA Quad Door Base Price 7 80", "0", fLkrAnswerDimension, 0.0F, retcode, Me.m_iPriceBookID)
            fPreMod = fLkrAnswerDimension
            winPMC.SetPriceModValue("Base Price", fLkrAnswerDimension)
            AddPricingHistory("Base Price", fLkrAnswerDimension, iUnit, -1, -1, -1, "=", 88962, fPreMod, False)
        End If
        'end primary question block
    End Sub

    ''' <summary>
    ''' Replaces the base price with ODYB6045 table values when the IsClientIDB6045 condition holds.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R89405(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As Global.WeltaRia.PKLibrary.NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim fLkrAnswerDimension As Single = winPMC.ContainingUnit.Width
        Dim fPreMod As Single
        Dim retcode As WeltaRia.Data.PricingReturnCodes = Nothing

        'start primary question block
        If (winProps.DV24_FrameHeightValue <= 81.5) Then
            fLkrAnswerDimension = winPMC.ContainingUnit.Width
            fLkrAnswerDimension = DataAccess.LookupPricingDim("2023 ODYB6045 Quad Door Base Price 7 610", "0", fLkrAnswerDimension, 0.0F, retcode, Me.m_iPriceBookID)
            fPreMod = fLkrAnswerDimension
            winPMC.SetPriceModValue("Base Price", fLkrAnswerDimension)
            AddPricingHistory("Base Price", fLkrAnswerDimension, iUnit, -1, -1, -1, "=", 89406, fPreMod, False)
        End If

        If (winProps.DV24_FrameHeightValue > 81.5) Then
            fLkrAnswerDimension = winPMC.ContainingUnit.Width
            fLkrAnswerDimension = DataAccess.LookupPricingDim("2023 ODYB6045 Quad Door Base Price 7 80", "0", fLkrAnswerDimension, 0.0F, retcode, Me.m_iPriceBookID)
            fPreMod = fLkrAnswerDimension
            winPMC.SetPriceModValue("Base Price", fLkrAnswerDimension)
            AddPricingHistory("Base Price", fLkrAnswerDimension, iUnit, -1, -1, -1, "=", 89407, fPreMod, False)
        End If
        'end primary question block
    End Sub

    ''' <summary>
    ''' Replaces the base price with ODYNUA table values for Nuance, Omega or qualifying Standard
    ''' units.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R88945(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As Global.WeltaRia.PKLibrary.NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim fLkrAnswerDimension As Single = winPMC.ContainingUnit.Width
        Dim fPreMod As Single
        Dim retcode As WeltaRia.Data.PricingReturnCodes = Nothing

        'start primary question block
        If (winProps.DV24_FrameHeightValue <= 81.5) Then
            fLkrAnswerDimension = winPMC.ContainingUnit.Width
            fLkrAnswerDimension = DataAccess.LookupPricingDim("2023 ODYNUA Quad Door Base Price 7 610", "0", fLkrAnswerDimension, 0.0F, retcode, Me.m_iPriceBookID)
            fPreMod = fLkrAnswerDimension
            winPMC.SetPriceModValue("Base Price", fLkrAnswerDimension)
            AddPricingHistory("Base Price", fLkrAnswerDimension, iUnit, -1, -1, -1, "=", 88946, fPreMod, False)
        End If

        If (winProps.DV24_FrameHeightValue > 81.5) Then
            fLkrAnswerDimension = winPMC.ContainingUnit.Width
            fLkrAnswerDimension = DataAccess.LookupPricingDim("2023 ODYNUA Quad Door Base Price 7 80", "0", fLkrAnswerDimension, 0.0F, retcode, Me.m_iPriceBookID)
            fPreMod = fLkrAnswerDimension
            winPMC.SetPriceModValue("Base Price", fLkrAnswerDimension)
            AddPricingHistory("Base Price", fLkrAnswerDimension, iUnit, -1, -1, -1, "=", 88947, fPreMod, False)
        End If
        'end primary question block
    End Sub

    ''' <summary>
    ''' Runs the type-specific base-price routines first, then applies the Nuance surcharge. The
    ''' order matters: a surcharge added earlier would be lost when a later "=" lookup overwrote the
    ''' base price.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R88614(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As Global.WeltaRia.PKLibrary.NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim fLkrAnswerDimension As Single
        Dim fPreMod As Single
        ' The window-type tests use winProps.iPType, but the window-set test uses
        ' wsProps.iWSPType. The PBWS routine can therefore run alongside a window-type routine,
        ' and the later one leaves the final assignment.
        If winProps.iPType = ProductTypes.BVCD Then
            GeneratePriceMods_PB7_R88615(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If wsProps.iWSPType = ProductTypes.PBWS Then
            GeneratePriceMods_PB7_R88629(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.iPType = ProductTypes.DBCD Then
            GeneratePriceMods_PB7_R88622(wsProps, winProps, gaProps, winPMC, iUnit)
        End If


        'start primary question block
        If (winProps.QV35_UnitType_ProductBrandingAnswer = "Nuance") AndAlso IsVisible(winProps.Q35_UnitType_ProductBranding) Then
            ' Builds the surcharge from zero, so fPreMod records only the increment (120) and not
            ' the running price.
            fLkrAnswerDimension = 0
            fLkrAnswerDimension = fLkrAnswerDimension + 120
            fPreMod = fLkrAnswerDimension
            ' Reads the base price left by the dispatch above. For example, a stored 1500 becomes
            ' 1620, logged with "+" and a pre-mod value of 120.
            fLkrAnswerDimension = fLkrAnswerDimension + winPMC.GetPriceModValue("Base Price")
            winPMC.SetPriceModValue("Base Price", fLkrAnswerDimension)
            AddPricingHistory("Base Price", fLkrAnswerDimension, iUnit, -1, -1, -1, "+", 89074, fPreMod, False)
        End If


        'end primary question block
    End Sub

    ''' <summary>
    ''' Chooses the BVE double-door table family from the base jamb depth answer. "5 1/2"" counts
    ''' only when its question is visible, while "5 3/8"" counts either way. Any other answer runs
    ''' neither routine, which leaves the base price untouched.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R88615(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As Global.WeltaRia.PKLibrary.NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        '*Start primary question block
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" AndAlso IsVisible(winProps.Q39_Frame_BaseJambDepth)) OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            ' The doubled quotes in the literals are the VB escape for an inch mark, so the answer
            ' compared is 5 1/2 followed by a single quote character.
            GeneratePriceMods_PB7_R88616(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' "7 1/4"" and "6 5/8"" share the "7" tables. These answers can't overlap with the ones
        ' above, so at most one routine runs.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            GeneratePriceMods_PB7_R88619(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        '*End primary question block
    End Sub

    ''' <summary>
    ''' Sets the BVE double-door base price from the "5" tables, then lets the BVENUA variant
    ''' overwrite it for Nuance or Omega branding.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R88616(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As Global.WeltaRia.PKLibrary.NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim fLkrAnswerDimension As Single = winPMC.ContainingUnit.Width
        Dim fPreMod As Single
        Dim retcode As WeltaRia.Data.PricingReturnCodes = Nothing

        'start primary question block
        If (winProps.DV24_FrameHeightValue <= 81.5) Then
            fLkrAnswerDimension = winPMC.ContainingUnit.Width
            fLkrAnswerDimension = DataAccess.LookupPricingDim("2023 BVE Double Doors Base Price 5 610", "0", fLkrAnswerDimension, 0.0F, retcode, Me.m_iPriceBookID)
            fPreMod = fLkrAnswerDimension
            winPMC.SetPriceModValue("Base Price", fLkrAnswerDimension)
            AddPricingHistory("Base Price", fLkrAnswerDimension, iUnit, -1, -1, -1, "=", 88617, fPreMod, False)
        End If

        If (winProps.DV24_FrameHeightValue > 81.5) Then
            fLkrAnswerDimension = winPMC.ContainingUnit.Width
            fLkrAnswerDimension = DataAccess.LookupPricingDim("2023 BVE Double Doors Base Price 5 80", "0", fLkrAnswerDimension, 0.0F, retcode, Me.m_iPriceBookID)
            fPreMod = fLkrAnswerDimension
            winPMC.SetPriceModValue("Base Price", fLkrAnswerDimension)
            AddPricingHistory("Base Price", fLkrAnswerDimension, iUnit, -1, -1, -1, "=", 88618, fPreMod, False)
        End If
        ' This branding check comes after the standard lookup, so BVENUA prices replace the BVE
        ' price instead of being replaced by it.
        If (winProps.QV35_UnitType_ProductBrandingAnswer = "Nuance" OrElse winProps.QV35_UnitType_ProductBrandingAnswer = "Omega") Then
            GeneratePriceMods_PB7_R88833(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        'end primary question block
    End Sub

    ''' <summary>
    ''' Replaces the base price with BVENUA "5" table values, split at the same 81.5 height.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R88833(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As Global.WeltaRia.PKLibrary.NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim fLkrAnswerDimension As Single = winPMC.ContainingUnit.Width
        Dim fPreMod As Single
        Dim retcode As WeltaRia.Data.PricingReturnCodes = Nothing

        'start primary question block
        If (winProps.DV24_FrameHeightValue <= 81.5) Then
            fLkrAnswerDimension = winPMC.ContainingUnit.Width
            fLkrAnswerDimension = DataAccess.LookupPricingDim("2023 BVENUA Double Doors Base Price 5 610", "0", fLkrAnswerDimension, 0.0F, retcode, Me.m_iPriceBookID)
            fPreMod = fLkrAnswerDimension
            winPMC.SetPriceModValue("Base Price", fLkrAnswerDimension)
            AddPricingHistory("Base Price", fLkrAnswerDimension, iUnit, -1, -1, -1, "=", 88832, fPreMod, False)
        End If

        If (winProps.DV24_FrameHeightValue > 81.5) Then
            fLkrAnswerDimension = winPMC.ContainingUnit.Width
            fLkrAnswerDimension = DataAccess.LookupPricingDim("2023 BVENUA Double Doors Base Price 5 80", "0", fLkrAnswerDimension, 0.0F, retcode, Me.m_iPriceBookID)
            fPreMod = fLkrAnswerDimension
            winPMC.SetPriceModValue("Base Price", fLkrAnswerDimension)
            AddPricingHistory("Base Price", fLkrAnswerDimension, iUnit, -1, -1, -1, "=", 88831, fPreMod, False)
        End If
        'end primary question block
    End Sub

    ''' <summary>
    ''' Sets the BVE double-door base price from the "7" tables, then lets the BVENUA variant
    ''' overwrite it for Nuance or Omega branding.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R88619(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As Global.WeltaRia.PKLibrary.NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim fLkrAnswerDimension As Single = winPMC.ContainingUnit.Width
        Dim fPreMod As Single
        Dim retcode As WeltaRia.Data.PricingReturnCodes = Nothing

        'start primary question block
        If (winProps.DV24_FrameHeightValue <= 81.5) Then
            fLkrAnswerDimension = winPMC.ContainingUnit.Width
            fLkrAnswerDimension = DataAccess.LookupPricingDim("2023 BVE Double Doors Base Price 7 610", "0", fLkrAnswerDimension, 0.0F, retcode, Me.m_iPriceBookID)
            fPreMod = fLkrAnswerDimension
            winPMC.SetPriceModValue("Base Price", fLkrAnswerDimension)
            AddPricingHistory("Base Price", fLkrAnswerDimension, iUnit, -1, -1, -1, "=", 88620, fPreMod, False)
        End If

        If (winProps.DV24_FrameHeightValue > 81.5) Then
            fLkrAnswerDimension = winPMC.ContainingUnit.Width
            fLkrAnswerDimension = DataAccess.LookupPricingDim("2023 BVE Double Doors Base Price 7 80", "0", fLkrAnswerDimension, 0.0F, retcode, Me.m_iPriceBookID)
            fPreMod = fLkrAnswerDimension
            winPMC.SetPriceModValue("Base Price", fLkrAnswerDimension)
            AddPricingHistory("Base Price", fLkrAnswerDimension, iUnit, -1, -1, -1, "=", 88621, fPreMod, False)
        End If
        ' As in the "5" routine, the override runs after the standard lookup so that the
        ' branding-specific price wins.
        If (winProps.QV35_UnitType_ProductBrandingAnswer = "Nuance" OrElse winProps.QV35_UnitType_ProductBrandingAnswer = "Omega") Then
            GeneratePriceMods_PB7_R88836(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        'end primary question block
    End Sub

    ''' <summary>
    ''' Replaces the base price with BVENUA "7" table values, split at the same 81.5 height.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R88836(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As Global.WeltaRia.PKLibrary.NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim fLkrAnswerDimension As Single = winPMC.ContainingUnit.Width
        Dim fPreMod As Single
        Dim retcode As WeltaRia.Data.PricingReturnCodes = Nothing

        'start primary question block
        If (winProps.DV24_FrameHeightValue <= 81.5) Then
            fLkrAnswerDimension = winPMC.ContainingUnit.Width
            fLkrAnswerDimension = DataAccess.LookupPricingDim("2023 BVENUA Double Doors Base Price 7 610", "0", fLkrAnswerDimension, 0.0F, retcode, Me.m_iPriceBookID)
            fPreMod = fLkrAnswerDimension
            winPMC.SetPriceModValue("Base Price", fLkrAnswerDimension)
            AddPricingHistory("Base Price", fLkrAnswerDimension, iUnit, -1, -1, -1, "=", 88835, fPreMod, False)
        End If

        If (winProps.DV24_FrameHeightValue > 81.5) Then
            fLkrAnswerDimension = winPMC.ContainingUnit.Width
            fLkrAnswerDimension = DataAccess.LookupPricingDim("2023 BVENUA Double Doors Base Price 7 80", "0", fLkrAnswerDimension, 0.0F, retcode, Me.m_iPriceBookID)
            fPreMod = fLkrAnswerDimension
            winPMC.SetPriceModValue("Base Price", fLkrAnswerDimension)
            AddPricingHistory("Base Price", fLkrAnswerDimension, iUnit, -1, -1, -1, "=", 88834, fPreMod, False)
        End If
        'end primary question block
    End Sub

    ''' <summary>
    ''' Splits the PBWS window set on the operating panel answer. The two conditions are exact
    ''' complements, so exactly one routine runs. An empty or unexpected answer falls into the
    ''' non-center group.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R88629(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As Global.WeltaRia.PKLibrary.NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        '*Start primary question block
        If winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating" AndAlso winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" AndAlso winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" Then
            ' Runs for every answer other than the three center-panel variants.
            GeneratePriceMods_PB7_R88630(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating" OrElse winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" OrElse winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" Then
            ' Runs for any of the three center-panel variants. Adding a new center variant means
            ' updating both tests together so that they stay complementary.
            GeneratePriceMods_PB7_R88637(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        '*End primary question block
    End Sub

#End Region
End Class
