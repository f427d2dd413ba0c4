' Pricing rules for price book 1 that read one unit's question answers from winProps, look up
' amounts through DataAccess.LookupPricingAttr and write them into that unit's PriceModContainer,
' logging each change with AddPricingHistory. Two rules add a moulding paint amount onto a shared
' running total, and three rules overwrite the slab paint modifier. Two dispatcher methods pick
' which child rule runs by testing the paint answer and then the exterior and interior colour
' answers; an answer counts only when its question IsVisible. The wrapProps, wsProps and gaProps
' arguments are passed along but never read here.
Imports WeltaRia.VSAPKLibrary

Partial Public Class GeneratedScript_Pricing
   Inherits NonCS_Pricing

#Region "Script PriceBook ID: 1"

#Region "Pricing Information"


#Region "Price Book (1) -- Conditional Pricing"


#Region "Rule ID = 73267"
   ''' <summary>
   ''' Adds the door-panel Prestige Moulding paint price to the unit's shared "Paint - Prestige
   ''' Moulding" modifier. VB's AndAlso binds tighter than OrElse, so the test is three
   ''' alternatives, one per XE slab style. Each alternative also requires a visible moulding answer
   ''' other than "Unanswered" and "None".
   ''' </summary>
   <JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB1_R73267(ByVal wrapProps As WrapInfo_PB1, ByVal wsProps As WindowSetInfo_PB1, ByVal winProps As WindowInfo_PB1, ByVal gaProps As GrilleAppInfo_PB1, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

Dim sCriteria As String = ""
Dim sCriteria2 As String = ""
Dim sCriteria3 As String = ""
Dim dFinal As Single
Dim dPrice As Single

If (winProps.QV35_DoorPanel_SteelSlabStyleAnswer = "2-Panel 36 XE Slab" AndAlso IsVisible(winProps.Q35_DoorPanel_SteelSlabStyle)) AndAlso (winProps.QV140_DoorPanel_PrestigeMouldingStyleAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q140_DoorPanel_PrestigeMouldingStyle)) AndAlso (winProps.QV140_DoorPanel_PrestigeMouldingStyleAnswer <> "None" AndAlso IsVisible(winProps.Q140_DoorPanel_PrestigeMouldingStyle)) OrElse (winProps.QV35_DoorPanel_SteelSlabStyleAnswer = "2-Panel 48 XE Slab" AndAlso IsVisible(winProps.Q35_DoorPanel_SteelSlabStyle)) AndAlso (winProps.QV140_DoorPanel_PrestigeMouldingStyleAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q140_DoorPanel_PrestigeMouldingStyle)) AndAlso (winProps.QV140_DoorPanel_PrestigeMouldingStyleAnswer <> "None" AndAlso IsVisible(winProps.Q140_DoorPanel_PrestigeMouldingStyle)) OrElse (winProps.QV35_DoorPanel_SteelSlabStyleAnswer = "3-Panel XE Slab" AndAlso IsVisible(winProps.Q35_DoorPanel_SteelSlabStyle)) AndAlso (winProps.QV140_DoorPanel_PrestigeMouldingStyleAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q140_DoorPanel_PrestigeMouldingStyle)) AndAlso (winProps.QV140_DoorPanel_PrestigeMouldingStyleAnswer <> "None" AndAlso IsVisible(winProps.Q140_DoorPanel_PrestigeMouldingStyle)) Then

           sCriteria = winProps.QV140_DoorPanel_PrestigeMouldingStyleAnswer
           sCriteria2 = String.Empty
           sCriteria3 = "Prestige Moulding Paint - Door Panel"

           ' The moulding style answer is the key into the "Prestige Moulding Paint - Door Panel"
           ' pricing attribute for price book m_iPriceBookID, and the second criterion is left
           ' empty.
           dPrice = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingAttr(sCriteria3, "0", sCriteria, sCriteria2, m_iPriceBookID)

           ' dFinal keeps this rule's own amount before accumulation. For example, a lookup of 40
           ' on an existing modifier of 25 stores 65, and the history records 65 as the running
           ' value with 40 as this rule's contribution.
           dFinal = dPrice
           ' Adding rather than assigning lets the sidelite rule below add into the same key.
           ' Because both rules add, the order they run in does not change the sum.
           dPrice += winPMC.GetPriceModValue("Paint - Prestige Moulding")
           winPMC.SetPriceModValue("Paint - Prestige Moulding", dPrice)
           ' The "+" operator tag marks this entry as an increment, unlike the "=" entries of the
           ' paint rules further down.
           AddPricingHistory("Paint - Prestige Moulding", dPrice, iUnit, -1, -1, -1, "+", 73265, dFinal, False)

       End If


   End Sub
