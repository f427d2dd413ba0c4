' Builds the price modifiers for one window unit by walking a tree of rule methods. Each rule
' tests answers and visibility flags on winProps, then either calls a deeper rule or writes a
' named amount into winPMC. Leaf rules set either a fixed amount or a width-based figure from
' DataAccess.LookupPricingDim for the price book in m_iPriceBookID. Every SetPriceModValue call is
' followed by an AddPricingHistory entry with the same name, amount and iUnit. Dispatch rules
' split on door model, product type, jamb depth, frame height and frame width, with complementary
' or disjoint conditions so that only one branch of a split runs. All five parameters are passed
' through unchanged, and winPMC is the only object written to.
Imports WeltaRia
Imports WeltaRia.Data
Imports WeltaRia.UnitGlobals
Imports WeltaRia.Pricing
Imports WeltaRia.PDS

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Sets the garden panel charge when the door model question is visible and answered Embossed
    ''' or Flat. Both branches test the same answer string, so at most one runs. Embossed writes
    ''' "Embossed Garden Panel" and Flat writes "Garden Panel", so the two never share a name. Each
    ''' branch prices by the containing unit's width, not by the DV9 frame width used in the base
    ''' price rules.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R60219(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        If ((winProps.QV2_Garden_DoorModelAnswer = "Embossed") AndAlso IsVisible(winProps.Q2_Garden_DoorModel)) Then
            Dim tmpWidth As Single = winPMC.ContainingUnit.Width
            Dim tmpValue1 As Single
            Dim tmpValue2 As Single
            ' tmpValue1 holds the width so the history entry records the input that the looked-up
            ' amount came from.
            tmpValue1 = tmpWidth
            ' Only the table name separates this from the matching branch in
            ' GeneratePriceMods_PB4_R60205, which reads the Panel SL tables. It is called with the
            ' "0" key, the width, 0 and PricingReturnCodes.NoRound for the current price book.
            tmpValue2 = DataAccess.LookupPricingDim("Slider Ren S2 Garden Panel Embossed", "0", tmpWidth, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            winPMC.SetPriceModValue("Embossed Garden Panel", tmpValue2)
            AddPricingHistory("Embossed Garden Panel", tmpValue2, iUnit, -1, -1, -1, "=", 37986, tmpValue1)
        End If
        If ((winProps.QV2_Garden_DoorModelAnswer = "Flat") AndAlso IsVisible(winProps.Q2_Garden_DoorModel)) Then
            Dim tmpWidth As Single = winPMC.ContainingUnit.Width
            Dim tmpValue1 As Single
            Dim tmpValue2 As Single
            tmpValue1 = tmpWidth
            tmpValue2 = DataAccess.LookupPricingDim("Slider Ren S2 Garden Panel Flat", "0", tmpWidth, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            winPMC.SetPriceModValue("Garden Panel", tmpValue2)
            AddPricingHistory("Garden Panel", tmpValue2, iUnit, -1, -1, -1, "=", 37987, tmpValue1)
        End If
    End Sub

    ''' <summary>
    ''' Gate for the Panel SL garden panel rule: only series IDs 4 and 5 reach
    ''' GeneratePriceMods_PB4_R60205, and any other series gets no garden panel modifier from this
    ''' path.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R60200(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        If ((winProps.iSeriesID = 4) _
         OrElse (winProps.iSeriesID = 5)) Then
            GeneratePriceMods_PB4_R60205(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Same shape as GeneratePriceMods_PB4_R60219: the same answer tests, the same modifier names
    ''' and width lookup, but the Panel SL tables and different history codes. A change to the
    ''' garden panel rules usually has to be made in both methods.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R60205(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        If ((winProps.QV2_Garden_DoorModelAnswer = "Embossed") AndAlso IsVisible(winProps.Q2_Garden_DoorModel)) Then
            Dim tmpWidth As Single = winPMC.ContainingUnit.Width
            Dim tmpValue1 As Single
            Dim tmpValue2 As Single
            tmpValue1 = tmpWidth
            tmpValue2 = DataAccess.LookupPricingDim("Panel SL Ren S2 Garden Panel Embossed", "0", tmpWidth, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            winPMC.SetPriceModValue("Embossed Garden Panel", tmpValue2)
            AddPricingHistory("Embossed Garden Panel", tmpValue2, iUnit, -1, -1, -1, "=", 60204, tmpValue1)
        End If
        If ((winProps.QV2_Garden_DoorModelAnswer = "Flat") AndAlso IsVisible(winProps.Q2_Garden_DoorModel)) Then
            Dim tmpWidth As Single = winPMC.ContainingUnit.Width
            Dim tmpValue1 As Single
            Dim tmpValue2 As Single
            tmpValue1 = tmpWidth
            tmpValue2 = DataAccess.LookupPricingDim("Panel SL Ren S2 Garden Panel Flat", "0", tmpWidth, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            winPMC.SetPriceModValue("Garden Panel", tmpValue2)
            AddPricingHistory("Garden Panel", tmpValue2, iUnit, -1, -1, -1, "=", 60203, tmpValue1)
        End If
    End Sub

    ''' <summary>
    ''' Lock hardware charges, each a fixed amount. The Mortise rules overlap on purpose. For lock
    ''' "Mortise Two Point", colour "Brass PVD Finish" and "With Keylock", the order is: 82 is set
    ''' under "Mortise With Keylock", then 296 under the same name, then 110 under "Mortise 2 Pt".
    ''' Reordering these blocks changes which value for "Mortise With Keylock" is set last.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R59400(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' The doubled quotes put a literal quote character inside the answer, so the match is on
        ' the exact text Level 40 Handle w/ "D" Backplate. A plain "=" needs no null guard,
        ' because VB compares a Nothing string as empty.
        If ((winProps.QV11_Hardware_LockTypeAnswer = "Level 40 Handle w/ ""D"" Backplate") _
         AndAlso (IsVisible(winProps.Q11_Hardware_LockType) = True)) _
         AndAlso ((winProps.QV12_Hardware_KeyedOptionAnswer = "With Keylock") _
         AndAlso (IsVisible(winProps.Q12_Hardware_KeyedOption) = True)) Then
            Dim tmpValue1 As Single
            Dim tmpValue2 As Single
            tmpValue1 = 0
            ' A local Single starts at 0, so this leaves exactly 60 in tmpValue2. The next line
            ' copies it into tmpValue1, and the history entry receives the amount twice.
            tmpValue2 += 60 ' uncondition
            tmpValue1 = tmpValue2
            winPMC.SetPriceModValue("D With Keylock", tmpValue2)
            AddPricingHistory("D With Keylock", tmpValue2, iUnit, -1, -1, -1, "=", 38665, tmpValue1, False)
        End If
        ' IndexOf is an instance call and would throw on a Nothing answer, so the IsNullOrEmpty
        ' test must stay ahead of it. The match is a case-insensitive substring, so "Mortise Two
        ' Point" and any other answer containing Mortise also gets this 82 charge when keylocked.
        If ((Not String.IsNullOrEmpty(winProps.QV11_Hardware_LockTypeAnswer) _
         AndAlso winProps.QV11_Hardware_LockTypeAnswer.IndexOf("Mortise", System.StringComparison.InvariantCultureIgnoreCase) >= 0) _
         AndAlso (IsVisible(winProps.Q11_Hardware_LockType) = True)) _
         AndAlso ((winProps.QV12_Hardware_KeyedOptionAnswer = "With Keylock") _
         AndAlso (IsVisible(winProps.Q12_Hardware_KeyedOption) = True)) Then
            Dim tmpValue1 As Single
            Dim tmpValue2 As Single
            tmpValue1 = 0
            tmpValue2 += 82 ' uncondition
            tmpValue1 = tmpValue2
            winPMC.SetPriceModValue("Mortise With Keylock", tmpValue2)
            AddPricingHistory("Mortise With Keylock", tmpValue2, iUnit, -1, -1, -1, "=", 59397, tmpValue1, False)
        End If
        ' Three alternatives share the same Mortise, visibility and keylock tests and differ only
        ' in lock colour (Brass, Brushed Chrome, or Door Exterior Color / Brass Plated Interior);
        ' any one of them gives 116. Every case that passes here also passed the block above, so
        ' 82 is set first and then 116 under the same name.
        If ((((Not String.IsNullOrEmpty(winProps.QV11_Hardware_LockTypeAnswer) _
         AndAlso winProps.QV11_Hardware_LockTypeAnswer.IndexOf("Mortise", System.StringComparison.InvariantCultureIgnoreCase) >= 0) _
         AndAlso (IsVisible(winProps.Q11_Hardware_LockType) = True)) _
         AndAlso ((winProps.QV13_Hardware_LockColorAnswer = "Brass") _
         AndAlso (IsVisible(winProps.Q13_Hardware_LockColor) = True))) _
         AndAlso ((winProps.QV12_Hardware_KeyedOptionAnswer = "With Keylock") _
         AndAlso (IsVisible(winProps.Q12_Hardware_KeyedOption) = True))) _
         OrElse ((((Not String.IsNullOrEmpty(winProps.QV11_Hardware_LockTypeAnswer) _
         AndAlso winProps.QV11_Hardware_LockTypeAnswer.IndexOf("Mortise", System.StringComparison.InvariantCultureIgnoreCase) >= 0) _
         AndAlso (IsVisible(winProps.Q11_Hardware_LockType) = True)) _
         AndAlso ((winProps.QV13_Hardware_LockColorAnswer = "Brushed Chrome") _
         AndAlso (IsVisible(winProps.Q13_Hardware_LockColor) = True))) _
         AndAlso ((winProps.QV12_Hardware_KeyedOptionAnswer = "With Keylock") _
         AndAlso (IsVisible(winProps.Q12_Hardware_KeyedOption) = True))) _
         OrElse ((((Not String.IsNullOrEmpty(winProps.QV11_Hardware_LockTypeAnswer) _
         AndAlso winProps.QV11_Hardware_LockTypeAnswer.IndexOf("Mortise", System.StringComparison.InvariantCultureIgnoreCase) >= 0) _
         AndAlso (IsVisible(winProps.Q11_Hardware_LockType) = True)) _
         AndAlso ((winProps.QV13_Hardware_LockColorAnswer = "Door Exterior Color / Brass Plated Interior") _
         AndAlso (IsVisible(winProps.Q13_Hardware_LockColor) = True))) _
         AndAlso ((winProps.QV12_Hardware_KeyedOptionAnswer = "With Keylock") _
         AndAlso (IsVisible(winProps.Q12_Hardware_KeyedOption) = True))) Then
            Dim tmpValue1 As Single
            Dim tmpValue2 As Single
            tmpValue1 = 0
            tmpValue2 += 116 ' uncondition
            tmpValue1 = tmpValue2
            winPMC.SetPriceModValue("Mortise With Keylock", tmpValue2)
            AddPricingHistory("Mortise With Keylock", tmpValue2, iUnit, -1, -1, -1, "=", 59398, tmpValue1, False)
        End If
        ' "Brass PVD Finish" is a separate colour string from "Brass", so it misses the 116 block
        ' and lands here with 296, again after the 82 from the general Mortise block.
        If ((((Not String.IsNullOrEmpty(winProps.QV11_Hardware_LockTypeAnswer) _
         AndAlso winProps.QV11_Hardware_LockTypeAnswer.IndexOf("Mortise", System.StringComparison.InvariantCultureIgnoreCase) >= 0) _
         AndAlso (IsVisible(winProps.Q11_Hardware_LockType) = True)) _
         AndAlso ((winProps.QV13_Hardware_LockColorAnswer = "Brass PVD Finish") _
         AndAlso (IsVisible(winProps.Q13_Hardware_LockColor) = True))) _
         AndAlso ((winProps.QV12_Hardware_KeyedOptionAnswer = "With Keylock") _
         AndAlso (IsVisible(winProps.Q12_Hardware_KeyedOption) = True))) Then
            Dim tmpValue1 As Single
            Dim tmpValue2 As Single
            tmpValue1 = 0
            tmpValue2 += 296 ' uncondition
            tmpValue1 = tmpValue2
            winPMC.SetPriceModValue("Mortise With Keylock", tmpValue2)
            AddPricingHistory("Mortise With Keylock", tmpValue2, iUnit, -1, -1, -1, "=", 59399, tmpValue1, False)
        End If
        ' Exact match, and unlike the blocks above it does not test the keyed option. A Mortise
        ' Two Point lock therefore gets "Mortise 2 Pt" with or without a keylock; the keylock only
        ' adds the separate "Mortise With Keylock" charges.
        If ((winProps.QV11_Hardware_LockTypeAnswer = "Mortise Two Point") _
         AndAlso (IsVisible(winProps.Q11_Hardware_LockType) = True)) Then
            Dim tmpValue1 As Single
            Dim tmpValue2 As Single
            tmpValue1 = 0
            tmpValue2 += 110 ' uncondition
            tmpValue1 = tmpValue2
            winPMC.SetPriceModValue("Mortise 2 Pt", tmpValue2)
            AddPricingHistory("Mortise 2 Pt", tmpValue2, iUnit, -1, -1, -1, "=", 38737, tmpValue1, False)
        End If
    End Sub

    ''' <summary>
    ''' Splits on door model. The two conditions are exact complements, so exactly one callee runs.
    ''' A Nothing answer compares equal to "" in VB, so an unanswered model takes the first branch
    ''' to GeneratePriceMods_PB4_R59629.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R56131(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        If ((Not (winProps.QV2_Garden_DoorModelAnswer = "Cambered Top")) _
         AndAlso (Not (winProps.QV2_Garden_DoorModelAnswer = "Round Top"))) Then
            GeneratePriceMods_PB4_R59629(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If ((winProps.QV2_Garden_DoorModelAnswer = "Cambered Top") _
         OrElse (winProps.QV2_Garden_DoorModelAnswer = "Round Top")) Then
            GeneratePriceMods_PB4_R59650(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Splits on product type with complementary tests: ren60PanoramicSlider goes to
    ''' GeneratePriceMods_PB4_R60014 and every other type goes to GeneratePriceMods_PB4_R60243.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R59629(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        If (Not (winProps.iPType = ProductTypes.ren60PanoramicSlider)) Then
            GeneratePriceMods_PB4_R60243(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.iPType = ProductTypes.ren60PanoramicSlider) Then
            GeneratePriceMods_PB4_R60014(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Routes by base jamb depth to a per-depth base price rule, then adds the V-Groove glass
    ''' charge independently of depth. The depth answers must match exactly, including the inch mark
    ''' written as a doubled quote. A depth answer other than the three listed calls neither base
    ''' price rule, but the glass check still runs.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R60243(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        If (winProps.QV7_Frame_BaseJambDepthAnswer = "5 3/8""") Then
            GeneratePriceMods_PB4_R59610(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If ((winProps.QV7_Frame_BaseJambDepthAnswer = "6 5/8""") _
         OrElse (winProps.QV7_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
            GeneratePriceMods_PB4_R59631(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' No visibility test here, unlike the garden panel rules; only the glass type answer has
        ' to match.
        If (winProps.QV4_Glass_GlassTypeAnswer = "V-Groove, Low-E/Argon") Then
            Dim tmpWidth As Single = winPMC.ContainingUnit.Width
            Dim tmpValue1 As Single
            Dim tmpValue2 As Single
            tmpValue1 = tmpWidth
            ' Priced by the containing unit's width in the same way as the garden panel lookups,
            ' and recorded as "V-Groove Glass" with that width as tmpValue1.
            tmpValue2 = DataAccess.LookupPricingDim("Slider Renaissance Glass Option V-Groove", "0", tmpWidth, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            winPMC.SetPriceModValue("V-Groove Glass", tmpValue2)
            AddPricingHistory("V-Groove Glass", tmpValue2, iUnit, -1, -1, -1, "=", 59608, tmpValue1)
        End If
    End Sub

    ''' <summary>
    ''' Picks the base price rule by frame height in half-open bands: (0, 71.375], (71.375, 79.1875]
    ''' and (79.1875, 81.1875]. Exactly 71.375 goes to GeneratePriceMods_PB4_R59611 and 71.4 goes to
    ''' GeneratePriceMods_PB4_R59614. A height of zero or less, or above 81.1875, calls none of
    ''' them, and no "Base Price" is set on this path. The ! suffix makes each bound a Single to
    ''' match the compared value.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R59610(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        If ((winProps.DV8_FrameHeightValue <= 71.375!) _
         AndAlso (winProps.DV8_FrameHeightValue > 0)) Then
            GeneratePriceMods_PB4_R59611(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If ((winProps.DV8_FrameHeightValue > 71.375!) _
         AndAlso (winProps.DV8_FrameHeightValue <= 79.1875!)) Then
            GeneratePriceMods_PB4_R59614(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If ((winProps.DV8_FrameHeightValue > 79.1875!) _
         AndAlso (winProps.DV8_FrameHeightValue <= 81.1875!)) Then
            GeneratePriceMods_PB4_R59623(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Base price for the lowest height band, chosen by frame width in disjoint bands with an
    ''' exclusive lower bound and an inclusive upper bound. For example, width 60 falls in (59.375,
    ''' 70.375] and sets 1128, while exactly 59.375 stays in the first band and sets 1064. Widths
    ''' outside the three listed bands set no "Base Price" here.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R59611(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        If ((winProps.DV9_FrameWidthValue > 0) _
         AndAlso (winProps.DV9_FrameWidthValue <= 59.375!)) Then
            Dim tmpValue1 As Single
            Dim tmpValue2 As Single
            tmpValue1 = 0
            ' As in the hardware rules, tmpValue2 starts at 0, so the result is the fixed amount,
            ' and the history entry gets it as both value and tmpValue1.
            tmpValue2 += 1064 ' uncondition
            tmpValue1 = tmpValue2
            winPMC.SetPriceModValue("Base Price", tmpValue2)
            AddPricingHistory("Base Price", tmpValue2, iUnit, -1, -1, -1, "=", 59609, tmpValue1, False)
        End If
        If ((winProps.DV9_FrameWidthValue > 59.375!) _
         AndAlso (winProps.DV9_FrameWidthValue <= 70.375!)) Then
            Dim tmpValue1 As Single
            Dim tmpValue2 As Single
            tmpValue1 = 0
            tmpValue2 += 1128 ' uncondition
            tmpValue1 = tmpValue2
            winPMC.SetPriceModValue("Base Price", tmpValue2)
            AddPricingHistory("Base Price", tmpValue2, iUnit, -1, -1, -1, "=", 59616, tmpValue1, False)
        End If
        ' Each band passes its own code to AddPricingHistory, so one "Base Price" name can still
        ' be traced back to the band that produced it.
        If ((winProps.DV9_FrameWidthValue > 94.25!) _
         AndAlso (winProps.DV9_FrameWidthValue <= 104.1875!)) Then
            Dim tmpValue1 As Single
            Dim tmpValue2 As Single
            tmpValue1 = 0
            tmpValue2 += 2088 ' uncondition
            tmpValue1 = tmpValue2
            winPMC.SetPriceModValue("Base Price", tmpValue2)
            AddPricingHistory("Base Price", tmpValue2, iUnit, -1, -1, -1, "=", 59619, tmpValue1, False)
        End If
    End Sub

    ''' <summary>
    ''' Base price for heights above 71.375 up to 79.1875, using six contiguous width bands from 0
    ''' to 123.625. Only the first band also requires D9_FrameWidthFree to be visible. For example,
    ''' height 75 and width 80 reach this rule, fall in (70.375, 83.375] and set 1492. A width above
    ''' 123.625 sets nothing.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R59614(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        If (((winProps.DV9_FrameWidthValue > 0) _
         AndAlso (IsVisible(winProps.D9_FrameWidthFree) = True)) _
         AndAlso (winProps.DV9_FrameWidthValue <= 59.375!)) _
         AndAlso (IsVisible(winProps.D9_FrameWidthFree) = True) Then
            Dim tmpValue1 As Single
            Dim tmpValue2 As Single
            tmpValue1 = 0
            tmpValue2 += 1064 ' uncondition
            tmpValue1 = tmpValue2
            winPMC.SetPriceModValue("Base Price", tmpValue2)
            AddPricingHistory("Base Price", tmpValue2, iUnit, -1, -1, -1, "=", 59615, tmpValue1, False)
        End If
        If ((winProps.DV9_FrameWidthValue > 59.375!) _
         AndAlso (winProps.DV9_FrameWidthValue <= 70.375!)) Then
            Dim tmpValue1 As Single
            Dim tmpValue2 As Single
            tmpValue1 = 0
            tmpValue2 += 1128 ' uncondition
            tmpValue1 = tmpValue2
            winPMC.SetPriceModValue("Base Price", tmpValue2)
            AddPricingHistory("Base Price", tmpValue2, iUnit, -1, -1, -1, "=", 59612, tmpValue1, False)
        End If
        ' Bands are contiguous from here up, so any width in (59.375, 123.625] matches exactly one
        ' block and sets "Base Price" once.
        If ((winProps.DV9_FrameWidthValue > 70.375!) _
         AndAlso (winProps.DV9_FrameWidthValue <= 83.375!)) Then
            Dim tmpValue1 As Single
            Dim tmpValue2 As Single
            tmpValue1 = 0
            tmpValue2 += 1492 ' uncondition
            tmpValue1 = tmpValue2
            winPMC.SetPriceModValue("Base Price", tmpValue2)
            AddPricingHistory("Base Price", tmpValue2, iUnit, -1, -1, -1, "=", 59617, tmpValue1, False)
        End If
        If ((winProps.DV9_FrameWidthValue > 83.375!) _
         AndAlso (winProps.DV9_FrameWidthValue <= 94.25!)) Then
            Dim tmpValue1 As Single
            Dim tmpValue2 As Single
            tmpValue1 = 0
            tmpValue2 += 1892 ' uncondition
            tmpValue1 = tmpValue2
            winPMC.SetPriceModValue("Base Price", tmpValue2)
            AddPricingHistory("Base Price", tmpValue2, iUnit, -1, -1, -1, "=", 59625, tmpValue1, False)
        End If
        If ((winProps.DV9_FrameWidthValue > 94.25!) _
         AndAlso (winProps.DV9_FrameWidthValue <= 104.1875!)) Then
            Dim tmpValue1 As Single
            Dim tmpValue2 As Single
            tmpValue1 = 0
            tmpValue2 += 2088 ' uncondition
            tmpValue1 = tmpValue2
            winPMC.SetPriceModValue("Base Price", tmpValue2)
            AddPricingHistory("Base Price", tmpValue2, iUnit, -1, -1, -1, "=", 59620, tmpValue1, False)
        End If
        ' This widest band tops out at 123.625, the same upper limit as in
        ' GeneratePriceMods_PB4_R59623.
        If ((winProps.DV9_FrameWidthValue > 104.1875!) _
         AndAlso (winProps.DV9_FrameWidthValue <= 123.625!)) Then
            Dim tmpValue1 As Single
            Dim tmpValue2 As Single
            tmpValue1 = 0
            tmpValue2 += 2306 ' uncondition
            tmpValue1 = tmpValue2
            winPMC.SetPriceModValue("Base Price", tmpValue2)
            AddPricingHistory("Base Price", tmpValue2, iUnit, -1, -1, -1, "=", 59621, tmpValue1, False)
        End If
    End Sub

    ''' <summary>
    ''' Base price for heights above 79.1875 up to 81.1875. The width bands match
    ''' GeneratePriceMods_PB4_R59614, but every band here requires D9_FrameWidthFree to be visible,
    ''' so a hidden width question sets no base price. Only the two lowest bands cost more than in
    ''' the shorter height band: 1074 instead of 1064 and 1140 instead of 1128. From 70.375 upward
    ''' the amounts are identical.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R59623(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        If (((winProps.DV9_FrameWidthValue > 0) _
         AndAlso (IsVisible(winProps.D9_FrameWidthFree) = True)) _
         AndAlso (winProps.DV9_FrameWidthValue <= 59.375!)) _
         AndAlso (IsVisible(winProps.D9_FrameWidthFree) = True) Then
            Dim tmpValue1 As Single
            Dim tmpValue2 As Single
            tmpValue1 = 0
            tmpValue2 += 1074 ' uncondition
            tmpValue1 = tmpValue2
            winPMC.SetPriceModValue("Base Price", tmpValue2)
            AddPricingHistory("Base Price", tmpValue2, iUnit, -1, -1, -1, "=", 59628, tmpValue1, False)
        End If
        ' Each condition tests visibility twice. Both tests read the same flag, so the block runs
        ' when the width is in range and the question is visible.
        If (((winProps.DV9_FrameWidthValue > 59.375!) _
         AndAlso (IsVisible(winProps.D9_FrameWidthFree) = True)) _
         AndAlso (winProps.DV9_FrameWidthValue <= 70.375!)) _
         AndAlso (IsVisible(winProps.D9_FrameWidthFree) = True) Then
            Dim tmpValue1 As Single
            Dim tmpValue2 As Single
            tmpValue1 = 0
            tmpValue2 += 1140 ' uncondition
            tmpValue1 = tmpValue2
            winPMC.SetPriceModValue("Base Price", tmpValue2)
            AddPricingHistory("Base Price", tmpValue2, iUnit, -1, -1, -1, "=", 59627, tmpValue1, False)
        End If
        If (((winProps.DV9_FrameWidthValue > 70.375!) _
         AndAlso (IsVisible(winProps.D9_FrameWidthFree) = True)) _
         AndAlso (winProps.DV9_FrameWidthValue <= 83.375!)) _
         AndAlso (IsVisible(winProps.D9_FrameWidthFree) = True) Then
            Dim tmpValue1 As Single
            Dim tmpValue2 As Single
            tmpValue1 = 0
            tmpValue2 += 1492 ' uncondition
            tmpValue1 = tmpValue2
            winPMC.SetPriceModValue("Base Price", tmpValue2)
            AddPricingHistory("Base Price", tmpValue2, iUnit, -1, -1, -1, "=", 59626, tmpValue1, False)
        End If
        ' For example, width 90 with the question visible falls in (83.375, 94.25] and sets 1892,
        ' the same as in the shorter height band.
        If (((winProps.DV9_FrameWidthValue > 83.375!) _
         AndAlso (IsVisible(winProps.D9_FrameWidthFree) = True)) _
         AndAlso (winProps.DV9_FrameWidthValue <= 94.25!)) _
         AndAlso (IsVisible(winProps.D9_FrameWidthFree) = True) Then
            Dim tmpValue1 As Single
            Dim tmpValue2 As Single
            tmpValue1 = 0
            tmpValue2 += 1892 ' uncondition
            tmpValue1 = tmpValue2
            winPMC.SetPriceModValue("Base Price", tmpValue2)
            AddPricingHistory("Base Price", tmpValue2, iUnit, -1, -1, -1, "=", 59618, tmpValue1, False)
        End If
        If (((winProps.DV9_FrameWidthValue > 94.25!) _
         AndAlso (IsVisible(winProps.D9_FrameWidthFree) = True)) _
         AndAlso (winProps.DV9_FrameWidthValue <= 104.1875!)) _
         AndAlso (IsVisible(winProps.D9_FrameWidthFree) = True) Then
            Dim tmpValue1 As Single
            Dim tmpValue2 As Single
            tmpValue1 = 0
            tmpValue2 += 2088 ' uncondition
            tmpValue1 = tmpValue2
            winPMC.SetPriceModValue("Base Price", tmpValue2)
            AddPricingHistory("Base Price", tmpValue2, iUnit, -1, -1, -1, "=", 59624, tmpValue1, False)
        End If
        ' Upper limit 123.625 inclusive. A visible width just above it passes none of these tests
        ' and leaves "Base Price" unset by this rule.
        If (((winProps.DV9_FrameWidthValue > 104.1875!) _
         AndAlso (IsVisible(winProps.D9_FrameWidthFree) = True)) _
         AndAlso (winProps.DV9_FrameWidthValue <= 123.625!)) _
         AndAlso (IsVisible(winProps.D9_FrameWidthFree) = True) Then
            Dim tmpValue1 As Single
            Dim tmpValue2 As Single
            tmpValue1 = 0
            tmpValue2 += 2306 ' uncondition
            tmpValue1 = tmpValue2
            winPMC.SetPriceModValue("Base Price", tmpValue2)
            AddPricingHistory("Base Price", tmpValue2, iUnit, -1, -1, -1, "=", 59622, tmpValue1, False)
        End If
    End Sub
End Class
