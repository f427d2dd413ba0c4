' Decides, per source window, whether a given assembly and instruction stay in the bill of
' materials, with one private function per filter case. Each function wraps the window in a
' case-specific WindowInfo object and reads that object's question answers and product types.
' Named custom conditions are evaluated through CustomCondition only when first needed, and the
' result is kept in a CF_ member guarded by a CFNotSet_ flag. A function starts from inclusion;
' any rule that matches clears IsIncludedInBOM and records its rule number with
' AddHistoryLogEntryFilterRule. No rule sets inclusion back on, so one matching rule is enough to
' drop the item.
Imports WeltaRia.DataAccessInterface.PMEData
Imports ZALDETIA.Data
Imports Microsoft.Office.Interop
Imports ZALDETIA.Data.DataAccessInterface
Imports WeltaRia.Interface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials

#Region "BOM Filtering"

    '! Add Assembly & Instruction Filtering Macros
    Private Function CSAssemblyInstructionFiltering_Case242(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        ' Starts True and is only ever set to False. The rules below are checked independently, so
        ' several can match in one call and each writes its own history entry.
        Dim IsIncludedInBOM As Boolean = True
        ' Holds the running result of each OR-chain of alternatives below. It is reassigned at the
        ' start of each chain, so one rule's outcome never carries into the next rule.
        Dim IsFilteredOut As Boolean
        ' Every dotted member inside this block, including the cached custom-condition results,
        ' comes from this window info object.
        With New WindowInfo_WNAIE242(SourceWindow)
            ' Screen rule: an answer that is none of the four listed screen options excludes the
            ' item whatever the assembly. In VB string comparison Nothing equals an empty string,
            ' so a missing answer also excludes it.
            If (.QV2_Screen_ScreenOptionAnswer <> "One Screen" AndAlso .QV2_Screen_ScreenOptionAnswer <> "Two Screens" AndAlso .QV2_Screen_ScreenOptionAnswer <> "Two Sliding Screens" AndAlso .QV2_Screen_ScreenOptionAnswer <> "One Sliding Screen") Then
                IsIncludedInBOM = False
                ' Logged as rule 9260, a filtered-out assembly. Every rule in this file uses the
                ' same argument shape, with -1 in the two slots after the IDs.
                Me.AddHistoryLogEntryFilterRule(9260, IsIncludedInBOM, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ModifiedFilteredOutAssembly, BomHistoryTargets.Assembly)
            End If

            ' Rule 26816 is an OR of ten alternatives, tried in order until one matches. Assembly
            ' 15 matches if A11I519Cf or A11I519Csa holds. Assembly 16 matches if one of A11I517C1
            ' to C4 holds together with one of its paired A11I519 to A11I522 conditions.
            IsFilteredOut = (AssemblyID = 15)
            If IsFilteredOut Then
                ' CustomCondition is called only while the NotSet flag is True, and the flag is
                ' then cleared. Later alternatives that test the same condition read the stored
                ' CF_ value instead of calling again.
                If .CFNotSet_A11I519Cf Then
                    .CF_A11I519Cf = CustomCondition("A11I519Cf", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I519Cf = False
                End If
                ' The alternative's result becomes the condition value. For an assembly ID other
                ' than 15 this chain result stays False here.
                IsFilteredOut = .CF_A11I519Cf
            End If
            ' Each later block runs only while no earlier alternative matched, so the first match
            ' ends the chain.
            If Not IsFilteredOut Then
                IsFilteredOut = (AssemblyID = 15)
                If IsFilteredOut Then
                    If .CFNotSet_A11I519Csa Then
                        .CF_A11I519Csa = CustomCondition("A11I519Csa", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I519Csa = False
                    End If
                    IsFilteredOut = .CF_A11I519Csa
                End If
            End If
            If Not IsFilteredOut Then
                ' Assembly 16 needs two conditions in sequence. The second test runs only when the
                ' first gave True, which makes each of these blocks an AND of its pair.
                IsFilteredOut = (AssemblyID = 16)
                If IsFilteredOut Then
                    If .CFNotSet_A11I517C1 Then
                        .CF_A11I517C1 = CustomCondition("A11I517C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I517C1 = False
                    End If
                    ' Example: assembly 16 with A11I517C1 True and A11I519Csa False ends this
                    ' block False. The next block re-tests assembly 16, reuses the cached
                    ' A11I517C1 without another call, and only then evaluates A11I519Cf.
                    IsFilteredOut = .CF_A11I517C1
                End If
                If IsFilteredOut Then
                    If .CFNotSet_A11I519Csa Then
                        .CF_A11I519Csa = CustomCondition("A11I519Csa", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I519Csa = False
                    End If
                    IsFilteredOut = .CF_A11I519Csa
                End If
            End If
            If Not IsFilteredOut Then
                ' Same A11I517C1 gate as the previous block, now paired with A11I519Cf.
                IsFilteredOut = (AssemblyID = 16)
                If IsFilteredOut Then
                    If .CFNotSet_A11I517C1 Then
                        .CF_A11I517C1 = CustomCondition("A11I517C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I517C1 = False
                    End If
                    IsFilteredOut = .CF_A11I517C1
                End If
                If IsFilteredOut Then
                    If .CFNotSet_A11I519Cf Then
                        .CF_A11I519Cf = CustomCondition("A11I519Cf", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I519Cf = False
                    End If
                    IsFilteredOut = .CF_A11I519Cf
                End If
            End If
            If Not IsFilteredOut Then
                ' A11I517C2 pairs first with A11I520Csa, and in the next block with A11I520Cf.
                IsFilteredOut = (AssemblyID = 16)
                If IsFilteredOut Then
                    If .CFNotSet_A11I517C2 Then
                        .CF_A11I517C2 = CustomCondition("A11I517C2", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I517C2 = False
                    End If
                    IsFilteredOut = .CF_A11I517C2
                End If
                If IsFilteredOut Then
                    If .CFNotSet_A11I520Csa Then
                        .CF_A11I520Csa = CustomCondition("A11I520Csa", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I520Csa = False
                    End If
                    IsFilteredOut = .CF_A11I520Csa
                End If
            End If
            If Not IsFilteredOut Then
                IsFilteredOut = (AssemblyID = 16)
                If IsFilteredOut Then
                    If .CFNotSet_A11I517C2 Then
                        .CF_A11I517C2 = CustomCondition("A11I517C2", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I517C2 = False
                    End If
                    IsFilteredOut = .CF_A11I517C2
                End If
                If IsFilteredOut Then
                    If .CFNotSet_A11I520Cf Then
                        .CF_A11I520Cf = CustomCondition("A11I520Cf", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I520Cf = False
                    End If
                    IsFilteredOut = .CF_A11I520Cf
                End If
            End If
            If Not IsFilteredOut Then
                ' A11I517C3 pairs with A11I521Cf first, then A11I521Csa, the reverse of the C1 and
                ' C2 order. The OR result is the same either way; only the order in which the
                ' conditions are evaluated changes.
                IsFilteredOut = (AssemblyID = 16)
                If IsFilteredOut Then
                    If .CFNotSet_A11I517C3 Then
                        .CF_A11I517C3 = CustomCondition("A11I517C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I517C3 = False
                    End If
                    IsFilteredOut = .CF_A11I517C3
                End If
                If IsFilteredOut Then
                    If .CFNotSet_A11I521Cf Then
                        .CF_A11I521Cf = CustomCondition("A11I521Cf", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I521Cf = False
                    End If
                    IsFilteredOut = .CF_A11I521Cf
                End If
            End If
            If Not IsFilteredOut Then
                IsFilteredOut = (AssemblyID = 16)
                If IsFilteredOut Then
                    If .CFNotSet_A11I517C3 Then
                        .CF_A11I517C3 = CustomCondition("A11I517C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I517C3 = False
                    End If
                    IsFilteredOut = .CF_A11I517C3
                End If
                If IsFilteredOut Then
                    If .CFNotSet_A11I521Csa Then
                        .CF_A11I521Csa = CustomCondition("A11I521Csa", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I521Csa = False
                    End If
                    IsFilteredOut = .CF_A11I521Csa
                End If
            End If
            If Not IsFilteredOut Then
                ' A11I517C4 pairs with A11I522Csa, and in the next block with A11I522Cf.
                IsFilteredOut = (AssemblyID = 16)
                If IsFilteredOut Then
                    If .CFNotSet_A11I517C4 Then
                        .CF_A11I517C4 = CustomCondition("A11I517C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I517C4 = False
                    End If
                    IsFilteredOut = .CF_A11I517C4
                End If
                If IsFilteredOut Then
                    If .CFNotSet_A11I522Csa Then
                        .CF_A11I522Csa = CustomCondition("A11I522Csa", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I522Csa = False
                    End If
                    IsFilteredOut = .CF_A11I522Csa
                End If
            End If
            If Not IsFilteredOut Then
                IsFilteredOut = (AssemblyID = 16)
                If IsFilteredOut Then
                    If .CFNotSet_A11I517C4 Then
                        .CF_A11I517C4 = CustomCondition("A11I517C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I517C4 = False
                    End If
                    IsFilteredOut = .CF_A11I517C4
                End If
                If IsFilteredOut Then
                    If .CFNotSet_A11I522Cf Then
                        .CF_A11I522Cf = CustomCondition("A11I522Cf", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I522Cf = False
                    End If
                    IsFilteredOut = .CF_A11I522Cf
                End If
            End If
            ' Any matching alternative drops the item and logs rule 26816.
            If IsFilteredOut Then
                IsIncludedInBOM = False
                Me.AddHistoryLogEntryFilterRule(26816, IsIncludedInBOM, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ModifiedFilteredOutAssembly, BomHistoryTargets.Assembly)
            End If

            ' Rule 26863 uses no custom condition. It reads ShortDescriptionIDList from the class,
            ' not from the window info object, and excludes when ID 21 is present and the mulling
            ' construction answer is exactly Box to Box - Modular.
            If ShortDescriptionIDList.Contains(21) AndAlso .QV4_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular" Then
                IsIncludedInBOM = False
                Me.AddHistoryLogEntryFilterRule(26863, IsIncludedInBOM, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ModifiedFilteredOutAssembly, BomHistoryTargets.Assembly)
            End If

            ' Rule 57839 works the other way round: assemblies 29 and 164 are dropped when the
            ' condition for their swing orientation is False. That condition is A11I546C1 for
            ' Inswing and A11I546C2 for Outswing. Any other orientation answer leaves both
            ' assemblies in.
            IsFilteredOut = (AssemblyID = 29 AndAlso .QV5_UnitType_SwingOrientationAnswer = "Inswing")
            If IsFilteredOut Then
                If .CFNotSet_A11I546C1 Then
                    .CF_A11I546C1 = CustomCondition("A11I546C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I546C1 = False
                End If
                ' Not turns the condition into a requirement. Example: assembly 29, Inswing,
                ' A11I546C1 False gives IsFilteredOut True, so the item is excluded and logged
                ' under 57839.
                IsFilteredOut = Not .CF_A11I546C1
            End If
            If Not IsFilteredOut Then
                IsFilteredOut = (AssemblyID = 164 AndAlso .QV5_UnitType_SwingOrientationAnswer = "Inswing")
                If IsFilteredOut Then
                    If .CFNotSet_A11I546C1 Then
                        .CF_A11I546C1 = CustomCondition("A11I546C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I546C1 = False
                    End If
                    IsFilteredOut = Not .CF_A11I546C1
                End If
            End If
            If Not IsFilteredOut Then
                IsFilteredOut = (AssemblyID = 29 AndAlso .QV5_UnitType_SwingOrientationAnswer = "Outswing")
                If IsFilteredOut Then
                    If .CFNotSet_A11I546C2 Then
                        .CF_A11I546C2 = CustomCondition("A11I546C2", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I546C2 = False
                    End If
                    IsFilteredOut = Not .CF_A11I546C2
                End If
            End If
            If Not IsFilteredOut Then
                IsFilteredOut = (AssemblyID = 164 AndAlso .QV5_UnitType_SwingOrientationAnswer = "Outswing")
                If IsFilteredOut Then
                    If .CFNotSet_A11I546C2 Then
                        .CF_A11I546C2 = CustomCondition("A11I546C2", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I546C2 = False
                    End If
                    IsFilteredOut = Not .CF_A11I546C2
                End If
            End If
            ' Logs once for the whole chain, whichever of the four alternatives matched.
            If IsFilteredOut Then
                IsIncludedInBOM = False
                Me.AddHistoryLogEntryFilterRule(57839, IsIncludedInBOM, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ModifiedFilteredOutAssembly, BomHistoryTargets.Assembly)
            End If

            ' Rule 57841 mirrors the previous rule for assemblies 48 and 165 but swaps the
            ' pairing: Inswing requires A11I546C2 and Outswing requires A11I546C1.
            IsFilteredOut = (AssemblyID = 48 AndAlso .QV5_UnitType_SwingOrientationAnswer = "Inswing")
            If IsFilteredOut Then
                If .CFNotSet_A11I546C2 Then
                    .CF_A11I546C2 = CustomCondition("A11I546C2", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I546C2 = False
                End If
                IsFilteredOut = Not .CF_A11I546C2
            End If
            If Not IsFilteredOut Then
                IsFilteredOut = (AssemblyID = 165 AndAlso .QV5_UnitType_SwingOrientationAnswer = "Inswing")
                If IsFilteredOut Then
                    If .CFNotSet_A11I546C2 Then
                        .CF_A11I546C2 = CustomCondition("A11I546C2", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I546C2 = False
                    End If
                    IsFilteredOut = Not .CF_A11I546C2
                End If
            End If
            If Not IsFilteredOut Then
                IsFilteredOut = (AssemblyID = 48 AndAlso .QV5_UnitType_SwingOrientationAnswer = "Outswing")
                If IsFilteredOut Then
                    If .CFNotSet_A11I546C1 Then
                        .CF_A11I546C1 = CustomCondition("A11I546C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I546C1 = False
                    End If
                    IsFilteredOut = Not .CF_A11I546C1
                End If
            End If
            If Not IsFilteredOut Then
                IsFilteredOut = (AssemblyID = 165 AndAlso .QV5_UnitType_SwingOrientationAnswer = "Outswing")
                If IsFilteredOut Then
                    If .CFNotSet_A11I546C1 Then
                        .CF_A11I546C1 = CustomCondition("A11I546C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I546C1 = False
                    End If
                    IsFilteredOut = Not .CF_A11I546C1
                End If
            End If
            ' Logged as rule 57841. A call for assembly 48 or 165 is never affected by rule 57839,
            ' which names different assembly IDs.
            If IsFilteredOut Then
                IsIncludedInBOM = False
                Me.AddHistoryLogEntryFilterRule(57841, IsIncludedInBOM, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ModifiedFilteredOutAssembly, BomHistoryTargets.Assembly)
            End If

            ' Rule 57843 keeps assemblies 49 and 166 only when A11I546C3 holds, without looking at
            ' swing orientation. Rules 26816, 57839, 57841 and 57843 name disjoint assembly IDs,
            ' so for one AssemblyID at most one of them evaluates custom conditions.
            IsFilteredOut = (AssemblyID = 49)
            If IsFilteredOut Then
                If .CFNotSet_A11I546C3 Then
                    .CF_A11I546C3 = CustomCondition("A11I546C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I546C3 = False
                End If
                ' Example: assembly 166 skips this block and reaches the second alternative, where
                ' a False A11I546C3 excludes it.
                IsFilteredOut = Not .CF_A11I546C3
            End If
            If Not IsFilteredOut Then
                IsFilteredOut = (AssemblyID = 166)
                If IsFilteredOut Then
                    If .CFNotSet_A11I546C3 Then
                        .CF_A11I546C3 = CustomCondition("A11I546C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I546C3 = False
                    End If
                    IsFilteredOut = Not .CF_A11I546C3
                End If
            End If
            If IsFilteredOut Then
                IsIncludedInBOM = False
                Me.AddHistoryLogEntryFilterRule(57843, IsIncludedInBOM, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ModifiedFilteredOutAssembly, BomHistoryTargets.Assembly)
            End If
        End With
        ' True unless at least one rule above matched.
        Return IsIncludedInBOM
    End Function

    '! Add Assembly & Instruction Filtering Macros
    Private Function CSAssemblyInstructionFiltering_Case845(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        ' Single rule 69781: the item is kept only when the IsThisASliderDoor condition holds.
        ' AssemblyID is not tested, so the rule applies to every assembly that is routed to this
        ' case.
        Dim IsIncludedInBOM As Boolean = True
        With New WindowInfo_WNAIE845(SourceWindow)
            ' Uses the same NotSet flag pattern as Case242, although the condition is read only
            ' once here.
            If .CFNotSet_IsThisASliderDoor Then
                .CF_IsThisASliderDoor = CustomCondition("IsThisASliderDoor", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_IsThisASliderDoor = False
            End If
            ' A False condition excludes the item and logs rule 69781 with the passed assembly and
            ' instruction IDs.
            If (Not .CF_IsThisASliderDoor) Then
                IsIncludedInBOM = False
                Me.AddHistoryLogEntryFilterRule(69781, IsIncludedInBOM, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ModifiedFilteredOutAssembly, BomHistoryTargets.Assembly)
            End If
        End With
        ' False only when the slider door condition failed.
        Return IsIncludedInBOM
    End Function

    '! Add Assembly & Instruction Filtering Macros
    Private Function CSAssemblyInstructionFiltering_Case644(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        ' Rule 53307 drops the item for some product types, or when no listed screen option is
        ' chosen.
        Dim IsIncludedInBOM As Boolean = True
        With New WindowInfo_WNAIE644(SourceWindow)
            ' OrElse stops at the first True test. The CommercialDoor and AlumDoor checks read
            ' iPType, while the EntranceSystem check reads iBasePType. The screen clause repeats
            ' the four-answer list from rule 9260, so an unlisted, empty or missing answer
            ' excludes the item for any product type.
            If (.iPType = ProductTypes.CommercialDoor) OrElse _
             (.iPType = ProductTypes.AlumDoor) OrElse _
             (.iBasePType = ProductTypes.EntranceSystem) OrElse _
             (.QV2_Screen_ScreenOptionAnswer <> "One Screen" AndAlso .QV2_Screen_ScreenOptionAnswer <> "Two Screens" AndAlso .QV2_Screen_ScreenOptionAnswer <> "Two Sliding Screens" AndAlso .QV2_Screen_ScreenOptionAnswer <> "One Sliding Screen") Then
                IsIncludedInBOM = False
                ' Logs once, whichever of the four tests matched.
                Me.AddHistoryLogEntryFilterRule(53307, IsIncludedInBOM, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ModifiedFilteredOutAssembly, BomHistoryTargets.Assembly)
            End If
        End With
        ' True only when every product type test failed and the screen answer is one of the four
        ' listed options.
        Return IsIncludedInBOM
    End Function

#End Region

End Class
