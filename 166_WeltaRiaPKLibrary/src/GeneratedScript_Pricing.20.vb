' Applies one price book's step-12 rule set to a group of windows or doors. It writes price
' modifiers into three places: each window's own container in m_lUnitPriceMods, that container's
' glass sub-unit containers in lSubUnits(1), and the shared container m_CommonPriceMods. The
' single method runs several passes over the windows. Each pass finds the window set holding the
' current window, tests product types, answer strings and question visibility, and then either
' writes a value directly or calls a per-rule helper. Between passes, order-level rules test only
' the first window's answers. Each value this method writes directly is also logged through
' AddPricingHistory.
Imports WeltaRia
Imports ZALDETIA.BasicCompiler
Imports System.Collections.Generic
Imports ZALDETIA.DataServices
Imports ZALDETIA.DataServices.ViewModels

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing


    ''' <summary>
    ''' Rules run strictly in source order, and later rules read or overwrite what earlier ones
    ''' left, so moving a block changes prices. An '=' rule replaces the value, a '+' rule adds to
    ''' it and an 'x' rule multiplies it. lWinInfos, lGaInfos and lGlassInfos are indexed in
    ''' parallel with m_Common.Windows and m_lUnitPriceMods, and lWsInfos with
    ''' m_lWindowsetPriceMods. At least one window is required, because the order-level blocks read
    ''' index 0 of lWinInfos, lGaInfos and lWsInfos without checking; an empty array there raises
    ''' IndexOutOfRangeException.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB1_S12(ByVal wrapProps As WrapInfo_PB1, ByVal lWsInfos() As WindowSetInfo_PB1, ByVal lWinInfos() As WindowInfo_PB1, ByVal lGaInfos() As GrilleAppInfo_PB1, ByVal lGlassInfos As GlassInfo_PB1()()) '(S12)
        ' Operand recorded in the pricing history: the constant or custom value a rule applies,
        ' before it is combined with the value already stored.
        Dim fVal As Single
        ' Result a rule actually stores. For '=' rules it equals fVal; for '+' and 'x' rules it is
        ' fVal combined with the container's current value.
        Dim fOutput As Single
        Dim wsInfo As WindowSetInfo_PB1
        Dim wrapPriceModList As PriceModContainer
        Dim wrapPriceModContainer As PriceModContainer
        ' Running result of a rule's condition chain. Each following If refines it only while it
        ' is still True, which gives AND. A block opened by "If Not performTests" or "If
        ' performTests = False" tries an alternative, which gives OR.
        Dim performTests As Boolean
        Dim wrapSubUnitPriceModList As PriceModContainer
        Dim winInfo As WindowInfo_PB1
        Dim gaInfo As GrilleAppInfo_PB1
        ' Starts empty. After that it is only assigned by the window-set lookups and the index-0
        ' resets between passes. So when no set contains a window, it keeps the set found for an
        ' earlier window or the index-0 set.
        wsInfo = Nothing
        ' First per-window pass: lite pricing, door and sidelite glass rules, and sophistication
        ' options. Every direct write here goes to the window's own container, and history entries
        ' carry window index i.
        For i As Int32 = 0 To m_Common.Windows.Count - 1
            wrapSubUnitPriceModList = m_lUnitPriceMods(i)
            winInfo = lWinInfos(i)
            gaInfo = lGaInfos(i)
            ' Scans the window sets in order and stops at the first whose Windows list contains
            ' this window, so a window listed in two sets gets the earlier one. The bound comes
            ' from m_lWindowsetPriceMods, so lWsInfos must have at least that many entries.
            For i1 As Int32 = 0 To m_lWindowsetPriceMods.Count - 1
                If lWsInfos(i1).windowSet.Windows.Contains(winInfo.oWindow) Then
                    wsInfo = lWsInfos(i1)
                    Exit For
                End If
            Next
            ' Rule 34698: product type 39 built box-to-box with a loose sidelite gets a flat
            ' Modular Sidelite charge of 48, replacing any earlier value; fVal and fOutput are
            ' both 48 in the history.
            performTests = winInfo.iPType = 39 AndAlso winInfo.QV120_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular"
            If performTests Then
                performTests = winInfo.QV153_UnitType_AssembledSideliteAnswer = "Loose Sidelite"
            End If
            If performTests Then '(Script:S12-R34698)
                fOutput = 0
                fOutput = fOutput + 48
                fVal = fOutput
                wrapSubUnitPriceModList.SetPriceModValue("Modular Sidelite", fOutput)
                AddPricingHistory("Modular Sidelite", fOutput, i, -1, CType(-1, SubUnitTypes), -1, "=", 34698, fVal, False)
            End If
            ' Product type 1 alone triggers two helpers back to back. They receive the same
            ' container and index, so the second sees whatever the first wrote.
            performTests = winInfo.iPType = 1
            If performTests Then '(Script:S12-R56951)
                GeneratePriceMods_PB1_R56951(wrapProps, wsInfo, winInfo, gaInfo, wrapSubUnitPriceModList, i)
                GeneratePriceMods_PB1_R56952(wrapProps, wsInfo, winInfo, gaInfo, wrapSubUnitPriceModList, i) '(Script:S12-R56952)
            End If
            ' The transom frame material picks one of two exclusive helpers, Wood here and Welded
            ' PVC below; any other answer calls neither.
            performTests = winInfo.iPType = 1
            If performTests Then
                performTests = winInfo.QV154_Frame_TransomFrameMaterialAnswer = "Wood"
            End If
            If performTests Then '(Script:S12-R56956)
                GeneratePriceMods_PB1_R56956(wrapProps, wsInfo, winInfo, gaInfo, wrapSubUnitPriceModList, i)
            End If
            performTests = winInfo.iPType = 1
            If performTests Then
                performTests = winInfo.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC"
            End If
            If performTests Then '(Script:S12-R57030)
                GeneratePriceMods_PB1_R57030(wrapProps, wsInfo, winInfo, gaInfo, wrapSubUnitPriceModList, i)
            End If
            ' Helper 56990 runs for product type 1 with Standard Complete Line door glass. Helper
            ' 57026 below needs only product type 1.
            performTests = winInfo.iPType = 1
            If performTests Then
                performTests = winInfo.QV49_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line"
            End If
            If performTests Then '(Script:S12-R56990)
                GeneratePriceMods_PB1_R56990(wrapProps, wsInfo, winInfo, gaInfo, wrapSubUnitPriceModList, i)
            End If
            performTests = winInfo.iPType = 1
            If performTests Then '(Script:S12-R57026)
                GeneratePriceMods_PB1_R57026(wrapProps, wsInfo, winInfo, gaInfo, wrapSubUnitPriceModList, i)
            End If
            ' Sub-unit list 1 of the window's container is paired by position with lGlassInfos(i),
            ' so lGlassInfos(i)(i1) must describe lSubUnits(1)(i1). A glass entry of product type
            ' 1 passes its own container, glass info and index i1 to helper 57027, along with the
            ' window-level context.
            For i1 As Int32 = 0 To wrapSubUnitPriceModList.lSubUnits(1).Count - 1
                wrapPriceModContainer = wrapSubUnitPriceModList.lSubUnits(1)(i1)
                Dim glsInfo As GlassInfo_PB1 = lGlassInfos(i)(i1)
                performTests = glsInfo.iPType = 1
                If performTests Then '(Script:S12-R57027)
                    GeneratePriceMods_PB1_R57027(wrapProps, wsInfo, winInfo, gaInfo, wrapSubUnitPriceModList, i, wrapPriceModContainer, glsInfo, i1)
                End If
            Next
            ' Rule 54521 has two alternatives. The door branch needs a non-39 product type,
            ' Standard Complete Line glass, none of the excluded glazing method, types or size,
            ' and both custom conditions true. If any part fails, the sidelite branch below
            ' retries with product type 39 and the sidelite questions.
            performTests = winInfo.iPType <> 39
            If performTests Then
                performTests = winInfo.QV49_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line"
            End If
            If performTests Then
                performTests = winInfo.QV51_DoorPanel_StandardGlazingMethodAnswer <> "Triple Sealed Unit"
            End If
            If performTests Then
                performTests = winInfo.QV52_DoorPanel_StandardGlazingTypeAnswer <> "Custom Door Glass"
            End If
            If performTests Then
                performTests = winInfo.QV52_DoorPanel_StandardGlazingTypeAnswer <> "Esquire Glass"
            End If
            If performTests Then
                performTests = winInfo.QV53_DoorPanel_GlassSizeAnswer <> "8 3/4 x 65 Extended Arch"
            End If
            If performTests Then
                ' Custom conditions are cached on winInfo. While the CFNotSet flag is True, the
                ' condition is computed once through CustomCondition, stored in the CF field and
                ' the flag cleared. Every later rule that reaches the same condition reads the
                ' stored answer for as long as this winInfo object lives.
                If Not winInfo.CFNotSet_AllQAnsweredQG_DoorPanel Then
                    performTests = winInfo.CF_AllQAnsweredQG_DoorPanel
                Else
                    winInfo.CF_AllQAnsweredQG_DoorPanel = CustomCondition("AllQAnsweredQG_DoorPanel", New CustomPricingConditionParam(wrapSubUnitPriceModList, m_iPriceBookID))
                    winInfo.CFNotSet_AllQAnsweredQG_DoorPanel = False
                    performTests = winInfo.CF_AllQAnsweredQG_DoorPanel
                End If
            End If
            If performTests Then
                ' When this chain is the first to reach IsPModNotDefined_LitePrice, the stored
                ' answer reflects the window's Lite Price at this point. The multiplier rules
                ' further down reuse it without asking again, even after the Lite Price
                ' assignments between here and there.
                If Not winInfo.CFNotSet_IsPModNotDefined_LitePrice Then
                    performTests = winInfo.CF_IsPModNotDefined_LitePrice
                Else
                    winInfo.CF_IsPModNotDefined_LitePrice = CustomCondition("IsPModNotDefined_LitePrice", New CustomPricingConditionParam(wrapSubUnitPriceModList, m_iPriceBookID))
                    winInfo.CFNotSet_IsPModNotDefined_LitePrice = False
                    performTests = winInfo.CF_IsPModNotDefined_LitePrice
                End If
            End If
            ' Sidelite alternative. It is evaluated only when the door branch failed, and it
            ' shares the IsPModNotDefined_LitePrice cache with it.
            If Not performTests Then
                performTests = winInfo.iPType = 39
                If performTests Then
                    performTests = winInfo.QV50_SidelitePanel_SideliteGlassFamilyAnswer = "Standard Complete Line"
                End If
                If performTests Then
                    performTests = winInfo.QV58_SidelitePanel_SideliteStandardGlazingMethodAnswer <> "Triple Sealed Unit"
                End If
                If performTests Then
                    performTests = winInfo.QV55_SidelitePanel_SideliteStandardGlazingTypeAnswer <> "Custom Sidelite Glass "
                End If
                If performTests Then
                    performTests = winInfo.QV56_SidelitePanel_SideliteGlassSizeAnswer <> "8 3/4 x 65 Extended Arch"
                End If
                If performTests Then
                    If Not winInfo.CFNotSet_AllQAnsweredQG_SidelitePanel Then
                        performTests = winInfo.CF_AllQAnsweredQG_SidelitePanel
                    Else
                        ' Sidelite questions have their own AllQAnswered cache, separate from the
                        ' door-panel one, so answering one group says nothing about the other.
                        winInfo.CF_AllQAnsweredQG_SidelitePanel = CustomCondition("AllQAnsweredQG_SidelitePanel", New CustomPricingConditionParam(wrapSubUnitPriceModList, m_iPriceBookID))
                        winInfo.CFNotSet_AllQAnsweredQG_SidelitePanel = False
                        performTests = winInfo.CF_AllQAnsweredQG_SidelitePanel
                    End If
                End If
                If performTests Then
                    If Not winInfo.CFNotSet_IsPModNotDefined_LitePrice Then
                        performTests = winInfo.CF_IsPModNotDefined_LitePrice
                    Else
                        winInfo.CF_IsPModNotDefined_LitePrice = CustomCondition("IsPModNotDefined_LitePrice", New CustomPricingConditionParam(wrapSubUnitPriceModList, m_iPriceBookID))
                        winInfo.CFNotSet_IsPModNotDefined_LitePrice = False
                        performTests = winInfo.CF_IsPModNotDefined_LitePrice
                    End If
                End If
            End If
            If performTests Then '(Script:S12-R54521)
                ' Lite Price comes from the custom value GetCoverPricing, evaluated against this
                ' window's container. Nothing is combined, so the history logs the same number as
                ' both result and operand.
                fVal = CustomValue("GetCoverPricing", New CustomPricingValueParam(wrapSubUnitPriceModList, m_iPriceBookID))
                fOutput = fVal
                wrapSubUnitPriceModList.SetPriceModValue("Lite Price", fVal)
                AddPricingHistory("Lite Price", fVal, i, -1, CType(-1, SubUnitTypes), -1, "=", 54521, fOutput, False)
            End If
            ' Rule 43459 zeroes Lite Price for clear, non-triple-sealed door glass. Because it
            ' runs after rule 54521, it replaces the cover price set just above when both match.
            performTests = winInfo.iPType = 1
            If performTests Then
                performTests = winInfo.QV51_DoorPanel_StandardGlazingMethodAnswer <> "Triple Sealed Unit"
            End If
            If performTests Then
                performTests = winInfo.QV52_DoorPanel_StandardGlazingTypeAnswer = "Clear"
            End If
            If performTests Then
                performTests = winInfo.QV54_DoorPanel_EnergeticGlassAnswer = "Clear"
            End If
            If performTests Then '(Script:S12-R43459)
                fOutput = 0
                fVal = fOutput
                wrapSubUnitPriceModList.SetPriceModValue("Lite Price", fOutput)
                AddPricingHistory("Lite Price", fOutput, i, -1, CType(-1, SubUnitTypes), -1, "=", 43459, fVal, False)
            End If
            ' Rule 55165 applies to a direct-set sidelite whose option is answered but is not
            ' Steel Sidelite, PVC Direct Set or Full Lite, with clear standard glazing and clear
            ' energetic glass. Such a sidelite gets Lite Price 0.
            performTests = winInfo.QV11_UnitType_DirectSetSideliteOptionsAnswer <> "Unanswered"
            If performTests Then
                performTests = winInfo.QV11_UnitType_DirectSetSideliteOptionsAnswer <> "Steel Sidelite"
            End If
            If performTests Then
                performTests = winInfo.QV11_UnitType_DirectSetSideliteOptionsAnswer <> "PVC Direct Set"
            End If
            If performTests Then
                performTests = winInfo.QV11_UnitType_DirectSetSideliteOptionsAnswer <> "Full Lite"
            End If
            If performTests Then
                performTests = winInfo.QV9_UnitType_OperationVentingAnswer = "Direct Set Sidelite"
            End If
            If performTests Then
                performTests = winInfo.QV50_SidelitePanel_SideliteGlassFamilyAnswer = "Standard Complete Line"
            End If
            If performTests Then
                performTests = winInfo.QV55_SidelitePanel_SideliteStandardGlazingTypeAnswer = "Clear"
            End If
            If performTests Then
                performTests = winInfo.QV57_SidelitePanel_SideliteEnergeticGlassAnswer = "Clear"
            End If
            If performTests Then '(Script:S12-R55165)
                fOutput = 0
                fVal = fOutput
                wrapSubUnitPriceModList.SetPriceModValue("Lite Price", fOutput)
                AddPricingHistory("Lite Price", fOutput, i, -1, CType(-1, SubUnitTypes), -1, "=", 55165, fVal, False)
            End If
            ' Rule 55106 combines a door product type with the sidelite glazing-method answer.
            ' When both match, it writes 999998 to Lite Price, replacing the values set above;
            ' later rules in this pass can still add to it or multiply it.
            performTests = winInfo.iPType = 1
            If performTests Then
                performTests = winInfo.QV54_DoorPanel_EnergeticGlassAnswer = "Clear"
            End If
            If performTests Then
                performTests = winInfo.QV58_SidelitePanel_SideliteStandardGlazingMethodAnswer = "Triple Sealed Unit"
            End If
            If performTests Then '(Script:S12-R55106)
                fOutput = 0
                fOutput = fOutput + 999998
                fVal = fOutput
                wrapSubUnitPriceModList.SetPriceModValue("Lite Price", fOutput)
                AddPricingHistory("Lite Price", fOutput, i, -1, CType(-1, SubUnitTypes), -1, "=", 55106, fVal, False)
            End If
            ' Rule 55899 adds rather than assigns. fVal is 93, and fOutput becomes 93 plus the
            ' current Lite Price, e.g. 120 + 93 = 213. The history records operator '+' with
            ' operand 93.
            performTests = winInfo.iPType = 1
            If performTests Then
                performTests = winInfo.QV49_DoorPanel_DoorGlassFamilyAnswer = "Novatech Complete Line Glass"
            End If
            If performTests Then
                performTests = winInfo.QV155_DoorPanel_CamingOptionsAnswer = "Patina"
            End If
            If performTests Then '(Script:S12-R55899)
                fOutput = 0
                fOutput = fOutput + 93
                fVal = fOutput
                fOutput = fOutput + wrapSubUnitPriceModList.GetPriceModValue("Lite Price")
                wrapSubUnitPriceModList.SetPriceModValue("Lite Price", fOutput)
                AddPricingHistory("Lite Price", fOutput, i, -1, CType(-1, SubUnitTypes), -1, "+", 55899, fVal, False)
            End If
            ' Rules 55071, 55081 and 55091 scale Lite Price by 2, 3 and 4 for product types 36, 37
            ' and 38, so a Lite Price of 150 becomes 300, 450 or 600. The product types are
            ' exclusive, so at most one of them applies to a window.
            performTests = winInfo.iPType = 36
            If performTests Then
                performTests = winInfo.QV49_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line"
            End If
            If performTests Then
                performTests = winInfo.QV52_DoorPanel_StandardGlazingTypeAnswer <> "Custom Door Glass"
            End If
            If performTests Then
                performTests = winInfo.QV52_DoorPanel_StandardGlazingTypeAnswer <> "Esquire Glass"
            End If
            If performTests Then
                ' Here IsPModNotDefined_LitePrice is checked before AllQAnsweredQG_DoorPanel, the
                ' reverse of the chain above. Both come from the per-window cache, so the order
                ' only decides which one is computed first when neither is cached; a False first
                ' answer skips the second.
                If Not winInfo.CFNotSet_IsPModNotDefined_LitePrice Then
                    performTests = winInfo.CF_IsPModNotDefined_LitePrice
                Else
                    winInfo.CF_IsPModNotDefined_LitePrice = CustomCondition("IsPModNotDefined_LitePrice", New CustomPricingConditionParam(wrapSubUnitPriceModList, m_iPriceBookID))
                    winInfo.CFNotSet_IsPModNotDefined_LitePrice = False
                    performTests = winInfo.CF_IsPModNotDefined_LitePrice
                End If
            End If
            If performTests Then
                If Not winInfo.CFNotSet_AllQAnsweredQG_DoorPanel Then
                    performTests = winInfo.CF_AllQAnsweredQG_DoorPanel
                Else
                    winInfo.CF_AllQAnsweredQG_DoorPanel = CustomCondition("AllQAnsweredQG_DoorPanel", New CustomPricingConditionParam(wrapSubUnitPriceModList, m_iPriceBookID))
                    winInfo.CFNotSet_AllQAnsweredQG_DoorPanel = False
                    performTests = winInfo.CF_AllQAnsweredQG_DoorPanel
                End If
            End If
            If performTests Then '(Script:S12-R55071)
                fOutput = 0
                fOutput = fOutput + 2
                fVal = fOutput
                ' Multiplies whatever Lite Price is stored; a stored 0, as from rules 43459 or
                ' 55165, stays 0.
                fOutput = fOutput * wrapSubUnitPriceModList.GetPriceModValue("Lite Price")
                wrapSubUnitPriceModList.SetPriceModValue("Lite Price", fOutput)
                AddPricingHistory("Lite Price", fOutput, i, -1, CType(-1, SubUnitTypes), -1, "x", 55071, fVal, False)
            End If
            performTests = winInfo.iPType = 37
            If performTests Then
                performTests = winInfo.QV49_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line"
            End If
            If performTests Then
                performTests = winInfo.QV52_DoorPanel_StandardGlazingTypeAnswer <> "Custom Door Glass"
            End If
            If performTests Then
                performTests = winInfo.QV52_DoorPanel_StandardGlazingTypeAnswer <> "Esquire Glass"
            End If
            If performTests Then
                If Not winInfo.CFNotSet_IsPModNotDefined_LitePrice Then
                    performTests = winInfo.CF_IsPModNotDefined_LitePrice
                Else
                    winInfo.CF_IsPModNotDefined_LitePrice = CustomCondition("IsPModNotDefined_LitePrice", New CustomPricingConditionParam(wrapSubUnitPriceModList, m_iPriceBookID))
                    winInfo.CFNotSet_IsPModNotDefined_LitePrice = False
                    performTests = winInfo.CF_IsPModNotDefined_LitePrice
                End If
            End If
            If performTests Then
                If Not winInfo.CFNotSet_AllQAnsweredQG_DoorPanel Then
                    performTests = winInfo.CF_AllQAnsweredQG_DoorPanel
                Else
                    winInfo.CF_AllQAnsweredQG_DoorPanel = CustomCondition("AllQAnsweredQG_DoorPanel", New CustomPricingConditionParam(wrapSubUnitPriceModList, m_iPriceBookID))
                    winInfo.CFNotSet_AllQAnsweredQG_DoorPanel = False
                    performTests = winInfo.CF_AllQAnsweredQG_DoorPanel
                End If
            End If
            If performTests Then '(Script:S12-R55081)
                fOutput = 0
                fOutput = fOutput + 3
                fVal = fOutput
                fOutput = fOutput * wrapSubUnitPriceModList.GetPriceModValue("Lite Price")
                wrapSubUnitPriceModList.SetPriceModValue("Lite Price", fOutput)
                AddPricingHistory("Lite Price", fOutput, i, -1, CType(-1, SubUnitTypes), -1, "x", 55081, fVal, False)
            End If
            performTests = winInfo.iPType = 38
            If performTests Then
                performTests = winInfo.QV49_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line"
            End If
            If performTests Then
                performTests = winInfo.QV52_DoorPanel_StandardGlazingTypeAnswer <> "Custom Door Glass"
            End If
            If performTests Then
                performTests = winInfo.QV52_DoorPanel_StandardGlazingTypeAnswer <> "Esquire Glass"
            End If
            If performTests Then
                If Not winInfo.CFNotSet_IsPModNotDefined_LitePrice Then
                    performTests = winInfo.CF_IsPModNotDefined_LitePrice
                Else
                    winInfo.CF_IsPModNotDefined_LitePrice = CustomCondition("IsPModNotDefined_LitePrice", New CustomPricingConditionParam(wrapSubUnitPriceModList, m_iPriceBookID))
                    winInfo.CFNotSet_IsPModNotDefined_LitePrice = False
                    performTests = winInfo.CF_IsPModNotDefined_LitePrice
                End If
            End If
            If performTests Then
                If Not winInfo.CFNotSet_AllQAnsweredQG_DoorPanel Then
                    performTests = winInfo.CF_AllQAnsweredQG_DoorPanel
                Else
                    winInfo.CF_AllQAnsweredQG_DoorPanel = CustomCondition("AllQAnsweredQG_DoorPanel", New CustomPricingConditionParam(wrapSubUnitPriceModList, m_iPriceBookID))
                    winInfo.CFNotSet_AllQAnsweredQG_DoorPanel = False
                    performTests = winInfo.CF_AllQAnsweredQG_DoorPanel
                End If
            End If
            If performTests Then '(Script:S12-R55091)
                fOutput = 0
                fOutput = fOutput + 4
                fVal = fOutput
                fOutput = fOutput * wrapSubUnitPriceModList.GetPriceModValue("Lite Price")
                wrapSubUnitPriceModList.SetPriceModValue("Lite Price", fOutput)
                AddPricingHistory("Lite Price", fOutput, i, -1, CType(-1, SubUnitTypes), -1, "x", 55091, fVal, False)
            End If
            ' Sophistication options are checked per window here and per order below, with
            ' separate caches. This one lives on winInfo and is evaluated against the window's
            ' container, and the visible "Complete Unit" answer must hold first.
            performTests = winInfo.QV156_UnitType_UnitTypeAnswer = "Complete Unit"
            If performTests Then
                performTests = IsVisible(winInfo.Q156_UnitType_UnitType)
            End If
            If performTests Then
                If Not winInfo.CFNotSet_Has3SophisticaOptions Then
                    performTests = winInfo.CF_Has3SophisticaOptions
                Else
                    winInfo.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New CustomPricingConditionParam(wrapSubUnitPriceModList, m_iPriceBookID))
                    winInfo.CFNotSet_Has3SophisticaOptions = False
                    performTests = winInfo.CF_Has3SophisticaOptions
                End If
            End If
            If performTests Then
                GeneratePriceMods_PB1_R56371(wrapProps, wsInfo, winInfo, gaInfo, wrapSubUnitPriceModList, i)
            End If
        Next
        ' Order-level step: only the first window's answers are tested. The set, grille and window
        ' references are reset to index 0 so that the helper receives matching context.
        winInfo = lWinInfos(0)
        gaInfo = lGaInfos(0)
        wsInfo = lWsInfos(0)
        performTests = winInfo.QV156_UnitType_UnitTypeAnswer = "Complete Unit"
        If performTests Then
            performTests = IsVisible(winInfo.Q156_UnitType_UnitType)
        End If
        If performTests Then
            ' The order-level cache lives on wrapProps and is computed against m_CommonPriceMods,
            ' so its answer can differ from the per-window answers above.
            If Not wrapProps.CFNotSet_Has3SophisticaOptions Then
                performTests = wrapProps.CF_Has3SophisticaOptions
            Else
                wrapProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New CustomPricingConditionParam(m_CommonPriceMods, m_iPriceBookID))
                wrapProps.CFNotSet_Has3SophisticaOptions = False
                performTests = wrapProps.CF_Has3SophisticaOptions
            End If
        End If
        If performTests Then
            GeneratePriceMods_PB1_R56370(wrapProps, wsInfo, winInfo, gaInfo)
        End If
        ' Second pass: series-20 windows get helper 66443 on their own container. The matching
        ' order-level zeroing follows after the loop.
        For i As Int32 = 0 To m_Common.Windows.Count - 1
            wrapPriceModList = m_lUnitPriceMods(i)
            winInfo = lWinInfos(i)
            gaInfo = lGaInfos(i)
            For i1 As Int32 = 0 To m_lWindowsetPriceMods.Count - 1
                If lWsInfos(i1).windowSet.Windows.Contains(winInfo.oWindow) Then
                    wsInfo = lWsInfos(i1)
                    Exit For
                End If
            Next
            performTests = winInfo.iSeriesID = 20
            If performTests Then '(Script:S12-R66443)
                GeneratePriceMods_PB1_R66443(wrapProps, wsInfo, winInfo, gaInfo, wrapPriceModList, i)
            End If
        Next
        winInfo = lWinInfos(0)
        gaInfo = lGaInfos(0)
        wsInfo = lWsInfos(0)
        ' Series 20, tested on the first window only, zeroes three order-wide charges. Rule 66448
        ' also fires for product type 83 through the Not performTests alternative.
        performTests = winInfo.iSeriesID = 20
        If performTests Then '(Script:S12-R66527)
            fOutput = 0
            fVal = fOutput
            m_CommonPriceMods.SetPriceModValue("Custom Height Astragal Or Post", fOutput)
            AddPricingHistory("Custom Height Astragal Or Post", fOutput, -1, -1, CType(-1, SubUnitTypes), -1, "=", 66527, fVal, False)
        End If
        performTests = winInfo.iSeriesID = 20
        If Not performTests Then
            performTests = winInfo.iPType = 83
        End If
        If performTests Then '(Script:S12-R66448)
            fOutput = 0
            fVal = fOutput
            m_CommonPriceMods.SetPriceModValue("Prep for Door Closer or Panic Bar", fOutput)
            AddPricingHistory("Prep for Door Closer or Panic Bar", fOutput, -1, -1, CType(-1, SubUnitTypes), -1, "=", 66448, fVal, False)
        End If
        performTests = winInfo.iSeriesID = 20
        If performTests Then '(Script:S12-R66451)
            fOutput = 0
            fVal = fOutput
            m_CommonPriceMods.SetPriceModValue("Paint - Brickmould", fOutput)
            AddPricingHistory("Paint - Brickmould", fOutput, -1, -1, CType(-1, SubUnitTypes), -1, "=", 66451, fVal, False)
        End If
        ' Third pass: custom brickmould surcharge and the grille override, written per window and
        ' per glass sub-unit.
        For i As Int32 = 0 To m_Common.Windows.Count - 1
            wrapPriceModList = m_lUnitPriceMods(i)
            winInfo = lWinInfos(i)
            gaInfo = lGaInfos(i)
            For i1 As Int32 = 0 To m_lWindowsetPriceMods.Count - 1
                If lWsInfos(i1).windowSet.Windows.Contains(winInfo.oWindow) Then
                    wsInfo = lWsInfos(i1)
                    Exit For
                End If
            Next
            ' The brickmould rule excludes product types 39 and 1, then needs an installed
            ' brickmould with a custom size. Each answer is paired with IsVisible on its question,
            ' so an answer left on a hidden question adds no charge.
            performTests = winInfo.iPType <> 39
            If performTests Then
                performTests = winInfo.iPType <> 1
            End If
            If performTests Then
                performTests = winInfo.QV157_Frame_BrickmouldInstallationAnswer = "Installed Brickmould"
            End If
            If performTests Then
                performTests = IsVisible(winInfo.Q157_Frame_BrickmouldInstallation)
            End If
            If performTests Then
                performTests = winInfo.QV158_Frame_BrickmouldSizeAnswer = "Custom Brickmould Size"
            End If
            If performTests Then
                performTests = IsVisible(winInfo.Q158_Frame_BrickmouldSize)
            End If
            If performTests Then '(Script:S12-R59274)
                fOutput = 0
                fOutput = fOutput + 55
                fVal = fOutput
                ' Flat Custom Brickmould Size charge of 55 on the window's own container.
                wrapPriceModList.SetPriceModValue("Custom Brickmould Size", fOutput)
                AddPricingHistory("Custom Brickmould Size", fOutput, i, -1, CType(-1, SubUnitTypes), -1, "=", 59274, fVal, False)
            End If
            For i1 As Int32 = 0 To wrapPriceModList.lSubUnits(1).Count - 1
                wrapPriceModContainer = wrapPriceModList.lSubUnits(1)(i1)
                Dim glsInfo As GlassInfo_PB1 = lGlassInfos(i)(i1)
                ' The test reads gaInfo, which belongs to the window rather than the glass entry.
                ' So either every glass sub-unit of the window gets Grille Price 999998 or none
                ' does, and the final 3.8 factor later scales that value too.
                performTests = gaInfo.iGAI = 8
                If performTests Then '(Script:S12-R59296)
                    fOutput = 0
                    fOutput = fOutput + 999998
                    fVal = fOutput
                    wrapPriceModContainer.SetPriceModValue("Grille Price", fOutput)
                    ' Sub-unit index i1 and type 1 locate the glass sub-unit in the history,
                    ' matching lSubUnits(1).
                    AddPricingHistory("Grille Price", fOutput, i, i1, CType(1, SubUnitTypes), -1, "=", 59296, fVal, False)
                End If
            Next
        Next
        winInfo = lWinInfos(0)
        gaInfo = lGaInfos(0)
        wsInfo = lWsInfos(0)
        ' Rules with no condition always run. Each turns a count of unique colours into an
        ' order-wide charge, e.g. 2 colour matches × 350 = 700, 3 reproduction colours × 95 = 285,
        ' and 2 paint colours × 75 = 150.
        performTests = True
        If performTests Then '(Script:S12-R8979)
            ' fVal is assigned after the multiplication, so the history logs the finished charge
            ' as both result and operand, not the per-colour rate.
            fOutput = CustomValue("NoofUniqueColorMatch", New CustomPricingValueParam(m_CommonPriceMods, m_iPriceBookID))
            fOutput = fOutput * 350
            fVal = fOutput
            m_CommonPriceMods.SetPriceModValue("Paint - Color Match", fOutput)
            AddPricingHistory("Paint - Color Match", fOutput, -1, -1, CType(-1, SubUnitTypes), -1, "=", 8979, fVal, False)
        End If
        performTests = True
        If performTests Then '(Script:S12-R9098)
            fOutput = CustomValue("NoofUniqueReproductionColors", New CustomPricingValueParam(m_CommonPriceMods, m_iPriceBookID))
            fOutput = fOutput * 95
            fVal = fOutput
            m_CommonPriceMods.SetPriceModValue("Reproduction of Color Charge", fOutput)
            AddPricingHistory("Reproduction of Color Charge", fOutput, -1, -1, CType(-1, SubUnitTypes), -1, "=", 9098, fVal, False)
        End If
        performTests = True
        If performTests Then '(Script:S12-R15341)
            fOutput = CustomValue("NoofUniquePaintColors", New CustomPricingValueParam(m_CommonPriceMods, m_iPriceBookID))
            fOutput = fOutput * 75
            fVal = fOutput
            m_CommonPriceMods.SetPriceModValue("Multicolor Door Charge", fOutput)
            AddPricingHistory("Multicolor Door Charge", fOutput, -1, -1, CType(-1, SubUnitTypes), -1, "=", 15341, fVal, False)
        End If
        ' Fourth pass: triple-sealed lite override, thermal break colour and anti-warp
        ' reinforcing.
        For i As Int32 = 0 To m_Common.Windows.Count - 1
            wrapPriceModList = m_lUnitPriceMods(i)
            winInfo = lWinInfos(i)
            gaInfo = lGaInfos(i)
            For i1 As Int32 = 0 To m_lWindowsetPriceMods.Count - 1
                If lWsInfos(i1).windowSet.Windows.Contains(winInfo.oWindow) Then
                    wsInfo = lWsInfos(i1)
                    Exit For
                End If
            Next
            ' Rule 66628 accepts either of two cases. One is a visible triple-sealed door with
            ' visible clear energetic glass. The other is a product type 39 whose direct-set
            ' option is answered and not Steel, with a triple-sealed sidelite. It writes 999998 to
            ' Lite Price, replacing every value left by the first pass.
            performTests = winInfo.iPType = 1
            If performTests Then
                performTests = winInfo.QV51_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit"
            End If
            If performTests Then
                performTests = IsVisible(winInfo.Q51_DoorPanel_StandardGlazingMethod)
            End If
            If performTests Then
                performTests = winInfo.QV54_DoorPanel_EnergeticGlassAnswer = "Clear"
            End If
            If performTests Then
                performTests = IsVisible(winInfo.Q54_DoorPanel_EnergeticGlass)
            End If
            If performTests = False Then
                performTests = winInfo.iPType = 39
                If performTests Then
                    performTests = winInfo.QV11_UnitType_DirectSetSideliteOptionsAnswer <> "Unanswered"
                End If
                If performTests Then
                    performTests = winInfo.QV11_UnitType_DirectSetSideliteOptionsAnswer <> "Steel Sidelite"
                End If
                If performTests Then
                    performTests = winInfo.QV58_SidelitePanel_SideliteStandardGlazingMethodAnswer = "Triple Sealed Unit"
                End If
            End If
            If performTests Then '(Script:S12-R66628)
                fOutput = 0
                fOutput = fOutput + 999998
                fVal = fOutput
                wrapPriceModList.SetPriceModValue("Lite Price", fOutput)
                AddPricingHistory("Lite Price", fOutput, i, -1, CType(-1, SubUnitTypes), -1, "=", 66628, fVal, False)
            End If
            ' Rule 60365 has four alternatives, all needing Black Thermal Break. They are a
            ' visible steel slab on a product type other than 39 and 1, and a steel slab on type
            ' 39 whose base type is also 39. The other two are the same two shapes with a smooth
            ' fibreglass slab and a visible texture question. Any one gives a flat 10.
            performTests = winInfo.iPType <> 39
            If performTests Then
                performTests = winInfo.iPType <> 1
            End If
            If performTests Then
                performTests = winInfo.QV78_UnitType_SlabMaterialAnswer = "Steel"
            End If
            If performTests Then
                performTests = IsVisible(winInfo.Q78_UnitType_SlabMaterial)
            End If
            If performTests Then
                performTests = winInfo.QV159_Frame_ThermalBreakColorAnswer = "Black Thermal Break"
            End If
            If performTests = False Then
                performTests = winInfo.iPType = 39
                If performTests Then
                    performTests = winInfo.iBasePType = 39
                End If
                If performTests Then
                    performTests = winInfo.QV78_UnitType_SlabMaterialAnswer = "Steel"
                End If
                If performTests Then
                    performTests = IsVisible(winInfo.Q78_UnitType_SlabMaterial)
                End If
                If performTests Then
                    performTests = winInfo.QV159_Frame_ThermalBreakColorAnswer = "Black Thermal Break"
                End If
            End If
            If performTests = False Then
                performTests = winInfo.iPType <> 1
                If performTests Then
                    performTests = winInfo.iPType <> 39
                End If
                If performTests Then
                    performTests = winInfo.QV78_UnitType_SlabMaterialAnswer = "Fiberglass"
                End If
                If performTests Then
                    performTests = IsVisible(winInfo.Q78_UnitType_SlabMaterial)
                End If
                If performTests Then
                    performTests = winInfo.QV160_UnitType_FiberglassDoorTextureAnswer = "Smooth"
                End If
                If performTests Then
                    performTests = IsVisible(winInfo.Q160_UnitType_FiberglassDoorTexture)
                End If
                If performTests Then
                    performTests = winInfo.QV159_Frame_ThermalBreakColorAnswer = "Black Thermal Break"
                End If
            End If
            If performTests = False Then
                performTests = winInfo.iPType = 39
                If performTests Then
                    performTests = winInfo.iBasePType = 39
                End If
                If performTests Then
                    performTests = winInfo.QV78_UnitType_SlabMaterialAnswer = "Fiberglass"
                End If
                If performTests Then
                    performTests = IsVisible(winInfo.Q78_UnitType_SlabMaterial)
                End If
                If performTests Then
                    performTests = winInfo.QV160_UnitType_FiberglassDoorTextureAnswer = "Smooth"
                End If
                If performTests Then
                    performTests = IsVisible(winInfo.Q160_UnitType_FiberglassDoorTexture)
                End If
                If performTests Then
                    performTests = winInfo.QV159_Frame_ThermalBreakColorAnswer = "Black Thermal Break"
                End If
            End If
            If performTests Then '(Script:S12-R60365)
                fOutput = 0
                fOutput = fOutput + 10
                fVal = fOutput
                wrapPriceModList.SetPriceModValue("Thermal Break Color", fOutput)
                AddPricingHistory("Thermal Break Color", fOutput, i, -1, CType(-1, SubUnitTypes), -1, "=", 60365, fVal, False)
            End If
            ' A visible Yes on the reinforcement bar sets Anti-Warp Reinforcing to 73. The
            ' multipliers below then scale it by product type.
            performTests = winInfo.QV161_DoorPanel_ReinforcementBarAnswer = "Yes"
            If performTests Then
                performTests = IsVisible(winInfo.Q161_DoorPanel_ReinforcementBar)
            End If
            If performTests Then '(Script:S12-R60480)
                fOutput = 0
                fOutput = fOutput + 73
                fVal = fOutput
                wrapPriceModList.SetPriceModValue("Anti-Warp Reinforcing", fOutput)
                AddPricingHistory("Anti-Warp Reinforcing", fOutput, i, -1, CType(-1, SubUnitTypes), -1, "=", 60480, fVal, False)
            End If
            ' Product types 36, 31 and 28 double the charge, 37 triples it and 38 quadruples it,
            ' e.g. 73 becomes 146, 219 or 292. The checks are exclusive, and they run whether or
            ' not rule 60480 fired, multiplying whatever value the container already holds.
            performTests = winInfo.iPType = 36
            If Not performTests Then
                performTests = winInfo.iPType = 31
            End If
            If Not performTests Then
                performTests = winInfo.iPType = 28
            End If
            If performTests Then '(Script:S12-R60481)
                fOutput = 0
                fOutput = fOutput + 2
                fVal = fOutput
                fOutput = fOutput * wrapPriceModList.GetPriceModValue("Anti-Warp Reinforcing")
                wrapPriceModList.SetPriceModValue("Anti-Warp Reinforcing", fOutput)
                AddPricingHistory("Anti-Warp Reinforcing", fOutput, i, -1, CType(-1, SubUnitTypes), -1, "x", 60481, fVal, False)
            End If
            performTests = winInfo.iPType = 37
            If performTests Then '(Script:S12-R60482)
                fOutput = 0
                fOutput = fOutput + 3
                fVal = fOutput
                fOutput = fOutput * wrapPriceModList.GetPriceModValue("Anti-Warp Reinforcing")
                wrapPriceModList.SetPriceModValue("Anti-Warp Reinforcing", fOutput)
                AddPricingHistory("Anti-Warp Reinforcing", fOutput, i, -1, CType(-1, SubUnitTypes), -1, "x", 60482, fVal, False)
            End If
            performTests = winInfo.iPType = 38
            If performTests Then '(Script:S12-R60483)
                fOutput = 0
                fOutput = fOutput + 4
                fVal = fOutput
                fOutput = fOutput * wrapPriceModList.GetPriceModValue("Anti-Warp Reinforcing")
                wrapPriceModList.SetPriceModValue("Anti-Warp Reinforcing", fOutput)
                AddPricingHistory("Anti-Warp Reinforcing", fOutput, i, -1, CType(-1, SubUnitTypes), -1, "x", 60483, fVal, False)
            End If
        Next
        ' When the first window's base product type is 1, this one test result gates four
        ' consecutive rules. They zero the brickmould, slab, interior capping and exterior capping
        ' paint charges.
        winInfo = lWinInfos(0)
        gaInfo = lGaInfos(0)
        wsInfo = lWsInfos(0)
        performTests = winInfo.iBasePType = 1
        If performTests Then '(Script:S12-R60618)
            fOutput = 0
            fVal = fOutput
            m_CommonPriceMods.SetPriceModValue("Paint - Brickmould", fOutput)
            AddPricingHistory("Paint - Brickmould", fOutput, -1, -1, CType(-1, SubUnitTypes), -1, "=", 60618, fVal, False)
        End If
        If performTests Then '(Script:S12-R60620)
            fOutput = 0
            fVal = fOutput
            m_CommonPriceMods.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep", fOutput)
            AddPricingHistory("Paint - Slab, Glass Moulding and Sweep", fOutput, -1, -1, CType(-1, SubUnitTypes), -1, "=", 60620, fVal, False)
        End If
        If performTests Then '(Script:S12-R60621)
            fOutput = 0
            fVal = fOutput
            m_CommonPriceMods.SetPriceModValue("Paint - Interior Capping", fOutput)
            AddPricingHistory("Paint - Interior Capping", fOutput, -1, -1, CType(-1, SubUnitTypes), -1, "=", 60621, fVal, False)
        End If
        If performTests Then '(Script:S12-R60619)
            fOutput = 0
            fVal = fOutput
            m_CommonPriceMods.SetPriceModValue("Paint - Exterior Capping", fOutput)
            AddPricingHistory("Paint - Exterior Capping", fOutput, -1, -1, CType(-1, SubUnitTypes), -1, "=", 60619, fVal, False)
        End If
        ' The order-level paint helper runs when the first window's paint answer is neither No nor
        ' Unanswered. Unlike the per-window check below, it does not test visibility.
        performTests = winInfo.QV42_ColorFinish_PaintAnswer <> "No"
        If performTests Then
            performTests = winInfo.QV42_ColorFinish_PaintAnswer <> "Unanswered"
        End If
        If performTests Then '(Script:S12-R72847)
            GeneratePriceMods_PB1_R72847(wrapProps, wsInfo, winInfo, gaInfo)
        End If
        ' Fifth pass: per-window paint helper and commodity door helpers.
        For i As Int32 = 0 To m_Common.Windows.Count - 1
            wrapPriceModList = m_lUnitPriceMods(i)
            winInfo = lWinInfos(i)
            gaInfo = lGaInfos(i)
            For i1 As Int32 = 0 To m_lWindowsetPriceMods.Count - 1
                If lWsInfos(i1).windowSet.Windows.Contains(winInfo.oWindow) Then
                    wsInfo = lWsInfos(i1)
                    Exit For
                End If
            Next
            performTests = winInfo.QV42_ColorFinish_PaintAnswer <> "No"
            If performTests Then
                performTests = IsVisible(winInfo.Q42_ColorFinish_Paint)
            End If
            If performTests Then
                performTests = winInfo.QV42_ColorFinish_PaintAnswer <> "Unanswered"
            End If
            If performTests Then
                performTests = IsVisible(winInfo.Q42_ColorFinish_Paint)
            End If
            If performTests Then '(Script:S12-R72876)
                GeneratePriceMods_PB1_R72876(wrapProps, wsInfo, winInfo, gaInfo, wrapPriceModList, i)
            End If
            ' Commodity door answers split into two groups, each needing a visible question.
            ' Economy calls helper 76131, and the two stock-program answers, ON or QC, call helper
            ' 76193.
            performTests = winInfo.QV125_UnitType_CommodityDoorAnswer = "Economy"
            If performTests Then
                performTests = IsVisible(winInfo.Q125_UnitType_CommodityDoor)
            End If
            If performTests Then '(Script:S12-R76131)
                GeneratePriceMods_PB1_R76131(wrapProps, wsInfo, winInfo, gaInfo, wrapPriceModList, i)
            End If
            performTests = winInfo.QV125_UnitType_CommodityDoorAnswer = "Commodity Stock Program ON"
            If performTests Then
                performTests = IsVisible(winInfo.Q125_UnitType_CommodityDoor)
            End If
            If performTests = False Then
                performTests = winInfo.QV125_UnitType_CommodityDoorAnswer = "Commodity Stock Program QC"
                If performTests Then
                    performTests = IsVisible(winInfo.Q125_UnitType_CommodityDoor)
                End If
            End If
            If performTests Then '(Script:S12-R76193)
                GeneratePriceMods_PB1_R76193(wrapProps, wsInfo, winInfo, gaInfo, wrapPriceModList, i)
            End If
        Next
        winInfo = lWinInfos(0)
        gaInfo = lGaInfos(0)
        wsInfo = lWsInfos(0)
        ' The same ON-or-QC test, applied to the first window, gates the order-level helper 76202.
        performTests = winInfo.QV125_UnitType_CommodityDoorAnswer = "Commodity Stock Program ON"
        If performTests Then
            performTests = IsVisible(winInfo.Q125_UnitType_CommodityDoor)
        End If
        If performTests = False Then
            performTests = winInfo.QV125_UnitType_CommodityDoorAnswer = "Commodity Stock Program QC"
            If performTests Then
                performTests = IsVisible(winInfo.Q125_UnitType_CommodityDoor)
            End If
        End If
        If performTests Then '(Script:S12-R76202)
            GeneratePriceMods_PB1_R76202(wrapProps, wsInfo, winInfo, gaInfo)
        End If
        ' Sixth pass: glass-level commodity grille zeroing, then the template and product type 83
        ' rules per window.
        For i As Int32 = 0 To m_Common.Windows.Count - 1
            wrapPriceModList = m_lUnitPriceMods(i)
            winInfo = lWinInfos(i)
            gaInfo = lGaInfos(i)
            For i1 As Int32 = 0 To m_lWindowsetPriceMods.Count - 1
                If lWsInfos(i1).windowSet.Windows.Contains(winInfo.oWindow) Then
                    wsInfo = lWsInfos(i1)
                    Exit For
                End If
            Next
            For i2 As Int32 = 0 To wrapPriceModList.lSubUnits(1).Count - 1
                wrapPriceModContainer = wrapPriceModList.lSubUnits(1)(i2)
                Dim glsInfo As GlassInfo_PB1 = lGlassInfos(i)(i2)
                ' Product type and commodity answer come from the glass entry itself, not the
                ' window. Any of Economy, ON or QC on a visible question with glass product type
                ' 35 sets that sub-unit's Grille Price to 0.
                performTests = glsInfo.iPType = 35
                If performTests Then
                    performTests = glsInfo.QV127_UnitType_CommodityDoorAnswer = "Economy"
                End If
                If performTests Then
                    performTests = IsVisible(glsInfo.Q127_UnitType_CommodityDoor)
                End If
                If performTests = False Then
                    performTests = glsInfo.iPType = 35
                    If performTests Then
                        performTests = glsInfo.QV127_UnitType_CommodityDoorAnswer = "Commodity Stock Program ON"
                    End If
                    If performTests Then
                        performTests = IsVisible(glsInfo.Q127_UnitType_CommodityDoor)
                    End If
                End If
                If performTests = False Then
                    performTests = glsInfo.iPType = 35
                    If performTests Then
                        performTests = glsInfo.QV127_UnitType_CommodityDoorAnswer = "Commodity Stock Program QC"
                    End If
                    If performTests Then
                        performTests = IsVisible(glsInfo.Q127_UnitType_CommodityDoor)
                    End If
                End If
                If performTests Then '(Script:S12-R76140)
                    fOutput = 0
                    fVal = fOutput
                    wrapPriceModContainer.SetPriceModValue("Grille Price", fOutput)
                    AddPricingHistory("Grille Price", fOutput, i, i2, CType(1, SubUnitTypes), -1, "=", 76140, fVal, False)
                End If
            Next
            ' A visible Yes on template required sets Custom Template to 160 on the window's
            ' container.
            performTests = winInfo.QV164_UnitType_TemplateRequiredAnswer = "Yes"
            If performTests Then
                performTests = IsVisible(winInfo.Q164_UnitType_TemplateRequired)
            End If
            If performTests Then '(Script:S12-R74691)
                fOutput = 0
                fOutput = fOutput + 160
                fVal = fOutput
                wrapPriceModList.SetPriceModValue("Custom Template", fOutput)
                AddPricingHistory("Custom Template", fOutput, i, -1, CType(-1, SubUnitTypes), -1, "=", 74691, fVal, False)
            End If
            performTests = winInfo.iPType = 83
            If performTests Then '(Script:S12-R75442)
                GeneratePriceMods_PB1_R75442(wrapProps, wsInfo, winInfo, gaInfo, wrapPriceModList, i)
            End If
        Next
        winInfo = lWinInfos(0)
        gaInfo = lGaInfos(0)
        wsInfo = lWsInfos(0)
        ' Product type 83 on the first window zeroes the order-wide closer prep charge. Rule 66448
        ' already zeroes it under the same condition, so this writes 0 again and adds a second
        ' history entry.
        performTests = winInfo.iPType = 83
        If performTests Then '(Script:S12-R75475)
            fOutput = 0
            fVal = fOutput
            m_CommonPriceMods.SetPriceModValue("Prep for Door Closer or Panic Bar", fOutput)
            AddPricingHistory("Prep for Door Closer or Panic Bar", fOutput, -1, -1, CType(-1, SubUnitTypes), -1, "=", 75475, fVal, False)
        End If
        ' The final scaling passes must stay last. Every glass sub-unit's Grille Price, whatever
        ' earlier rules left there, is multiplied by 3.8, e.g. 25 becomes 95.0, while a 0 from
        ' rule 76140 stays 0.
        For i As Int32 = 0 To m_Common.Windows.Count - 1
            wrapPriceModList = m_lUnitPriceMods(i)
            winInfo = lWinInfos(i)
            gaInfo = lGaInfos(i)
            For i1 As Int32 = 0 To m_lWindowsetPriceMods.Count - 1
                If lWsInfos(i1).windowSet.Windows.Contains(winInfo.oWindow) Then
                    wsInfo = lWsInfos(i1)
                    Exit For
                End If
            Next
            For i2 As Int32 = 0 To wrapPriceModList.lSubUnits(1).Count - 1
                wrapPriceModContainer = wrapPriceModList.lSubUnits(1)(i2)
                Dim glsInfo As GlassInfo_PB1 = lGlassInfos(i)(i2)
                performTests = True
                If performTests Then '(Script:S12-R87637)
                    fOutput = 0
                    fOutput = fOutput + 3.8
                    fVal = fOutput
                    fOutput = fOutput * wrapPriceModContainer.GetPriceModValue("Grille Price")
                    ' Round is called with 1 digit and RoundingDirections.Absolute after the
                    ' multiplication, so only the scaled value is rounded. fVal keeps the bare
                    ' factor 3.8 for the history.
                    fOutput = Round(fOutput, 1, RoundingDirections.Absolute)
                    wrapPriceModContainer.SetPriceModValue("Grille Price", fOutput)
                    AddPricingHistory("Grille Price", fOutput, i, i2, CType(1, SubUnitTypes), -1, "x", 87637, fVal, False)
                End If
            Next
        Next
        winInfo = lWinInfos(0)
        gaInfo = lGaInfos(0)
        wsInfo = lWsInfos(0)
        ' The same 3.8 factor and rounding are applied to four order-wide charges in turn. Each
        ' resets fOutput and fVal, so one charge's result never carries into the next. Their
        ' history rule numbers run from 87639 to 87642.
        performTests = True
        If performTests Then
            fOutput = 0
            fOutput = fOutput + 3.8
            fVal = fOutput
            ' For example, an Aluminum Exterior Capping of 40 becomes 152.0; a charge that is 0 or
            ' never set stays at whatever 3.8 times the stored value gives.
            fOutput = fOutput * m_CommonPriceMods.GetPriceModValue("Aluminum Exterior Capping")
            fOutput = Round(fOutput, 1, RoundingDirections.Absolute)
            m_CommonPriceMods.SetPriceModValue("Aluminum Exterior Capping", fOutput)
            AddPricingHistory("Aluminum Exterior Capping", fOutput, -1, -1, CType(-1, SubUnitTypes), -1, "x", 87639, fVal, False)
            fOutput = 0
            fOutput = fOutput + 3.8
            fVal = fOutput
            fOutput = fOutput * m_CommonPriceMods.GetPriceModValue("Astragal Charge")
            fOutput = Round(fOutput, 1, RoundingDirections.Absolute)
            m_CommonPriceMods.SetPriceModValue("Astragal Charge", fOutput)
            AddPricingHistory("Astragal Charge", fOutput, -1, -1, CType(-1, SubUnitTypes), -1, "x", 87640, fVal, False)
            fOutput = 0
            fOutput = fOutput + 3.8
            fVal = fOutput
            fOutput = fOutput * m_CommonPriceMods.GetPriceModValue("Brickmould or Nail Fin Price")
            fOutput = Round(fOutput, 1, RoundingDirections.Absolute)
            m_CommonPriceMods.SetPriceModValue("Brickmould or Nail Fin Price", fOutput)
            AddPricingHistory("Brickmould or Nail Fin Price", fOutput, -1, -1, CType(-1, SubUnitTypes), -1, "x", 87641, fVal, False)
            fOutput = 0
            fOutput = fOutput + 3.8
            fVal = fOutput
            fOutput = fOutput * m_CommonPriceMods.GetPriceModValue("Capping Clip")
            fOutput = Round(fOutput, 1, RoundingDirections.Absolute)
            m_CommonPriceMods.SetPriceModValue("Capping Clip", fOutput)
            AddPricingHistory("Capping Clip", fOutput, -1, -1, CType(-1, SubUnitTypes), -1, "x", 87642, fVal, False)
        End If
    End Sub

End Class
