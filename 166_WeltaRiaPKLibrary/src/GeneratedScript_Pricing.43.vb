' Sets a window's "Base Price" and glass price modifiers in a PriceModContainer by walking nested
' range tests on frame height, frame width and selected options. Entry methods such as
' GeneratePriceMods_PB4_R59442 and GeneratePriceMods_PB4_R60038 pick a height band and pass the
' same arguments to a width-band method. That method writes one fixed amount with SetPriceModValue
' and logs it through AddPricingHistory with an "=" operator and a numeric tag. Each band excludes
' its lower bound and includes its upper bound, and the bands within a method do not overlap, so
' at most one base-price branch fires per call. Glass modifiers come from
' DataAccess.LookupPricingDim, keyed by the containing unit's width and the price book in
' m_iPriceBookID.
Imports ZALDETIA.Data.DataAccess
Imports ZALDETIA.Data
Imports System
Imports System.Math
Imports WeltaRia.Data
Imports WeltaRia.Data.Interface
Imports ZALDETIA.ForwardProject.SASHInterface
Imports ZALDETIA.ForwardProject.SASHInterface.Utilities
Imports ZALDETIA.Framework
Imports ZALDETIA.Framework.Enums

Imports ZALDETIA.Windows.Diags.Diagnostic
Imports ZALDETIA.Windows.Diags.Diagnostic.Utilities


