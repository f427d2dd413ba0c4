' Decides, one assembly instruction at a time, whether the instruction stays in a window's bill of
' materials. Each Case method reads answers and product data through a new WindowInfo wrapper
' built around the source window. Every method starts from inclusion and runs its conditions from
' top to bottom. Each condition that matches overwrites the running result, so the last match
' decides. Each match also records an entry through AddHistoryLogEntryFilterRule, passing its own
' number, the new result as text, the assembly and instruction IDs, two -1 values, and whether it
' was an inclusion or an exclusion. The methods are private and none of them calls another.
Imports WeltaRia.Interface
Imports System.Text.RegularExpressions

Partial Public Class GeneratedScript_BillOfMaterials : Inherits NonCS_BillOfMaterials

#Region "CSAssemblyInstructionFiltering"

    ''' <summary>
    ''' Excluded by default, included when the brickmould or nail fin question has any answer other
    ''' than "Unanswered" or "None", and excluded again for iSeriesID 20 whatever that answer is.
    ''' Example: an answered question with iSeriesID 20 logs an exclusion, an inclusion and an
    ''' exclusion, then returns False.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case476(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim Include As Boolean = True
        With New WindowInfo_WNAIE476(SourceWindow)

            ' This unconditional block makes exclusion the real default and always writes one
            ' exclusion entry, so every call logs at least one line.
            If True Then
                Include = False
                Me.AddHistoryLogEntryFilterRule(28222, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclusion, BomHistoryTargets.Instruction)
            End If

            ' Both tests must fail before the instruction is included, so an unanswered question
            ' and an explicit "None" both leave it excluded.
            If (Not .QV2_Frame_BrickmouldorNailFinAnswer = "Unanswered" AndAlso Not .QV2_Frame_BrickmouldorNailFinAnswer = "None") Then
                Include = True
                Me.AddHistoryLogEntryFilterRule(28226, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Inclusion, BomHistoryTargets.Instruction)
            End If

            ' This test sits after the inclusion test so that it overrides it. If it came first,
            ' an answered brickmould question would include series 20 windows again.
            If (.iSeriesID = 20) Then
                Include = False
                Me.AddHistoryLogEntryFilterRule(70660, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclusion, BomHistoryTargets.Instruction)
            End If

        End With

        ' Returns the value set by the last matching condition, and the entries logged for the
        ' earlier, overridden conditions stay in the log.
        Return Include
    End Function

    ''' <summary>
    ''' Excluded unless the sill is extended to sit the brickmould or the extension length is flush
    ''' with it, and either inclusion is overridden when the brickmould is loose. Example: an
    ''' extended sill with "Loose Brickmould" gives False, then True, then False, logs three entries
    ''' and returns False.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case663(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim Include As Boolean = True
        With New WindowInfo_WNAIE663(SourceWindow)

            If True Then
                Include = False
                Me.AddHistoryLogEntryFilterRule(56279, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclusion, BomHistoryTargets.Instruction)
            End If

            If (.QV2_Frame_SillExtendedtositbrickmouldAnswer = "Sill extended to sit brickmould") Then
                Include = True
                Me.AddHistoryLogEntryFilterRule(56278, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Inclusion, BomHistoryTargets.Instruction)
            End If

            ' This test is independent of the one before it. Both can match, each logs its own
            ' inclusion entry, and the result stays True.
            If (.QV3_Frame_SillExtensionLengthAnswer = "Flush With Brickmould") Then
                Include = True
                Me.AddHistoryLogEntryFilterRule(57814, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Inclusion, BomHistoryTargets.Instruction)
            End If

            ' This is the last test, so a loose brickmould excludes the instruction whatever the
            ' sill answers were.
            If (.QV4_Frame_BrickmouldInstallationAnswer = "Loose Brickmould") Then
                Include = False
                Me.AddHistoryLogEntryFilterRule(60283, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclusion, BomHistoryTargets.Instruction)
            End If

        End With

        Return Include
    End Function

    ''' <summary>
    ''' Uses the same three steps as Case476: exclusion by default, inclusion when the brickmould or
    ''' nail fin question is answered, and exclusion for iSeriesID 20. It logs different numbers and
    ''' reads through its own WindowInfo type.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case475(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim Include As Boolean = True
        With New WindowInfo_WNAIE475(SourceWindow)

            If True Then
                Include = False
                Me.AddHistoryLogEntryFilterRule(28227, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclusion, BomHistoryTargets.Instruction)
            End If

            If (Not .QV2_Frame_BrickmouldorNailFinAnswer = "Unanswered" AndAlso Not .QV2_Frame_BrickmouldorNailFinAnswer = "None") Then
                Include = True
                Me.AddHistoryLogEntryFilterRule(28230, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Inclusion, BomHistoryTargets.Instruction)
            End If

            If (.iSeriesID = 20) Then
                Include = False
                Me.AddHistoryLogEntryFilterRule(70661, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclusion, BomHistoryTargets.Instruction)
            End If

        End With

        Return Include
    End Function

    ''' <summary>
    ''' Chooses which panel's answers to read by product type. Thermal barrier doors are judged on
    ''' their sidelite caming and glass family answers, and every other product type on its door
    ''' panel answers. The instruction starts excluded, is included when caming options were given,
    ''' and is excluded again for the listed glass families.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case302(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim Include As Boolean = True
        With New WindowInfo_WNAIE302(SourceWindow)

            If True Then
                Include = False
                Me.AddHistoryLogEntryFilterRule(28175, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclusion, BomHistoryTargets.Instruction)
            End If

            ' Each half of the OrElse is guarded by the opposite product-type test, so only one
            ' half can be true for a given window. Any caming answer other than "N/A" or
            ' "Unanswered" includes the instruction.
            If (.iPType <> ProductTypes.ThermalBarrierDoor AndAlso .QV2_DoorPanel_CamingOptionsAnswer <> "N/A" AndAlso .QV2_DoorPanel_CamingOptionsAnswer <> "Unanswered") OrElse
               (.iPType = ProductTypes.ThermalBarrierDoor AndAlso .QV4_SidelitePanel_SideliteCamingOptionsAnswer <> "Unanswered" AndAlso .QV4_SidelitePanel_SideliteCamingOptionsAnswer <> "N/A") Then
                Include = True
                Me.AddHistoryLogEntryFilterRule(28182, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Inclusion, BomHistoryTargets.Instruction)
            End If

            ' This test runs after the caming test, so a matching glass family wins. Example: a
            ' non-thermal-barrier door with caming answered and glass family "No Glass" goes
            ' False, True, False and returns False. The door list has six values and the sidelite
            ' list five, and "Standard Quick Ship" is checked only on the door side.
            If (.iPType <> ProductTypes.ThermalBarrierDoor AndAlso .QV5_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") OrElse
               (.iPType <> ProductTypes.ThermalBarrierDoor AndAlso .QV5_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") OrElse
               (.iPType <> ProductTypes.ThermalBarrierDoor AndAlso .QV5_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass") OrElse
               (.iPType <> ProductTypes.ThermalBarrierDoor AndAlso .QV5_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line") OrElse
               (.iPType <> ProductTypes.ThermalBarrierDoor AndAlso .QV5_DoorPanel_DoorGlassFamilyAnswer = "Standard Quick Ship") OrElse
               (.iPType <> ProductTypes.ThermalBarrierDoor AndAlso .QV5_DoorPanel_DoorGlassFamilyAnswer = "No Glass") OrElse
               (.iPType = ProductTypes.ThermalBarrierDoor AndAlso .QV6_SidelitePanel_SideliteGlassFamilyAnswer = "Unanswered") OrElse
               (.iPType = ProductTypes.ThermalBarrierDoor AndAlso .QV6_SidelitePanel_SideliteGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") OrElse
               (.iPType = ProductTypes.ThermalBarrierDoor AndAlso .QV6_SidelitePanel_SideliteGlassFamilyAnswer = "Standard Complete Line") OrElse
               (.iPType = ProductTypes.ThermalBarrierDoor AndAlso .QV6_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass") OrElse
               (.iPType = ProductTypes.ThermalBarrierDoor AndAlso .QV6_SidelitePanel_SideliteGlassFamilyAnswer = "Bore No Glass") Then
                Include = False
                Me.AddHistoryLogEntryFilterRule(49139, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclusion, BomHistoryTargets.Instruction)
            End If

        End With

        Return Include
    End Function

    ''' <summary>
    ''' Keeps the instruction only when sBasePType contains "Sliding" in any letter case, compared
    ''' under the invariant culture. A null or empty value is excluded, and OrElse short-circuits so
    ''' that IndexOf is never called on null. Example: "Patio sliding" returns True with no entry,
    ''' while "Casement" returns False with one entry.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case827(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim Include As Boolean = True
        With New WindowInfo_WNAIE827(SourceWindow)

            If (String.IsNullOrEmpty(.sBasePType) OrElse .sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) < 0) Then
                Include = False
                Me.AddHistoryLogEntryFilterRule(69131, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclusion, BomHistoryTargets.Instruction)
            End If

        End With

        Return Include
    End Function

    ''' <summary>
    ''' Has no inclusion step. The instruction stays included unless one of three exclusions
    ''' matches, and each matching exclusion adds its own entry, so one call can log up to three.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1048(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim Include As Boolean = True
        With New WindowInfo_WNAIE1048(SourceWindow)

            If (.iPType = ProductTypes.VerticalSlider) Then
                Include = False
                Me.AddHistoryLogEntryFilterRule(80224, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclusion, BomHistoryTargets.Instruction)
            End If

            ' Thermal barrier doors are checked on the sidelite glass family, and all other
            ' product types on the door glass family. Any of the listed no-glass or cut-out
            ' answers excludes the instruction.
            If (.iPType = ProductTypes.ThermalBarrierDoor AndAlso .QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") OrElse
               (.iPType <> ProductTypes.ThermalBarrierDoor AndAlso .QV4_DoorPanel_DoorGlassFamilyAnswer = "No Glass") OrElse
               (.iPType <> ProductTypes.ThermalBarrierDoor AndAlso .QV4_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass") OrElse
               (.iPType <> ProductTypes.ThermalBarrierDoor AndAlso .QV4_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") OrElse
               (.iPType = ProductTypes.ThermalBarrierDoor AndAlso .QV2_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass") OrElse
               (.iPType = ProductTypes.ThermalBarrierDoor AndAlso .QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Bore No Glass") Then
                Include = False
                Me.AddHistoryLogEntryFilterRule(80225, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclusion, BomHistoryTargets.Instruction)
            End If

            ' Excludes every unit type answer except "Complete Unit" and "Slab Only".
            If (Not .QV6_UnitType_UnitTypeAnswer = "Complete Unit" AndAlso Not .QV6_UnitType_UnitTypeAnswer = "Slab Only") Then
                Include = False
                Me.AddHistoryLogEntryFilterRule(80226, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclusion, BomHistoryTargets.Instruction)
            End If

        End With

        Return Include
    End Function

    ''' <summary>
    ''' Excludes the instruction when slab prep for a door closer or panic bar is "Unanswered" or
    ''' "None". It also excludes it when the assembly is 17, 30, 31 or 32 and either the "AcI621Cf"
    ''' or the "AcI621Csa" custom condition returns True. Any other assembly ID leaves Matched False
    ''' and skips both custom conditions.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case409(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim Include As Boolean = True
        With New WindowInfo_WNAIE409(SourceWindow)

            If (.QV2_Hardware_SlabPrepforDoorCloserPanicBarAnswer = "Unanswered" OrElse .QV2_Hardware_SlabPrepforDoorCloserPanicBarAnswer = "None") Then
                Include = False
                Me.AddHistoryLogEntryFilterRule(45424, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclusion, BomHistoryTargets.Instruction)
            End If

            ' For a listed assembly ID, the Cf condition is tested first and Csa is tested only if
            ' Cf returned False. The later blocks compare against different IDs, so for one call
            ' at most these two conditions are evaluated.
            Dim Matched As Boolean = (AssemblyID = 17)
            If Matched Then
                ' The CFNotSet flags compute each condition once and keep the result on the
                ' wrapper. The wrapper is created new in this call, so the stored value lasts only
                ' for this call.
                If .CFNotSet_AcI621Cf Then
                    .CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_AcI621Cf = False
                End If
                Matched = .CF_AcI621Cf
            End If
            ' Each following block runs only while nothing has matched yet, so together the blocks
            ' act as an OR over the ID and condition pairs.
            If Not Matched Then
                Matched = (AssemblyID = 17)
                If Matched Then
                    If .CFNotSet_AcI621Csa Then
                        .CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_AcI621Csa = False
                    End If
                    Matched = .CF_AcI621Csa
                End If
            End If
            If Not Matched Then
                Matched = (AssemblyID = 30)
                If Matched Then
                    If .CFNotSet_AcI621Cf Then
                        .CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_AcI621Cf = False
                    End If
                    Matched = .CF_AcI621Cf
                End If
            End If
            If Not Matched Then
                Matched = (AssemblyID = 30)
                If Matched Then
                    If .CFNotSet_AcI621Csa Then
                        .CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_AcI621Csa = False
                    End If
                    Matched = .CF_AcI621Csa
                End If
            End If
            If Not Matched Then
                Matched = (AssemblyID = 31)
                If Matched Then
                    If .CFNotSet_AcI621Cf Then
                        .CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_AcI621Cf = False
                    End If
                    Matched = .CF_AcI621Cf
                End If
            End If
            If Not Matched Then
                Matched = (AssemblyID = 31)
                If Matched Then
                    If .CFNotSet_AcI621Csa Then
                        .CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_AcI621Csa = False
                    End If
                    Matched = .CF_AcI621Csa
                End If
            End If
            If Not Matched Then
                Matched = (AssemblyID = 32)
                If Matched Then
                    If .CFNotSet_AcI621Cf Then
                        .CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_AcI621Cf = False
                    End If
                    Matched = .CF_AcI621Cf
                End If
            End If
            If Not Matched Then
                Matched = (AssemblyID = 32)
                If Matched Then
                    If .CFNotSet_AcI621Csa Then
                        .CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_AcI621Csa = False
                    End If
                    Matched = .CF_AcI621Csa
                End If
            End If

            ' A matched custom condition excludes the instruction even if the answer check left it
            ' included. When both exclusions apply, both are logged.
            If Matched Then
                Include = False
                Me.AddHistoryLogEntryFilterRule(45432, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclusion, BomHistoryTargets.Instruction)
            End If

        End With

        Return Include
    End Function

    ''' <summary>
    ''' Keeps the instruction only when the brickmould paint colour answer is one of the three
    ''' listed colour-match choices. Any other answer excludes it and writes one entry.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1068(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim Include As Boolean = True
        With New WindowInfo_WNAIE1068(SourceWindow)

            ' Each comparison is negated and joined by AndAlso, so the instruction is excluded
            ' only when the answer differs from all three values. Matching any one keeps the
            ' default True and logs nothing.
            If (Not .QV2_ColorFinish_BrickmouldPaintColorsAnswer = "Color match" AndAlso Not .QV2_ColorFinish_BrickmouldPaintColorsAnswer = "Other Gentek Color" AndAlso Not .QV2_ColorFinish_BrickmouldPaintColorsAnswer = "Reproduction of Color Match") Then
                Include = False
                Me.AddHistoryLogEntryFilterRule(82829, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclusion, BomHistoryTargets.Instruction)
            End If

        End With

        Return Include
    End Function

    ''' <summary>
    ''' Applies the same three-value colour-match rule as Case1068 to the paint colour answer, with
    ''' its own logged number.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1067(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim Include As Boolean = True
        With New WindowInfo_WNAIE1067(SourceWindow)

            If (Not .QV2_ColorFinish_PaintColorAnswer = "Color match" AndAlso Not .QV2_ColorFinish_PaintColorAnswer = "Other Gentek Color" AndAlso Not .QV2_ColorFinish_PaintColorAnswer = "Reproduction of Color Match") Then
                Include = False
                Me.AddHistoryLogEntryFilterRule(82799, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclusion, BomHistoryTargets.Instruction)
            End If

        End With

        Return Include
    End Function

    ''' <summary>
    ''' Applies the same colour-match rule to the exterior colour answer. When it does not match,
    ''' exclusion is the only possible result.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1065(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim Include As Boolean = True
        With New WindowInfo_WNAIE1065(SourceWindow)

            If (Not .QV2_ColorFinish_ExteriorColorAnswer = "Color match" AndAlso Not .QV2_ColorFinish_ExteriorColorAnswer = "Other Gentek Color" AndAlso Not .QV2_ColorFinish_ExteriorColorAnswer = "Reproduction of Color Match") Then
                Include = False
                Me.AddHistoryLogEntryFilterRule(82801, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclusion, BomHistoryTargets.Instruction)
            End If

        End With

        Return Include
    End Function

    ''' <summary>
    ''' Applies the same colour-match rule to the exterior frame paint colour answer.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1074(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim Include As Boolean = True
        With New WindowInfo_WNAIE1074(SourceWindow)

            If (Not .QV2_ColorFinish_ExteriorFramePaintColorsAnswer = "Color match" AndAlso Not .QV2_ColorFinish_ExteriorFramePaintColorsAnswer = "Other Gentek Color" AndAlso Not .QV2_ColorFinish_ExteriorFramePaintColorsAnswer = "Reproduction of Color Match") Then
                Include = False
                Me.AddHistoryLogEntryFilterRule(82804, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclusion, BomHistoryTargets.Instruction)
            End If

        End With

        Return Include
    End Function

    ''' <summary>
    ''' Applies the same colour-match rule to the exterior glass moulding paint colour answer,
    ''' logging one exclusion entry when none of the three values matches.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1072(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim Include As Boolean = True
        With New WindowInfo_WNAIE1072(SourceWindow)

            If (Not .QV2_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer = "Color match" AndAlso Not .QV2_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer = "Other Gentek Color" AndAlso Not .QV2_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer = "Reproduction of Color Match") Then
                Include = False
                Me.AddHistoryLogEntryFilterRule(82828, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Exclusion, BomHistoryTargets.Instruction)
            End If

        End With

        Return Include
    End Function

#End Region

End Class
