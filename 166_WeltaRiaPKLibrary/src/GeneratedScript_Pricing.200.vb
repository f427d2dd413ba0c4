' Holds four price-modifier methods for price book 8. Each one reads configuration answers from
' the window properties, changes named values in the unit's PriceModContainer, and logs every
' change through AddPricingHistory with an operator ("=", "+" or "x"). The R71018 method builds
' the "Aluminum Glass Moulding" value in steps: it sets the value from a table lookup, may add
' fixed 144 surcharges, and may finally overwrite the value with a custom value times 3.8, rounded
' up. The other three methods have no conditions and multiply the same seven named modifiers by 2,
' 3 or 4. All of them share state only through winPMC and the cached custom-condition flags on
' winProps, so the results depend on what values the container already holds when each method
' runs.
Imports System.Runtime.CompilerServices
Imports WeltaRia.CoreServices
Imports WeltaRia.PKLibrary.StarImageDBManaged


Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing


#Region " Generated Methods for  PriceBook ID = 8  "
#Region " Pricing Methods split per rule into price variants "
#Region " Price Mods Methods split per rule into price variants "
    ''' <summary>
    ''' Computes the "Aluminum Glass Moulding" modifier for one unit as a chain of independent rule
    ''' blocks. Each block recomputes bCalc from winProps and, when it is true, either overwrites
    ''' the modifier or adds to it. Later blocks therefore see, and may replace, what earlier blocks
    ''' wrote. Of the parameters, only winProps, winPMC and iUnit are read here.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R71018(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
#Region " LoadDimsAndCondValues "
        ' fUnitPrice holds a price before rounding and is logged as the history operand for "="
        ' entries. fOverrideValue and fPrevModValue serve the "+" blocks, where fPrevModValue
        ' keeps the added amount rather than the modifier's earlier value.
        Dim fPrevModValue As Single, fPrice As Single, fUnitPrice As Single, fOverrideValue As Single
        Dim decPrice As System.Decimal, dblPrice As Double
        Dim aryGrilleShapeOutput() As String, bXReflect As Boolean, bYReflect As Boolean
        Dim iNumWide As Integer, iNumHigh As Integer, iCount1 As Integer, iCount2 As Integer, iCount3 As Integer
        Dim iOption As Integer, iOptionPrice As Integer
        Dim strTmp As String, iRetVal As Integer, iIndicator As Integer
        Dim cTmp As Char
        ' These three strings are the lookup keys passed to LookupPricingAttr. The pattern key is
        ' set to String.Empty before every lookup in this method.
        Dim sAluminumGlassMoulingPattern As String = ""
        Dim sPriceGroup As String = ""
        Dim sAluminumGlassMoulingFrameSize As String = ""
#End Region
        ' A single bCalc is reassigned at the start of each rule block. A true result from one
        ' block therefore never carries into the next block's decision.
        Dim bCalc As Boolean
#Region " Calculate "
        ' Door panel case: the glass family must be a cut-out with moulding, the slab must not be
        ' "Executive Panel", and the moulding must be the PVC-interior/aluminum-exterior choice.
        ' AndAlso stops at the first false test.
        bCalc = (winProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") AndAlso (winProps.QV32_DoorPanel_SteelSlabStyleAnswer <> "Executive Panel") AndAlso (winProps.QV123_DoorPanel_GlassMouldingAnswer = "PVC Interior / Aluminum Ext")
        If bCalc Then
#Region " PriceCode =   "
            sAluminumGlassMoulingFrameSize = winProps.QV118_DoorPanel_GlassSizeAnswer
            sAluminumGlassMoulingPattern = String.Empty
            sPriceGroup = "Glass Moulding Ext Aluminum - White"
            ' The glass size answer is the frame-size key and "0" is passed as a fixed key. The
            ' returned Single is taken as the unit price with no multiplier.
            fUnitPrice = MyBase.DataAccess.LookupPricingAttr(sPriceGroup, "0", sAluminumGlassMoulingFrameSize, sAluminumGlassMoulingPattern, m_iPriceBookID)
            fPrice = fUnitPrice
            ' SetPriceModValue replaces whatever the modifier held, which is why the history entry
            ' uses "=" and logs the looked-up price as its operand.
            winPMC.SetPriceModValue("Aluminum Glass Moulding", fPrice)
            AddPricingHistory("Aluminum Glass Moulding", fPrice, iUnit, -1, -1, -1, "=", 71142, fUnitPrice, False)
#End Region
        End If
        ' This is the sidelite counterpart of the door rule above and writes to the same modifier
        ' name. When both the door and the sidelite conditions hold, this lookup overwrites the
        ' door price.
        bCalc = (winProps.QV109_SidelitePanel_SideliteGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") AndAlso (winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer <> "Executive Panel") AndAlso (winProps.QV124_SidelitePanel_SideliteGlassMouldingAnswer = "PVC Interior / Aluminum Ext")
        If bCalc Then
#Region " PriceCode =   "
            sAluminumGlassMoulingFrameSize = winProps.QV122_SidelitePanel_SideliteGlassSizeAnswer
            sAluminumGlassMoulingPattern = String.Empty
            ' The sidelite price group differs from the door one only by its " Sidelite" suffix.
            ' The size key comes from the sidelite glass size answer.
            sPriceGroup = "Glass Moulding Ext Aluminum - White Sidelite"
            fUnitPrice = MyBase.DataAccess.LookupPricingAttr(sPriceGroup, "0", sAluminumGlassMoulingFrameSize, sAluminumGlassMoulingPattern, m_iPriceBookID)
            fPrice = fUnitPrice
            winPMC.SetPriceModValue("Aluminum Glass Moulding", fPrice)
            AddPricingHistory("Aluminum Glass Moulding", fPrice, iUnit, -1, -1, -1, "=", 71143, fUnitPrice, False)
#End Region
        End If
        ' Five alternative conditions are tried in turn through the "If Not bCalc" chain, and the
        ' first true one ends the search. The alternatives are: inswing with the exterior painted
        ' one colour; inswing with different exterior colours where the exterior moulding colour
        ' is not "White #141"; paint "Yes (Exterior and Interior Same)" with either swing;
        ' outswing with the interior painted one colour; and outswing with different interior
        ' colours where the interior moulding colour is not "White #141".
        bCalc = (winProps.QV26_UnitType_SwingOrientationAnswer = "Inswing") AndAlso (winProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") AndAlso (winProps.QV32_DoorPanel_SteelSlabStyleAnswer <> "Executive Panel") AndAlso (winProps.QV123_DoorPanel_GlassMouldingAnswer = "PVC Interior / Aluminum Ext") AndAlso (winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color")
        If Not bCalc Then
            bCalc = (winProps.QV26_UnitType_SwingOrientationAnswer = "Inswing") AndAlso (winProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") AndAlso (winProps.QV32_DoorPanel_SteelSlabStyleAnswer <> "Executive Panel") AndAlso (winProps.QV123_DoorPanel_GlassMouldingAnswer = "PVC Interior / Aluminum Ext") AndAlso (winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors") AndAlso (winProps.QV79_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer <> "White #141")
        End If
        If Not bCalc Then
            ' This alternative has no swing test, so it matches inswing and outswing units alike
            ' whenever both sides are painted the same.
            bCalc = (winProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") AndAlso (winProps.QV32_DoorPanel_SteelSlabStyleAnswer <> "Executive Panel") AndAlso (winProps.QV123_DoorPanel_GlassMouldingAnswer = "PVC Interior / Aluminum Ext") AndAlso (winProps.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)")
        End If
        If Not bCalc Then
            bCalc = (winProps.QV26_UnitType_SwingOrientationAnswer = "Outswing") AndAlso (winProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") AndAlso (winProps.QV32_DoorPanel_SteelSlabStyleAnswer <> "Executive Panel") AndAlso (winProps.QV123_DoorPanel_GlassMouldingAnswer = "PVC Interior / Aluminum Ext") AndAlso (winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color")
        End If
        If Not bCalc Then
            bCalc = (winProps.QV26_UnitType_SwingOrientationAnswer = "Outswing") AndAlso (winProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") AndAlso (winProps.QV32_DoorPanel_SteelSlabStyleAnswer <> "Executive Panel") AndAlso (winProps.QV123_DoorPanel_GlassMouldingAnswer = "PVC Interior / Aluminum Ext") AndAlso (winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors") AndAlso (winProps.QV77_ColorFinish_InteriorGlassMouldingPaintColorsAnswer <> "White #141")
        End If
        ' Because the alternatives are ORed into one flag, the 144 surcharge is added at most once
        ' by this block, however many of the five conditions are true.
        If bCalc Then
#Region " PriceCode =  + 144 "
            ' fOverrideValue starts at 0 and then becomes 144, and that amount is added to the
            ' current modifier. For example, a looked-up 50 becomes 194, and the history records
            ' 194 with "+" and operand 144.
            fOverrideValue = 0
            fOverrideValue = fOverrideValue + 144
            fPrevModValue = fOverrideValue
            fOverrideValue = fOverrideValue + winPMC.GetPriceModValue("Aluminum Glass Moulding")
            winPMC.SetPriceModValue("Aluminum Glass Moulding", fOverrideValue)
            AddPricingHistory("Aluminum Glass Moulding", fOverrideValue, iUnit, -1, -1, -1, "+", 71144, fPrevModValue, False)
#End Region
        End If
        ' This is the sidelite version of the same five alternatives, tried in a different order.
        ' It adds its own 144 to the same modifier, so a unit that matches both the door and the
        ' sidelite rules ends up with a total of 288 added.
        bCalc = (winProps.QV109_SidelitePanel_SideliteGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") AndAlso (winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer <> "Executive Panel") AndAlso (winProps.QV124_SidelitePanel_SideliteGlassMouldingAnswer = "PVC Interior / Aluminum Ext") AndAlso (winProps.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)")
        If Not bCalc Then
            bCalc = (winProps.QV26_UnitType_SwingOrientationAnswer = "Inswing") AndAlso (winProps.QV109_SidelitePanel_SideliteGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") AndAlso (winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer <> "Executive Panel") AndAlso (winProps.QV124_SidelitePanel_SideliteGlassMouldingAnswer = "PVC Interior / Aluminum Ext") AndAlso (winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color")
        End If
        If Not bCalc Then
            bCalc = (winProps.QV26_UnitType_SwingOrientationAnswer = "Inswing") AndAlso (winProps.QV109_SidelitePanel_SideliteGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") AndAlso (winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer <> "Executive Panel") AndAlso (winProps.QV124_SidelitePanel_SideliteGlassMouldingAnswer = "PVC Interior / Aluminum Ext") AndAlso (winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors") AndAlso (winProps.QV79_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer <> "White #141")
        End If
        If Not bCalc Then
            bCalc = (winProps.QV26_UnitType_SwingOrientationAnswer = "Outswing") AndAlso (winProps.QV109_SidelitePanel_SideliteGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") AndAlso (winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer <> "Executive Panel") AndAlso (winProps.QV124_SidelitePanel_SideliteGlassMouldingAnswer = "PVC Interior / Aluminum Ext") AndAlso (winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color")
        End If
        If Not bCalc Then
            bCalc = (winProps.QV26_UnitType_SwingOrientationAnswer = "Outswing") AndAlso (winProps.QV109_SidelitePanel_SideliteGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") AndAlso (winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer <> "Executive Panel") AndAlso (winProps.QV124_SidelitePanel_SideliteGlassMouldingAnswer = "PVC Interior / Aluminum Ext") AndAlso (winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors") AndAlso (winProps.QV77_ColorFinish_InteriorGlassMouldingPaintColorsAnswer <> "White #141")
        End If
        ' The arithmetic matches the door surcharge block. Only the number passed to
        ' AddPricingHistory differs, which tells the two history entries apart.
        If bCalc Then
#Region " PriceCode =  + 144 "
            fOverrideValue = 0
            fOverrideValue = fOverrideValue + 144
            fPrevModValue = fOverrideValue
            fOverrideValue = fOverrideValue + winPMC.GetPriceModValue("Aluminum Glass Moulding")
            winPMC.SetPriceModValue("Aluminum Glass Moulding", fOverrideValue)
            AddPricingHistory("Aluminum Glass Moulding", fOverrideValue, iUnit, -1, -1, -1, "+", 71145, fPrevModValue, False)
#End Region
        End If
        ' This final rule applies to door-type products when all door panel questions are answered
        ' and the custom condition IsPModNotDefined_AluminumGlassMoulding is true. It also applies
        ' to sidelite panels under the matching sidelite answered-questions condition.
        bCalc = (winProps.iPType <> ProductTypes.pgSidelitePanel)
        If bCalc Then
            ' Custom condition results are cached on winProps. The CFNotSet flag triggers a single
            ' CustomCondition evaluation, and every later check reuses the stored Boolean without
            ' consulting winPMC again.
            If winProps.CFNotSet_AllQAnsweredQG_DoorPanel Then
                winProps.CF_AllQAnsweredQG_DoorPanel = CustomCondition("AllQAnsweredQG_DoorPanel", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_AllQAnsweredQG_DoorPanel = False
            End If
            bCalc = winProps.CF_AllQAnsweredQG_DoorPanel
        End If
        If bCalc Then
            ' The same cache flag is used in both the door branch and the sidelite branch.
            ' Whichever branch reaches it first evaluates the condition against winPMC as it
            ' stands at that point, after the blocks above have run.
            If winProps.CFNotSet_IsPModNotDefined_AluminumGlassMoulding Then
                winProps.CF_IsPModNotDefined_AluminumGlassMoulding = CustomCondition("IsPModNotDefined_AluminumGlassMoulding", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsPModNotDefined_AluminumGlassMoulding = False
            End If
            bCalc = winProps.CF_IsPModNotDefined_AluminumGlassMoulding
        End If
        ' The sidelite branch runs only when the door branch ended false. For any product that is
        ' not a sidelite panel, the type test below fails and bCalc stays false.
        If Not bCalc Then
            bCalc = (winProps.iPType = ProductTypes.pgSidelitePanel)
            If bCalc Then
                If winProps.CFNotSet_AllQAnsweredQG_SidelitePanel Then
                    winProps.CF_AllQAnsweredQG_SidelitePanel = CustomCondition("AllQAnsweredQG_SidelitePanel", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_AllQAnsweredQG_SidelitePanel = False
                End If
                bCalc = winProps.CF_AllQAnsweredQG_SidelitePanel
            End If
            If bCalc Then
                If winProps.CFNotSet_IsPModNotDefined_AluminumGlassMoulding Then
                    winProps.CF_IsPModNotDefined_AluminumGlassMoulding = CustomCondition("IsPModNotDefined_AluminumGlassMoulding", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsPModNotDefined_AluminumGlassMoulding = False
                End If
                bCalc = winProps.CF_IsPModNotDefined_AluminumGlassMoulding
            End If
        End If
        If bCalc Then
#Region " PriceCode =  GetAluminumGlassMouldingPrice * 3.8 round 1 up RIP "
            ' The custom value is scaled by the Single literal 3.8, and the unscaled product is
            ' logged as the operand. For example, 12.3 × 3.8 = 46.74 rounds up to 47; the history
            ' records 47 with "=" and operand 46.74.
            fUnitPrice = CustomValue("GetAluminumGlassMouldingPrice", New CustomPricingValueParam(winPMC, m_iPriceBookID))
            fUnitPrice = fUnitPrice * 3.8!
            fPrice = fUnitPrice
            fPrice = Round(fPrice, 1.0!, RoundingDirections.Up)
            ' This assignment overwrites everything the earlier blocks set or added for "Aluminum
            ' Glass Moulding", including any 144 surcharges.
            winPMC.SetPriceModValue("Aluminum Glass Moulding", fPrice)
            AddPricingHistory("Aluminum Glass Moulding", fPrice, iUnit, -1, -1, -1, "=", 71146, fUnitPrice, False)
#End Region
        End If
#End Region
    End Sub
    ''' <summary>
    ''' Doubles seven named price modifiers for the unit. Each block reads only its own modifier and
    ''' writes it back, so the blocks do not affect one another and their order within the method
    ''' does not change the result.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R74760(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
#Region " LoadDimsAndCondValues "
        Dim fPrevModValue As Single, fPrice As Single, fUnitPrice As Single, fOverrideValue As Single
        Dim decPrice As System.Decimal, dblPrice As Double
        Dim aryGrilleShapeOutput() As String, bXReflect As Boolean, bYReflect As Boolean
        Dim iNumWide As Integer, iNumHigh As Integer, iCount1 As Integer, iCount2 As Integer, iCount3 As Integer
        Dim iOption As Integer, iOptionPrice As Integer
        Dim strTmp As String, iRetVal As Integer, iIndicator As Integer
        Dim cTmp As Char
#End Region
        Dim bCalc As Boolean
        ' bCalc is set to True before the test, so every block below always runs for any unit this
        ' method is called for.
        bCalc = True
        If bCalc Then
#Region " PriceCode =  * 2 "
            ' Starting from 0 and adding 2 leaves fOverrideValue equal to the multiplier. The
            ' multiplier is saved in fPrevModValue before the product is formed, so the history
            ' operand is 2 and not the earlier modifier value.
            fOverrideValue = 0
            fOverrideValue = fOverrideValue + 2
            fPrevModValue = fOverrideValue
            ' The product uses whatever "Cut Out No Glass" holds at call time. For example, 40
            ' becomes 80 and is logged with operator "x".
            fOverrideValue = fOverrideValue * winPMC.GetPriceModValue("Cut Out No Glass")
            winPMC.SetPriceModValue("Cut Out No Glass", fOverrideValue)
            AddPricingHistory("Cut Out No Glass", fOverrideValue, iUnit, -1, -1, -1, "x", 71485, fPrevModValue, False)
#End Region
#Region " PriceCode =  * 2 "
            fOverrideValue = 0
            fOverrideValue = fOverrideValue + 2
            fPrevModValue = fOverrideValue
            fOverrideValue = fOverrideValue * winPMC.GetPriceModValue("Glass Moulding")
            winPMC.SetPriceModValue("Glass Moulding", fOverrideValue)
            AddPricingHistory("Glass Moulding", fOverrideValue, iUnit, -1, -1, -1, "x", 74783, fPrevModValue, False)
#End Region
#Region " PriceCode =  * 2 "
            fOverrideValue = 0
            fOverrideValue = fOverrideValue + 2
            fPrevModValue = fOverrideValue
            fOverrideValue = fOverrideValue * winPMC.GetPriceModValue("Contour Glass Moulding")
            winPMC.SetPriceModValue("Contour Glass Moulding", fOverrideValue)
            AddPricingHistory("Contour Glass Moulding", fOverrideValue, iUnit, -1, -1, -1, "x", 74797, fPrevModValue, False)
#End Region
#Region " PriceCode =  * 2 "
            fOverrideValue = 0
            fOverrideValue = fOverrideValue + 2
            fPrevModValue = fOverrideValue
            fOverrideValue = fOverrideValue * winPMC.GetPriceModValue("Contemporary Glass Moulding")
            winPMC.SetPriceModValue("Contemporary Glass Moulding", fOverrideValue)
            AddPricingHistory("Contemporary Glass Moulding", fOverrideValue, iUnit, -1, -1, -1, "x", 76726, fPrevModValue, False)
#End Region
#Region " PriceCode =  * 2 "
            fOverrideValue = 0
            fOverrideValue = fOverrideValue + 2
            fPrevModValue = fOverrideValue
            fOverrideValue = fOverrideValue * winPMC.GetPriceModValue("Contemporary Aluminum Moulding")
            winPMC.SetPriceModValue("Contemporary Aluminum Moulding", fOverrideValue)
            AddPricingHistory("Contemporary Aluminum Moulding", fOverrideValue, iUnit, -1, -1, -1, "x", 87023, fPrevModValue, False)
#End Region
#Region " PriceCode =  * 2 "
            fOverrideValue = 0
            fOverrideValue = fOverrideValue + 2
            fPrevModValue = fOverrideValue
            ' Any earlier steps that set the aluminum moulding value, such as the lookup, the 144
            ' surcharges or the rounded custom value, are all doubled here when they ran first.
            fOverrideValue = fOverrideValue * winPMC.GetPriceModValue("Aluminum Glass Moulding")
            winPMC.SetPriceModValue("Aluminum Glass Moulding", fOverrideValue)
            AddPricingHistory("Aluminum Glass Moulding", fOverrideValue, iUnit, -1, -1, -1, "x", 74790, fPrevModValue, False)
#End Region
#Region " PriceCode =  * 2 "
            fOverrideValue = 0
            fOverrideValue = fOverrideValue + 2
            fPrevModValue = fOverrideValue
            ' "Lite Price" is handled exactly like the moulding modifiers. If this method and the
            ' ×3 method both run on the same container, 40 becomes 40 × 2 × 3 = 240.
            fOverrideValue = fOverrideValue * winPMC.GetPriceModValue("Lite Price")
            winPMC.SetPriceModValue("Lite Price", fOverrideValue)
            AddPricingHistory("Lite Price", fOverrideValue, iUnit, -1, -1, -1, "x", 74763, fPrevModValue, False)
#End Region
        End If
    End Sub
    ''' <summary>
    ''' Triples the same seven modifiers, using the same read-multiply-write-log pattern as the ×2
    ''' method but with its own history numbers. Because it always runs, calling it twice on one
    ''' container multiplies each value by 9.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R74753(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
#Region " LoadDimsAndCondValues "
        Dim fPrevModValue As Single, fPrice As Single, fUnitPrice As Single, fOverrideValue As Single
        Dim decPrice As System.Decimal, dblPrice As Double
        Dim aryGrilleShapeOutput() As String, bXReflect As Boolean, bYReflect As Boolean
        Dim iNumWide As Integer, iNumHigh As Integer, iCount1 As Integer, iCount2 As Integer, iCount3 As Integer
        Dim iOption As Integer, iOptionPrice As Integer
        Dim strTmp As String, iRetVal As Integer, iIndicator As Integer
        Dim cTmp As Char
#End Region
        Dim bCalc As Boolean
        bCalc = True
        If bCalc Then
#Region " PriceCode =  * 3 "
            ' The multiplier is 3 here. The zero start and the add step only load that constant,
            ' which is what gets logged as the operand.
            fOverrideValue = 0
            fOverrideValue = fOverrideValue + 3
            fPrevModValue = fOverrideValue
            fOverrideValue = fOverrideValue * winPMC.GetPriceModValue("Cut Out No Glass")
            winPMC.SetPriceModValue("Cut Out No Glass", fOverrideValue)
            AddPricingHistory("Cut Out No Glass", fOverrideValue, iUnit, -1, -1, -1, "x", 71486, fPrevModValue, False)
#End Region
#Region " PriceCode =  * 3 "
            fOverrideValue = 0
            fOverrideValue = fOverrideValue + 3
            fPrevModValue = fOverrideValue
            fOverrideValue = fOverrideValue * winPMC.GetPriceModValue("Glass Moulding")
            winPMC.SetPriceModValue("Glass Moulding", fOverrideValue)
            AddPricingHistory("Glass Moulding", fOverrideValue, iUnit, -1, -1, -1, "x", 74784, fPrevModValue, False)
#End Region
#Region " PriceCode =  * 3 "
            fOverrideValue = 0
            fOverrideValue = fOverrideValue + 3
            fPrevModValue = fOverrideValue
            fOverrideValue = fOverrideValue * winPMC.GetPriceModValue("Contour Glass Moulding")
            winPMC.SetPriceModValue("Contour Glass Moulding", fOverrideValue)
            AddPricingHistory("Contour Glass Moulding", fOverrideValue, iUnit, -1, -1, -1, "x", 74798, fPrevModValue, False)
#End Region
#Region " PriceCode =  * 3 "
            fOverrideValue = 0
            fOverrideValue = fOverrideValue + 3
            fPrevModValue = fOverrideValue
            fOverrideValue = fOverrideValue * winPMC.GetPriceModValue("Contemporary Glass Moulding")
            winPMC.SetPriceModValue("Contemporary Glass Moulding", fOverrideValue)
            AddPricingHistory("Contemporary Glass Moulding", fOverrideValue, iUnit, -1, -1, -1, "x", 76727, fPrevModValue, False)
#End Region
#Region " PriceCode =  * 3 "
            fOverrideValue = 0
            fOverrideValue = fOverrideValue + 3
            fPrevModValue = fOverrideValue
            fOverrideValue = fOverrideValue * winPMC.GetPriceModValue("Contemporary Aluminum Moulding")
            winPMC.SetPriceModValue("Contemporary Aluminum Moulding", fOverrideValue)
            AddPricingHistory("Contemporary Aluminum Moulding", fOverrideValue, iUnit, -1, -1, -1, "x", 87021, fPrevModValue, False)
#End Region
#Region " PriceCode =  * 3 "
            fOverrideValue = 0
            fOverrideValue = fOverrideValue + 3
            fPrevModValue = fOverrideValue
            ' For example, an "Aluminum Glass Moulding" value of 47 becomes 141, logged with "x"
            ' and operand 3.
            fOverrideValue = fOverrideValue * winPMC.GetPriceModValue("Aluminum Glass Moulding")
            winPMC.SetPriceModValue("Aluminum Glass Moulding", fOverrideValue)
            AddPricingHistory("Aluminum Glass Moulding", fOverrideValue, iUnit, -1, -1, -1, "x", 74791, fPrevModValue, False)
#End Region
#Region " PriceCode =  * 3 "
            fOverrideValue = 0
            fOverrideValue = fOverrideValue + 3
            fPrevModValue = fOverrideValue
            fOverrideValue = fOverrideValue * winPMC.GetPriceModValue("Lite Price")
            winPMC.SetPriceModValue("Lite Price", fOverrideValue)
            AddPricingHistory("Lite Price", fOverrideValue, iUnit, -1, -1, -1, "x", 74764, fPrevModValue, False)
#End Region
        End If
    End Sub
    ''' <summary>
    ''' Quadruples the same seven modifiers unconditionally. The result compounds with any other
    ''' multiplier method already applied to winPMC, so ×2 followed by ×4 gives ×8.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R74752(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
#Region " LoadDimsAndCondValues "
        Dim fPrevModValue As Single, fPrice As Single, fUnitPrice As Single, fOverrideValue As Single
        Dim decPrice As System.Decimal, dblPrice As Double
        Dim aryGrilleShapeOutput() As String, bXReflect As Boolean, bYReflect As Boolean
        Dim iNumWide As Integer, iNumHigh As Integer, iCount1 As Integer, iCount2 As Integer, iCount3 As Integer
        Dim iOption As Integer, iOptionPrice As Integer
        Dim strTmp As String, iRetVal As Integer, iIndicator As Integer
        Dim cTmp As Char
#End Region
        Dim bCalc As Boolean
        bCalc = True
        ' bCalc was just set to True, so this test always passes. No answer in winProps is
        ' consulted in this method.
        If bCalc Then
#Region " PriceCode =  * 4 "
            ' The multiplier is 4. fPrevModValue captures it before the modifier is read, so the
            ' "x" history entry shows 4 as its operand.
            fOverrideValue = 0
            fOverrideValue = fOverrideValue + 4
            fPrevModValue = fOverrideValue
            fOverrideValue = fOverrideValue * winPMC.GetPriceModValue("Cut Out No Glass")
            winPMC.SetPriceModValue("Cut Out No Glass", fOverrideValue)
            AddPricingHistory("Cut Out No Glass", fOverrideValue, iUnit, -1, -1, -1, "x", 71487, fPrevModValue, False)
#End Region
#Region " PriceCode =  * 4 "
            fOverrideValue = 0
            fOverrideValue = fOverrideValue + 4
            fPrevModValue = fOverrideValue
            fOverrideValue = fOverrideValue * winPMC.GetPriceModValue("Glass Moulding")
            winPMC.SetPriceModValue("Glass Moulding", fOverrideValue)
            AddPricingHistory("Glass Moulding", fOverrideValue, iUnit, -1, -1, -1, "x", 74785, fPrevModValue, False)
#End Region
#Region " PriceCode =  * 4 "
            fOverrideValue = 0
            fOverrideValue = fOverrideValue + 4
            fPrevModValue = fOverrideValue
            fOverrideValue = fOverrideValue * winPMC.GetPriceModValue("Contour Glass Moulding")
            winPMC.SetPriceModValue("Contour Glass Moulding", fOverrideValue)
            AddPricingHistory("Contour Glass Moulding", fOverrideValue, iUnit, -1, -1, -1, "x", 74799, fPrevModValue, False)
#End Region
#Region " PriceCode =  * 4 "
            fOverrideValue = 0
            fOverrideValue = fOverrideValue + 4
            fPrevModValue = fOverrideValue
            fOverrideValue = fOverrideValue * winPMC.GetPriceModValue("Contemporary Glass Moulding")
            winPMC.SetPriceModValue("Contemporary Glass Moulding", fOverrideValue)
            AddPricingHistory("Contemporary Glass Moulding", fOverrideValue, iUnit, -1, -1, -1, "x", 76728, fPrevModValue, False)
#End Region
#Region " PriceCode =  * 4 "
            fOverrideValue = 0
            fOverrideValue = fOverrideValue + 4
            fPrevModValue = fOverrideValue
            fOverrideValue = fOverrideValue * winPMC.GetPriceModValue("Contemporary Aluminum Moulding")
            winPMC.SetPriceModValue("Contemporary Aluminum Moulding", fOverrideValue)
            AddPricingHistory("Contemporary Aluminum Moulding", fOverrideValue, iUnit, -1, -1, -1, "x", 87020, fPrevModValue, False)
#End Region
#Region " PriceCode =  * 4 "
            fOverrideValue = 0
            fOverrideValue = fOverrideValue + 4
            fPrevModValue = fOverrideValue
            fOverrideValue = fOverrideValue * winPMC.GetPriceModValue("Aluminum Glass Moulding")
            winPMC.SetPriceModValue("Aluminum Glass Moulding", fOverrideValue)
            AddPricingHistory("Aluminum Glass Moulding", fOverrideValue, iUnit, -1, -1, -1, "x", 74792, fPrevModValue, False)
#End Region
#Region " PriceCode =  * 4 "
            fOverrideValue = 0
            fOverrideValue = fOverrideValue + 4
            fPrevModValue = fOverrideValue
            ' "Lite Price" is the last modifier this method changes. For example, 25 becomes 100
            ' and is logged with operand 4.
            fOverrideValue = fOverrideValue * winPMC.GetPriceModValue("Lite Price")
            winPMC.SetPriceModValue("Lite Price", fOverrideValue)
            AddPricingHistory("Lite Price", fOverrideValue, iUnit, -1, -1, -1, "x", 74765, fPrevModValue, False)
#End Region
        End If
    End Sub

#End Region
#End Region

#End Region

End Class
