Option Strict Off
Option Explicit On

Imports System
Imports WeltaRia
Imports WeltaRia.Data

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing


    ''' <summary>
    ''' Base price from the ODYB6045 double door tables. The 7 610 table is used up to a frame
    ''' height of 81.5 and the 7 80 table above it, each looked up by unit width. The two tests
    ''' exclude each other, so at most one lookup runs.
    ''' </summary>
    <ParadigmPlus.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R89387( _
        ByVal wsProps As WindowSetInfo_PB7, _
        ByVal winProps As WindowInfo_PB7, _
        ByVal gaProps As GrilleAppInfo_PB7, _
        ByVal winPMC As PriceModContainer, _
        ByVal iUnit As Integer)

        'R89387: If Window / Product / Frame Height <= 81.5 Then .EQUATION DB Lookup ( Dim 1 = 2023 ODYB6045 Double Doors Base Price 7 610; 0, Dim 2 = Window / Dimensions / Width, Dim 3 = 0, Value = Base Price, Negate = False )

        If winProps.DV24_FrameHeightValue <= 81.5 Then
            Dim vsaPKLibrary As ParadigmPlus.VSAPKLibrary = Me

            Dim dblValue As Double
            Dim dblTmp As Double
            Dim dblLUDim1 As Double

            Dim ePricingResult As PricingReturnCodes

            ' The lookup key is the width of the containing unit, not of this window, and the
            ' second dimension is the fixed string "0". For example, a unit 72 wide is looked up
            ' as (72, "0") in the named table.
            dblLUDim1 = winPMC.ContainingUnit.Width
            dblValue = 0
            dblTmp = vsaPKLibrary.DataAccess.LookupPricingDim("2023 ODYB6045 Double Doors Base Price 7 610", "0", dblLUDim1, dblValue, ePricingResult, m_iPriceBookID)
            ' The return value replaces dblValue, so anything the call wrote into its own dblValue
            ' argument is discarded. The 0 set before the call only affects what the call
            ' receives.
            dblValue = dblTmp
            'R89387: .EQUATION DB Lookup ( Dim 1 = 2023 ODYB6045 Double Doors Base Price 7 610; 0, Dim 2 = Window/Dimensions/Width, Dim 3 = 0, Value = Base Price, Negate = False 
            Dim dblOriginalValue As Double = dblValue
            winPMC.SetPriceModValue("Base Price", dblValue)

            ' The original value passed equals the set value because nothing adjusts the looked-up
            ' price between lookup and set. The numeric argument differs for each branch, so keep
            ' each one paired with its table.
            AddPricingHistory("Base Price", dblValue, iUnit, -1, SubUnitTypes.stInvalid, -1, "=", 89388, dblOriginalValue, 0)

        End If

        'R89388: If Window / Product / Frame Height > 81.5 Then .EQUATION DB Lookup ( Dim 1 = 2023 ODYB6045 Double Doors Base Price 7 80; 0, Dim 2 = Window / Dimensions / Width, Dim 3 = 0, Value = Base Price, Negate = False )

        If winProps.DV24_FrameHeightValue > 81.5 Then
            Dim vsaPKLibrary As ParadigmPlus.VSAPKLibrary = Me

            Dim dblValue As Double
            Dim dblTmp As Double
            Dim dblLUDim1 As Double

            Dim ePricingResult As PricingReturnCodes

            dblLUDim1 = winPMC.ContainingUnit.Width
            dblValue = 0
            ' A height above 81.5 reads the 80 table, and a height of exactly 81.5 reads the 610
            ' table in the block above.
            dblTmp = vsaPKLibrary.DataAccess.LookupPricingDim("2023 ODYB6045 Double Doors Base Price 7 80", "0", dblLUDim1, dblValue, ePricingResult, m_iPriceBookID)
            dblValue = dblTmp
            'R89388: .EQUATION DB Lookup ( Dim 1 = 2023 ODYB6045 Double Doors Base Price 7 80; 0, Dim 2 = Window/Dimensions/Width, Dim 3 = 0, Value = Base Price, Negate = False 
            Dim dblOriginalValue As Double = dblValue
            winPMC.SetPriceModValue("Base Price", dblValue)

            AddPricingHistory("Base Price", dblValue, iUnit, -1, SubUnitTypes.stInvalid, -1, "=", 89389, dblOriginalValue, 0)

        End If

    End Sub


    ''' <summary>
    ''' Entry rule for triple door base price. It routes on the exterior-view operating panel
    ''' answer: center-operating units go to R88595 and all others go to R88591.
    ''' </summary>
    <ParadigmPlus.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R88557( _
        ByVal wsProps As WindowSetInfo_PB7, _
        ByVal winProps As WindowInfo_PB7, _
        ByVal gaProps As GrilleAppInfo_PB7, _
        ByVal winPMC As PriceModContainer, _
        ByVal iUnit As Integer)

        ' These two tests are exact complements over the same three answers, so exactly one of
        ' R88591 and R88595 runs. Any other answer, including an empty one, goes to R88591.
        If (((winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating") _
                    AndAlso (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right") _
                    AndAlso (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left"))) Then

            ' R88591 and R88595 are called with the same arguments, so whatever one rule caches on
            ' winProps is also visible to the rules it calls.
            GeneratePriceMods_PB7_R88591(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If (((winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating") _
                    OrElse (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left") _
                    OrElse (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right"))) Then

            GeneratePriceMods_PB7_R88595(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Routes units that are not center-operating by base jamb depth to the XOX 5 or XOX 7 table
    ''' rules.
    ''' </summary>
    <ParadigmPlus.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R88591( _
        ByVal wsProps As WindowSetInfo_PB7, _
        ByVal winProps As WindowInfo_PB7, _
        ByVal gaProps As GrilleAppInfo_PB7, _
        ByVal winPMC As PriceModContainer, _
        ByVal iUnit As Integer)

        ' Only these four depth answers lead to a price. 5 1/2 or 5 3/8 use the XOX 5 tables
        ' through R88590; 7 1/4 or 6 5/8 use the XOX 7 tables through R88592. Any other depth
        ' matches neither test, and no Base Price is set here.
        If (((winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") _
                    OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8"""))) Then

            GeneratePriceMods_PB7_R88590(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If (((winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") _
                    OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8"""))) Then

            GeneratePriceMods_PB7_R88592(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub


    ''' <summary>
    ''' Sets the default ODY XOX 5 base price by frame height, then lets the client group, brand and
    ''' IDB6045 rules set it again from their own tables.
    ''' </summary>
    <ParadigmPlus.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R88590( _
        ByVal wsProps As WindowSetInfo_PB7, _
        ByVal winProps As WindowInfo_PB7, _
        ByVal gaProps As GrilleAppInfo_PB7, _
        ByVal winPMC As PriceModContainer, _
        ByVal iUnit As Integer)

        'R88590: If Window / Frame / Height > 81.5 Then .EQUATION DB Lookup ( Dim 1 = 2023 ODY Triple Door Base Price XOX 5 80; 0, Dim 2 = Window / Dimensions / Width, Dim 3 = 0, Value = Base Price, Negate = False )

        If winProps.DV24_FrameHeightValue > 81.5 Then
            Dim vsaPKLibrary As ParadigmPlus.VSAPKLibrary = Me

            Dim dblValue As Double
            Dim dblTmp As Double
            Dim dblLUDim1 As Double

            Dim ePricingResult As PricingReturnCodes

            dblLUDim1 = winPMC.ContainingUnit.Width
            dblValue = 0
            ' The table name carries the depth group 5, matching the 5 1/2 and 5 3/8 jamb answers
            ' routed here.
            dblTmp = vsaPKLibrary.DataAccess.LookupPricingDim("2023 ODY Triple Door Base Price XOX 5 80", "0", dblLUDim1, dblValue, ePricingResult, m_iPriceBookID)
            dblValue = dblTmp
            'R88590: .EQUATION DB Lookup ( Dim 1 = 2023 ODY Triple Door Base Price XOX 5 80; 0, Dim 2 = Window/Dimensions/Width, Dim 3 = 0, Value = Base Price, Negate = False 
            Dim dblOriginalValue As Double = dblValue
            winPMC.SetPriceModValue("Base Price", dblValue)

            AddPricingHistory("Base Price", dblValue, iUnit, -1, SubUnitTypes.stInvalid, -1, "=", 88556, dblOriginalValue, 0)

        End If
        ' The <= test includes 81.5 itself. A frame height of 81.5 takes the 610 table, while
        ' 81.51 takes the 80 table above. Together the two tests split heights at 81.5 with no
        ' gap.
        If winProps.DV24_FrameHeightValue <= 81.5 Then
            Dim vsaPKLibrary As ParadigmPlus.VSAPKLibrary = Me

            Dim dblValue As Double
            Dim dblTmp As Double
            Dim dblLUDim1 As Double

            Dim ePricingResult As PricingReturnCodes

            dblLUDim1 = winPMC.ContainingUnit.Width
            dblValue = 0
            dblTmp = vsaPKLibrary.DataAccess.LookupPricingDim("2023 ODY Triple Door Base Price XOX 5 610", "0", dblLUDim1, dblValue, ePricingResult, m_iPriceBookID)
            dblValue = dblTmp
            'R88590: .EQUATION DB Lookup ( Dim 1 = 2023 ODY Triple Door Base Price XOX 5 610; 0, Dim 2 = Window/Dimensions/Width, Dim 3 = 0, Value = Base Price, Negate = False 
            Dim dblOriginalValue As Double = dblValue
            winPMC.SetPriceModValue("Base Price", dblValue)

            AddPricingHistory("Base Price", dblValue, iUnit, -1, SubUnitTypes.stInvalid, -1, "=", 88593, dblOriginalValue, 0)

        End If

        ' Every rule called below sets Base Price again after the default height lookup above.
        ' Moving a call changes which value is set last, so keep the order: client group, then
        ' brand, then Oreana, then IDB6045.
        Dim bCondition As Boolean

        ' Each client condition is evaluated at most once per winProps. CFNotSet marks it as not
        ' yet evaluated, and clearing it after storing CF_ lets later rules on the same winProps
        ' reuse the stored answer without calling CustomCondition again.
        If winProps.CFNotSet_IsClientGroupCASTLE Then
            winProps.CF_IsClientGroupCASTLE = CustomCondition("IsClientGroupCASTLE", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_IsClientGroupCASTLE = False
        End If
        bCondition = winProps.CF_IsClientGroupCASTLE
        ' The group tests stop at the first true one. Groups after it are not evaluated here, so
        ' their CFNotSet flags stay set, and a later rule that needs them will call
        ' CustomCondition at that point.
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
                ' The condition name passed here has a hyphen that the property names lack. When
                ' renaming either one, keep the two spellings as they stand, because only this
                ' line ties them together.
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

            GeneratePriceMods_PB7_R88911(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' bCondition is reused. The group result has already been acted on, and this line starts a
        ' fresh test. Nuance or Omega qualify on brand alone; Standard qualifies only together
        ' with client IDR1478 or IDR1618.
        bCondition = (winProps.QV35_UnitType_ProductBrandingAnswer = "Nuance")
        If Not bCondition Then
            bCondition = (winProps.QV35_UnitType_ProductBrandingAnswer = "Omega")
        End If
        If Not bCondition Then
            bCondition = (winProps.QV35_UnitType_ProductBrandingAnswer = "Standard")
            ' IDR1478 is evaluated only for a Standard unit. For Nuance or Omega its flag stays
            ' set and CustomCondition is not called.
            If bCondition Then
                If winProps.CFNotSet_IsClientIDR1478 Then
                    winProps.CF_IsClientIDR1478 = CustomCondition("IsClientIDR1478", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsClientIDR1478 = False
                End If
                bCondition = winProps.CF_IsClientIDR1478
            End If
        End If
        ' Brand is tested again here because bCondition now holds the IDR1478 answer rather than
        ' the brand match. IDR1618 is therefore evaluated only for a Standard unit that is not
        ' IDR1478. Any other brand, or Standard with neither client, skips R88930.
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

            GeneratePriceMods_PB7_R88930(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If (winProps.QV35_UnitType_ProductBrandingAnswer = "Oreana") Then

            GeneratePriceMods_PB7_R88927(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' This test does not depend on brand or group, so this condition is evaluated here for
        ' every unit that reaches this rule, unless it is already cached. When true, R89390 runs
        ' last and sets Base Price last in this method.
        If winProps.CFNotSet_IsClientIDB6045 Then
            winProps.CF_IsClientIDB6045 = CustomCondition("IsClientIDB6045", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_IsClientIDB6045 = False
        End If
        ' The cached answer is read even when it was stored by an earlier rule, so a condition
        ' evaluated once decides every later IDB6045 test for this winProps.
        If winProps.CF_IsClientIDB6045 Then

            GeneratePriceMods_PB7_R89390(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' ODYTMBR XOX 5 variant. It runs when any of the five group or client conditions in R88590
    ''' holds, and it uses the 80 table above a height of 81.5 and the 610 table otherwise.
    ''' </summary>
    <ParadigmPlus.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R88911( _
        ByVal wsProps As WindowSetInfo_PB7, _
        ByVal winProps As WindowInfo_PB7, _
        ByVal gaProps As GrilleAppInfo_PB7, _
        ByVal winPMC As PriceModContainer, _
        ByVal iUnit As Integer)

        'R88911: If Window / Frame / Height > 81.5 Then .EQUATION DB Lookup ( Dim 1 = 2023 ODYTMBR Triple Door Base Price XOX 5 80; 0, Dim 2 = Window / Dimensions / Width, Dim 3 = 0, Value = Base Price, Negate = False )

        If winProps.DV24_FrameHeightValue > 81.5 Then
            Dim vsaPKLibrary As ParadigmPlus.VSAPKLibrary = Me

            Dim dblValue As Double
            Dim dblTmp As Double
            Dim dblLUDim1 As Double

            Dim ePricingResult As PricingReturnCodes

            dblLUDim1 = winPMC.ContainingUnit.Width
            dblValue = 0
            dblTmp = vsaPKLibrary.DataAccess.LookupPricingDim("2023 ODYTMBR Triple Door Base Price XOX 5 80", "0", dblLUDim1, dblValue, ePricingResult, m_iPriceBookID)
            dblValue = dblTmp
            'R88911: .EQUATION DB Lookup ( Dim 1 = 2023 ODYTMBR Triple Door Base Price XOX 5 80; 0, Dim 2 = Window/Dimensions/Width, Dim 3 = 0, Value = Base Price, Negate = False 
            Dim dblOriginalValue As Double = dblValue
            winPMC.SetPriceModValue("Base Price", dblValue)

            AddPricingHistory("Base Price", dblValue, iUnit, -1, SubUnitTypes.stInvalid, -1, "=", 88910, dblOriginalValue, 0)

        End If
        If winProps.DV24_FrameHeightValue <= 81.5 Then
            Dim vsaPKLibrary As ParadigmPlus.VSAPKLibrary = Me

            Dim dblValue As Double
            Dim dblTmp As Double
            Dim dblLUDim1 As Double

            Dim ePricingResult As PricingReturnCodes

            dblLUDim1 = winPMC.ContainingUnit.Width
            dblValue = 0
            dblTmp = vsaPKLibrary.DataAccess.LookupPricingDim("2023 ODYTMBR Triple Door Base Price XOX 5 610", "0", dblLUDim1, dblValue, ePricingResult, m_iPriceBookID)
            dblValue = dblTmp
            'R88911: .EQUATION DB Lookup ( Dim 1 = 2023 ODYTMBR Triple Door Base Price XOX 5 610; 0, Dim 2 = Window/Dimensions/Width, Dim 3 = 0, Value = Base Price, Negate = False 
            Dim dblOriginalValue As Double = dblValue
            winPMC.SetPriceModValue("Base Price", dblValue)

            AddPricingHistory("Base Price", dblValue, iUnit, -1, SubUnitTypes.stInvalid, -1, "=", 88909, dblOriginalValue, 0)

        End If
    End Sub

    ''' <summary>
    ''' ODYNUA XOX 5 variant for Nuance, Omega, or a qualifying Standard unit. The height split is
    ''' the same as in R88590.
    ''' </summary>
    <ParadigmPlus.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R88930( _
        ByVal wsProps As WindowSetInfo_PB7, _
        ByVal winProps As WindowInfo_PB7, _
        ByVal gaProps As GrilleAppInfo_PB7, _
        ByVal winPMC As PriceModContainer, _
        ByVal iUnit As Integer)

        'R88930: If Window / Frame / Height > 81.5 Then .EQUATION DB Lookup ( Dim 1 = 2023 ODYNUA Triple Door Base Price XOX 5 80; 0, Dim 2 = Window / Dimensions / Width, Dim 3 = 0, Value = Base Price, Negate = False )

        If winProps.DV24_FrameHeightValue > 81.5 Then
            Dim vsaPKLibrary As ParadigmPlus.VSAPKLibrary = Me

            Dim dblValue As Double
            Dim dblTmp As Double
            Dim dblLUDim1 As Double

            Dim ePricingResult As PricingReturnCodes

            dblLUDim1 = winPMC.ContainingUnit.Width
            dblValue = 0
            dblTmp = vsaPKLibrary.DataAccess.LookupPricingDim("2023 ODYNUA Triple Door Base Price XOX 5 80", "0", dblLUDim1, dblValue, ePricingResult, m_iPriceBookID)
            dblValue = dblTmp
            'R88930: .EQUATION DB Lookup ( Dim 1 = 2023 ODYNUA Triple Door Base Price XOX 5 80; 0, Dim 2 = Window/Dimensions/Width, Dim 3 = 0, Value = Base Price, Negate = False 
            Dim dblOriginalValue As Double = dblValue
            winPMC.SetPriceModValue("Base Price", dblValue)

            AddPricingHistory("Base Price", dblValue, iUnit, -1, SubUnitTypes.stInvalid, -1, "=", 88931, dblOriginalValue, 0)

        End If
        'R88930: If Window / Frame / Height <= 81.5 Then .EQUATION DB Lookup ( Dim 1 = 2023 ODYNUA Triple Door Base Price XOX 5 610; 0, Dim 2 = Window / Dimensions / Width, Dim 3 = 0, Value = Base Price, Negate = False )

        If winProps.DV24_FrameHeightValue <= 81.5 Then
            Dim vsaPKLibrary As ParadigmPlus.VSAPKLibrary = Me

            Dim dblValue As Double
            Dim dblTmp As Double
            Dim dblLUDim1 As Double

            Dim ePricingResult As PricingReturnCodes

            dblLUDim1 = winPMC.ContainingUnit.Width
            dblValue = 0
            dblTmp = vsaPKLibrary.DataAccess.LookupPricingDim("2023 ODYNUA Triple Door Base Price XOX 5 610", "0", dblLUDim1, dblValue, ePricingResult, m_iPriceBookID)
            dblValue = dblTmp
            'R88930: .EQUATION DB Lookup ( Dim 1 = 2023 ODYNUA Triple Door Base Price XOX 5 610; 0, Dim 2 = Window/Dimensions/Width, Dim 3 = 0, Value = Base Price, Negate = False 
            Dim dblOriginalValue As Double = dblValue
            winPMC.SetPriceModValue("Base Price", dblValue)

            AddPricingHistory("Base Price", dblValue, iUnit, -1, SubUnitTypes.stInvalid, -1, "=", 88932, dblOriginalValue, 0)

        End If
    End Sub

    ''' <summary>
    ''' ODYOREA XOX 5 variant for the Oreana brand. The height split is the same as in R88590.
    ''' </summary>
    <ParadigmPlus.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R88927( _
        ByVal wsProps As WindowSetInfo_PB7, _
        ByVal winProps As WindowInfo_PB7, _
        ByVal gaProps As GrilleAppInfo_PB7, _
        ByVal winPMC As PriceModContainer, _
        ByVal iUnit As Integer)

        'R88927: If Window / Frame / Height > 81.5 Then .EQUATION DB Lookup ( Dim 1 = 2023 ODYOREA Triple Door Base Price XOX 5 80; 0, Dim 2 = Window / Dimensions / Width, Dim 3 = 0, Value = Base Price, Negate = False )

        If winProps.DV24_FrameHeightValue > 81.5 Then
            Dim vsaPKLibrary As ParadigmPlus.VSAPKLibrary = Me

            Dim dblValue As Double
            Dim dblTmp As Double
            Dim dblLUDim1 As Double

            Dim ePricingResult As PricingReturnCodes

            dblLUDim1 = winPMC.ContainingUnit.Width
            dblValue = 0
            dblTmp = vsaPKLibrary.DataAccess.LookupPricingDim("2023 ODYOREA Triple Door Base Price XOX 5 80", "0", dblLUDim1, dblValue, ePricingResult, m_iPriceBookID)
            dblValue = dblTmp
            'R88927: .EQUATION DB Lookup ( Dim 1 = 2023 ODYOREA Triple Door Base Price XOX 5 80; 0, Dim 2 = Window/Dimensions/Width, Dim 3 = 0, Value = Base Price, Negate = False 
            Dim dblOriginalValue As Double = dblValue
            winPMC.SetPriceModValue("Base Price", dblValue)

            AddPricingHistory("Base Price", dblValue, iUnit, -1, SubUnitTypes.stInvalid, -1, "=", 88928, dblOriginalValue, 0)

        End If
        'R88927: If Window / Frame / Height <= 81.5 Then .EQUATION DB Lookup ( Dim 1 = 2023 ODYOREA Triple Door Base Price XOX 5 610; 0, Dim 2 = Window / Dimensions / Width, Dim 3 = 0, Value = Base Price, Negate = False )

        If winProps.DV24_FrameHeightValue <= 81.5 Then
            Dim vsaPKLibrary As ParadigmPlus.VSAPKLibrary = Me

            Dim dblValue As Double
            Dim dblTmp As Double
            Dim dblLUDim1 As Double

            Dim ePricingResult As PricingReturnCodes

            dblLUDim1 = winPMC.ContainingUnit.Width
            dblValue = 0
            dblTmp = vsaPKLibrary.DataAccess.LookupPricingDim("2023 ODYOREA Triple Door Base Price XOX 5 610", "0", dblLUDim1, dblValue, ePricingResult, m_iPriceBookID)
            dblValue = dblTmp
            'R88927: .EQUATION DB Lookup ( Dim 1 = 2023 ODYOREA Triple Door Base Price XOX 5 610; 0, Dim 2 = Window/Dimensions/Width, Dim 3 = 0, Value = Base Price, Negate = False 
            Dim dblOriginalValue As Double = dblValue
            winPMC.SetPriceModValue("Base Price", dblValue)

            AddPricingHistory("Base Price", dblValue, iUnit, -1, SubUnitTypes.stInvalid, -1, "=", 88929, dblOriginalValue, 0)

        End If
    End Sub

    ''' <summary>
    ''' ODYB6045 XOX 5 variant. It is called last from R88590, so when it runs, its lookup is the
    ''' last Base Price set there.
    ''' </summary>
    <ParadigmPlus.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R89390( _
        ByVal wsProps As WindowSetInfo_PB7, _
        ByVal winProps As WindowInfo_PB7, _
        ByVal gaProps As GrilleAppInfo_PB7, _
        ByVal winPMC As PriceModContainer, _
        ByVal iUnit As Integer)

        'R89390: If Window / Frame / Height > 81.5 Then .EQUATION DB Lookup ( Dim 1 = 2023 ODYB6045 Triple Door Base Price XOX 5 80; 0, Dim 2 = Window / Dimensions / Width, Dim 3 = 0, Value = Base Price, Negate = False )

        If winProps.DV24_FrameHeightValue > 81.5 Then
            Dim vsaPKLibrary As ParadigmPlus.VSAPKLibrary = Me

            Dim dblValue As Double
            Dim dblTmp As Double
            Dim dblLUDim1 As Double

            Dim ePricingResult As PricingReturnCodes

            dblLUDim1 = winPMC.ContainingUnit.Width
            dblValue = 0
            dblTmp = vsaPKLibrary.DataAccess.LookupPricingDim("2023 ODYB6045 Triple Door Base Price XOX 5 80", "0", dblLUDim1, dblValue, ePricingResult, m_iPriceBookID)
            dblValue = dblTmp
            'R89390: .EQUATION DB Lookup ( Dim 1 = 2023 ODYB6045 Triple Door Base Price XOX 5 80; 0, Dim 2 = Window/Dimensions/Width, Dim 3 = 0, Value = Base Price, Negate = False 
            Dim dblOriginalValue As Double = dblValue
            winPMC.SetPriceModValue("Base Price", dblValue)

            AddPricingHistory("Base Price", dblValue, iUnit, -1, SubUnitTypes.stInvalid, -1, "=", 89391, dblOriginalValue, 0)

        End If
        'R89390: If Window / Frame / Height <= 81.5 Then .EQUATION DB Lookup ( Dim 1 = 2023 ODYB6045 Triple Door Base Price XOX 5 610; 0, Dim 2 = Window / Dimensions / Width, Dim 3 = 0, Value = Base Price, Negate = False )

        If winProps.DV24_FrameHeightValue <= 81.5 Then
            Dim vsaPKLibrary As ParadigmPlus.VSAPKLibrary = Me

            Dim dblValue As Double
            Dim dblTmp As Double
            Dim dblLUDim1 As Double

            Dim ePricingResult As PricingReturnCodes

            dblLUDim1 = winPMC.ContainingUnit.Width
            dblValue = 0
            dblTmp = vsaPKLibrary.DataAccess.LookupPricingDim("2023 ODYB6045 Triple Door Base Price XOX 5 610", "0", dblLUDim1, dblValue, ePricingResult, m_iPriceBookID)
            dblValue = dblTmp
            'R89390: .EQUATION DB Lookup ( Dim 1 = 2023 ODYB6045 Triple Door Base Price XOX 5 610; 0, Dim 2 = Window/Dimensions/Width, Dim 3 = 0, Value = Base Price, Negate = False 
            Dim dblOriginalValue As Double = dblValue
            winPMC.SetPriceModValue("Base Price", dblValue)

            AddPricingHistory("Base Price", dblValue, iUnit, -1, SubUnitTypes.stInvalid, -1, "=", 89392, dblOriginalValue, 0)

        End If
    End Sub


    ''' <summary>
    ''' XOX 7 counterpart of R88590 for 7 1/4 or 6 5/8 jambs. The &lt;= test comes first here, but
    ''' because the two height tests exclude each other, the order has no effect on the result.
    ''' </summary>
    <ParadigmPlus.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R88592( _
        ByVal wsProps As WindowSetInfo_PB7, _
        ByVal winProps As WindowInfo_PB7, _
        ByVal gaProps As GrilleAppInfo_PB7, _
        ByVal winPMC As PriceModContainer, _
        ByVal iUnit As Integer)

        'R88592: If Window / Frame / Height <= 81.5 Then .EQUATION DB Lookup ( Dim 1 = 2023 ODY Triple Door Base Price XOX 7 610; 0, Dim 2 = Window / Dimensions / Width, Dim 3 = 0, Value = Base Price, Negate = False )

        If winProps.DV24_FrameHeightValue <= 81.5 Then
            Dim vsaPKLibrary As ParadigmPlus.VSAPKLibrary = Me

            Dim dblValue As Double
            Dim dblTmp As Double
            Dim dblLUDim1 As Double

            Dim ePricingResult As PricingReturnCodes

            dblLUDim1 = winPMC.ContainingUnit.Width
            dblValue = 0
            ' The table name carries the depth group 7, matching the 7 1/4 and 6 5/8 jamb answers
            ' routed here.
            dblTmp = vsaPKLibrary.DataAccess.LookupPricingDim("2023 ODY Triple Door Base Price XOX 7 610", "0", dblLUDim1, dblValue, ePricingResult, m_iPriceBookID)
            dblValue = dblTmp
            'R88592: .EQUATION DB Lookup ( Dim 1 = 2023 ODY Triple Door Base Price XOX 7 610; 0, Dim 2 = Window/Dimensions/Width, Dim 3 = 0, Value = Base Price, Negate = False 
            Dim dblOriginalValue As Double = dblValue
            winPMC.SetPriceModValue("Base Price", dblValue)

            AddPricingHistory("Base Price", dblValue, iUnit, -1, SubUnitTypes.stInvalid, -1, "=", 88558, dblOriginalValue, 0)

        End If
        'R88592: If Window / Frame / Height > 81.5 Then .EQUATION DB Lookup ( Dim 1 = 2023 ODY Triple Door Base Price XOX 7 80; 0, Dim 2 = Window / Dimensions / Width, Dim 3 = 0, Value = Base Price, Negate = False )

        If winProps.DV24_FrameHeightValue > 81.5 Then
            Dim vsaPKLibrary As ParadigmPlus.VSAPKLibrary = Me

            Dim dblValue As Double
            Dim dblTmp As Double
            Dim dblLUDim1 As Double

            Dim ePricingResult As PricingReturnCodes

            dblLUDim1 = winPMC.ContainingUnit.Width
            dblValue = 0
            dblTmp = vsaPKLibrary.DataAccess.LookupPricingDim("2023 ODY Triple Door Base Price XOX 7 80", "0", dblLUDim1, dblValue, ePricingResult, m_iPriceBookID)
            dblValue = dblTmp
            'R88592: .EQUATION DB Lookup ( Dim 1 = 2023 ODY Triple Door Base Price XOX 7 80; 0, Dim 2 = Window/Dimensions/Width, Dim 3 = 0, Value = Base Price, Negate = False 
            Dim dblOriginalValue As Double = dblValue
            winPMC.SetPriceModValue("Base Price", dblValue)

            AddPricingHistory("Base Price", dblValue, iUnit, -1, SubUnitTypes.stInvalid, -1, "=", 88594, dblOriginalValue, 0)

        End If

        ' This is the same precedence chain as in R88590, but it calls the XOX 7 variants R88914,
        ' R88933, R88948 and R89393. Conditions already evaluated for this winProps are read back
        ' from CF_ rather than evaluated again.
        Dim bCondition As Boolean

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

            GeneratePriceMods_PB7_R88914(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' As in R88590, Nuance or Omega qualify on brand alone, and Standard qualifies only with
        ' IDR1478 or IDR1618.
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
        If bCondition Then

            GeneratePriceMods_PB7_R88933(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If (winProps.QV35_UnitType_ProductBrandingAnswer = "Oreana") Then

            GeneratePriceMods_PB7_R88948(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' This runs last, after the brand rules, so when the condition holds, R89393 sets Base
        ' Price last in this method.
        If winProps.CFNotSet_IsClientIDB6045 Then
            winProps.CF_IsClientIDB6045 = CustomCondition("IsClientIDB6045", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_IsClientIDB6045 = False
        End If
        ' As in R88590, the stored answer is reused when an earlier rule already evaluated it.
        If winProps.CF_IsClientIDB6045 Then

            GeneratePriceMods_PB7_R89393(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub


    ''' <summary>
    ''' ODYTMBR XOX 7 variant, called from R88592 under the same group and client conditions as
    ''' R88911.
    ''' </summary>
    <ParadigmPlus.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R88914( _
        ByVal wsProps As WindowSetInfo_PB7, _
        ByVal winProps As WindowInfo_PB7, _
        ByVal gaProps As GrilleAppInfo_PB7, _
        ByVal winPMC As PriceModContainer, _
        ByVal iUnit As Integer)

        'R88914: If Window / Frame / Height <= 81.5 Then .EQUATION DB Lookup ( Dim 1 = 2023 ODYTMBR Triple Door Base Price XOX 7 610; 0, Dim 2 = Window / Dimensions / Width, Dim 3 = 0, Value = Base Price, Negate = False )

        If winProps.DV24_FrameHeightValue <= 81.5 Then
            Dim vsaPKLibrary As ParadigmPlus.VSAPKLibrary = Me

            Dim dblValue As Double
            Dim dblTmp As Double
            Dim dblLUDim1 As Double

            Dim ePricingResult As PricingReturnCodes

            dblLUDim1 = winPMC.ContainingUnit.Width
            dblValue = 0
            dblTmp = vsaPKLibrary.DataAccess.LookupPricingDim("2023 ODYTMBR Triple Door Base Price XOX 7 610", "0", dblLUDim1, dblValue, ePricingResult, m_iPriceBookID)
            dblValue = dblTmp
            'R88914: .EQUATION DB Lookup ( Dim 1 = 2023 ODYTMBR Triple Door Base Price XOX 7 610; 0, Dim 2 = Window/Dimensions/Width, Dim 3 = 0, Value = Base Price, Negate = False 
            Dim dblOriginalValue As Double = dblValue
            winPMC.SetPriceModValue("Base Price", dblValue)

            AddPricingHistory("Base Price", dblValue, iUnit, -1, SubUnitTypes.stInvalid, -1, "=", 88913, dblOriginalValue, 0)

        End If
        'R88914: If Window / Frame / Height > 81.5 Then .EQUATION DB Lookup ( Dim 1 = 2023 ODYTMBR Triple Door Base Price XOX 7 80; 0, Dim 2 = Window / Dimensions / Width, Dim 3 = 0, Value = Base Price, Negate = False )

        If winProps.DV24_FrameHeightValue > 81.5 Then
            Dim vsaPKLibrary As ParadigmPlus.VSAPKLibrary = Me

            Dim dblValue As Double
            Dim dblTmp As Double
            Dim dblLUDim1 As Double

            Dim ePricingResult As PricingReturnCodes

            dblLUDim1 = winPMC.ContainingUnit.Width
            dblValue = 0
            dblTmp = vsaPKLibrary.DataAccess.LookupPricingDim("2023 ODYTMBR Triple Door Base Price XOX 7 80", "0", dblLUDim1, dblValue, ePricingResult, m_iPriceBookID)
            dblValue = dblTmp
            'R88914: .EQUATION DB Lookup ( Dim 1 = 2023 ODYTMBR Triple Door Base Price XOX 7 80; 0, Dim 2 = Window/Dimensions/Width, Dim 3 = 0, Value = Base Price, Negate = False 
            Dim dblOriginalValue As Double = dblValue
            winPMC.SetPriceModValue("Base Price", dblValue)

            AddPricingHistory("Base Price", dblValue, iUnit, -1, SubUnitTypes.stInvalid, -1, "=", 88912, dblOriginalValue, 0)

        End If
    End Sub

End Class
