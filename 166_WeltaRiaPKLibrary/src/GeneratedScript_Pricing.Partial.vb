' Picks a base price for a window unit from one of several width-keyed pricing tables, choosing
' the table from named custom conditions on the window's jamb and height. Each jamb method tests
' five isTopliteJamb conditions in a fixed order. For every condition that holds, it computes the
' frame width, looks that width up in a table whose name pairs the jamb band with the method's own
' table suffix, stores the result as the "Base Price" modification on winPMC and records it
' through AddPricingHistory. The height method sets no price itself; it passes its arguments on to
' another GeneratePriceMods method for each isTopliteHeight condition that holds. All of these
' methods share condition results through flag pairs on winProps: a CFNotSet flag marks a
' condition as not yet evaluated, and once CustomCondition has run, its result stays in the
' matching CF field, so any later call given the same winProps reuses it.
Imports System.Math
Imports WeltaRia.Data

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region " Property Settings-Based Price Modifications "

    ''' <summary>
    ''' Sets Base Price from the unsuffixed "Transom Rect Base Price PVC" tables, one table per jamb
    ''' band. The five blocks are independent Ifs, not an ElseIf chain, so every block whose
    ''' condition holds runs SetPriceModValue and AddPricingHistory in turn, in the order written.
    ''' If two conditions hold, both writes happen and the later block's lookup is written last.
    ''' When no condition holds, winPMC and the pricing history are left as they were.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77851(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' The condition string is evaluated at most once per winProps. Clearing CFNotSet after
        ' storing the result lets this method's later calls and the sibling methods below, which
        ' test the same names, reuse the stored Boolean. Without the clear, CustomCondition would
        ' run on every call. The stored value is whatever the first evaluation produced with that
        ' call's winPMC, even if a later call passes a different container with the same winProps.
        If winProps.CFNotSet_isTopliteJamb055 Then
            winProps.CF_isTopliteJamb055 = CustomCondition("isTopliteJamb(0|5.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb055 = False
        End If
        ' Reads the stored flag whether it was evaluated just now or by an earlier call on the
        ' same winProps.
        If winProps.CF_isTopliteJamb055 Then
            Dim dLookupVar As Single
            ' Computes frame width from the unit that owns winPMC, over the Frame dimension set,
            ' with RoundingDirections.ToIncrement at a 0.01 step in both rounding slots. A width
            ' already on a hundredth, such as 36.25, goes to the lookup as 36.25. This call sits
            ' inside each block, so a unit matching several jamb conditions computes the width
            ' once per match.
            dLookupVar = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Frame, RoundingDirections.ToIncrement, 0.01, RoundingDirections.ToIncrement, 0.01, "Frame Width")
            ' Width is the only key that varies. The table name fixes the jamb band ("4-5" for the
            ' 0|5.5 condition), the other two keys are the fixed "0" and 0, and
            ' PricingReturnCodes.NoRound is passed as the return code. The result is kept as a
            ' Single all the way to the container and the history.
            Dim decBasePrice As Single = Me.DataAccess.LookupPricingDim("Transom Rect Base Price PVC 4-5", "0", dLookupVar, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            ' Writes the price into the container before logging it, so the history entry
            ' describes a value already set on winPMC.
            winPMC.SetPriceModValue("Base Price", decBasePrice)
            ' Passes the same price as both value arguments, with the operator "=" and the fixed
            ' -1 arguments. The numeric argument, 78998 here, differs in every block of this file:
            ' it rises by one per block from 78998 to 79017, so each table lookup leaves its own
            ' distinct entry.
            AddPricingHistory("Base Price", decBasePrice, iUnit, -1, -1, -1, "=", 78998, decBasePrice, False)
        End If
        ' Second jamb band, 6.375|8.825, with its own flag pair. It is evaluated even if the 0|5.5
        ' condition held, because nothing here skips later blocks.
        If winProps.CFNotSet_isTopliteJamb63758825 Then
            winProps.CF_isTopliteJamb63758825 = CustomCondition("isTopliteJamb(6.375|8.825)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb63758825 = False
        End If
        ' Prices from the "6-7" table. If the 0|5.5 block also matched, this write follows that
        ' one.
        If winProps.CF_isTopliteJamb63758825 Then
            Dim dLookupVar As Single
            dLookupVar = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Frame, RoundingDirections.ToIncrement, 0.01, RoundingDirections.ToIncrement, 0.01, "Frame Width")
            Dim decBasePrice As Single = Me.DataAccess.LookupPricingDim("Transom Rect Base Price PVC 6-7", "0", dLookupVar, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            winPMC.SetPriceModValue("Base Price", decBasePrice)
            AddPricingHistory("Base Price", decBasePrice, iUnit, -1, -1, -1, "=", 78999, decBasePrice, False)
        End If
        ' Third band, 9|9.75, priced from the "9" table.
        If winProps.CFNotSet_isTopliteJamb9975 Then
            winProps.CF_isTopliteJamb9975 = CustomCondition("isTopliteJamb(9|9.75)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb9975 = False
        End If
        If winProps.CF_isTopliteJamb9975 Then
            Dim dLookupVar As Single
            dLookupVar = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Frame, RoundingDirections.ToIncrement, 0.01, RoundingDirections.ToIncrement, 0.01, "Frame Width")
            Dim decBasePrice As Single = Me.DataAccess.LookupPricingDim("Transom Rect Base Price PVC 9", "0", dLookupVar, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            winPMC.SetPriceModValue("Base Price", decBasePrice)
            AddPricingHistory("Base Price", decBasePrice, iUnit, -1, -1, -1, "=", 79000, decBasePrice, False)
        End If
        ' Fourth band, 9.825|11.5, priced from the "10-11" table.
        If winProps.CFNotSet_isTopliteJamb9825115 Then
            winProps.CF_isTopliteJamb9825115 = CustomCondition("isTopliteJamb(9.825|11.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb9825115 = False
        End If
        If winProps.CF_isTopliteJamb9825115 Then
            Dim dLookupVar As Single
            dLookupVar = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Frame, RoundingDirections.ToIncrement, 0.01, RoundingDirections.ToIncrement, 0.01, "Frame Width")
            Dim decBasePrice As Single = Me.DataAccess.LookupPricingDim("Transom Rect Base Price PVC 10-11", "0", dLookupVar, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            winPMC.SetPriceModValue("Base Price", decBasePrice)
            AddPricingHistory("Base Price", decBasePrice, iUnit, -1, -1, -1, "=", 79001, decBasePrice, False)
        End If
        ' Last band, 11.625|13.5, priced from the "12-13" table. As the final block, its value is
        ' the one written last whenever it matches together with an earlier band.
        If winProps.CFNotSet_isTopliteJamb11625135 Then
            winProps.CF_isTopliteJamb11625135 = CustomCondition("isTopliteJamb(11.625|13.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb11625135 = False
        End If
        If winProps.CF_isTopliteJamb11625135 Then
            Dim dLookupVar As Single
            dLookupVar = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Frame, RoundingDirections.ToIncrement, 0.01, RoundingDirections.ToIncrement, 0.01, "Frame Width")
            Dim decBasePrice As Single = Me.DataAccess.LookupPricingDim("Transom Rect Base Price PVC 12-13", "0", dLookupVar, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            winPMC.SetPriceModValue("Base Price", decBasePrice)
            AddPricingHistory("Base Price", decBasePrice, iUnit, -1, -1, -1, "=", 79002, decBasePrice, False)
        End If

    End Sub

    ''' <summary>
    ''' Same five jamb conditions, in the same order, as GeneratePriceMods_PB9_R77851, but each
    ''' table name carries the " H12" suffix and the history numbers run 79003 to 79007. It reads
    ''' and clears the same winProps flags. If R77851 or another sibling already ran for this
    ''' window, none of the five conditions is evaluated again here, and the stored results decide
    ''' which tables are used.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77852(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Any flag already cleared by an earlier method skips CustomCondition entirely, and the
        ' stored result is used.
        If winProps.CFNotSet_isTopliteJamb055 Then
            winProps.CF_isTopliteJamb055 = CustomCondition("isTopliteJamb(0|5.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb055 = False
        End If
        If winProps.CF_isTopliteJamb055 Then
            Dim dLookupVar As Single
            dLookupVar = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Frame, RoundingDirections.ToIncrement, 0.01, RoundingDirections.ToIncrement, 0.01, "Frame Width")
            ' Example: with the 0|5.5 condition true and a frame width of 30.00, the lookup reads
            ' "Transom Rect Base Price PVC 4-5 H12" at 30.00, and that value becomes Base Price.
            Dim decBasePrice As Single = Me.DataAccess.LookupPricingDim("Transom Rect Base Price PVC 4-5 H12", "0", dLookupVar, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            winPMC.SetPriceModValue("Base Price", decBasePrice)
            AddPricingHistory("Base Price", decBasePrice, iUnit, -1, -1, -1, "=", 79003, decBasePrice, False)
        End If
        If winProps.CFNotSet_isTopliteJamb63758825 Then
            winProps.CF_isTopliteJamb63758825 = CustomCondition("isTopliteJamb(6.375|8.825)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb63758825 = False
        End If
        If winProps.CF_isTopliteJamb63758825 Then
            Dim dLookupVar As Single
            dLookupVar = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Frame, RoundingDirections.ToIncrement, 0.01, RoundingDirections.ToIncrement, 0.01, "Frame Width")
            Dim decBasePrice As Single = Me.DataAccess.LookupPricingDim("Transom Rect Base Price PVC 6-7 H12", "0", dLookupVar, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            winPMC.SetPriceModValue("Base Price", decBasePrice)
            AddPricingHistory("Base Price", decBasePrice, iUnit, -1, -1, -1, "=", 79004, decBasePrice, False)
        End If
        If winProps.CFNotSet_isTopliteJamb9975 Then
            winProps.CF_isTopliteJamb9975 = CustomCondition("isTopliteJamb(9|9.75)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb9975 = False
        End If
        If winProps.CF_isTopliteJamb9975 Then
            Dim dLookupVar As Single
            dLookupVar = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Frame, RoundingDirections.ToIncrement, 0.01, RoundingDirections.ToIncrement, 0.01, "Frame Width")
            Dim decBasePrice As Single = Me.DataAccess.LookupPricingDim("Transom Rect Base Price PVC 9 H12", "0", dLookupVar, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            winPMC.SetPriceModValue("Base Price", decBasePrice)
            AddPricingHistory("Base Price", decBasePrice, iUnit, -1, -1, -1, "=", 79005, decBasePrice, False)
        End If
        If winProps.CFNotSet_isTopliteJamb9825115 Then
            winProps.CF_isTopliteJamb9825115 = CustomCondition("isTopliteJamb(9.825|11.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb9825115 = False
        End If
        If winProps.CF_isTopliteJamb9825115 Then
            Dim dLookupVar As Single
            dLookupVar = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Frame, RoundingDirections.ToIncrement, 0.01, RoundingDirections.ToIncrement, 0.01, "Frame Width")
            Dim decBasePrice As Single = Me.DataAccess.LookupPricingDim("Transom Rect Base Price PVC 10-11 H12", "0", dLookupVar, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            winPMC.SetPriceModValue("Base Price", decBasePrice)
            AddPricingHistory("Base Price", decBasePrice, iUnit, -1, -1, -1, "=", 79006, decBasePrice, False)
        End If
        If winProps.CFNotSet_isTopliteJamb11625135 Then
            winProps.CF_isTopliteJamb11625135 = CustomCondition("isTopliteJamb(11.625|13.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb11625135 = False
        End If
        If winProps.CF_isTopliteJamb11625135 Then
            Dim dLookupVar As Single
            dLookupVar = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Frame, RoundingDirections.ToIncrement, 0.01, RoundingDirections.ToIncrement, 0.01, "Frame Width")
            Dim decBasePrice As Single = Me.DataAccess.LookupPricingDim("Transom Rect Base Price PVC 12-13 H12", "0", dLookupVar, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            winPMC.SetPriceModValue("Base Price", decBasePrice)
            AddPricingHistory("Base Price", decBasePrice, iUnit, -1, -1, -1, "=", 79007, decBasePrice, False)
        End If

    End Sub

    ''' <summary>
    ''' Same condition sequence with tables suffixed " H20" and history numbers 79008 to 79012. The
    ''' stored-flag reuse and the non-exclusive blocks behave as in the unsuffixed method.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77853(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If winProps.CFNotSet_isTopliteJamb055 Then
            winProps.CF_isTopliteJamb055 = CustomCondition("isTopliteJamb(0|5.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb055 = False
        End If
        If winProps.CF_isTopliteJamb055 Then
            Dim dLookupVar As Single
            dLookupVar = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Frame, RoundingDirections.ToIncrement, 0.01, RoundingDirections.ToIncrement, 0.01, "Frame Width")
            ' Shares the width calculation and the store-then-log order with every other block.
            ' Only the table name and the history number change from block to block.
            Dim decBasePrice As Single = Me.DataAccess.LookupPricingDim("Transom Rect Base Price PVC 4-5 H20", "0", dLookupVar, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            winPMC.SetPriceModValue("Base Price", decBasePrice)
            AddPricingHistory("Base Price", decBasePrice, iUnit, -1, -1, -1, "=", 79008, decBasePrice, False)
        End If
        If winProps.CFNotSet_isTopliteJamb63758825 Then
            winProps.CF_isTopliteJamb63758825 = CustomCondition("isTopliteJamb(6.375|8.825)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb63758825 = False
        End If
        If winProps.CF_isTopliteJamb63758825 Then
            Dim dLookupVar As Single
            dLookupVar = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Frame, RoundingDirections.ToIncrement, 0.01, RoundingDirections.ToIncrement, 0.01, "Frame Width")
            Dim decBasePrice As Single = Me.DataAccess.LookupPricingDim("Transom Rect Base Price PVC 6-7 H20", "0", dLookupVar, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            winPMC.SetPriceModValue("Base Price", decBasePrice)
            AddPricingHistory("Base Price", decBasePrice, iUnit, -1, -1, -1, "=", 79009, decBasePrice, False)
        End If
        If winProps.CFNotSet_isTopliteJamb9975 Then
            winProps.CF_isTopliteJamb9975 = CustomCondition("isTopliteJamb(9|9.75)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb9975 = False
        End If
        If winProps.CF_isTopliteJamb9975 Then
            Dim dLookupVar As Single
            dLookupVar = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Frame, RoundingDirections.ToIncrement, 0.01, RoundingDirections.ToIncrement, 0.01, "Frame Width")
            Dim decBasePrice As Single = Me.DataAccess.LookupPricingDim("Transom Rect Base Price PVC 9 H20", "0", dLookupVar, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            winPMC.SetPriceModValue("Base Price", decBasePrice)
            AddPricingHistory("Base Price", decBasePrice, iUnit, -1, -1, -1, "=", 79010, decBasePrice, False)
        End If
        If winProps.CFNotSet_isTopliteJamb9825115 Then
            winProps.CF_isTopliteJamb9825115 = CustomCondition("isTopliteJamb(9.825|11.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb9825115 = False
        End If
        If winProps.CF_isTopliteJamb9825115 Then
            Dim dLookupVar As Single
            dLookupVar = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Frame, RoundingDirections.ToIncrement, 0.01, RoundingDirections.ToIncrement, 0.01, "Frame Width")
            Dim decBasePrice As Single = Me.DataAccess.LookupPricingDim("Transom Rect Base Price PVC 10-11 H20", "0", dLookupVar, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            winPMC.SetPriceModValue("Base Price", decBasePrice)
            AddPricingHistory("Base Price", decBasePrice, iUnit, -1, -1, -1, "=", 79011, decBasePrice, False)
        End If
        If winProps.CFNotSet_isTopliteJamb11625135 Then
            winProps.CF_isTopliteJamb11625135 = CustomCondition("isTopliteJamb(11.625|13.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb11625135 = False
        End If
        If winProps.CF_isTopliteJamb11625135 Then
            Dim dLookupVar As Single
            dLookupVar = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Frame, RoundingDirections.ToIncrement, 0.01, RoundingDirections.ToIncrement, 0.01, "Frame Width")
            Dim decBasePrice As Single = Me.DataAccess.LookupPricingDim("Transom Rect Base Price PVC 12-13 H20", "0", dLookupVar, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            winPMC.SetPriceModValue("Base Price", decBasePrice)
            AddPricingHistory("Base Price", decBasePrice, iUnit, -1, -1, -1, "=", 79012, decBasePrice, False)
        End If

    End Sub

    ''' <summary>
    ''' Same condition sequence with tables suffixed " H28" and history numbers 79013 to 79017, the
    ''' last of the range used in this file.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77854(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If winProps.CFNotSet_isTopliteJamb055 Then
            winProps.CF_isTopliteJamb055 = CustomCondition("isTopliteJamb(0|5.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb055 = False
        End If
        If winProps.CF_isTopliteJamb055 Then
            Dim dLookupVar As Single
            dLookupVar = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Frame, RoundingDirections.ToIncrement, 0.01, RoundingDirections.ToIncrement, 0.01, "Frame Width")
            ' Same lookup shape: the band comes from the table name, the frame width rounded to
            ' 0.01 is the varying key, and the other keys are fixed.
            Dim decBasePrice As Single = Me.DataAccess.LookupPricingDim("Transom Rect Base Price PVC 4-5 H28", "0", dLookupVar, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            winPMC.SetPriceModValue("Base Price", decBasePrice)
            AddPricingHistory("Base Price", decBasePrice, iUnit, -1, -1, -1, "=", 79013, decBasePrice, False)
        End If
        If winProps.CFNotSet_isTopliteJamb63758825 Then
            winProps.CF_isTopliteJamb63758825 = CustomCondition("isTopliteJamb(6.375|8.825)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb63758825 = False
        End If
        If winProps.CF_isTopliteJamb63758825 Then
            Dim dLookupVar As Single
            dLookupVar = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Frame, RoundingDirections.ToIncrement, 0.01, RoundingDirections.ToIncrement, 0.01, "Frame Width")
            Dim decBasePrice As Single = Me.DataAccess.LookupPricingDim("Transom Rect Base Price PVC 6-7 H28", "0", dLookupVar, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            winPMC.SetPriceModValue("Base Price", decBasePrice)
            AddPricingHistory("Base Price", decBasePrice, iUnit, -1, -1, -1, "=", 79014, decBasePrice, False)
        End If
        If winProps.CFNotSet_isTopliteJamb9975 Then
            winProps.CF_isTopliteJamb9975 = CustomCondition("isTopliteJamb(9|9.75)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb9975 = False
        End If
        If winProps.CF_isTopliteJamb9975 Then
            Dim dLookupVar As Single
            dLookupVar = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Frame, RoundingDirections.ToIncrement, 0.01, RoundingDirections.ToIncrement, 0.01, "Frame Width")
            Dim decBasePrice As Single = Me.DataAccess.LookupPricingDim("Transom Rect Base Price PVC 9 H28", "0", dLookupVar, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            winPMC.SetPriceModValue("Base Price", decBasePrice)
            AddPricingHistory("Base Price", decBasePrice, iUnit, -1, -1, -1, "=", 79015, decBasePrice, False)
        End If
        If winProps.CFNotSet_isTopliteJamb9825115 Then
            winProps.CF_isTopliteJamb9825115 = CustomCondition("isTopliteJamb(9.825|11.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb9825115 = False
        End If
        If winProps.CF_isTopliteJamb9825115 Then
            Dim dLookupVar As Single
            dLookupVar = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Frame, RoundingDirections.ToIncrement, 0.01, RoundingDirections.ToIncrement, 0.01, "Frame Width")
            Dim decBasePrice As Single = Me.DataAccess.LookupPricingDim("Transom Rect Base Price PVC 10-11 H28", "0", dLookupVar, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            winPMC.SetPriceModValue("Base Price", decBasePrice)
            AddPricingHistory("Base Price", decBasePrice, iUnit, -1, -1, -1, "=", 79016, decBasePrice, False)
        End If
        If winProps.CFNotSet_isTopliteJamb11625135 Then
            winProps.CF_isTopliteJamb11625135 = CustomCondition("isTopliteJamb(11.625|13.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb11625135 = False
        End If
        If winProps.CF_isTopliteJamb11625135 Then
            Dim dLookupVar As Single
            dLookupVar = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Frame, RoundingDirections.ToIncrement, 0.01, RoundingDirections.ToIncrement, 0.01, "Frame Width")
            Dim decBasePrice As Single = Me.DataAccess.LookupPricingDim("Transom Rect Base Price PVC 12-13 H28", "0", dLookupVar, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            winPMC.SetPriceModValue("Base Price", decBasePrice)
            AddPricingHistory("Base Price", decBasePrice, iUnit, -1, -1, -1, "=", 79017, decBasePrice, False)
        End If

    End Sub

    ''' <summary>
    ''' Routes pricing by toplite height and writes nothing to winPMC itself. Four isTopliteHeight
    ''' conditions are tested in order, and each one that holds passes all five arguments unchanged
    ''' to its own method, R77847 through R77850. These are separate Ifs, so if more than one height
    ''' condition holds, each matching method runs in the order written, and later price writes
    ''' follow earlier ones.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77461(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Uses the same lazy flag pair as the jamb checks, kept on winProps. A height condition is
        ' evaluated only the first time any call reaches it for this window.
        If winProps.CFNotSet_isTopliteHeight101299 Then
            winProps.CF_isTopliteHeight101299 = CustomCondition("isTopliteHeight(10|12.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight101299 = False
        End If
        ' The called method receives the same winProps, so any condition flags cleared so far,
        ' here or in earlier calls, are reused rather than evaluated again.
        If winProps.CF_isTopliteHeight101299 Then
            GeneratePriceMods_PB9_R77847(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Second height band, 13|19.99, dispatching to R77848. It is checked even when the first
        ' band matched.
        If winProps.CFNotSet_isTopliteHeight131999 Then
            winProps.CF_isTopliteHeight131999 = CustomCondition("isTopliteHeight(13|19.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight131999 = False
        End If
        If winProps.CF_isTopliteHeight131999 Then
            GeneratePriceMods_PB9_R77848(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Third height band, 20|27.99, dispatching to R77849.
        If winProps.CFNotSet_isTopliteHeight202799 Then
            winProps.CF_isTopliteHeight202799 = CustomCondition("isTopliteHeight(20|27.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight202799 = False
        End If
        If winProps.CF_isTopliteHeight202799 Then
            GeneratePriceMods_PB9_R77849(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Last height band, 28|36, dispatching to R77850.
        If winProps.CFNotSet_isTopliteHeight2836 Then
            winProps.CF_isTopliteHeight2836 = CustomCondition("isTopliteHeight(28|36)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight2836 = False
        End If
        ' Runs last, so any price it writes follows whatever earlier matching height methods wrote
        ' for this unit.
        If winProps.CF_isTopliteHeight2836 Then
            GeneratePriceMods_PB9_R77850(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

#End Region

End Class
