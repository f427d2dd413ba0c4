' Computes per-unit hardware and door-option price modifiers for pricing book 8 and writes each
' one into the pricing containers, recording every change through AddPricingHistory. A first pass
' walks every unit in m_Common.Windows and pairs it by index with its WindowInfo, grille info and
' unit price container. It then applies a fixed sequence of rules: each rule tests question
' answers or the product type, then sets a value, multiplies the current value, or adds to it.
' Order matters because the multiply and add rules read what earlier rules stored under the same
' key. One common modifier is then set from the first unit, and a second pass over the units
' prices pull bars.
Option Strict Off
Option Explicit On

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing


    ''' <summary>
    ''' Expects lWinInfos, lGaInfos and m_lUnitPriceMods to be indexed in step with
    ''' m_Common.Windows, so each needs at least m_Common.Windows.Count entries. lWsInfos is
    ''' searched by position up to the count of m_lWindowsetPriceMods. Every rule writes by name
    ''' into a PriceModContainer, so a key set by a later rule replaces an earlier value unless the
    ''' later rule reads the current value first.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB8_S3(ByVal wrapProps As GeneratedScript_Pricing.WrapInfo_PB8, ByVal lWsInfos() As GeneratedScript_Pricing.WindowSetInfo_PB8, ByVal lWinInfos() As GeneratedScript_Pricing.WindowInfo_PB8, ByVal lGaInfos() As GeneratedScript_Pricing.GrilleAppInfo_PB8, ByVal lGlassInfos()() As GeneratedScript_Pricing.GlassInfo_PB8)
        ' Flag reused by every rule. Each rule recomputes it from scratch, except the fallback
        ' chains, which only retry while it is still False.
        Dim bDoAct As Boolean
        ' Name of the pricing table passed to DataAccess.LookupPricingAttr.
        Dim sKey As String = ""
        ' Secondary lookup key; left empty for every rule except the pull bar rule, which passes
        ' the bar length answer.
        Dim sFormatKey As String = ""
        ' Answer text used as the row key for the table lookup.
        Dim sRawKey As String = ""
        ' Working amount for the current rule, held in Single precision. Each rule resets it to 0
        ' before building its value.
        Dim dVal As Single
        ' Operand of the current step as passed to AddPricingHistory. For "=" rules it equals the
        ' stored value, and for "x" rules it is the multiplier, e.g. 2 for a doubling. For "+"
        ' rules it is the amount being added, captured before the container's current value is
        ' combined in.
        Dim dFormerAmt As Single
        ' Grille info for the current unit, kept in step with wi by the same index.
        Dim wg As GeneratedScript_Pricing.GrilleAppInfo_PB8
        Dim mod_w As Integer
        ' Per-unit container for the current unit; all unit rules in the loops read and write only
        ' this container.
        Dim pmc As NonCS_Pricing.PriceModContainer
        Dim wi As GeneratedScript_Pricing.WindowInfo_PB8
        ' Starts as Nothing and is replaced only when a window set containing the unit is found.
        ' For a unit in no set, it keeps the match found for an earlier unit.
        Dim wsi As GeneratedScript_Pricing.WindowSetInfo_PB8 = Nothing
        Dim mod_wsw As Integer = 0
        '[WARNING] UNSUPPORTED [PricingModDef Elements]: 74591 --> 74602

        For mod_w = 0 To m_Common.Windows.Count - 1

            ' Unit containers, window infos and grille infos share the unit index mod_w; a shorter
            ' collection raises an out-of-range exception here.
            pmc = m_lUnitPriceMods(mod_w)
            wi = lWinInfos(mod_w)
            wg = lGaInfos(mod_w)

            ' Linear search for the first window set whose Windows collection contains this unit's
            ' oWindow. Exit For keeps the first match when a window appears in more than one set.
            For mod_wsw = 0 To m_lWindowsetPriceMods.Count - 1
                If lWsInfos(mod_wsw).windowSet.Windows.Contains(wi.oWindow) Then
                    wsi = lWsInfos(mod_wsw)
                    Exit For
                End If
            Next


            '''''''''''''''''''''''''''''''''''''''''''''''' 

            'PRICING BOOK 8 PRODUCT BOOK SPECIFIC PRICING 
            ' PMC PRICING REVISIONS - JULY 2005

            '-----------------------------------------------------------------------------------------
            '   PMC#11:  Non-Stock Slab Upcharge	
            '-----------------------------------------------------------------------------------------

            'Non stock slab upcharge.  Only for Steel door
            'Group 2  Table t_PricingAttr_367	
            'Catstyl 20 

            bDoAct = (wi.iPType <> ProductTypes.eDoor AndAlso _
                wi.QV32_DoorPanel_SteelSlabStyleAnswer = "Unanswered") _
                OrElse _
                (wi.iPType = ProductTypes.eDoor AndAlso _
                wi.QV33_SidelitePanel_SteelSideliteStyleAnswer = "Unanswered")
            ' Either branch forces the slab upcharge to 0: a non-door unit with an unanswered slab
            ' style, or a door with an unanswered sidelite style. The value is set, not added, so
            ' any value already stored under this key in the container is replaced.
            If bDoAct Then

                dVal = 0.0
                dFormerAmt = dVal
                pmc.SetPriceModValue("Non-Stock Slab Upcharge", dVal)
                AddPricingHistory("Non-Stock Slab Upcharge", dVal, mod_w, -1, -1, -1, "=", 71261, dFormerAmt, False)

            End If 'Hard set @ 0



            '-----------------------------------------------------------------------------------------
            '   PMC#12:  Door edge cap 
            '-----------------------------------------------------------------------------------------
            'As part of Edge Cap and 18" lock block (added to 12) the following changes have been added:
            'Default per unit	ADD $80
            'Leftfixed/fixedright per unit	MULT by 2
            'Catstyl #21

            bDoAct = wi.QV34_DoorPanel_EdgeCapand18lockblockAnswer = "Edge Cap and 18"" lock block" 'This is the Slab option.
            ' Sets Edge Cap to a flat 80 whenever the edge cap and 18-inch lock block answer is
            ' chosen. The doubled quote inside the literal is the escaped inch mark, so the stored
            ' answer text holds a single double-quote character there.
            If bDoAct Then

                '---Per PMC #12 w/ q1239-q1253--------------
                dVal = 0.0

                dVal += 80

                dFormerAmt = dVal
                pmc.SetPriceModValue("Edge Cap", dVal)
                AddPricingHistory("Edge Cap", dVal, mod_w, -1, -1, -1, "=", 71475, dFormerAmt, False)

            End If 'q34  "Edge Cap and 18 lock block"

            'Leftfixed/fixedright per unit	MULT by 2
            bDoAct = (wi.QV13_UnitType_OperationVentingAnswer = "Left / Fixed / Right" Or _
                wi.QV13_UnitType_OperationVentingAnswer = "Left / Fixed / Fixed / Right") _
                AndAlso wi.QV34_DoorPanel_EdgeCapand18lockblockAnswer = "Edge Cap and 18"" lock block"
            ' Repeats the edge cap test and runs after the flat 80 above, so it only ever doubles
            ' a value just set: with a Left / Fixed / Right or Left / Fixed / Fixed / Right
            ' venting answer, 80 becomes 160. The two venting tests are joined with Or inside
            ' parentheses, so both comparisons are evaluated, but the result is the same as
            ' OrElse.
            If bDoAct Then

                dVal = 0.0
                dVal += 2

                dFormerAmt = dVal
                ' Multiplier first, then the stored Edge Cap value, e.g. 2 × 80 = 160.
                dVal = dVal * pmc.GetPriceModValue("Edge Cap")
                pmc.SetPriceModValue("Edge Cap", dVal)
                AddPricingHistory("Edge Cap", dVal, mod_w, -1, -1, -1, "x", 71476, dFormerAmt, False)

            End If 'q34  "Edge Cap and 18 lock block"

            '-----------------------------------------------------------------------------------------
            '   PMC#14: Multipoint Hardware	
            '-----------------------------------------------------------------------------------------
            'The hardware type is found at q36.  The multipoint hardware price is looked up in
            'table t_PricingAttr_37 from the multipoint handle type at q37.
            '★BookV8.Book8 506★ 
            '★BookV8.Book8 508★ 	
            '“Multipoint Hardware Price”    
            'MP Active / Dummy Handleset has two lines in table t_PricingAttr_37
            'A.  “Multipoint Hardware Price”	
            'B.  “Dummy MP Hardware Price”	

            bDoAct = wi.QV36_Hardware_HardwareTypeAnswer = "No Lock Bore"
            ' For No Lock Bore, the multipoint price is still looked up, then multiplied by 0. The
            ' stored and recorded value is therefore 0 whatever the table returns.
            If bDoAct Then

                sRawKey = wi.QV37_Hardware_MultiPointHandleTypeAnswer
                sFormatKey = String.Empty

                sKey = "Multipoint Hardware"
                ' Looks up the amount in the Multipoint Hardware table, keyed by the handle type
                ' answer, for the current price book m_iPriceBookID.
                dVal = DataAccess.LookupPricingAttr(sKey, "0", sRawKey, sFormatKey, m_iPriceBookID)
                dVal *= 0
                dFormerAmt = dVal
                pmc.SetPriceModValue("Multipoint Hardware Price", dVal)
                AddPricingHistory("Multipoint Hardware Price", dVal, mod_w, -1, -1, -1, "=", 71202, dFormerAmt, False)

            End If

            '---Used when the multipoint hardware is to be prepped-----------
            bDoAct = wi.QV36_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed (Active Only)" _
                OrElse wi.QV36_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed" _
                OrElse wi.QV36_Hardware_HardwareTypeAnswer = "MP Active / Dummy Handleset Semi-Active"

            ' The three installed or prepped multipoint answers take the table price for the
            ' chosen handle type and replace any earlier value under Multipoint Hardware Price.
            ' The No Lock Bore rule above tests the same answer field, so it cannot fire together
            ' with this one.
            If bDoAct Then
                sRawKey = wi.QV37_Hardware_MultiPointHandleTypeAnswer
                sFormatKey = String.Empty

                sKey = "Multipoint Hardware"
                dVal = DataAccess.LookupPricingAttr(sKey, "0", sRawKey, sFormatKey, m_iPriceBookID)
                dFormerAmt = dVal
                pmc.SetPriceModValue("Multipoint Hardware Price", dVal)
                AddPricingHistory("Multipoint Hardware Price", dVal, mod_w, -1, -1, -1, "=", 71203, dFormerAmt, False)

            End If
            ' - - - - - - - - - - - - - - -
            'MP Active / Dummy handleset semi-active adds the dummy multipoint hardware
            'to the multipoint hardware price.
            bDoAct = wi.QV36_Hardware_HardwareTypeAnswer = "MP Active / Dummy Handleset Semi-Active"
            ' The base lookup above also fires for this answer and runs first, so the key ends at
            ' base plus dummy. With a multipoint price of 200 and a dummy price of 120, the key
            ' ends at 320, while the history records 120 as the added amount.
            If bDoAct Then
                sRawKey = wi.QV37_Hardware_MultiPointHandleTypeAnswer
                sFormatKey = String.Empty

                sKey = "Dummy MP Hardware"
                dVal = DataAccess.LookupPricingAttr(sKey, "0", sRawKey, sFormatKey, m_iPriceBookID)
                dFormerAmt = dVal
                dVal = dVal + pmc.GetPriceModValue("Multipoint Hardware Price")
                pmc.SetPriceModValue("Multipoint Hardware Price", dVal)
                AddPricingHistory("Multipoint Hardware Price", dVal, mod_w, -1, -1, -1, "+", 71204, dFormerAmt, False)
            End If
            '-----------------------------------------------------------------------------------------
            '   PMC#15:  Hinges 	
            '-----------------------------------------------------------------------------------------
            'Product Catstyl 20 Library Id 1045
            'Group 2  Table t_PricingAttr_122	

            'Catstyl 21 Library ID 1344
            'Group 3  Table t_PricingAttr_122 (Same)	

            '★BookV8.Book8 516, 519, 520★				

            bDoAct = wi.iPType <> ProductTypes.eWindow AndAlso Not (Not String.IsNullOrEmpty(wi.sPType) AndAlso wi.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
            ' Starts from units that are not eWindow and whose sPType does not contain "Sliding"
            ' in any letter case; an empty or Nothing sPType counts as not sliding. The answer
            ' filters then drop None, Unanswered and the two spring loaded answers, which are
            ' priced under PMC#16 instead. A stainless ball-bearing answer passes both this filter
            ' and PMC#16, so it is looked up under both Hinge Price and Spring Or Stainless Hinge
            ' Price.
            bDoAct = bDoAct AndAlso wi.QV38_Hardware_HingeTypeAnswer <> "None" 'Except sliding window only
            bDoAct = bDoAct AndAlso wi.QV38_Hardware_HingeTypeAnswer <> "Unanswered"
            bDoAct = bDoAct AndAlso wi.QV38_Hardware_HingeTypeAnswer <> "Brass Spring Loaded" 'legacy support questions
            bDoAct = bDoAct AndAlso wi.QV38_Hardware_HingeTypeAnswer <> "Silver Spring Loaded" 'legacy support questions

            ' Table lookup in Hinges, keyed by the hinge type answer.
            If bDoAct Then
                sRawKey = wi.QV38_Hardware_HingeTypeAnswer
                sFormatKey = String.Empty

                sKey = "Hinges"
                dVal = DataAccess.LookupPricingAttr(sKey, "0", sRawKey, sFormatKey, m_iPriceBookID)
                dFormerAmt = dVal
                pmc.SetPriceModValue("Hinge Price", dVal) '"Hinge Price"	
                AddPricingHistory("Hinge Price", dVal, mod_w, -1, -1, -1, "=", 71306, dFormerAmt, False)
            End If

            ' Product-type multipliers for Hinge Price: the three fractional window types double
            ' it, eTripleSlider triples it and eSheetProduct quadruples it. Each type test is
            ' exclusive, so at most one multiplier applies per unit. It multiplies whatever Hinge
            ' Price the container holds at this point, even when the lookup above did not run.
            bDoAct = wi.iPType = ProductTypes.eOneAndThreeQuarterWindow _
                OrElse wi.iPType = ProductTypes.eOneAndOneQuarterWindow _
                OrElse wi.iPType = ProductTypes.eOneAndOneHalfWindow

            If bDoAct Then
                dVal = 0.0
                dVal += 2 'Plus Sign Used for a temp value of dVal (i.e. , Price multiples)
                dFormerAmt = dVal
                dVal = dVal * pmc.GetPriceModValue("Hinge Price")
                pmc.SetPriceModValue("Hinge Price", dVal)
                AddPricingHistory("Hinge Price", dVal, mod_w, -1, -1, -1, "x", 71307, dFormerAmt, False)

            End If 'Bi-Part Price Unit

            'Trip Slide Price Unit
            bDoAct = wi.iPType = ProductTypes.eTripleSlider
            ' Triples the stored hinge price, e.g. a looked-up 40 on a triple slider ends at 120.
            If bDoAct Then
                dVal = 0.0
                dVal += 3 'Plus Sign Used for a temp value of dVal (i.e. , Price multiples)
                dFormerAmt = dVal
                dVal = dVal * pmc.GetPriceModValue("Hinge Price")
                pmc.SetPriceModValue("Hinge Price", dVal)
                AddPricingHistory("Hinge Price", dVal, mod_w, -1, -1, -1, "x", 71308, dFormerAmt, False)
            End If 'Trip Slide Price Unit

            ' Quadruples the stored hinge price, e.g. 40 becomes 160.
            bDoAct = wi.iPType = ProductTypes.eSheetProduct
            If bDoAct Then
                dVal = 0.0
                dVal += 4
                dFormerAmt = dVal
                dVal = dVal * pmc.GetPriceModValue("Hinge Price")
                pmc.SetPriceModValue("Hinge Price", dVal)
                AddPricingHistory("Hinge Price", dVal, mod_w, -1, -1, -1, "x", 71309, dFormerAmt, False)
            End If 'Bay & Bow Frame Sections

            '-----------------------------------------------------------------------------------------
            '   PMC#16:  Spring or stainless Hinges 
            '-----------------------------------------------------------------------------------------
            bDoAct = wi.QV38_Hardware_HingeTypeAnswer = "Stainless Steel ball-bearing (US32D)" OrElse wi.QV38_Hardware_HingeTypeAnswer = "Brass Spring Loaded" OrElse wi.QV38_Hardware_HingeTypeAnswer = "Silver Spring Loaded" 'q38
            ' Prices stainless and both spring loaded answers from the same Hinges table but
            ' stores them under a separate key. The spring loaded answers excluded from Hinge
            ' Price above are therefore still charged here.
            If bDoAct Then
                sRawKey = wi.QV38_Hardware_HingeTypeAnswer
                sFormatKey = String.Empty

                sKey = "Hinges"
                dVal = DataAccess.LookupPricingAttr(sKey, "0", sRawKey, sFormatKey, m_iPriceBookID)
                dFormerAmt = dVal

                pmc.SetPriceModValue("Spring Or Stainless Hinge Price", dVal)
                AddPricingHistory("Spring Or Stainless Hinge Price", dVal, mod_w, -1, -1, -1, "=", 71310, dFormerAmt, False)
            End If 'q38

            ' Same product-type multipliers as for Hinge Price, applied to the spring or stainless
            ' key: ×2 for the three fractional window types, ×3 for eTripleSlider and ×4 for
            ' eSheetProduct.
            bDoAct = wi.iPType = ProductTypes.eOneAndThreeQuarterWindow _
                OrElse wi.iPType = ProductTypes.eOneAndOneQuarterWindow _
                OrElse wi.iPType = ProductTypes.eOneAndOneHalfWindow
            'Bi-part Slide	
            If bDoAct Then
                dVal = 0.0
                dVal += 2
                dFormerAmt = dVal
                dVal = dVal * pmc.GetPriceModValue("Spring Or Stainless Hinge Price")
                pmc.SetPriceModValue("Spring Or Stainless Hinge Price", dVal)
                AddPricingHistory("Spring Or Stainless Hinge Price", dVal, mod_w, -1, -1, -1, "x", 71311, dFormerAmt, False)
            End If

            bDoAct = wi.iPType = ProductTypes.eTripleSlider
            'trip slide	
            If bDoAct Then
                dVal = 0.0
                dVal += 3
                dFormerAmt = dVal
                dVal = dVal * pmc.GetPriceModValue("Spring Or Stainless Hinge Price")
                pmc.SetPriceModValue("Spring Or Stainless Hinge Price", dVal)
                AddPricingHistory("Spring Or Stainless Hinge Price", dVal, mod_w, -1, -1, -1, "x", 71312, dFormerAmt, False)
            End If

            bDoAct = wi.iPType = ProductTypes.eSheetProduct
            'bay and bow	
            If bDoAct Then

                dVal = 0.0
                dVal += 4
                dFormerAmt = dVal
                dVal = dVal * pmc.GetPriceModValue("Spring Or Stainless Hinge Price")
                pmc.SetPriceModValue("Spring Or Stainless Hinge Price", dVal)
                AddPricingHistory("Spring Or Stainless Hinge Price", dVal, mod_w, -1, -1, -1, "x", 71313, dFormerAmt, False)
            End If

            'Special order commodity door with stainless hinges resets the hinge upcharge.
            bDoAct = wi.QV39_UnitType_CommodityDoorAnswer = "Special Order" _
                AndAlso _
                IsVisible(wi.Q39_UnitType_CommodityDoor)

            ' The rule also requires IsVisible to be True for both the commodity door question and
            ' the hinge type question, not just matching answers.
            bDoAct = bDoAct AndAlso wi.QV38_Hardware_HingeTypeAnswer = "Stainless Steel ball-bearing (US32D)" _
                AndAlso _
                IsVisible(wi.Q38_Hardware_HingeType)

            ' Runs after the multipliers and sets rather than multiplies. For a special order
            ' commodity door with stainless hinges, the spring or stainless price therefore ends
            ' at 0, whatever the lookup and multipliers produced.
            If bDoAct Then

                dVal = 0.0

                dFormerAmt = dVal
                pmc.SetPriceModValue("Spring Or Stainless Hinge Price", dVal)
                AddPricingHistory("Spring Or Stainless Hinge Price", dVal, mod_w, -1, -1, -1, "=", 72259, dFormerAmt, False)
            End If 'q39

            '-----------------------------------------------------------------------------------------
            '   PMC#17:  Finials 	
            '-----------------------------------------------------------------------------------------
            bDoAct = wi.iPType <> ProductTypes.eWindow
            ' Finials apply only to units other than eWindow whose finial answer is neither
            ' Unanswered nor None.
            bDoAct = bDoAct AndAlso wi.QV40_Hardware_FinialTypeBallBearingHingesOnlyAnswer <> "Unanswered"
            bDoAct = bDoAct AndAlso wi.QV40_Hardware_FinialTypeBallBearingHingesOnlyAnswer <> "None" 'Per Pmc#18
            If bDoAct Then
                ' The finial table is keyed by the hinge type answer from QV38, not by the finial
                ' answer tested above, so the amount follows the chosen hinge.
                sRawKey = wi.QV38_Hardware_HingeTypeAnswer
                sFormatKey = String.Empty

                sKey = "Finials"
                dVal = DataAccess.LookupPricingAttr(sKey, "0", sRawKey, sFormatKey, m_iPriceBookID)
                dFormerAmt = dVal
                pmc.SetPriceModValue("Finial Price", dVal)
                AddPricingHistory("Finial Price", dVal, mod_w, -1, -1, -1, "=", 71314, dFormerAmt, False)
            End If 'Q40 since it is dependent on PMC #15 and 16 tables

            'Bi-part Slide
            bDoAct = wi.iPType = ProductTypes.eOneAndThreeQuarterWindow _
                OrElse wi.iPType = ProductTypes.eOneAndOneQuarterWindow _
                OrElse wi.iPType = ProductTypes.eOneAndOneHalfWindow
            ' Finial Price gets the same product-type multipliers as the hinge keys, e.g. a finial
            ' price of 25 becomes 50 here, or 100 on eSheetProduct.
            If bDoAct Then
                dVal = 0.0
                dVal += 2
                dFormerAmt = dVal
                dVal = dVal * pmc.GetPriceModValue("Finial Price")
                pmc.SetPriceModValue("Finial Price", dVal)
                AddPricingHistory("Finial Price", dVal, mod_w, -1, -1, -1, "x", 71315, dFormerAmt, False)
            End If

            'Trip Slide Price Unit
            bDoAct = wi.iPType = ProductTypes.eTripleSlider
            If bDoAct Then
                dVal = 0.0
                dVal += 3
                dFormerAmt = dVal
                dVal = dVal * pmc.GetPriceModValue("Finial Price")
                pmc.SetPriceModValue("Finial Price", dVal)
                AddPricingHistory("Finial Price", dVal, mod_w, -1, -1, -1, "x", 71316, dFormerAmt, False)

            End If

            'Bay & Bow Price Unit			
            bDoAct = wi.iPType = ProductTypes.eSheetProduct
            If bDoAct Then
                dVal = 0.0
                dVal += 4
                dFormerAmt = dVal
                dVal = dVal * pmc.GetPriceModValue("Finial Price")
                pmc.SetPriceModValue("Finial Price", dVal)
                AddPricingHistory("Finial Price", dVal, mod_w, -1, -1, -1, "x", 71317, dFormerAmt, False)

            End If

            '-----------------------------------------------------------------------------------------
            '   PMC#18:   No hinges at sideline
            '-----------------------------------------------------------------------------------------
            bDoAct = wi.iPType = ProductTypes.eDoor _
                AndAlso wi.QV41_Hardware_HingesonSideliteAnswer = "No Hinges"

            ' AndAlso binds tighter than OrElse, so this clause reads as door AndAlso Unanswered.
            ' For doors with No Hinges or an unanswered hinges-on-sidelite answer, Finial Price is
            ' forced to 0 after the multipliers, overriding everything above.
            bDoAct = bDoAct OrElse _
                wi.iPType = ProductTypes.eDoor _
                AndAlso wi.QV41_Hardware_HingesonSideliteAnswer = "Unanswered"

            If bDoAct Then

                dVal = 0.0

                dFormerAmt = dVal
                pmc.SetPriceModValue("Finial Price", dVal)
                AddPricingHistory("Finial Price", dVal, mod_w, -1, -1, -1, "=", 71318, dFormerAmt, False)

            End If 'q41

            '-----------------------------------------------------------------------------------------
            '   PMC#19:   Keyed alike 2 and 4
            '-----------------------------------------------------------------------------------------

            '★BookV8.Book8 525★ 
            bDoAct = wi.QV36_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed" _
                AndAlso wi.QV42_Hardware_KeyedAlikeAnswer = "Keyed Alike"
            ' Keyed Alike Price is a flat 76 for each of the three multipoint hardware answers
            ' when Keyed Alike is chosen. All three blocks test the same answer field, so at most
            ' one fires per unit.
            If bDoAct Then
                dVal = 0.0
                dVal = dVal + 76
                dFormerAmt = dVal
                pmc.SetPriceModValue("Keyed Alike Price", dVal)
                AddPricingHistory("Keyed Alike Price", dVal, mod_w, -1, -1, -1, "=", 71205, dFormerAmt, False)

            End If 'end q36

            bDoAct = wi.QV36_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed (Active Only)" _
                AndAlso wi.QV42_Hardware_KeyedAlikeAnswer = "Keyed Alike"
            If bDoAct Then
                dVal = 0.0
                dVal += 76
                dFormerAmt = dVal
                pmc.SetPriceModValue("Keyed Alike Price", dVal)
                AddPricingHistory("Keyed Alike Price", dVal, mod_w, -1, -1, -1, "=", 71206, dFormerAmt, False)

            End If 'end q36 and q42. 

            bDoAct = wi.QV36_Hardware_HardwareTypeAnswer = "MP Active / Dummy Handleset Semi-Active" _
                AndAlso wi.QV42_Hardware_KeyedAlikeAnswer = "Keyed Alike"
            If bDoAct Then
                dVal = 0.0
                dVal += 76
                dFormerAmt = dVal
                pmc.SetPriceModValue("Keyed Alike Price", dVal)
                AddPricingHistory("Keyed Alike Price", dVal, mod_w, -1, -1, -1, "=", 71207, dFormerAmt, False)

            End If 'end q36
            '-----------------------------------------------------------------------------------------
            '   PMC#20:   Prep frame to receive strikes for humidifiers 
            '-----------------------------------------------------------------------------------------
            'PMC #20 
            bDoAct = wi.iPType <> ProductTypes.eDoor _
                AndAlso wi.QV43_Hardware_PrepWoodFrameforSecurityPlateAnswer = "Yes" 'yes

            ' Strike Prep is 72 for Yes and 148 for Strike and plate, on units other than eDoor.
            ' Both blocks test one answer field, so only one value is ever set.
            If bDoAct Then
                dVal = 0.0
                dVal = dVal + 72
                dFormerAmt = dVal
                pmc.SetPriceModValue("Strike Prep", dVal)
                AddPricingHistory("Strike Prep", dVal, mod_w, -1, -1, -1, "=", 71208, dFormerAmt, False)
            End If
            'PMC #20 
            bDoAct = wi.iPType <> ProductTypes.eDoor _
                AndAlso wi.QV43_Hardware_PrepWoodFrameforSecurityPlateAnswer = "Strike and plate" 'Strike and Plate

            If bDoAct Then
                dVal = 0.0
                dVal = dVal + 148
                dFormerAmt = dVal
                pmc.SetPriceModValue("Strike Prep", dVal)
                AddPricingHistory("Strike Prep", dVal, mod_w, -1, -1, -1, "=", 71209, dFormerAmt, False)
            End If
            '-----------------------------------------------------------------------------------------
            '   PMC#21:   Door Knocker 
            '-----------------------------------------------------------------------------------------
            bDoAct = wi.iPType <> ProductTypes.eWindow
            bDoAct = bDoAct AndAlso wi.iPType <> ProductTypes.eDoor
            ' Door knocker lookup for units that are neither eWindow nor eDoor, keyed by the
            ' knocker answer. It runs whatever the answer is, so the table result for that answer
            ' is always stored.
            If bDoAct Then
                sRawKey = wi.QV44_Hardware_DoorKnockerAnswer
                sFormatKey = String.Empty

                sKey = "Door Knocker"
                dVal = DataAccess.LookupPricingAttr(sKey, "0", sRawKey, sFormatKey, m_iPriceBookID)
                dFormerAmt = dVal
                pmc.SetPriceModValue("Door Knocker Price", dVal)
                AddPricingHistory("Door Knocker Price", dVal, mod_w, -1, -1, -1, "=", 71210, dFormerAmt, False)
            End If 'pmc 21

            bDoAct = wi.iPType <> ProductTypes.eWindow
            bDoAct = bDoAct AndAlso wi.iPType <> ProductTypes.eDoor

            ' Two knockers on both panels double the looked-up price, e.g. 60 becomes 120, but
            ' only when the quantity question is visible.
            bDoAct = bDoAct AndAlso wi.QV45_Hardware_DoorKnockerQuantityAnswer = "2 (Both Panels)" _
                AndAlso IsVisible(wi.Q45_Hardware_DoorKnockerQuantity)
            If bDoAct Then
                dVal = 0.0
                dVal += 2
                dFormerAmt = dVal

                dVal = dVal * pmc.GetPriceModValue("Door Knocker Price")
                pmc.SetPriceModValue("Door Knocker Price", dVal)
                AddPricingHistory("Door Knocker Price", dVal, mod_w, -1, -1, -1, "x", 71211, dFormerAmt, False)
            End If 'q45  pmc 21

            '-----------------------------------------------------------------------------------------
            '   PMC#22:   Peep Sight
            '-----------------------------------------------------------------------------------------
            'If a custom location is chosen at Q47, the custom cost is added to the peep
            bDoAct = wi.iPType <> ProductTypes.eDoor
            bDoAct = bDoAct AndAlso wi.iPType <> ProductTypes.eWindow
            ' Peep site base price is a table lookup keyed by the peep answer, for units that are
            ' neither eDoor nor eWindow.
            If bDoAct Then
                sRawKey = wi.QV46_Hardware_PeepSiteAnswer
                sFormatKey = String.Empty

                sKey = "Peep Site"
                dVal = DataAccess.LookupPricingAttr(sKey, "0", sRawKey, sFormatKey, m_iPriceBookID)
                dFormerAmt = dVal

                pmc.SetPriceModValue("Peep Site Price", dVal)
                AddPricingHistory("Peep Site Price", dVal, mod_w, -1, -1, -1, "=", 71212, dFormerAmt, False)
            End If 'q46

            bDoAct = wi.iPType <> ProductTypes.eWindow
            bDoAct = bDoAct AndAlso wi.iPType <> ProductTypes.eDoor
            bDoAct = bDoAct AndAlso wi.QV47_Hardware_PeepLocationAnswer = "Custom Location" _
                AndAlso IsVisible(wi.Q47_Hardware_PeepLocation)
            ' A visible custom location adds a flat 87 to the looked-up peep price.
            If bDoAct Then
                dVal = 0.0
                dVal = dVal + 87 'Custom Location, see CAF92
                dFormerAmt = dVal
                dVal = dVal + pmc.GetPriceModValue("Peep Site Price")
                pmc.SetPriceModValue("Peep Site Price", dVal)
                AddPricingHistory("Peep Site Price", dVal, mod_w, -1, -1, -1, "+", 71213, dFormerAmt, False)
            End If 'q47

            bDoAct = wi.iPType <> ProductTypes.eWindow
            bDoAct = bDoAct AndAlso wi.iPType <> ProductTypes.eDoor
            bDoAct = bDoAct AndAlso wi.QV48_Hardware_PeepQuantityAnswer = "2 (Both Panels)" _
                AndAlso IsVisible(wi.Q48_Hardware_PeepQuantity)
            ' The quantity doubling runs after the custom location addition, so the 87 is doubled
            ' too. A lookup of 50 becomes 137, then 274; with the two steps reversed it would be
            ' 187.
            If bDoAct Then
                dVal = 0.0
                dVal = dVal + 2
                dFormerAmt = dVal
                dVal = dVal * pmc.GetPriceModValue("Peep Site Price")
                pmc.SetPriceModValue("Peep Site Price", dVal)
                AddPricingHistory("Peep Site Price", dVal, mod_w, -1, -1, -1, "x", 71214, dFormerAmt, False)
            End If 'q48


            '-----------------------------------------------------------------------------------------
            '   PMC#23:   Mail Slot
            '-----------------------------------------------------------------------------------------


            '★BookV8.Book8 532★ 
            bDoAct = wi.QV49_Hardware_MailSlotAnswer = "Standard Prep for Dr Hahn Slot" _
                    OrElse wi.QV49_Hardware_MailSlotAnswer = "Standard Prep for Weiser Slot" _
                    OrElse wi.QV49_Hardware_MailSlotAnswer = "Standard Prep for Draft Dodger Slot" _
                    OrElse wi.QV49_Hardware_MailSlotAnswer = "Custom Prep"
            ' Any of the four prep answers sets Mail Slot Price to a flat 87. This test has no
            ' product-type filter.
            If bDoAct Then
                dVal = 0.0
                dVal = dVal + 87
                dFormerAmt = dVal

                pmc.SetPriceModValue("Mail Slot Price", dVal)
                AddPricingHistory("Mail Slot Price", dVal, mod_w, -1, -1, -1, "=", 71215, dFormerAmt, False)
            End If 'One 87 price modifier.  If any answers present then 87.00 per door

            bDoAct = wi.iPType <> ProductTypes.eWindow
            bDoAct = bDoAct AndAlso wi.iPType <> ProductTypes.eDoor
            bDoAct = bDoAct AndAlso wi.QV49_Hardware_MailSlotAnswer = "Installed Dr Hahn Mailbox"
            ' The installed mailbox answer sets 1330 on units other than eWindow and eDoor. It is
            ' a different answer from the four above, so the two blocks never both fire.
            If bDoAct Then
                dVal = 0.0
                dVal = dVal + 1330 'CATSTYL(for doors) 20.
                dFormerAmt = dVal

                pmc.SetPriceModValue("Mail Slot Price", dVal)
                AddPricingHistory("Mail Slot Price", dVal, mod_w, -1, -1, -1, "=", 71216, dFormerAmt, False)

            End If

            '-----------------------------------------------------------------------------------------
            '   PMC#24:  Call center height. Sets up for pmc#25 by setting the base.
            '-----------------------------------------------------------------------------------------

            'Pmc 24 sets up Base Call Height
            bDoAct = wi.iPType <> ProductTypes.eDoor _
                AndAlso wi.DV5_CallHeightValue = 82.625F AndAlso _
                    IsVisible(wi.D5_CallHeightFree)
            ' The first path needs the free call height to equal exactly 82.625 while visible.
            ' Each later path is tried only if the earlier ones failed, using the listed call
            ' height answer. Every path needs a visible "Custom Height" bore height.
            bDoAct = bDoAct AndAlso wi.QV52_Hardware_BoreHeightAnswer = "Custom Height" AndAlso _
                                    IsVisible(wi.Q52_Hardware_BoreHeight)

            If Not bDoAct Then
                bDoAct = wi.iPType <> ProductTypes.eDoor _
                AndAlso wi.DV51_CallHeightAnswer = "79""82.625" AndAlso _
                        IsVisible(wi.D51_CallHeight)
                bDoAct = bDoAct AndAlso wi.QV52_Hardware_BoreHeightAnswer = "Custom Height" AndAlso _
                                        IsVisible(wi.Q52_Hardware_BoreHeight)
            End If 'Pmc24

            If Not bDoAct Then
                bDoAct = wi.iPType <> ProductTypes.eDoor _
                AndAlso wi.DV51_CallHeightAnswer = "83""86.625" AndAlso _
                        IsVisible(wi.D51_CallHeight)
                bDoAct = bDoAct AndAlso wi.QV52_Hardware_BoreHeightAnswer = "Custom Height" AndAlso _
                                        IsVisible(wi.Q52_Hardware_BoreHeight)
            End If

            If Not bDoAct Then
                bDoAct = wi.iPType <> ProductTypes.eDoor _
                AndAlso wi.DV51_CallHeightAnswer = "95""98.625" AndAlso _
                        IsVisible(wi.D51_CallHeight)
                bDoAct = bDoAct AndAlso wi.QV52_Hardware_BoreHeightAnswer = "Custom Height" AndAlso _
                                        IsVisible(wi.Q52_Hardware_BoreHeight)
            End If

            ' Adds 289 to the current Custom Boring value rather than setting it, so the custom
            ' dummy handle rule below can add its own 289 on top. A unit matching both rules ends
            ' with 578 plus any amount stored before.
            If bDoAct Then
                dVal = 0.0

                dVal = dVal + 289
                dFormerAmt = dVal
                dVal = dVal + pmc.GetPriceModValue("Custom Boring") 'fixed
                pmc.SetPriceModValue("Custom Boring", dVal)
                AddPricingHistory("Custom Boring", dVal, mod_w, -1, -1, -1, "+", 71217, dFormerAmt, False)
            End If


            '-----------------------------------------------------------------------------------------
            '   PMC#25:  Frame to receive keepers
            '-----------------------------------------------------------------------------------------
            bDoAct = wi.iPType <> ProductTypes.eWindow
            bDoAct = bDoAct AndAlso wi.iPType <> ProductTypes.eDoor
            bDoAct = bDoAct AndAlso wi.QV53_Frame_PrepFrametoreceivekeepersAnswer = "Prep Frame to receive keepers" _
                AndAlso IsVisible(wi.Q53_Frame_PrepFrametoreceivekeepers)
            ' Flat 72 when the visible keepers answer is chosen, on units other than eWindow and
            ' eDoor.
            If bDoAct Then
                dVal = 0.0
                dVal = dVal + 72
                dFormerAmt = dVal

                pmc.SetPriceModValue("Frame prepared to receive keepers charge", dVal)
                AddPricingHistory("Frame prepared to receive keepers charge", dVal, mod_w, -1, -1, -1, "=", 71218, dFormerAmt, False)
            End If 'q53 included in pmc #25

            '-----------------------------------------------------------------------------------------
            '   PMC#26:  Latch with plate panel
            '-----------------------------------------------------------------------------------------
            '★BookV8.Book8 541★ 
            bDoAct = wi.iPType <> ProductTypes.eWindow
            bDoAct = bDoAct AndAlso wi.iPType <> ProductTypes.eDoor
            bDoAct = bDoAct AndAlso wi.QV54_Hardware_PrepSlabforLatchPlateAnswer = "Yes" _
                AndAlso IsVisible(wi.Q54_Hardware_PrepSlabforLatchPlate)
            ' Flat 34 latch plate prep on the same product types when the visible answer is Yes.
            If bDoAct Then

                dVal = 0.0
                dVal += 34
                dFormerAmt = dVal

                pmc.SetPriceModValue("Latch with plate preparation charge", dVal)
                AddPricingHistory("Latch with plate preparation charge", dVal, mod_w, -1, -1, -1, "=", 71219, dFormerAmt, False)

            End If 'q54
            ''BK8
            bDoAct = wi.QV13_UnitType_OperationVentingAnswer = "Left / Fixed / Right" _
                           OrElse wi.QV13_UnitType_OperationVentingAnswer = "Left / Fixed / Fixed / Right"

            '2 Sliding Doors - Two latch preps - left and right
            If bDoAct Then
                ' The doubling for the two multi-panel venting answers has no product-type or
                ' latch test of its own. It multiplies whatever the latch charge holds, e.g. 34
                ' becomes 68.
                dVal = 0.0
                dVal += 2
                dFormerAmt = dVal
                dVal = dVal * pmc.GetPriceModValue("Latch with plate preparation charge")
                pmc.SetPriceModValue("Latch with plate preparation charge", dVal)
                AddPricingHistory("Latch with plate preparation charge", dVal, mod_w, -1, -1, -1, "x", 71220, dFormerAmt, False)
            End If
            ''BK8

            '-----------------------------------------------------------------------------------------
            '   PMC#27:  custom dummy handle
            '-----------------------------------------------------------------------------------------
            bDoAct = wi.QV55_Hardware_CustomDummyHandleAnswer = "Custom Dummy Handle" _
                AndAlso IsVisible(wi.Q55_Hardware_CustomDummyHandle)

            ' A visible custom dummy handle adds 289 to Custom Boring, accumulating with the call
            ' height rule above.
            If bDoAct Then
                dVal = 0.0
                '————————————---CatStyl #20------------------------
                dVal = dVal + 289
                dFormerAmt = dVal
                dVal = dVal + pmc.GetPriceModValue("Custom Boring") 'fixed
                pmc.SetPriceModValue("Custom Boring", dVal)
                AddPricingHistory("Custom Boring", dVal, mod_w, -1, -1, -1, "+", 71221, dFormerAmt, False)

            End If 'Q55

            '-----------------------------------------------------------------------------------------
            '   PMC#28:  Deadbolt Boring --- Main Dead Bolt	
            '-----------------------------------------------------------------------------------------

            bDoAct = wi.iPType <> ProductTypes.eWindow
            bDoAct = bDoAct AndAlso wi.iPType <> ProductTypes.eDoor

            ' The main deadbolt rule is a chain of exact-match tests on the bore requirements
            ' answer, each retried only while bDoAct is still False. The chain fires if the answer
            ' equals any listed text on units other than eWindow and eDoor. Hyphen and dash
            ' variants in the literals are distinct answers and must match the stored text
            ' character for character.
            bDoAct = bDoAct AndAlso _
                  wi.QV50_Hardware_BoreRequirementsAnswer = "Dead Bolt - 1 1/2"" - 3 3/4"" CC"

            If Not bDoAct Then
                bDoAct = wi.iPType <> ProductTypes.eWindow
                bDoAct = bDoAct AndAlso wi.iPType <> ProductTypes.eDoor

                bDoAct = bDoAct AndAlso _
                      wi.QV50_Hardware_BoreRequirementsAnswer = "Dead bolt – 1 1/2"" diam – 4"" CC"
            End If

            If Not bDoAct Then
                bDoAct = wi.iPType <> ProductTypes.eWindow
                bDoAct = bDoAct AndAlso wi.iPType <> ProductTypes.eDoor

                bDoAct = bDoAct AndAlso _
                      wi.QV50_Hardware_BoreRequirementsAnswer = "Dead Bolt - 1 1/2"" - 5 1/2"" CC"
            End If

            If Not bDoAct Then
                bDoAct = wi.iPType <> ProductTypes.eDoor
                bDoAct = bDoAct AndAlso wi.iPType <> ProductTypes.eWindow

                bDoAct = bDoAct AndAlso _
                      wi.QV50_Hardware_BoreRequirementsAnswer = "Dead bolt – 1 1/2"" diam – 6"" CC"
            End If

            If Not bDoAct Then
                bDoAct = wi.iPType <> ProductTypes.eDoor
                bDoAct = bDoAct AndAlso wi.iPType <> ProductTypes.eWindow

                bDoAct = bDoAct AndAlso _
                      wi.QV50_Hardware_BoreRequirementsAnswer = "Dead bolt – 1 1/2"" diam – 6 1/4"" CC"
            End If

            If Not bDoAct Then
                bDoAct = wi.iPType <> ProductTypes.eDoor
                bDoAct = bDoAct AndAlso wi.iPType <> ProductTypes.eWindow

                bDoAct = bDoAct AndAlso _
                      wi.QV50_Hardware_BoreRequirementsAnswer = "Dead Bolt - 2 1/8"" - 3 3/4"" CC"
            End If

            If Not bDoAct Then
                bDoAct = wi.iPType <> ProductTypes.eDoor
                bDoAct = bDoAct AndAlso wi.iPType <> ProductTypes.eWindow

                bDoAct = bDoAct AndAlso _
                      wi.QV50_Hardware_BoreRequirementsAnswer = "Dead bolt – 2 1/8"" diam – 4"" CC"
            End If
            'QV50 Deadbolt Boring (Main Deadbolt)
            If Not bDoAct Then
                bDoAct = wi.iPType <> ProductTypes.eWindow
                bDoAct = bDoAct AndAlso wi.iPType <> ProductTypes.eDoor

                bDoAct = bDoAct AndAlso _
                      wi.QV50_Hardware_BoreRequirementsAnswer = "Dead Bolt - 2 1/8"" - 5 1/2"" CC"
            End If

            'QV50 - Deadbolt Boring (Main Deadbolt)
            If Not bDoAct Then
                bDoAct = wi.iPType <> ProductTypes.eDoor
                bDoAct = bDoAct AndAlso wi.iPType <> ProductTypes.eWindow

                bDoAct = bDoAct AndAlso _
                      wi.QV50_Hardware_BoreRequirementsAnswer = "Dead bolt – 2 1/8"" diam – 6"" CC"
            End If
            'QV50 Deadbolt Boring (Main Deadbolt)
            If Not bDoAct Then
                bDoAct = wi.iPType <> ProductTypes.eWindow
                bDoAct = bDoAct AndAlso wi.iPType <> ProductTypes.eDoor

                bDoAct = bDoAct AndAlso _
                      wi.QV50_Hardware_BoreRequirementsAnswer = "Dead bolt – 2 1/8"" diam – 6 1/4"" CC"
            End If

            'QV50 Deadbolt Boring (Main Deadbolt)	
            If Not bDoAct Then
                bDoAct = wi.iPType <> ProductTypes.eDoor
                bDoAct = bDoAct AndAlso wi.iPType <> ProductTypes.eWindow

                ' The Custom answer counts only when the deadbolt diameter answer is something
                ' other than None.
                bDoAct = bDoAct AndAlso _
                      wi.QV50_Hardware_BoreRequirementsAnswer = "Custom"
                bDoAct = bDoAct AndAlso wi.QV56_Hardware_DeadboltdiameterAnswer <> "None"
            End If
            ' Any match in the chain sets Deadbolt Boring to a flat 38.
            If bDoAct Then
                dVal = 0.0
                dVal = dVal + 38
                dFormerAmt = dVal

                pmc.SetPriceModValue("Deadbolt Boring", dVal)
                AddPricingHistory("Deadbolt Boring", dVal, mod_w, -1, -1, -1, "=", 71222, dFormerAmt, False)
            End If

            '-----------------------------------------------------------------------------------------
            '   PMC#29:  Deadbolt Boring 2 deadbolts
            '-----------------------------------------------------------------------------------------

            'A bore on the semi-active panel (QV57) doubles the deadbolt boring charge.
            bDoAct = wi.iPType <> ProductTypes.eWindow
            bDoAct = bDoAct AndAlso wi.iPType <> ProductTypes.eDoor

            ' Same chain against the semi-active panel answer; unlike the main rule, Custom needs
            ' no diameter check here.
            bDoAct = bDoAct AndAlso _
                  wi.QV57_Hardware_SemiActivePanelBoreRequirementsAnswer = "Dead Bolt - 1 1/2"" - 3 3/4"" CC"

            If Not bDoAct Then
                bDoAct = wi.iPType <> ProductTypes.eWindow
                bDoAct = bDoAct AndAlso wi.iPType <> ProductTypes.eDoor

                bDoAct = bDoAct AndAlso _
                      wi.QV57_Hardware_SemiActivePanelBoreRequirementsAnswer = "Dead bolt – 1 1/2"" diam – 4"" CC"

            End If

            If Not bDoAct Then
                bDoAct = wi.iPType <> ProductTypes.eWindow
                bDoAct = bDoAct AndAlso wi.iPType <> ProductTypes.eDoor

                bDoAct = bDoAct AndAlso _
                      wi.QV57_Hardware_SemiActivePanelBoreRequirementsAnswer = "Dead Bolt - 1 1/2"" - 5 1/2"" CC"

            End If

            If Not bDoAct Then
                bDoAct = wi.iPType <> ProductTypes.eWindow
                bDoAct = bDoAct AndAlso wi.iPType <> ProductTypes.eDoor

                bDoAct = bDoAct AndAlso _
                      wi.QV57_Hardware_SemiActivePanelBoreRequirementsAnswer = "Dead bolt – 1 1/2"" diam – 6"" CC"

            End If

            If Not bDoAct Then
                bDoAct = wi.iPType <> ProductTypes.eWindow
                bDoAct = bDoAct AndAlso wi.iPType <> ProductTypes.eDoor

                bDoAct = bDoAct AndAlso _
                      wi.QV57_Hardware_SemiActivePanelBoreRequirementsAnswer = "Dead bolt – 1 1/2"" diam – 6 1/4"" CC"

            End If

            If Not bDoAct Then
                bDoAct = wi.iPType <> ProductTypes.eWindow
                bDoAct = bDoAct AndAlso wi.iPType <> ProductTypes.eDoor

                bDoAct = bDoAct AndAlso _
                      wi.QV57_Hardware_SemiActivePanelBoreRequirementsAnswer = "Dead Bolt - 2 1/8"" - 3 3/4"" CC"

            End If

            If Not bDoAct Then
                bDoAct = wi.iPType <> ProductTypes.eWindow
                bDoAct = bDoAct AndAlso wi.iPType <> ProductTypes.eDoor

                bDoAct = bDoAct AndAlso _
                      wi.QV57_Hardware_SemiActivePanelBoreRequirementsAnswer = "Dead bolt – 2 1/8"" diam – 4"" CC"

            End If

            If Not bDoAct Then
                bDoAct = wi.iPType <> ProductTypes.eWindow
                bDoAct = bDoAct AndAlso wi.iPType <> ProductTypes.eDoor

                bDoAct = bDoAct AndAlso _
                      wi.QV57_Hardware_SemiActivePanelBoreRequirementsAnswer = "Dead Bolt - 2 1/8"" - 5 1/2"" CC"

            End If

            If Not bDoAct Then
                bDoAct = wi.iPType <> ProductTypes.eWindow
                bDoAct = bDoAct AndAlso wi.iPType <> ProductTypes.eDoor

                bDoAct = bDoAct AndAlso _
                      wi.QV57_Hardware_SemiActivePanelBoreRequirementsAnswer = "Dead bolt – 2 1/8"" diam – 6"" CC"

            End If

            If Not bDoAct Then
                bDoAct = wi.iPType <> ProductTypes.eWindow
                bDoAct = bDoAct AndAlso wi.iPType <> ProductTypes.eDoor

                bDoAct = bDoAct AndAlso _
                      wi.QV57_Hardware_SemiActivePanelBoreRequirementsAnswer = "Dead bolt – 2 1/8"" diam – 6 1/4"" CC"

            End If

            If Not bDoAct Then
                bDoAct = wi.iPType <> ProductTypes.eWindow
                bDoAct = bDoAct AndAlso wi.iPType <> ProductTypes.eDoor

                bDoAct = bDoAct AndAlso _
                      wi.QV57_Hardware_SemiActivePanelBoreRequirementsAnswer = "Custom"

            End If

            ' Doubles the stored deadbolt charge, e.g. 38 becomes 76. It multiplies the stored
            ' value even when the main deadbolt rule did not fire for this unit.
            If bDoAct Then
                dVal = 0.0
                dVal = dVal + 2
                dFormerAmt = dVal
                dVal = dVal * pmc.GetPriceModValue("Deadbolt Boring")
                pmc.SetPriceModValue("Deadbolt Boring", dVal)
                AddPricingHistory("Deadbolt Boring", dVal, mod_w, -1, -1, -1, "x", 71223, dFormerAmt, False)

            End If 'pmc for qty 2 

            '-----------------------------------------------------------------------------------------
            '   PMC#30:   Security plate
            '-----------------------------------------------------------------------------------------	
            '★BookV8.Book8 552★
            bDoAct = wi.QV39_UnitType_CommodityDoorAnswer <> "Special Order" _
                       AndAlso IsVisible(wi.Q39_UnitType_CommodityDoor)
            ' Security plate needs a visible commodity door answer other than Special Order plus
            ' the Security plate strike option; it then sets a flat 72.
            bDoAct = bDoAct AndAlso wi.QV58_Hardware_StrikeOptionAnswer = "Security plate"
            If bDoAct Then
                dVal = 0.0
                dVal = dVal + 72
                dFormerAmt = dVal

                pmc.SetPriceModValue("Security Plate Price", dVal)
                AddPricingHistory("Security Plate Price", dVal, mod_w, -1, -1, -1, "=", 71225, dFormerAmt, False)

            End If '★BookV8.Book8 552

        Next 'door

        '-----------------------------------------------------------------------------------------
        '   CommonPMC#9:  Multipoint prep charge	
        '-----------------------------------------------------------------------------------------


        wi = lWinInfos(0)
        ' Common modifiers are taken from the first unit only, so element 0 of each array must
        ' exist. With no units the first loop is skipped, but these indexes still need an element.
        wg = lGaInfos(0)
        wsi = lWsInfos(0)

        bDoAct = wi.iPType <> ProductTypes.eDoor AndAlso wi.iPType <> ProductTypes.eWindow
        ' Looks up the door closer or panic bar prep for the first unit and stores it once per
        ' call in the shared m_CommonPriceMods. The history call passes -1 in the unit position
        ' instead of a unit index.
        If bDoAct Then

            sRawKey = wi.QV59_Hardware_SlabPrepforDoorCloserPanicBarAnswer
            sFormatKey = String.Empty

            sKey = "Prep for Door Closer or Panic Bar"
            dVal = DataAccess.LookupPricingAttr(sKey, "0", sRawKey, sFormatKey, m_iPriceBookID)
            dFormerAmt = dVal
            m_CommonPriceMods.SetPriceModValue("Prep for Door Closer or Panic Bar", dVal) 'common CommonPMC9	
            AddPricingHistory("Prep for Door Closer or Panic Bar", dVal, -1, -1, -1, -1, "=", 71226, dFormerAmt, False)
        End If
        'Second loop over the units.
        '-----------------------------------------------------------------------------------------
        '   PMC#31:   pull bar
        '-----------------------------------------------------------------------------------------
        For mod_w = 0 To m_Common.Windows.Count - 1
            ' A second pass over the units runs after the common modifier, using the same
            ' per-index lookups and window-set search as the first pass.
            pmc = m_lUnitPriceMods(mod_w)
            wi = lWinInfos(mod_w)
            wg = lGaInfos(mod_w)
            For mod_wsw = 0 To m_lWindowsetPriceMods.Count - 1
                If lWsInfos(mod_wsw).windowSet.Windows.Contains(wi.oWindow) Then
                    wsi = lWsInfos(mod_wsw)
                    Exit For
                End If
            Next

            bDoAct = wi.iPType <> ProductTypes.eDoor AndAlso wi.iPType <> ProductTypes.eWindow AndAlso _
                     wi.QV36_Hardware_HardwareTypeAnswer = "Pull Bar" AndAlso IsVisible(wi.Q36_Hardware_HardwareType)
            ' Pull bar pricing needs a visible Pull Bar hardware answer on units other than eDoor
            ' and eWindow. The raw key joins style and color with ||, e.g. style S and color C
            ' give "S||C", and the length answer is passed as the format key, so all three answers
            ' select the table row.
            If bDoAct Then

                sRawKey = wi.QV60_Hardware_PullBarStyleAnswer & "||" & wi.QV62_Hardware_PullBarColorAnswer
                sFormatKey = wi.QV61_Hardware_PullBarLengthAnswer

                sKey = "Pull Bar Price"
                dVal = DataAccess.LookupPricingAttr(sKey, "0", sRawKey, sFormatKey, m_iPriceBookID)
                dFormerAmt = dVal

                pmc.SetPriceModValue("Pull Bar", dVal)
                AddPricingHistory("Pull Bar", dVal, mod_w, -1, -1, -1, "=", 85277, dFormerAmt, False)
            End If
        Next
    End Sub

End Class
