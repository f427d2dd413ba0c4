' Computes price modifiers for a door or window unit from its configuration answers, reading each
' answer only when its question is visible. R77000 looks up staining prices for a Mastergrain
' frame and brickmould and stores them in the shared m_CommonPriceMods container. R73260 drives
' the "Paint - Prestige Moulding" modifier in the per-unit winPMC container. It first routes
' exterior-painted units through R73262 and interior-painted units through R73266, whose
' door-panel and sidelite steps add looked-up amounts to that modifier. It then multiplies the
' accumulated value by a factor chosen from iBasePType. Every change is logged through
' AddPricingHistory with an operator symbol and a numeric code.
Option Strict Off
Option Explicit On

Imports WeltaRia.VSACSEnums
Imports WeltaRia.PKLibrary.AppConstants

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing


    ''' <summary>
    ''' Sets the frame staining modifier and, for textured brickmould, the brickmould staining
    ''' modifier as flat looked-up amounts; it writes to m_CommonPriceMods rather than a per-unit
    ''' container, so the history entries carry -1 where the per-unit methods pass iUnit.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB1_R77000(ByVal wrapProps As GeneratedScript_Pricing.WrapInfo_PB1, ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB1, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB1, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB1)

        Dim fAdjPrice As Single
        Dim fAdjBasePrice As Single
        'Target Price Structure
        Dim sPriceType As String = ""
        Dim sPriceConfig As String = ""
        Dim sLookupAttr As String = ""

        ' A frame answer of "Mastergrain Frame" alone is not enough; the question must also be
        ' visible, so a hidden stale answer adds no staining charge.
        If (winProps.QV139_UnitType_MastergrainFrameAnswer = "Mastergrain Frame") AndAlso (IsVisible(winProps.Q139_UnitType_MastergrainFrame)) Then

            ' Concatenating with an empty string turns the integer base price type and
            ' configuration codes into the string keys that LookupPricingAttr expects.
            sPriceType = "" & winProps.iBasePType
            sPriceConfig = "" & winProps.iPConf

            sLookupAttr = "Mastergrain Frame Staining"

            ' The price comes straight from the price book selected by m_iPriceBookID, keyed by
            ' attribute name, price type and configuration.
            fAdjPrice = DataAccess.LookupPricingAttr(sLookupAttr, "0", sPriceType, sPriceConfig, m_iPriceBookID)

            ' No arithmetic follows, so the base price logged in history equals the final amount.
            fAdjBasePrice = fAdjPrice

            ' The looked-up value is stored as is, with no read of the existing value, which is
            ' why the history entry uses "=" rather than "+".
            m_CommonPriceMods.SetPriceModValue("Staining - Frame", fAdjPrice)

            AddPricingHistory("Staining - Frame", fAdjPrice, -1, -1, -1, -1, "=", 77001, fAdjBasePrice, False)

        End If

        ' This repeats the frame test and adds the textured brickmould answer, so brickmould
        ' staining can only be charged on a unit that also gets frame staining.
        If (winProps.QV139_UnitType_MastergrainFrameAnswer = "Mastergrain Frame") AndAlso (IsVisible(winProps.Q139_UnitType_MastergrainFrame)) AndAlso (winProps.QV20_Frame_BrickmouldorNailFinAnswer = "Mastergrain Textured Brickmould") AndAlso (IsVisible(winProps.Q20_Frame_BrickmouldorNailFin)) Then


            sPriceType = "" & winProps.iBasePType
            sPriceConfig = "" & winProps.iPConf

            sLookupAttr = "Mastergrain Brickmould Staining"

            ' Same keys as the frame lookup; only the attribute name differs, so both charges vary
            ' with the same price type and configuration.
            fAdjPrice = DataAccess.LookupPricingAttr(sLookupAttr, "0", sPriceType, sPriceConfig, m_iPriceBookID)

            fAdjBasePrice = fAdjPrice

            m_CommonPriceMods.SetPriceModValue("Staining - Brickmould", fAdjPrice)

            AddPricingHistory("Staining - Brickmould", fAdjPrice, -1, -1, -1, -1, "=", 76995, fAdjBasePrice, False)

        End If

    End Sub

    ''' <summary>
    ''' The painted-moulding charge is built in two phases. The conditional calls add amounts to
    ''' "Paint - Prestige Moulding", and the later iBasePType blocks scale the total. The additions
    ''' must run first; moving the multiplication above them would leave the additions unscaled.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB1_R73260(ByVal wrapProps As GeneratedScript_Pricing.WrapInfo_PB1, ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB1, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB1, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB1, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        Dim fAdjPrice As Single
        Dim fAdjBasePrice As Single

        ' AndAlso binds tighter than OrElse, so each line group is one case. The test passes when
        ' the exterior is painted. That covers "Yes (Exterior and Interior Same)", and "Exterior"
        ' or "Yes (Exterior and Interior Different)" with the exterior all one color. It also
        ' covers those two answers with different exterior colors, provided the visible slab color
        ' is not "No Paint", "Primed" or "Unanswered".
        If _
            ((winProps.QV42_ColorFinish_PaintAnswer = "Exterior") AndAlso (IsVisible(winProps.Q42_ColorFinish_Paint))) _
            AndAlso ((winProps.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color") AndAlso (IsVisible(winProps.Q44_ColorFinish_ExteriorPaintColor))) _
            OrElse _
            (((winProps.QV42_ColorFinish_PaintAnswer = "Exterior") AndAlso (IsVisible(winProps.Q42_ColorFinish_Paint))) _
            AndAlso ((winProps.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors") AndAlso (IsVisible(winProps.Q44_ColorFinish_ExteriorPaintColor))) _
            AndAlso ((winProps.QV45_ColorFinish_ExteriorSlabStandardColorAnswer <> "No Paint") AndAlso (IsVisible(winProps.Q45_ColorFinish_ExteriorSlabStandardColor))) _
            AndAlso ((winProps.QV45_ColorFinish_ExteriorSlabStandardColorAnswer <> "Primed") AndAlso (IsVisible(winProps.Q45_ColorFinish_ExteriorSlabStandardColor))) _
            AndAlso ((winProps.QV45_ColorFinish_ExteriorSlabStandardColorAnswer <> "Unanswered") AndAlso (IsVisible(winProps.Q45_ColorFinish_ExteriorSlabStandardColor)))) _
            OrElse _
            ((winProps.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)") AndAlso (IsVisible(winProps.Q42_ColorFinish_Paint))) _
            OrElse _
            (((winProps.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)") AndAlso (IsVisible(winProps.Q42_ColorFinish_Paint))) _
            AndAlso ((winProps.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color") AndAlso (IsVisible(winProps.Q44_ColorFinish_ExteriorPaintColor)))) _
            OrElse _
            (((winProps.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)") AndAlso (IsVisible(winProps.Q42_ColorFinish_Paint))) _
            AndAlso ((winProps.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors") AndAlso (IsVisible(winProps.Q44_ColorFinish_ExteriorPaintColor))) _
            AndAlso ((winProps.QV45_ColorFinish_ExteriorSlabStandardColorAnswer <> "No Paint") AndAlso (IsVisible(winProps.Q45_ColorFinish_ExteriorSlabStandardColor))) _
            AndAlso ((winProps.QV45_ColorFinish_ExteriorSlabStandardColorAnswer <> "Primed") AndAlso (IsVisible(winProps.Q45_ColorFinish_ExteriorSlabStandardColor))) _
            AndAlso ((winProps.QV45_ColorFinish_ExteriorSlabStandardColorAnswer <> "Unanswered") AndAlso (IsVisible(winProps.Q45_ColorFinish_ExteriorSlabStandardColor)))) Then

            ' Exterior path: adds the door-panel and sidelite moulding paint amounts for mouldings
            ' not installed interior-only.
            GeneratePriceMods_PB1_R73262(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        ' Mirror of the exterior test for the interior side, using the interior color questions
        ' Q46 and Q47. Both tests can pass for one unit, for example with "Yes (Exterior and
        ' Interior Same)", and then both paths add to the same modifier.
        If _
            ((winProps.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)") AndAlso (IsVisible(winProps.Q42_ColorFinish_Paint))) _
            OrElse _
            (((winProps.QV42_ColorFinish_PaintAnswer = "Interior") AndAlso (IsVisible(winProps.Q42_ColorFinish_Paint))) _
            AndAlso ((winProps.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors") AndAlso (IsVisible(winProps.Q46_ColorFinish_InteriorPaintColor))) _
            AndAlso ((winProps.QV47_ColorFinish_InteriorSlabColorAnswer <> "No Paint") AndAlso (IsVisible(winProps.Q47_ColorFinish_InteriorSlabColor))) _
            AndAlso ((winProps.QV47_ColorFinish_InteriorSlabColorAnswer <> "Primed") AndAlso (IsVisible(winProps.Q47_ColorFinish_InteriorSlabColor))) _
            AndAlso ((winProps.QV47_ColorFinish_InteriorSlabColorAnswer <> "Unanswered") AndAlso (IsVisible(winProps.Q47_ColorFinish_InteriorSlabColor)))) _
            OrElse _
            (((winProps.QV42_ColorFinish_PaintAnswer = "Interior") AndAlso (IsVisible(winProps.Q42_ColorFinish_Paint))) _
            AndAlso ((winProps.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color") AndAlso (IsVisible(winProps.Q46_ColorFinish_InteriorPaintColor)))) _
            OrElse _
            (((winProps.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)") AndAlso (IsVisible(winProps.Q42_ColorFinish_Paint))) _
            AndAlso ((winProps.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color") AndAlso (IsVisible(winProps.Q46_ColorFinish_InteriorPaintColor)))) _
            OrElse _
            (((winProps.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)") AndAlso (IsVisible(winProps.Q42_ColorFinish_Paint))) _
            AndAlso ((winProps.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors") AndAlso (IsVisible(winProps.Q46_ColorFinish_InteriorPaintColor))) _
            AndAlso ((winProps.QV47_ColorFinish_InteriorSlabColorAnswer <> "No Paint") AndAlso (IsVisible(winProps.Q47_ColorFinish_InteriorSlabColor))) _
            AndAlso ((winProps.QV47_ColorFinish_InteriorSlabColorAnswer <> "Primed") AndAlso (IsVisible(winProps.Q47_ColorFinish_InteriorSlabColor))) _
            AndAlso ((winProps.QV47_ColorFinish_InteriorSlabColorAnswer <> "Unanswered") AndAlso (IsVisible(winProps.Q47_ColorFinish_InteriorSlabColor)))) Then

            ' Interior path: dispatches the door-panel and sidelite steps for mouldings not
            ' installed exterior-only.
            GeneratePriceMods_PB1_R73266(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        ' The three multiplier blocks test distinct iBasePType values, so at most one factor is
        ' applied per call. Types 36, 31 and 28 double the modifier.
        If ((winProps.iBasePType = 36)) OrElse ((winProps.iBasePType = 31)) OrElse ((winProps.iBasePType = 28)) Then

            ' Starting from zero and adding the constant gives the factor, which is logged as the
            ' base price so history shows the multiplier itself.
            fAdjPrice = 0

            fAdjPrice = fAdjPrice + 2

            fAdjBasePrice = fAdjPrice

            ' The multiplier applies to whatever the modifier already holds, whether or not either
            ' paint path added anything. Example: 15 accumulated with type 31 gives 2 × 15 = 30,
            ' logged as 30 with base 2 and operator "x".
            fAdjPrice = fAdjPrice * winPMC.GetPriceModValue("Paint - Prestige Moulding")
            winPMC.SetPriceModValue("Paint - Prestige Moulding", fAdjPrice)

            AddPricingHistory("Paint - Prestige Moulding", fAdjPrice, iUnit, -1, -1, -1, "x", 73270, fAdjBasePrice, False)

        End If

        ' Type 37 triples the accumulated modifier, so 15 becomes 45.
        If ((winProps.iBasePType = 37)) Then

            fAdjPrice = 0

            fAdjPrice = fAdjPrice + 3

            fAdjBasePrice = fAdjPrice

            fAdjPrice = fAdjPrice * winPMC.GetPriceModValue("Paint - Prestige Moulding")
            winPMC.SetPriceModValue("Paint - Prestige Moulding", fAdjPrice)

            AddPricingHistory("Paint - Prestige Moulding", fAdjPrice, iUnit, -1, -1, -1, "x", 73271, fAdjBasePrice, False)

        End If

        ' Type 38 quadruples it, so 15 becomes 60.
        If ((winProps.iBasePType = 38)) Then

            fAdjPrice = 0

            fAdjPrice = fAdjPrice + 4

            fAdjBasePrice = fAdjPrice

            fAdjPrice = fAdjPrice * winPMC.GetPriceModValue("Paint - Prestige Moulding")
            winPMC.SetPriceModValue("Paint - Prestige Moulding", fAdjPrice)

            AddPricingHistory("Paint - Prestige Moulding", fAdjPrice, iUnit, -1, -1, -1, "x", 73272, fAdjBasePrice, False)

        End If

    End Sub

    ''' <summary>
    ''' Reached only from the exterior paint path. It calls the door-panel and sidelite price steps
    ''' independently, so a unit with both mouldings gets both additions.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB1_R73262(ByVal wrapProps As GeneratedScript_Pricing.WrapInfo_PB1, ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB1, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB1, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB1, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)


        ' A moulding installed "Interior Only" has no exterior face to paint, so it is skipped
        ' here. These two answers are read without a visibility check.
        If (winProps.QV140_DoorPanel_PrestigeMouldingStyleAnswer <> "None") AndAlso (winProps.QV142_DoorPanel_PrestigeMouldingInstallationAnswer <> "Interior Only") Then

            GeneratePriceMods_PB1_R73263(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        ' Same rule for the sidelite moulding, using its own style and installation answers.
        If (winProps.QV141_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "None") AndAlso (winProps.QV143_SidelitePanel_SidelitePrestigeMouldingInstallationAnswer <> "Interior Only") Then

            GeneratePriceMods_PB1_R73264(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub

    ''' <summary>
    ''' Adds the door-panel moulding paint price to the running modifier when the steel slab style
    ''' is one of the three XE slabs that take this moulding.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB1_R73263(ByVal wrapProps As GeneratedScript_Pricing.WrapInfo_PB1, ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB1, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB1, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB1, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        Dim fAdjPrice As Single
        Dim fAdjBasePrice As Single
        'Target Price Structure
        Dim sPriceType As String = ""
        Dim sPriceConfig As String = ""
        Dim sLookupAttr As String = ""

        ' Each case requires a visible slab style of "2-Panel 36 XE Slab", "2-Panel 48 XE Slab" or
        ' "3-Panel XE Slab". It also requires a visible moulding style that is neither
        ' "Unanswered" nor "None", so any other slab style adds nothing.
        If _
            ((winProps.QV35_DoorPanel_SteelSlabStyleAnswer = "2-Panel 36 XE Slab") AndAlso (IsVisible(winProps.Q35_DoorPanel_SteelSlabStyle))) _
            AndAlso ((winProps.QV140_DoorPanel_PrestigeMouldingStyleAnswer <> "Unanswered") AndAlso (IsVisible(winProps.Q140_DoorPanel_PrestigeMouldingStyle))) _
            AndAlso ((winProps.QV140_DoorPanel_PrestigeMouldingStyleAnswer <> "None") AndAlso (IsVisible(winProps.Q140_DoorPanel_PrestigeMouldingStyle))) _
            OrElse _
            (((winProps.QV35_DoorPanel_SteelSlabStyleAnswer = "2-Panel 48 XE Slab") AndAlso (IsVisible(winProps.Q35_DoorPanel_SteelSlabStyle))) _
            AndAlso ((winProps.QV140_DoorPanel_PrestigeMouldingStyleAnswer <> "Unanswered") AndAlso (IsVisible(winProps.Q140_DoorPanel_PrestigeMouldingStyle))) _
            AndAlso ((winProps.QV140_DoorPanel_PrestigeMouldingStyleAnswer <> "None") AndAlso (IsVisible(winProps.Q140_DoorPanel_PrestigeMouldingStyle)))) _
            OrElse _
            (((winProps.QV35_DoorPanel_SteelSlabStyleAnswer = "3-Panel XE Slab") AndAlso (IsVisible(winProps.Q35_DoorPanel_SteelSlabStyle))) _
            AndAlso ((winProps.QV140_DoorPanel_PrestigeMouldingStyleAnswer <> "Unanswered") AndAlso (IsVisible(winProps.Q140_DoorPanel_PrestigeMouldingStyle))) _
            AndAlso ((winProps.QV140_DoorPanel_PrestigeMouldingStyleAnswer <> "None") AndAlso (IsVisible(winProps.Q140_DoorPanel_PrestigeMouldingStyle)))) Then

            'value
            sPriceType = winProps.QV140_DoorPanel_PrestigeMouldingStyleAnswer
            'configuration
            sPriceConfig = String.Empty
            'attribute 
            sLookupAttr = "Prestige Moulding Paint - Door Panel"

            ' Here the price type key is the moulding style answer itself and the configuration
            ' key is empty, so the price varies only by moulding style within the price book.
            fAdjPrice = DataAccess.LookupPricingAttr(sLookupAttr, "0", sPriceType, sPriceConfig, m_iPriceBookID)

            fAdjBasePrice = fAdjPrice

            ' The amount is added to the current value rather than replacing it, so door and
            ' sidelite contributions sum. Example: door 10 and sidelite 5 on a modifier holding 0
            ' leave 15 before the multiplier step.
            fAdjPrice = fAdjPrice + winPMC.GetPriceModValue("Paint - Prestige Moulding")
            winPMC.SetPriceModValue("Paint - Prestige Moulding", fAdjPrice)

            ' "+" marks an additive entry; the base is the looked-up amount, while the logged
            ' price is the new running total.
            AddPricingHistory("Paint - Prestige Moulding", fAdjPrice, iUnit, -1, -1, -1, "+", 73258, fAdjBasePrice, False)

        End If

    End Sub

    ''' <summary>
    ''' Sidelite counterpart of R73263; it adds the sidelite moulding paint price when the sidelite
    ''' style is one of the five listed XE styles.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB1_R73264(ByVal wrapProps As GeneratedScript_Pricing.WrapInfo_PB1, ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB1, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB1, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB1, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        Dim fAdjPrice As Single
        Dim fAdjBasePrice As Single
        'Target Price Structure
        Dim sPriceType As String = ""
        Dim sPriceConfig As String = ""
        Dim sLookupAttr As String = ""

        ' Five sidelite styles qualify, each with a visible style question. The moulding style
        ' must not be "None" with its question visible. The "Unanswered" comparison on the
        ' sidelite moulding style carries no visibility check.
        If _
            ((winProps.QV38_SidelitePanel_SteelSideliteStyleAnswer = "1-Panel 36 XE") AndAlso (IsVisible(winProps.Q38_SidelitePanel_SteelSideliteStyle))) _
            AndAlso ((winProps.QV141_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "Unanswered")) _
            AndAlso ((winProps.QV141_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "None") AndAlso (IsVisible(winProps.Q141_SidelitePanel_SidelitePrestigeMouldingStyle))) _
            OrElse _
            (((winProps.QV38_SidelitePanel_SteelSideliteStyleAnswer = "1-Panel 48 XE") AndAlso (IsVisible(winProps.Q38_SidelitePanel_SteelSideliteStyle))) _
            AndAlso ((winProps.QV141_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "Unanswered")) _
            AndAlso ((winProps.QV141_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "None") AndAlso (IsVisible(winProps.Q141_SidelitePanel_SidelitePrestigeMouldingStyle)))) _
            OrElse _
            (((winProps.QV38_SidelitePanel_SteelSideliteStyleAnswer = "2-Panel 36 XE Slab") AndAlso (IsVisible(winProps.Q38_SidelitePanel_SteelSideliteStyle))) _
            AndAlso ((winProps.QV141_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "None") AndAlso (IsVisible(winProps.Q141_SidelitePanel_SidelitePrestigeMouldingStyle))) _
            AndAlso ((winProps.QV141_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "Unanswered"))) _
            OrElse _
            (((winProps.QV38_SidelitePanel_SteelSideliteStyleAnswer = "2-Panel 48 XE Slab") AndAlso (IsVisible(winProps.Q38_SidelitePanel_SteelSideliteStyle))) _
            AndAlso ((winProps.QV141_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "Unanswered")) _
            AndAlso ((winProps.QV141_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "None") AndAlso (IsVisible(winProps.Q141_SidelitePanel_SidelitePrestigeMouldingStyle)))) _
            OrElse _
            (((winProps.QV38_SidelitePanel_SteelSideliteStyleAnswer = "3-Panel XE Slab") AndAlso (IsVisible(winProps.Q38_SidelitePanel_SteelSideliteStyle))) _
            AndAlso ((winProps.QV141_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "Unanswered")) _
            AndAlso ((winProps.QV141_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "None") AndAlso (IsVisible(winProps.Q141_SidelitePanel_SidelitePrestigeMouldingStyle)))) Then


            'value
            sPriceType = winProps.QV141_SidelitePanel_SidelitePrestigeMouldingStyleAnswer
            'configuration
            sPriceConfig = String.Empty
            'attribute 
            sLookupAttr = "Prestige Moulding Paint - Sidelite"

            ' Keyed by the sidelite moulding style answer with an empty configuration, under a
            ' sidelite-specific attribute name.
            fAdjPrice = DataAccess.LookupPricingAttr(sLookupAttr, "0", sPriceType, sPriceConfig, m_iPriceBookID)

            fAdjBasePrice = fAdjPrice

            ' Accumulates into the same modifier as the door-panel step, so call order between the
            ' two does not change the sum.
            fAdjPrice = fAdjPrice + winPMC.GetPriceModValue("Paint - Prestige Moulding")
            winPMC.SetPriceModValue("Paint - Prestige Moulding", fAdjPrice)

            ' Logged with its own code so sidelite and door-panel additions can be told apart in
            ' history.
            AddPricingHistory("Paint - Prestige Moulding", fAdjPrice, iUnit, -1, -1, -1, "+", 73259, fAdjBasePrice, False)

        End If

    End Sub

    ''' <summary>
    ''' Interior-side counterpart of R73262. Its installation test excludes "Exterior Only", so an
    ''' installation answer that is neither exclusion passes both sides. If both paint paths run,
    ''' that moulding is charged once from each side.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB1_R73266(ByVal wrapProps As GeneratedScript_Pricing.WrapInfo_PB1, ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB1, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB1, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB1, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)


        ' A door-panel moulding installed "Exterior Only" has no interior face, so the interior
        ' door-panel step is skipped.
        If (winProps.QV140_DoorPanel_PrestigeMouldingStyleAnswer <> "None") AndAlso (winProps.QV142_DoorPanel_PrestigeMouldingInstallationAnswer <> "Exterior Only") Then

            GeneratePriceMods_PB1_R73267(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        ' Same exclusion for the sidelite moulding before the interior sidelite step.
        If (winProps.QV141_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "None") AndAlso (winProps.QV143_SidelitePanel_SidelitePrestigeMouldingInstallationAnswer <> "Exterior Only") Then

            GeneratePriceMods_PB1_R73269(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub

End Class
