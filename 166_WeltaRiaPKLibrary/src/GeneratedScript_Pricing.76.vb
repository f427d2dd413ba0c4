' Works out price modifiers for one window unit from its questionnaire answers and writes them
' into the supplied PriceModContainer. It first hands glazing options to other GeneratePriceMods
' routines, passing the same five arguments. Next, it picks base-price price books by frame height
' band and by jamb width or base jamb depth answers. It also takes a glass value from a sandblast
' price book, and it finishes with interior and exterior capping. Each value it sets goes into
' winPMC through SetPriceModValue and is logged with AddPricingHistory against iUnit. Blocks run
' top to bottom, so later blocks that set the same modifier name run after earlier ones.
Imports WeltaRia.Data
Imports WeltaRia

Partial Public Class GeneratedScript_Pricing
	Inherits NonCS_Pricing

    ''' <summary>
    ''' Each block below works the same way. It computes a Boolean from winProps, and when that is
    ''' True it either calls another price-mod routine or looks up a value keyed on
    ''' winPMC.ContainingUnit.Width. The value is then stored under a modifier name and logged. Most
    ''' blocks rebuild their test from scratch and share only bConditionResult with earlier code.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB4_R62488(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' This one flag is reused by every block. Each block overwrites it before its own If. In
        ' the jamb-band blocks it carries a partial result from one fallback stage into the next,
        ' so those stages must stay in order.
        Dim bConditionResult As Boolean
        Dim bIsQ49Visible As Boolean

        Dim bIsQV49Answer_Bronze As Boolean

        ' A choice-question answer counts only when IsVisible reports the question as visible. A
        ' hidden question is treated as not matching, whatever its answer string holds.
        bIsQ49Visible = IsVisible(winProps.Q49_DoorPanel_StandardGlazingType)
        If bIsQ49Visible Then
            ' The answer must equal the literal exactly. An answer that is Nothing compares equal
            ' to an empty string in VB, so it never matches these non-empty literals.
            If winProps.QV49_DoorPanel_StandardGlazingTypeAnswer = "Bronze" Then
                bIsQV49Answer_Bronze = True
            Else
                bIsQV49Answer_Bronze = False
            End If
        Else
            bIsQV49Answer_Bronze = False
        End If

        bConditionResult = bIsQV49Answer_Bronze = True
        If bConditionResult = True Then
            ' A Bronze standard glazing type hands off to R62540 with the same window, set,
            ' grille, container and unit arguments.
            Call GeneratePriceMods_PB4_R62540(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        Dim bIsQ50Visible As Boolean
        Dim bIsQV50Answer_DoubleSealedUnit As Boolean
        bIsQ50Visible = IsVisible(winProps.Q50_DoorPanel_StandardGlazingMethod)
        If bIsQ50Visible Then
            If winProps.QV50_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit" Then
                bIsQV50Answer_DoubleSealedUnit = True
            Else
                bIsQV50Answer_DoubleSealedUnit = False
            End If
        Else
            bIsQV50Answer_DoubleSealedUnit = False
        End If

        Dim bIsQ51Visible As Boolean
        Dim bIsQV51Answer_LowEArgon As Boolean
        ' R62498 runs only when the glazing method is Double Sealed Unit and the energetic glass
        ' answer is Low E/Argon. The glass question is read only inside the Double Sealed Unit
        ' branch.
        bConditionResult = bIsQV50Answer_DoubleSealedUnit = True
        If bConditionResult = True Then
            bIsQ51Visible = IsVisible(winProps.Q51_DoorPanel_EnergeticGlass)
            If bIsQ51Visible Then
                If winProps.QV51_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" Then
                    bIsQV51Answer_LowEArgon = True
                Else
                    bIsQV51Answer_LowEArgon = False
                End If
            Else
                bIsQV51Answer_LowEArgon = False
            End If
            bConditionResult = bIsQV51Answer_LowEArgon = True
            If bConditionResult = True Then
                Call GeneratePriceMods_PB4_R62498(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If

        ' Visibility and the answer are read again before each glazing-type test, so each test
        ' sees the state at that moment, after any routine called above.
        bIsQ49Visible = IsVisible(winProps.Q49_DoorPanel_StandardGlazingType)
        Dim bIsQV49Answer_GlueChip As Boolean
        If bIsQ49Visible Then
            If winProps.QV49_DoorPanel_StandardGlazingTypeAnswer = "Glue Chip" Then
                bIsQV49Answer_GlueChip = True
            Else
                bIsQV49Answer_GlueChip = False
            End If
        Else
            bIsQV49Answer_GlueChip = False
        End If
        ' Glue Chip hands off to R62523, Grey to R62535, Pinhead to R62600 and Sandblast to
        ' R62509. Each of these tests compares the same answer against a different literal.
        bConditionResult = bIsQV49Answer_GlueChip = True
        If bConditionResult = True Then
            Call GeneratePriceMods_PB4_R62523(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        bIsQ49Visible = IsVisible(winProps.Q49_DoorPanel_StandardGlazingType)
        Dim bIsQV49Answer_Grey As Boolean
        If bIsQ49Visible Then
            If winProps.QV49_DoorPanel_StandardGlazingTypeAnswer = "Grey" Then
                bIsQV49Answer_Grey = True
            Else
                bIsQV49Answer_Grey = False
            End If
        Else
            bIsQV49Answer_Grey = False
        End If
        bConditionResult = bIsQV49Answer_Grey = True
        If bConditionResult = True Then
            Call GeneratePriceMods_PB4_R62535(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        bIsQ49Visible = IsVisible(winProps.Q49_DoorPanel_StandardGlazingType)
        Dim bIsQV49Answer_Pinhead As Boolean
        If bIsQ49Visible Then
            If winProps.QV49_DoorPanel_StandardGlazingTypeAnswer = "Pinhead" Then
                bIsQV49Answer_Pinhead = True
            Else
                bIsQV49Answer_Pinhead = False
            End If
        Else
            bIsQV49Answer_Pinhead = False
        End If
        bConditionResult = bIsQV49Answer_Pinhead = True
        If bConditionResult = True Then
            Call GeneratePriceMods_PB4_R62600(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        bIsQ49Visible = IsVisible(winProps.Q49_DoorPanel_StandardGlazingType)
        Dim bIsQV49Answer_Sandblast As Boolean
        If bIsQ49Visible Then
            If winProps.QV49_DoorPanel_StandardGlazingTypeAnswer = "Sandblast" Then
                bIsQV49Answer_Sandblast = True
            Else
                bIsQV49Answer_Sandblast = False
            End If
        Else
            bIsQV49Answer_Sandblast = False
        End If
        bConditionResult = bIsQV49Answer_Sandblast = True
        If bConditionResult = True Then
            Call GeneratePriceMods_PB4_R62509(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        Dim bIsQV51Answer_LowEArgon_X2 As Boolean

        ' This is the Triple Sealed Unit counterpart of the earlier double-sealed check, and here
        ' the order is reversed: energetic glass is tested first, then the glazing method. Both
        ' checks need Low E/Argon but different method answers, so for a single answer at most one
        ' of R62498 and R62725 is reached.
        bIsQ51Visible = IsVisible(winProps.Q51_DoorPanel_EnergeticGlass)
        If bIsQ51Visible Then
            If winProps.QV51_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" Then
                bIsQV51Answer_LowEArgon_X2 = True
            Else
                bIsQV51Answer_LowEArgon_X2 = False
            End If
        Else
            bIsQV51Answer_LowEArgon_X2 = False
        End If
        bConditionResult = bIsQV51Answer_LowEArgon_X2 = True
        If bConditionResult = True Then
            Dim bIsQV50Answer_TripleSealedUnit As Boolean
            bIsQ50Visible = IsVisible(winProps.Q50_DoorPanel_StandardGlazingMethod)
            If bIsQ50Visible Then
                If winProps.QV50_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit" Then
                    bIsQV50Answer_TripleSealedUnit = True
                Else
                    bIsQV50Answer_TripleSealedUnit = False
                End If
            Else
                bIsQV50Answer_TripleSealedUnit = False
            End If
            bConditionResult = bIsQV50Answer_TripleSealedUnit = True

            If bConditionResult = True Then
                Call GeneratePriceMods_PB4_R62725(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If

        ' This starts the first height band, heights of at least 6 and below 12. bIsBetween6And12
        ' is only ever set to True; otherwise it keeps the default False that VB gives Boolean
        ' locals.
        bConditionResult = winProps.DV8_FrameHeightValue >= 6 AndAlso winProps.DV8_FrameHeightValue < 12
        Dim bIsBetween6And12 As Boolean
        If bConditionResult = True Then
            bIsBetween6And12 = True
        End If

        Dim bQV22Answer_4_5_8 As Boolean
        ' The doubled quote is VB's escape for one quote character, so the stored answer must
        ' contain an inch mark followed by the full "(Standard Jamb Width - No Extension)" text.
        If winProps.QV22_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)" Then
            bQV22Answer_4_5_8 = True
        Else
            bQV22Answer_4_5_8 = False
        End If

        Dim bIsQV7Answer_5_3_8 As Boolean
        ' Final rule: height in [6, 12) and either the jamb width is the standard 4 5/8 entry or
        ' the base jamb depth is 5 3/8". For example, height 8 with any jamb width and base jamb
        ' depth 5 3/8" fails the first test and passes the fallback. Height 12 fails both tests.
        bConditionResult = (bIsBetween6And12 = True AndAlso bQV22Answer_4_5_8 = True)
        If bConditionResult = False Then
            ' This repeats the band test so the base jamb depth answer is read only for in-range
            ' heights. When the height is out of range the flag stays False.
            bConditionResult = winProps.DV8_FrameHeightValue < 12 AndAlso winProps.DV8_FrameHeightValue >= 6
            If bConditionResult = True Then
                If winProps.QV7_Frame_BaseJambDepthAnswer = "5 3/8""" Then
                    bIsQV7Answer_5_3_8 = True
                Else
                    bIsQV7Answer_5_3_8 = False
                End If

                bConditionResult = bIsQV7Answer_5_3_8 = True
            End If
        End If

        Dim dModContextValue As Single
        Dim dModValue As Single

        If bConditionResult = True Then
            ' Every price-book lookup here uses the containing unit's width as its lookup context
            ' and the price book chosen by m_iPriceBookID.
            dModContextValue = winPMC.ContainingUnit.Width
            'Grab value from 'Transom Rect Base Price 4-5' PriceBook
            Dim retMethodCode As Data.PricingReturnCodes = Nothing
            ' DirectCast requires this object to be a VSAPKLibrary at run time. If it is not, VB
            ' raises InvalidCastException here.
            dModValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Base Price 4-5", "0", dModContextValue, 0, retMethodCode, m_iPriceBookID)
            ' After the lookup, the context variable is overwritten with the looked-up value, so
            ' AddPricingHistory receives that value in both its value and context arguments.
            dModContextValue = dModValue
            ' "Base Price" is also set by every later band block. If more than one band condition
            ' holds, the later call comes after this one. For example, height 8 with jamb width 4
            ' 5/8 standard and base jamb depth 6 5/8" passes this block and the 6-7 block below
            ' that covers heights under 12.
            winPMC.SetPriceModValue("Base Price", dModValue)
            Call AddPricingHistory("Base Price", dModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 36208, dModContextValue, False)
        End If

        ' This condition depends only on height: the fallback repeats the same [6, 12) range, so
        ' it cannot change the result. The Sandblast price-book value is stored under "Grey Glass"
        ' whatever the glazing answers are.
        bConditionResult = winProps.DV8_FrameHeightValue >= 6 AndAlso winProps.DV8_FrameHeightValue < 12
        If bConditionResult = False Then
            bConditionResult = winProps.DV8_FrameHeightValue < 12 AndAlso winProps.DV8_FrameHeightValue >= 6
        End If
        If bConditionResult = True Then
            dModContextValue = winPMC.ContainingUnit.Width
            'Grab value from 'Transom Rect Sandblast' PriceBook
            Dim retMethodCode As Data.PricingReturnCodes = Nothing
            dModValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Sandblast", "0", dModContextValue, 0, retMethodCode, m_iPriceBookID)
            dModContextValue = dModValue
            winPMC.SetPriceModValue("Grey Glass", dModValue)
            Call AddPricingHistory("Grey Glass", dModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 62504, dModContextValue, False)
        End If

        ' The second band is [12, 20), with the lower bound inclusive, so height 12 lands here and
        ' not in the first band.
        bConditionResult = winProps.DV8_FrameHeightValue < 20 AndAlso winProps.DV8_FrameHeightValue >= 12
        Dim bIsBetween12And20 As Boolean
        If bConditionResult = True Then
            bIsBetween12And20 = True
        End If

        Dim bQV22Answer_4_5_8_X2 As Boolean
        If winProps.QV22_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)" Then
            bQV22Answer_4_5_8_X2 = True
        Else
            bQV22Answer_4_5_8_X2 = False
        End If

        Dim bIsQV22Answer_5_3_8 As Boolean
        ' Unlike the first band, the fallback here tests the jamb width answer itself against 5
        ' 3/8" instead of the base jamb depth answer.
        bConditionResult = (bIsBetween12And20 = True AndAlso bQV22Answer_4_5_8_X2 = True)
        If bConditionResult = False Then
            bConditionResult = winProps.DV8_FrameHeightValue < 20 AndAlso winProps.DV8_FrameHeightValue >= 12
            If bConditionResult = True Then
                If winProps.QV22_Frame_JambWidthAnswer = "5 3/8""" Then
                    bIsQV22Answer_5_3_8 = True
                Else
                    bIsQV22Answer_5_3_8 = False
                End If

                bConditionResult = bIsQV22Answer_5_3_8 = True
            End If
        End If

        Dim dModContextValue_X2 As Single
        Dim dModValue_X2 As Single
        If bConditionResult = True Then
            dModContextValue_X2 = winPMC.ContainingUnit.Width
            'Grab value from 'Transom Rect Base Price 4-5 H12' PriceBook
            Dim retMethodCode As Data.PricingReturnCodes = Nothing
            ' This book has the same base name with an "H12" suffix. The H20 and H28 blocks below
            ' follow the same pattern for the next height bands.
            dModValue_X2 = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Base Price 4-5 H12", "0", dModContextValue_X2, 0, retMethodCode, m_iPriceBookID)
            dModContextValue_X2 = dModValue_X2
            winPMC.SetPriceModValue("Base Price", dModValue_X2)
            Call AddPricingHistory("Base Price", dModValue_X2, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 36210, dModContextValue_X2, False)
        End If

        ' The third band is [20, 28). It uses the same two-stage test, first the standard 4 5/8
        ' jamb width and then a jamb width of 5 3/8".
        bConditionResult = winProps.DV8_FrameHeightValue < 28 AndAlso winProps.DV8_FrameHeightValue >= 20
        Dim bIsBetween20And28 As Boolean
        If bConditionResult = True Then
            bIsBetween20And28 = True
        End If

        Dim bQV22Answer_4_5_8_X3 As Boolean
        If winProps.QV22_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)" Then
            bQV22Answer_4_5_8_X3 = True
        Else
            bQV22Answer_4_5_8_X3 = False
        End If

        Dim bIsQV22Answer_5_3_8_X2 As Boolean
        bConditionResult = (bIsBetween20And28 = True AndAlso bQV22Answer_4_5_8_X3 = True)
        If bConditionResult = False Then
            bConditionResult = winProps.DV8_FrameHeightValue < 28 AndAlso winProps.DV8_FrameHeightValue >= 20
            If bConditionResult = True Then
                If winProps.QV22_Frame_JambWidthAnswer = "5 3/8""" Then
                    bIsQV22Answer_5_3_8_X2 = True
                Else
                    bIsQV22Answer_5_3_8_X2 = False
                End If

                bConditionResult = bIsQV22Answer_5_3_8_X2 = True
            End If
        End If

        Dim dModContextValue_X3 As Single
        Dim dModValue_X3 As Single
        If bConditionResult = True Then
            dModContextValue_X3 = winPMC.ContainingUnit.Width
            'Grab value from 'Transom Rect Base Price 4-5 H20' PriceBook
            Dim retMethodCode As Data.PricingReturnCodes = Nothing
            dModValue_X3 = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Base Price 4-5 H20", "0", dModContextValue_X3, 0, retMethodCode, m_iPriceBookID)
            dModContextValue_X3 = dModValue_X3
            winPMC.SetPriceModValue("Base Price", dModValue_X3)
            Call AddPricingHistory("Base Price", dModValue_X3, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 36211, dModContextValue_X3, False)
        End If

        ' The last 4-5 band includes both 28 and 36. A height above 36, or below 6, matches none
        ' of the 4-5 blocks, so they leave "Base Price" untouched.
        bConditionResult = winProps.DV8_FrameHeightValue <= 36 AndAlso winProps.DV8_FrameHeightValue >= 28
        Dim bLEQ36GEQ28 As Boolean
        If bConditionResult = True Then
            bLEQ36GEQ28 = True
        End If

        Dim bQV22Answer_4_5_8_X4 As Boolean
        If winProps.QV22_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)" Then
            bQV22Answer_4_5_8_X4 = True
        Else
            bQV22Answer_4_5_8_X4 = False
        End If

        Dim bIsQV22Answer_5_3_8_X3 As Boolean
        bConditionResult = (bLEQ36GEQ28 = True AndAlso bQV22Answer_4_5_8_X4 = True)
        If bConditionResult = False Then
            bConditionResult = winProps.DV8_FrameHeightValue <= 36 AndAlso winProps.DV8_FrameHeightValue >= 28
            If bConditionResult = True Then
                If winProps.QV22_Frame_JambWidthAnswer = "5 3/8""" Then
                    bIsQV22Answer_5_3_8_X3 = True
                Else
                    bIsQV22Answer_5_3_8_X3 = False
                End If

                bConditionResult = bIsQV22Answer_5_3_8_X3 = True
            End If
        End If

        Dim dModContextValue_X4 As Single
        Dim dModValue_X4 As Single
        If bConditionResult = True Then
            dModContextValue_X4 = winPMC.ContainingUnit.Width
            'Grab value from 'Transom Rect Base Price 4-5 H28' PriceBook
            Dim retMethodCode As Data.PricingReturnCodes = Nothing
            dModValue_X4 = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Base Price 4-5 H28", "0", dModContextValue_X4, 0, retMethodCode, m_iPriceBookID)
            dModContextValue_X4 = dModValue_X4
            winPMC.SetPriceModValue("Base Price", dModValue_X4)
            Call AddPricingHistory("Base Price", dModValue_X4, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 62490, dModContextValue_X4, False)
        End If

        ' The first 6-7 band has no lower limit. A height of 5, for example, qualifies here
        ' although no 4-5 band covers it.
        bConditionResult = winProps.DV8_FrameHeightValue < 12
        Dim bLT12 As Boolean
        If bConditionResult = True Then
            bLT12 = True
        End If

        Dim bQV22Answer_6_5_8 As Boolean
        If winProps.QV22_Frame_JambWidthAnswer = "6 5/8"" (Standard Jamb Width - No Extension)" Then
            bQV22Answer_6_5_8 = True
        Else
            bQV22Answer_6_5_8 = False
        End If

        Dim bIsQV22Answer_7_1_4 As Boolean
        ' This first pass tests the 6 5/8 standard jamb width and falls back to 7 1/4 standard.
        ' Its result is not used directly; the next step rebuilds the flag from the stored
        ' Booleans.
        bConditionResult = (bLT12 = True AndAlso bQV22Answer_6_5_8 = True)
        If bConditionResult = False Then
            bConditionResult = winProps.DV8_FrameHeightValue < 12
            If bConditionResult = True Then
                If winProps.QV22_Frame_JambWidthAnswer = "7 1/4"" (Standard Jamb Width - No Extension)" Then
                    bIsQV22Answer_7_1_4 = True
                Else
                    bIsQV22Answer_7_1_4 = False
                End If

                bConditionResult = bIsQV22Answer_7_1_4 = True
            End If
        End If

        Dim bIsQV7Answer_6_5_8 As Boolean
        ' Rebuilt rule: height under 12 and one of three things, namely jamb width 6 5/8 standard,
        ' jamb width 7 1/4 standard, or base jamb depth 6 5/8". The stages are tried in that order
        ' and stop at the first match.
        bConditionResult = (bLT12 = True AndAlso bQV22Answer_6_5_8 = True)
        If bConditionResult = False Then
            ' bIsQV22Answer_7_1_4 is assigned only inside the earlier fallback. If the first test
            ' had passed, this line is not reached; in every other case the variable holds either
            ' the fallback result or its default False.
            bConditionResult = (bLT12 = True AndAlso bIsQV22Answer_7_1_4 = True)
            If bConditionResult = False Then
                bConditionResult = winProps.DV8_FrameHeightValue < 12
                If bConditionResult = True Then
                    If winProps.QV7_Frame_BaseJambDepthAnswer = "6 5/8""" Then
                        bIsQV7Answer_6_5_8 = True
                    Else
                        bIsQV7Answer_6_5_8 = False
                    End If

                    bConditionResult = bIsQV7Answer_6_5_8 = True
                End If
            End If
        End If

        Dim dModContextValue_X5 As Single
        Dim dModValue_X5 As Single
        If bConditionResult = True Then
            dModContextValue_X5 = winPMC.ContainingUnit.Width
            'Grab value from 'Transom Rect Base Price 6-7' PriceBook
            Dim retMethodCode As Data.PricingReturnCodes = Nothing
            dModValue_X5 = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Base Price 6-7", "0", dModContextValue_X5, 0, retMethodCode, m_iPriceBookID)
            dModContextValue_X5 = dModValue_X5
            winPMC.SetPriceModValue("Base Price", dModValue_X5)
            Call AddPricingHistory("Base Price", dModValue_X5, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 36209, dModContextValue_X5, False)
        End If

        bConditionResult = winProps.DV8_FrameHeightValue < 20 AndAlso winProps.DV8_FrameHeightValue >= 12
        Dim bIsBetween12And20_X2 As Boolean
        If bConditionResult = True Then
            bIsBetween12And20_X2 = True
        End If

        Dim bQV22Answer_6_5_8_X2 As Boolean
        If winProps.QV22_Frame_JambWidthAnswer = "6 5/8"" (Standard Jamb Width - No Extension)" Then
            bQV22Answer_6_5_8_X2 = True
        Else
            bQV22Answer_6_5_8_X2 = False
        End If

        Dim bIsQV22Answer_7_1_4_X2 As Boolean
        ' The 6-7 band for heights in [12, 20) checks the 6 5/8 standard jamb width first and then
        ' 7 1/4 standard. The flag carries on to the base jamb depth stage below.
        bConditionResult = (bIsBetween12And20_X2 = True AndAlso bQV22Answer_6_5_8_X2 = True)
        If bConditionResult = False Then
            bConditionResult = winProps.DV8_FrameHeightValue < 20 AndAlso winProps.DV8_FrameHeightValue >= 12
            If bConditionResult = True Then
                If winProps.QV22_Frame_JambWidthAnswer = "7 1/4"" (Standard Jamb Width - No Extension)" Then
                    bIsQV22Answer_7_1_4_X2 = True
                Else
                    bIsQV22Answer_7_1_4_X2 = False
                End If

                bConditionResult = bIsQV22Answer_7_1_4_X2 = True
            End If
        End If

        Dim bIsQV7Answer_6_5_8_X2 As Boolean
        ' The base jamb depth is tested only when both jamb width stages failed. For example,
        ' height 14 with jamb width 7 1/4 standard passes the second stage and skips this one. The
        ' H12 6-7 book is then looked up by width.
        If bConditionResult = False Then
            bConditionResult = winProps.DV8_FrameHeightValue < 20 AndAlso winProps.DV8_FrameHeightValue >= 12
            If bConditionResult = True Then
                If winProps.QV7_Frame_BaseJambDepthAnswer = "6 5/8""" Then
                    bIsQV7Answer_6_5_8_X2 = True
                Else
                    bIsQV7Answer_6_5_8_X2 = False
                End If

                bConditionResult = bIsQV7Answer_6_5_8_X2 = True
            End If
        End If

        Dim dModContextValue_X6 As Single
        Dim dModValue_X6 As Single
        If bConditionResult = True Then
            dModContextValue_X6 = winPMC.ContainingUnit.Width
            'Grab value from 'Transom Rect Base Price 6-7 H12' PriceBook
            Dim retMethodCode As Data.PricingReturnCodes = Nothing
            dModValue_X6 = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Base Price 6-7 H12", "0", dModContextValue_X6, 0, retMethodCode, m_iPriceBookID)
            dModContextValue_X6 = dModValue_X6
            winPMC.SetPriceModValue("Base Price", dModValue_X6)
            Call AddPricingHistory("Base Price", dModValue_X6, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 36212, dModContextValue_X6, False)
        End If

        bConditionResult = winProps.DV8_FrameHeightValue < 28 AndAlso winProps.DV8_FrameHeightValue >= 20
        Dim bIsBetween20And28_X2 As Boolean
        If bConditionResult = True Then
            bIsBetween20And28_X2 = True
        End If

        Dim bQV22Answer_6_5_8_X3 As Boolean
        If winProps.QV22_Frame_JambWidthAnswer = "6 5/8"" (Standard Jamb Width - No Extension)" Then
            bQV22Answer_6_5_8_X3 = True
        Else
            bQV22Answer_6_5_8_X3 = False
        End If

        Dim bIsQV22Answer_7_1_4_X3 As Boolean
        ' This band is [20, 28) and uses the same three stages: jamb width 6 5/8, then jamb width
        ' 7 1/4, then base jamb depth 6 5/8".
        bConditionResult = (bIsBetween20And28_X2 = True AndAlso bQV22Answer_6_5_8_X3 = True)
        If bConditionResult = False Then
            bConditionResult = winProps.DV8_FrameHeightValue < 28 AndAlso winProps.DV8_FrameHeightValue >= 20
            If bConditionResult = True Then
                If winProps.QV22_Frame_JambWidthAnswer = "7 1/4"" (Standard Jamb Width - No Extension)" Then
                    bIsQV22Answer_7_1_4_X3 = True
                Else
                    bIsQV22Answer_7_1_4_X3 = False
                End If

                bConditionResult = bIsQV22Answer_7_1_4_X3 = True
            End If
        End If

        ' This stage writes its range check with the bounds in the opposite order, but it covers
        ' the same [20, 28) band as the test above.
        If bConditionResult = False Then
            bConditionResult = winProps.DV8_FrameHeightValue >= 20 AndAlso winProps.DV8_FrameHeightValue < 28
            Dim bIsQV7Answer_6_5_8_X3 As Boolean
            If bConditionResult = True Then
                If winProps.QV7_Frame_BaseJambDepthAnswer = "6 5/8""" Then
                    bIsQV7Answer_6_5_8_X3 = True
                Else
                    bIsQV7Answer_6_5_8_X3 = False
                End If

                bConditionResult = bIsQV7Answer_6_5_8_X3 = True
            End If
        End If

        Dim dModContextValue_X7 As Single
        Dim dModValue_X7 As Single
        If bConditionResult = True Then
            dModContextValue_X7 = winPMC.ContainingUnit.Width
            'Grab value from 'Transom Rect Base Price 6-7 H20' PriceBook
            Dim retMethodCode As Data.PricingReturnCodes = Nothing
            dModValue_X7 = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Base Price 6-7 H20", "0", dModContextValue_X7, 0, retMethodCode, m_iPriceBookID)
            dModContextValue_X7 = dModValue_X7
            winPMC.SetPriceModValue("Base Price", dModValue_X7)
            Call AddPricingHistory("Base Price", dModValue_X7, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 36226, dModContextValue_X7, False)
        End If

        ' Both ends are inclusive here, so a height of exactly 28 uses the H28 book rather than
        ' H20. A height of 36 still qualifies.
        bConditionResult = winProps.DV8_FrameHeightValue <= 36 AndAlso winProps.DV8_FrameHeightValue >= 28
        Dim bLEQ36GEQ28_X2 As Boolean
        If bConditionResult = True Then
            bLEQ36GEQ28_X2 = True
        End If

        Dim bQV22Answer_6_5_8_X4 As Boolean
        If winProps.QV22_Frame_JambWidthAnswer = "6 5/8"" (Standard Jamb Width - No Extension)" Then
            bQV22Answer_6_5_8_X4 = True
        Else
            bQV22Answer_6_5_8_X4 = False
        End If

        Dim bIsQV22Answer_7_1_4_X4 As Boolean
        bConditionResult = (bLEQ36GEQ28_X2 = True AndAlso bQV22Answer_6_5_8_X4 = True)
        If bConditionResult = False Then
            bConditionResult = winProps.DV8_FrameHeightValue <= 36 AndAlso winProps.DV8_FrameHeightValue >= 28
            If bConditionResult = True Then
                If winProps.QV22_Frame_JambWidthAnswer = "7 1/4"" (Standard Jamb Width - No Extension)" Then
                    bIsQV22Answer_7_1_4_X4 = True
                Else
                    bIsQV22Answer_7_1_4_X4 = False
                End If

                bConditionResult = bIsQV22Answer_7_1_4_X4 = True
            End If
        End If

        ' This is the final fallback for the [28, 36] band. A height above 36 fails every stage,
        ' so no 6-7 book is looked up.
        If bConditionResult = False Then
            bConditionResult = winProps.DV8_FrameHeightValue >= 28 AndAlso winProps.DV8_FrameHeightValue <= 36
            Dim bIsQV7Answer_6_5_8_X4 As Boolean
            If bConditionResult = True Then
                If winProps.QV7_Frame_BaseJambDepthAnswer = "6 5/8""" Then
                    bIsQV7Answer_6_5_8_X4 = True
                Else
                    bIsQV7Answer_6_5_8_X4 = False
                End If

                bConditionResult = bIsQV7Answer_6_5_8_X4 = True
            End If
        End If

        Dim dModContextValue_X8 As Single
        Dim dModValue_X8 As Single
        If bConditionResult = True Then
            dModContextValue_X8 = winPMC.ContainingUnit.Width
            'Grab value from 'Transom Rect Base Price 6-7 H28' PriceBook
            Dim retMethodCode As Data.PricingReturnCodes = Nothing
            dModValue_X8 = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Base Price 6-7 H28", "0", dModContextValue_X8, 0, retMethodCode, m_iPriceBookID)
            dModContextValue_X8 = dModValue_X8
            winPMC.SetPriceModValue("Base Price", dModValue_X8)
            Call AddPricingHistory("Base Price", dModValue_X8, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 62491, dModContextValue_X8, False)
        End If

        Dim bIsQ15Visible As Boolean
        ' Interior and exterior capping tests, like the glazing tests, count a choice only when
        ' its question is visible.
        bIsQ15Visible = IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)
        Dim bIsQV15Answer_PVCCappedInside As Boolean
        If bIsQ15Visible Then
            If winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" Then
                bIsQV15Answer_PVCCappedInside = True
            Else
                bIsQV15Answer_PVCCappedInside = False
            End If
        Else
            bIsQV15Answer_PVCCappedInside = False
        End If

        ' For a visible PVC Capped Inside interior material, "Interior Capping" first gets a fixed
        ' value. The same condition is tested again further down, and that later block sets this
        ' modifier name again from a price book.
        bConditionResult = bIsQV15Answer_PVCCappedInside = True
        If bConditionResult = True Then
            dModContextValue = 0
            ' The fixed value is built by adding to zero and is passed as both value and context.
            ' It does not depend on the unit's width.
            dModContextValue += 999998
            dModValue = dModContextValue
            winPMC.SetPriceModValue("Interior Capping", dModValue)
            Call AddPricingHistory("Interior Capping", dModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 62575, dModContextValue, False)
        End If

        Dim bIsQ32Visible As Boolean
        bIsQ32Visible = IsVisible(winProps.Q32_Frame_ExteriorFrameMaterial)
        Dim bIsQV32Answer_PVC As Boolean
        If bIsQ32Visible Then
            If winProps.QV32_Frame_ExteriorFrameMaterialAnswer = "PVC" Then
                bIsQV32Answer_PVC = True
            Else
                bIsQV32Answer_PVC = False
            End If
        Else
            bIsQV32Answer_PVC = False
        End If

        Dim bIsQV32Answer_AluminumCappedOutside As Boolean
        ' Exterior capping gets the fixed value when the exterior material is PVC or Aluminum
        ' Capped Outside. The Aluminum answer is read only when the PVC test failed.
        bConditionResult = bIsQV32Answer_PVC = True
        If bConditionResult = False Then
            bIsQ32Visible = IsVisible(winProps.Q32_Frame_ExteriorFrameMaterial)
            If bIsQ32Visible Then
                If winProps.QV32_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside" Then
                    bIsQV32Answer_AluminumCappedOutside = True
                Else
                    bIsQV32Answer_AluminumCappedOutside = False
                End If
            Else
                bIsQV32Answer_AluminumCappedOutside = False
            End If
            bConditionResult = bIsQV32Answer_AluminumCappedOutside = True
        End If

        If bConditionResult = True Then
            dModContextValue = 0
            dModContextValue += 999998
            dModValue = dModContextValue
            ' The PVC and Aluminum lookups below set "Exterior Capping" again for the same
            ' answers, after this call.
            winPMC.SetPriceModValue("Exterior Capping", dModValue)
            Call AddPricingHistory("Exterior Capping", dModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 62576, dModContextValue, False)
        End If

        ' This is the same test as the first interior capping block. When it passes, the
        ' width-keyed lookup from the Interior Capping Wood book is the second value set for
        ' "Interior Capping" in this run.
        bIsQ15Visible = IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)
        Dim bIsQV15Answer_PVCCappedInside_X3 As Boolean
        If bIsQ15Visible Then
            If winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" Then
                bIsQV15Answer_PVCCappedInside_X3 = True
            Else
                bIsQV15Answer_PVCCappedInside_X3 = False
            End If
        Else
            bIsQV15Answer_PVCCappedInside_X3 = False
        End If
        bConditionResult = bIsQV15Answer_PVCCappedInside_X3 = True
        If bConditionResult = True Then
            dModContextValue = winPMC.ContainingUnit.Width
            'Grab value from 'Transom Rect Interior Capping Wood' PriceBook
            Dim retMethodCode As Data.PricingReturnCodes = Nothing
            dModValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Interior Capping Wood", "0", dModContextValue, 0, retMethodCode, m_iPriceBookID)
            dModContextValue = dModValue
            winPMC.SetPriceModValue("Interior Capping", dModValue)
            Call AddPricingHistory("Interior Capping", dModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 62556, dModContextValue, False)
        End If

        ' A PVC exterior material is priced from the Exterior Capping PVC book, keyed on width,
        ' after the fixed-value block above has run.
        bIsQ32Visible = IsVisible(winProps.Q32_Frame_ExteriorFrameMaterial)
        Dim bIsQV32Answer_PVC_X2 As Boolean
        If bIsQ32Visible Then
            If winProps.QV32_Frame_ExteriorFrameMaterialAnswer = "PVC" Then
                bIsQV32Answer_PVC_X2 = True
            Else
                bIsQV32Answer_PVC_X2 = False
            End If
        Else
            bIsQV32Answer_PVC_X2 = False
        End If

        bConditionResult = bIsQV32Answer_PVC_X2 = True
        If bConditionResult = True Then
            dModContextValue = winPMC.ContainingUnit.Width
            'Grab value from 'Transom Rect Exterior Capping PVC' PriceBook
            Dim retMethodCode As Data.PricingReturnCodes = Nothing
            dModValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Exterior Capping PVC", "0", dModContextValue, 0, retMethodCode, m_iPriceBookID)
            dModContextValue = dModValue
            winPMC.SetPriceModValue("Exterior Capping", dModValue)
            Call AddPricingHistory("Exterior Capping", dModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 62572, dModContextValue, False)
        End If

        ' Aluminum Capped Outside is priced from the aluminum book. A visible question holds one
        ' answer, and the PVC and aluminum tests compare it with different literals, so at most
        ' one of these two lookups runs.
        bIsQ32Visible = IsVisible(winProps.Q32_Frame_ExteriorFrameMaterial)
        Dim bIsQV32Answer_AluminumCappedOutside_X2 As Boolean
        If bIsQ32Visible Then
            If winProps.QV32_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside" Then
                bIsQV32Answer_AluminumCappedOutside_X2 = True
            Else
                bIsQV32Answer_AluminumCappedOutside_X2 = False
            End If
        Else
            bIsQV32Answer_AluminumCappedOutside_X2 = False
        End If

        bConditionResult = bIsQV32Answer_AluminumCappedOutside_X2 = True
        If bConditionResult = True Then
            dModContextValue = winPMC.ContainingUnit.Width
            'Grab value from 'Transom Rect Exterior Capping Aluminum' PriceBook
            Dim retMethodCode As Data.PricingReturnCodes = Nothing
            ' Like every lookup here, a failed or missing price-book row yields whatever
            ' LookupPricingDim returns. That value is stored and logged unchecked, because the
            ' return code variable is not examined afterwards.
            dModValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Exterior Capping Aluminum", "0", dModContextValue, 0, retMethodCode, m_iPriceBookID)
            dModContextValue = dModValue
            winPMC.SetPriceModValue("Exterior Capping", dModValue)
            Call AddPricingHistory("Exterior Capping", dModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 62573, dModContextValue, False)
        End If
    End Sub
End Class
