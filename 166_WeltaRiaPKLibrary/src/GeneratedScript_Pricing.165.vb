' Computes the "Base Price" price mod for price-book-7 windows through a tree of rule methods that
' all take the same window-set, window, grille and container arguments. Dispatchers test series
' ID, product type, frame width and height brackets, glazing method and a lazily evaluated
' all-PVC-sill condition. Leaf rules pick a fixed amount from the jamb depth or frame height and
' assign it with SetPriceModValue. Parent rules call their children before their own adjustments,
' so an assigned base is then raised by an addition and scaled by a glazing multiplier. Each write
' is followed by AddPricingHistory, which logs the operator, a rule number and the operand, and
' winPMC plus the cached flags on winProps are the state the calls share.
Imports ADUI = ZALDETIA.DataModels.Unit.UnitExtensions
Imports CUSTLIB = ZALDETIA.Business.CustomLibrary
Imports DevExpress.Data.Helpers
Imports DevExpress.Data.ODataLinq.Helpers
Imports DevExpress.Pdf.Native
Imports DevExpress.Utils.Filtering.Internal
Imports DevExpress.XtraPdfViewer
Imports DevExpress.XtraRichEdit.Model
Imports DevExpress.XtraSpreadsheet.Commands
Imports Microsoft.VisualBasic.ApplicationServices
Imports MSGLIB = WeltaRia.MessageManager.Library

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Price Markup Rules"

