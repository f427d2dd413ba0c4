' Sets a window unit's "Base Price" through a chain of decision methods. Dispatchers test the
' frame-width band or the glazing-method answer and pass the same five arguments on to narrower
' methods. Leaf methods then pick one of two fixed amounts by whether the frame height is above
' 81. Each leaf writes its amount with SetPriceModValue and logs it with AddPricingHistory, using
' a numeric code that differs per branch. Every test also needs the matching question or dimension
' field to be visible, so hidden fields or unmatched answers leave the container unchanged.
' Nothing is stored between calls.
Option Explicit On

Imports System
Imports System.Math
Imports WeltaRia.DataServiceProvider
Imports WeltaRia.Ets
Imports WeltaRia.Gems
Imports WeltaRia.Sdb
Imports WeltaRia.DataAccessInterface

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Start of Generated Pricing Content"


#Region "GeneratePriceMods_PB7_R65652"
''' <summary>
''' Routes on the glazing-method answer to one of three height-based leaves: R65657, R65653 or
''' R65655. The tests compare one answer string against distinct literals, so at most one leaf runs
''' per call. If the question is hidden or the answer matches none of the seven literals, no base
''' price is set here.
''' </summary>
<JitInPKCaching()> _
Private Sub GeneratePriceMods_PB7_R65652(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
      ' The visibility check is part of every branch. A stale answer left on a hidden question
      ' therefore cannot price the unit.
      If winProps.QV4_Glass_GlazingMethodAnswer = "Single Exterior & Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
          GeneratePriceMods_PB7_R65657(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
      ' "Thermo Exterior & Interior" has its own leaf because its amounts differ from both the
      ' single-glazed and the mixed cases.
      If winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
          GeneratePriceMods_PB7_R65653(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
      ' AndAlso binds tighter than OrElse, so this reads as five "answer = X AndAlso visible"
      ' terms joined by OrElse. All five answers share one leaf. To add a new answer to this
      ' group, add another full term; don't just append a string.
      If winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
          GeneratePriceMods_PB7_R65655(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
  End Sub
#End Region


#Region "GeneratePriceMods_PB7_R65657"
''' <summary>
''' Leaf for single glazing on both sides. It sets the base price to 7497 when the frame height is
''' above 81, or 6451 otherwise.
''' </summary>
<JitInPKCaching()> _
Private Sub GeneratePriceMods_PB7_R65657(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    ' The two height tests are exact complements (> 81 and <= 81) under the same visibility check.
    ' So when the height field is visible exactly one branch fires, and when it is hidden neither
    ' does. A height of exactly 81 falls into the lower branch.
    If winProps.DV24_FrameHeightValue > 81 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
      Dim dOrigValue_x As Single
      Dim dValue_x As Single
      ' Starting at 0 and adding the constant leaves dValue_x equal to that constant, here 7497.
      ' Single holds whole numbers of this size exactly, so no rounding enters.
      dValue_x = 0
      dValue_x += 7497
      ' The original value is captured before anything is written, so the history receives both
      ' the applied and the original figure. In this branch they are always equal.
      dOrigValue_x = dValue_x
      winPMC.SetPriceModValue("Base Price", dValue_x)
      ' The "=" argument and the code 65654 are passed alongside the amount. The lower-height
      ' branch passes 73521 instead, so the two history entries can be told apart.
      AddPricingHistory("Base Price", dValue_x, iUnit, -1, -1, -1, "=", 65654, dOrigValue_x, False)
    End If
    ' Height-at-or-below-81 branch. For example, a visible height of 72 sets the base price to
    ' 6451 and logs code 73521.
    If winProps.DV24_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
      Dim dOrigValue_x As Single
      Dim dValue_x As Single
      dValue_x = 0
      dValue_x += 6451
      dOrigValue_x = dValue_x
      winPMC.SetPriceModValue("Base Price", dValue_x)
      AddPricingHistory("Base Price", dValue_x, iUnit, -1, -1, -1, "=", 73521, dOrigValue_x, False)
    End If
  End Sub
#End Region


#Region "GeneratePriceMods_PB7_R65653"
''' <summary>
''' Leaf for thermo glazing on both sides, chosen by R65652. Tracing a visible height of 90: 90 &gt;
''' 81, so the base price becomes 8864 with code 65651.
''' </summary>
<JitInPKCaching()> _
Private Sub GeneratePriceMods_PB7_R65653(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    ' SetPriceModValue is called with the name "Base Price" in every leaf of this chain. Whichever
    ' leaf runs last for the container determines the value it holds.
    If winProps.DV24_FrameHeightValue > 81 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
      Dim dOrigValue_x As Single
      Dim dValue_x As Single
      dValue_x = 0
      dValue_x += 8864
      dOrigValue_x = dValue_x
      winPMC.SetPriceModValue("Base Price", dValue_x)
      AddPricingHistory("Base Price", dValue_x, iUnit, -1, -1, -1, "=", 65651, dOrigValue_x, False)
    End If
    ' Lower band for the thermo-both-sides case. It sets 7294 and logs code 73522.
    If winProps.DV24_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
      Dim dOrigValue_x As Single
      Dim dValue_x As Single
      dValue_x = 0
      dValue_x += 7294
      dOrigValue_x = dValue_x
      winPMC.SetPriceModValue("Base Price", dValue_x)
      AddPricingHistory("Base Price", dValue_x, iUnit, -1, -1, -1, "=", 73522, dOrigValue_x, False)
    End If
  End Sub
#End Region


#Region "GeneratePriceMods_PB7_R65655"
''' <summary>
''' Leaf shared by the five one-side or mixed glazing answers from R65652. It yields 8007 above a
''' height of 81 and 6740 at or below it.
''' </summary>
<JitInPKCaching()> _
Private Sub GeneratePriceMods_PB7_R65655(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    ' This branch uses the same threshold as its sibling leaves. Changing 81 here without changing
    ' it in the others would give different answers different height bands.
    If winProps.DV24_FrameHeightValue > 81 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
      Dim dOrigValue_x As Single
      Dim dValue_x As Single
      dValue_x = 0
      dValue_x += 8007
      dOrigValue_x = dValue_x
      winPMC.SetPriceModValue("Base Price", dValue_x)
      AddPricingHistory("Base Price", dValue_x, iUnit, -1, -1, -1, "=", 65656, dOrigValue_x, False)
    End If
    ' At or below 81 the amount is 6740, logged with code 73523. The history codes for the
    ' lower-height branches rise by one from leaf to leaf.
    If winProps.DV24_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
      Dim dOrigValue_x As Single
      Dim dValue_x As Single
      dValue_x = 0
      dValue_x += 6740
      dOrigValue_x = dValue_x
      winPMC.SetPriceModValue("Base Price", dValue_x)
      AddPricingHistory("Base Price", dValue_x, iUnit, -1, -1, -1, "=", 73523, dOrigValue_x, False)
    End If
  End Sub
#End Region


#Region "GeneratePriceMods_PB7_R65659"
''' <summary>
''' Second glazing dispatcher with the same three-way split as R65652, but it routes to R65665,
''' R65666 and R65667, which carry higher amounts. Which dispatcher applies is decided by its
''' caller.
''' </summary>
<JitInPKCaching()> _
Private Sub GeneratePriceMods_PB7_R65659(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
      If winProps.QV4_Glass_GlazingMethodAnswer = "Single Exterior & Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
          GeneratePriceMods_PB7_R65665(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
      If winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
          GeneratePriceMods_PB7_R65666(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
      ' The five answers appear in a different order than in R65652. Because the terms are joined
      ' by OrElse the order changes nothing: any single match sends the unit to R65667.
      If winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
          GeneratePriceMods_PB7_R65667(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
  End Sub
#End Region


#Region "GeneratePriceMods_PB7_R65665"
''' <summary>
''' Single-glazed leaf under R65659. Above 81 it sets 9271 (code 65658); at or below 81 it sets 7556
''' (code 73524).
''' </summary>
<JitInPKCaching()> _
Private Sub GeneratePriceMods_PB7_R65665(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    If winProps.DV24_FrameHeightValue > 81 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
      Dim dOrigValue_x As Single
      Dim dValue_x As Single
      dValue_x = 0
      dValue_x += 9271
      dOrigValue_x = dValue_x
      winPMC.SetPriceModValue("Base Price", dValue_x)
      AddPricingHistory("Base Price", dValue_x, iUnit, -1, -1, -1, "=", 65658, dOrigValue_x, False)
    End If
    ' With the height field hidden, both conditions fail and the container keeps whatever base
    ' price it already had.
    If winProps.DV24_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
      Dim dOrigValue_x As Single
      Dim dValue_x As Single
      dValue_x = 0
      dValue_x += 7556
      dOrigValue_x = dValue_x
      winPMC.SetPriceModValue("Base Price", dValue_x)
      AddPricingHistory("Base Price", dValue_x, iUnit, -1, -1, -1, "=", 73524, dOrigValue_x, False)
    End If
  End Sub
#End Region


#Region "GeneratePriceMods_PB7_R65666"
''' <summary>
''' Thermo-both-sides leaf under R65659. It gives 12181 above a height of 81, the largest amount in
''' this chain, and 8602 at or below it.
''' </summary>
<JitInPKCaching()> _
Private Sub GeneratePriceMods_PB7_R65666(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    ' For example, a visible height of 96 passes the > 81 test, so 12181 is written and logged
    ' with code 65663.
    If winProps.DV24_FrameHeightValue > 81 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
      Dim dOrigValue_x As Single
      Dim dValue_x As Single
      dValue_x = 0
      dValue_x += 12181
      dOrigValue_x = dValue_x
      winPMC.SetPriceModValue("Base Price", dValue_x)
      AddPricingHistory("Base Price", dValue_x, iUnit, -1, -1, -1, "=", 65663, dOrigValue_x, False)
    End If
    If winProps.DV24_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
      Dim dOrigValue_x As Single
      Dim dValue_x As Single
      dValue_x = 0
      dValue_x += 8602
      dOrigValue_x = dValue_x
      winPMC.SetPriceModValue("Base Price", dValue_x)
      AddPricingHistory("Base Price", dValue_x, iUnit, -1, -1, -1, "=", 73525, dOrigValue_x, False)
    End If
  End Sub
#End Region


#Region "GeneratePriceMods_PB7_R65667"
''' <summary>
''' Leaf for the five mixed or one-side answers under R65659. It sets 10449 above 81 and 7889 at or
''' below.
''' </summary>
<JitInPKCaching()> _
Private Sub GeneratePriceMods_PB7_R65667(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    ' Only the amount and the history code vary between leaves. The Single locals, the "="
    ' argument, the three -1 arguments and the False flag are identical in every leaf.
    If winProps.DV24_FrameHeightValue > 81 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
      Dim dOrigValue_x As Single
      Dim dValue_x As Single
      dValue_x = 0
      dValue_x += 10449
      dOrigValue_x = dValue_x
      winPMC.SetPriceModValue("Base Price", dValue_x)
      AddPricingHistory("Base Price", dValue_x, iUnit, -1, -1, -1, "=", 65664, dOrigValue_x, False)
    End If
    If winProps.DV24_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
      Dim dOrigValue_x As Single
      Dim dValue_x As Single
      dValue_x = 0
      dValue_x += 7889
      dOrigValue_x = dValue_x
      winPMC.SetPriceModValue("Base Price", dValue_x)
      AddPricingHistory("Base Price", dValue_x, iUnit, -1, -1, -1, "=", 73526, dOrigValue_x, False)
    End If
  End Sub
#End Region


#Region "GeneratePriceMods_PB7_R65661"
''' <summary>
''' Third glazing dispatcher. It routes single glazing to R65670, thermo on both sides to R65676 and
''' the five remaining answers to R65677.
''' </summary>
<JitInPKCaching()> _
Private Sub GeneratePriceMods_PB7_R65661(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
      If winProps.QV4_Glass_GlazingMethodAnswer = "Single Exterior & Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
          GeneratePriceMods_PB7_R65670(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
      If winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
          GeneratePriceMods_PB7_R65676(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
      ' Same five answers as the third branch of the other glazing dispatchers. They are matched
      ' with OrElse and each is paired with its own visibility check.
      If winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
          GeneratePriceMods_PB7_R65677(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
  End Sub
#End Region


#Region "GeneratePriceMods_PB7_R65670"
''' <summary>
''' Single-glazed leaf under R65661. Above 81 the amount is 9011 (code 65660); at or below 81 it is
''' 7933 (code 73527).
''' </summary>
<JitInPKCaching()> _
Private Sub GeneratePriceMods_PB7_R65670(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    If winProps.DV24_FrameHeightValue > 81 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
      Dim dOrigValue_x As Single
      Dim dValue_x As Single
      dValue_x = 0
      dValue_x += 9011
      dOrigValue_x = dValue_x
      winPMC.SetPriceModValue("Base Price", dValue_x)
      AddPricingHistory("Base Price", dValue_x, iUnit, -1, -1, -1, "=", 65660, dOrigValue_x, False)
    End If
    If winProps.DV24_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
      Dim dOrigValue_x As Single
      Dim dValue_x As Single
      dValue_x = 0
      dValue_x += 7933
      dOrigValue_x = dValue_x
      winPMC.SetPriceModValue("Base Price", dValue_x)
      AddPricingHistory("Base Price", dValue_x, iUnit, -1, -1, -1, "=", 73527, dOrigValue_x, False)
    End If
  End Sub
#End Region


#Region "GeneratePriceMods_PB7_R65676"
''' <summary>
''' Thermo-both-sides leaf under R65661. It writes 11047 for heights above 81 and 9592 otherwise.
''' </summary>
<JitInPKCaching()> _
Private Sub GeneratePriceMods_PB7_R65676(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    If winProps.DV24_FrameHeightValue > 81 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
      Dim dOrigValue_x As Single
      Dim dValue_x As Single
      dValue_x = 0
      dValue_x += 11047
      dOrigValue_x = dValue_x
      winPMC.SetPriceModValue("Base Price", dValue_x)
      AddPricingHistory("Base Price", dValue_x, iUnit, -1, -1, -1, "=", 65669, dOrigValue_x, False)
    End If
    If winProps.DV24_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
      Dim dOrigValue_x As Single
      Dim dValue_x As Single
      dValue_x = 0
      dValue_x += 9592
      dOrigValue_x = dValue_x
      winPMC.SetPriceModValue("Base Price", dValue_x)
      AddPricingHistory("Base Price", dValue_x, iUnit, -1, -1, -1, "=", 73528, dOrigValue_x, False)
    End If
  End Sub
#End Region


#Region "GeneratePriceMods_PB7_R65677"
''' <summary>
''' Mixed or one-side leaf under R65661. It writes 10145 above 81 (code 65668) and 8805 at or below
''' (code 73529).
''' </summary>
<JitInPKCaching()> _
Private Sub GeneratePriceMods_PB7_R65677(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    If winProps.DV24_FrameHeightValue > 81 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
      Dim dOrigValue_x As Single
      Dim dValue_x As Single
      dValue_x = 0
      dValue_x += 10145
      dOrigValue_x = dValue_x
      winPMC.SetPriceModValue("Base Price", dValue_x)
      AddPricingHistory("Base Price", dValue_x, iUnit, -1, -1, -1, "=", 65668, dOrigValue_x, False)
    End If
    If winProps.DV24_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
      Dim dOrigValue_x As Single
      Dim dValue_x As Single
      dValue_x = 0
      dValue_x += 8805
      dOrigValue_x = dValue_x
      winPMC.SetPriceModValue("Base Price", dValue_x)
      AddPricingHistory("Base Price", dValue_x, iUnit, -1, -1, -1, "=", 73529, dOrigValue_x, False)
    End If
  End Sub
#End Region


#Region "GeneratePriceMods_PB7_R65679"
''' <summary>
''' Splits on frame width before any glazing test. The bands are (0, 102.5625], (102.5625, 122.0625]
''' and (122.0625, 138.375], each sent to its own method. A width of 0 or less, a width above
''' 138.375, or a hidden width field matches no band, so nothing is priced.
''' </summary>
<JitInPKCaching()> _
Private Sub GeneratePriceMods_PB7_R65679(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
      ' The lower bound is strict and the upper is inclusive. A width of exactly 102.5625
      ' therefore lands in this first band, not the second. The repeated IsVisible call adds no
      ' extra condition beyond the first.
      If winProps.DV5_FrameWidthValue > 0 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue <= 102.5625F AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
          GeneratePriceMods_PB7_R65680(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
      ' Middle band. For example, a width of 110 is above 102.5625 and at most 122.0625, so R65686
      ' is called.
      If winProps.DV5_FrameWidthValue > 102.5625F AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue <= 122.0625F AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
          GeneratePriceMods_PB7_R65686(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
      ' Top band up to 138.375 inclusive. The F suffix makes the bounds Single literals, matching
      ' the Single width field.
      If winProps.DV5_FrameWidthValue > 122.0625F AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue <= 138.375F AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
          GeneratePriceMods_PB7_R65687(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
  End Sub
#End Region


#Region "GeneratePriceMods_PB7_R65680"
''' <summary>
''' Glazing dispatcher for the narrowest width band. It follows the same three-way pattern and
''' routes to R65691, R65694 or R65697.
''' </summary>
<JitInPKCaching()> _
Private Sub GeneratePriceMods_PB7_R65680(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
      If winProps.QV4_Glass_GlazingMethodAnswer = "Single Exterior & Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
          GeneratePriceMods_PB7_R65691(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
      If winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
          GeneratePriceMods_PB7_R65694(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
      ' Any of the five one-side or mixed answers, with the question visible, selects R65697. The
      ' other two answers are handled by the earlier tests.
      If winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
          GeneratePriceMods_PB7_R65697(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
  End Sub
#End Region


#Region "GeneratePriceMods_PB7_R65691"
''' <summary>
''' Single-glazed leaf reached through the first width band. Tracing width 100, answer "Single
''' Exterior &amp; Interior" and height 84: the call path is R65679, then R65680, then here, and the
''' base price becomes 11221.
''' </summary>
<JitInPKCaching()> _
Private Sub GeneratePriceMods_PB7_R65691(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    ' Above 81 the history code is 65678, paired with the amount 11221.
    If winProps.DV24_FrameHeightValue > 81 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
      Dim dOrigValue_x As Single
      Dim dValue_x As Single
      dValue_x = 0
      dValue_x += 11221
      dOrigValue_x = dValue_x
      winPMC.SetPriceModValue("Base Price", dValue_x)
      AddPricingHistory("Base Price", dValue_x, iUnit, -1, -1, -1, "=", 65678, dOrigValue_x, False)
    End If
    ' At or below 81 the amount is 9825, logged with code 73530, the highest lower-height code in
    ' this chain.
    If winProps.DV24_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
      Dim dOrigValue_x As Single
      Dim dValue_x As Single
      dValue_x = 0
      dValue_x += 9825
      dOrigValue_x = dValue_x
      winPMC.SetPriceModValue("Base Price", dValue_x)
      AddPricingHistory("Base Price", dValue_x, iUnit, -1, -1, -1, "=", 73530, dOrigValue_x, False)
    End If
  End Sub
#End Region


#End Region

End Class
