' Computes PB7 window price modifiers by walking a tree of rule methods. Each method tests answers
' stored on winProps, such as series, branding, product type, frame width and height, jamb depth,
' lock color and glass type, and then calls a child rule, writes a value into winPMC with a
' matching AddPricingHistory entry, or both. For series-5 Oreana windows, the width band picks a
' height rule, and the height rule picks a leaf that sets Base Price to a fixed amount by jamb
' depth. Custom condition results are cached on winProps in CF_/CFNotSet_ field pairs, so sibling
' rules share one evaluation. Call order matters: the glass rule reads Base Price only after the
' width and height leaves have written it.
Option Strict Off
Option Explicit On

Imports System
Imports WeltaRia.PKDataAccessInterface

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing
#Region "LineItemGen"
#Region "Window"

#Region "PB7"
    ''' <summary>
    ''' Routes a window to at most one child rule by series and branding answer. Oreana, the
    ''' Omega/Nuance/Standard group and the series-19 Nuance case test different answer texts, so no
    ''' more than one of the three calls can fire for a given answer.
    ''' </summary>
    <JitInPKCaching()> _
Private Sub GeneratePriceMods_PB7_R62919(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, _
ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Builds an OR chain; each later alternative is tried only while every earlier one is
        ' still False, so custom conditions are never evaluated when a cheaper test already
        ' matched.
        Dim bCondition As Boolean

        ' Both series 5 and series 21 send Oreana to R63072, but only while the branding question
        ' is visible; an Oreana answer on a hidden question skips it.
        If ((winProps.iSeriesID = 5) AndAlso (winProps.QV35_UnitType_ProductBrandingAnswer = "Oreana") AndAlso IsVisible(winProps.Q35_UnitType_ProductBranding)) OrElse _
((winProps.iSeriesID = 21) AndAlso (winProps.QV35_UnitType_ProductBrandingAnswer = "Oreana") AndAlso IsVisible(winProps.Q35_UnitType_ProductBranding)) Then

            GeneratePriceMods_PB7_R63072(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' Series 19 is excluded from the whole chain and handled on its own below. The Omega and
        ' Nuance alternatives test only series and answer text, with no visibility check.
        bCondition = (winProps.iSeriesID <> 19) AndAlso (winProps.QV35_UnitType_ProductBrandingAnswer = "Omega")
        If Not bCondition Then
            bCondition = (winProps.iSeriesID <> 19) AndAlso (winProps.QV35_UnitType_ProductBrandingAnswer = "Nuance")
        End If
        If Not bCondition Then
            bCondition = (winProps.iSeriesID <> 19) AndAlso (winProps.QV35_UnitType_ProductBrandingAnswer = "Standard")
            If bCondition Then
                ' Lazy cache: the custom condition runs only while its CFNotSet_ flag is True, and
                ' clearing the flag makes every later test on this winProps reuse the stored CF_
                ' value instead of calling CustomCondition again.
                If winProps.CFNotSet_IsClientIDR1478 Then
                    winProps.CF_IsClientIDR1478 = CustomCondition("IsClientIDR1478", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsClientIDR1478 = False
                End If
                ' bCondition is replaced by the client result, so Standard branding by itself does
                ' not qualify; if IsClientIDR1478 is False, the chain falls through and tries
                ' IsClientIDR1618.
                bCondition = winProps.CF_IsClientIDR1478
            End If
        End If
        If Not bCondition Then
            bCondition = (winProps.iSeriesID <> 19) AndAlso (winProps.QV35_UnitType_ProductBrandingAnswer = "Standard")
            If bCondition Then
                If winProps.CFNotSet_IsClientIDR1618 Then
                    winProps.CF_IsClientIDR1618 = CustomCondition("IsClientIDR1618", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsClientIDR1618 = False
                End If
                bCondition = winProps.CF_IsClientIDR1618
            End If
        End If
        ' However many alternatives matched, R63074 is called once.
        If bCondition Then

            GeneratePriceMods_PB7_R63074(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Covers the series-19 Nuance case that the chain above excludes, and here the branding
        ' question must be visible.
        If ((winProps.iSeriesID = 19) AndAlso (winProps.QV35_UnitType_ProductBrandingAnswer = "Nuance") AndAlso IsVisible(winProps.Q35_UnitType_ProductBranding)) Then

            GeneratePriceMods_PB7_R81888(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Applies the rules for an Oreana unit in this order: a product-type base-price rule, the
    ''' Security Bar reset, the lock-color rules, the Low E Argon Glass reset and Base Price
    ''' adjustment, and then a series-gated rule. When reached with series 21, none of the
    ''' product-type branches match, but the resets and later rules still run.
    ''' </summary>
    <JitInPKCaching()> _
Private Sub GeneratePriceMods_PB7_R63072(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, _
ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' The three product types are tested separately but can't match together, so at most one
        ' of these sets up Base Price before the glass adjustment further down reads it.
        If ((winProps.iPType = ProductTypes.Window) AndAlso (winProps.iSeriesID = 5)) Then

            GeneratePriceMods_PB7_R63212(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If ((winProps.iPType = ProductTypes.Ventilator) AndAlso (winProps.iSeriesID = 5)) Then

            GeneratePriceMods_PB7_R65490(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If ((winProps.iPType = ProductTypes.HIWWindow) AndAlso (winProps.iSeriesID = 5)) Then

            GeneratePriceMods_PB7_R63213(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Always runs, so Security Bar is 0 after every call unless a lock-color rule below
        ' changes it.
        If True Then

            Dim fNewValue As Single
            Dim fOldValue As Single

            fNewValue = 0
            fOldValue = fNewValue
            winPMC.SetPriceModValue("Security Bar", fNewValue)
            ' Nothing is read before the assignment, so the old and new values recorded with "="
            ' are both 0.
            AddPricingHistory("Security Bar", fNewValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 64099, fOldValue, False)
        End If
        ' The first lock-color group matches on answer text alone; the second, metallic group
        ' below also requires the question to be visible.
        If (winProps.QV46_Hardware_LockColorAnswer = "White ext White Int") OrElse _
(winProps.QV46_Hardware_LockColorAnswer = "Black Ext White Int") OrElse _
(winProps.QV46_Hardware_LockColorAnswer = "Brown Ext White Int") OrElse _
(winProps.QV46_Hardware_LockColorAnswer = "Cream Ext Cream Int") Then

            GeneratePriceMods_PB7_R82028(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If ((winProps.QV46_Hardware_LockColorAnswer = "Brass") AndAlso IsVisible(winProps.Q46_Hardware_LockColor)) OrElse _
((winProps.QV46_Hardware_LockColorAnswer = "Brushed Chrome") AndAlso IsVisible(winProps.Q46_Hardware_LockColor)) OrElse _
((winProps.QV46_Hardware_LockColorAnswer = "Oil Rubbed Bronze") AndAlso IsVisible(winProps.Q46_Hardware_LockColor)) OrElse _
((winProps.QV46_Hardware_LockColorAnswer = "Satin Nickel") AndAlso IsVisible(winProps.Q46_Hardware_LockColor)) Then

            GeneratePriceMods_PB7_R82030(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Resets Low E Argon Glass to 0 before the glass-type test, regardless of the answer.
        If True Then

            Dim fNewValue As Single
            Dim fOldValue As Single

            fNewValue = 0
            fOldValue = fNewValue
            winPMC.SetPriceModValue("Low E Argon Glass", fNewValue)
            AddPricingHistory("Low E Argon Glass", fNewValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 79733, fOldValue, False)
        End If
        ' Worked trace: the glass modifier was set to 0 just above, so with a container that
        ' returns what was stored, fOldValue is 0 and a Base Price of 3521 stays 3521. The history
        ' row records "-" with the subtracted amount in the old-value slot.
        If ((winProps.QV36_Glass_GlassTypeAnswer = "Low-E/Argon") AndAlso IsVisible(winProps.Q36_Glass_GlassType)) Then

            Dim fNewValue As Single
            Dim fOldValue As Single

            fOldValue = winPMC.GetPriceModValue("Low E Argon Glass")
            fNewValue = winPMC.GetPriceModValue("Base Price")

            ' Base Price here is whatever the width/height leaf reached through the product-type
            ' branch wrote, or the value it had before this method if no leaf matched.
            fNewValue = (fNewValue - fOldValue)
            winPMC.SetPriceModValue("Base Price", fNewValue)
            AddPricingHistory("Base Price", fNewValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "-", 79470, fOldValue, False)
        End If
        ' When reached from R62919, the series is 5 or 21, so this test passes on that path.
        If (winProps.iSeriesID <> 20) AndAlso (winProps.iSeriesID <> 14) AndAlso (winProps.iSeriesID <> 14) AndAlso (winProps.iSeriesID <> 16) Then

            GeneratePriceMods_PB7_R75551(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Picks one of four frame-width bands: (0, 59.375], (59.375, 70.375], (70.375, 83.375] and
    ''' (83.375, 94.25]. The bands don't overlap, so at most one child runs; for example, a width of
    ''' 72 goes to R65466. A width of 0 or less, a width above 94.25 or a hidden width field calls
    ''' nothing, and Base Price stays as it was.
    ''' </summary>
    <JitInPKCaching()> _
Private Sub GeneratePriceMods_PB7_R63212(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, _
ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Upper bounds are inclusive, so a width of exactly 59.375 falls in this first band and
        ' not the next.
        If ((winProps.DV5_FrameWidthValue <= 59.375F) AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso _
((winProps.DV5_FrameWidthValue > 0) AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then

            GeneratePriceMods_PB7_R63262(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If ((winProps.DV5_FrameWidthValue > 59.375F) AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso _
((winProps.DV5_FrameWidthValue <= 70.375F) AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then

            GeneratePriceMods_PB7_R63263(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If ((winProps.DV5_FrameWidthValue <= 83.375F) AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso _
((winProps.DV5_FrameWidthValue > 70.375F) AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then

            GeneratePriceMods_PB7_R65466(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If ((winProps.DV5_FrameWidthValue <= 94.25F) AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso _
((winProps.DV5_FrameWidthValue > 83.375F) AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then

            GeneratePriceMods_PB7_R65467(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Splits the narrowest width band by frame height. The cutoff is 81.1875 without an all-PVC
    ''' sill and 81.5 with one, so a visible height always reaches exactly one of R65477 and R65478.
    ''' </summary>
    <JitInPKCaching()> _
Private Sub GeneratePriceMods_PB7_R63262(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, _
ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim bCondition As Boolean

        ' First alternative: short enough for the non-PVC cutoff. The sill condition is evaluated
        ' only if the height test passes, and is then negated, so this arm applies to units
        ' without an all-PVC sill.
        bCondition = (winProps.DV24_FrameHeightValue <= 81.1875F) AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        ' Second alternative: an all-PVC sill earns the looser 81.5 cutoff. Example: height 81.3
        ' with the sill fails the first arm (81.3 > 81.1875) but passes here.
        If Not bCondition Then
            bCondition = (winProps.DV24_FrameHeightValue <= 81.5F) AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then

            GeneratePriceMods_PB7_R65477(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' Taller branch mirrors the shorter one. For height 81.3 with an all-PVC sill, this arm is
        ' False (the sill is present) and the next is False (81.3 ≤ 81.5), so only R65477 runs.
        ' For 81.3 without the sill, this arm is True and R65478 runs.
        bCondition = (winProps.DV24_FrameHeightValue > 81.1875F) AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = (winProps.DV24_FrameHeightValue > 81.5F) AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        ' If the height field is hidden, both tests are False, neither leaf runs and IsAllPVCSill
        ' is never evaluated.
        If bCondition Then

            GeneratePriceMods_PB7_R65478(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Leaf for narrow, shorter units: sets Base Price to 3050 for any of the four listed jamb
    ''' depths. Any other depth answer leaves Base Price unchanged.
    ''' </summary>
    <JitInPKCaching()> _
Private Sub GeneratePriceMods_PB7_R65477(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, _
ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse _
(winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") Then

            Dim fNewValue As Single
            Dim fOldValue As Single

            fNewValue = 0
            ' Starting from 0 and adding the constant makes the result the constant itself; "="
            ' replaces Base Price rather than adding to it.
            fNewValue = (fNewValue + 3050)
            ' With an assignment, the recorded old value is the same as the new one.
            fOldValue = fNewValue
            winPMC.SetPriceModValue("Base Price", fNewValue)
            AddPricingHistory("Base Price", fNewValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 64268, fOldValue, False)
        End If
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse _
(winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then

            Dim fNewValue As Single
            Dim fOldValue As Single

            fNewValue = 0
            fNewValue = (fNewValue + 3050)
            fOldValue = fNewValue
            winPMC.SetPriceModValue("Base Price", fNewValue)
            AddPricingHistory("Base Price", fNewValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 65468, fOldValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Leaf for narrow, taller units: 5 1/2" and 5 3/8" depths set Base Price to 3658, and 6 5/8"
    ''' and 7 1/4" depths set it to 3793. Other depths leave it as it was.
    ''' </summary>
    <JitInPKCaching()> _
Private Sub GeneratePriceMods_PB7_R65478(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, _
ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse _
(winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") Then

            Dim fNewValue As Single
            Dim fOldValue As Single

            fNewValue = 0
            fNewValue = (fNewValue + 3658)
            fOldValue = fNewValue
            winPMC.SetPriceModValue("Base Price", fNewValue)
            AddPricingHistory("Base Price", fNewValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 65476, fOldValue, False)
        End If
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse _
(winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then

            Dim fNewValue As Single
            Dim fOldValue As Single

            fNewValue = 0
            fNewValue = (fNewValue + 3793)
            fOldValue = fNewValue
            winPMC.SetPriceModValue("Base Price", fNewValue)
            AddPricingHistory("Base Price", fNewValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 65475, fOldValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Same height split as R63262 for the 59.375–70.375 width band, sending shorter units to
    ''' R65481 and taller ones to R65482. The IsAllPVCSill result cached by a sibling on the same
    ''' winProps is reused here.
    ''' </summary>
    <JitInPKCaching()> _