#Region "Price Mod Rules - PB7"

    ''' <summary>
    ''' Chooses between two base-price tables by frame height, using a boundary of 81.1875 when the
    ''' sill is not all PVC and 81.5 when it is. Each block pairs one height test with one value of
    ''' CF_IsAllPVCSill, so exactly one block matches a visible height. For example, a height of
    ''' 81.25 calls R79571 for an all-PVC sill (81.25 &lt;= 81.5) and R79575 otherwise (81.25 &gt;
    ''' 81.1875). When the frame height field is hidden, nothing is called and the condition is
    ''' never evaluated.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute>
    Private Sub GeneratePriceMods_PB7_R79510(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
If winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
' The CustomCondition result is stored on winProps, and CFNotSet_IsAllPVCSill marks it as not yet
' computed. The first block that gets here evaluates it. Later blocks, and R79517, which tests the
' same pair, reuse the stored value while the flag stays False. The flag must be cleared after the
' assignment, or every later block would run the condition again.
If winProps.CFNotSet_IsAllPVCSill Then
winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
winProps.CFNotSet_IsAllPVCSill = False
End If

If Not winProps.CF_IsAllPVCSill Then
Call GeneratePriceMods_PB7_R79571(wsProps, winProps, gaProps, winPMC, iUnit)
End If
End If
If winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
If winProps.CFNotSet_IsAllPVCSill Then
winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
winProps.CFNotSet_IsAllPVCSill = False
End If

If winProps.CF_IsAllPVCSill Then
Call GeneratePriceMods_PB7_R79571(wsProps, winProps, gaProps, winPMC, iUnit)
End If
End If

If winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
If winProps.CFNotSet_IsAllPVCSill Then
winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
winProps.CFNotSet_IsAllPVCSill = False
End If

If Not winProps.CF_IsAllPVCSill Then
Call GeneratePriceMods_PB7_R79575(wsProps, winProps, gaProps, winPMC, iUnit)
End If
End If
If winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
If winProps.CFNotSet_IsAllPVCSill Then
winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
winProps.CFNotSet_IsAllPVCSill = False
End If

If winProps.CF_IsAllPVCSill Then
Call GeneratePriceMods_PB7_R79575(wsProps, winProps, gaProps, winPMC, iUnit)
End If
End If
    End Sub

    ''' <summary>
    ''' Leaf rule that assigns (operator "=") the base price from the jamb depth answer: 6941 for 5
    ''' 3/8 or 5 1/2 inch, and 7088 for 6 5/8 or 7 1/4 inch. Any other answer leaves Base Price
    ''' untouched. Matching is by exact string, including the trailing inch mark, so the literals
    ''' must agree with the answer text character for character.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute>
    Private Sub GeneratePriceMods_PB7_R79571(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
Dim fBasePrice As Single
' In VB a doubled quote inside a literal is one quote character, so "5 3/8""" is the text 5 3/8
' followed by an inch mark.
If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
fBasePrice = 0
fBasePrice = fBasePrice + 6941
Dim PrePrice As Single = fBasePrice
winPMC.SetPriceModValue("Base Price", fBasePrice)
' For an assignment the logged PrePrice equals the new value. The rule number passed (79570 here,
' 79569 in the next branch) is not the method's own number and differs per branch.
AddPricingHistory("Base Price", fBasePrice, iUnit, -1, SubUnitTypes.UseActualValue, -1, "=", 79570, PrePrice, False)
End If
If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
fBasePrice = 0
fBasePrice = fBasePrice + 7088
Dim PrePrice As Single = fBasePrice
winPMC.SetPriceModValue("Base Price", fBasePrice)
AddPricingHistory("Base Price", fBasePrice, iUnit, -1, SubUnitTypes.UseActualValue, -1, "=", 79569, PrePrice, False)
End If
    End Sub

    ''' <summary>
    ''' Table that R79510 uses above its height boundary, with the same jamb-depth split as R79571:
    ''' 8306 for the shallower depths and 8453 for 6 5/8 or 7 1/4 inch. Unmatched answers assign
    ''' nothing.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute>
    Private Sub GeneratePriceMods_PB7_R79575(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
Dim fBasePrice As Single
If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
fBasePrice = 0
fBasePrice = fBasePrice + 8306
Dim PrePrice As Single = fBasePrice
winPMC.SetPriceModValue("Base Price", fBasePrice)
AddPricingHistory("Base Price", fBasePrice, iUnit, -1, SubUnitTypes.UseActualValue, -1, "=", 79508, PrePrice, False)
End If
If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
fBasePrice = 0
fBasePrice = fBasePrice + 8453
Dim PrePrice As Single = fBasePrice
winPMC.SetPriceModValue("Base Price", fBasePrice)
AddPricingHistory("Base Price", fBasePrice, iUnit, -1, SubUnitTypes.UseActualValue, -1, "=", 79507, PrePrice, False)
End If
    End Sub

    ''' <summary>
    ''' Same structure and thresholds as R79510, and it shares that method's cached sill condition
    ''' on winProps. It routes to R79574 at or below the boundary and to R79576 above it, so exactly
    ''' one of the two runs for a visible height.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute>
    Private Sub GeneratePriceMods_PB7_R79517(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
If winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
If winProps.CFNotSet_IsAllPVCSill Then
winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
winProps.CFNotSet_IsAllPVCSill = False
End If

If Not winProps.CF_IsAllPVCSill Then
Call GeneratePriceMods_PB7_R79574(wsProps, winProps, gaProps, winPMC, iUnit)
End If
End If
If winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
If winProps.CFNotSet_IsAllPVCSill Then
winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
winProps.CFNotSet_IsAllPVCSill = False
End If

If winProps.CF_IsAllPVCSill Then
Call GeneratePriceMods_PB7_R79574(wsProps, winProps, gaProps, winPMC, iUnit)
End If
End If

If winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
If winProps.CFNotSet_IsAllPVCSill Then
winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
winProps.CFNotSet_IsAllPVCSill = False
End If

If Not winProps.CF_IsAllPVCSill Then
Call GeneratePriceMods_PB7_R79576(wsProps, winProps, gaProps, winPMC, iUnit)
End If
End If
If winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
If winProps.CFNotSet_IsAllPVCSill Then
winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
winProps.CFNotSet_IsAllPVCSill = False
End If

If winProps.CF_IsAllPVCSill Then
Call GeneratePriceMods_PB7_R79576(wsProps, winProps, gaProps, winPMC, iUnit)
End If
End If
    End Sub

    ''' <summary>
    ''' Table for R79517 at or below its boundary: 7228 for 5 3/8 or 5 1/2 inch jamb depth, and 7401
    ''' for 6 5/8 or 7 1/4 inch, both assigned with "=".
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute>
    Private Sub GeneratePriceMods_PB7_R79574(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
Dim fBasePrice As Single
If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
fBasePrice = 0
fBasePrice = fBasePrice + 7228
Dim PrePrice As Single = fBasePrice
winPMC.SetPriceModValue("Base Price", fBasePrice)
AddPricingHistory("Base Price", fBasePrice, iUnit, -1, SubUnitTypes.UseActualValue, -1, "=", 79573, PrePrice, False)
End If
If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
fBasePrice = 0
fBasePrice = fBasePrice + 7401
Dim PrePrice As Single = fBasePrice
winPMC.SetPriceModValue("Base Price", fBasePrice)
AddPricingHistory("Base Price", fBasePrice, iUnit, -1, SubUnitTypes.UseActualValue, -1, "=", 79572, PrePrice, False)
End If
    End Sub

    ''' <summary>
    ''' Table for R79517 above its boundary: 8734 for the shallower jamb depths and 8908 for the
    ''' deeper ones. Any other depth answer leaves Base Price as it was.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute>
    Private Sub GeneratePriceMods_PB7_R79576(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
Dim fBasePrice As Single
If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
fBasePrice = 0
fBasePrice = fBasePrice + 8734
Dim PrePrice As Single = fBasePrice
winPMC.SetPriceModValue("Base Price", fBasePrice)
AddPricingHistory("Base Price", fBasePrice, iUnit, -1, SubUnitTypes.UseActualValue, -1, "=", 79516, PrePrice, False)
End If
If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
fBasePrice = 0
fBasePrice = fBasePrice + 8908
Dim PrePrice As Single = fBasePrice
winPMC.SetPriceModValue("Base Price", fBasePrice)
AddPricingHistory("Base Price", fBasePrice, iUnit, -1, SubUnitTypes.UseActualValue, -1, "=", 79515, PrePrice, False)
End If
    End Sub

    ''' <summary>
    ''' Gate for series 1, 18 and 4; any other series ID adds nothing. R65637 tests the series again
    ''' to pick a per-series rule, so a series added here also needs a branch there.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute>
    Private Sub GeneratePriceMods_PB7_R86293(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
If winProps.iSeriesID = 1 _
OrElse winProps.iSeriesID = 18 _
OrElse winProps.iSeriesID = 4 Then
Call GeneratePriceMods_PB7_R65637(wsProps, winProps, gaProps, winPMC, iUnit)
End If
    End Sub

    ''' <summary>
    ''' Sends series 18 to R65643, series 1 to R65618 and series 4 to R82050. The Ifs are
    ''' independent, but a window carries one series ID, so at most one branch runs.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute>
    Private Sub GeneratePriceMods_PB7_R65637(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
If winProps.iSeriesID = 18 Then
Call GeneratePriceMods_PB7_R65643(wsProps, winProps, gaProps, winPMC, iUnit)
End If
If winProps.iSeriesID = 1 Then
Call GeneratePriceMods_PB7_R65618(wsProps, winProps, gaProps, winPMC, iUnit)
End If
If winProps.iSeriesID = 4 Then
Call GeneratePriceMods_PB7_R82050(wsProps, winProps, gaProps, winPMC, iUnit)
End If
    End Sub

    ''' <summary>
    ''' Series 18 rule, where order matters. First the sub-rules for product type 24 or 25 and
    ''' window-set type 26 run and may assign a base, then 154 is added, then a set-only glazing
    ''' multiplier is applied. Example: width 50, height 80 and "Exterior Set Only, Single" reach
    ''' R65650, which assigns 6392; the addition gives 6546, and the 0.6 factor gives 3927.6.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute>
    Private Sub GeneratePriceMods_PB7_R65643(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
Dim fBasePrice As Single
If winProps.iPType = 24 Then
Call GeneratePriceMods_PB7_R65644(wsProps, winProps, gaProps, winPMC, iUnit)
End If
If winProps.iPType = 25 Then
Call GeneratePriceMods_PB7_R65679(wsProps, winProps, gaProps, winPMC, iUnit)
End If
' This test reads the window set's type rather than the window's and does not exclude the
' product-type tests above, so its rule runs after whatever those have assigned.
If wsProps.iWSPType = 26 Then
Call GeneratePriceMods_PB7_R66237(wsProps, winProps, gaProps, winPMC, iUnit)
End If
' If True makes the addition unconditional. It reads the current Base Price, so if no sub-rule
' assigned one, 154 is added to whatever the container already holds.
If True Then
fBasePrice = 0
fBasePrice = fBasePrice + 154
Dim PrePrice As Single = fBasePrice
' PrePrice was captured before the stored value was added, so the history records the operand 154,
' not the previous base price.
fBasePrice = fBasePrice + winPMC.GetPriceModValue("Base Price")
winPMC.SetPriceModValue("Base Price", fBasePrice)
AddPricingHistory("Base Price", fBasePrice, iUnit, -1, SubUnitTypes.UseActualValue, -1, "+", 65641, PrePrice, False)
End If
If winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
fBasePrice = 0
fBasePrice = fBasePrice + 0.6
Dim PrePrice As Single = fBasePrice
' The factor is multiplied by the stored base price, which scales it to 60 percent. As with the
' addition, the history logs the factor rather than the prior amount.
fBasePrice = fBasePrice * winPMC.GetPriceModValue("Base Price")
winPMC.SetPriceModValue("Base Price", fBasePrice)
AddPricingHistory("Base Price", fBasePrice, iUnit, -1, SubUnitTypes.UseActualValue, -1, "x", 65701, PrePrice, False)
End If
If winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
fBasePrice = 0
fBasePrice = fBasePrice + 0.65
Dim PrePrice As Single = fBasePrice
fBasePrice = fBasePrice * winPMC.GetPriceModValue("Base Price")
winPMC.SetPriceModValue("Base Price", fBasePrice)
AddPricingHistory("Base Price", fBasePrice, iUnit, -1, SubUnitTypes.UseActualValue, -1, "x", 65700, PrePrice, False)
End If
    End Sub

    ''' <summary>
    ''' Picks a frame-width bracket: (0, 58.125], (58.125, 70], (70, 83] or (83, 94]. Each bound is
    ''' open on one side and closed on the other, so a visible width in range matches exactly one
    ''' bracket; for example, 70 goes to R65652 and 70.01 to R65659. A width of 0 or less, above 94,
    ''' or hidden calls nothing, so this chain assigns no base price.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute>
    Private Sub GeneratePriceMods_PB7_R65644(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
If winProps.DV5_FrameWidthValue > 0 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue <= 58.125 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
Call GeneratePriceMods_PB7_R65645(wsProps, winProps, gaProps, winPMC, iUnit)
End If
If winProps.DV5_FrameWidthValue > 58.125 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue <= 70 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
Call GeneratePriceMods_PB7_R65652(wsProps, winProps, gaProps, winPMC, iUnit)
End If
If winProps.DV5_FrameWidthValue <= 83 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue > 70 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
Call GeneratePriceMods_PB7_R65659(wsProps, winProps, gaProps, winPMC, iUnit)
End If
If winProps.DV5_FrameWidthValue <= 94 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue > 83 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
Call GeneratePriceMods_PB7_R65661(wsProps, winProps, gaProps, winPMC, iUnit)
End If
    End Sub

    ''' <summary>
    ''' In the narrowest width bracket, the glazing method chooses the table. "Single Exterior &amp;
    ''' Interior" goes to R65646 and "Thermo Exterior &amp; Interior" to R65649, while five set-only
    ''' or mixed answers share R65650. A hidden glazing question or any other answer calls nothing.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute>
    Private Sub GeneratePriceMods_PB7_R65645(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
If winProps.QV4_Glass_GlazingMethodAnswer = "Single Exterior & Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
Call GeneratePriceMods_PB7_R65646(wsProps, winProps, gaProps, winPMC, iUnit)
End If
If winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
Call GeneratePriceMods_PB7_R65649(wsProps, winProps, gaProps, winPMC, iUnit)
End If
' The four set-only answers reach R65650 here and are later scaled by 0.6 or 0.65 in R65643.
' "Thermo Exterior Single Interior" reaches the same table without a multiplier.
If winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
Call GeneratePriceMods_PB7_R65650(wsProps, winProps, gaProps, winPMC, iUnit)
End If
    End Sub

    ''' <summary>
    ''' Splits at a height of 81, unlike the 81.1875 and 81.5 boundaries in R79510. Above 81 it
    ''' assigns 7076, at or below it assigns 6086, and a hidden height assigns nothing.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute>
    Private Sub GeneratePriceMods_PB7_R65646(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
Dim fBasePrice As Single
If winProps.DV24_FrameHeightValue > 81 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
fBasePrice = 0
fBasePrice = fBasePrice + 7076
Dim PrePrice As Single = fBasePrice
winPMC.SetPriceModValue("Base Price", fBasePrice)
AddPricingHistory("Base Price", fBasePrice, iUnit, -1, SubUnitTypes.UseActualValue, -1, "=", 65642, PrePrice, False)
End If
If winProps.DV24_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
fBasePrice = 0
fBasePrice = fBasePrice + 6086
Dim PrePrice As Single = fBasePrice
winPMC.SetPriceModValue("Base Price", fBasePrice)
AddPricingHistory("Base Price", fBasePrice, iUnit, -1, SubUnitTypes.UseActualValue, -1, "=", 73518, PrePrice, False)
End If
    End Sub

    ''' <summary>
    ''' Thermo table for the narrowest width: 8328 above a height of 81 and 6916 at or below,
    ''' assigned with "=" so any earlier value is replaced.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute>
    Private Sub GeneratePriceMods_PB7_R65649(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
Dim fBasePrice As Single
If winProps.DV24_FrameHeightValue > 81 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
fBasePrice = 0
fBasePrice = fBasePrice + 8328
Dim PrePrice As Single = fBasePrice
winPMC.SetPriceModValue("Base Price", fBasePrice)
AddPricingHistory("Base Price", fBasePrice, iUnit, -1, SubUnitTypes.UseActualValue, -1, "=", 65647, PrePrice, False)
End If
If winProps.DV24_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
fBasePrice = 0
fBasePrice = fBasePrice + 6916
Dim PrePrice As Single = fBasePrice
winPMC.SetPriceModValue("Base Price", fBasePrice)
AddPricingHistory("Base Price", fBasePrice, iUnit, -1, SubUnitTypes.UseActualValue, -1, "=", 73519, PrePrice, False)
End If
    End Sub

    ''' <summary>
    ''' Same height split with the branches in the other order: 6392 at or below 81 and 7556 above.
    ''' The tests are exclusive, so their order does not change the result.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute>
    Private Sub GeneratePriceMods_PB7_R65650(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
Dim fBasePrice As Single
If winProps.DV24_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
fBasePrice = 0
fBasePrice = fBasePrice + 6392
Dim PrePrice As Single = fBasePrice
winPMC.SetPriceModValue("Base Price", fBasePrice)
AddPricingHistory("Base Price", fBasePrice, iUnit, -1, SubUnitTypes.UseActualValue, -1, "=", 65648, PrePrice, False)
End If
If winProps.DV24_FrameHeightValue > 81 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
fBasePrice = 0
fBasePrice = fBasePrice + 7556
Dim PrePrice As Single = fBasePrice
winPMC.SetPriceModValue("Base Price", fBasePrice)
AddPricingHistory("Base Price", fBasePrice, iUnit, -1, SubUnitTypes.UseActualValue, -1, "=", 73520, PrePrice, False)
End If
    End Sub

#End Region

#End Region

End Class