Partial Public Class GeneratedScript_Pricing
  Inherits NonCS_Pricing
  ''' <summary>
  ''' Routes by frame height into three width tables: (0, 71.375] uses R59443, (71.375, 79.1875]
  ''' uses R59446, and (79.1875, 81.1875] uses R59451. A height of 0 or less, or above 81.1875, sets
  ''' no base price here. Unlike the R60039 and R60050 routers, this one does not test the height
  ''' field's visibility.
  ''' </summary>
  <JitInPKCaching>
  Private Sub GeneratePriceMods_PB4_R59442(wsProps As WindowSetInfo_PB4, winProps As WindowInfo_PB4, gaProps As GrilleAppInfo_PB4, winPMC As PriceModContainer, iUnit As Integer)
    ' Every threshold here is a multiple of 1/16, so it is exact in Single. A height of exactly
    ' 71.375 therefore goes to R59443, not R59446.
    If winProps.DV8_FrameHeightValue > 0F AndAlso winProps.DV8_FrameHeightValue <= 71.375F Then
      GeneratePriceMods_PB4_R59443(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
    If winProps.DV8_FrameHeightValue > 71.375F AndAlso winProps.DV8_FrameHeightValue <= 79.1875F Then
      GeneratePriceMods_PB4_R59446(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
    ' A height of exactly 79.1875 stays with R59446; this band starts just above it.
    If winProps.DV8_FrameHeightValue > 79.1875F AndAlso winProps.DV8_FrameHeightValue <= 81.1875F Then
      GeneratePriceMods_PB4_R59451(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
  End Sub
  
  ''' <summary>
  ''' Base-price table for the lowest height band, with only three width bands. A width above
  ''' 104.1875 writes nothing, so this method leaves any earlier "Base Price" in winPMC unchanged.
  ''' Each branch also requires D9_FrameWidthFree to be visible, so a hidden width field yields no
  ''' price here.
  ''' </summary>
  <JitInPKCaching>
  Private Sub GeneratePriceMods_PB4_R59443(wsProps As WindowSetInfo_PB4, winProps As WindowInfo_PB4, gaProps As GrilleAppInfo_PB4, winPMC As PriceModContainer, iUnit As Integer)
    ' Example: a width of 59.375 meets "<= 59.375" and sets 876, while 59.4 fails it and falls to
    ' the next band for 942.
    If winProps.DV9_FrameWidthValue > 0F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 59.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      Dim total As Single = 0
      total += 876
      ' The copy in rFinalAmount_59441 is passed as AddPricingHistory's final-amount argument. In
      ' these fixed-price branches it always equals total, because total starts at 0 and gains one
      ' constant.
      Dim rFinalAmount_59441 As Single = total
      winPMC.SetPriceModValue("Base Price", total)
      AddPricingHistory("Base Price", total, iUnit, -1, -1, -1, "=", 59441, rFinalAmount_59441, False)
    End If
    If winProps.DV9_FrameWidthValue > 59.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 70.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      Dim total As Single = 0
      total += 942
      Dim rFinalAmount_59445 As Single = total
      winPMC.SetPriceModValue("Base Price", total)
      AddPricingHistory("Base Price", total, iUnit, -1, -1, -1, "=", 59445, rFinalAmount_59445, False)
    End If
    ' This table covers (70.375, 104.1875] as one step at 1744. R59446 and R59451 split the same
    ' span into steps at 1234 and 1744.
    If winProps.DV9_FrameWidthValue > 70.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 104.1875F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      Dim total As Single = 0
      total += 1744
      Dim rFinalAmount_59455 As Single = total
      winPMC.SetPriceModValue("Base Price", total)
      AddPricingHistory("Base Price", total, iUnit, -1, -1, -1, "=", 59455, rFinalAmount_59455, False)
    End If
  End Sub
  
  ''' <summary>
  ''' Base-price table for heights (71.375, 79.1875], with six width bands reaching 125.375, wider
  ''' than the R59443 table. It has the same visibility requirement on D9_FrameWidthFree as R59443.
  ''' </summary>
  <JitInPKCaching>
  Private Sub GeneratePriceMods_PB4_R59446(wsProps As WindowSetInfo_PB4, winProps As WindowInfo_PB4, gaProps As GrilleAppInfo_PB4, winPMC As PriceModContainer, iUnit As Integer)
    If winProps.DV9_FrameWidthValue > 0F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 59.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      Dim total As Single = 0
      total += 876
      Dim rFinalAmount_59447 As Single = total
      winPMC.SetPriceModValue("Base Price", total)
      AddPricingHistory("Base Price", total, iUnit, -1, -1, -1, "=", 59447, rFinalAmount_59447, False)
    End If
    If winProps.DV9_FrameWidthValue > 59.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 70.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      Dim total As Single = 0
      total += 942
      Dim rFinalAmount_59444 As Single = total
      winPMC.SetPriceModValue("Base Price", total)
      AddPricingHistory("Base Price", total, iUnit, -1, -1, -1, "=", 59444, rFinalAmount_59444, False)
    End If
    ' Example: a height of 75 with a width of 90 reaches this method, skips this band and lands in
    ' (83.375, 94.25] for 1744.
    If winProps.DV9_FrameWidthValue > 70.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 83.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      Dim total As Single = 0
      total += 1234
      Dim rFinalAmount_59448 As Single = total
      winPMC.SetPriceModValue("Base Price", total)
      AddPricingHistory("Base Price", total, iUnit, -1, -1, -1, "=", 59448, rFinalAmount_59448, False)
    End If
    If winProps.DV9_FrameWidthValue > 83.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 94.25F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      Dim total As Single = 0
      total += 1744
      Dim rFinalAmount_59449 As Single = total
      winPMC.SetPriceModValue("Base Price", total)
      AddPricingHistory("Base Price", total, iUnit, -1, -1, -1, "=", 59449, rFinalAmount_59449, False)
    End If
    ' The bands (83.375, 94.25] and (94.25, 104.1875] both price at 1744 but log different numeric
    ' tags, so the history still shows which band matched.
    If winProps.DV9_FrameWidthValue > 94.25F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 104.1875F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      Dim total As Single = 0
      total += 1744
      Dim rFinalAmount_59462 As Single = total
      winPMC.SetPriceModValue("Base Price", total)
      AddPricingHistory("Base Price", total, iUnit, -1, -1, -1, "=", 59462, rFinalAmount_59462, False)
    End If
    ' A width above 125.375 matches no branch, and this method leaves "Base Price" unset.
    If winProps.DV9_FrameWidthValue > 104.1875F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 125.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      Dim total As Single = 0
      total += 1914
      Dim rFinalAmount_59463 As Single = total
      winPMC.SetPriceModValue("Base Price", total)
      AddPricingHistory("Base Price", total, iUnit, -1, -1, -1, "=", 59463, rFinalAmount_59463, False)
    End If
  End Sub
  
  ''' <summary>
  ''' Table for heights (79.1875, 81.1875]. From 70.375 up its amounts equal R59446, but its first
  ''' two bands cost 888 and 952 instead of 876 and 942. Its conditions test only the width value
  ''' and never IsVisible, so a hidden width field is still priced here.
  ''' </summary>
  <JitInPKCaching>
  Private Sub GeneratePriceMods_PB4_R59451(wsProps As WindowSetInfo_PB4, winProps As WindowInfo_PB4, gaProps As GrilleAppInfo_PB4, winPMC As PriceModContainer, iUnit As Integer)
    ' A width of 0 or below matches none of the six bands.
    If winProps.DV9_FrameWidthValue > 0F AndAlso winProps.DV9_FrameWidthValue <= 59.375F Then
      Dim total As Single = 0
      total += 888
      Dim rFinalAmount_59450 As Single = total
      winPMC.SetPriceModValue("Base Price", total)
      AddPricingHistory("Base Price", total, iUnit, -1, -1, -1, "=", 59450, rFinalAmount_59450, False)
    End If
    If winProps.DV9_FrameWidthValue > 59.375F AndAlso winProps.DV9_FrameWidthValue <= 70.375F Then
      Dim total As Single = 0
      total += 952
      Dim rFinalAmount_59452 As Single = total
      winPMC.SetPriceModValue("Base Price", total)
      AddPricingHistory("Base Price", total, iUnit, -1, -1, -1, "=", 59452, rFinalAmount_59452, False)
    End If
    If winProps.DV9_FrameWidthValue > 70.375F AndAlso winProps.DV9_FrameWidthValue <= 83.375F Then
      Dim total As Single = 0
      total += 1234
      Dim rFinalAmount_59453 As Single = total
      winPMC.SetPriceModValue("Base Price", total)
      AddPricingHistory("Base Price", total, iUnit, -1, -1, -1, "=", 59453, rFinalAmount_59453, False)
    End If
    If winProps.DV9_FrameWidthValue > 83.375F AndAlso winProps.DV9_FrameWidthValue <= 94.25F Then
      Dim total As Single = 0
      total += 1744
      Dim rFinalAmount_59454 As Single = total
      winPMC.SetPriceModValue("Base Price", total)
      AddPricingHistory("Base Price", total, iUnit, -1, -1, -1, "=", 59454, rFinalAmount_59454, False)
    End If
    If winProps.DV9_FrameWidthValue > 94.25F AndAlso winProps.DV9_FrameWidthValue <= 104.1875F Then
      Dim total As Single = 0
      total += 1744
      Dim rFinalAmount_59465 As Single = total
      winPMC.SetPriceModValue("Base Price", total)
      AddPricingHistory("Base Price", total, iUnit, -1, -1, -1, "=", 59465, rFinalAmount_59465, False)
    End If
    If winProps.DV9_FrameWidthValue > 104.1875F AndAlso winProps.DV9_FrameWidthValue <= 125.375F Then
      Dim total As Single = 0
      total += 1914
      Dim rFinalAmount_59464 As Single = total
      winPMC.SetPriceModValue("Base Price", total)
      AddPricingHistory("Base Price", total, iUnit, -1, -1, -1, "=", 59464, rFinalAmount_59464, False)
    End If
  End Sub
  
  ''' <summary>
  ''' Prices the jamb depth first and the glass second, writing base price and glass modifiers to
  ''' separate keys in one pass. The jamb-depth and glass tests compare against fixed answer texts,
  ''' and an answer with any other text adds nothing for that part.
  ''' </summary>
  <JitInPKCaching>
  Private Sub GeneratePriceMods_PB4_R60038(wsProps As WindowSetInfo_PB4, winProps As WindowInfo_PB4, gaProps As GrilleAppInfo_PB4, winPMC As PriceModContainer, iUnit As Integer)
    ' The VB literal "5 3/8""" is the text 5 3/8 followed by an inch mark, so the stored answer
    ' must carry that mark to match.
    If winProps.QV7_Frame_BaseJambDepthAnswer = "5 3/8""" Then
      GeneratePriceMods_PB4_R60039(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
    ' Depths 6 5/8 and 7 1/4 share one table, R60050.
    If winProps.QV7_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV7_Frame_BaseJambDepthAnswer = "7 1/4""" Then
      GeneratePriceMods_PB4_R60050(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
    ' Only this glass branch checks IsVisible on Q4_Glass_GlassType; the V-Groove branch below
    ' does not.
    If winProps.QV4_Glass_GlassTypeAnswer = "Low-E/Argon" AndAlso IsVisible(winProps.Q4_Glass_GlassType) Then
      ' The lookup input is winPMC.ContainingUnit.Width, not DV9_FrameWidthValue, so the glass
      ' price follows the containing unit's width. The result of LookupPricingDim replaces total
      ' rather than adding to it.
      Dim total As Single = (winPMC.ContainingUnit.Width)
      total = DataAccess.LookupPricingDim("Panel SL Ren S2 Glass Lowe", "0", total, 0, 0, m_iPriceBookID)
      Dim rFinalAmount_60232 As Single = total
      winPMC.SetPriceModValue("Low E Argon Glass", total)
      AddPricingHistory("Low E Argon Glass", total, iUnit, -1, -1, -1, "=", 60232, rFinalAmount_60232, False)
    End If
    ' V-Groove glass is priced as two lookups stacked on one key. The V-Groove table is applied
    ' first with "=", then the Low-E table is added with "+".
    If winProps.QV4_Glass_GlassTypeAnswer = "V-Groove, Low-E/Argon" Then
      Dim total As Single = (winPMC.ContainingUnit.Width)
      total = DataAccess.LookupPricingDim("Panel SL Ren S2 Glass VGroove", "0", total, 0, 0, m_iPriceBookID)
      Dim rFinalAmount_60230 As Single = total
      winPMC.SetPriceModValue("V-Groove Glass", total)
      AddPricingHistory("V-Groove Glass", total, iUnit, -1, -1, -1, "=", 60230, rFinalAmount_60230, False)
      ' total is reset to the unit width before the second lookup, so the Low-E part is looked up
      ' by width and not by the V-Groove amount.
      total = (winPMC.ContainingUnit.Width)
      total = DataAccess.LookupPricingDim("Panel SL Ren S2 Glass Lowe", "0", total, 0, 0, m_iPriceBookID)
      ' rFinalAmount_60246 is captured before the add. History therefore receives the Low-E part
      ' alone as its final amount, while total carries the sum.
      Dim rFinalAmount_60246 As Single = total
      ' Reads back the V-Groove amount just stored. Example: a V-Groove lookup of 120 and a Low-E
      ' lookup of 80 leave "V-Groove Glass" at 200. They are logged as 120 with "=", then 200 with
      ' "+" and a final amount of 80.
      total += winPMC.GetPriceModValue("V-Groove Glass")
      winPMC.SetPriceModValue("V-Groove Glass", total)
      AddPricingHistory("V-Groove Glass", total, iUnit, -1, -1, -1, "+", 60246, rFinalAmount_60246, False)
    End If
  End Sub
  
  ''' <summary>
  ''' Height router for the 5 3/8 jamb: (0, 79.1875] goes to R60040 and (79.1875, 81.1875] to
  ''' R60046, each only when D8_FrameHeightFree is visible. A height above 81.1875 produces no base
  ''' price for this depth.
  ''' </summary>
  <JitInPKCaching>
  Private Sub GeneratePriceMods_PB4_R60039(wsProps As WindowSetInfo_PB4, winProps As WindowInfo_PB4, gaProps As GrilleAppInfo_PB4, winPMC As PriceModContainer, iUnit As Integer)
    If winProps.DV8_FrameHeightValue > 0F AndAlso IsVisible(winProps.D8_FrameHeightFree) AndAlso winProps.DV8_FrameHeightValue <= 79.1875F AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
      GeneratePriceMods_PB4_R60040(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
    ' Uses the same bounds as above, written upper bound first. The two bands meet at 79.1875 with
    ' no gap or overlap.
    If winProps.DV8_FrameHeightValue <= 81.1875F AndAlso IsVisible(winProps.D8_FrameHeightFree) AndAlso winProps.DV8_FrameHeightValue > 79.1875F AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
      GeneratePriceMods_PB4_R60046(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
  End Sub
  
  ''' <summary>
  ''' Base price for the 5 3/8 jamb at heights up to 79.1875, with four width bands up to 50. A
  ''' width above 50 writes nothing.
  ''' </summary>
  <JitInPKCaching>
  Private Sub GeneratePriceMods_PB4_R60040(wsProps As WindowSetInfo_PB4, winProps As WindowInfo_PB4, gaProps As GrilleAppInfo_PB4, winPMC As PriceModContainer, iUnit As Integer)
    ' Example: a width of 35 fails "<= 32.5625", passes the next band and sets 460.
    If winProps.DV9_FrameWidthValue <= 32.5625F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 0F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      Dim total As Single = 0
      total += 427
      Dim rFinalAmount_60037 As Single = total
      winPMC.SetPriceModValue("Base Price", total)
      AddPricingHistory("Base Price", total, iUnit, -1, -1, -1, "=", 60037, rFinalAmount_60037, False)
    End If
    If winProps.DV9_FrameWidthValue <= 38.0625F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 32.5625F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      Dim total As Single = 0
      total += 460
      Dim rFinalAmount_60041 As Single = total
      winPMC.SetPriceModValue("Base Price", total)
      AddPricingHistory("Base Price", total, iUnit, -1, -1, -1, "=", 60041, rFinalAmount_60041, False)
    End If
    If winProps.DV9_FrameWidthValue <= 44.5625F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 38.0625F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      Dim total As Single = 0
      total += 603
      Dim rFinalAmount_60042 As Single = total
      winPMC.SetPriceModValue("Base Price", total)
      AddPricingHistory("Base Price", total, iUnit, -1, -1, -1, "=", 60042, rFinalAmount_60042, False)
    End If
    ' 50F is the top of this table: a width of 50 prices at 861, while 50.01 sets nothing.
    If winProps.DV9_FrameWidthValue <= 50F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 44.5625F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      Dim total As Single = 0
      total += 861
      Dim rFinalAmount_60043 As Single = total
      winPMC.SetPriceModValue("Base Price", total)
      AddPricingHistory("Base Price", total, iUnit, -1, -1, -1, "=", 60043, rFinalAmount_60043, False)
    End If
  End Sub
  
  ''' <summary>
  ''' Uses the same width bands as R60040, for heights (79.1875, 81.1875]. The first two bands cost
  ''' 434 and 466, and the upper two match R60040 at 603 and 861.
  ''' </summary>
  <JitInPKCaching>
  Private Sub GeneratePriceMods_PB4_R60046(wsProps As WindowSetInfo_PB4, winProps As WindowInfo_PB4, gaProps As GrilleAppInfo_PB4, winPMC As PriceModContainer, iUnit As Integer)
    If winProps.DV9_FrameWidthValue <= 32.5625F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 0F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      Dim total As Single = 0
      total += 434
      Dim rFinalAmount_60044 As Single = total
      winPMC.SetPriceModValue("Base Price", total)
      AddPricingHistory("Base Price", total, iUnit, -1, -1, -1, "=", 60044, rFinalAmount_60044, False)
    End If
    If winProps.DV9_FrameWidthValue <= 38.0625F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 32.5625F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      Dim total As Single = 0
      total += 466
      Dim rFinalAmount_60045 As Single = total
      winPMC.SetPriceModValue("Base Price", total)
      AddPricingHistory("Base Price", total, iUnit, -1, -1, -1, "=", 60045, rFinalAmount_60045, False)
    End If
    If winProps.DV9_FrameWidthValue <= 44.5625F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 38.0625F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      Dim total As Single = 0
      total += 603
      Dim rFinalAmount_60047 As Single = total
      winPMC.SetPriceModValue("Base Price", total)
      AddPricingHistory("Base Price", total, iUnit, -1, -1, -1, "=", 60047, rFinalAmount_60047, False)
    End If
    If winProps.DV9_FrameWidthValue <= 50F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 44.5625F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      Dim total As Single = 0
      total += 861
      Dim rFinalAmount_60048 As Single = total
      winPMC.SetPriceModValue("Base Price", total)
      AddPricingHistory("Base Price", total, iUnit, -1, -1, -1, "=", 60048, rFinalAmount_60048, False)
    End If
  End Sub
  
  ''' <summary>
  ''' Height router for the 6 5/8 and 7 1/4 jambs. It tests the taller band first, but the bands are
  ''' disjoint, so the order changes nothing. Both branches need D8_FrameHeightFree to be visible.
  ''' </summary>
  <JitInPKCaching>
  Private Sub GeneratePriceMods_PB4_R60050(wsProps As WindowSetInfo_PB4, winProps As WindowInfo_PB4, gaProps As GrilleAppInfo_PB4, winPMC As PriceModContainer, iUnit As Integer)
    If winProps.DV8_FrameHeightValue > 79.1875F AndAlso IsVisible(winProps.D8_FrameHeightFree) AndAlso winProps.DV8_FrameHeightValue <= 81.1875F AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
      GeneratePriceMods_PB4_R60056(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
    ' Heights in (0, 79.1875] go to R60051.
    If winProps.DV8_FrameHeightValue > 0F AndAlso IsVisible(winProps.D8_FrameHeightFree) AndAlso winProps.DV8_FrameHeightValue <= 79.1875F AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
      GeneratePriceMods_PB4_R60051(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
  End Sub
  
  ''' <summary>
  ''' Base price for the deeper jambs at heights (79.1875, 81.1875], across the same four width
  ''' bands as R60040. The amounts are 444, 476, 617 and 872, each above the R60046 amount for the
  ''' same band.
  ''' </summary>
  <JitInPKCaching>
  Private Sub GeneratePriceMods_PB4_R60056(wsProps As WindowSetInfo_PB4, winProps As WindowInfo_PB4, gaProps As GrilleAppInfo_PB4, winPMC As PriceModContainer, iUnit As Integer)
    If winProps.DV9_FrameWidthValue <= 32.5625F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 0F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      Dim total As Single = 0
      total += 444
      Dim rFinalAmount_60055 As Single = total
      winPMC.SetPriceModValue("Base Price", total)
      AddPricingHistory("Base Price", total, iUnit, -1, -1, -1, "=", 60055, rFinalAmount_60055, False)
    End If
    If winProps.DV9_FrameWidthValue <= 38.0625F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 32.5625F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      Dim total As Single = 0
      total += 476
      Dim rFinalAmount_60057 As Single = total
      winPMC.SetPriceModValue("Base Price", total)
      AddPricingHistory("Base Price", total, iUnit, -1, -1, -1, "=", 60057, rFinalAmount_60057, False)
    End If
    If winProps.DV9_FrameWidthValue <= 44.5625F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 38.0625F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      Dim total As Single = 0
      total += 617
      Dim rFinalAmount_60053 As Single = total
      winPMC.SetPriceModValue("Base Price", total)
      AddPricingHistory("Base Price", total, iUnit, -1, -1, -1, "=", 60053, rFinalAmount_60053, False)
    End If
    ' A hidden width field, or a width above 50, leaves "Base Price" unset for this unit.
    If winProps.DV9_FrameWidthValue <= 50F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 44.5625F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
      Dim total As Single = 0
      total += 872
      Dim rFinalAmount_60059 As Single = total
      winPMC.SetPriceModValue("Base Price", total)
      AddPricingHistory("Base Price", total, iUnit, -1, -1, -1, "=", 60059, rFinalAmount_60059, False)
    End If
  End Sub
  
End Class
