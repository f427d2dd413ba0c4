' Computes door-related price modifiers for one configured unit. It alternates four per-window
' passes with passes that read only the first window's answers and charge the whole unit.
' Per-window charges go to the container at the window's index in m_lUnitPriceMods. Unit-wide
' charges go to m_CommonPriceMods. Every charge is logged through AddPricingHistory, with the
' window index for per-window charges or -1 for unit-wide ones. Fixed amounts are written inline;
' the others come from DataAccess.LookupPricingAttr, keyed by option name, option, sub-option and
' m_iPriceBookID. Blocks for the same key run in a fixed order, so a later match sets the key
' again and the panel-type blocks multiply what the earlier blocks left.
Imports System.Reflection.MethodBase
Imports ZALDETIA.PKReflectLib
Imports WeltaRia

Imports ZALDETIA.DataLayer


Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing


    ''' <summary>
    ''' lWinInfos and lGaInfos are indexed like m_lUnitPriceMods, by window position, and lWsInfos
    ''' is searched to find each window's set. All three arrays need at least one entry, because the
    ''' common passes read index 0 even when m_Common.Windows.Count is zero. Custom-condition
    ''' results are cached by writing to oWindowInfo and wrapProps, so those objects carry the
    ''' cached flags after the call.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_S1(ByVal wrapProps As WrapInfo_PB8, ByVal lWsInfos() As WindowSetInfo_PB8, ByVal lWinInfos() As WindowInfo_PB8, ByVal lGaInfos() As GrilleAppInfo_PB8, ByVal lGlassInfos()() As GlassInfo_PB8)


        ' Figure passed to the history as the per-entry amount. For "=" entries it is the charge
        ' itself. For "x" entries it is the multiplier, so the log shows the factor rather than
        ' the product.
        Dim UnitPriceEach As Single
        ' Working amount of the current charge. Every block starts it from 0 or from a lookup
        ' result, so no amount carries over from one block into the next.
        Dim cumPriceBase As Single
        Dim oGrilleAppInfo As GrilleAppInfo_PB8
        ' Position of the current window in the per-window passes. It is passed to
        ' AddPricingHistory as the window index, where unit-wide charges pass -1 instead.
        Dim lastDigit As Integer
        ' Index for searching the window sets for the one that holds the current window.
        Dim tempIndex As Integer
        ' These three strings are reassigned before each LookupPricingAttr call, so every lookup
        ' builds its own option name, option and sub-option.
        Dim configuratorOption_ As String = ""
        Dim configuratorSubOption_ As String = ""
        Dim configuratorOptionName_ As String = ""
        ' Holds the aluminum exterior capping decision, which is built in two stages at the end of
        ' the method.
        Dim bFound As Boolean
        ' Price-mod container of the window being processed; every per-window charge is written to
        ' it.
        Dim oPriceMod As NonCS_Pricing.PriceModContainer
        Dim oWindowInfo As WindowInfo_PB8
        ' Starts as Nothing. When the set search finds no match it keeps its last value, so such a
        ' window uses the previous window's set, or lWsInfos(0) after a common pass has reset it.
        Dim oWindowSetInfo As WindowSetInfo_PB8 = Nothing

        '''' START OF MFG SPECIFIC CODE ''''


            ' LOOP OVER Windows
            For lastDigit = 0 To (m_Common.Windows.Count - 1)
                ' GET PRICE MOD OBJECT    
                oPriceMod = m_lUnitPriceMods(lastDigit)
                ' GET WINDOW LEVEL VARS - SET AS COMMON
                oWindowInfo = lWinInfos(lastDigit)
                oGrilleAppInfo = lGaInfos(lastDigit)
                ' Linear search for the first window set whose Windows collection contains this
                ' window. The bound comes from m_lWindowsetPriceMods.Count, so lWsInfos must have
                ' at least that many entries.
                For tempIndex = 0 To m_lWindowsetPriceMods.Count - 1
                    If lWsInfos(tempIndex).windowSet.Windows.Contains(oWindowInfo.oWindow) Then
                        oWindowSetInfo = lWsInfos(tempIndex)
                        Exit For
                    End If
                Next
                'GRILLE PRICE MODS
                '''''''''GRILLES AND/OR PATTERNS (SM)
                If (oWindowInfo.iPType <> ProductTypes.PT_WINDOW) AndAlso (oWindowInfo.iPType <> ProductTypes.PT_SlidingDoor) Then

                    ' Grille and pattern charges are delegated for every product type except
                    ' PT_WINDOW and PT_SlidingDoor. The call receives the current window's set,
                    ' grille info, price mod and index.
                    GeneratePriceMods_PB8_R71002(wrapProps, oWindowSetInfo, oWindowInfo, oGrilleAppInfo, oPriceMod, lastDigit)

                End If
                ' CUSTOM HEIGHT NO REINFORCEMENT POSTS

                If (oWindowInfo.DV5_CallHeightValue < -10) AndAlso (oWindowInfo.QV7_DoorPanel_CustomSlabMadeToOrderAnswer = "Cut Slab") OrElse _
                    (oWindowInfo.DV5_CallHeightValue < -10) AndAlso (oWindowInfo.QV9_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer = "Cut Slab") AndAlso (IsVisible(oWindowInfo.Q9_SidelitePanel_SideliteCustomSlabMadeToOrder)) Then
                    ' AndAlso binds tighter than OrElse, so this block fires when
                    ' DV5_CallHeightValue is below -10 and either branch holds. One branch is a
                    ' door panel answer of "Cut Slab". The other is a "Cut Slab" sidelite answer
                    ' whose question is visible; the door-panel branch has no visibility check.
                    ' The charge is a flat 171 on "Custom Door Height".
                    cumPriceBase = 0
                    cumPriceBase += 171
                    UnitPriceEach = cumPriceBase
                    oPriceMod.SetPriceModValue("Custom Door Height", cumPriceBase)
                    AddPricingHistory("Custom Door Height", cumPriceBase, lastDigit, -1, -1, -1, "=", 71167, UnitPriceEach, False)
                End If
                If (oWindowInfo.DV5_CallHeightValue < -10) AndAlso (oWindowInfo.QV7_DoorPanel_CustomSlabMadeToOrderAnswer = "Custom Made Slab") OrElse _
                  (oWindowInfo.DV5_CallHeightValue < -10) AndAlso (oWindowInfo.QV9_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer = "Custom Made Slab") AndAlso (IsVisible(oWindowInfo.Q9_SidelitePanel_SideliteCustomSlabMadeToOrder)) Then
                    ' Same shape for "Custom Made Slab", at 1064. It runs after the Cut Slab
                    ' block, so a window with a "Cut Slab" door answer and a visible "Custom Made
                    ' Slab" sidelite answer ends at 1064.
                    cumPriceBase = 0
                    cumPriceBase += 1064
                    UnitPriceEach = cumPriceBase
                    oPriceMod.SetPriceModValue("Custom Door Height", cumPriceBase)
                    AddPricingHistory("Custom Door Height", cumPriceBase, lastDigit, -1, -1, -1, "=", 71168, UnitPriceEach, False)
                End If
                ' DOORS SIDED PANELS (SM)
                If (oWindowInfo.iPType = ProductTypes.PT_FlushPanel) OrElse (oWindowInfo.iPType = ProductTypes.PT_SideliteFlushPanel) OrElse _
                   (oWindowInfo.iPType = ProductTypes.DentistryPanel) Then
                    ' Panel-type factor of 2 for flush, sidelite-flush and DentistryPanel types.
                    ' It multiplies whatever "Custom Door Height" already holds for this window.
                    ' Example: a "Cut Slab" flush panel goes from 171 to 342, and the history logs
                    ' the factor 2 with the "x" operator.
                    cumPriceBase = 0
                    cumPriceBase += 2
                    UnitPriceEach = cumPriceBase
                    cumPriceBase *= oPriceMod.GetPriceModValue("Custom Door Height")
                    oPriceMod.SetPriceModValue("Custom Door Height", cumPriceBase)
                    AddPricingHistory("Custom Door Height", cumPriceBase, lastDigit, -1, -1, -1, "x", 71169, UnitPriceEach, False)


                End If

                'DOORS THICK PANELS (SM)
                If (oWindowInfo.iPType = ProductTypes.FiberglassThickPanel) Then
                    ' Factor 3 for FiberglassThickPanel, so a custom made slab goes from 1064 to
                    ' 3192. The panel-type blocks compare iPType with different members, so each
                    ' window falls into just one of them at most.
                    cumPriceBase = 0
                    cumPriceBase += 3
                    UnitPriceEach = cumPriceBase
                    cumPriceBase *= oPriceMod.GetPriceModValue("Custom Door Height")
                    oPriceMod.SetPriceModValue("Custom Door Height", cumPriceBase)
                    AddPricingHistory("Custom Door Height", cumPriceBase, lastDigit, -1, -1, -1, "x", 71170, UnitPriceEach, False)
                End If

                'DOORS STEEL PANELS (SM)
                If (oWindowInfo.iPType = ProductTypes.SteelPanel) Then
                    ' Factor 4 for SteelPanel, so a "Cut Slab" steel panel goes from 171 to 684.
                    cumPriceBase = 0
                    cumPriceBase += 4
                    UnitPriceEach = cumPriceBase
                    cumPriceBase *= oPriceMod.GetPriceModValue("Custom Door Height")
                    oPriceMod.SetPriceModValue("Custom Door Height", cumPriceBase)
                    AddPricingHistory("Custom Door Height", cumPriceBase, lastDigit, -1, -1, -1, "x", 71171, UnitPriceEach, False)
                End If

            Next

            ' The unit-wide charges below read only the first window's answers and write to
            ' m_CommonPriceMods.
            oWindowInfo = lWinInfos(0)
            oGrilleAppInfo = lGaInfos(0)
            oWindowSetInfo = lWsInfos(0)

            ' Apply charges to the common price mod
            ' Common Windows Posts
            If oWindowInfo.iPType <> ProductTypes.PT_WINDOW AndAlso oWindowInfo.iPConf = ProductConfigurations.PC_Single AndAlso (oWindowInfo.DV5_CallHeightValue < -10) Then
                ' Single configuration: the lookup option is the base product type as a string,
                ' and the sub-option is empty.
                configuratorOption_ = CStr(oWindowInfo.iBasePType)
                configuratorSubOption_ = String.Empty
                configuratorOptionName_ = "Custom Height Post or Astragal"
                ' The lookup gets the option name, a fixed "0", the option, the sub-option and the
                ' active price book. The returned amount is stored unchanged.
                cumPriceBase = DataAccess.LookupPricingAttr(configuratorOptionName_, "0", configuratorOption_, configuratorSubOption_, m_iPriceBookID)
                UnitPriceEach = cumPriceBase
                m_CommonPriceMods.SetPriceModValue("Custom Height Astragal Or Post", cumPriceBase)
                AddPricingHistory("Custom Height Astragal Or Post", cumPriceBase, -1, -1, -1, -1, "=", 71172, UnitPriceEach, False)
            End If
            ' Common Windows Posts
            If oWindowInfo.iPType <> ProductTypes.PT_WINDOW AndAlso oWindowInfo.iPConf <> ProductConfigurations.PC_Single AndAlso (oWindowInfo.DV5_CallHeightValue < -10) Then
                ' Non-single configuration swaps the roles under a separate option name: the
                ' option is the configuration and the sub-option is the base product type. The two
                ' post blocks test opposite PC_Single conditions, so only one of them sets "Custom
                ' Height Astragal Or Post".
                configuratorOption_ = CStr(oWindowInfo.iPConf)
                configuratorSubOption_ = CStr(oWindowInfo.iBasePType)
                configuratorOptionName_ = "Custom Height Post or Astragal w.Sidelite"
                cumPriceBase = DataAccess.LookupPricingAttr(configuratorOptionName_, "0", configuratorOption_, configuratorSubOption_, m_iPriceBookID)
                UnitPriceEach = cumPriceBase
                m_CommonPriceMods.SetPriceModValue("Custom Height Astragal Or Post", cumPriceBase)
                AddPricingHistory("Custom Height Astragal Or Post", cumPriceBase, -1, -1, -1, -1, "=", 71173, UnitPriceEach, False)
            End If
            ' LOOP OVER Windows
            For lastDigit = 0 To (m_Common.Windows.Count - 1)
                ' GET PRICE MOD OBJECT    
                oPriceMod = m_lUnitPriceMods(lastDigit)
                ' GET WINDOW LEVEL VARS - SET AS COMMON
                oWindowInfo = lWinInfos(lastDigit)
                oGrilleAppInfo = lGaInfos(lastDigit)
                ' Repeats the window-set search. oWindowSetInfo was reset to lWsInfos(0) by the
                ' common pass, so a window found in no set now uses that entry.
                For tempIndex = 0 To m_lWindowsetPriceMods.Count - 1
                    If lWsInfos(tempIndex).windowSet.Windows.Contains(oWindowInfo.oWindow) Then
                        oWindowSetInfo = lWsInfos(tempIndex)
                        Exit For
                    End If
                Next
                ' FREE CHOICE SLAB WIDTH    
                If (oWindowInfo.DV10_CallWidthValue < -1) AndAlso (IsVisible(oWindowInfo.D10_CallWidthFree)) Then
                    If (oWindowInfo.CFNotSet_IsUsingFullPanel) Then
                        ' IsUsingFullPanel is a custom condition evaluated at most once per
                        ' window. Clearing the CFNotSet flag after the first call makes every
                        ' later width block reuse CF_IsUsingFullPanel instead of calling
                        ' CustomCondition again.
                        oWindowInfo.CF_IsUsingFullPanel = CustomCondition("IsUsingFullPanel", New CustomPricingConditionParam(oPriceMod, m_iPriceBookID))
                        oWindowInfo.CFNotSet_IsUsingFullPanel = False
                    End If
                    If Not (oWindowInfo.CF_IsUsingFullPanel) Then
                        ' A window that does not use the full panel gets 327 on "Custom Slab
                        ' Width".
                        cumPriceBase = 0
                        cumPriceBase += 327
                        UnitPriceEach = cumPriceBase
                        oPriceMod.SetPriceModValue("Custom Slab Width", cumPriceBase)
                        AddPricingHistory("Custom Slab Width", cumPriceBase, lastDigit, -1, -1, -1, "=", 71250, UnitPriceEach, False)
                    End If
                End If

                ' FREE CHOICE SLAB WIDTH    
                If (oWindowInfo.DV10_CallWidthValue < -1) AndAlso (IsVisible(oWindowInfo.D10_CallWidthFree)) Then
                    ' Pairs with the block above on the same width test. Because the flag is
                    ' cached, exactly one of 327 or 650 is set whenever that test holds.
                    If (oWindowInfo.CFNotSet_IsUsingFullPanel) Then
                        oWindowInfo.CF_IsUsingFullPanel = CustomCondition("IsUsingFullPanel", New CustomPricingConditionParam(oPriceMod, m_iPriceBookID))
                        oWindowInfo.CFNotSet_IsUsingFullPanel = False
                    End If
                    If oWindowInfo.CF_IsUsingFullPanel Then
                        ' A window that uses the full panel gets 650.
                        cumPriceBase = 0
                        cumPriceBase += 650
                        UnitPriceEach = cumPriceBase
                        oPriceMod.SetPriceModValue("Custom Slab Width", cumPriceBase)
                        AddPricingHistory("Custom Slab Width", cumPriceBase, lastDigit, -1, -1, -1, "=", 71251, UnitPriceEach, False)
                    End If
                End If


                '''''''' Custom Sidelite Width    
                If (oWindowInfo.DV11_SideliteCallWidthAnswer = "Custom") AndAlso (oWindowInfo.QV13_UnitType_OperationVentingAnswer = "Direct Set Sidelite") Then
                    ' A "Custom" sidelite width with "Direct Set Sidelite" venting sets 327. It
                    ' comes after the free-choice blocks, so for a window matching both it sets
                    ' the key again.
                    cumPriceBase = 0
                    cumPriceBase += 327
                    UnitPriceEach = cumPriceBase
                    oPriceMod.SetPriceModValue("Custom Slab Width", cumPriceBase)
                    AddPricingHistory("Custom Slab Width", cumPriceBase, lastDigit, -1, -1, -1, "=", 71252, UnitPriceEach, False)
                End If

                ' FREE CHOICE SIDELITE WIDTH    
                If (oWindowInfo.iPType = ProductTypes.PT_Sidelite) AndAlso (oWindowInfo.DV14_SideliteCallWidthValue < -1) AndAlso (IsVisible(oWindowInfo.D14_SideliteCallWidthFree)) Then
                    ' Sidelite free choice tests DV14 and D14 instead of DV10 and D10, and uses
                    ' the same cached full-panel flag. A window that already evaluated the flag
                    ' above does not call CustomCondition a second time.
                    If (oWindowInfo.CFNotSet_IsUsingFullPanel) Then
                        oWindowInfo.CF_IsUsingFullPanel = CustomCondition("IsUsingFullPanel", New CustomPricingConditionParam(oPriceMod, m_iPriceBookID))
                        oWindowInfo.CFNotSet_IsUsingFullPanel = False
                    End If
                    If Not (oWindowInfo.CF_IsUsingFullPanel) Then
                        ' A sidelite that does not use the full panel gets 327.
                        cumPriceBase = 0
                        cumPriceBase += 327
                        UnitPriceEach = cumPriceBase
                        oPriceMod.SetPriceModValue("Custom Slab Width", cumPriceBase)
                        AddPricingHistory("Custom Slab Width", cumPriceBase, lastDigit, -1, -1, -1, "=", 71253, UnitPriceEach, False)
                    End If
                End If

                ' FREE CHOICE SIDELITE WIDTH    
                If (oWindowInfo.iPType = ProductTypes.PT_Sidelite) AndAlso (oWindowInfo.DV14_SideliteCallWidthValue < -1) AndAlso (IsVisible(oWindowInfo.D14_SideliteCallWidthFree)) Then
                    If (oWindowInfo.CFNotSet_IsUsingFullPanel) Then
                        oWindowInfo.CF_IsUsingFullPanel = CustomCondition("IsUsingFullPanel", New CustomPricingConditionParam(oPriceMod, m_iPriceBookID))
                        oWindowInfo.CFNotSet_IsUsingFullPanel = False
                    End If
                    If oWindowInfo.CF_IsUsingFullPanel Then
                        ' A sidelite that uses the full panel gets 650.
                        cumPriceBase = 0
                        cumPriceBase += 650
                        UnitPriceEach = cumPriceBase
                        oPriceMod.SetPriceModValue("Custom Slab Width", cumPriceBase)
                        AddPricingHistory("Custom Slab Width", cumPriceBase, lastDigit, -1, -1, -1, "=", 71254, UnitPriceEach, False)
                    End If
                End If


                '''' Custom Slab Width    
                If (oWindowInfo.DV10_CallWidthValue < 0) AndAlso (oWindowInfo.QV7_DoorPanel_CustomSlabMadeToOrderAnswer = "Custom Made Slab") OrElse _
                  (oWindowInfo.DV10_CallWidthValue < 0) AndAlso (oWindowInfo.QV9_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer = "Custom Made Slab") Then
                    ' "Custom Made Slab" with DV10_CallWidthValue below 0 sets 1064. Because
                    ' AndAlso binds before OrElse, either the door answer or the sidelite answer
                    ' qualifies, and visibility is not checked. It runs after the free-choice
                    ' blocks, so it is the last value when both match.
                    cumPriceBase = 0
                    cumPriceBase += 1064
                    UnitPriceEach = cumPriceBase
                    oPriceMod.SetPriceModValue("Custom Slab Width", cumPriceBase)
                    AddPricingHistory("Custom Slab Width", cumPriceBase, lastDigit, -1, -1, -1, "=", 71255, UnitPriceEach, False)
                End If

                ' Custom Arched Slab Width    
                If (oWindowInfo.DV10_CallWidthValue < 0) AndAlso (oWindowInfo.DV5_CallHeightValue < 0) AndAlso (oWindowInfo.QV7_DoorPanel_CustomSlabMadeToOrderAnswer = "Custom Made Slab") OrElse _
                  (oWindowInfo.DV10_CallWidthValue < 0) AndAlso (oWindowInfo.DV5_CallHeightValue < 0) AndAlso (oWindowInfo.QV9_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer = "Custom Made Slab") OrElse _
                  (oWindowInfo.iPType = ProductTypes.PT_Sidelite) AndAlso (oWindowInfo.QV15_UnitType_DirectSetSideliteOptionsAnswer <> "Steel Sidelite") AndAlso (IsVisible(oWindowInfo.Q15_UnitType_DirectSetSideliteOptions)) Then
                    ' Sets the width charge to 0 in two cases. The first is a custom made slab
                    ' with both the width and height call values below 0. The second is a
                    ' PT_Sidelite whose visible direct-set option is anything but "Steel
                    ' Sidelite". Running after the 1064 block, it brings such windows back to 0,
                    ' and the factors below leave 0 unchanged.
                    cumPriceBase = 0
                    UnitPriceEach = cumPriceBase
                    oPriceMod.SetPriceModValue("Custom Slab Width", cumPriceBase)
                    AddPricingHistory("Custom Slab Width", cumPriceBase, lastDigit, -1, -1, -1, "=", 71256, UnitPriceEach, False)
                End If

                ' DOORS SIDED PANELS (SM)
                If (oWindowInfo.iPType = ProductTypes.PT_FlushPanel) OrElse (oWindowInfo.iPType = ProductTypes.PT_SideliteFlushPanel) OrElse _
                    (oWindowInfo.iPType = ProductTypes.DentistryPanel) Then
                    ' The same panel-type factors as for door height, applied to "Custom Slab
                    ' Width". A 327 flush panel becomes 654, and a 650 steel panel becomes 2600.
                    cumPriceBase = 0
                    cumPriceBase += 2
                    UnitPriceEach = cumPriceBase
                    cumPriceBase *= oPriceMod.GetPriceModValue("Custom Slab Width")
                    oPriceMod.SetPriceModValue("Custom Slab Width", cumPriceBase)
                    AddPricingHistory("Custom Slab Width", cumPriceBase, lastDigit, -1, -1, -1, "x", 71257, UnitPriceEach, False)

                End If

                ' DOORS THICK PANELS (SM)
                If (oWindowInfo.iPType = ProductTypes.FiberglassThickPanel) Then
                    ' Factor 3 for thick fiberglass panels, so 1064 becomes 3192.
                    cumPriceBase = 0
                    cumPriceBase += 3
                    UnitPriceEach = cumPriceBase
                    cumPriceBase *= oPriceMod.GetPriceModValue("Custom Slab Width")
                    oPriceMod.SetPriceModValue("Custom Slab Width", cumPriceBase)
                    AddPricingHistory("Custom Slab Width", cumPriceBase, lastDigit, -1, -1, -1, "x", 71258, UnitPriceEach, False)
                End If

                ' DOORS STEEL PANELS (SM)
                If (oWindowInfo.iPType = ProductTypes.SteelPanel) Then
                    ' Factor 4 for steel panels, so 327 becomes 1308.
                    cumPriceBase = 0
                    cumPriceBase += 4
                    UnitPriceEach = cumPriceBase
                    cumPriceBase *= oPriceMod.GetPriceModValue("Custom Slab Width")
                    oPriceMod.SetPriceModValue("Custom Slab Width", cumPriceBase)
                    AddPricingHistory("Custom Slab Width", cumPriceBase, lastDigit, -1, -1, -1, "x", 71259, UnitPriceEach, False)
                End If

            Next


            ' Back to the first window for the astragal, frame thickness and brick-prep charges.
            oWindowInfo = lWinInfos(0)
            oGrilleAppInfo = lGaInfos(0)
            oWindowSetInfo = lWsInfos(0)

            If Not (String.IsNullOrEmpty(oWindowInfo.QV16_UnitType_ConfigurationOperationVentingAnswer)) AndAlso oWindowInfo.QV16_UnitType_ConfigurationOperationVentingAnswer.IndexOf("Semi", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(oWindowInfo.Q16_UnitType_ConfigurationOperationVenting) OrElse _
               Not (String.IsNullOrEmpty(oWindowInfo.QV16_UnitType_ConfigurationOperationVentingAnswer)) AndAlso oWindowInfo.QV16_UnitType_ConfigurationOperationVentingAnswer.IndexOf("Passive", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(oWindowInfo.Q16_UnitType_ConfigurationOperationVenting) OrElse _
               Not (String.IsNullOrEmpty(oWindowInfo.QV16_UnitType_ConfigurationOperationVentingAnswer)) AndAlso oWindowInfo.QV16_UnitType_ConfigurationOperationVentingAnswer.IndexOf("SA", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(oWindowInfo.Q16_UnitType_ConfigurationOperationVenting) OrElse _
               Not (String.IsNullOrEmpty(oWindowInfo.QV13_UnitType_OperationVentingAnswer)) AndAlso oWindowInfo.QV13_UnitType_OperationVentingAnswer.IndexOf("Passive", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(oWindowInfo.Q13_UnitType_OperationVenting) OrElse _
                 Not (String.IsNullOrEmpty(oWindowInfo.QV13_UnitType_OperationVentingAnswer)) AndAlso oWindowInfo.QV13_UnitType_OperationVentingAnswer.IndexOf("Semi", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(oWindowInfo.Q13_UnitType_OperationVenting) Then
                ' Each alternative checks IsNullOrEmpty before IndexOf, so an empty answer is
                ' skipped instead of searched. The match is a case-insensitive substring test. A
                ' visible QV16 answer containing "Semi", "Passive" or "SA", or a visible QV13
                ' answer containing "Passive" or "Semi", sets a flat 437 "Astragal Charge".
                cumPriceBase = 0
                cumPriceBase += 437
                UnitPriceEach = cumPriceBase
                m_CommonPriceMods.SetPriceModValue("Astragal Charge", cumPriceBase)
                AddPricingHistory("Astragal Charge", cumPriceBase, -1, -1, -1, -1, "=", 71176, UnitPriceEach, False)
            End If

            If oWindowInfo.QV17_Frame_FrameThicknessAnswer = "1 1/2""" Then
                ' The doubled quote inside the literal is VB's escape, so the compared answer is 1
                ' 1/2 followed by an inch mark. A match sets 110 on "Frame Thickness".
                cumPriceBase = 0
                cumPriceBase += 110
                UnitPriceEach = cumPriceBase
                m_CommonPriceMods.SetPriceModValue("Frame Thickness", cumPriceBase)
                AddPricingHistory("Frame Thickness", cumPriceBase, -1, -1, -1, -1, "=", 71177, UnitPriceEach, False)

            End If
            If oWindowInfo.QV17_Frame_FrameThicknessAnswer = "1 5/8""" Then
                ' A 1 5/8 inch answer sets 148. Both thickness blocks compare the same answer, so
                ' at most one matches; any other thickness leaves the key untouched here.
                cumPriceBase = 0
                cumPriceBase += 148
                UnitPriceEach = cumPriceBase
                m_CommonPriceMods.SetPriceModValue("Frame Thickness", cumPriceBase)
                AddPricingHistory("Frame Thickness", cumPriceBase, -1, -1, -1, -1, "=", 71178, UnitPriceEach, False)
            End If
            If oWindowInfo.QV18_Frame_PrepGrooveFrameforBrickAnswer = "Yes" Then
                ' Brick groove prep is a flat 110 for the whole unit, decided by the first
                ' window's answer only.
                cumPriceBase = 0
                cumPriceBase += 110
                UnitPriceEach = cumPriceBase
                m_CommonPriceMods.SetPriceModValue("Frame Prep for Brick", cumPriceBase)
                AddPricingHistory("Frame Prep for Brick", cumPriceBase, -1, -1, -1, -1, "=", 71179, UnitPriceEach, False)
            End If

            ' LOOP OVER Windows
            For lastDigit = 0 To (m_Common.Windows.Count - 1)
                ' GET PRICE MOD OBJECT    
                oPriceMod = m_lUnitPriceMods(lastDigit)
                ' GET WINDOW LEVEL VARS - SET AS COMMON
                oWindowInfo = lWinInfos(lastDigit)
                oGrilleAppInfo = lGaInfos(lastDigit)
                For tempIndex = 0 To m_lWindowsetPriceMods.Count - 1
                    If lWsInfos(tempIndex).windowSet.Windows.Contains(oWindowInfo.oWindow) Then
                        oWindowSetInfo = lWsInfos(tempIndex)
                        Exit For
                    End If
                Next
                ' Prep Frame for Storm Door    
                If oWindowInfo.QV19_Frame_PrepFrameforStormDoorAnswer = "Yes" Then
                    ' Storm-door frame prep is charged per window, so each window answering "Yes"
                    ' gets 110 on its own mod.
                    cumPriceBase = 0
                    cumPriceBase += 110
                    UnitPriceEach = cumPriceBase
                    oPriceMod.SetPriceModValue("Frame Prep for Storm Door", cumPriceBase)
                    AddPricingHistory("Frame Prep for Storm Door", cumPriceBase, lastDigit, -1, -1, -1, "=", 71180, UnitPriceEach, False)
                End If

            Next

            ' Third common pass, covering interior capping, brickmould, moulding, clips and
            ' outswing, all from the first window.
            oWindowInfo = lWinInfos(0)
            oGrilleAppInfo = lGaInfos(0)
            oWindowSetInfo = lWsInfos(0)

            ' Apply charges to the common price mod
            ' Common Price Mods
            ' Interior Capping - PVC INSIDE - Per Case
            If oWindowInfo.iPType <> ProductTypes.PT_WINDOW AndAlso Not (oWindowInfo.QV4_Frame_JambWidthAnswer = "Unanswered") AndAlso IsVisible(oWindowInfo.Q4_Frame_JambWidth) AndAlso Not (oWindowInfo.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") AndAlso IsVisible(oWindowInfo.Q4_Frame_JambWidth) AndAlso oWindowInfo.QV20_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" OrElse _
                oWindowInfo.iPType <> ProductTypes.PT_WINDOW AndAlso oWindowInfo.QV21_Frame_CustomInteriorJambExtensionWidthFloatValue <= 0 AndAlso oWindowInfo.QV20_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" Then
                ' Requires PVC Capped Inside on a non-PT_WINDOW unit, plus one of two jamb cases.
                ' One is a visible jamb width that is answered and is not the extension option.
                ' The other is a custom interior jamb extension width of 0 or less, with no
                ' visibility check. The lookup uses the base type as option and the configuration
                ' as sub-option.
                configuratorOption_ = CStr(oWindowInfo.iBasePType)
                configuratorSubOption_ = CStr(oWindowInfo.iPConf)
                configuratorOptionName_ = "InteriorCappingPVC"
                cumPriceBase = DataAccess.LookupPricingAttr(configuratorOptionName_, "0", configuratorOption_, configuratorSubOption_, m_iPriceBookID)
                UnitPriceEach = cumPriceBase
                m_CommonPriceMods.SetPriceModValue("Interior Capping", cumPriceBase)
                AddPricingHistory("Interior Capping", cumPriceBase, -1, -1, -1, -1, "=", 71181, UnitPriceEach, False)
            End If


            ' Backbone Pricing

            ' Brickmould or Nail Fin Price
            If oWindowInfo.iPType <> ProductTypes.PT_WINDOW AndAlso Not (oWindowInfo.QV22_Frame_BrickmouldorNailFinAnswer = "Unanswered") AndAlso IsVisible(oWindowInfo.Q22_Frame_BrickmouldorNailFin) AndAlso Not (oWindowInfo.QV22_Frame_BrickmouldorNailFinAnswer = "None") AndAlso IsVisible(oWindowInfo.Q22_Frame_BrickmouldorNailFin) Then
                ' Fires for any visible brickmould or nail-fin answer other than "Unanswered" and
                ' "None". The option joins the answer and the configuration string with "||"; for
                ' example, answer A with configuration 2 gives "A||2". The sub-option is the base
                ' product type.
                configuratorOption_ = oWindowInfo.QV22_Frame_BrickmouldorNailFinAnswer + "||" + CStr(oWindowInfo.iPConf)
                configuratorSubOption_ = CStr(oWindowInfo.iBasePType)
                configuratorOptionName_ = "Brickmould"
                cumPriceBase = DataAccess.LookupPricingAttr(configuratorOptionName_, "0", configuratorOption_, configuratorSubOption_, m_iPriceBookID)
                UnitPriceEach = cumPriceBase
                m_CommonPriceMods.SetPriceModValue("Brickmould or Nail Fin Price", cumPriceBase)
                AddPricingHistory("Brickmould or Nail Fin Price", cumPriceBase, -1, -1, -1, -1, "=", 71182, UnitPriceEach, False)
            End If
            'Wood Brickmould, 1 1/2"- Wood Brickmould, Ext Sill 1 1/4"- 2" Wood Brickmould)
            If oWindowInfo.iPType <> ProductTypes.PT_WINDOW AndAlso oWindowInfo.QV22_Frame_BrickmouldorNailFinAnswer = "Wood Brickmould, 1 1/2""" AndAlso IsVisible(oWindowInfo.Q22_Frame_BrickmouldorNailFin) AndAlso oWindowInfo.QV23_Frame_PrepBrickmouldforStormDoorAnswer = "Yes" AndAlso IsVisible(oWindowInfo.Q23_Frame_PrepBrickmouldforStormDoor) OrElse _
               oWindowInfo.iPType <> ProductTypes.PT_WINDOW AndAlso oWindowInfo.QV22_Frame_BrickmouldorNailFinAnswer = "Wood Brickmould, Ext Sill 1 1/4""" AndAlso IsVisible(oWindowInfo.Q22_Frame_BrickmouldorNailFin) AndAlso oWindowInfo.QV23_Frame_PrepBrickmouldforStormDoorAnswer = "Yes" AndAlso IsVisible(oWindowInfo.Q23_Frame_PrepBrickmouldforStormDoor) OrElse _
                      oWindowInfo.iPType <> ProductTypes.PT_WINDOW AndAlso oWindowInfo.QV22_Frame_BrickmouldorNailFinAnswer = "2"" Wood Brickmould" AndAlso IsVisible(oWindowInfo.Q22_Frame_BrickmouldorNailFin) AndAlso oWindowInfo.QV23_Frame_PrepBrickmouldforStormDoorAnswer = "Yes" AndAlso IsVisible(oWindowInfo.Q23_Frame_PrepBrickmouldforStormDoor) Then
                ' The storm-door prep variants repeat the same lookup key and add a flat 72. The
                ' block above also matched these answers, so this later set leaves the lookup plus
                ' 72 on the key; a lookup of 150 ends as 222.
                configuratorOption_ = oWindowInfo.QV22_Frame_BrickmouldorNailFinAnswer + "||" + CStr(oWindowInfo.iPConf)
                configuratorSubOption_ = CStr(oWindowInfo.iBasePType)
                configuratorOptionName_ = "Brickmould"
                cumPriceBase = DataAccess.LookupPricingAttr(configuratorOptionName_, "0", configuratorOption_, configuratorSubOption_, m_iPriceBookID)
                cumPriceBase += 72
                UnitPriceEach = cumPriceBase
                m_CommonPriceMods.SetPriceModValue("Brickmould or Nail Fin Price", cumPriceBase)
                AddPricingHistory("Brickmould or Nail Fin Price", cumPriceBase, -1, -1, -1, -1, "=", 71183, UnitPriceEach, False)
            End If
            'PVC Capped Wood Brickmould, 1 1/2"- PVC Capped Wood Brickmould, Ext Sill 1 1/4"_PVC Capped Wood Brickmould, Ext Sill 2"$133 
            If oWindowInfo.iPType <> ProductTypes.PT_WINDOW AndAlso oWindowInfo.QV22_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, 1 1/2""" AndAlso IsVisible(oWindowInfo.Q22_Frame_BrickmouldorNailFin) AndAlso oWindowInfo.QV23_Frame_PrepBrickmouldforStormDoorAnswer = "Yes" AndAlso IsVisible(oWindowInfo.Q23_Frame_PrepBrickmouldforStormDoor) OrElse _
                      oWindowInfo.iPType <> ProductTypes.PT_WINDOW AndAlso oWindowInfo.QV22_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, Ext Sill 1 1/4""" AndAlso IsVisible(oWindowInfo.Q22_Frame_BrickmouldorNailFin) AndAlso oWindowInfo.QV23_Frame_PrepBrickmouldforStormDoorAnswer = "Yes" AndAlso IsVisible(oWindowInfo.Q23_Frame_PrepBrickmouldforStormDoor) OrElse _
                      oWindowInfo.iPType <> ProductTypes.PT_WINDOW AndAlso oWindowInfo.QV22_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, Ext Sill 2""" AndAlso IsVisible(oWindowInfo.Q22_Frame_BrickmouldorNailFin) AndAlso oWindowInfo.QV23_Frame_PrepBrickmouldforStormDoorAnswer = "Yes" AndAlso IsVisible(oWindowInfo.Q23_Frame_PrepBrickmouldforStormDoor) Then
                ' The PVC-capped variants do the same with 133 added, so a lookup of 150 becomes
                ' 283.
                configuratorOption_ = oWindowInfo.QV22_Frame_BrickmouldorNailFinAnswer + "||" + CStr(oWindowInfo.iPConf)
                configuratorSubOption_ = CStr(oWindowInfo.iBasePType)
                configuratorOptionName_ = "Brickmould"
                cumPriceBase = DataAccess.LookupPricingAttr(configuratorOptionName_, "0", configuratorOption_, configuratorSubOption_, m_iPriceBookID)
                cumPriceBase += 133
                UnitPriceEach = cumPriceBase
                m_CommonPriceMods.SetPriceModValue("Brickmould or Nail Fin Price", cumPriceBase)
                AddPricingHistory("Brickmould or Nail Fin Price", cumPriceBase, -1, -1, -1, -1, "=", 71970, UnitPriceEach, False)
            End If

            ' Custom Post Price - Common - None - PVC Mult Moulding
            If oWindowInfo.iPConf = ProductConfigurations.PC_Single AndAlso oWindowInfo.QV24_Frame_PVCMultipurposemouldingAnswer = "PVC Multipurpose moulding" OrElse _
                      oWindowInfo.iPConf = ProductConfigurations.PC_Single AndAlso oWindowInfo.QV24_Frame_PVCMultipurposemouldingAnswer = "Two Steps PVC Installation moulding with WS guard" Then
                ' Single configuration with either moulding answer: the option is the base type
                ' and the sub-option is the moulding answer itself.
                configuratorOption_ = CStr(oWindowInfo.iBasePType)
                configuratorSubOption_ = oWindowInfo.QV24_Frame_PVCMultipurposemouldingAnswer
                configuratorOptionName_ = "PVC Multipurpose Moulding"
                cumPriceBase = DataAccess.LookupPricingAttr(configuratorOptionName_, "0", configuratorOption_, configuratorSubOption_, m_iPriceBookID)
                UnitPriceEach = cumPriceBase
                m_CommonPriceMods.SetPriceModValue("PVC Multipurpose Moulding", cumPriceBase)
                AddPricingHistory("PVC Multipurpose Moulding", cumPriceBase, -1, -1, -1, -1, "=", 71576, UnitPriceEach, False)
            End If
            ' Custom Post Price  With Sideltie  PVC Mult Moulding
            If oWindowInfo.iPConf <> ProductConfigurations.PC_Single AndAlso oWindowInfo.QV24_Frame_PVCMultipurposemouldingAnswer = "PVC Multipurpose moulding" OrElse _
                      oWindowInfo.iPConf <> ProductConfigurations.PC_Single AndAlso oWindowInfo.QV24_Frame_PVCMultipurposemouldingAnswer = "Two Steps PVC Installation moulding with WS guard" Then
                ' Non-single configuration: the base type and the answer, joined with "||", form
                ' the option, and the configuration becomes the sub-option, using the "w.
                ' Sidelite" option name.
                configuratorOption_ = CStr(oWindowInfo.iBasePType) + "||" + oWindowInfo.QV24_Frame_PVCMultipurposemouldingAnswer
                configuratorSubOption_ = CStr(oWindowInfo.iPConf)
                configuratorOptionName_ = "PVC Multipurpose Moulding w. Sidelite"
                cumPriceBase = DataAccess.LookupPricingAttr(configuratorOptionName_, "0", configuratorOption_, configuratorSubOption_, m_iPriceBookID)
                UnitPriceEach = cumPriceBase
                m_CommonPriceMods.SetPriceModValue("PVC Multipurpose Moulding", cumPriceBase)
                AddPricingHistory("PVC Multipurpose Moulding", cumPriceBase, -1, -1, -1, -1, "=", 71577, UnitPriceEach, False)
            End If

            ''No Multipurpose Moulding - Aluminum Capping Clip 
            If oWindowInfo.iPConf = ProductConfigurations.PC_Single AndAlso Not (oWindowInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside") AndAlso IsVisible(oWindowInfo.Q25_Frame_ExteriorFrameMaterial) AndAlso (oWindowInfo.QV24_Frame_PVCMultipurposemouldingAnswer = "No Multipurpose Moulding") Then
                ' "No Multipurpose Moulding" with a visible exterior material other than "Aluminum
                ' Capped Outside" reuses the moulding lookup. The amount is stored under "Capping
                ' Clip" instead of the moulding key.
                configuratorOption_ = CStr(oWindowInfo.iBasePType)
                configuratorSubOption_ = oWindowInfo.QV24_Frame_PVCMultipurposemouldingAnswer
                configuratorOptionName_ = "PVC Multipurpose Moulding"
                cumPriceBase = DataAccess.LookupPricingAttr(configuratorOptionName_, "0", configuratorOption_, configuratorSubOption_, m_iPriceBookID)
                UnitPriceEach = cumPriceBase
                m_CommonPriceMods.SetPriceModValue("Capping Clip", cumPriceBase)
                AddPricingHistory("Capping Clip", cumPriceBase, -1, -1, -1, -1, "=", 71574, UnitPriceEach, False)
            End If

            ' No Multipurpose Moulding - Aluminum Capping Clip w. Sidelite
            If oWindowInfo.iPConf <> ProductConfigurations.PC_Single AndAlso Not (oWindowInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside") AndAlso IsVisible(oWindowInfo.Q25_Frame_ExteriorFrameMaterial) AndAlso (oWindowInfo.QV24_Frame_PVCMultipurposemouldingAnswer = "No Multipurpose Moulding") Then
                ' Sidelite form of the capping clip charge, with the same "||" option layout as
                ' the sidelite moulding lookup.
                configuratorOption_ = CStr(oWindowInfo.iBasePType) + "||" + oWindowInfo.QV24_Frame_PVCMultipurposemouldingAnswer
                configuratorSubOption_ = CStr(oWindowInfo.iPConf)
                configuratorOptionName_ = "PVC Multipurpose Moulding w. Sidelite"
                cumPriceBase = DataAccess.LookupPricingAttr(configuratorOptionName_, "0", configuratorOption_, configuratorSubOption_, m_iPriceBookID)
                UnitPriceEach = cumPriceBase
                m_CommonPriceMods.SetPriceModValue("Capping Clip", cumPriceBase)
                AddPricingHistory("Capping Clip", cumPriceBase, -1, -1, -1, -1, "=", 71575, UnitPriceEach, False)
            End If

            ' Custom Post Price - Common - PVC - Aluminum
            If oWindowInfo.iPConf = ProductConfigurations.PC_Single AndAlso oWindowInfo.QV24_Frame_PVCMultipurposemouldingAnswer = "Aluminum Capping Clip" AndAlso IsVisible(oWindowInfo.Q24_Frame_PVCMultipurposemoulding) Then
                ' "Aluminum Capping Clip" answers, with the question visible, use the moulding key
                ' layout but store under their own key. Each single and non-single pair splits on
                ' PC_Single, so each of the three keys is set by at most one block of its pair.
                configuratorOption_ = CStr(oWindowInfo.iBasePType)
                configuratorSubOption_ = oWindowInfo.QV24_Frame_PVCMultipurposemouldingAnswer
                configuratorOptionName_ = "PVC Multipurpose Moulding"
                cumPriceBase = DataAccess.LookupPricingAttr(configuratorOptionName_, "0", configuratorOption_, configuratorSubOption_, m_iPriceBookID)
                UnitPriceEach = cumPriceBase
                m_CommonPriceMods.SetPriceModValue("Aluminum Capping Clip", cumPriceBase)
                AddPricingHistory("Aluminum Capping Clip", cumPriceBase, -1, -1, -1, -1, "=", 84827, UnitPriceEach, False)
            End If

            ' Custom Post Price - With Sidetlie - PVC - Aluminum
            If oWindowInfo.iPConf <> ProductConfigurations.PC_Single AndAlso oWindowInfo.QV24_Frame_PVCMultipurposemouldingAnswer = "Aluminum Capping Clip" AndAlso IsVisible(oWindowInfo.Q24_Frame_PVCMultipurposemoulding) Then
                ' Non-single form of the aluminum clip charge.
                configuratorOption_ = CStr(oWindowInfo.iBasePType) + "||" + oWindowInfo.QV24_Frame_PVCMultipurposemouldingAnswer
                configuratorSubOption_ = CStr(oWindowInfo.iPConf)
                configuratorOptionName_ = "PVC Multipurpose Moulding w. Sidelite"
                cumPriceBase = DataAccess.LookupPricingAttr(configuratorOptionName_, "0", configuratorOption_, configuratorSubOption_, m_iPriceBookID)
                UnitPriceEach = cumPriceBase
                m_CommonPriceMods.SetPriceModValue("Aluminum Capping Clip", cumPriceBase)
                AddPricingHistory("Aluminum Capping Clip", cumPriceBase, -1, -1, -1, -1, "=", 84828, UnitPriceEach, False)
            End If

            ' Price Setup - Outswing all units
            If oWindowInfo.QV26_UnitType_SwingOrientationAnswer = "Outswing" AndAlso IsVisible(oWindowInfo.Q26_UnitType_SwingOrientation) Then
                ' Outswing with its question visible looks up one charge for the whole unit, keyed
                ' by base type and configuration.
                configuratorOption_ = CStr(oWindowInfo.iBasePType)
                configuratorSubOption_ = CStr(oWindowInfo.iPConf)
                configuratorOptionName_ = "Outswing Charge"
                cumPriceBase = DataAccess.LookupPricingAttr(configuratorOptionName_, "0", configuratorOption_, configuratorSubOption_, m_iPriceBookID)
                UnitPriceEach = cumPriceBase
                m_CommonPriceMods.SetPriceModValue("Outswing Charge", cumPriceBase)
                AddPricingHistory("Outswing Charge", cumPriceBase, -1, -1, -1, -1, "=", 71186, UnitPriceEach, False)
            End If

            ' LOOP OVER Windows
            For lastDigit = 0 To (m_Common.Windows.Count - 1)
                ' GET PRICE MOD OBJECT    
                oPriceMod = m_lUnitPriceMods(lastDigit)
                ' GET WINDOW LEVEL VARS - SET AS COMMON
                oWindowInfo = lWinInfos(lastDigit)
                ' Fourth per-window pass, for the polyflex strip charge.
                oGrilleAppInfo = lGaInfos(lastDigit)
                For tempIndex = 0 To m_lWindowsetPriceMods.Count - 1
                    If lWsInfos(tempIndex).windowSet.Windows.Contains(oWindowInfo.oWindow) Then
                        oWindowSetInfo = lWsInfos(tempIndex)
                        Exit For
                    End If
                Next
                ' POLYFLEX STRIP PANELS & SIDELITES (SM)
                If True Then
                    ' Runs for every window: each one first gets 0 on "Polyflex Strip" with a
                    ' history entry, so the key is always set before the inswing checks below can
                    ' set it again.
                    cumPriceBase = 0
                    UnitPriceEach = cumPriceBase
                    oPriceMod.SetPriceModValue("Polyflex Strip", cumPriceBase)
                    AddPricingHistory("Polyflex Strip", cumPriceBase, lastDigit, -1, -1, -1, "=", 71571, UnitPriceEach, False)
                End If
                If (oWindowInfo.iPType <> ProductTypes.PT_Sidelite) AndAlso (oWindowInfo.QV26_UnitType_SwingOrientationAnswer = "Inswing") AndAlso (IsVisible(oWindowInfo.Q26_UnitType_SwingOrientation)) AndAlso (oWindowInfo.QV27_Frame_PolyflexStripAnswer = "Polyflex Strip") AndAlso (IsVisible(oWindowInfo.Q27_Frame_PolyflexStrip)) Then
                    ' Non-sidelite windows with visible "Inswing" and "Polyflex Strip" answers get
                    ' 46.
                    cumPriceBase = 0
                    cumPriceBase += 46
                    UnitPriceEach = cumPriceBase
                    oPriceMod.SetPriceModValue("Polyflex Strip", cumPriceBase)
                    AddPricingHistory("Polyflex Strip", cumPriceBase, lastDigit, -1, -1, -1, "=", 71572, UnitPriceEach, False)
                End If
                If (oWindowInfo.iPType = ProductTypes.PT_Sidelite) AndAlso (oWindowInfo.QV26_UnitType_SwingOrientationAnswer = "Inswing") AndAlso (IsVisible(oWindowInfo.Q26_UnitType_SwingOrientation)) AndAlso (oWindowInfo.QV27_Frame_PolyflexStripAnswer = "Polyflex Strip") AndAlso (IsVisible(oWindowInfo.Q27_Frame_PolyflexStrip)) Then
                    ' Sidelites with the same answers get 30. The two tests split on PT_Sidelite,
                    ' so at most one of them replaces the 0.
                    cumPriceBase = 0
                    cumPriceBase += 30
                    UnitPriceEach = cumPriceBase
                    oPriceMod.SetPriceModValue("Polyflex Strip", cumPriceBase)
                    AddPricingHistory("Polyflex Strip", cumPriceBase, lastDigit, -1, -1, -1, "=", 71573, UnitPriceEach, False)
                End If


            Next

            ' Last common pass, for the PVC and aluminum exterior capping charges.
            oWindowInfo = lWinInfos(0)
            oGrilleAppInfo = lGaInfos(0)
            oWindowSetInfo = lWsInfos(0)

            ' Apply charges to the common price mod
            ' Common Price Mods
            ' PVC Exterior Capping - Jamb Less Than 4D or Greater Than 4D and None - Per Case
            ' Exterior Capping - PVC - 1 1/4" Jamb - Per Case
            If oWindowInfo.iPType <> ProductTypes.PT_WINDOW AndAlso oWindowInfo.QV17_Frame_FrameThicknessAnswer = "1 1/4""" AndAlso IsVisible(oWindowInfo.Q17_Frame_FrameThickness) AndAlso Not (oWindowInfo.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") AndAlso Not (oWindowInfo.QV4_Frame_JambWidthAnswer = "Unanswered") AndAlso oWindowInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC" AndAlso IsVisible(oWindowInfo.Q25_Frame_ExteriorFrameMaterial) OrElse _
                  oWindowInfo.iPType <> ProductTypes.PT_WINDOW AndAlso oWindowInfo.QV17_Frame_FrameThicknessAnswer = "1 1/4""" AndAlso IsVisible(oWindowInfo.Q17_Frame_FrameThickness) AndAlso oWindowInfo.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso oWindowInfo.QV28_Frame_CustomExteriorJambExtensionDepthFloatValue <= 0 AndAlso oWindowInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC" AndAlso IsVisible(oWindowInfo.Q25_Frame_ExteriorFrameMaterial) Then
                ' IsFrameExtended is evaluated lazily against the common mod, only when a capping
                ' condition holds, and cached on wrapProps so the later capping blocks reuse it.
                ' This block covers a visible 1 1/4 inch thickness with visible PVC exterior
                ' material. That pairs with either a regular answered jamb, or a jamb extension
                ' whose custom exterior depth is 0 or less. An extended frame gets no PVC capping
                ' charge.
                If (wrapProps.CFNotSet_IsFrameExtended) Then
                    wrapProps.CF_IsFrameExtended = CustomCondition("IsFrameExtended", New CustomPricingConditionParam(m_CommonPriceMods, m_iPriceBookID))
                    wrapProps.CFNotSet_IsFrameExtended = False
                End If
                If Not (wrapProps.CF_IsFrameExtended) Then

                    ' 1 1/4 inch frames use the "Ext Capping - PVC 1 1_4" lookup, keyed by base
                    ' type and configuration.
                    configuratorOption_ = CStr(oWindowInfo.iBasePType)
                    configuratorSubOption_ = CStr(oWindowInfo.iPConf)
                    configuratorOptionName_ = "Ext Capping - PVC 1 1_4"
                    cumPriceBase = DataAccess.LookupPricingAttr(configuratorOptionName_, "0", configuratorOption_, configuratorSubOption_, m_iPriceBookID)
                    UnitPriceEach = cumPriceBase
                    m_CommonPriceMods.SetPriceModValue("PVC Exterior Capping", cumPriceBase)
                    AddPricingHistory("PVC Exterior Capping", cumPriceBase, -1, -1, -1, -1, "=", 71174, UnitPriceEach, False)
                End If
            End If
            ' PVC Exterior Capping - Jamb Less Than 4D or Greater Than 4D and None - Per Case
            ' Exterior Capping - PVC - 1 1/2" Jamb and thicker - Per Case
            If oWindowInfo.iPType <> ProductTypes.PT_WINDOW AndAlso oWindowInfo.QV17_Frame_FrameThicknessAnswer <> "1 1/4""" AndAlso IsVisible(oWindowInfo.Q17_Frame_FrameThickness) AndAlso Not (oWindowInfo.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") AndAlso Not (oWindowInfo.QV4_Frame_JambWidthAnswer = "Unanswered") AndAlso oWindowInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC" AndAlso IsVisible(oWindowInfo.Q25_Frame_ExteriorFrameMaterial) OrElse _
                  oWindowInfo.iPType <> ProductTypes.PT_WINDOW AndAlso oWindowInfo.QV17_Frame_FrameThicknessAnswer <> "1 1/4""" AndAlso IsVisible(oWindowInfo.Q17_Frame_FrameThickness) AndAlso oWindowInfo.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso oWindowInfo.QV28_Frame_CustomExteriorJambExtensionDepthFloatValue <= 0 AndAlso oWindowInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC" AndAlso IsVisible(oWindowInfo.Q25_Frame_ExteriorFrameMaterial) Then
                ' Same cached frame-extension check, for the block whose thickness test is
                ' not-equal to 1 1/4 inch.
                If (wrapProps.CFNotSet_IsFrameExtended) Then
                    wrapProps.CF_IsFrameExtended = CustomCondition("IsFrameExtended", New CustomPricingConditionParam(m_CommonPriceMods, m_iPriceBookID))
                    wrapProps.CFNotSet_IsFrameExtended = False
                End If
                If Not (wrapProps.CF_IsFrameExtended) Then

                    ' Any other visible thickness uses the thicker table. Both PVC blocks write
                    ' "PVC Exterior Capping", but their thickness tests exclude each other.
                    configuratorOption_ = CStr(oWindowInfo.iBasePType)
                    configuratorSubOption_ = CStr(oWindowInfo.iPConf)
                    configuratorOptionName_ = "Ext Capping - PVC 1 1_2 and thicker"
                    cumPriceBase = DataAccess.LookupPricingAttr(configuratorOptionName_, "0", configuratorOption_, configuratorSubOption_, m_iPriceBookID)
                    UnitPriceEach = cumPriceBase
                    m_CommonPriceMods.SetPriceModValue("PVC Exterior Capping", cumPriceBase)
                    AddPricingHistory("PVC Exterior Capping", cumPriceBase, -1, -1, -1, -1, "=", 72295, UnitPriceEach, False)
                End If
            End If


            ' Aluminum Exterior Capping - White ALUM - Per Case
            bFound = oWindowInfo.iPType <> ProductTypes.PT_WINDOW AndAlso Not (oWindowInfo.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") AndAlso Not (oWindowInfo.QV4_Frame_JambWidthAnswer = "Unanswered") AndAlso oWindowInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside" AndAlso IsVisible(oWindowInfo.Q25_Frame_ExteriorFrameMaterial)
            ' First alternative: aluminum capped outside on a regular, answered jamb. It stays
            ' true only when the frame is not extended, evaluating and caching IsFrameExtended if
            ' no earlier block has.
            If bFound Then
                If (wrapProps.CFNotSet_IsFrameExtended) Then
                    wrapProps.CF_IsFrameExtended = CustomCondition("IsFrameExtended", New CustomPricingConditionParam(m_CommonPriceMods, m_iPriceBookID))
                    wrapProps.CFNotSet_IsFrameExtended = False
                End If
                bFound = Not (wrapProps.CF_IsFrameExtended)
            End If
            ' If the first alternative failed for any reason, including an extended frame, the
            ' jamb-extension alternative is tried. It needs the extension option, a "Custom"
            ' extension width and an exterior extension width of "None". This alternative is not
            ' gated by IsFrameExtended.
            If Not bFound Then
                bFound = oWindowInfo.iPType <> ProductTypes.PT_WINDOW AndAlso oWindowInfo.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso Not (oWindowInfo.QV4_Frame_JambWidthAnswer = "Unanswered") AndAlso oWindowInfo.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso oWindowInfo.QV30_Frame_CustomExteriorJambExtensionWidthAnswer = "None" AndAlso oWindowInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside" AndAlso IsVisible(oWindowInfo.Q25_Frame_ExteriorFrameMaterial)
            End If
            If bFound Then
                ' Either alternative leads to the same lookup in the white aluminum table, keyed
                ' by base type and configuration.
                configuratorOption_ = CStr(oWindowInfo.iBasePType)
                configuratorSubOption_ = CStr(oWindowInfo.iPConf)
                configuratorOptionName_ = "Ext Capping - White ALUM"
                cumPriceBase = DataAccess.LookupPricingAttr(configuratorOptionName_, "0", configuratorOption_, configuratorSubOption_, m_iPriceBookID)
                UnitPriceEach = cumPriceBase
                m_CommonPriceMods.SetPriceModValue("Aluminum Exterior Capping", cumPriceBase)
                AddPricingHistory("Aluminum Exterior Capping", cumPriceBase, -1, -1, -1, -1, "=", 71175, UnitPriceEach, False)
            End If


        '''' END OF MFG SPECIFIC CODE ''''


    End Sub

End Class
