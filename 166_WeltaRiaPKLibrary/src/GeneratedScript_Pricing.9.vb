' Computes hardware and decorative-shelf price modifiers for each window in the PB1 pricing group,
' then one order-wide Level 40 security-package charge. For each window it reads the configured
' answers from the matching WindowInfo_PB1 and decides which rules apply. It writes amounts by
' name into that window's PriceModContainer, either setting a value ("="), adding to the value
' already held ("+"), or multiplying it ("x"). Base amounts are fixed constants or come from
' DataAccess.LookupPricingAttr for the current price book, and product-type or quantity
' multipliers run after their base in the same pass, so block order decides the result. Each
' change is also recorded through AddPricingHistory, and Option Strict is off so the integer
' lookup keys at the end can be assigned to string variables.
Option Strict Off
Option Explicit On

Imports System
Imports System.Math
Imports System.Data.SqlClient
Imports WeltaRia.VSAPKLibrary
Imports WeltaRia.VSADataAccess
Imports WeltaRia.PartsList
Imports WeltaRia.[Shared]

Partial Public Class GeneratedScript_Pricing
    Inherits PKLibrary.NonCS_Pricing

#Region "Begin Pricing Scripts"

#Region "Pricing Scripts for GROUP PB1"
#Region "GeneratePriceMods_PB1_S8"
    ''' <summary>
    ''' Walks the windows by index, using m_lUnitPriceMods, lWinInfos and lGaInfos as parallel
    ''' lists, so each must hold at least m_Common.Windows.Count entries in the same window order.
    ''' lWsInfos must have at least as many entries as m_lWindowsetPriceMods, because the window-set
    ''' search indexes it by that count. Per-window results go only into the unit containers. The
    ''' final security-package price goes into m_CommonPriceMods.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB1_S8(ByVal wrapProps As WrapInfo_PB1, ByVal lWsInfos As WindowSetInfo_PB1(), ByVal lWinInfos As WindowInfo_PB1(), ByVal lGaInfos As GrilleAppInfo_PB1(), ByVal lGlassInfos As GlassInfo_PB1()())
        ' var_PriceAdjustment keeps the raw step of each rule (the constant added, the factor, or
        ' the looked-up price) so history can show it apart from the resulting total held in
        ' var_Price.
        Dim var_PriceAdjustment As Single
        Dim var_Price As Single
        ' The three lookup keys are passed to LookupPricingAttr as category (lookupKey2), first
        ' key (lookupKey0) and second key (lookupKey1). Each block overwrites all three before its
        ' lookup, so no key carries over between rules.
        Dim lookupKey2 As String = ""
        Dim lookupKey1 As String = ""
        Dim lookupKey0 As String = ""
        ' Rebuilt at the start of every rule. An "either of these" rule is written as a chain of
        ' If Not blocks, each trying the next alternative only while no earlier one has matched.
        Dim bCondChk As Boolean
        Dim pm As PriceModContainer
        Dim wi As WindowInfo_PB1
        ' Starts as Nothing and is not reset per window, so if no window set contains the current
        ' window, wsi keeps the set found for the previous window.
        Dim wsi As WindowSetInfo_PB1 = Nothing
        Dim gai As GrilleAppInfo_PB1
        For i As Integer = 0 To m_Common.Windows.Count - 1
            ' The unit container for window i. All per-window Get/SetPriceModValue calls below
            ' read and write this object, so "+" and "x" rules act on whatever it already holds
            ' under that name.
            pm = m_lUnitPriceMods.Item(i)
            wi = lWinInfos(i)
            gai = lGaInfos(i)
            ' Linear search that stops at the first window set whose Windows collection contains
            ' this window's oWindow.
            For jj As Integer = 0 To m_lWindowsetPriceMods.Count - 1
                If lWsInfos(jj).windowSet.Windows.Contains(wi.oWindow) Then
                    wsi = lWsInfos(jj)
                    Exit For
                End If
            Next
            ' First of four alternatives for the decorative-shelf surcharge: an interior shelf on
            ' a door whose interior is painted all one colour. The visibility of each question is
            ' tested inside the clause, so a hidden question never satisfies it.
            bCondChk = (wi.QV79_DoorPanel_DecorativeShelfAnswer = "Interior Decorative Shelf" AndAlso _
                                IsVisible(wi.Q79_DoorPanel_DecorativeShelf)) AndAlso _
                                (wi.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color" AndAlso _
                                IsVisible(wi.Q46_ColorFinish_InteriorPaintColor))
            If Not (bCondChk) Then
                ' Exterior shelf alternative. The interior slab colour must be answered and must
                ' be neither "Primed" nor "White #141". All three inequality tests also require
                ' the slab-colour question to be visible.
                bCondChk = (wi.QV79_DoorPanel_DecorativeShelfAnswer = "Exterior Decorative Shelf" AndAlso _
                                IsVisible(wi.Q79_DoorPanel_DecorativeShelf)) AndAlso _
                                (wi.QV47_ColorFinish_InteriorSlabColorAnswer <> "Unanswered" AndAlso _
                                IsVisible(wi.Q47_ColorFinish_InteriorSlabColor)) AndAlso _
                                (wi.QV47_ColorFinish_InteriorSlabColorAnswer <> "Primed" AndAlso _
                                IsVisible(wi.Q47_ColorFinish_InteriorSlabColor)) AndAlso _
                                (wi.QV47_ColorFinish_InteriorSlabColorAnswer <> "White #141" AndAlso _
                                IsVisible(wi.Q47_ColorFinish_InteriorSlabColor))
            End If
            If Not (bCondChk) Then
                ' Both shelves with interior painted all one colour. This is the same colour test
                ' as the interior-only alternative, so either shelf layout qualifies under it.
                bCondChk = (wi.QV79_DoorPanel_DecorativeShelfAnswer = "Exterior And Interior Decorative Shelves" AndAlso _
                                IsVisible(wi.Q79_DoorPanel_DecorativeShelf)) AndAlso _
                                (wi.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color" AndAlso _
                                IsVisible(wi.Q46_ColorFinish_InteriorPaintColor))
            End If
            If Not (bCondChk) Then
                ' Both shelves with a slab colour other than White #141, Primed or Unanswered.
                ' This is the exterior-only slab rule extended to the combined shelf answer.
                bCondChk = (wi.QV79_DoorPanel_DecorativeShelfAnswer = "Exterior And Interior Decorative Shelves" AndAlso _
                                IsVisible(wi.Q79_DoorPanel_DecorativeShelf)) AndAlso _
                                (wi.QV47_ColorFinish_InteriorSlabColorAnswer <> "White #141" AndAlso _
                                IsVisible(wi.Q47_ColorFinish_InteriorSlabColor)) AndAlso _
                                (wi.QV47_ColorFinish_InteriorSlabColorAnswer <> "Primed" AndAlso _
                                IsVisible(wi.Q47_ColorFinish_InteriorSlabColor)) AndAlso _
                                (wi.QV47_ColorFinish_InteriorSlabColorAnswer <> "Unanswered" AndAlso _
                                IsVisible(wi.Q47_ColorFinish_InteriorSlabColor))
            End If
            ' Adds 38 to any existing "Decorative Shelf" value. Example: with 0 held, the result
            ' is 38, and history records 38 as the adjustment with operator "+".
            If bCondChk Then
                var_Price = 0.0F
                var_Price += 38
                var_PriceAdjustment = var_Price
                var_Price += pm.GetPriceModValue("Decorative Shelf")
                pm.SetPriceModValue("Decorative Shelf", var_Price)
                AddPricingHistory("Decorative Shelf", var_Price, i, -1, -1, -1, "+", 57658, var_PriceAdjustment, False)
            End If
            ' Doubles the shelf value for the combined shelf answer without any visibility or
            ' colour test. It therefore also multiplies whatever is held when the +38 block above
            ' did not fire. Example: 38 becomes 76.
            bCondChk = (wi.QV79_DoorPanel_DecorativeShelfAnswer = "Exterior And Interior Decorative Shelves")
            If bCondChk Then
                var_Price = 0.0F
                var_Price += 2
                var_PriceAdjustment = var_Price
                var_Price *= pm.GetPriceModValue("Decorative Shelf")
                pm.SetPriceModValue("Decorative Shelf", var_Price)
                AddPricingHistory("Decorative Shelf", var_Price, i, -1, -1, -1, "x", 57656, var_PriceAdjustment, False)
            End If
            ' Product-type multipliers follow: ×2 for the three wood types, then ×3 and ×4 for the
            ' picture types, each as a separate test on iPType. Example: a both-shelves prt4xWood
            ' window goes 38 → 76 → 152.
            bCondChk = (wi.iPType = ProductTypes.prt4xWood)
            If Not (bCondChk) Then
                bCondChk = (wi.iPType = ProductTypes.prt4xWoodRect)
            End If
            If Not (bCondChk) Then
                bCondChk = (wi.iPType = ProductTypes.prt2xWood)
            End If
            If (bCondChk) Then
                var_Price = 0.0F
                var_Price += 2
                var_PriceAdjustment = var_Price
                var_Price *= pm.GetPriceModValue("Decorative Shelf")
                pm.SetPriceModValue("Decorative Shelf", var_Price)
                AddPricingHistory("Decorative Shelf", var_Price, i, -1, -1, -1, "x", 57659, var_PriceAdjustment, False)
            End If
            ' Triples the shelf value for ptPicture windows, applied after the combined-shelf
            ' doubling. Example: 76 becomes 228.
            bCondChk = (wi.iPType = ProductTypes.ptPicture)
            If bCondChk Then
                var_Price = 0.0F
                var_Price += 3
                var_PriceAdjustment = var_Price
                var_Price *= pm.GetPriceModValue("Decorative Shelf")
                pm.SetPriceModValue("Decorative Shelf", var_Price)
                AddPricingHistory("Decorative Shelf", var_Price, i, -1, -1, -1, "x", 57660, var_PriceAdjustment, False)
            End If
            ' Quadruples the shelf value for ptPictureTri windows, on top of any earlier doubling.
            ' Example: 76 becomes 304.
            bCondChk = (wi.iPType = ProductTypes.ptPictureTri)
            If bCondChk Then
                var_Price = 0.0F
                var_Price += 4
                var_PriceAdjustment = var_Price
                var_Price *= pm.GetPriceModValue("Decorative Shelf")
                pm.SetPriceModValue("Decorative Shelf", var_Price)
                AddPricingHistory("Decorative Shelf", var_Price, i, -1, -1, -1, "x", 57661, var_PriceAdjustment, False)
            End If
            ' With no lock bore, the multipoint lookup result is forced to 0 by multiplying it by
            ' 0. "Multipoint Hardware Price" is therefore explicitly set to zero rather than left
            ' with an older value.
            bCondChk = (wi.QV74_Hardware_HardwareTypeAnswer = "No Lock Bore")
            If bCondChk Then
                lookupKey0 = wi.QV83_Hardware_MultiPointHandleTypeAnswer
                lookupKey1 = String.Empty
                lookupKey2 = "Multipoint Hardware"
                ' DirectCast reaches the DataAccess member of the library base. The lookup uses
                ' the "Multipoint Hardware" category keyed by the chosen handle type and the
                ' current price book.
                var_Price = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(lookupKey2, "0", lookupKey0, lookupKey1, m_iPriceBookID)
                var_Price *= 0
                var_PriceAdjustment = var_Price
                pm.SetPriceModValue("Multipoint Hardware Price", var_Price)
                AddPricingHistory("Multipoint Hardware Price", var_Price, i, -1, -1, -1, "=", 9236, var_PriceAdjustment, False)
            End If
            ' Any of the three multipoint hardware answers sets the base multipoint price from the
            ' lookup, replacing any earlier value ("=").
            bCondChk = (wi.QV74_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed (Active Only)")
            If Not (bCondChk) Then
                bCondChk = (wi.QV74_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed")
            End If
            If Not (bCondChk) Then
                bCondChk = (wi.QV74_Hardware_HardwareTypeAnswer = "MP Active / Dummy Handleset Semi-Active")
            End If
            If (bCondChk) Then
                lookupKey0 = wi.QV83_Hardware_MultiPointHandleTypeAnswer
                lookupKey1 = String.Empty
                lookupKey2 = "Multipoint Hardware"
                var_Price = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(lookupKey2, "0", lookupKey0, lookupKey1, m_iPriceBookID)
                var_PriceAdjustment = var_Price
                pm.SetPriceModValue("Multipoint Hardware Price", var_Price)
                AddPricingHistory("Multipoint Hardware Price", var_Price, i, -1, -1, -1, "=", 9234, var_PriceAdjustment, False)
            End If
            ' The semi-active combination matches both this block and the one above. Its
            ' dummy-hardware lookup is therefore added on top of the multipoint price just set.
            ' Example: looked-up prices of 100 and 40 leave 140.
            bCondChk = (wi.QV74_Hardware_HardwareTypeAnswer = "MP Active / Dummy Handleset Semi-Active")
            If bCondChk Then
                lookupKey0 = wi.QV83_Hardware_MultiPointHandleTypeAnswer
                lookupKey1 = String.Empty
                lookupKey2 = "Dummy MP Hardware"
                var_Price = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(lookupKey2, "0", lookupKey0, lookupKey1, m_iPriceBookID)
                var_PriceAdjustment = var_Price
                var_Price += pm.GetPriceModValue("Multipoint Hardware Price")
                pm.SetPriceModValue("Multipoint Hardware Price", var_Price)
                AddPricingHistory("Multipoint Hardware Price", var_Price, i, -1, -1, -1, "+", 9235, var_PriceAdjustment, False)
            End If
            ' Standard hinge price applies only to non-entry units whose type text does not
            ' contain "Sliding" (case-insensitive). A null or empty sPType counts as not sliding.
            ' The hinge answer must be none of "None", "Unanswered" or the three special hinges,
            ' which are priced separately below.
            bCondChk = (wi.iPType <> ProductTypes.prtENTRY)
            bCondChk = bCondChk AndAlso Not (Not String.IsNullOrEmpty(wi.sPType) AndAlso _
                                wi.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
            bCondChk = bCondChk AndAlso (wi.QV84_Hardware_HingeTypeAnswer <> "None")
            bCondChk = bCondChk AndAlso (wi.QV84_Hardware_HingeTypeAnswer <> "Unanswered")
            bCondChk = bCondChk AndAlso (wi.QV84_Hardware_HingeTypeAnswer <> "Stainless Steel ball-bearing (US32D)")
            bCondChk = bCondChk AndAlso (wi.QV84_Hardware_HingeTypeAnswer <> "Brass Spring Loaded")
            bCondChk = bCondChk AndAlso (wi.QV84_Hardware_HingeTypeAnswer <> "Silver Spring Loaded")
            If (bCondChk) Then
                lookupKey0 = wi.QV84_Hardware_HingeTypeAnswer
                lookupKey1 = String.Empty
                lookupKey2 = "Hinges"
                ' The looked-up hinge price replaces any earlier "Hinge Price" ("=") before the
                ' type multipliers below scale it.
                var_Price = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(lookupKey2, "0", lookupKey0, lookupKey1, m_iPriceBookID)
                var_PriceAdjustment = var_Price
                pm.SetPriceModValue("Hinge Price", var_Price)
                AddPricingHistory("Hinge Price", var_Price, i, -1, -1, -1, "=", 7096, var_PriceAdjustment, False)
            End If
            ' Same ×2/×3/×4 product-type scaling as the shelf, now on "Hinge Price". It runs even
            ' when the hinge block above did not fire, and then acts on whatever the container
            ' holds.
            bCondChk = (wi.iPType = ProductTypes.prt4xWood)
            If Not (bCondChk) Then
                bCondChk = (wi.iPType = ProductTypes.prt4xWoodRect)
            End If
            If Not (bCondChk) Then
                bCondChk = (wi.iPType = ProductTypes.prt2xWood)
            End If
            If (bCondChk) Then
                var_Price = 0.0F
                var_Price += 2
                var_PriceAdjustment = var_Price
                var_Price *= pm.GetPriceModValue("Hinge Price")
                pm.SetPriceModValue("Hinge Price", var_Price)
                AddPricingHistory("Hinge Price", var_Price, i, -1, -1, -1, "x", 56329, var_PriceAdjustment, False)
            End If
            bCondChk = (wi.iPType = ProductTypes.ptPicture)
            If bCondChk Then
                var_Price = 0.0F
                var_Price += 3
                var_PriceAdjustment = var_Price
                var_Price *= pm.GetPriceModValue("Hinge Price")
                pm.SetPriceModValue("Hinge Price", var_Price)
                AddPricingHistory("Hinge Price", var_Price, i, -1, -1, -1, "x", 56421, var_PriceAdjustment, False)
            End If
            bCondChk = (wi.iPType = ProductTypes.ptPictureTri)
            If bCondChk Then
                var_Price = 0.0F
                var_Price += 4
                var_PriceAdjustment = var_Price
                var_Price *= pm.GetPriceModValue("Hinge Price")
                pm.SetPriceModValue("Hinge Price", var_Price)
                AddPricingHistory("Hinge Price", var_Price, i, -1, -1, -1, "x", 56331, var_PriceAdjustment, False)
            End If
            ' The three hinge answers excluded above are priced under a separate name, "Spring Or
            ' Stainless Hinge Price", using the same "Hinges" lookup category. Unlike the standard
            ' hinge rule, this one has no entry or sliding exclusion.
            bCondChk = (wi.QV84_Hardware_HingeTypeAnswer = "Stainless Steel ball-bearing (US32D)")
            If Not (bCondChk) Then
                bCondChk = (wi.QV84_Hardware_HingeTypeAnswer = "Brass Spring Loaded")
            End If
            If Not (bCondChk) Then
                bCondChk = (wi.QV84_Hardware_HingeTypeAnswer = "Silver Spring Loaded")
            End If
            If (bCondChk) Then
                lookupKey0 = wi.QV84_Hardware_HingeTypeAnswer
                lookupKey1 = String.Empty
                lookupKey2 = "Hinges"
                var_Price = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(lookupKey2, "0", lookupKey0, lookupKey1, m_iPriceBookID)
                var_PriceAdjustment = var_Price
                pm.SetPriceModValue("Spring Or Stainless Hinge Price", var_Price)
                AddPricingHistory("Spring Or Stainless Hinge Price", var_Price, i, -1, -1, -1, "=", 56422, var_PriceAdjustment, False)
            End If
            ' Product-type scaling is repeated for the special hinge price, so both hinge names
            ' are multiplied independently. Example: a ptPicture window with a looked-up 20 ends
            ' at 60.
            bCondChk = (wi.iPType = ProductTypes.prt4xWood)
            If Not (bCondChk) Then
                bCondChk = (wi.iPType = ProductTypes.prt4xWoodRect)
            End If
            If Not (bCondChk) Then
                bCondChk = (wi.iPType = ProductTypes.prt2xWood)
            End If
            If (bCondChk) Then
                var_Price = 0.0F
                var_Price += 2
                var_PriceAdjustment = var_Price
                var_Price *= pm.GetPriceModValue("Spring Or Stainless Hinge Price")
                pm.SetPriceModValue("Spring Or Stainless Hinge Price", var_Price)
                AddPricingHistory("Spring Or Stainless Hinge Price", var_Price, i, -1, -1, -1, "x", 56423, var_PriceAdjustment, False)
            End If
            bCondChk = (wi.iPType = ProductTypes.ptPicture)
            If bCondChk Then
                var_Price = 0.0F
                var_Price += 3
                var_PriceAdjustment = var_Price
                var_Price *= pm.GetPriceModValue("Spring Or Stainless Hinge Price")
                pm.SetPriceModValue("Spring Or Stainless Hinge Price", var_Price)
                AddPricingHistory("Spring Or Stainless Hinge Price", var_Price, i, -1, -1, -1, "x", 56424, var_PriceAdjustment, False)
            End If
            bCondChk = (wi.iPType = ProductTypes.ptPictureTri)
            If bCondChk Then
                var_Price = 0.0F
                var_Price += 4
                var_PriceAdjustment = var_Price
                var_Price *= pm.GetPriceModValue("Spring Or Stainless Hinge Price")
                pm.SetPriceModValue("Spring Or Stainless Hinge Price", var_Price)
                AddPricingHistory("Spring Or Stainless Hinge Price", var_Price, i, -1, -1, -1, "x", 56425, var_PriceAdjustment, False)
            End If
            ' Finials are priced for non-entry units with a real finial answer (not "Unanswered"
            ' or "None").
            bCondChk = (wi.iPType <> ProductTypes.prtENTRY) AndAlso _
                            (wi.QV85_Hardware_FinialTypeBallBearingHingesOnlyAnswer <> "Unanswered")
            bCondChk = bCondChk AndAlso (wi.QV85_Hardware_FinialTypeBallBearingHingesOnlyAnswer <> "None")
            If (bCondChk) Then
                ' The finial lookup is keyed by the hinge-type answer (QV84) in the "Finials"
                ' category. Two windows with the same hinge therefore get the same finial price
                ' whatever finial they chose.
                lookupKey0 = wi.QV84_Hardware_HingeTypeAnswer
                lookupKey1 = String.Empty
                lookupKey2 = "Finials"
                var_Price = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(lookupKey2, "0", lookupKey0, lookupKey1, m_iPriceBookID)
                var_PriceAdjustment = var_Price
                pm.SetPriceModValue("Finial Price", var_Price)
                AddPricingHistory("Finial Price", var_Price, i, -1, -1, -1, "=", 11504, var_PriceAdjustment, False)
            End If
            ' Product-type scaling of "Finial Price", ordered before the ROM_FFS reset so the
            ' reset below wins for those units.
            bCondChk = (wi.iPType = ProductTypes.prt4xWood)
            If Not (bCondChk) Then
                bCondChk = (wi.iPType = ProductTypes.prt4xWoodRect)
            End If
            If Not (bCondChk) Then
                bCondChk = (wi.iPType = ProductTypes.prt2xWood)
            End If
            If (bCondChk) Then
                var_Price = 0.0F
                var_Price += 2
                var_PriceAdjustment = var_Price
                var_Price *= pm.GetPriceModValue("Finial Price")
                pm.SetPriceModValue("Finial Price", var_Price)
                AddPricingHistory("Finial Price", var_Price, i, -1, -1, -1, "x", 56333, var_PriceAdjustment, False)
            End If
            bCondChk = (wi.iPType = ProductTypes.ptPicture)
            If bCondChk Then
                var_Price = 0.0F
                var_Price += 3
                var_PriceAdjustment = var_Price
                var_Price *= pm.GetPriceModValue("Finial Price")
                pm.SetPriceModValue("Finial Price", var_Price)
                AddPricingHistory("Finial Price", var_Price, i, -1, -1, -1, "x", 56334, var_PriceAdjustment, False)
            End If
            bCondChk = (wi.iPType = ProductTypes.ptPictureTri)
            If bCondChk Then
                var_Price = 0.0F
                var_Price += 4
                var_PriceAdjustment = var_Price
                var_Price *= pm.GetPriceModValue("Finial Price")
                pm.SetPriceModValue("Finial Price", var_Price)
                AddPricingHistory("Finial Price", var_Price, i, -1, -1, -1, "x", 56335, var_PriceAdjustment, False)
            End If
            ' For ROM_FFS units with no sidelite hinges (or the question unanswered), "Finial
            ' Price" is set to 0. This runs after the lookup and multipliers, so it overrides any
            ' finial amount computed above for those units.
            bCondChk = (wi.iPType = ProductTypes.prtROM_FFS) AndAlso _
                            (wi.QV86_Hardware_HingesonSideliteAnswer = "No Hinges")
            If Not (bCondChk) Then
                bCondChk = (wi.iPType = ProductTypes.prtROM_FFS) AndAlso _
                                (wi.QV86_Hardware_HingesonSideliteAnswer = "Unanswered")
            End If
            If (bCondChk) Then
                var_Price = 0.0F
                var_PriceAdjustment = var_Price
                pm.SetPriceModValue("Finial Price", var_Price)
                AddPricingHistory("Finial Price", var_Price, i, -1, -1, -1, "=", 56336, var_PriceAdjustment, False)
            End If
            ' Keyed Alike is a flat 20, set ("=") for each of the three multipoint hardware
            ' answers. Each block tests a different exact hardware string, so at most one of the
            ' three matches a window, and each records its own history number.
            bCondChk = (wi.QV74_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed") AndAlso _
                            (wi.QV87_Hardware_KeyedAlikeAnswer = "Keyed Alike")
            If (bCondChk) Then
                var_Price = 0.0F
                var_Price += 20
                var_PriceAdjustment = var_Price
                pm.SetPriceModValue("Keyed Alike Price", var_Price)
                AddPricingHistory("Keyed Alike Price", var_Price, i, -1, -1, -1, "=", 7098, var_PriceAdjustment, False)
            End If
            bCondChk = (wi.QV74_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed (Active Only)") AndAlso _
                            (wi.QV87_Hardware_KeyedAlikeAnswer = "Keyed Alike")
            If (bCondChk) Then
                var_Price = 0.0F
                var_Price += 20
                var_PriceAdjustment = var_Price
                pm.SetPriceModValue("Keyed Alike Price", var_Price)
                AddPricingHistory("Keyed Alike Price", var_Price, i, -1, -1, -1, "=", 8629, var_PriceAdjustment, False)
            End If
            bCondChk = (wi.QV74_Hardware_HardwareTypeAnswer = "MP Active / Dummy Handleset Semi-Active") AndAlso _
                            (wi.QV87_Hardware_KeyedAlikeAnswer = "Keyed Alike")
            If (bCondChk) Then
                var_Price = 0.0F
                var_Price += 20
                var_PriceAdjustment = var_Price
                pm.SetPriceModValue("Keyed Alike Price", var_Price)
                AddPricingHistory("Keyed Alike Price", var_Price, i, -1, -1, -1, "=", 8632, var_PriceAdjustment, False)
            End If
            ' Strike prep applies only to ROM_FFS units: 19 for "Yes" and 39 for "Strike and
            ' plate". Both test the same answer, so at most one applies and it replaces the
            ' earlier value.
            bCondChk = (wi.iPType = ProductTypes.prtROM_FFS) AndAlso _
                            (wi.QV88_Hardware_PrepWoodFrameforSecurityPlateAnswer = "Yes")
            If (bCondChk) Then
                var_Price = 0.0F
                var_Price += 19
                var_PriceAdjustment = var_Price
                pm.SetPriceModValue("Strike Prep", var_Price)
                AddPricingHistory("Strike Prep", var_Price, i, -1, -1, -1, "=", 7100, var_PriceAdjustment, False)
            End If
            bCondChk = (wi.iPType = ProductTypes.prtROM_FFS) AndAlso _
                            (wi.QV88_Hardware_PrepWoodFrameforSecurityPlateAnswer = "Strike and plate")
            If (bCondChk) Then
                var_Price = 0.0F
                var_Price += 39
                var_PriceAdjustment = var_Price
                pm.SetPriceModValue("Strike Prep", var_Price)
                AddPricingHistory("Strike Prep", var_Price, i, -1, -1, -1, "=", 56372, var_PriceAdjustment, False)
            End If
            ' Door-knocker price is looked up by the knocker answer for every unit that is neither
            ' entry nor ROM_FFS. It replaces any earlier value.
            bCondChk = (wi.iPType <> ProductTypes.prtENTRY)
            bCondChk = bCondChk AndAlso (wi.iPType <> ProductTypes.prtROM_FFS)
            If (bCondChk) Then
                lookupKey0 = wi.QV89_Hardware_DoorKnockerAnswer
                lookupKey1 = String.Empty
                lookupKey2 = "Door Knocker"
                var_Price = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(lookupKey2, "0", lookupKey0, lookupKey1, m_iPriceBookID)
                var_PriceAdjustment = var_Price
                pm.SetPriceModValue("Door Knocker Price", var_Price)
                AddPricingHistory("Door Knocker Price", var_Price, i, -1, -1, -1, "=", 7101, var_PriceAdjustment, False)
            End If
            ' Doubles the knocker price when two knockers are chosen and the quantity question is
            ' visible. Example: 45 becomes 90.
            bCondChk = (wi.iPType <> ProductTypes.prtENTRY)
            bCondChk = bCondChk AndAlso (wi.iPType <> ProductTypes.prtROM_FFS) AndAlso _
                            (wi.QV90_Hardware_DoorKnockerQuantityAnswer = "2 (Both Panels)") AndAlso _
                            (IsVisible(wi.Q90_Hardware_DoorKnockerQuantity))
            If (bCondChk) Then
                var_Price = 0.0F
                var_Price += 2
                var_PriceAdjustment = var_Price
                var_Price *= pm.GetPriceModValue("Door Knocker Price")
                pm.SetPriceModValue("Door Knocker Price", var_Price)
                AddPricingHistory("Door Knocker Price", var_Price, i, -1, -1, -1, "x", 17642, var_PriceAdjustment, False)
            End If
            ' Peep-site price is looked up by the peep answer for units that are neither ROM_FFS
            ' nor entry, replacing any earlier value.
            bCondChk = (wi.iPType <> ProductTypes.prtROM_FFS)
            bCondChk = bCondChk AndAlso (wi.iPType <> ProductTypes.prtENTRY)
            If (bCondChk) Then
                lookupKey0 = wi.QV91_Hardware_PeepSiteAnswer
                lookupKey1 = String.Empty
                lookupKey2 = "Peep Site"
                var_Price = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(lookupKey2, "0", lookupKey0, lookupKey1, m_iPriceBookID)
                var_PriceAdjustment = var_Price
                pm.SetPriceModValue("Peep Site Price", var_Price)
                AddPricingHistory("Peep Site Price", var_Price, i, -1, -1, -1, "=", 7102, var_PriceAdjustment, False)
            End If
            bCondChk = (wi.iPType <> ProductTypes.prtENTRY)
            bCondChk = bCondChk AndAlso (wi.iPType <> ProductTypes.prtROM_FFS) AndAlso _
                            (wi.QV92_Hardware_PeepLocationAnswer = "Custom Location") AndAlso _
                            (IsVisible(wi.Q92_Hardware_PeepLocation))
            ' A custom location adds 23 to the looked-up peep price. It sits before the quantity
            ' doubling, so the surcharge is doubled too.
            If (bCondChk) Then
                var_Price = 0.0F
                var_Price += 23
                var_PriceAdjustment = var_Price
                var_Price += pm.GetPriceModValue("Peep Site Price")
                pm.SetPriceModValue("Peep Site Price", var_Price)
                AddPricingHistory("Peep Site Price", var_Price, i, -1, -1, -1, "+", 19625, var_PriceAdjustment, False)
            End If
            bCondChk = (wi.iPType <> ProductTypes.prtENTRY)
            bCondChk = bCondChk AndAlso (wi.iPType <> ProductTypes.prtROM_FFS) AndAlso _
                            (wi.QV93_Hardware_PeepQuantityAnswer = "2 (Both Panels)") AndAlso _
                            (IsVisible(wi.Q93_Hardware_PeepQuantity))
            ' Doubling for two peeps runs last. Example: looked-up 30 plus 23 for a custom
            ' location gives 53, and two peeps make it 106.
            If (bCondChk) Then
                var_Price = 0.0F
                var_Price += 2
                var_PriceAdjustment = var_Price
                var_Price *= pm.GetPriceModValue("Peep Site Price")
                pm.SetPriceModValue("Peep Site Price", var_Price)
                AddPricingHistory("Peep Site Price", var_Price, i, -1, -1, -1, "x", 17641, var_PriceAdjustment, False)
            End If
            ' Any of the four mail-slot prep answers sets a flat 23. This rule has no product-type
            ' restriction.
            bCondChk = (wi.QV94_Hardware_MailSlotAnswer = "Standard Prep for Dr Hahn Slot")
            If Not (bCondChk) Then
                bCondChk = (wi.QV94_Hardware_MailSlotAnswer = "Standard Prep for Weiser Slot")
            End If
            If Not (bCondChk) Then
                bCondChk = (wi.QV94_Hardware_MailSlotAnswer = "Standard Prep for Draft Dodger Slot")
            End If
            If Not (bCondChk) Then
                bCondChk = (wi.QV94_Hardware_MailSlotAnswer = "Custom Prep")
            End If
            If (bCondChk) Then
                var_Price = 0.0F
                var_Price += 23
                var_PriceAdjustment = var_Price
                pm.SetPriceModValue("Mail Slot Price", var_Price)
                AddPricingHistory("Mail Slot Price", var_Price, i, -1, -1, -1, "=", 7103, var_PriceAdjustment, False)
            End If
            ' Only entry units with the installed-mailbox answer get 350. This uses a different
            ' answer from the prep rule above, so the two never both set "Mail Slot Price" for one
            ' window.
            bCondChk = (wi.iPType = ProductTypes.prtENTRY)
            bCondChk = bCondChk AndAlso (wi.iPType <> ProductTypes.prtROM_FFS) AndAlso _
                            (wi.QV94_Hardware_MailSlotAnswer = "Installed Dr Hahn Mailbox")
            If (bCondChk) Then
                var_Price = 0.0F
                var_Price += 350
                var_PriceAdjustment = var_Price
                pm.SetPriceModValue("Mail Slot Price", var_Price)
                AddPricingHistory("Mail Slot Price", var_Price, i, -1, -1, -1, "=", 15132, var_PriceAdjustment, False)
            End If
            ' Custom boring charge, first alternative: the free call-height value equals exactly
            ' 82.625 as a Single comparison, its field is visible, and the bore height is a
            ' visible "Custom Height". ROM_FFS units are excluded.
            bCondChk = (wi.iPType <> ProductTypes.prtROM_FFS) AndAlso _
                            (wi.DV1_CallHeightValue = 82.625F) AndAlso _
                            (IsVisible(wi.D1_CallHeightFree))
            bCondChk = bCondChk AndAlso (wi.QV97_Hardware_BoreHeightAnswer = "Custom Height") AndAlso _
                                (IsVisible(wi.Q97_Hardware_BoreHeight))
            If Not (bCondChk) Then
                ' In these literals "" is an escaped quote, so the stored answer text contains a
                ' single double-quote character between the two numbers. The comparison must match
                ' that exact text.
                bCondChk = (wi.iPType <> ProductTypes.prtROM_FFS) AndAlso _
                                    (wi.DV96_CallHeightAnswer = "79""82.625") AndAlso _
                                    (IsVisible(wi.D96_CallHeight))
                bCondChk = bCondChk AndAlso (wi.QV97_Hardware_BoreHeightAnswer = "Custom Height") AndAlso _
                                    (IsVisible(wi.Q97_Hardware_BoreHeight))
            End If
            If Not (bCondChk) Then
                bCondChk = (wi.iPType <> ProductTypes.prtROM_FFS) AndAlso _
                                    (wi.DV96_CallHeightAnswer = "83""86.625") AndAlso _
                                    (IsVisible(wi.D96_CallHeight))
                bCondChk = bCondChk AndAlso (wi.QV97_Hardware_BoreHeightAnswer = "Custom Height") AndAlso _
                                    (IsVisible(wi.Q97_Hardware_BoreHeight))
            End If
            If Not (bCondChk) Then
                bCondChk = (wi.iPType <> ProductTypes.prtROM_FFS) AndAlso _
                                    (wi.DV96_CallHeightAnswer = "95""98.625") AndAlso _
                                    (IsVisible(wi.D96_CallHeight))
                bCondChk = bCondChk AndAlso (wi.QV97_Hardware_BoreHeightAnswer = "Custom Height") AndAlso _
                                    (IsVisible(wi.Q97_Hardware_BoreHeight))
            End If
            ' Adds 76 to "Custom Boring" rather than setting it. This lets the custom dummy-handle
            ' rule below add its own 76 to the same total.
            If (bCondChk) Then
                var_Price = 0.0F
                var_Price += 76
                var_PriceAdjustment = var_Price
                var_Price += pm.GetPriceModValue("Custom Boring")
                pm.SetPriceModValue("Custom Boring", var_Price)
                AddPricingHistory("Custom Boring", var_Price, i, -1, -1, -1, "+", 19620, var_PriceAdjustment, False)
            End If
            ' Flat 19 for preparing the frame to receive keepers. It requires a non-entry,
            ' non-ROM_FFS unit and a visible, matching answer.
            bCondChk = (wi.iPType <> ProductTypes.prtENTRY) AndAlso _
                            (wi.iPType <> ProductTypes.prtROM_FFS) AndAlso _
                            (wi.QV98_Frame_PrepFrametoreceivekeepersAnswer = "Prep Frame to receive keepers") AndAlso _
                            (IsVisible(wi.Q98_Frame_PrepFrametoreceivekeepers))
            If (bCondChk) Then
                var_Price = 0.0F
                var_Price += 19
                var_PriceAdjustment = var_Price
                pm.SetPriceModValue("Frame prepared to receive keepers charge", var_Price)
                AddPricingHistory("Frame prepared to receive keepers charge", var_Price, i, -1, -1, -1, "=", 24390, var_PriceAdjustment, False)
            End If
            ' Flat 9 for preparing the slab for a latch plate, under the same unit-type and
            ' visibility conditions.
            bCondChk = (wi.iPType <> ProductTypes.prtENTRY) AndAlso _
                            (wi.iPType <> ProductTypes.prtROM_FFS) AndAlso _
                            (wi.QV99_Hardware_PrepSlabforLatchPlateAnswer = "Yes") AndAlso _
                            (IsVisible(wi.Q99_Hardware_PrepSlabforLatchPlate))
            If (bCondChk) Then
                var_Price = 0.0F
                var_Price += 9
                var_PriceAdjustment = var_Price
                pm.SetPriceModValue("Latch with plate preparation charge", var_Price)
                AddPricingHistory("Latch with plate preparation charge", var_Price, i, -1, -1, -1, "=", 24391, var_PriceAdjustment, False)
            End If
            ' The two left/right venting layouts double the latch-plate charge, 9 becoming 18.
            ' This has no type or answer gate of its own, so it multiplies whatever "Latch with
            ' plate preparation charge" the container holds.
            bCondChk = (wi.QV9_UnitType_OperationVentingAnswer = "Left / Fixed / Right")
            If Not (bCondChk) Then
                bCondChk = (wi.QV9_UnitType_OperationVentingAnswer = "Left / Fixed / Fixed / Right")
            End If
            If (bCondChk) Then
                var_Price = 0.0F
                var_Price += 2
                var_PriceAdjustment = var_Price
                var_Price *= pm.GetPriceModValue("Latch with plate preparation charge")
                pm.SetPriceModValue("Latch with plate preparation charge", var_Price)
                AddPricingHistory("Latch with plate preparation charge", var_Price, i, -1, -1, -1, "x", 56383, var_PriceAdjustment, False)
            End If
            ' A visible custom dummy handle adds another 76 to "Custom Boring". Example: a window
            ' that also met the custom-height rule ends at 152.
            bCondChk = (wi.QV100_Hardware_CustomDummyHandleAnswer = "Custom Dummy Handle") AndAlso _
                            (IsVisible(wi.Q100_Hardware_CustomDummyHandle))
            If (bCondChk) Then
                var_Price = 0.0F
                var_Price += 76
                var_PriceAdjustment = var_Price
                var_Price += pm.GetPriceModValue("Custom Boring")
                pm.SetPriceModValue("Custom Boring", var_Price)
                AddPricingHistory("Custom Boring", var_Price, i, -1, -1, -1, "+", 19628, var_PriceAdjustment, False)
            End If
            ' Deadbolt boring is a flat 10 for any listed deadbolt bore requirement on non-entry,
            ' non-ROM_FFS units. The alternatives mix hyphen and en-dash spellings, and each must
            ' match the answer text character for character.
            bCondChk = (wi.iPType <> ProductTypes.prtENTRY) AndAlso _
                            (wi.iPType <> ProductTypes.prtROM_FFS) AndAlso _
                            (wi.QV95_Hardware_BoreRequirementsAnswer = "Dead Bolt - 1 1/2"" - 3 3/4"" CC")
            If Not (bCondChk) Then
                bCondChk = (wi.iPType <> ProductTypes.prtENTRY) AndAlso _
                                    (wi.iPType <> ProductTypes.prtROM_FFS) AndAlso _
                                    (wi.QV95_Hardware_BoreRequirementsAnswer = "Dead bolt – 1 1/2"" diam – 4"" CC")
            End If
            If Not (bCondChk) Then
                bCondChk = (wi.iPType <> ProductTypes.prtENTRY) AndAlso _
                                    (wi.iPType <> ProductTypes.prtROM_FFS) AndAlso _
                                    (wi.QV95_Hardware_BoreRequirementsAnswer = "Dead Bolt - 1 1/2"" - 5 1/2"" CC")
            End If
            If Not (bCondChk) Then
                bCondChk = (wi.iPType <> ProductTypes.prtROM_FFS) AndAlso _
                                    (wi.iPType <> ProductTypes.prtENTRY) AndAlso _
                                    (wi.QV95_Hardware_BoreRequirementsAnswer = "Dead bolt – 1 1/2"" diam – 6"" CC")
            End If
            If Not (bCondChk) Then
                bCondChk = (wi.iPType <> ProductTypes.prtROM_FFS) AndAlso _
                                    (wi.iPType <> ProductTypes.prtENTRY) AndAlso _
                                    (wi.QV95_Hardware_BoreRequirementsAnswer = "Dead bolt – 1 1/2"" diam – 6 1/4"" CC")
            End If
            If Not (bCondChk) Then
                bCondChk = (wi.iPType <> ProductTypes.prtROM_FFS) AndAlso _
                                    (wi.iPType <> ProductTypes.prtENTRY) AndAlso _
                                    (wi.QV95_Hardware_BoreRequirementsAnswer = "Dead Bolt - 2 1/8"" - 3 3/4"" CC")
            End If
            If Not (bCondChk) Then
                bCondChk = (wi.iPType <> ProductTypes.prtROM_FFS) AndAlso _
                                    (wi.iPType <> ProductTypes.prtENTRY) AndAlso _
                                    (wi.QV95_Hardware_BoreRequirementsAnswer = "Dead bolt – 2 1/8"" diam – 4"" CC")
            End If
            If Not (bCondChk) Then
                bCondChk = (wi.iPType <> ProductTypes.prtENTRY) AndAlso _
                                    (wi.iPType <> ProductTypes.prtROM_FFS) AndAlso _
                                    (wi.QV95_Hardware_BoreRequirementsAnswer = "Dead Bolt - 2 1/8"" - 5 1/2"" CC")
            End If
            If Not (bCondChk) Then
                bCondChk = (wi.iPType <> ProductTypes.prtROM_FFS) AndAlso _
                                    (wi.iPType <> ProductTypes.prtENTRY) AndAlso _
                                    (wi.QV95_Hardware_BoreRequirementsAnswer = "Dead bolt – 2 1/8"" diam – 6"" CC")
            End If
            If Not (bCondChk) Then
                bCondChk = (wi.iPType <> ProductTypes.prtENTRY) AndAlso _
                                    (wi.iPType <> ProductTypes.prtROM_FFS) AndAlso _
                                    (wi.QV95_Hardware_BoreRequirementsAnswer = "Dead bolt – 2 1/8"" diam – 6 1/4"" CC")
            End If
            If Not (bCondChk) Then
                ' The "Custom" bore requirement counts only when a deadbolt diameter other than
                ' "None" was also given.
                bCondChk = (wi.iPType <> ProductTypes.prtROM_FFS) AndAlso _
                                    (wi.iPType <> ProductTypes.prtENTRY) AndAlso _
                                    (wi.QV95_Hardware_BoreRequirementsAnswer = "Custom") AndAlso _
                                    (wi.QV101_Hardware_DeadboltdiameterAnswer <> "None")
            End If
            ' Sets rather than adds, so a matched deadbolt bore requirement always leaves exactly
            ' 10 before the semi-active doubling below.
            If (bCondChk) Then
                var_Price = 0.0F
                var_Price += 10
                var_PriceAdjustment = var_Price
                pm.SetPriceModValue("Deadbolt Boring", var_Price)
                AddPricingHistory("Deadbolt Boring", var_Price, i, -1, -1, -1, "=", 34019, var_PriceAdjustment, False)
            End If
            ' Any listed semi-active panel bore requirement, including "Custom" without a diameter
            ' check, doubles the deadbolt boring charge. Example: 10 becomes 20. When no deadbolt
            ' rule fired for this window, it multiplies the value already held.
            bCondChk = (wi.iPType <> ProductTypes.prtENTRY) AndAlso _
                            (wi.iPType <> ProductTypes.prtROM_FFS) AndAlso _
                            (wi.QV102_Hardware_SemiActivePanelBoreRequirementsAnswer = "Dead Bolt - 1 1/2"" - 3 3/4"" CC")
            If Not (bCondChk) Then
                bCondChk = (wi.iPType <> ProductTypes.prtENTRY) AndAlso _
                                    (wi.iPType <> ProductTypes.prtROM_FFS) AndAlso _
                                    (wi.QV102_Hardware_SemiActivePanelBoreRequirementsAnswer = "Dead bolt – 1 1/2"" diam – 4"" CC")
            End If
            If Not (bCondChk) Then
                bCondChk = (wi.iPType <> ProductTypes.prtENTRY) AndAlso _
                                    (wi.iPType <> ProductTypes.prtROM_FFS) AndAlso _
                                    (wi.QV102_Hardware_SemiActivePanelBoreRequirementsAnswer = "Dead Bolt - 1 1/2"" - 5 1/2"" CC")
            End If
            If Not (bCondChk) Then
                bCondChk = (wi.iPType <> ProductTypes.prtENTRY) AndAlso _
                                    (wi.iPType <> ProductTypes.prtROM_FFS) AndAlso _
                                    (wi.QV102_Hardware_SemiActivePanelBoreRequirementsAnswer = "Dead bolt – 1 1/2"" diam – 6"" CC")
            End If
            If Not (bCondChk) Then
                bCondChk = (wi.iPType <> ProductTypes.prtENTRY) AndAlso _
                                    (wi.iPType <> ProductTypes.prtROM_FFS) AndAlso _
                                    (wi.QV102_Hardware_SemiActivePanelBoreRequirementsAnswer = "Dead bolt – 1 1/2"" diam – 6 1/4"" CC")
            End If
            If Not (bCondChk) Then
                bCondChk = (wi.iPType <> ProductTypes.prtENTRY) AndAlso _
                                    (wi.iPType <> ProductTypes.prtROM_FFS) AndAlso _
                                    (wi.QV102_Hardware_SemiActivePanelBoreRequirementsAnswer = "Dead Bolt - 2 1/8"" - 3 3/4"" CC")
            End If
            If Not (bCondChk) Then
                bCondChk = (wi.iPType <> ProductTypes.prtENTRY) AndAlso _
                                    (wi.iPType <> ProductTypes.prtROM_FFS) AndAlso _
                                    (wi.QV102_Hardware_SemiActivePanelBoreRequirementsAnswer = "Dead bolt – 2 1/8"" diam – 4"" CC")
            End If
            If Not (bCondChk) Then
                bCondChk = (wi.iPType <> ProductTypes.prtENTRY) AndAlso _
                                    (wi.iPType <> ProductTypes.prtROM_FFS) AndAlso _
                                    (wi.QV102_Hardware_SemiActivePanelBoreRequirementsAnswer = "Dead Bolt - 2 1/8"" - 5 1/2"" CC")
            End If
            If Not (bCondChk) Then
                bCondChk = (wi.iPType <> ProductTypes.prtENTRY) AndAlso _
                                    (wi.iPType <> ProductTypes.prtROM_FFS) AndAlso _
                                    (wi.QV102_Hardware_SemiActivePanelBoreRequirementsAnswer = "Dead bolt – 2 1/8"" diam – 6"" CC")
            End If
            If Not (bCondChk) Then
                bCondChk = (wi.iPType <> ProductTypes.prtENTRY) AndAlso _
                                    (wi.iPType <> ProductTypes.prtROM_FFS) AndAlso _
                                    (wi.QV102_Hardware_SemiActivePanelBoreRequirementsAnswer = "Dead bolt – 2 1/8"" diam – 6 1/4"" CC")
            End If
            If Not (bCondChk) Then
                bCondChk = (wi.iPType <> ProductTypes.prtENTRY) AndAlso _
                                    (wi.iPType <> ProductTypes.prtROM_FFS) AndAlso _
                                    (wi.QV102_Hardware_SemiActivePanelBoreRequirementsAnswer = "Custom")
            End If
            If (bCondChk) Then
                var_Price = 0.0F
                var_Price += 2
                var_PriceAdjustment = var_Price
                var_Price *= pm.GetPriceModValue("Deadbolt Boring")
                pm.SetPriceModValue("Deadbolt Boring", var_Price)
                AddPricingHistory("Deadbolt Boring", var_Price, i, -1, -1, -1, "x", 34021, var_PriceAdjustment, False)
            End If
        Next i
        ' After the loop the first window, grille-app and window-set entries stand for the whole
        ' order. lWinInfos, lGaInfos and lWsInfos must each be non-empty, or indexing 0 throws
        ' IndexOutOfRangeException.
        wi = lWinInfos(0)
        gai = lGaInfos(0)
        wsi = lWsInfos(0)
        ' The Level 40 package is decided once from the first window's answer, not per window.
        bCondChk = (wi.QV103_Hardware_Level40SecurityPackageAnswer = "Level 40 Security Package")
        If (bCondChk) Then
            ' The base product type and configuration are converted with CInt and stored in string
            ' keys. Option Strict Off turns each into its decimal text for the lookup.
            lookupKey0 = CInt(wi.iBasePType)
            lookupKey1 = CInt(wi.iPConf)
            lookupKey2 = "Level 40 Security Package"
            var_Price = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(lookupKey2, "0", lookupKey0, lookupKey1, m_iPriceBookID)
            var_PriceAdjustment = var_Price
            ' Stored in m_CommonPriceMods, not a unit container. History receives -1 where the
            ' loop passed the window index.
            m_CommonPriceMods.SetPriceModValue("Level 40 Security Package", var_Price)
            AddPricingHistory("Level 40 Security Package", var_Price, -1, -1, -1, -1, "=", 56364, var_PriceAdjustment, False)
        End If
    End Sub
#End Region
#End Region

#End Region 'Begin Pricing Scripts

End Class