Private Sub GeneratePriceMods_PB7_R63263(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, _
ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim bCondition As Boolean

        ' As before, this arm requires the sill condition to be False; a True sill falls through
        ' to the 81.5 test below.
        bCondition = (winProps.DV24_FrameHeightValue <= 81.1875F) AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = (winProps.DV24_FrameHeightValue <= 81.5F) AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        ' Exactly one of R65481 and R65482 runs when the height is visible; neither runs when it
        ' is hidden.
        If bCondition Then

            GeneratePriceMods_PB7_R65481(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' Height 81.4 without an all-PVC sill lands here (81.4 > 81.1875). With the sill, it stays
        ' in the shorter rule because 81.4 ≤ 81.5.
        bCondition = (winProps.DV24_FrameHeightValue > 81.1875F) AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = (winProps.DV24_FrameHeightValue > 81.5F) AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then

            GeneratePriceMods_PB7_R65482(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Leaf for shorter units in the 59.375–70.375 band: both depth pairs set Base Price to 3219,
    ''' and the two history entries differ only in their rule number.
    ''' </summary>
    <JitInPKCaching()> _
Private Sub GeneratePriceMods_PB7_R65481(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, _
ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse _
(winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") Then

            Dim fNewValue As Single
            Dim fOldValue As Single

            fNewValue = 0
            ' The result is simply 3219, which replaces any earlier Base Price.
            fNewValue = (fNewValue + 3219)
            fOldValue = fNewValue
            winPMC.SetPriceModValue("Base Price", fNewValue)
            AddPricingHistory("Base Price", fNewValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 65480, fOldValue, False)
        End If
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse _
(winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then

            Dim fNewValue As Single
            Dim fOldValue As Single

            fNewValue = 0
            fNewValue = (fNewValue + 3219)
            fOldValue = fNewValue
            winPMC.SetPriceModValue("Base Price", fNewValue)
            AddPricingHistory("Base Price", fNewValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 65479, fOldValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Leaf for taller units in the 59.375–70.375 band: 3888 for 5 1/2" and 5 3/8" depths, 4023 for
    ''' 6 5/8" and 7 1/4". Unlisted depths write nothing.
    ''' </summary>
    <JitInPKCaching()> _
Private Sub GeneratePriceMods_PB7_R65482(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, _
ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse _
(winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") Then

            Dim fNewValue As Single
            Dim fOldValue As Single

            fNewValue = 0
            fNewValue = (fNewValue + 3888)
            fOldValue = fNewValue
            winPMC.SetPriceModValue("Base Price", fNewValue)
            AddPricingHistory("Base Price", fNewValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 65470, fOldValue, False)
        End If
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse _
(winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then

            Dim fNewValue As Single
            Dim fOldValue As Single

            fNewValue = 0
            fNewValue = (fNewValue + 4023)
            fOldValue = fNewValue
            winPMC.SetPriceModValue("Base Price", fNewValue)
            AddPricingHistory("Base Price", fNewValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 65469, fOldValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Same height split for the 70.375–83.375 width band, choosing between R79428 and R79429, with
    ''' the IsAllPVCSill result shared through the winProps cache.
    ''' </summary>
    <JitInPKCaching()> _
Private Sub GeneratePriceMods_PB7_R65466(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, _
ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim bCondition As Boolean

        ' Example: width 72 and height 80 with the field visible make this arm True unless the
        ' sill condition is True; in that case the 81.5 arm below catches it, so R79428 runs
        ' either way.
        bCondition = (winProps.DV24_FrameHeightValue <= 81.1875F) AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = (winProps.DV24_FrameHeightValue <= 81.5F) AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then

            GeneratePriceMods_PB7_R79428(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' Taller units reach R79429 under the same sill-dependent cutoffs, 81.1875 or 81.5.
        bCondition = (winProps.DV24_FrameHeightValue > 81.1875F) AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = (winProps.DV24_FrameHeightValue > 81.5F) AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then

            GeneratePriceMods_PB7_R79429(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Shorter units in the 70.375–83.375 width band. 5 1/2" and 5 3/8" depths set 3521, and
    ''' 6 5/8" and 7 1/4" depths set 3655.
    ''' </summary>
    <JitInPKCaching()> _
Private Sub GeneratePriceMods_PB7_R79428(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, _
ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' A depth answer outside these four strings writes no Base Price and no history row.
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse _
(winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") Then

            Dim fNewValue As Single
            Dim fOldValue As Single

            fNewValue = 0
            fNewValue = (fNewValue + 3521)
            ' Old and new values are both 3521 in this branch, and both 3655 in the next one.
            fOldValue = fNewValue
            winPMC.SetPriceModValue("Base Price", fNewValue)
            AddPricingHistory("Base Price", fNewValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 65472, fOldValue, False)
        End If
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse _
(winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then

            Dim fNewValue As Single
            Dim fOldValue As Single

            fNewValue = 0
            fNewValue = (fNewValue + 3655)
            fOldValue = fNewValue
            winPMC.SetPriceModValue("Base Price", fNewValue)
            AddPricingHistory("Base Price", fNewValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 79426, fOldValue, False)
        End If
    End Sub

#End Region

#End Region
#End Region

End Class