#End Region


#Region "Rule ID = 73269"
   ''' <summary>
   ''' Uses the same accumulation as the door-panel rule, but for the sidelite moulding across five
   ''' sidelite styles. In these branches the "Unanswered" check has no visibility test of its own.
   ''' The "None" clause in the same branch does require the question to be visible, so the net
   ''' condition matches the door-panel form.
   ''' </summary>
   <JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB1_R73269(ByVal wrapProps As WrapInfo_PB1, ByVal wsProps As WindowSetInfo_PB1, ByVal winProps As WindowInfo_PB1, ByVal gaProps As GrilleAppInfo_PB1, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

Dim sCriteria As String = ""
Dim sCriteria2 As String = ""
Dim sCriteria3 As String = ""
Dim dFinal As Single
Dim dPrice As Single

If (winProps.QV38_SidelitePanel_SteelSideliteStyleAnswer = "1-Panel 36 XE" AndAlso IsVisible(winProps.Q38_SidelitePanel_SteelSideliteStyle)) AndAlso (winProps.QV141_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "Unanswered") AndAlso (winProps.QV141_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "None" AndAlso IsVisible(winProps.Q141_SidelitePanel_SidelitePrestigeMouldingStyle)) OrElse (winProps.QV38_SidelitePanel_SteelSideliteStyleAnswer = "1-Panel 48 XE" AndAlso IsVisible(winProps.Q38_SidelitePanel_SteelSideliteStyle)) AndAlso (winProps.QV141_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "Unanswered") AndAlso (winProps.QV141_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "None" AndAlso IsVisible(winProps.Q141_SidelitePanel_SidelitePrestigeMouldingStyle)) OrElse (winProps.QV38_SidelitePanel_SteelSideliteStyleAnswer = "2-Panel 36 XE Slab" AndAlso IsVisible(winProps.Q38_SidelitePanel_SteelSideliteStyle)) AndAlso (winProps.QV141_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "None" AndAlso IsVisible(winProps.Q141_SidelitePanel_SidelitePrestigeMouldingStyle)) AndAlso (winProps.QV141_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "Unanswered") OrElse (winProps.QV38_SidelitePanel_SteelSideliteStyleAnswer = "2-Panel 48 XE Slab" AndAlso IsVisible(winProps.Q38_SidelitePanel_SteelSideliteStyle)) AndAlso (winProps.QV141_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "Unanswered") AndAlso (winProps.QV141_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "None" AndAlso IsVisible(winProps.Q141_SidelitePanel_SidelitePrestigeMouldingStyle)) OrElse (winProps.QV38_SidelitePanel_SteelSideliteStyleAnswer = "3-Panel XE Slab" AndAlso IsVisible(winProps.Q38_SidelitePanel_SteelSideliteStyle)) AndAlso (winProps.QV141_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "Unanswered") AndAlso (winProps.QV141_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "None" AndAlso IsVisible(winProps.Q141_SidelitePanel_SidelitePrestigeMouldingStyle)) Then

           sCriteria = winProps.QV141_SidelitePanel_SidelitePrestigeMouldingStyleAnswer
           sCriteria2 = String.Empty
           sCriteria3 = "Prestige Moulding Paint - Sidelite"

           ' Looks up under the sidelite category rather than the door-panel one, keyed by the
           ' sidelite moulding answer.
           dPrice = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingAttr(sCriteria3, "0", sCriteria, sCriteria2, m_iPriceBookID)

           dFinal = dPrice
           ' If the door-panel rule also fired for this unit, this adds on top of its amount.
           dPrice += winPMC.GetPriceModValue("Paint - Prestige Moulding")
           winPMC.SetPriceModValue("Paint - Prestige Moulding", dPrice)
           AddPricingHistory("Paint - Prestige Moulding", dPrice, iUnit, -1, -1, -1, "+", 73268, dFinal, False)

       End If


   End Sub
#End Region


#Region "Rule ID = 74077"
   ''' <summary>
   ''' Dispatches on the paint question. Each branch compares the same answer with a different
   ''' literal, so at most one child rule runs per call. None runs if the question is hidden or its
   ''' answer matches none of the four. For example, a visible "Interior" answer runs R74091 alone.
   ''' </summary>
   <JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB1_R74077(ByVal wrapProps As WrapInfo_PB1, ByVal wsProps As WindowSetInfo_PB1, ByVal winProps As WindowInfo_PB1, ByVal gaProps As GrilleAppInfo_PB1, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

Dim bActivated As Boolean = ((winProps.QV42_ColorFinish_PaintAnswer = "Exterior") AndAlso IsVisible(winProps.Q42_ColorFinish_Paint))

If bActivated Then
           GeneratePriceMods_PB1_R74089(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
       End If

' bActivated is reassigned rather than combined, so each test stands on its own.
bActivated = ((winProps.QV42_ColorFinish_PaintAnswer = "Interior") AndAlso IsVisible(winProps.Q42_ColorFinish_Paint))

If bActivated Then
           GeneratePriceMods_PB1_R74091(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
       End If

bActivated = ((winProps.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)") AndAlso IsVisible(winProps.Q42_ColorFinish_Paint))

If bActivated Then
           GeneratePriceMods_PB1_R74093(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
       End If

bActivated = ((winProps.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)") AndAlso IsVisible(winProps.Q42_ColorFinish_Paint))

If bActivated Then
           GeneratePriceMods_PB1_R74095(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
       End If

   End Sub
#End Region


#Region "Rule ID = 74089"
   ''' <summary>
   ''' Sets the exterior one-colour paint price, reached from R74077 when the paint answer is
   ''' "Exterior". It fires when the exterior colour is "all same color", or when a visible standard
   ''' slab colour is chosen that is neither "Unanswered" nor "No Paint". The two clauses of that
   ''' second alternative bind together before OrElse.
   ''' </summary>
   <JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB1_R74089(ByVal wrapProps As WrapInfo_PB1, ByVal wsProps As WindowSetInfo_PB1, ByVal winProps As WindowInfo_PB1, ByVal gaProps As GrilleAppInfo_PB1, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

Dim sCriteria As String = ""
Dim sCriteria2 As String = ""
Dim sCriteria3 As String = ""
Dim dFinal As Single
Dim dPrice As Single

If (winProps.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color" AndAlso IsVisible(winProps.Q44_ColorFinish_ExteriorPaintColor)) OrElse (winProps.QV45_ColorFinish_ExteriorSlabStandardColorAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q45_ColorFinish_ExteriorSlabStandardColor)) AndAlso (winProps.QV45_ColorFinish_ExteriorSlabStandardColorAnswer <> "No Paint" AndAlso IsVisible(winProps.Q45_ColorFinish_ExteriorSlabStandardColor)) Then

           ' The lookup criterion is the iPType value rather than a question answer, so the price
           ' depends on that property of the unit.
           sCriteria = winProps.iPType
           sCriteria2 = String.Empty
           sCriteria3 = "Paint - One Color (New)"

           dPrice = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingAttr(sCriteria3, "0", sCriteria, sCriteria2, m_iPriceBookID)

           dFinal = dPrice
           ' SetPriceModValue overwrites the slab paint modifier instead of adding to it, and the
           ' history uses "=" to match. Whichever of these paint rules runs last for a unit sets
           ' the value.
           winPMC.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep (U)", dPrice)
           AddPricingHistory("Paint - Slab, Glass Moulding and Sweep (U)", dPrice, iUnit, -1, -1, -1, "=", 74087, dFinal, False)

       End If


   End Sub
#End Region


#Region "Rule ID = 74091"
   ''' <summary>
   ''' Interior counterpart of R74089, reached when the paint answer is "Interior". It tests the
   ''' interior colour and interior slab colour questions instead of the exterior ones.
   ''' </summary>
   <JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB1_R74091(ByVal wrapProps As WrapInfo_PB1, ByVal wsProps As WindowSetInfo_PB1, ByVal winProps As WindowInfo_PB1, ByVal gaProps As GrilleAppInfo_PB1, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

Dim sCriteria As String = ""
Dim sCriteria2 As String = ""
Dim sCriteria3 As String = ""
Dim dFinal As Single
Dim dPrice As Single

If (winProps.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color" AndAlso IsVisible(winProps.Q46_ColorFinish_InteriorPaintColor)) OrElse (winProps.QV47_ColorFinish_InteriorSlabColorAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q47_ColorFinish_InteriorSlabColor)) AndAlso (winProps.QV47_ColorFinish_InteriorSlabColorAnswer <> "No Paint" AndAlso IsVisible(winProps.Q47_ColorFinish_InteriorSlabColor)) Then

           sCriteria = winProps.iPType
           sCriteria2 = String.Empty
           sCriteria3 = "Paint - One Color (New)"

           dPrice = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingAttr(sCriteria3, "0", sCriteria, sCriteria2, m_iPriceBookID)

           dFinal = dPrice
           ' Writes the same modifier key as R74089. R74077 runs at most one of them per call, so
           ' they cannot overwrite each other within one dispatch.
           winPMC.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep (U)", dPrice)
           AddPricingHistory("Paint - Slab, Glass Moulding and Sweep (U)", dPrice, iUnit, -1, -1, -1, "=", 74090, dFinal, False)

       End If


   End Sub
#End Region


#Region "Rule ID = 74093"
   ''' <summary>
   ''' Sets the paint price for both sides painted one colour. Its test is the constant True, so the
   ''' choice rests entirely with R74077, which calls it only for a visible "Yes (Exterior and
   ''' Interior Same)" answer.
   ''' </summary>
   <JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB1_R74093(ByVal wrapProps As WrapInfo_PB1, ByVal wsProps As WindowSetInfo_PB1, ByVal winProps As WindowInfo_PB1, ByVal gaProps As GrilleAppInfo_PB1, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

Dim sCriteria As String = ""
Dim sCriteria2 As String = ""
Dim sCriteria3 As String = ""
Dim dFinal As Single
Dim dPrice As Single

If (True) Then

           sCriteria = winProps.iPType
           sCriteria2 = String.Empty
           ' Looked up under its own attribute name rather than "Paint - One Color (New)", so the
           ' two-sided case is priced apart from the single-side rules.
           sCriteria3 = "Paint - Ext_Int One Color (New)"

           dPrice = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingAttr(sCriteria3, "0", sCriteria, sCriteria2, m_iPriceBookID)

           dFinal = dPrice
           winPMC.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep (U)", dPrice)
           AddPricingHistory("Paint - Slab, Glass Moulding and Sweep (U)", dPrice, iUnit, -1, -1, -1, "=", 74092, dFinal, False)

       End If


   End Sub
#End Region


#Region "Rule ID = 74095"
   ''' <summary>
   ''' Second-level dispatcher for "Yes (Exterior and Interior Different)". It pairs the exterior
   ''' and interior colour answers, each counting only when visible, and picks one of four child
   ''' rules. The pairs are mutually exclusive, so at most one runs. If either answer is anything
   ''' other than "all same color" or "different colors", none runs.
   ''' </summary>
   <JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB1_R74095(ByVal wrapProps As WrapInfo_PB1, ByVal wsProps As WindowSetInfo_PB1, ByVal winProps As WindowInfo_PB1, ByVal gaProps As GrilleAppInfo_PB1, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

' Both sides "different colors" leads to R74129.
Dim bActivated As Boolean = ((winProps.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors") AndAlso IsVisible(winProps.Q44_ColorFinish_ExteriorPaintColor))

' AndAlso short-circuits, so the interior question is evaluated only when the exterior test
' passed.
bActivated = bActivated AndAlso ((winProps.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors") AndAlso IsVisible(winProps.Q46_ColorFinish_InteriorPaintColor))

If bActivated Then
           GeneratePriceMods_PB1_R74129(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
       End If

' Interior "different colors" with exterior "all same color" leads to R74133. Which half is tested
' first does not affect the result.
bActivated = ((winProps.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors") AndAlso IsVisible(winProps.Q46_ColorFinish_InteriorPaintColor))

bActivated = bActivated AndAlso ((winProps.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color") AndAlso IsVisible(winProps.Q44_ColorFinish_ExteriorPaintColor))

If bActivated Then
           GeneratePriceMods_PB1_R74133(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
       End If

' Interior "all same color" with exterior "different colors" leads to R74137.
bActivated = ((winProps.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color") AndAlso IsVisible(winProps.Q46_ColorFinish_InteriorPaintColor))

bActivated = bActivated AndAlso ((winProps.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors") AndAlso IsVisible(winProps.Q44_ColorFinish_ExteriorPaintColor))

If bActivated Then
           GeneratePriceMods_PB1_R74137(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
       End If

' Both sides "all same color" leads to R74140.
bActivated = ((winProps.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color") AndAlso IsVisible(winProps.Q46_ColorFinish_InteriorPaintColor))

bActivated = bActivated AndAlso ((winProps.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color") AndAlso IsVisible(winProps.Q44_ColorFinish_ExteriorPaintColor))

If bActivated Then
           GeneratePriceMods_PB1_R74140(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
       End If

   End Sub
#End Region


#End Region

#End Region

#End Region

#Region "Script PriceBook ID: 18 -- Disabled"

#End Region

End Class
