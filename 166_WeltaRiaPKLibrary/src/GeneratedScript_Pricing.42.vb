' Builds the price modifiers for one PB4 window or door unit by walking a tree of branches keyed
' on the unit's question answers, product type and frame sizes. GeneratePriceMods_PB4_R59562 is
' the entry point: it dispatches to sub-routines by series, door model and product type, and it
' writes the fixed lock adders itself. The series 5 path goes through R56134 into R60229, which
' adds width-based glass adders and routes on jamb depth to R59428. R59428 then picks one of three
' base-price band tables by frame height, and each table picks a band by frame width. Every leaf
' calls winPMC.SetPriceModValue and then AddPricingHistory with the same name and amount, so the
' container and the history stay paired.
Imports WeltaRia.Data
Imports WeltaRia.PKInterface
Imports WeltaRia.Interface
Partial Public Class GeneratedScript_Pricing
  Inherits NonCS_Pricing

    ''' <summary>
    ''' Entry point for PB4 hardware pricing. The first three checks are independent Ifs, so a
    ''' series 5 unit whose door model is also listed runs both routines. The lock adders come next,
    ''' and then exactly one patio routine runs because the last two conditions are complements on
    ''' iPType.
    ''' </summary>
    <ParadigmPlus.JitInPKCachingAttribute()> _
       Private Sub GeneratePriceMods_PB4_R59562(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

    ' Single scratch values reused by every branch. Each branch resets dControlOrigPB4 to zero
    ' before adding its constant, so nothing carries over between branches. dControlPB4 is a copy
    ' passed as its own argument to AddPricingHistory.
    Dim dControlOrigPB4 As Single
    Dim dControlPB4 As Single


    ' Only series 5 reaches R56134, and through it the base-price and glass logic in R60229. Other
    ' series skip this path.
    If (winProps.iSeriesID = 5) Then

      ' P&B Hardware Dropdown List
      Call GeneratePriceMods_PB4_R56134(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    ' Exact, case-sensitive string matches. A model answer with different spacing or casing
    ' matches none of these lists and no model-specific hardware routine runs.
    If (winProps.QV2_Garden_DoorModelAnswer = "Impression") OrElse (winProps.QV2_Garden_DoorModelAnswer = "Plus") OrElse (winProps.QV2_Garden_DoorModelAnswer = "WS") Then

      ' P&B WS Hardware Dropdown List
      Call GeneratePriceMods_PB4_R56135(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    If (winProps.QV2_Garden_DoorModelAnswer = "Select") OrElse (winProps.QV2_Garden_DoorModelAnswer = "Pro") OrElse (winProps.QV2_Garden_DoorModelAnswer = "Extra") OrElse (winProps.QV2_Garden_DoorModelAnswer = "Deluxe") Then

      ' PB2/PB3 Hardware Dropdown List
      Call GeneratePriceMods_PB4_R59594(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    ' Each lock adder needs both the answer and the visibility of its question. A stale answer on
    ' a hidden question therefore adds nothing. Example: Regular Backplate with With Keylock, both
    ' visible, gives Keylock = 24. Regular Backplate with No Key Lock matches no branch here.
    If (winProps.QV11_Hardware_LockTypeAnswer = "Standard w/ Regular Backplate") AndAlso (IsVisible(winProps.Q11_Hardware_LockType)) AndAlso (winProps.QV12_Hardware_KeyedOptionAnswer = "With Keylock") AndAlso (IsVisible(winProps.Q12_Hardware_KeyedOption)) Then

      ' Add Keylock Option
      dControlOrigPB4 = 0.0!
      ' The amount is a flat constant added to zero, not looked up, so changing the price means
      ' editing this literal and the matching one in the history call stays in step automatically.
      dControlOrigPB4 = dControlOrigPB4 + 24
      dControlPB4 = dControlOrigPB4
      ' The price mod is written before the history entry. Both calls use the same name and value
      ' so the recorded history matches what the container holds.
      winPMC.SetPriceModValue("Keylock", dControlOrigPB4)
      Me.AddPricingHistory("Keylock", dControlOrigPB4, iUnit, -1, SubUnitTypes.sutNone, -1, "=", 38062, dControlPB4, False)
    End If

    ' The four lock-type and keyed-option combinations tested here and below are mutually
    ' exclusive, so at most one of the Keylock, D No Keylock, D With Keylock or Mortise No Keylock
    ' adders is set per call.
    If (winProps.QV11_Hardware_LockTypeAnswer = "Standard w/ ""D"" Backplate") AndAlso (IsVisible(winProps.Q11_Hardware_LockType)) AndAlso (winProps.QV12_Hardware_KeyedOptionAnswer = "No Key Lock") AndAlso (IsVisible(winProps.Q12_Hardware_KeyedOption)) Then

      ' D No Key Lock Option
      dControlOrigPB4 = 0.0!
      dControlOrigPB4 = dControlOrigPB4 + 12
      dControlPB4 = dControlOrigPB4
      winPMC.SetPriceModValue("D No Keylock", dControlOrigPB4)
      Me.AddPricingHistory("D No Keylock", dControlOrigPB4, iUnit, -1, SubUnitTypes.sutNone, -1, "=", 38054, dControlPB4, False)
    End If

    If (winProps.QV11_Hardware_LockTypeAnswer = "Standard w/ ""D"" Backplate") AndAlso (IsVisible(winProps.Q11_Hardware_LockType)) AndAlso (winProps.QV12_Hardware_KeyedOptionAnswer = "With Keylock") AndAlso (IsVisible(winProps.Q12_Hardware_KeyedOption)) Then

      ' D With Keylock Option
      dControlOrigPB4 = 0.0!
      dControlOrigPB4 = dControlOrigPB4 + 36
      dControlPB4 = dControlOrigPB4
      winPMC.SetPriceModValue("D With Keylock", dControlOrigPB4)
      Me.AddPricingHistory("D With Keylock", dControlOrigPB4, iUnit, -1, SubUnitTypes.sutNone, -1, "=", 38057, dControlPB4, False)
    End If

    ' Mortise One Point without a key lock ignores the lock colour, so it adds 60 whatever Q13
    ' says. The keyed Mortise branches below do depend on colour.
    If (winProps.QV11_Hardware_LockTypeAnswer = "Mortise One Point") AndAlso (IsVisible(winProps.Q11_Hardware_LockType)) AndAlso (winProps.QV12_Hardware_KeyedOptionAnswer = "No Key Lock") AndAlso (IsVisible(winProps.Q12_Hardware_KeyedOption)) Then

      ' Mortise No Keylock Option
      dControlOrigPB4 = 0.0!
      dControlOrigPB4 = dControlOrigPB4 + 60
      dControlPB4 = dControlOrigPB4
      winPMC.SetPriceModValue("Mortise No Keylock", dControlOrigPB4)
      Me.AddPricingHistory("Mortise No Keylock", dControlOrigPB4, iUnit, -1, SubUnitTypes.sutNone, -1, "=", 38066, dControlPB4, False)
    End If

    ' Three branches below all write the same Mortise With Keylock name. They differ only by lock
    ' colour answer, so for a given unit at most one matches. Color Match gives 82, the three
    ' listed colours give 116, and Brass PVD Finish gives 296. Any other colour sets no keyed
    ' mortise adder.
    If (winProps.QV11_Hardware_LockTypeAnswer = "Mortise One Point") AndAlso (IsVisible(winProps.Q11_Hardware_LockType)) AndAlso (winProps.QV13_Hardware_LockColorAnswer = "Color Match") AndAlso (IsVisible(winProps.Q13_Hardware_LockColor)) AndAlso (winProps.QV12_Hardware_KeyedOptionAnswer = "With Keylock") AndAlso (IsVisible(winProps.Q12_Hardware_KeyedOption)) Then

      ' Add Mortise With Keylock Price Mod (QID: 19089)
      dControlOrigPB4 = 0.0!
      dControlOrigPB4 = dControlOrigPB4 + 82
      dControlPB4 = dControlOrigPB4
      winPMC.SetPriceModValue("Mortise With Keylock", dControlOrigPB4)
      Me.AddPricingHistory("Mortise With Keylock", dControlOrigPB4, iUnit, -1, SubUnitTypes.sutNone, -1, "=", 38069, dControlPB4, False)
    End If

    ' VB's AndAlso binds tighter than OrElse, so this reads as three complete And-groups joined by
    ' Or, one per colour: Brass, Brushed Chrome, or the exterior-colour/brass-plated option. Each
    ' group repeats the lock-type, keyed-option and visibility checks.
    If (winProps.QV11_Hardware_LockTypeAnswer = "Mortise One Point") AndAlso (IsVisible(winProps.Q11_Hardware_LockType)) AndAlso (winProps.QV13_Hardware_LockColorAnswer = "Brass") AndAlso (IsVisible(winProps.Q13_Hardware_LockColor)) AndAlso (winProps.QV12_Hardware_KeyedOptionAnswer = "With Keylock") AndAlso (IsVisible(winProps.Q12_Hardware_KeyedOption)) OrElse (winProps.QV11_Hardware_LockTypeAnswer = "Mortise One Point") AndAlso (IsVisible(winProps.Q11_Hardware_LockType)) AndAlso (winProps.QV13_Hardware_LockColorAnswer = "Brushed Chrome") AndAlso (IsVisible(winProps.Q13_Hardware_LockColor)) AndAlso (winProps.QV12_Hardware_KeyedOptionAnswer = "With Keylock") AndAlso (IsVisible(winProps.Q12_Hardware_KeyedOption)) OrElse (winProps.QV11_Hardware_LockTypeAnswer = "Mortise One Point") AndAlso (IsVisible(winProps.Q11_Hardware_LockType)) AndAlso (winProps.QV13_Hardware_LockColorAnswer = "Door Exterior Color / Brass Plated Interior") AndAlso (IsVisible(winProps.Q13_Hardware_LockColor)) AndAlso (winProps.QV12_Hardware_KeyedOptionAnswer = "With Keylock") AndAlso (IsVisible(winProps.Q12_Hardware_KeyedOption)) Then

      ' Add Mortise With Keylock Price Mod (QID: 29594)
      dControlOrigPB4 = 0.0!
      dControlOrigPB4 = dControlOrigPB4 + 116
      dControlPB4 = dControlOrigPB4
      winPMC.SetPriceModValue("Mortise With Keylock", dControlOrigPB4)
      Me.AddPricingHistory("Mortise With Keylock", dControlOrigPB4, iUnit, -1, SubUnitTypes.sutNone, -1, "=", 38079, dControlPB4, False)
    End If

    If (winProps.QV11_Hardware_LockTypeAnswer = "Mortise One Point") AndAlso (IsVisible(winProps.Q11_Hardware_LockType)) AndAlso (winProps.QV13_Hardware_LockColorAnswer = "Brass PVD Finish") AndAlso (IsVisible(winProps.Q13_Hardware_LockColor)) AndAlso (winProps.QV12_Hardware_KeyedOptionAnswer = "With Keylock") AndAlso (IsVisible(winProps.Q12_Hardware_KeyedOption)) Then

      ' Add Mortise With Keylock Price Mod (QID: 38094)
      dControlOrigPB4 = 0.0!
      dControlOrigPB4 = dControlOrigPB4 + 296
      dControlPB4 = dControlOrigPB4
      winPMC.SetPriceModValue("Mortise With Keylock", dControlOrigPB4)
      Me.AddPricingHistory("Mortise With Keylock", dControlOrigPB4, iUnit, -1, SubUnitTypes.sutNone, -1, "=", 38094, dControlPB4, False)
    End If

    ' ptWDPG units get R60242 and all other product types get R60238. The two conditions are exact
    ' complements, so one and only one runs.
    If (winProps.iPType = ProductTypes.ptWDPG) Then

      ' Patio Door Hardware Prices
      Call GeneratePriceMods_PB4_R60242(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    If (Not (winProps.iPType = ProductTypes.ptWDPG)) Then

      ' Active Patio Hardware Prices
      Call GeneratePriceMods_PB4_R60238(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
  End Sub

    ''' <summary>
    ''' Splits series 5 pricing on product type. Non-ptWDPG units take the R60229 path that sets the
    ''' base price and glass adders. ptWDPG units go to R60038 instead, so they never reach the
    ''' base-price tables in this file.
    ''' </summary>
    <ParadigmPlus.JitInPKCachingAttribute()> _
       Private Sub GeneratePriceMods_PB4_R56134(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

    If (Not (winProps.iPType = ProductTypes.ptWDPG)) Then

      ' J Hardware Prices
      Call GeneratePriceMods_PB4_R60229(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    If (winProps.iPType = ProductTypes.ptWDPG) Then

      ' P&B Hardware Prices
      Call GeneratePriceMods_PB4_R60038(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
  End Sub

    ''' <summary>
    ''' Adds the jamb-depth route and the glass adders for non-ptWDPG series 5 units. The jamb and
    ''' glass checks are independent Ifs, so a unit can receive both a base price and a glass adder.
    ''' </summary>
    <ParadigmPlus.JitInPKCachingAttribute()> _
       Private Sub GeneratePriceMods_PB4_R60229(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

    Dim dControlOrigPB4 As Single
    Dim dControlPB4 As Single


    ' Only the exact answer "5 3/8"" (the doubled quote is one inch mark) leads to the height and
    ' width base-price tables in this file. Any other depth answer, including an empty one, sets
    ' no base price here.
    If (winProps.QV7_Frame_BaseJambDepthAnswer = "5 3/8""") Then

      ' Base Jamb Depth != 4 9/16" Adder
      Call GeneratePriceMods_PB4_R59428(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    ' Either of the two deeper jamb answers is routed to R59442. It is exclusive with the branch
    ' above because the answer can hold only one value.
    If (winProps.QV7_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV7_Frame_BaseJambDepthAnswer = "7 1/4""") Then

      ' Base Jamb Depth != 4 5/8" Adder
      Call GeneratePriceMods_PB4_R59442(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    ' Matches any visible glass answer containing "Low" in any case, except the exact V-Groove
    ' answer. The IsNullOrEmpty check comes before IndexOf so a Nothing answer short-circuits
    ' instead of throwing. Comparing Nothing with = in VB does not throw.
    If (Not (winProps.QV4_Glass_GlassTypeAnswer = "V-Groove, Low-E/Argon")) AndAlso (IsVisible(winProps.Q4_Glass_GlassType)) AndAlso (Not String.IsNullOrEmpty(winProps.QV4_Glass_GlassTypeAnswer)) AndAlso (winProps.QV4_Glass_GlassTypeAnswer.IndexOf("Low", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso (IsVisible(winProps.Q4_Glass_GlassType)) Then

      ' Convert PDS Into Pricing Engine LowE Argon Price Mod
      dControlOrigPB4 = winPMC.ContainingUnit.Width
      ' The unit width is fed into a pricing-dimension lookup against the current price book, and
      ' the returned amount replaces the width in the same variable. DirectCast requires this
      ' object to be a VSAPKLibrary at runtime or it throws InvalidCastException.
      dControlOrigPB4 = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider Ren S2 Glass Option Low E", "0", dControlOrigPB4, 0, Nothing, m_iPriceBookID)
      dControlPB4 = dControlOrigPB4
      winPMC.SetPriceModValue("Low E Argon Glass", dControlOrigPB4)
      Me.AddPricingHistory("Low E Argon Glass", dControlOrigPB4, iUnit, -1, SubUnitTypes.sutNone, -1, "=", 60228, dControlPB4, False)
    End If

    ' Exact match only, and no visibility check, unlike the Low-E branch above. The two glass
    ' branches never both fire because the one above excludes this answer.
    If (winProps.QV4_Glass_GlassTypeAnswer = "V-Groove, Low-E/Argon") Then

      ' V-Groove LowE Argon Price Mod
      dControlOrigPB4 = winPMC.ContainingUnit.Width
      ' Same width-driven lookup as the Low-E branch but against the V-Groove table. The result is
      ' stored under V-Groove Glass rather than Low E Argon Glass.
      dControlOrigPB4 = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider Odyssey Glass Option V-Groove", "0", dControlOrigPB4, 0, Nothing, m_iPriceBookID)
      dControlPB4 = dControlOrigPB4
      winPMC.SetPriceModValue("V-Groove Glass", dControlOrigPB4)
      Me.AddPricingHistory("V-Groove Glass", dControlOrigPB4, iUnit, -1, SubUnitTypes.sutNone, -1, "=", 59425, dControlPB4, False)
    End If
  End Sub

    ''' <summary>
    ''' Chooses a base-price table by frame height. The bands are (0, 71.375], (71.375, 79.1875] and
    ''' (79.1875, 81.1875], each with the lower bound exclusive. A height of zero or less, or above
    ''' 81.1875, calls no table and sets no base price.
    ''' </summary>
    <ParadigmPlus.JitInPKCachingAttribute()> _
       Private Sub GeneratePriceMods_PB4_R59428(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


    ' Example: a height of 71.375 falls in this band. 71.38 fails here and is caught by the next
    ' band.
    If (winProps.DV8_FrameHeightValue <= 71.375!) AndAlso (winProps.DV8_FrameHeightValue > 0) Then

      ' Base Width <= 23
      Call GeneratePriceMods_PB4_R59429(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    If (winProps.DV8_FrameHeightValue <= 79.1875!) AndAlso (winProps.DV8_FrameHeightValue > 71.375!) Then

      ' Base Width > 23 to <= 31
      Call GeneratePriceMods_PB4_R59432(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    ' The last band is only two inches wide. Example: 80 goes to R59437, and 81.2 matches nothing.
    If (winProps.DV8_FrameHeightValue > 79.1875!) AndAlso (winProps.DV8_FrameHeightValue <= 81.1875!) Then

      ' Base Width > 31 to <= 32
      Call GeneratePriceMods_PB4_R59437(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
  End Sub

    ''' <summary>
    ''' Base price for the lowest height band, picked by frame width. The three width bands cover
    ''' (0, 104.1875] and give 854, 920 or 1702. A width above 104.1875, or a hidden width field,
    ''' sets no base price.
    ''' </summary>
    <ParadigmPlus.JitInPKCachingAttribute()> _
       Private Sub GeneratePriceMods_PB4_R59429(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


    Dim dControlOrigPB4 As Single
    Dim dControlPB4 As Single


    ' Every band needs D9_FrameWidthFree visible, so the width value alone never decides the
    ' price. Example: width 50 with the field visible gives Base Price = 854.
    If (winProps.DV9_FrameWidthValue > 0) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 59.375!) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) Then

      ' Base Width > 17 to <= 50
      ' Base Width <= 23
      dControlOrigPB4 = 0.0!
      dControlOrigPB4 = dControlOrigPB4 + 854
      dControlPB4 = dControlOrigPB4
      winPMC.SetPriceModValue("Base Price", dControlOrigPB4)
      Me.AddPricingHistory("Base Price", dControlOrigPB4, iUnit, -1, SubUnitTypes.sutNone, -1, "=", 59427, dControlPB4, False)
    End If

    ' The lower bound is strict and matches the upper bound above, so 59.375 prices at 854 and
    ' 59.38 at 920.
    If (winProps.DV9_FrameWidthValue > 59.375!) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 70.375!) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) Then

      ' Base Width > 50 to <= 59
      ' Base Width <= 23
      dControlOrigPB4 = 0.0!
      dControlOrigPB4 = dControlOrigPB4 + 920
      dControlPB4 = dControlOrigPB4
      winPMC.SetPriceModValue("Base Price", dControlOrigPB4)
      Me.AddPricingHistory("Base Price", dControlOrigPB4, iUnit, -1, SubUnitTypes.sutNone, -1, "=", 59430, dControlPB4, False)
    End If

    ' This band is wider than in the other two tables, so a width of 90 here gives 1702. In R59432
    ' the same width gives 1722.
    If (winProps.DV9_FrameWidthValue > 70.375!) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 104.1875!) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) Then

      ' Base Width > 50 to <= 59
      ' Base Width <= 23
      dControlOrigPB4 = 0.0!
      dControlOrigPB4 = dControlOrigPB4 + 1702
      dControlPB4 = dControlOrigPB4
      winPMC.SetPriceModValue("Base Price", dControlOrigPB4)
      Me.AddPricingHistory("Base Price", dControlOrigPB4, iUnit, -1, SubUnitTypes.sutNone, -1, "=", 59456, dControlPB4, False)
    End If
  End Sub

    ''' <summary>
    ''' Base price for the middle height band. It has six width bands up to 123.625, and the first
    ''' two amounts are the same as in R59429. Widths above 123.625 set no base price.
    ''' </summary>
    <ParadigmPlus.JitInPKCachingAttribute()> _
       Private Sub GeneratePriceMods_PB4_R59432(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


    Dim dControlOrigPB4 As Single
    Dim dControlPB4 As Single


    ' Each band is half-open, (low, high], and shares its edges with its neighbours. At most one
    ' of these six branches matches a given width.
    If (winProps.DV9_FrameWidthValue > 0) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 59.375!) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) Then

      ' Base Width > 17 to <= 50
      ' Base Width <= 23
      dControlOrigPB4 = 0.0!
      dControlOrigPB4 = dControlOrigPB4 + 854
      dControlPB4 = dControlOrigPB4
      winPMC.SetPriceModValue("Base Price", dControlOrigPB4)
      Me.AddPricingHistory("Base Price", dControlOrigPB4, iUnit, -1, SubUnitTypes.sutNone, -1, "=", 59433, dControlPB4, False)
    End If

    If (winProps.DV9_FrameWidthValue > 59.375!) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 70.375!) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) Then

      ' Base Width > 50 to <= 59
      ' Base Width <= 23
      dControlOrigPB4 = 0.0!
      dControlOrigPB4 = dControlOrigPB4 + 920
      dControlPB4 = dControlOrigPB4
      winPMC.SetPriceModValue("Base Price", dControlOrigPB4)
      Me.AddPricingHistory("Base Price", dControlOrigPB4, iUnit, -1, SubUnitTypes.sutNone, -1, "=", 59431, dControlPB4, False)
    End If

    ' Example: width 80 falls in (70.375, 83.375] and gives Base Price = 1206.
    If (winProps.DV9_FrameWidthValue > 70.375!) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 83.375!) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) Then

      ' Base Width > 59 to <= 70
      ' Base Width <= 23
      dControlOrigPB4 = 0.0!
      dControlOrigPB4 = dControlOrigPB4 + 1206
      dControlPB4 = dControlOrigPB4
      winPMC.SetPriceModValue("Base Price", dControlOrigPB4)
      Me.AddPricingHistory("Base Price", dControlOrigPB4, iUnit, -1, SubUnitTypes.sutNone, -1, "=", 59434, dControlPB4, False)
    End If

    ' Example: width 90 falls in (83.375, 94.25] and gives 1722.
    If (winProps.DV9_FrameWidthValue > 83.375!) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 94.25!) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) Then

      ' Base Width > 70 to <= 83
      ' Base Width <= 23
      dControlOrigPB4 = 0.0!
      dControlOrigPB4 = dControlOrigPB4 + 1722
      dControlPB4 = dControlOrigPB4
      winPMC.SetPriceModValue("Base Price", dControlOrigPB4)
      Me.AddPricingHistory("Base Price", dControlOrigPB4, iUnit, -1, SubUnitTypes.sutNone, -1, "=", 59435, dControlPB4, False)
    End If

    ' This band pays 1702, less than the band below it. Price does not rise steadily with width,
    ' so each amount must be checked on its own when editing.
    If (winProps.DV9_FrameWidthValue > 94.25!) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 104.1875!) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) Then

      ' Base Width > 83 to <= 93
      ' Base Width <= 23
      dControlOrigPB4 = 0.0!
      dControlOrigPB4 = dControlOrigPB4 + 1702
      dControlPB4 = dControlOrigPB4
      winPMC.SetPriceModValue("Base Price", dControlOrigPB4)
      Me.AddPricingHistory("Base Price", dControlOrigPB4, iUnit, -1, SubUnitTypes.sutNone, -1, "=", 59457, dControlPB4, False)
    End If

    ' This top band is the only one reaching past 104.1875. At 123.625 it gives 1868, and any
    ' wider width gets no base price.
    If (winProps.DV9_FrameWidthValue > 104.1875!) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 123.625!) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) Then

      ' Base Width > 93 to <= 104
      ' Base Width <= 23
      dControlOrigPB4 = 0.0!
      dControlOrigPB4 = dControlOrigPB4 + 1868
      dControlPB4 = dControlOrigPB4
      winPMC.SetPriceModValue("Base Price", dControlOrigPB4)
      Me.AddPricingHistory("Base Price", dControlOrigPB4, iUnit, -1, SubUnitTypes.sutNone, -1, "=", 59458, dControlPB4, False)
    End If
  End Sub

    ''' <summary>
    ''' Base price for the tallest height band (79.1875, 81.1875]. Its width bands match R59432, but
    ''' the two narrowest pay 868 and 932 instead of 854 and 920.
    ''' </summary>
    <ParadigmPlus.JitInPKCachingAttribute()> _
       Private Sub GeneratePriceMods_PB4_R59437(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


    Dim dControlOrigPB4 As Single
    Dim dControlPB4 As Single


    ' Example: a height of 80 and a width of 40 give Base Price = 868, not the 854 the lower
    ' height tables give.
    If (winProps.DV9_FrameWidthValue > 0) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 59.375!) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) Then

      ' Base Width > 17 to <= 50
      ' Base Width <= 23
      dControlOrigPB4 = 0.0!
      dControlOrigPB4 = dControlOrigPB4 + 868
      dControlPB4 = dControlOrigPB4
      winPMC.SetPriceModValue("Base Price", dControlOrigPB4)
      Me.AddPricingHistory("Base Price", dControlOrigPB4, iUnit, -1, SubUnitTypes.sutNone, -1, "=", 59436, dControlPB4, False)
    End If

    ' The strict lower bound puts exactly 59.375 in the band above, at 868, and 60 here at 932.
    If (winProps.DV9_FrameWidthValue > 59.375!) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 70.375!) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) Then

      ' Base Width > 50 to <= 59
      ' Base Width <= 23
      dControlOrigPB4 = 0.0!
      dControlOrigPB4 = dControlOrigPB4 + 932
      dControlPB4 = dControlOrigPB4
      winPMC.SetPriceModValue("Base Price", dControlOrigPB4)
      Me.AddPricingHistory("Base Price", dControlOrigPB4, iUnit, -1, SubUnitTypes.sutNone, -1, "=", 59438, dControlPB4, False)
    End If

    ' From this band up the amounts are the same as in R59432: 1206, 1722, 1702 and 1868.
    If (winProps.DV9_FrameWidthValue > 70.375!) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 83.375!) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) Then

      ' Base Width > 59 to <= 70
      ' Base Width <= 23
      dControlOrigPB4 = 0.0!
      dControlOrigPB4 = dControlOrigPB4 + 1206
      dControlPB4 = dControlOrigPB4
      winPMC.SetPriceModValue("Base Price", dControlOrigPB4)
      Me.AddPricingHistory("Base Price", dControlOrigPB4, iUnit, -1, SubUnitTypes.sutNone, -1, "=", 59439, dControlPB4, False)
    End If

    If (winProps.DV9_FrameWidthValue > 83.375!) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 94.25!) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) Then

      ' Base Width > 70 to <= 83
      ' Base Width <= 23
      dControlOrigPB4 = 0.0!
      dControlOrigPB4 = dControlOrigPB4 + 1722
      dControlPB4 = dControlOrigPB4
      winPMC.SetPriceModValue("Base Price", dControlOrigPB4)
      Me.AddPricingHistory("Base Price", dControlOrigPB4, iUnit, -1, SubUnitTypes.sutNone, -1, "=", 59440, dControlPB4, False)
    End If

    If (winProps.DV9_FrameWidthValue > 94.25!) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 104.1875!) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) Then

      ' Base Width > 83 to <= 93
      ' Base Width <= 23
      dControlOrigPB4 = 0.0!
      dControlOrigPB4 = dControlOrigPB4 + 1702
      dControlPB4 = dControlOrigPB4
      winPMC.SetPriceModValue("Base Price", dControlOrigPB4)
      Me.AddPricingHistory("Base Price", dControlOrigPB4, iUnit, -1, SubUnitTypes.sutNone, -1, "=", 59459, dControlPB4, False)
    End If

    If (winProps.DV9_FrameWidthValue > 104.1875!) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 123.625!) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) Then

      ' Base Width > 93 to <= 104
      ' Base Width <= 23
      dControlOrigPB4 = 0.0!
      dControlOrigPB4 = dControlOrigPB4 + 1868
      dControlPB4 = dControlOrigPB4
      winPMC.SetPriceModValue("Base Price", dControlOrigPB4)
      Me.AddPricingHistory("Base Price", dControlOrigPB4, iUnit, -1, SubUnitTypes.sutNone, -1, "=", 59460, dControlPB4, False)
    End If
  End Sub

End Class
