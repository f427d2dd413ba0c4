' Builds one window's "Fiberglass Charge" price mod for price book 8. It reads the window's
' fiberglass texture, slab material and manufacturer answers and applies a series of independent
' rules. Each rule that fires reads the running total from winPMC, adds a fixed or looked-up
' amount, writes the total back and records a pricing-history entry, so the rules stack in the
' order shown. Two custom width conditions are evaluated lazily and cached on winProps, so they
' are called at most once while their NotSet flags stay False. The last rule, for MasterGrain,
' sets the charge outright and discards everything the earlier rules accumulated.
Imports WeltaRia.Interface
Imports WeltaRia.DataAccessInterface

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "PriceMod Rules for PriceBook: 8 - Fenronia"

    ''' <summary>
    ''' Applies every Fiberglass Charge rule to one window unit. iUnit is used only to tag the
    ''' history rows. The method returns nothing; its effects are the updated value in winPMC, the
    ''' history entries and the width results cached on winProps. Several rules can fire for one
    ''' window, and their amounts add up in the container.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R70984(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        'If Quote/OrderHeader/QuestionGroupHeader/QuestionGroup/QuestionHeader/Question/Answer  = Woodgrain Oak AND Question  Is Visible AND ( IsSlabCallWidth12C @ CustomCondition)  OR Quote/OrderHeader/QuestionGroupHeader/QuestionGroup/QuestionHeader/Question/Answer  = Woodgrain Oak AND Question  Is Visible AND ( IsSlabCallWidth12C @ CustomCondition)  OR Quote/OrderHeader/QuestionGroupHeader/QuestionGroup/QuestionHeader/Question/Answer  = Woodgrain Oak AND Question  Is Visible AND ( IsSlabCallWidth14C @ CustomCondition)  OR Quote/OrderHeader/QuestionGroupHeader/QuestionGroup/QuestionHeader/Question/Answer  = Woodgrain Oak AND Question  Is Visible AND ( IsSlabCallWidth14C @ CustomCondition)  Then Begin PriceModBlock
        Dim OldValue As Single
        ' OldValue keeps a rule's own increment for the history entry. Delta holds that increment
        ' first and then becomes the new running total once the container's current value is
        ' added.
        Dim Delta As Single
        ' FieldVal0 to FieldVal2 are filled only by the table-lookup rule near the end. They stay
        ' empty when that rule does not fire.
        Dim FieldVal0 As String = ""
        Dim FieldVal1 As String = ""
        Dim FieldVal2 As String = ""
        ' bCondition is shared by the width-gated rules. Each of those rules first assigns it
        ' afresh from a texture test, so no result carries over from the rule before.
        Dim bCondition As Boolean

        ' Rule 71524 has four OR branches: sidelite Oak with width 12, slab Oak with width 12,
        ' sidelite Oak with width 14, and slab Oak with width 14. Together they mean that either
        ' panel is Woodgrain Oak and visible and either width condition holds. The charge is added
        ' once even when both panels match. AndAlso calls IsVisible only when the answer text
        ' already matches.
        bCondition = winProps.QV132_SidelitePanel_FiberglassSideliteTextureAnswer = "Woodgrain Oak" AndAlso IsVisible(winProps.Q132_SidelitePanel_FiberglassSideliteTexture)
        If bCondition Then
            ' CustomCondition is called only when the texture test passed and the cache flag is
            ' still set. Its result is stored on winProps and the flag is cleared, so every later
            ' test in this method reads the cached Boolean instead of evaluating the condition
            ' again.
            If winProps.CFNotSet_IsSlabCallWidth12 Then
                winProps.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsSlabCallWidth12 = False
            End If
            bCondition = winProps.CF_IsSlabCallWidth12
        End If
        ' Each later branch runs only when every earlier branch came out False. This gives
        ' short-circuit OR across the four branches and skips CustomCondition calls once a match
        ' is found.
        If Not bCondition Then
            bCondition = winProps.QV133_DoorPanel_FiberglassSlabTextureAnswer = "Woodgrain Oak" AndAlso IsVisible(winProps.Q133_DoorPanel_FiberglassSlabTexture)
            If bCondition Then
                If winProps.CFNotSet_IsSlabCallWidth12 Then
                    winProps.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth12 = False
                End If
                bCondition = winProps.CF_IsSlabCallWidth12
            End If
        End If
        ' These are the same two texture tests, now paired with the width 14 condition. Control
        ' reaches them only when neither panel matched together with width 12.
        If Not bCondition Then
            bCondition = winProps.QV132_SidelitePanel_FiberglassSideliteTextureAnswer = "Woodgrain Oak" AndAlso IsVisible(winProps.Q132_SidelitePanel_FiberglassSideliteTexture)
            If bCondition Then
                If winProps.CFNotSet_IsSlabCallWidth14 Then
                    winProps.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth14 = False
                End If
                bCondition = winProps.CF_IsSlabCallWidth14
            End If
        End If
        If Not bCondition Then
            bCondition = winProps.QV133_DoorPanel_FiberglassSlabTextureAnswer = "Woodgrain Oak" AndAlso IsVisible(winProps.Q133_DoorPanel_FiberglassSlabTexture)
            If bCondition Then
                If winProps.CFNotSet_IsSlabCallWidth14 Then
                    winProps.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth14 = False
                End If
                bCondition = winProps.CF_IsSlabCallWidth14
            End If
        End If
        ' Worked example: the charge is 0, the sidelite is Woodgrain Oak and visible, and width 12
        ' is True. Delta is 958 and OldValue is 958. The stored total becomes 958, and it is
        ' logged under rule 71524 with "+".
        If bCondition Then
            Delta = 0
            Delta = Delta + 958
            OldValue = Delta
            ' The current container value is read here rather than once at the start of the
            ' method. That is what lets rules stack, since each rule sees the total left by the
            ' rules before it.
            Delta = Delta + winPMC.GetPriceModValue("Fiberglass Charge")
            winPMC.SetPriceModValue("Fiberglass Charge", Delta)
            ' The history entry receives the new total as its value and the increment as OldValue,
            ' along with the operator and the rule number. The omitted arguments keep their
            ' optional defaults.
            AddPricingHistory("Fiberglass Charge", Delta, iUnit, , , , "+", 71524, OldValue)
        End If

        ' Rule 71525 uses the same width-gated structure as rule 71524, but for a Smooth texture
        ' on either panel, and adds 418.
        bCondition = winProps.QV132_SidelitePanel_FiberglassSideliteTextureAnswer = "Smooth" AndAlso IsVisible(winProps.Q132_SidelitePanel_FiberglassSideliteTexture)
        If bCondition Then
            If winProps.CFNotSet_IsSlabCallWidth12 Then
                winProps.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsSlabCallWidth12 = False
            End If
            bCondition = winProps.CF_IsSlabCallWidth12
        End If
        If Not bCondition Then
            bCondition = winProps.QV133_DoorPanel_FiberglassSlabTextureAnswer = "Smooth" AndAlso IsVisible(winProps.Q133_DoorPanel_FiberglassSlabTexture)
            If bCondition Then
                If winProps.CFNotSet_IsSlabCallWidth12 Then
                    winProps.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth12 = False
                End If
                bCondition = winProps.CF_IsSlabCallWidth12
            End If
        End If
        If Not bCondition Then
            bCondition = winProps.QV132_SidelitePanel_FiberglassSideliteTextureAnswer = "Smooth" AndAlso IsVisible(winProps.Q132_SidelitePanel_FiberglassSideliteTexture)
            If bCondition Then
                If winProps.CFNotSet_IsSlabCallWidth14 Then
                    winProps.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth14 = False
                End If
                bCondition = winProps.CF_IsSlabCallWidth14
            End If
        End If
        If Not bCondition Then
            bCondition = winProps.QV133_DoorPanel_FiberglassSlabTextureAnswer = "Smooth" AndAlso IsVisible(winProps.Q133_DoorPanel_FiberglassSlabTexture)
            If bCondition Then
                If winProps.CFNotSet_IsSlabCallWidth14 Then
                    winProps.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth14 = False
                End If
                bCondition = winProps.CF_IsSlabCallWidth14
            End If
        End If
        If bCondition Then
            Delta = 0
            Delta = Delta + 418
            OldValue = Delta
            Delta = Delta + winPMC.GetPriceModValue("Fiberglass Charge")
            winPMC.SetPriceModValue("Fiberglass Charge", Delta)
            AddPricingHistory("Fiberglass Charge", Delta, iUnit, , , , "+", 71525, OldValue)
        End If

        ' Rule 71526 applies when either panel is Woodgrain Mahogany and either width condition
        ' holds. It adds 1497.
        bCondition = winProps.QV132_SidelitePanel_FiberglassSideliteTextureAnswer = "Woodgrain Mahogany" AndAlso IsVisible(winProps.Q132_SidelitePanel_FiberglassSideliteTexture)
        If bCondition Then
            If winProps.CFNotSet_IsSlabCallWidth12 Then
                winProps.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsSlabCallWidth12 = False
            End If
            bCondition = winProps.CF_IsSlabCallWidth12
        End If
        If Not bCondition Then
            bCondition = winProps.QV133_DoorPanel_FiberglassSlabTextureAnswer = "Woodgrain Mahogany" AndAlso IsVisible(winProps.Q133_DoorPanel_FiberglassSlabTexture)
            If bCondition Then
                If winProps.CFNotSet_IsSlabCallWidth12 Then
                    winProps.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth12 = False
                End If
                bCondition = winProps.CF_IsSlabCallWidth12
            End If
        End If
        If Not bCondition Then
            bCondition = winProps.QV132_SidelitePanel_FiberglassSideliteTextureAnswer = "Woodgrain Mahogany" AndAlso IsVisible(winProps.Q132_SidelitePanel_FiberglassSideliteTexture)
            If bCondition Then
                If winProps.CFNotSet_IsSlabCallWidth14 Then
                    winProps.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth14 = False
                End If
                bCondition = winProps.CF_IsSlabCallWidth14
            End If
        End If
        If Not bCondition Then
            bCondition = winProps.QV133_DoorPanel_FiberglassSlabTextureAnswer = "Woodgrain Mahogany" AndAlso IsVisible(winProps.Q133_DoorPanel_FiberglassSlabTexture)
            If bCondition Then
                If winProps.CFNotSet_IsSlabCallWidth14 Then
                    winProps.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth14 = False
                End If
                bCondition = winProps.CF_IsSlabCallWidth14
            End If
        End If
        ' Because the width results are cached, rules 71524 to 71527 reuse the same two Booleans.
        ' With Oak on the sidelite, Mahogany on the slab and width 14 True, both 958 and 1497 are
        ' added, for 2455 in total.
        If bCondition Then
            Delta = 0
            Delta = Delta + 1497
            OldValue = Delta
            Delta = Delta + winPMC.GetPriceModValue("Fiberglass Charge")
            winPMC.SetPriceModValue("Fiberglass Charge", Delta)
            AddPricingHistory("Fiberglass Charge", Delta, iUnit, , , , "+", 71526, OldValue)
        End If

        ' Rule 71527 applies when either panel is Woodgrain Fir and either width condition holds.
        ' It adds 1075.
        bCondition = winProps.QV132_SidelitePanel_FiberglassSideliteTextureAnswer = "Woodgrain Fir" AndAlso IsVisible(winProps.Q132_SidelitePanel_FiberglassSideliteTexture)
        If bCondition Then
            If winProps.CFNotSet_IsSlabCallWidth12 Then
                winProps.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsSlabCallWidth12 = False
            End If
            bCondition = winProps.CF_IsSlabCallWidth12
        End If
        If Not bCondition Then
            bCondition = winProps.QV133_DoorPanel_FiberglassSlabTextureAnswer = "Woodgrain Fir" AndAlso IsVisible(winProps.Q133_DoorPanel_FiberglassSlabTexture)
            If bCondition Then
                If winProps.CFNotSet_IsSlabCallWidth12 Then
                    winProps.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth12 = False
                End If
                bCondition = winProps.CF_IsSlabCallWidth12
            End If
        End If
        If Not bCondition Then
            bCondition = winProps.QV132_SidelitePanel_FiberglassSideliteTextureAnswer = "Woodgrain Fir" AndAlso IsVisible(winProps.Q132_SidelitePanel_FiberglassSideliteTexture)
            If bCondition Then
                If winProps.CFNotSet_IsSlabCallWidth14 Then
                    winProps.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth14 = False
                End If
                bCondition = winProps.CF_IsSlabCallWidth14
            End If
        End If
        If Not bCondition Then
            bCondition = winProps.QV133_DoorPanel_FiberglassSlabTextureAnswer = "Woodgrain Fir" AndAlso IsVisible(winProps.Q133_DoorPanel_FiberglassSlabTexture)
            If bCondition Then
                If winProps.CFNotSet_IsSlabCallWidth14 Then
                    winProps.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth14 = False
                End If
                bCondition = winProps.CF_IsSlabCallWidth14
            End If
        End If
        ' Example: the slab is Fir, width 14 is True, and the total is 500 before this rule. Delta
        ' is 1075, then 1575 is stored and logged with OldValue 1075.
        If bCondition Then
            Delta = 0
            Delta = Delta + 1075
            OldValue = Delta
            Delta = Delta + winPMC.GetPriceModValue("Fiberglass Charge")
            winPMC.SetPriceModValue("Fiberglass Charge", Delta)
            AddPricingHistory("Fiberglass Charge", Delta, iUnit, , , , "+", 71527, OldValue)
        End If

        ' Rule 71528 starts the complementary group: a panel is Woodgrain Oak and visible, and
        ' both width conditions are False. The cached results are negated here, so a True from
        ' either custom condition blocks the charge. Oak adds 1075 in this group against 958 in
        ' the width-gated rule. With the same cached widths, the two Oak rules can never both
        ' fire.
        bCondition = winProps.QV132_SidelitePanel_FiberglassSideliteTextureAnswer = "Woodgrain Oak" AndAlso IsVisible(winProps.Q132_SidelitePanel_FiberglassSideliteTexture)
        If bCondition Then
            If winProps.CFNotSet_IsSlabCallWidth12 Then
                winProps.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsSlabCallWidth12 = False
            End If
            bCondition = Not winProps.CF_IsSlabCallWidth12
        End If
        ' bCondition is True here only when the Oak texture matched and width 12 is False. A False
        ' result, whichever check caused it, falls through to the slab test below.
        If bCondition Then
            If winProps.CFNotSet_IsSlabCallWidth14 Then
                winProps.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsSlabCallWidth14 = False
            End If
            bCondition = Not winProps.CF_IsSlabCallWidth14
        End If
        ' The slab branch repeats both negated checks. For example, with the sidelite Smooth, the
        ' slab Oak and both widths False, this rule still fires through the slab.
        If Not bCondition Then
            bCondition = winProps.QV133_DoorPanel_FiberglassSlabTextureAnswer = "Woodgrain Oak" AndAlso IsVisible(winProps.Q133_DoorPanel_FiberglassSlabTexture)
            If bCondition Then
                If winProps.CFNotSet_IsSlabCallWidth12 Then
                    winProps.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth12 = False
                End If
                bCondition = Not winProps.CF_IsSlabCallWidth12
            End If
            If bCondition Then
                If winProps.CFNotSet_IsSlabCallWidth14 Then
                    winProps.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth14 = False
                End If
                bCondition = Not winProps.CF_IsSlabCallWidth14
            End If
        End If
        ' At most one Oak charge is added even when both panels are Oak, because the slab branch
        ' runs only after the sidelite branch failed.
        If bCondition Then
            Delta = 0
            Delta = Delta + 1075
            OldValue = Delta
            Delta = Delta + winPMC.GetPriceModValue("Fiberglass Charge")
            winPMC.SetPriceModValue("Fiberglass Charge", Delta)
            AddPricingHistory("Fiberglass Charge", Delta, iUnit, , , , "+", 71528, OldValue)
        End If

        ' Rule 71529 applies when either panel is Woodgrain Mahogany and neither width condition
        ' holds. It adds 1615, compared with 1497 when a width condition holds.
        bCondition = winProps.QV132_SidelitePanel_FiberglassSideliteTextureAnswer = "Woodgrain Mahogany" AndAlso IsVisible(winProps.Q132_SidelitePanel_FiberglassSideliteTexture)
        If bCondition Then
            If winProps.CFNotSet_IsSlabCallWidth12 Then
                winProps.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsSlabCallWidth12 = False
            End If
            bCondition = Not winProps.CF_IsSlabCallWidth12
        End If
        If bCondition Then
            If winProps.CFNotSet_IsSlabCallWidth14 Then
                winProps.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsSlabCallWidth14 = False
            End If
            bCondition = Not winProps.CF_IsSlabCallWidth14
        End If
        If Not bCondition Then
            bCondition = winProps.QV133_DoorPanel_FiberglassSlabTextureAnswer = "Woodgrain Mahogany" AndAlso IsVisible(winProps.Q133_DoorPanel_FiberglassSlabTexture)
            If bCondition Then
                If winProps.CFNotSet_IsSlabCallWidth12 Then
                    winProps.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth12 = False
                End If
                bCondition = Not winProps.CF_IsSlabCallWidth12
            End If
            If bCondition Then
                If winProps.CFNotSet_IsSlabCallWidth14 Then
                    winProps.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth14 = False
                End If
                bCondition = Not winProps.CF_IsSlabCallWidth14
            End If
        End If
        If bCondition Then
            Delta = 0
            Delta = Delta + 1615
            OldValue = Delta
            Delta = Delta + winPMC.GetPriceModValue("Fiberglass Charge")
            winPMC.SetPriceModValue("Fiberglass Charge", Delta)
            AddPricingHistory("Fiberglass Charge", Delta, iUnit, , , , "+", 71529, OldValue)
        End If

        ' Rule 71530 applies when either panel is Woodgrain Fir and neither width condition holds.
        ' It adds 1197, compared with 1075 when a width condition holds.
        bCondition = winProps.QV132_SidelitePanel_FiberglassSideliteTextureAnswer = "Woodgrain Fir" AndAlso IsVisible(winProps.Q132_SidelitePanel_FiberglassSideliteTexture)
        If bCondition Then
            If winProps.CFNotSet_IsSlabCallWidth12 Then
                winProps.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsSlabCallWidth12 = False
            End If
            bCondition = Not winProps.CF_IsSlabCallWidth12
        End If
        If bCondition Then
            If winProps.CFNotSet_IsSlabCallWidth14 Then
                winProps.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsSlabCallWidth14 = False
            End If
            bCondition = Not winProps.CF_IsSlabCallWidth14
        End If
        If Not bCondition Then
            bCondition = winProps.QV133_DoorPanel_FiberglassSlabTextureAnswer = "Woodgrain Fir" AndAlso IsVisible(winProps.Q133_DoorPanel_FiberglassSlabTexture)
            If bCondition Then
                If winProps.CFNotSet_IsSlabCallWidth12 Then
                    winProps.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth12 = False
                End If
                bCondition = Not winProps.CF_IsSlabCallWidth12
            End If
            If bCondition Then
                If winProps.CFNotSet_IsSlabCallWidth14 Then
                    winProps.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth14 = False
                End If
                bCondition = Not winProps.CF_IsSlabCallWidth14
            End If
        End If
        If bCondition Then
            Delta = 0
            Delta = Delta + 1197
            OldValue = Delta
            Delta = Delta + winPMC.GetPriceModValue("Fiberglass Charge")
            winPMC.SetPriceModValue("Fiberglass Charge", Delta)
            AddPricingHistory("Fiberglass Charge", Delta, iUnit, , , , "+", 71530, OldValue)
        End If

        ' Rule 71531 applies when either panel is Smooth and neither width condition holds. It
        ' adds 418, the same amount as rule 71525, so a Smooth panel costs 418 whatever the width
        ' results are.
        bCondition = winProps.QV132_SidelitePanel_FiberglassSideliteTextureAnswer = "Smooth" AndAlso IsVisible(winProps.Q132_SidelitePanel_FiberglassSideliteTexture)
        If bCondition Then
            If winProps.CFNotSet_IsSlabCallWidth12 Then
                winProps.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsSlabCallWidth12 = False
            End If
            bCondition = Not winProps.CF_IsSlabCallWidth12
        End If
        If bCondition Then
            If winProps.CFNotSet_IsSlabCallWidth14 Then
                winProps.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsSlabCallWidth14 = False
            End If
            bCondition = Not winProps.CF_IsSlabCallWidth14
        End If
        If Not bCondition Then
            bCondition = winProps.QV133_DoorPanel_FiberglassSlabTextureAnswer = "Smooth" AndAlso IsVisible(winProps.Q133_DoorPanel_FiberglassSlabTexture)
            If bCondition Then
                If winProps.CFNotSet_IsSlabCallWidth12 Then
                    winProps.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth12 = False
                End If
                bCondition = Not winProps.CF_IsSlabCallWidth12
            End If
            If bCondition Then
                If winProps.CFNotSet_IsSlabCallWidth14 Then
                    winProps.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth14 = False
                End If
                bCondition = Not winProps.CF_IsSlabCallWidth14
            End If
        End If
        If bCondition Then
            Delta = 0
            Delta = Delta + 418
            OldValue = Delta
            Delta = Delta + winPMC.GetPriceModValue("Fiberglass Charge")
            winPMC.SetPriceModValue("Fiberglass Charge", Delta)
            AddPricingHistory("Fiberglass Charge", Delta, iUnit, , , , "+", 71531, OldValue)
        End If

        ' The Climatec rules ignore the width conditions and test each panel on its own, with no
        ' shared bCondition. A window with both panels Climatec (Woodgrain) gets both 999 and
        ' 1687, which adds 2686.
        If winProps.QV132_SidelitePanel_FiberglassSideliteTextureAnswer = "Climatec (Woodgrain)" AndAlso IsVisible(winProps.Q132_SidelitePanel_FiberglassSideliteTexture) Then
            Delta = 0
            Delta = Delta + 999
            OldValue = Delta
            Delta = Delta + winPMC.GetPriceModValue("Fiberglass Charge")
            winPMC.SetPriceModValue("Fiberglass Charge", Delta)
            AddPricingHistory("Fiberglass Charge", Delta, iUnit, , , , "+", 71532, OldValue)
        End If
        ' A slab texture of Climatec (Woodgrain) adds 1687, whatever the sidelite texture is.
        If winProps.QV133_DoorPanel_FiberglassSlabTextureAnswer = "Climatec (Woodgrain)" AndAlso IsVisible(winProps.Q133_DoorPanel_FiberglassSlabTexture) Then
            Delta = 0
            Delta = Delta + 1687
            OldValue = Delta
            Delta = Delta + winPMC.GetPriceModValue("Fiberglass Charge")
            winPMC.SetPriceModValue("Fiberglass Charge", Delta)
            AddPricingHistory("Fiberglass Charge", Delta, iUnit, , , , "+", 71533, OldValue)
        End If
        ' Rule 71534 fires when iPType is not 39 and the window-set type is 31, 35, 36, 37 or 38.
        ' The iPType test repeated in each OR branch amounts to a single check.
        If (winProps.iPType <> 39 AndAlso wsProps.iWSPType = 36) OrElse (winProps.iPType <> 39 AndAlso wsProps.iWSPType = 31) OrElse (winProps.iPType <> 39 AndAlso wsProps.iWSPType = 35) OrElse (winProps.iPType <> 39 AndAlso wsProps.iWSPType = 38) OrElse (winProps.iPType <> 39 AndAlso wsProps.iWSPType = 37) Then
            ' iPType is implicitly converted to text to key the lookup. The slab texture answer is
            ' read even when that question is not visible.
            FieldVal0 = winProps.iPType
            FieldVal1 = winProps.QV133_DoorPanel_FiberglassSlabTextureAnswer
            FieldVal2 = "Fiberglass slab upcharges"
            ' The amount comes from the price book's attribute table named in FieldVal2 rather
            ' than from a constant, and it is added to the total like the fixed amounts. The
            ' instance must also be a WeltaRia.VSAPKLibrary, or DirectCast throws
            ' InvalidCastException.
            Delta = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingAttr(FieldVal2, "0", FieldVal0, FieldVal1, m_iPriceBookID)
            OldValue = Delta
            Delta = Delta + winPMC.GetPriceModValue("Fiberglass Charge")
            winPMC.SetPriceModValue("Fiberglass Charge", Delta)
            AddPricingHistory("Fiberglass Charge", Delta, iUnit, , , , "+", 71534, OldValue)
        End If
        ' Rule 76975 applies when the slab material is Fiberglass and the manufacturer is
        ' MasterGrain, with both questions visible. It logs "=" instead of "+" because it replaces
        ' the charge. Running it last is what lets it discard the earlier amounts; placed earlier,
        ' the later rules would add on top of it.
        If winProps.QV75_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso IsVisible(winProps.Q75_UnitType_SlabMaterial) AndAlso winProps.QV91_UnitType_FiberglassDoorManufacturerAnswer = "MasterGrain" AndAlso IsVisible(winProps.Q91_UnitType_FiberglassDoorManufacturer) Then
            Delta = CustomValue("GetMasterGrainSlabPricing", New NonCS_Pricing.CustomPricingValueParam(winPMC, m_iPriceBookID))
            OldValue = Delta
            ' The current value is not read here. If the rules above had built 2645, the stored
            ' charge becomes just the CustomValue result, and the history records that same result
            ' as both the value and OldValue.
            winPMC.SetPriceModValue("Fiberglass Charge", Delta)
            AddPricingHistory("Fiberglass Charge", Delta, iUnit, , , , "=", 76975, OldValue)
        End If
    End Sub
#End Region


#Region "Question PriceMod Rules for PriceBook: 8 - Fenronia for Question 164"

#End Region

#Region "Question PriceMod Rules for PriceBook: 8 - Fenronia for Question 165"

#End Region

#Region "Question PriceMod Rules for PriceBook: 8 - Fenronia for Question 166"

#End Region

#Region "Question PriceMod Rules for PriceBook: 8 - Fenronia for Question 167"

#End Region

#Region "Question PriceMod Rules for PriceBook: 8 - Fenronia for Question 168"

#End Region

#Region "Question PriceMod Rules for PriceBook: 8 - Fenronia for GrilleApp"

#End Region

End Class
