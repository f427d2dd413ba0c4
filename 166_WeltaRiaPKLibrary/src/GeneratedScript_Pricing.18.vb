' Computes the fiberglass surcharge for a PB1 unit from the sidelite and door-slab texture
' answers, whether those questions are visible, and two slab-width conditions. Each matching
' amount is added into the "Fiberglass Charge" price modifier on the supplied container. The width
' conditions are evaluated lazily through CustomCondition and cached on the window info object
' with a pair of not-set flags, so this method computes each at most once. Each additive rule
' reads the modifier's current value, writes back the sum and logs it with AddPricingHistory under
' its own rule number. The final MasterGrain rule instead replaces the accumulated total outright,
' so it has to stay last.
Imports System.Math
Imports Microsoft.VisualBasic.CompilerServices


Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing


#Region "Product Pricing Methods"

#Region "PB1 Pricing Methods"

    ''' <summary>
    ''' winPMC is both read and written: each additive rule reads the current "Fiberglass Charge"
    ''' value and stores the new sum back, so a value already there before this call survives unless
    ''' the MasterGrain rule fires. iUnit is passed only into the pricing history entries.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB1_R60385(ByVal wrapProps As GeneratedScript_Pricing.WrapInfo_PB1, ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB1, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB1, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB1, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' dTemp keeps just the amount of the rule being applied, while dPrice becomes the new
        ' running total; both are handed to the history entry.
        Dim dTemp As Single
        Dim dPrice As Single
        Dim sOptionID As String = ""
        Dim sPartNum As String = ""
        Dim sItem As String = ""
        Dim bResult As Boolean

        ' Oak width tier: holds when oak is chosen and visible on the sidelite or on the slab, and
        ' either width condition is true. The four checks run in order and stop at the first
        ' success, so a unit matching on both panels is still charged once.
        bResult = (winProps.QV144_SidelitePanel_FiberglassSideliteTextureAnswer = "Woodgrain Oak") AndAlso (Me.IsVisible(winProps.Q144_SidelitePanel_FiberglassSideliteTexture) = True)
        If bResult Then
            ' Lazy cache: CustomCondition runs only while the not-set flag is True. Clearing the
            ' flag makes every later check in this method reuse CF_IsSlabCallWidth12 instead of
            ' calling it again.
            If winProps.CFNotSet_IsSlabCallWidth12 Then
                winProps.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsSlabCallWidth12 = False
            End If
            ' Once the texture matches, the cached width answer alone decides the result of this
            ' step.
            bResult = winProps.CF_IsSlabCallWidth12
        End If
        ' The slab is tried only when the sidelite step failed, either on texture or because the
        ' width-12 condition is false.
        If Not bResult Then
            bResult = (winProps.QV81_DoorPanel_FiberglassSlabTextureAnswer = "Woodgrain Oak") AndAlso (Me.IsVisible(winProps.Q81_DoorPanel_FiberglassSlabTexture) = True)
            If bResult Then
                If winProps.CFNotSet_IsSlabCallWidth12 Then
                    winProps.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth12 = False
                End If
                bResult = winProps.CF_IsSlabCallWidth12
            End If
        End If
        ' Width 14 is consulted only after both width-12 checks failed, so this block does not
        ' evaluate it when width 12 already matched.
        If Not bResult Then
            bResult = (winProps.QV144_SidelitePanel_FiberglassSideliteTextureAnswer = "Woodgrain Oak") AndAlso (Me.IsVisible(winProps.Q144_SidelitePanel_FiberglassSideliteTexture) = True)
            If bResult Then
                If winProps.CFNotSet_IsSlabCallWidth14 Then
                    winProps.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth14 = False
                End If
                bResult = winProps.CF_IsSlabCallWidth14
            End If
        End If
        If Not bResult Then
            bResult = (winProps.QV81_DoorPanel_FiberglassSlabTextureAnswer = "Woodgrain Oak") AndAlso (Me.IsVisible(winProps.Q81_DoorPanel_FiberglassSlabTexture) = True)
            If bResult Then
                If winProps.CFNotSet_IsSlabCallWidth14 Then
                    winProps.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth14 = False
                End If
                bResult = winProps.CF_IsSlabCallWidth14
            End If
        End If
        ' Accumulation shared by every additive rule: the amount goes into dTemp, then the
        ' modifier's current value is added and written back. Example: starting from 0 this gives
        ' 155; if the slab is also Climatec, that later rule brings it to 155 + 444 = 599.
        If bResult Then
            dPrice = 0
            dPrice += 155
            dTemp = dPrice
            dPrice += winPMC.GetPriceModValue("Fiberglass Charge")
            winPMC.SetPriceModValue("Fiberglass Charge", dPrice)
            ' The history entry records the new total, the unit, the "+" operation, the rule
            ' number and the increment alone, with -1 passed for the sub-unit arguments.
            Me.AddPricingHistory("Fiberglass Charge", dPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "+", 60384, dTemp, False)
        End If

        ' Smooth tier, same four-way test as oak. Each texture tier is checked independently, so
        ' an oak sidelite and a smooth slab with a width condition true add 155 twice, for 310.
        bResult = (winProps.QV144_SidelitePanel_FiberglassSideliteTextureAnswer = "Smooth") AndAlso (Me.IsVisible(winProps.Q144_SidelitePanel_FiberglassSideliteTexture) = True)
        If bResult Then
            If winProps.CFNotSet_IsSlabCallWidth12 Then
                winProps.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsSlabCallWidth12 = False
            End If
            bResult = winProps.CF_IsSlabCallWidth12
        End If
        If Not bResult Then
            bResult = (winProps.QV81_DoorPanel_FiberglassSlabTextureAnswer = "Smooth") AndAlso (Me.IsVisible(winProps.Q81_DoorPanel_FiberglassSlabTexture) = True)
            If bResult Then
                If winProps.CFNotSet_IsSlabCallWidth12 Then
                    winProps.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth12 = False
                End If
                bResult = winProps.CF_IsSlabCallWidth12
            End If
        End If
        If Not bResult Then
            bResult = (winProps.QV144_SidelitePanel_FiberglassSideliteTextureAnswer = "Smooth") AndAlso (Me.IsVisible(winProps.Q144_SidelitePanel_FiberglassSideliteTexture) = True)
            If bResult Then
                If winProps.CFNotSet_IsSlabCallWidth14 Then
                    winProps.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth14 = False
                End If
                bResult = winProps.CF_IsSlabCallWidth14
            End If
        End If
        If Not bResult Then
            bResult = (winProps.QV81_DoorPanel_FiberglassSlabTextureAnswer = "Smooth") AndAlso (Me.IsVisible(winProps.Q81_DoorPanel_FiberglassSlabTexture) = True)
            If bResult Then
                If winProps.CFNotSet_IsSlabCallWidth14 Then
                    winProps.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth14 = False
                End If
                bResult = winProps.CF_IsSlabCallWidth14
            End If
        End If
        ' Same 155 as the oak width tier, but logged under its own rule number so the history
        ' shows which texture triggered it.
        If bResult Then
            dPrice = 0
            dPrice += 155
            dTemp = dPrice
            dPrice += winPMC.GetPriceModValue("Fiberglass Charge")
            winPMC.SetPriceModValue("Fiberglass Charge", dPrice)
            Me.AddPricingHistory("Fiberglass Charge", dPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "+", 60393, dTemp, False)
        End If

        ' Mahogany width tier, identical test, adds 345.
        bResult = (winProps.QV144_SidelitePanel_FiberglassSideliteTextureAnswer = "Woodgrain Mahogany") AndAlso (Me.IsVisible(winProps.Q144_SidelitePanel_FiberglassSideliteTexture) = True)
        If bResult Then
            If winProps.CFNotSet_IsSlabCallWidth12 Then
                winProps.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsSlabCallWidth12 = False
            End If
            bResult = winProps.CF_IsSlabCallWidth12
        End If
        If Not bResult Then
            bResult = (winProps.QV81_DoorPanel_FiberglassSlabTextureAnswer = "Woodgrain Mahogany") AndAlso (Me.IsVisible(winProps.Q81_DoorPanel_FiberglassSlabTexture) = True)
            If bResult Then
                If winProps.CFNotSet_IsSlabCallWidth12 Then
                    winProps.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth12 = False
                End If
                bResult = winProps.CF_IsSlabCallWidth12
            End If
        End If
        If Not bResult Then
            bResult = (winProps.QV144_SidelitePanel_FiberglassSideliteTextureAnswer = "Woodgrain Mahogany") AndAlso (Me.IsVisible(winProps.Q144_SidelitePanel_FiberglassSideliteTexture) = True)
            If bResult Then
                If winProps.CFNotSet_IsSlabCallWidth14 Then
                    winProps.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth14 = False
                End If
                bResult = winProps.CF_IsSlabCallWidth14
            End If
        End If
        If Not bResult Then
            bResult = (winProps.QV81_DoorPanel_FiberglassSlabTextureAnswer = "Woodgrain Mahogany") AndAlso (Me.IsVisible(winProps.Q81_DoorPanel_FiberglassSlabTexture) = True)
            If bResult Then
                If winProps.CFNotSet_IsSlabCallWidth14 Then
                    winProps.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth14 = False
                End If
                bResult = winProps.CF_IsSlabCallWidth14
            End If
        End If
        If bResult Then
            dPrice = 0
            dPrice += 345
            dTemp = dPrice
            dPrice += winPMC.GetPriceModValue("Fiberglass Charge")
            winPMC.SetPriceModValue("Fiberglass Charge", dPrice)
            Me.AddPricingHistory("Fiberglass Charge", dPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "+", 60394, dTemp, False)
        End If

        ' Fir width tier, identical test, adds 251.
        bResult = (winProps.QV144_SidelitePanel_FiberglassSideliteTextureAnswer = "Woodgrain Fir") AndAlso (Me.IsVisible(winProps.Q144_SidelitePanel_FiberglassSideliteTexture) = True)
        If bResult Then
            If winProps.CFNotSet_IsSlabCallWidth12 Then
                winProps.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsSlabCallWidth12 = False
            End If
            bResult = winProps.CF_IsSlabCallWidth12
        End If
        If Not bResult Then
            bResult = (winProps.QV81_DoorPanel_FiberglassSlabTextureAnswer = "Woodgrain Fir") AndAlso (Me.IsVisible(winProps.Q81_DoorPanel_FiberglassSlabTexture) = True)
            If bResult Then
                If winProps.CFNotSet_IsSlabCallWidth12 Then
                    winProps.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth12 = False
                End If
                bResult = winProps.CF_IsSlabCallWidth12
            End If
        End If
        If Not bResult Then
            bResult = (winProps.QV144_SidelitePanel_FiberglassSideliteTextureAnswer = "Woodgrain Fir") AndAlso (Me.IsVisible(winProps.Q144_SidelitePanel_FiberglassSideliteTexture) = True)
            If bResult Then
                If winProps.CFNotSet_IsSlabCallWidth14 Then
                    winProps.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth14 = False
                End If
                bResult = winProps.CF_IsSlabCallWidth14
            End If
        End If
        If Not bResult Then
            bResult = (winProps.QV81_DoorPanel_FiberglassSlabTextureAnswer = "Woodgrain Fir") AndAlso (Me.IsVisible(winProps.Q81_DoorPanel_FiberglassSlabTexture) = True)
            If bResult Then
                If winProps.CFNotSet_IsSlabCallWidth14 Then
                    winProps.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth14 = False
                End If
                bResult = winProps.CF_IsSlabCallWidth14
            End If
        End If
        If bResult Then
            dPrice = 0
            dPrice += 251
            dTemp = dPrice
            dPrice += winPMC.GetPriceModValue("Fiberglass Charge")
            winPMC.SetPriceModValue("Fiberglass Charge", dPrice)
            Me.AddPricingHistory("Fiberglass Charge", dPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "+", 60395, dTemp, False)
        End If

        ' Oak no-width tier: holds when oak is chosen and visible on a panel and both width
        ' conditions are false. It is the exact complement of the oak width tier, so whenever oak
        ' is chosen and visible on either panel exactly one of 155 or 222 is added.
        bResult = (winProps.QV144_SidelitePanel_FiberglassSideliteTextureAnswer = "Woodgrain Oak") AndAlso (Me.IsVisible(winProps.Q144_SidelitePanel_FiberglassSideliteTexture) = True)
        If bResult Then
            If winProps.CFNotSet_IsSlabCallWidth12 Then
                winProps.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsSlabCallWidth12 = False
            End If
            ' Negated here because this rule needs width 12 to be false; the width-14 check below
            ' runs only if it was.
            bResult = Not winProps.CF_IsSlabCallWidth12
        End If
        ' Reached with bResult True only when the sidelite is oak and width 12 is false, so width
        ' 14 is evaluated only in that case.
        If bResult Then
            If winProps.CFNotSet_IsSlabCallWidth14 Then
                winProps.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsSlabCallWidth14 = False
            End If
            bResult = Not winProps.CF_IsSlabCallWidth14
        End If
        ' The slab is tried whenever the sidelite path failed at any step, whether on texture,
        ' width 12 or width 14.
        If Not bResult Then
            bResult = (winProps.QV81_DoorPanel_FiberglassSlabTextureAnswer = "Woodgrain Oak") AndAlso (Me.IsVisible(winProps.Q81_DoorPanel_FiberglassSlabTexture) = True)
            If bResult Then
                If winProps.CFNotSet_IsSlabCallWidth12 Then
                    winProps.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth12 = False
                End If
                bResult = Not winProps.CF_IsSlabCallWidth12
            End If
            If bResult Then
                If winProps.CFNotSet_IsSlabCallWidth14 Then
                    winProps.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth14 = False
                End If
                bResult = Not winProps.CF_IsSlabCallWidth14
            End If
        End If
        ' Example: oak on the sidelite with both widths false adds 222, and the oak width tier
        ' above added nothing for this unit.
        If bResult Then
            dPrice = 0
            dPrice += 222
            dTemp = dPrice
            dPrice += winPMC.GetPriceModValue("Fiberglass Charge")
            winPMC.SetPriceModValue("Fiberglass Charge", dPrice)
            Me.AddPricingHistory("Fiberglass Charge", dPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "+", 60396, dTemp, False)
        End If

        ' Mahogany no-width tier, complementary to the 345 width tier, adds 331.
        bResult = (winProps.QV144_SidelitePanel_FiberglassSideliteTextureAnswer = "Woodgrain Mahogany") AndAlso (Me.IsVisible(winProps.Q144_SidelitePanel_FiberglassSideliteTexture) = True)
        If bResult Then
            If winProps.CFNotSet_IsSlabCallWidth12 Then
                winProps.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsSlabCallWidth12 = False
            End If
            bResult = Not winProps.CF_IsSlabCallWidth12
        End If
        If bResult Then
            If winProps.CFNotSet_IsSlabCallWidth14 Then
                winProps.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsSlabCallWidth14 = False
            End If
            bResult = Not winProps.CF_IsSlabCallWidth14
        End If
        If Not bResult Then
            bResult = (winProps.QV81_DoorPanel_FiberglassSlabTextureAnswer = "Woodgrain Mahogany") AndAlso (Me.IsVisible(winProps.Q81_DoorPanel_FiberglassSlabTexture) = True)
            If bResult Then
                If winProps.CFNotSet_IsSlabCallWidth12 Then
                    winProps.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth12 = False
                End If
                bResult = Not winProps.CF_IsSlabCallWidth12
            End If
            If bResult Then
                If winProps.CFNotSet_IsSlabCallWidth14 Then
                    winProps.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth14 = False
                End If
                bResult = Not winProps.CF_IsSlabCallWidth14
            End If
        End If
        If bResult Then
            dPrice = 0
            dPrice += 331
            dTemp = dPrice
            dPrice += winPMC.GetPriceModValue("Fiberglass Charge")
            winPMC.SetPriceModValue("Fiberglass Charge", dPrice)
            Me.AddPricingHistory("Fiberglass Charge", dPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "+", 60397, dTemp, False)
        End If

        ' Fir no-width tier, complementary to the 251 width tier, adds 275.
        bResult = (winProps.QV144_SidelitePanel_FiberglassSideliteTextureAnswer = "Woodgrain Fir") AndAlso (Me.IsVisible(winProps.Q144_SidelitePanel_FiberglassSideliteTexture) = True)
        If bResult Then
            If winProps.CFNotSet_IsSlabCallWidth12 Then
                winProps.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsSlabCallWidth12 = False
            End If
            bResult = Not winProps.CF_IsSlabCallWidth12
        End If
        If bResult Then
            If winProps.CFNotSet_IsSlabCallWidth14 Then
                winProps.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsSlabCallWidth14 = False
            End If
            bResult = Not winProps.CF_IsSlabCallWidth14
        End If
        If Not bResult Then
            bResult = (winProps.QV81_DoorPanel_FiberglassSlabTextureAnswer = "Woodgrain Fir") AndAlso (Me.IsVisible(winProps.Q81_DoorPanel_FiberglassSlabTexture) = True)
            If bResult Then
                If winProps.CFNotSet_IsSlabCallWidth12 Then
                    winProps.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth12 = False
                End If
                bResult = Not winProps.CF_IsSlabCallWidth12
            End If
            If bResult Then
                If winProps.CFNotSet_IsSlabCallWidth14 Then
                    winProps.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth14 = False
                End If
                bResult = Not winProps.CF_IsSlabCallWidth14
            End If
        End If
        If bResult Then
            dPrice = 0
            dPrice += 275
            dTemp = dPrice
            dPrice += winPMC.GetPriceModValue("Fiberglass Charge")
            winPMC.SetPriceModValue("Fiberglass Charge", dPrice)
            Me.AddPricingHistory("Fiberglass Charge", dPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "+", 60398, dTemp, False)
        End If

        ' Smooth no-width tier adds 146, which is less than the 155 the smooth width tier charges.
        bResult = (winProps.QV144_SidelitePanel_FiberglassSideliteTextureAnswer = "Smooth") AndAlso (Me.IsVisible(winProps.Q144_SidelitePanel_FiberglassSideliteTexture) = True)
        If bResult Then
            If winProps.CFNotSet_IsSlabCallWidth12 Then
                winProps.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsSlabCallWidth12 = False
            End If
            bResult = Not winProps.CF_IsSlabCallWidth12
        End If
        If bResult Then
            If winProps.CFNotSet_IsSlabCallWidth14 Then
                winProps.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsSlabCallWidth14 = False
            End If
            bResult = Not winProps.CF_IsSlabCallWidth14
        End If
        If Not bResult Then
            bResult = (winProps.QV81_DoorPanel_FiberglassSlabTextureAnswer = "Smooth") AndAlso (Me.IsVisible(winProps.Q81_DoorPanel_FiberglassSlabTexture) = True)
            If bResult Then
                If winProps.CFNotSet_IsSlabCallWidth12 Then
                    winProps.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth12 = False
                End If
                bResult = Not winProps.CF_IsSlabCallWidth12
            End If
            If bResult Then
                If winProps.CFNotSet_IsSlabCallWidth14 Then
                    winProps.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth14 = False
                End If
                bResult = Not winProps.CF_IsSlabCallWidth14
            End If
        End If
        If bResult Then
            dPrice = 0
            dPrice += 146
            dTemp = dPrice
            dPrice += winPMC.GetPriceModValue("Fiberglass Charge")
            winPMC.SetPriceModValue("Fiberglass Charge", dPrice)
            Me.AddPricingHistory("Fiberglass Charge", dPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "+", 60399, dTemp, False)
        End If

        ' Climatec rules ignore the width conditions and are tested per panel. A unit with
        ' Climatec on both the sidelite and the slab therefore receives 263 + 444 = 707 on top of
        ' the existing value.
        If winProps.QV144_SidelitePanel_FiberglassSideliteTextureAnswer = "Climatec (Woodgrain)" AndAlso Me.IsVisible(winProps.Q144_SidelitePanel_FiberglassSideliteTexture) = True Then
            dPrice = 0
            dPrice += 263
            dTemp = dPrice
            dPrice += winPMC.GetPriceModValue("Fiberglass Charge")
            winPMC.SetPriceModValue("Fiberglass Charge", dPrice)
            Me.AddPricingHistory("Fiberglass Charge", dPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "+", 60555, dTemp, False)
        End If
        If winProps.QV81_DoorPanel_FiberglassSlabTextureAnswer = "Climatec (Woodgrain)" AndAlso Me.IsVisible(winProps.Q81_DoorPanel_FiberglassSlabTexture) = True Then
            dPrice = 0
            dPrice += 444
            dTemp = dPrice
            dPrice += winPMC.GetPriceModValue("Fiberglass Charge")
            winPMC.SetPriceModValue("Fiberglass Charge", dPrice)
            Me.AddPricingHistory("Fiberglass Charge", dPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "+", 62122, dTemp, False)
        End If
        ' Applies when the window is not a door and the window set's product type is one of five
        ' listed types; each OR term repeats the not-a-door test, so a door never matches.
        If (Not (winProps.iPType = ProductTypes.Door) AndAlso wsProps.iWSPType = ProductTypes.LaborBucket) OrElse (Not (winProps.iPType = ProductTypes.Door) AndAlso wsProps.iWSPType = ProductTypes.Misc) OrElse (Not (winProps.iPType = ProductTypes.Door) AndAlso wsProps.iWSPType = ProductTypes.SimTemp) OrElse (Not (winProps.iPType = ProductTypes.Door) AndAlso wsProps.iWSPType = ProductTypes.UnitPriceTemp) OrElse (Not (winProps.iPType = ProductTypes.Door) AndAlso wsProps.iWSPType = ProductTypes.Upgrade) Then
            ' The lookup key is the product type's integer value as text, the slab texture answer
            ' as the part number and "0" as the second key, within the current price book.
            sOptionID = CStr(CInt(winProps.iPType))
            sPartNum = winProps.QV81_DoorPanel_FiberglassSlabTextureAnswer
            sItem = "Fiberglass slab upcharges"
            ' The looked-up amount is treated like the fixed amounts above and added onto the
            ' running modifier.
            dPrice = Me.DataAccess.LookupPricingAttr(sItem, "0", sOptionID, sPartNum, m_iPriceBookID)
            dTemp = dPrice
            dPrice += winPMC.GetPriceModValue("Fiberglass Charge")
            winPMC.SetPriceModValue("Fiberglass Charge", dPrice)
            Me.AddPricingHistory("Fiberglass Charge", dPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "+", 60417, dTemp, False)
        End If
        ' Applies only when the slab material is Fiberglass and the manufacturer is MasterGrain,
        ' with both questions visible.
        If winProps.QV78_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso Me.IsVisible(winProps.Q78_UnitType_SlabMaterial) = True AndAlso winProps.QV136_UnitType_FiberglassDoorManufacturerAnswer = "MasterGrain" AndAlso Me.IsVisible(winProps.Q136_UnitType_FiberglassDoorManufacturer) = True Then
            ' The amount comes from the custom value routine, called with the same container and
            ' price book as the width conditions.
            dPrice = CustomValue("GetMasterGrainSlabPricing", New CustomPricingValueParam(winPMC, m_iPriceBookID))
            dTemp = dPrice
            ' Sets rather than adds: this replaces every texture, Climatec and lookup charge
            ' accumulated above. Moving this block earlier would let the later rules add on top of
            ' it.
            winPMC.SetPriceModValue("Fiberglass Charge", dPrice)
            ' Logged with "=" so the history shows a replacement, and dTemp here equals the new
            ' total.
            Me.AddPricingHistory("Fiberglass Charge", dPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 76974, dTemp, False)
        End If
    End Sub

#End Region

#End Region

End Class
