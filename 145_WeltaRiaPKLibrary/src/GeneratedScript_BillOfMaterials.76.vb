' Decides, for one window and one assembly instruction at a time, whether that instruction stays
' in the bill of materials. Each private function wraps the source window, or its grille
' application, in its own per-case info object, then tests answers, series IDs and custom
' conditions against fixed values. Every function starts from inclusion and returns True unless a
' rule fires. Each firing rule writes one history entry with its own rule number, the result as
' text, and the assembly and instruction IDs. The functions share no state with one another, and
' within a function later rules can overwrite the result of earlier ones, so rule order matters.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials

#Region "AssemblyInfo classes"

#End Region

#Region "WindowInfo classes"

#End Region

#Region "GrilleAppInfo classes"

#End Region

#Region "GrilleInfo classes"

#End Region

#Region "Accessory classes"

#End Region

#Region "Glass classes"

#End Region

#Region "ConstructedParts"

#End Region

#Region "FilterRules"
    ''' <summary>
    ''' Excludes the instruction when the custom condition "IsThisASliderDoor" holds for the window;
    ''' otherwise it stays included.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case424(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        ' Starting at True means a window that trips no rule keeps the instruction; every function
        ' below follows the same default.
        Dim Include As Boolean = True
        With New WindowInfo_WNAIE424(SourceWindow)
            ' The not-set flag makes CustomCondition run at most once per info object; since a
            ' fresh object is built per call, it runs at most once per call.
            If .CFNotSet_IsThisASliderDoor Then
                ' The condition is evaluated against a parameter object built from the same source
                ' window that the info object wraps.
                .CF_IsThisASliderDoor = CustomCondition("IsThisASliderDoor", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_IsThisASliderDoor = False
            End If
            If .CF_IsThisASliderDoor Then
                Include = False
                ' Rule 69150 is recorded as a Filtered action on an assembly instruction; the two
                ' -1 arguments leave the remaining IDs unset, and the other functions use the same
                ' pattern.
                AddHistoryLogEntryFilterRule(69150, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.AssemblyInstruction)
            End If

        End With

        Return Include

    End Function

    ''' <summary>
    ''' Excludes the instruction for series 1 or 18, or whenever the glazing method is anything but
    ''' "Triple - Sealed Unit".
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case800(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim Include As Boolean = True
        With New WindowInfo_WNAIE800(SourceWindow)
            ' For example, series 5 with triple sealed glazing is kept, while series 18 with
            ' triple sealed glazing is filtered because the series test alone is enough.
            If .iSeriesID = 1 OrElse .iSeriesID = 18 OrElse .QV2_Glass_GlazingMethodAnswer <> "Triple - Sealed Unit" Then
                Include = False
                AddHistoryLogEntryFilterRule(68013, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.AssemblyInstruction)
            End If

        End With

        Return Include

    End Function

    ''' <summary>
    ''' Keeps the instruction only for series 19 or 24 and logs rule 72586 otherwise.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case938(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim Include As Boolean = True
        With New WindowInfo_WNAIE938(SourceWindow)
            If .iSeriesID <> 19 AndAlso .iSeriesID <> 24 Then
                Include = False
                AddHistoryLogEntryFilterRule(72586, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.AssemblyInstruction)
            End If

        End With

        Return Include

    End Function

    ''' <summary>
    ''' Uses the same series 19 or 24 test as case 938 but logs rule 72587, so the two instructions
    ''' can be told apart in the history.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case939(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim Include As Boolean = True
        With New WindowInfo_WNAIE939(SourceWindow)
            If .iSeriesID <> 19 AndAlso .iSeriesID <> 24 Then
                Include = False
                AddHistoryLogEntryFilterRule(72587, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.AssemblyInstruction)
            End If

        End With

        Return Include

    End Function

    ''' <summary>
    ''' Keeps the instruction only for series 1 or 18, which are the series that case 800 filters
    ''' out.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case758(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim Include As Boolean = True
        With New WindowInfo_WNAIE758(SourceWindow)
            If .iSeriesID <> 1 AndAlso .iSeriesID <> 18 Then
                Include = False
                AddHistoryLogEntryFilterRule(67698, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.AssemblyInstruction)
            End If

        End With

        Return Include

    End Function

    ''' <summary>
    ''' Keeps the instruction only for the two 1 1/4 inch anodized sill extension answers, fixed or
    ''' loose; the doubled quote inside each literal is a single inch mark.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case922(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim Include As Boolean = True
        With New WindowInfo_WNAIE922(SourceWindow)
            If .QV2_Frame_AnodizedSillExtensionAnswer <> "1 1/4"" Anodized Sill Extension" AndAlso .QV2_Frame_AnodizedSillExtensionAnswer <> "1 1/4"" Anodized Sill Extension - Loose" Then
                Include = False
                AddHistoryLogEntryFilterRule(72051, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.AssemblyInstruction)
            End If

        End With

        Return Include

    End Function

    ''' <summary>
    ''' Filters only when the brickmould or nail fin question is "Unanswered" or "None", so any
    ''' other answer keeps the instruction.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case796(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim Include As Boolean = True
        With New WindowInfo_WNAIE796(SourceWindow)
            If .QV2_Frame_BrickmouldorNailFinAnswer = "Unanswered" OrElse .QV2_Frame_BrickmouldorNailFinAnswer = "None" Then
                Include = False
                AddHistoryLogEntryFilterRule(67979, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.AssemblyInstruction)
            End If

        End With

        Return Include

    End Function

    ''' <summary>
    ''' Keeps the instruction only for the two lock types with a "D" backplate; each doubled quote
    ''' pair in the literals encodes one quote character.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case793(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim Include As Boolean = True
        With New WindowInfo_WNAIE793(SourceWindow)
            If .QV2_Hardware_LockTypeAnswer <> "Standard w/ ""D"" Backplate" AndAlso .QV2_Hardware_LockTypeAnswer <> "Level 40 Handle w/ ""D"" Backplate" Then
                Include = False
                AddHistoryLogEntryFilterRule(67940, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.AssemblyInstruction)
            End If

        End With

        Return Include

    End Function

    ''' <summary>
    ''' Keeps the instruction for the footlock answer, its black variant, or the footlock prep, and
    ''' logs rule 90634 for any other answer.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case790(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim Include As Boolean = True
        With New WindowInfo_WNAIE790(SourceWindow)
            If .QV2_Hardware_FootlockAnswer <> "Footlock" AndAlso .QV2_Hardware_FootlockAnswer <> "Footlock Black" AndAlso .QV2_Hardware_FootlockAnswer <> "Prepped for Footlock" Then
                Include = False
                AddHistoryLogEntryFilterRule(90634, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.AssemblyInstruction)
            End If

        End With

        Return Include

    End Function

    ''' <summary>
    ''' Starts with a whitelist of ten jamb extension widths, then lets a second rule force
    ''' inclusion back on.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case795(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim Include As Boolean = True
        With New WindowInfo_WNAIE795(SourceWindow)
            If .QV2_Frame_OtherJambExtensionWidthAnswer <> "8 1/4"" (Extended to Interior)" AndAlso .QV2_Frame_OtherJambExtensionWidthAnswer <> "9 1/4"" (Extended to Interior)" AndAlso .QV2_Frame_OtherJambExtensionWidthAnswer <> "8 1/2"" Extended to Interior" AndAlso .QV2_Frame_OtherJambExtensionWidthAnswer <> "9 1/2"" Extended to Interior" AndAlso .QV2_Frame_OtherJambExtensionWidthAnswer <> "9 3/4"" (Extended to Interior)" AndAlso .QV2_Frame_OtherJambExtensionWidthAnswer <> "10"" (Extended to Interior)" AndAlso .QV2_Frame_OtherJambExtensionWidthAnswer <> "10 1/4"" (Extended to Interior)" AndAlso .QV2_Frame_OtherJambExtensionWidthAnswer <> "Custom" AndAlso .QV2_Frame_OtherJambExtensionWidthAnswer <> "8 3/4"" Extended to Interior" AndAlso .QV2_Frame_OtherJambExtensionWidthAnswer <> "9 1/8"" Extended to Interior" Then
                Include = False
                AddHistoryLogEntryFilterRule(67978, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.AssemblyInstruction)
            End If
            ' This rule runs even when the first one did not fire. For example, a width outside
            ' the list together with "1 3/8 Aluminum Extension" first sets False and logs 67978,
            ' then sets True and logs 84242 as Natural, so the final result is True. If the width
            ' was allowed, only 84242 is logged.
            If .QV3_Frame_LumaExteriorFrameExtensionAnswer = "1 3/8 Aluminum Extension" Then
                Include = True
                AddHistoryLogEntryFilterRule(84242, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Natural, BomHistoryTargets.AssemblyInstruction)
            End If

        End With

        Return Include

    End Function

    ''' <summary>
    ''' Keeps the instruction only when the hardware required answer is "Yes".
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case980(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim Include As Boolean = True
        With New WindowInfo_WNAIE980(SourceWindow)
            If .QV2_Hardware_HardwareRequiredAnswer <> "Yes" Then
                Include = False
                AddHistoryLogEntryFilterRule(74063, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.AssemblyInstruction)
            End If

        End With

        Return Include

    End Function

    ''' <summary>
    ''' Keeps the instruction only when the sill type is "Aluminum Sill".
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case923(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim Include As Boolean = True
        With New WindowInfo_WNAIE923(SourceWindow)
            If .QV2_Frame_SillTypeAnswer <> "Aluminum Sill" Then
                Include = False
                AddHistoryLogEntryFilterRule(72053, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.AssemblyInstruction)
            End If

        End With

        Return Include

    End Function

    ''' <summary>
    ''' Keeps the instruction only for "3 sides" or "4 Sides"; the literals differ in capitalisation
    ''' and are compared exactly as written.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case797(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim Include As Boolean = True
        With New WindowInfo_WNAIE797(SourceWindow)
            If .QV2_Frame_InteriorPVCJTrim34Answer <> "3 sides" AndAlso .QV2_Frame_InteriorPVCJTrim34Answer <> "4 Sides" Then
                Include = False
                AddHistoryLogEntryFilterRule(67980, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.AssemblyInstruction)
            End If

        End With

        Return Include

    End Function

    ''' <summary>
    ''' Keeps the instruction only when the keyed option is "With Keylock".
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case792(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim Include As Boolean = True
        With New WindowInfo_WNAIE792(SourceWindow)
            If .QV2_Hardware_KeyedOptionAnswer <> "With Keylock" Then
                Include = False
                AddHistoryLogEntryFilterRule(67936, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.AssemblyInstruction)
            End If

        End With

        Return Include

    End Function

    ''' <summary>
    ''' Combines two plain answer tests with a custom condition into one filter decision, and logs a
    ''' single entry under rule 74180 whichever path decides.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case981(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim Include As Boolean = True
        With New WindowInfo_WNAIE981(SourceWindow)
            ' The answers alone filter out "No Key Lock", and "With Keylock" when keyed alike is
            ' "Yes".
            Dim FilterOut As Boolean = .QV2_Hardware_KeyedOptionAnswer = "No Key Lock" OrElse (.QV2_Hardware_KeyedOptionAnswer = "With Keylock" AndAlso .QV3_Hardware_KeyedAlikeAnswer = "Yes")
            If Not FilterOut Then
                ' The custom condition is evaluated only when the plain answers did not already
                ' filter, which avoids the call in those cases.
                If .CFNotSet_isQuestVisibleHardwareKeyedAlikewith Then
                    .CF_isQuestVisibleHardwareKeyedAlikewith = CustomCondition("isQuestVisibleHardware|KeyedAlikewith", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_isQuestVisibleHardwareKeyedAlikewith = False
                End If
                ' For example, "With Keylock" with keyed alike "No" reaches this line; if the
                ' condition returns False, the instruction is filtered.
                FilterOut = Not .CF_isQuestVisibleHardwareKeyedAlikewith
            End If
            If FilterOut Then
                Include = False
                AddHistoryLogEntryFilterRule(74180, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.AssemblyInstruction)
            End If

        End With

        Return Include

    End Function

    ''' <summary>
    ''' Keeps the instruction only for the four mortise lock or mortise prep answers, and a separate
    ''' rule also drops it for brickmould units.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case794(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim Include As Boolean = True
        With New WindowInfo_WNAIE794(SourceWindow)
            If .QV2_Hardware_LockTypeAnswer <> "Mortise One Point" AndAlso .QV2_Hardware_LockTypeAnswer <> "Mortise Two Point" AndAlso .QV2_Hardware_LockTypeAnswer <> "Prep for Mortise Handle" AndAlso .QV2_Hardware_LockTypeAnswer <> "Prep for Mortise Handle 2 Pt" Then
                Include = False
                AddHistoryLogEntryFilterRule(67951, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.AssemblyInstruction)
            End If
            ' This rule is independent of the lock test, so a brickmould unit with a non-mortise
            ' lock logs both 67951 and 76282; the result is False either way.
            If .QV4_UnitType_UnitTypeAnswer = "Brickmould" Then
                Include = False
                AddHistoryLogEntryFilterRule(76282, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.AssemblyInstruction)
            End If

        End With

        Return Include

    End Function

    ''' <summary>
    ''' Keeps the instruction only when the mobile sash exterior paint answer is "Yes".
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case928(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim Include As Boolean = True
        With New WindowInfo_WNAIE928(SourceWindow)
            If .QV2_ColorFinish_PaintBellevueMobileSashExteriorAnswer <> "Yes" Then
                Include = False
                AddHistoryLogEntryFilterRule(72246, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.AssemblyInstruction)
            End If

        End With

        Return Include

    End Function

    ''' <summary>
    ''' Reads the grille application of the window rather than the window itself, and keeps the
    ''' instruction only when the paint grilles answer is "Yes".
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case924(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim Include As Boolean = True
        With New GrilleAppInfo_WNAIE924(SourceWindow.Grilleapp)
            If .QV1_ga_PaintGrillesAnswer <> "Yes" Then
                Include = False
                AddHistoryLogEntryFilterRule(72058, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.AssemblyInstruction)
            End If

        End With

        Return Include

    End Function

    ''' <summary>
    ''' Keeps the instruction for the four paint answers that name an exterior, an interior or both;
    ''' any other answer is filtered under rule 72055.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case925(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim Include As Boolean = True
        With New WindowInfo_WNAIE925(SourceWindow)
            If .QV2_ColorFinish_PaintAnswer <> "Exterior" AndAlso .QV2_ColorFinish_PaintAnswer <> "Interior" AndAlso .QV2_ColorFinish_PaintAnswer <> "Yes (Exterior and Interior Same)" AndAlso .QV2_ColorFinish_PaintAnswer <> "Yes (Exterior and Interior Different)" Then
                Include = False
                AddHistoryLogEntryFilterRule(72055, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.AssemblyInstruction)
            End If

        End With

        Return Include

    End Function

    ''' <summary>
    ''' Keeps the instruction only when the screen handle required answer is "Yes".
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case966(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim Include As Boolean = True
        With New WindowInfo_WNAIE966(SourceWindow)
            If .QV2_Screen_ScreenHandleRequiredAnswer <> "Yes" Then
                Include = False
                AddHistoryLogEntryFilterRule(73435, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.AssemblyInstruction)
            End If

        End With

        Return Include

    End Function

    ''' <summary>
    ''' Works on the grille application and keeps the instruction only when iGAI is 6 or 7.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case955(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim Include As Boolean = True
        With New GrilleAppInfo_WNAIE955(SourceWindow.Grilleapp)
            If .iGAI <> 6 AndAlso .iGAI <> 7 Then
                Include = False
                AddHistoryLogEntryFilterRule(72746, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.AssemblyInstruction)
            End If

        End With

        Return Include

    End Function

    ''' <summary>
    ''' Keeps the instruction for the five security bar or prep answers, and a separate rule also
    ''' drops it for brickmould units.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case791(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        Dim Include As Boolean = True
        With New WindowInfo_WNAIE791(SourceWindow)
            If .QV2_Hardware_SecurityBarAnswer <> "Security Bar" AndAlso .QV2_Hardware_SecurityBarAnswer <> "Prep for Security Bar" AndAlso .QV2_Hardware_SecurityBarAnswer <> "Adjustable Security Bar White" AndAlso .QV2_Hardware_SecurityBarAnswer <> "Adjustable Security Bar Black" AndAlso .QV2_Hardware_SecurityBarAnswer <> "Prep for Adjusted Security Bar" Then
                Include = False
                AddHistoryLogEntryFilterRule(90628, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.AssemblyInstruction)
            End If
            ' As in case 794, this check runs after the answer whitelist, so a brickmould unit is
            ' excluded even with an accepted security bar answer, and it is logged under its own
            ' rule number, 76283.
            If .QV4_UnitType_UnitTypeAnswer = "Brickmould" Then
                Include = False
                AddHistoryLogEntryFilterRule(76283, CStr(Include), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Filtered, BomHistoryTargets.AssemblyInstruction)
            End If

        End With

        Return Include

    End Function
#End Region

#Region "AddOns"
#End Region

End Class
