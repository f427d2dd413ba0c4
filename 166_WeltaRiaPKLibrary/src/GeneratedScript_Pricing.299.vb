' Sets price modifiers for one window unit by reading answers and cached conditions from the
' window properties, turning the frame width into a table price, and writing that price into the
' price mod container. Each routine follows the same path: it decides which blocks apply, asks
' CalculateOtherPricingVariable for the frame width in inches, and passes that width to
' DataAccess.LookupPricingDim against a named table in the current price book. It then calls
' SetPriceModValue and AddPricingHistory with the price it got back. The first two routines share
' the toplite-height condition fields on winProps, so whichever runs first evaluates each
' condition and the other reuses the stored answer. Blocks are separate If statements rather than
' ElseIf, so several can fire for one unit, and each block that fires writes the mod and a history
' entry again.
Option Strict Off
Option Explicit On


Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing
#Region "Price Mod Functions"

    ''' <summary>
    ''' Prices the "Sandblast Glass" mod. It first writes the fixed value 999999 unconditionally,
    ''' then replaces it from one of four width tables chosen by toplite height band; the tables
    ''' differ only by their H12, H20 and H28 suffixes. If no band condition holds, the fixed value
    ''' stays as the mod and is the only history entry.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77445(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        'Price Rule:  Sandblast Glass
        Dim varResult As Single
        Dim varValue As Single
        ' The If True block always runs, so every call begins with a history entry numbered 78288
        ' that carries 999999, even when a band later overrides it.
        If True Then
            varValue = 0
            ' Starting at zero and adding 999999 leaves varValue at exactly 999999, because a
            ' Single holds every integer below 2^24 (16,777,216) without rounding.
            varValue += 999999
            varResult = varValue
            ' Modifies price for "Sandblast Glass"
            winPMC.SetPriceModValue("Sandblast Glass", varValue)
            ' The empty arguments fall back to AddPricingHistory's optional defaults. The integer
            ' passed just before varResult rises by one from block to block within each routine.
            AddPricingHistory("Sandblast Glass", varValue, iUnit, , , , "=", 78288, varResult)
        End If
        ' The CFNotSet flag makes the custom condition lazy. It is evaluated only while the flag
        ' is True, then the answer is stored in CF_isTopliteHeight61199 and the flag is cleared,
        ' so later checks on the same winProps skip CustomCondition, including the checks in
        ' GeneratePriceMods_PB9_R77446. The condition text passes the band 6|11.99 to
        ' isTopliteHeight.
        If winProps.CFNotSet_isTopliteHeight61199 Then
            ' CF: Is topliteHeightEqn=6|11.99}
            winProps.CF_isTopliteHeight61199 = CustomCondition("isTopliteHeight(6|11.99)", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
            ' Without this reset, CustomCondition would be built and run again on every pass, with
            ' a new CustomPricingConditionParam each time.
            winProps.CFNotSet_isTopliteHeight61199 = False
        End If ' winProps.CFNotSet_isTopliteHeight61199
        ' When the 6 to 11.99 band holds, the width-based price replaces 999999 for this mod.
        If winProps.CF_isTopliteHeight61199 = True Then
            ' Frame Width is requested in inches, with Up rounding and a 0.01 step in both
            ' rounding pairs, and Nothing as the second argument. Every block in the file repeats
            ' this exact request, so a change to units or rounding has to be copied into each of
            ' them.
            varValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, _
                    Nothing, DimensionSets.Inches, _
                    RoundingDirections.Up, 0.01, _
                    RoundingDirections.Up, 0.01, _
                    "Frame Width")
            ' varValue is overwritten: the width becomes the lookup input and the table price
            ' comes back in its place, read from the book in m_iPriceBookID. For example, a band-6
            ' unit looks in "Transom Rect Sandblast Wood", while a band-12 unit looks in the same
            ' name with " H12" appended.
            varValue = DataAccess.LookupPricingDim("Transom Rect Sandblast Wood", _
                    "0", _
                    varValue, 0, , Me.m_iPriceBookID)
            ' varResult just mirrors varValue, so the history entry records the same number as
            ' both value and result, alongside the "=" operator.
            varResult = varValue
            ' Modifies price for "Sandblast Glass"
            winPMC.SetPriceModValue("Sandblast Glass", varValue)
            AddPricingHistory("Sandblast Glass", varValue, iUnit, , , , "=", 78289, varResult)
        End If
        ' Same lazy pattern for the 12 to 19.99 band; its answer is cached in its own pair of
        ' fields, independent of the 6 band.
        If winProps.CFNotSet_isTopliteHeight121999 Then
            ' CF: Is topliteHeightEqn=12|19.99}
            winProps.CF_isTopliteHeight121999 = CustomCondition("isTopliteHeight(12|19.99)", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight121999 = False
        End If ' winProps.CFNotSet_isTopliteHeight121999
        ' Bands are tested one after another without ElseIf. If two band conditions were both
        ' true, the later block would set the mod again and add a second history entry, and which
        ' value the container keeps would then depend on SetPriceModValue.
        If winProps.CF_isTopliteHeight121999 = True Then
            varValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, _
                    Nothing, DimensionSets.Inches, _
                    RoundingDirections.Up, 0.01, _
                    RoundingDirections.Up, 0.01, _
                    "Frame Width")
            varValue = DataAccess.LookupPricingDim("Transom Rect Sandblast Wood H12", _
                    "0", _
                    varValue, 0, , Me.m_iPriceBookID)
            varResult = varValue
            ' Modifies price for "Sandblast Glass"
            winPMC.SetPriceModValue("Sandblast Glass", varValue)
            AddPricingHistory("Sandblast Glass", varValue, iUnit, , , , "=", 78290, varResult)
        End If
        ' The 20 to 27.99 band repeats the pattern with its own cached fields and the H20 table.
        If winProps.CFNotSet_isTopliteHeight202799 Then
            ' CF: Is topliteHeightEqn=20|27.99}
            winProps.CF_isTopliteHeight202799 = CustomCondition("isTopliteHeight(20|27.99)", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight202799 = False
        End If ' winProps.CFNotSet_isTopliteHeight202799
        If winProps.CF_isTopliteHeight202799 = True Then
            varValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, _
                    Nothing, DimensionSets.Inches, _
                    RoundingDirections.Up, 0.01, _
                    RoundingDirections.Up, 0.01, _
                    "Frame Width")
            varValue = DataAccess.LookupPricingDim("Transom Rect Sandblast Wood H20", _
                    "0", _
                    varValue, 0, , Me.m_iPriceBookID)
            varResult = varValue
            ' Modifies price for "Sandblast Glass"
            winPMC.SetPriceModValue("Sandblast Glass", varValue)
            AddPricingHistory("Sandblast Glass", varValue, iUnit, , , , "=", 78291, varResult)
        End If
        ' The last band's condition text ends at 28|36, without the .99 fraction the three bands
        ' above use; it selects the H28 table.
        If winProps.CFNotSet_isTopliteHeight2836 Then
            ' CF: Is topliteHeightEqn=28|36}
            winProps.CF_isTopliteHeight2836 = CustomCondition("isTopliteHeight(28|36)", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight2836 = False
        End If ' winProps.CFNotSet_isTopliteHeight2836
        If winProps.CF_isTopliteHeight2836 = True Then
            varValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, _
                    Nothing, DimensionSets.Inches, _
                    RoundingDirections.Up, 0.01, _
                    RoundingDirections.Up, 0.01, _
                    "Frame Width")
            varValue = DataAccess.LookupPricingDim("Transom Rect Sandblast Wood H28", _
                    "0", _
                    varValue, 0, , Me.m_iPriceBookID)
            varResult = varValue
            ' Modifies price for "Sandblast Glass"
            winPMC.SetPriceModValue("Sandblast Glass", varValue)
            AddPricingHistory("Sandblast Glass", varValue, iUnit, , , , "=", 78292, varResult)
        End If
    End Sub
#End Region 'Price Mod Functions
#Region "Price Mod Functions"

    ''' <summary>
    ''' Prices the "Triple Thermo" mod exactly as the Sandblast routine does; only the mod name, the
    ''' "Transom Rect Triple LowE Wood" table family and the history numbers 78293 to 78297 differ.
    ''' Because it reads the same CF and CFNotSet fields, a winProps already seen by the Sandblast
    ''' routine reuses those band answers without calling CustomCondition again, and the reverse
    ''' holds if this routine runs first.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77446(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        'Price Rule:  Triple Thermo
        Dim varResult As Single
        Dim varValue As Single
        ' Unconditional start: the mod is set to 999999 and logged before any band is checked.
        If True Then
            varValue = 0
            varValue += 999999
            varResult = varValue
            ' Modifies price for "Triple Thermo"
            winPMC.SetPriceModValue("Triple Thermo", varValue)
            AddPricingHistory("Triple Thermo", varValue, iUnit, , , , "=", 78293, varResult)
        End If
        ' This evaluation happens only if the Sandblast routine has not already cleared the flag
        ' for this winProps.
        If winProps.CFNotSet_isTopliteHeight61199 Then
            ' CF: Is topliteHeightEqn=6|11.99}
            winProps.CF_isTopliteHeight61199 = CustomCondition("isTopliteHeight(6|11.99)", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight61199 = False
        End If ' winProps.CFNotSet_isTopliteHeight61199
        If winProps.CF_isTopliteHeight61199 = True Then
            varValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, _
                    Nothing, DimensionSets.Inches, _
                    RoundingDirections.Up, 0.01, _
                    RoundingDirections.Up, 0.01, _
                    "Frame Width")
            ' The band tables follow the same suffix scheme: no suffix for 6 to 11.99, then H12,
            ' H20 and H28 for the higher bands.
            varValue = DataAccess.LookupPricingDim("Transom Rect Triple LowE Wood", _
                    "0", _
                    varValue, 0, , Me.m_iPriceBookID)
            varResult = varValue
            ' Modifies price for "Triple Thermo"
            winPMC.SetPriceModValue("Triple Thermo", varValue)
            AddPricingHistory("Triple Thermo", varValue, iUnit, , , , "=", 78294, varResult)
        End If
        If winProps.CFNotSet_isTopliteHeight121999 Then
            ' CF: Is topliteHeightEqn=12|19.99}
            winProps.CF_isTopliteHeight121999 = CustomCondition("isTopliteHeight(12|19.99)", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight121999 = False
        End If ' winProps.CFNotSet_isTopliteHeight121999
        If winProps.CF_isTopliteHeight121999 = True Then
            varValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, _
                    Nothing, DimensionSets.Inches, _
                    RoundingDirections.Up, 0.01, _
                    RoundingDirections.Up, 0.01, _
                    "Frame Width")
            varValue = DataAccess.LookupPricingDim("Transom Rect Triple LowE Wood H12", _
                    "0", _
                    varValue, 0, , Me.m_iPriceBookID)
            varResult = varValue
            ' Modifies price for "Triple Thermo"
            winPMC.SetPriceModValue("Triple Thermo", varValue)
            AddPricingHistory("Triple Thermo", varValue, iUnit, , , , "=", 78295, varResult)
        End If
        If winProps.CFNotSet_isTopliteHeight202799 Then
            ' CF: Is topliteHeightEqn=20|27.99}
            winProps.CF_isTopliteHeight202799 = CustomCondition("isTopliteHeight(20|27.99)", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight202799 = False
        End If ' winProps.CFNotSet_isTopliteHeight202799
        If winProps.CF_isTopliteHeight202799 = True Then
            varValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, _
                    Nothing, DimensionSets.Inches, _
                    RoundingDirections.Up, 0.01, _
                    RoundingDirections.Up, 0.01, _
                    "Frame Width")
            varValue = DataAccess.LookupPricingDim("Transom Rect Triple LowE Wood H20", _
                    "0", _
                    varValue, 0, , Me.m_iPriceBookID)
            varResult = varValue
            ' Modifies price for "Triple Thermo"
            winPMC.SetPriceModValue("Triple Thermo", varValue)
            AddPricingHistory("Triple Thermo", varValue, iUnit, , , , "=", 78296, varResult)
        End If
        If winProps.CFNotSet_isTopliteHeight2836 Then
            ' CF: Is topliteHeightEqn=28|36}
            winProps.CF_isTopliteHeight2836 = CustomCondition("isTopliteHeight(28|36)", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight2836 = False
        End If ' winProps.CFNotSet_isTopliteHeight2836
        ' As in the Sandblast routine, the 28 to 36 band is checked last, so when it fires, its
        ' value is the last one written for "Triple Thermo".
        If winProps.CF_isTopliteHeight2836 = True Then
            varValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, _
                    Nothing, DimensionSets.Inches, _
                    RoundingDirections.Up, 0.01, _
                    RoundingDirections.Up, 0.01, _
                    "Frame Width")
            varValue = DataAccess.LookupPricingDim("Transom Rect Triple LowE Wood H28", _
                    "0", _
                    varValue, 0, , Me.m_iPriceBookID)
            varResult = varValue
            ' Modifies price for "Triple Thermo"
            winPMC.SetPriceModValue("Triple Thermo", varValue)
            AddPricingHistory("Triple Thermo", varValue, iUnit, , , , "=", 78297, varResult)
        End If
    End Sub
#End Region 'Price Mod Functions
#Region "Price Mod Functions"

    ''' <summary>
    ''' Sets "Base Price" from one of two width tables chosen by jamb size: "Transom Rect Base Price
    ''' 4-5" for the smaller jambs and "6-7" for the larger. There is no unconditional start, so if
    ''' neither answer matches any listed string, nothing is written and no history is added. The
    ''' comparisons are exact string equality, so an answer with different spacing, quote marks or
    ''' suffix text matches neither block.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77447(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        'Price Rule:  Base Price
        Dim varResult As Single
        Dim varValue As Single
        ' A unit qualifies if either the jamb width answer (QV29) or the base jamb depth answer
        ' (QV11) matches. The QV29 strings carry the "(Standard Jamb Width - No Extension)"
        ' suffix, while the QV11 strings hold only the measurement and its inch mark, doubled
        ' inside the literal.
        If winProps.QV29_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)" OrElse _
                winProps.QV29_Frame_JambWidthAnswer = "5 3/8""" OrElse _
                winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse _
                winProps.QV11_Frame_BaseJambDepthAnswer = "4 9/16""" Then
            varValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, _
                    Nothing, DimensionSets.Inches, _
                    RoundingDirections.Up, 0.01, _
                    RoundingDirections.Up, 0.01, _
                    "Frame Width")
            varValue = DataAccess.LookupPricingDim("Transom Rect Base Price 4-5", _
                    "0", _
                    varValue, 0, , Me.m_iPriceBookID)
            varResult = varValue
            ' Modifies price for "Base Price"
            winPMC.SetPriceModValue("Base Price", varValue)
            AddPricingHistory("Base Price", varValue, iUnit, , , , "=", 78990, varResult)
        End If
        ' This is not an ElseIf, so both blocks can fire. With a width answer of 5 3/8" and a
        ' depth answer of 7 1/2", the 4-5 price is set and logged as 78990, then the 6-7 price is
        ' set and logged as 78991.
        If winProps.QV29_Frame_JambWidthAnswer = "6 5/8"" (Standard Jamb Width - No Extension)" OrElse _
                winProps.QV29_Frame_JambWidthAnswer = "7 1/4"" (Standard Jamb Width - No Extension)" OrElse _
                winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
                winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/2""" OrElse _
                winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            varValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, _
                    Nothing, DimensionSets.Inches, _
                    RoundingDirections.Up, 0.01, _
                    RoundingDirections.Up, 0.01, _
                    "Frame Width")
            varValue = DataAccess.LookupPricingDim("Transom Rect Base Price 6-7", _
                    "0", _
                    varValue, 0, , Me.m_iPriceBookID)
            varResult = varValue
            ' Modifies price for "Base Price"
            winPMC.SetPriceModValue("Base Price", varValue)
            AddPricingHistory("Base Price", varValue, iUnit, , , , "=", 78991, varResult)
        End If
    End Sub
#End Region 'Price Mod Functions
#Region "Price Mod Functions"

    ''' <summary>
    ''' Same jamb-size choice as the previous routine, but it reads the tables with the H12 suffix
    ''' and logs history numbers 78992 and 78993.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77448(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        'Price Rule:  Base Price
        Dim varResult As Single
        Dim varValue As Single
        If winProps.QV29_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)" OrElse _
                winProps.QV29_Frame_JambWidthAnswer = "5 3/8""" OrElse _
                winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse _
                winProps.QV11_Frame_BaseJambDepthAnswer = "4 9/16""" Then
            varValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, _
                    Nothing, DimensionSets.Inches, _
                    RoundingDirections.Up, 0.01, _
                    RoundingDirections.Up, 0.01, _
                    "Frame Width")
            varValue = DataAccess.LookupPricingDim("Transom Rect Base Price 4-5 H12", _
                    "0", _
                    varValue, 0, , Me.m_iPriceBookID)
            varResult = varValue
            ' Modifies price for "Base Price"
            winPMC.SetPriceModValue("Base Price", varValue)
            AddPricingHistory("Base Price", varValue, iUnit, , , , "=", 78992, varResult)
        End If
        ' The depth answers 7 1/4 and 7 1/2 appear in the opposite order from the previous
        ' routine. The comparisons have no side effects, so the order does not change which block
        ' fires.
        If winProps.QV29_Frame_JambWidthAnswer = "6 5/8"" (Standard Jamb Width - No Extension)" OrElse _
                winProps.QV29_Frame_JambWidthAnswer = "7 1/4"" (Standard Jamb Width - No Extension)" OrElse _
                winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
                winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse _
                winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/2""" Then
            varValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, _
                    Nothing, DimensionSets.Inches, _
                    RoundingDirections.Up, 0.01, _
                    RoundingDirections.Up, 0.01, _
                    "Frame Width")
            varValue = DataAccess.LookupPricingDim("Transom Rect Base Price 6-7 H12", _
                    "0", _
                    varValue, 0, , Me.m_iPriceBookID)
            varResult = varValue
            ' Modifies price for "Base Price"
            winPMC.SetPriceModValue("Base Price", varValue)
            AddPricingHistory("Base Price", varValue, iUnit, , , , "=", 78993, varResult)
        End If
    End Sub
#End Region 'Price Mod Functions
#Region "Price Mod Functions"

    ''' <summary>
    ''' Same jamb-size choice again, reading the H20 tables and logging history numbers 78994 and
    ''' 78995.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77449(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        'Price Rule:  Base Price
        Dim varResult As Single
        Dim varValue As Single
        ' Here the QV11 pair is written 4 9/16 before 5 3/8. As in every OrElse chain in this
        ' file, any single match is enough and the remaining comparisons are skipped.
        If winProps.QV29_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)" OrElse _
                winProps.QV29_Frame_JambWidthAnswer = "5 3/8""" OrElse _
                winProps.QV11_Frame_BaseJambDepthAnswer = "4 9/16""" OrElse _
                winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            varValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, _
                    Nothing, DimensionSets.Inches, _
                    RoundingDirections.Up, 0.01, _
                    RoundingDirections.Up, 0.01, _
                    "Frame Width")
            varValue = DataAccess.LookupPricingDim("Transom Rect Base Price 4-5 H20", _
                    "0", _
                    varValue, 0, , Me.m_iPriceBookID)
            varResult = varValue
            ' Modifies price for "Base Price"
            winPMC.SetPriceModValue("Base Price", varValue)
            AddPricingHistory("Base Price", varValue, iUnit, , , , "=", 78994, varResult)
        End If
        If winProps.QV29_Frame_JambWidthAnswer = "6 5/8"" (Standard Jamb Width - No Extension)" OrElse _
                winProps.QV29_Frame_JambWidthAnswer = "7 1/4"" (Standard Jamb Width - No Extension)" OrElse _
                winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
                winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse _
                winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/2""" Then
            varValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, _
                    Nothing, DimensionSets.Inches, _
                    RoundingDirections.Up, 0.01, _
                    RoundingDirections.Up, 0.01, _
                    "Frame Width")
            varValue = DataAccess.LookupPricingDim("Transom Rect Base Price 6-7 H20", _
                    "0", _
                    varValue, 0, , Me.m_iPriceBookID)
            varResult = varValue
            ' Modifies price for "Base Price"
            winPMC.SetPriceModValue("Base Price", varValue)
            AddPricingHistory("Base Price", varValue, iUnit, , , , "=", 78995, varResult)
        End If
    End Sub
#End Region 'Price Mod Functions
#Region "Price Mod Functions"

    ''' <summary>
    ''' Reads the H28 tables and logs 78996 and 78997. The four Base Price routines together cover
    ''' the no-suffix, H12, H20 and H28 tables, matching the suffixes of the toplite band tables.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77450(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        'Price Rule:  Base Price
        Dim varResult As Single
        Dim varValue As Single
        ' In VB a Nothing string compares equal only to an empty string, so a missing answer
        ' matches none of these non-empty literals and the block is skipped.
        If winProps.QV29_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)" OrElse _
                winProps.QV29_Frame_JambWidthAnswer = "5 3/8""" OrElse _
                winProps.QV11_Frame_BaseJambDepthAnswer = "4 9/16""" OrElse _
                winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            varValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, _
                    Nothing, DimensionSets.Inches, _
                    RoundingDirections.Up, 0.01, _
                    RoundingDirections.Up, 0.01, _
                    "Frame Width")
            varValue = DataAccess.LookupPricingDim("Transom Rect Base Price 4-5 H28", _
                    "0", _
                    varValue, 0, , Me.m_iPriceBookID)
            varResult = varValue
            ' Modifies price for "Base Price"
            winPMC.SetPriceModValue("Base Price", varValue)
            AddPricingHistory("Base Price", varValue, iUnit, , , , "=", 78996, varResult)
        End If
        ' This width answer is compared with the same parenthesised text used in the other 6-7
        ' blocks.
        If winProps.QV29_Frame_JambWidthAnswer = "6 5/8"" (Standard Jamb Width - No Extension)" OrElse _
                winProps.QV29_Frame_JambWidthAnswer = "7 1/4"" (Standard Jamb Width - No Extension)" OrElse _
                winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
                winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse _
                winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/2""" Then
            ' The width is fetched again rather than reused from the block above, because that
            ' block may not have run.
            varValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, _
                    Nothing, DimensionSets.Inches, _
                    RoundingDirections.Up, 0.01, _
                    RoundingDirections.Up, 0.01, _
                    "Frame Width")
            varValue = DataAccess.LookupPricingDim("Transom Rect Base Price 6-7 H28", _
                    "0", _
                    varValue, 0, , Me.m_iPriceBookID)
            varResult = varValue
            ' Modifies price for "Base Price"
            winPMC.SetPriceModValue("Base Price", varValue)
            ' If neither block fired, this routine leaves Base Price untouched and adds no history
            ' entry.
            AddPricingHistory("Base Price", varValue, iUnit, , , , "=", 78997, varResult)
        End If
    End Sub
#End Region 'Price Mod Functions

End Class
