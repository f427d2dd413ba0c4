Option Strict Off
Option Explicit On

Imports WeltaRia.PKLibrary.PartsKingMath
Imports WeltaRia.VSAPKLibrary
Imports WeltaRia.PKLibrary.PartsKingDebug
Imports CalcEngineProxyLibrary
Imports System.Windows.Forms

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Sets the grille price for one unit from the book in m_iPriceBookID. iGAI 1 and 2 share one
    ''' set of tables, while 3 and 4 each have their own. Within a set, iGPI 2, 1 and 5 pick the
    ''' Border, STD and Valencia tables. If iGAI is outside 1 to 4, iGPI is not 1, 2 or 5, or the
    ''' pattern check fails, nothing is set or recorded, and whatever "Grille Price" winPMC already
    ''' held stays in place.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
Private Sub GeneratePriceMods_PB4_R60213(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Shared by every block. Because at most one block runs per call, no value carries over
        ' from one block into another.
        Dim winPriceModValue As Single
        Dim fOrigPriceModValue As Single

        ' The iGAI/iGPI pairs tested by the nine blocks never overlap, so at most one block
        ' matches a call. The blocks are separate Ifs, not ElseIf, so a new block that reuses a
        ' pair already tested would set "Grille Price" a second time and add a second history
        ' entry for the same unit. AndAlso stops before CustomCondition unless the integer tests
        ' pass. Inside this OrElse, CustomCondition runs at most once, because the second arm
        ' needs iGAI = 2, which the first arm's iGAI = 1 excludes.
        If (gaProps.iGAI = 1 AndAlso winProps.iGPI = 2 _
            AndAlso CustomCondition("IsTypicalGrillePattern", _
            New CustomPricingConditionParam(winPMC, m_iPriceBookID))) _
            OrElse (gaProps.iGAI = 2 AndAlso winProps.iGPI = 2 _
            AndAlso CustomCondition("IsTypicalGrillePattern", _
            New CustomPricingConditionParam(winPMC, m_iPriceBookID))) Then

            ' The unit width is both the lookup key and the fallback. If the table has no row for
            ' it, the width itself becomes the price: a width of 40 with no matching row sets
            ' "Grille Price" to 40.
            winPriceModValue = winPMC.ContainingUnit.Width

            'If not found, then winPriceModValue will be returned unchanged
            winPriceModValue = DataAccess.LookupPricingDim("Slider PVC Carrelage Flat Georgian Border", "0", winPriceModValue, 0, 0, m_iPriceBookID)

            '*** Set the PriceMod and record it in PCDetails

            'set fOrigPriceModValue equal to the default FormulaID 59797 "Grille Price Slider PVC Carrelage 1 Flat Georgian Border"
            fOrigPriceModValue = winPriceModValue

            'set legacy PriceMod 1 with the sub LineDescription "Grille Price"
            winPMC.SetPriceModValue("Grille Price", winPriceModValue)

            ' fOrigPriceModValue is copied after the lookup, so this entry records the same number
            ' as both the applied and the original value. Each block passes its own formula ID,
            ' which is how a history entry shows which table produced the price. Keep the ID and
            ' the table name above in step if either changes.
            AddPricingHistory("Grille Price", winPriceModValue, iUnit, -1, SubUnitTypes.sut_Error, -1, "=", 59797, fOrigPriceModValue, False)
        End If

        If (gaProps.iGAI = 1 AndAlso winProps.iGPI = 1 _
            AndAlso CustomCondition("IsTypicalGrillePattern", _
            New CustomPricingConditionParam(winPMC, m_iPriceBookID))) _
            OrElse (gaProps.iGAI = 2 AndAlso winProps.iGPI = 1 _
            AndAlso CustomCondition("IsTypicalGrillePattern", _
            New CustomPricingConditionParam(winPMC, m_iPriceBookID))) Then

            winPriceModValue = winPMC.ContainingUnit.Width

            'If not found, then winPriceModValue will be returned unchanged
            winPriceModValue = DataAccess.LookupPricingDim("Slider PVC Carrelage Flat Georgian STD", "0", winPriceModValue, 0, 0, m_iPriceBookID)

            '*** Set the PriceMod and record it in PCDetails

            'set fOrigPriceModValue equal to the default FormulaID 59796 "Grille Price Slider PVC Carrelage 1 Flat STD"
            fOrigPriceModValue = winPriceModValue

            'set legacy PriceMod 1 with the sub LineDescription "Grille Price"
            winPMC.SetPriceModValue("Grille Price", winPriceModValue)

            AddPricingHistory("Grille Price", winPriceModValue, iUnit, -1, SubUnitTypes.sut_Error, -1, "=", 59796, fOrigPriceModValue, False)
        End If

        If (gaProps.iGAI = 1 AndAlso winProps.iGPI = 5 _
            AndAlso CustomCondition("IsTypicalGrillePattern", _
            New CustomPricingConditionParam(winPMC, m_iPriceBookID))) _
            OrElse (gaProps.iGAI = 2 AndAlso winProps.iGPI = 5 _
            AndAlso CustomCondition("IsTypicalGrillePattern", _
            New CustomPricingConditionParam(winPMC, m_iPriceBookID))) Then

            winPriceModValue = winPMC.ContainingUnit.Width

            'If not found, then winPriceModValue will be returned unchanged
            winPriceModValue = DataAccess.LookupPricingDim("Slider PVC Carrelage Flat Georgian Valencia", "0", winPriceModValue, 0, 0, m_iPriceBookID)

            '*** Set the PriceMod and record it in PCDetails

            'set fOrigPriceModValue equal to the default FormulaID 59795 "Grille Price Slider PVC Carrelage 1 Flat Georgian Valencia"
            fOrigPriceModValue = winPriceModValue

            'set legacy PriceMod 1 with the sub LineDescription "Grille Price"
            winPMC.SetPriceModValue("Grille Price", winPriceModValue)

            AddPricingHistory("Grille Price", winPriceModValue, iUnit, -1, SubUnitTypes.sut_Error, -1, "=", 59795, fOrigPriceModValue, False)
        End If

        ' From here on, each block tests a single iGAI value. Only iGAI 1 and 2 share tables, so
        ' pricing a new grille type with an existing table means adding it to one of the OrElse
        ' blocks above rather than copying a block.
        If gaProps.iGAI = 3 AndAlso winProps.iGPI = 2 _
            AndAlso CustomCondition("IsTypicalGrillePattern", _
            New CustomPricingConditionParam(winPMC, m_iPriceBookID)) Then

            winPriceModValue = winPMC.ContainingUnit.Width

            'If not found, then winPriceModValue will be returned unchanged
            winPriceModValue = DataAccess.LookupPricingDim("Slider PVC Carrelage Georgian 1in Border", "0", winPriceModValue, 0, 0, m_iPriceBookID)

            '*** Set the PriceMod and record it in PCDetails

            'set fOrigPriceModValue equal to the default FormulaID 59794 "Grille Price Slider PVC Carrelage 1 Georgian Border"
            fOrigPriceModValue = winPriceModValue

            'set legacy PriceMod 1 with the sub LineDescription "Grille Price"
            winPMC.SetPriceModValue("Grille Price", winPriceModValue)

            AddPricingHistory("Grille Price", winPriceModValue, iUnit, -1, SubUnitTypes.sut_Error, -1, "=", 59794, fOrigPriceModValue, False)
        End If

        If gaProps.iGAI = 3 AndAlso winProps.iGPI = 1 _
            AndAlso CustomCondition("IsTypicalGrillePattern", _
            New CustomPricingConditionParam(winPMC, m_iPriceBookID)) Then

            winPriceModValue = winPMC.ContainingUnit.Width

            'If not found, then winPriceModValue will be returned unchanged
            winPriceModValue = DataAccess.LookupPricingDim("Slider PVC Carrelage Georgian 1in STD", "0", winPriceModValue, 0, 0, m_iPriceBookID)

            '*** Set the PriceMod and record it in PCDetails

            'set fOrigPriceModValue equal to the default FormulaID 59793 "Grille Price Slider PVC Carrelage 1 Georgian STD"
            fOrigPriceModValue = winPriceModValue

            'set legacy PriceMod 1 with the sub LineDescription "Grille Price"
            winPMC.SetPriceModValue("Grille Price", winPriceModValue)

            AddPricingHistory("Grille Price", winPriceModValue, iUnit, -1, SubUnitTypes.sut_Error, -1, "=", 59793, fOrigPriceModValue, False)
        End If

        If gaProps.iGAI = 3 AndAlso winProps.iGPI = 5 _
            AndAlso CustomCondition("IsTypicalGrillePattern", _
            New CustomPricingConditionParam(winPMC, m_iPriceBookID)) Then

            winPriceModValue = winPMC.ContainingUnit.Width

            'If not found, then winPriceModValue will be returned unchanged
            winPriceModValue = DataAccess.LookupPricingDim("Slider PVC Carrelage Georgian 1in Valencia", "0", winPriceModValue, 0, 0, m_iPriceBookID)

            '*** Set the PriceMod and record it in PCDetails

            'set fOrigPriceModValue equal to the default FormulaID 59792 "Grille Price Slider PVC Carrelage 1 Georgian Valencia"
            fOrigPriceModValue = winPriceModValue

            'set legacy PriceMod 1 with the sub LineDescription "Grille Price"
            winPMC.SetPriceModValue("Grille Price", winPriceModValue)

            AddPricingHistory("Grille Price", winPriceModValue, iUnit, -1, SubUnitTypes.sut_Error, -1, "=", 59792, fOrigPriceModValue, False)
        End If

        If gaProps.iGAI = 4 AndAlso winProps.iGPI = 2 _
            AndAlso CustomCondition("IsTypicalGrillePattern", _
            New CustomPricingConditionParam(winPMC, m_iPriceBookID)) Then

            winPriceModValue = winPMC.ContainingUnit.Width

            'If not found, then winPriceModValue will be returned unchanged
            winPriceModValue = DataAccess.LookupPricingDim("Slider PVC Carrelage Slimline Border", "0", winPriceModValue, 0, 0, m_iPriceBookID)

            '*** Set the PriceMod and record it in PCDetails

            'set fOrigPriceModValue equal to the default FormulaID 59791 "Grille Price Slider PVC Carrelage Slimline Border"
            fOrigPriceModValue = winPriceModValue

            'set legacy PriceMod 1 with the sub LineDescription "Grille Price"
            winPMC.SetPriceModValue("Grille Price", winPriceModValue)

            AddPricingHistory("Grille Price", winPriceModValue, iUnit, -1, SubUnitTypes.sut_Error, -1, "=", 59791, fOrigPriceModValue, False)
        End If

        If gaProps.iGAI = 4 AndAlso winProps.iGPI = 1 _
            AndAlso CustomCondition("IsTypicalGrillePattern", _
            New CustomPricingConditionParam(winPMC, m_iPriceBookID)) Then

            winPriceModValue = winPMC.ContainingUnit.Width

            'If not found, then winPriceModValue will be returned unchanged
            winPriceModValue = DataAccess.LookupPricingDim("Slider PVC Carrelage Slimline STD", "0", winPriceModValue, 0, 0, m_iPriceBookID)

            '*** Set the PriceMod and record it in PCDetails

            'set fOrigPriceModValue equal to the default FormulaID 59790 "Grille Price Slider PVC Carrelage Slimline STD"
            fOrigPriceModValue = winPriceModValue

            'set legacy PriceMod 1 with the sub LineDescription "Grille Price"
            winPMC.SetPriceModValue("Grille Price", winPriceModValue)

            AddPricingHistory("Grille Price", winPriceModValue, iUnit, -1, SubUnitTypes.sut_Error, -1, "=", 59790, fOrigPriceModValue, False)
        End If

        If gaProps.iGAI = 4 AndAlso winProps.iGPI = 5 _
            AndAlso CustomCondition("IsTypicalGrillePattern", _
            New CustomPricingConditionParam(winPMC, m_iPriceBookID)) Then

            winPriceModValue = winPMC.ContainingUnit.Width

            'If not found, then winPriceModValue will be returned unchanged
            winPriceModValue = DataAccess.LookupPricingDim("Slider PVC Carrelage Slimline Valencia", "0", winPriceModValue, 0, 0, m_iPriceBookID)

            '*** Set the PriceMod and record it in PCDetails

            'set fOrigPriceModValue equal to the default FormulaID 59789 "Grille Price Slider PVC Carrelage Slimline Valencia"
            fOrigPriceModValue = winPriceModValue

            'set legacy PriceMod 1 with the sub LineDescription "Grille Price"
            winPMC.SetPriceModValue("Grille Price", winPriceModValue)

            AddPricingHistory("Grille Price", winPriceModValue, iUnit, -1, SubUnitTypes.sut_Error, -1, "=", 59789, fOrigPriceModValue, False)
        End If

    End Sub

    ''' <summary>
    ''' Sends the unit to a pricing routine by series. Series 2, 19 and 6 go to R60130, and series 4
    ''' and 5 go to R60129. There is no Case Else, so any other series, including 0, leaves winPMC
    ''' and the pricing history untouched. A series listed in both cases would only ever reach the
    ''' first one.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>
    Private Sub GeneratePriceMods_PB4_R60119(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Only winProps.iSeriesID decides the route here. The grille type and pattern are tested
        ' later, inside the routine it calls.
        Select Case winProps.iSeriesID
            Case 2, 19, 6
                GeneratePriceMods_PB4_R60130(wsProps, winProps, gaProps, winPMC, iUnit)
            Case 4, 5
                GeneratePriceMods_PB4_R60129(wsProps, winProps, gaProps, winPMC, iUnit)
        End Select
    End Sub

    ''' <summary>
    ''' Follows the same layout as R60213 but reads the Panel SL wide sash tables and records
    ''' formula IDs 60110 to 60118. The pairs again never overlap, so at most one block sets the
    ''' price, and a unit with no matching pair or an untypical pattern gets no grille price from
    ''' this routine.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
Private Sub GeneratePriceMods_PB4_R60130(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim winPriceModValue As Single
        Dim fOrigPriceModValue As Single

        ' The pattern check and the lookup both receive m_iPriceBookID, so whether a pattern
        ' counts as typical and the price charged for it come from the same book. Changing the
        ' book for one call and not the other would price against a check made elsewhere.
        If (gaProps.iGAI = 1 AndAlso winProps.iGPI = 2 _
            AndAlso CustomCondition("IsTypicalGrillePattern", _
            New CustomPricingConditionParam(winPMC, m_iPriceBookID))) _
            OrElse (gaProps.iGAI = 2 AndAlso winProps.iGPI = 2 _
            AndAlso CustomCondition("IsTypicalGrillePattern", _
            New CustomPricingConditionParam(winPMC, m_iPriceBookID))) Then

            ' As in R60213, the width is the lookup key, and it is also the price when the table
            ' has no row for it.
            winPriceModValue = winPMC.ContainingUnit.Width

            'If not found, then winPriceModValue will be returned unchanged
            winPriceModValue = DataAccess.LookupPricingDim("Panel SL Wide Sash Grills Rect Geo Border", "0", winPriceModValue, 0, 0, m_iPriceBookID)

            '*** Set the PriceMod and record it in PCDetails

            'set fOrigPriceModValue equal to the default FormulaID 60118 "Grille Price Panel SL Wide Sash Grilles - 1 Flat Georgian Border - Rectangular Max 36"
            fOrigPriceModValue = winPriceModValue

            'set legacy PriceMod 1 with the sub LineDescription "Grille Price"
            winPMC.SetPriceModValue("Grille Price", winPriceModValue)

            ' Formula ID 60118 belongs to the Border table looked up above, and the value is
            ' recorded both as applied and as original, since the two are equal at this point.
            AddPricingHistory("Grille Price", winPriceModValue, iUnit, -1, SubUnitTypes.sut_Error, -1, "=", 60118, fOrigPriceModValue, False)
        End If

        If (gaProps.iGAI = 1 AndAlso winProps.iGPI = 1 _
            AndAlso CustomCondition("IsTypicalGrillePattern", _
            New CustomPricingConditionParam(winPMC, m_iPriceBookID))) _
            OrElse (gaProps.iGAI = 2 AndAlso winProps.iGPI = 1 _
            AndAlso CustomCondition("IsTypicalGrillePattern", _
            New CustomPricingConditionParam(winPMC, m_iPriceBookID))) Then

            winPriceModValue = winPMC.ContainingUnit.Width

            'If not found, then winPriceModValue will be returned unchanged
            winPriceModValue = DataAccess.LookupPricingDim("Panel SL Wide Sash Grills Rect Geo Std", "0", winPriceModValue, 0, 0, m_iPriceBookID)

            '*** Set the PriceMod and record it in PCDetails

            'set fOrigPriceModValue equal to the default FormulaID 60117 "Grille Price Panel SL Wide Sash Grilles - 1 Flat Geo STD - Rectangular Max 36"
            fOrigPriceModValue = winPriceModValue

            'set legacy PriceMod 1 with the sub LineDescription "Grille Price"
            winPMC.SetPriceModValue("Grille Price", winPriceModValue)

            AddPricingHistory("Grille Price", winPriceModValue, iUnit, -1, SubUnitTypes.sut_Error, -1, "=", 60117, fOrigPriceModValue, False)
        End If

        If (gaProps.iGAI = 1 AndAlso winProps.iGPI = 5 _
            AndAlso CustomCondition("IsTypicalGrillePattern", _
            New CustomPricingConditionParam(winPMC, m_iPriceBookID))) _
            OrElse (gaProps.iGAI = 2 AndAlso winProps.iGPI = 5 _
            AndAlso CustomCondition("IsTypicalGrillePattern", _
            New CustomPricingConditionParam(winPMC, m_iPriceBookID))) Then

            winPriceModValue = winPMC.ContainingUnit.Width

            'If not found, then winPriceModValue will be returned unchanged
            winPriceModValue = DataAccess.LookupPricingDim("Panel SL Wide Sash Grills Rect Geo Valencia", "0", winPriceModValue, 0, 0, m_iPriceBookID)

            '*** Set the PriceMod and record it in PCDetails

            'set fOrigPriceModValue equal to the default FormulaID 60116 "Grille Price Panel SL Wide Sash Grilles - 1 Flat Georgian Valencia - Rectangular Max 36"
            fOrigPriceModValue = winPriceModValue

            'set legacy PriceMod 1 with the sub LineDescription "Grille Price"
            winPMC.SetPriceModValue("Grille Price", winPriceModValue)

            AddPricingHistory("Grille Price", winPriceModValue, iUnit, -1, SubUnitTypes.sut_Error, -1, "=", 60116, fOrigPriceModValue, False)
        End If

        If gaProps.iGAI = 3 AndAlso winProps.iGPI = 2 _
            AndAlso CustomCondition("IsTypicalGrillePattern", _
            New CustomPricingConditionParam(winPMC, m_iPriceBookID)) Then

            winPriceModValue = winPMC.ContainingUnit.Width

            'If not found, then winPriceModValue will be returned unchanged
            winPriceModValue = DataAccess.LookupPricingDim("Panel SL Wide Sash Grills Geo 1 po Border", "0", winPriceModValue, 0, 0, m_iPriceBookID)

            '*** Set the PriceMod and record it in PCDetails

            'set fOrigPriceModValue equal to the default FormulaID 60115 "Grille Price Panel SL Wide Sash Grilles - 1 Georgian Border - Geometric Max 36"
            fOrigPriceModValue = winPriceModValue

            'set legacy PriceMod 1 with the sub LineDescription "Grille Price"
            winPMC.SetPriceModValue("Grille Price", winPriceModValue)

            AddPricingHistory("Grille Price", winPriceModValue, iUnit, -1, SubUnitTypes.sut_Error, -1, "=", 60115, fOrigPriceModValue, False)
        End If

        If gaProps.iGAI = 3 AndAlso winProps.iGPI = 1 _
            AndAlso CustomCondition("IsTypicalGrillePattern", _
            New CustomPricingConditionParam(winPMC, m_iPriceBookID)) Then

            winPriceModValue = winPMC.ContainingUnit.Width

            'If not found, then winPriceModValue will be returned unchanged
            winPriceModValue = DataAccess.LookupPricingDim("Panel SL Wide Sash Grills Geo 1 po STD", "0", winPriceModValue, 0, 0, m_iPriceBookID)

            '*** Set the PriceMod and record it in PCDetails

            'set fOrigPriceModValue equal to the default FormulaID 60114 "Grille Price Panel SL Wide Sash Grilles - 1 Geo STD - Geometric Max 36"
            fOrigPriceModValue = winPriceModValue

            'set legacy PriceMod 1 with the sub LineDescription "Grille Price"
            winPMC.SetPriceModValue("Grille Price", winPriceModValue)

            AddPricingHistory("Grille Price", winPriceModValue, iUnit, -1, SubUnitTypes.sut_Error, -1, "=", 60114, fOrigPriceModValue, False)
        End If

        If gaProps.iGAI = 3 AndAlso winProps.iGPI = 5 _
            AndAlso CustomCondition("IsTypicalGrillePattern", _
            New CustomPricingConditionParam(winPMC, m_iPriceBookID)) Then

            winPriceModValue = winPMC.ContainingUnit.Width

            'If not found, then winPriceModValue will be returned unchanged
            winPriceModValue = DataAccess.LookupPricingDim("Panel SL Wide Sash Grills Geo 1 po Valencia", "0", winPriceModValue, 0, 0, m_iPriceBookID)

            '*** Set the PriceMod and record it in PCDetails

            'set fOrigPriceModValue equal to the default FormulaID 60113 "Grille Price Panel SL Wide Sash Grilles - 1 Geo Valencia - Geometric Max 36"
            fOrigPriceModValue = winPriceModValue

            'set legacy PriceMod 1 with the sub LineDescription "Grille Price"
            winPMC.SetPriceModValue("Grille Price", winPriceModValue)

            AddPricingHistory("Grille Price", winPriceModValue, iUnit, -1, SubUnitTypes.sut_Error, -1, "=", 60113, fOrigPriceModValue, False)
        End If

        If gaProps.iGAI = 4 AndAlso winProps.iGPI = 2 _
            AndAlso CustomCondition("IsTypicalGrillePattern", _
            New CustomPricingConditionParam(winPMC, m_iPriceBookID)) Then

            winPriceModValue = winPMC.ContainingUnit.Width

            'If not found, then winPriceModValue will be returned unchanged
            winPriceModValue = DataAccess.LookupPricingDim("Panel SL Wide Sash Grills Slimline Border", "0", winPriceModValue, 0, 0, m_iPriceBookID)

            '*** Set the PriceMod and record it in PCDetails

            'set fOrigPriceModValue equal to the default FormulaID 60112 "Grille Price Panel SL Wide Sash Grilles - Slimline Border - Geometric Max 36"
            fOrigPriceModValue = winPriceModValue

            'set legacy PriceMod 1 with the sub LineDescription "Grille Price"
            winPMC.SetPriceModValue("Grille Price", winPriceModValue)

            AddPricingHistory("Grille Price", winPriceModValue, iUnit, -1, SubUnitTypes.sut_Error, -1, "=", 60112, fOrigPriceModValue, False)
        End If

        If gaProps.iGAI = 4 AndAlso winProps.iGPI = 1 _
            AndAlso CustomCondition("IsTypicalGrillePattern", _
            New CustomPricingConditionParam(winPMC, m_iPriceBookID)) Then

            winPriceModValue = winPMC.ContainingUnit.Width

            'If not found, then winPriceModValue will be returned unchanged
            winPriceModValue = DataAccess.LookupPricingDim("Panel SL Wide Sash Grills Slimline STD", "0", winPriceModValue, 0, 0, m_iPriceBookID)

            '*** Set the PriceMod and record it in PCDetails

            'set fOrigPriceModValue equal to the default FormulaID 60111 "Grille Price Panel SL Wide Sash Grilles - Slimline STD - Geometric Max 36"
            fOrigPriceModValue = winPriceModValue

            'set legacy PriceMod 1 with the sub LineDescription "Grille Price"
            winPMC.SetPriceModValue("Grille Price", winPriceModValue)

            AddPricingHistory("Grille Price", winPriceModValue, iUnit, -1, SubUnitTypes.sut_Error, -1, "=", 60111, fOrigPriceModValue, False)
        End If

        If gaProps.iGAI = 4 AndAlso winProps.iGPI = 5 _
            AndAlso CustomCondition("IsTypicalGrillePattern", _
            New CustomPricingConditionParam(winPMC, m_iPriceBookID)) Then

            winPriceModValue = winPMC.ContainingUnit.Width

            'If not found, then winPriceModValue will be returned unchanged
            winPriceModValue = DataAccess.LookupPricingDim("Panel SL Wide Sash Grills Slimline Valencia", "0", winPriceModValue, 0, 0, m_iPriceBookID)

            '*** Set the PriceMod and record it in PCDetails

            'set fOrigPriceModValue equal to the default FormulaID 60110 "Grille Price Panel SL Wide Sash Grilles - Slimline Valencia - Geometric Max 36"
            fOrigPriceModValue = winPriceModValue

            'set legacy PriceMod 1 with the sub LineDescription "Grille Price"
            winPMC.SetPriceModValue("Grille Price", winPriceModValue)

            AddPricingHistory("Grille Price", winPriceModValue, iUnit, -1, SubUnitTypes.sut_Error, -1, "=", 60110, fOrigPriceModValue, False)
        End If

    End Sub

End Class
