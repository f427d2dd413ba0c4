' Decides, for one window, whether each of several assembly instructions passes its filter rules;
' each function returns True unless a rule rejects the instruction. Every function builds its own
' WindowInfo_WNAIE view of the window. It reads a custom condition through CustomCondition only
' while the matching CFNotSet flag is still set, stores the result in the CF field, then clears
' the flag. Each rejection sets rc to False and writes a history entry through
' AddHistoryLogEntryFilterRule with a rule-specific number. Case114 alone combines several rules
' and hands its product-type-specific glass checks to two helper functions that take and return
' rc.
Imports WeltaRia.CoreUtilities
Imports ZALDETIA.Services.Text
Imports WeltaRia.CoreUtilities.StringUtilities.Replacements
Imports WeltaRia.CoreUtilities.OrderedCollectionUtilities
Imports WeltaRia.CoreUtilities.ConditionalCode
Imports WeltaRia.Logging.LoggingConstants

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    #Region "   CAD Synchronized  "

    #Region "   Between Component Family and Panel Glass "

    #Region "   Instructions "

#Region "   Local definitions "


#End Region

        ''' <summary>
        ''' Starts from rc = True and can only move it to False; the return value is the single
        ''' pass/fail answer for this instruction on this window. The ICAP91 result is computed
        ''' lazily: CustomCondition runs only when CFNotSet_ICAP91 is True, and the flag is then
        ''' cleared, so further reads through this winProps object use the stored CF_ICAP91 value
        ''' instead of evaluating again.
        ''' </summary>
        Private Function CSAssemblyInstructionFiltering_Case93(SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
            Dim rc As Boolean = True

            Dim winProps As New WindowInfo_WNAIE93(SourceWindow)

            If winProps.CFNotSet_ICAP91 Then
                ' The condition parameter wraps the same SourceWindow the view was built from, so
                ' the custom condition judges the same window the rest of the function reads.
                winProps.CF_ICAP91 = CustomCondition("ICAP91", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                ' Clearing the flag only after the assignment keeps the pair consistent: a cleared
                ' flag always means CF_ICAP91 holds a computed result.
                winProps.CFNotSet_ICAP91 = False
            End If

            ' The colon puts the If block on the same logical line; the block runs only when the
            ' custom condition evaluated to False.
            Dim eval As Boolean = winProps.CF_ICAP91 : If eval = False Then
                rc = False
                ' Because rc was set to False just above, CStr(rc) always logs the text "False"
                ' here; 59152 identifies which rule rejected the instruction, while AssemblyID and
                ' InstructionID tie the entry to this instruction.
                AddHistoryLogEntryFilterRule(59152, CStr(rc), AssemblyID, InstructionID, -1, -1, 8, BomHistoryTargets.Window)
            End If

            Return rc

        End Function

        ''' <summary>
        ''' Same lazy ICAP91 gate as Case93, read through the WindowInfo_WNAIE94 view; a False
        ''' condition returns False and logs rule 59153.
        ''' </summary>
        Private Function CSAssemblyInstructionFiltering_Case94(SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
            Dim rc As Boolean = True

            Dim winProps As New WindowInfo_WNAIE94(SourceWindow)

            If winProps.CFNotSet_ICAP91 Then
                winProps.CF_ICAP91 = CustomCondition("ICAP91", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_ICAP91 = False
            End If

            Dim eval As Boolean = winProps.CF_ICAP91 : If eval = False Then
                rc = False
                ' Only the rule number differs from the neighbouring ICAP91 cases, so the history
                ' shows which case produced the rejection.
                AddHistoryLogEntryFilterRule(59153, CStr(rc), AssemblyID, InstructionID, -1, -1, 8, BomHistoryTargets.Window)
            End If

            Return rc

        End Function

        ''' <summary>
        ''' Same ICAP91 gate, read through WindowInfo_WNAIE95; a rejection logs rule 59154.
        ''' </summary>
        Private Function CSAssemblyInstructionFiltering_Case95(SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
            Dim rc As Boolean = True

            Dim winProps As New WindowInfo_WNAIE95(SourceWindow)

            If winProps.CFNotSet_ICAP91 Then
                winProps.CF_ICAP91 = CustomCondition("ICAP91", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_ICAP91 = False
            End If

            Dim eval As Boolean = winProps.CF_ICAP91 : If eval = False Then
                rc = False
                AddHistoryLogEntryFilterRule(59154, CStr(rc), AssemblyID, InstructionID, -1, -1, 8, BomHistoryTargets.Window)
            End If

            Return rc

        End Function

        ''' <summary>
        ''' Same ICAP91 gate, read through WindowInfo_WNAIE96; a rejection logs rule 59155.
        ''' </summary>
        Private Function CSAssemblyInstructionFiltering_Case96(SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
            Dim rc As Boolean = True

            Dim winProps As New WindowInfo_WNAIE96(SourceWindow)

            If winProps.CFNotSet_ICAP91 Then
                winProps.CF_ICAP91 = CustomCondition("ICAP91", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_ICAP91 = False
            End If

            Dim eval As Boolean = winProps.CF_ICAP91 : If eval = False Then
                rc = False
                AddHistoryLogEntryFilterRule(59155, CStr(rc), AssemblyID, InstructionID, -1, -1, 8, BomHistoryTargets.Window)
            End If

            Return rc

        End Function

        ''' <summary>
        ''' Same ICAP91 gate, read through WindowInfo_WNAIE97; a rejection logs rule 59156.
        ''' </summary>
        Private Function CSAssemblyInstructionFiltering_Case97(SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
            Dim rc As Boolean = True

            Dim winProps As New WindowInfo_WNAIE97(SourceWindow)

            If winProps.CFNotSet_ICAP91 Then
                winProps.CF_ICAP91 = CustomCondition("ICAP91", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_ICAP91 = False
            End If

            Dim eval As Boolean = winProps.CF_ICAP91 : If eval = False Then
                rc = False
                AddHistoryLogEntryFilterRule(59156, CStr(rc), AssemblyID, InstructionID, -1, -1, 8, BomHistoryTargets.Window)
            End If

            Return rc

        End Function

        ''' <summary>
        ''' Applies up to four independent rules in a fixed order. Once one has set rc to False, the
        ''' later ones still run and can each add their own history entry, but none can set rc back
        ''' to True.
        ''' </summary>
        Private Function CSAssemblyInstructionFiltering_Case114(SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
            Dim rc As Boolean = True

            Dim winProps As New WindowInfo_WNAIE114(SourceWindow)

            ' The two product-type tests are exact complements, so exactly one helper runs:
            ' door-panel glass checks for any type other than SteelFrame, sidelite glass checks
            ' for SteelFrame. Each helper receives the current rc and returns either it unchanged
            ' or False.
            Dim eval As Boolean = (winProps.iPType <> ProductTypes.SteelFrame) : If (eval = True) Then rc = CSAssemblyInstructionFiltering_Case114_R58595(SourceWindow, AssemblyID, InstructionID, rc, winProps)
            eval = (winProps.iPType = ProductTypes.SteelFrame) : If (eval = True) Then rc = CSAssemblyInstructionFiltering_Case114_R58597(SourceWindow, AssemblyID, InstructionID, rc, winProps)

            ' The ICAP48 condition is evaluated after the helper, so a window already rejected by
            ' a helper still evaluates and may log against ICAP48.
            If winProps.CFNotSet_ICAP48 Then
                winProps.CF_ICAP48 = CustomCondition("ICAP48", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_ICAP48 = False
            End If

            ' A False ICAP48 result rejects the instruction and logs rule 58855, independent of
            ' the glass-shape checks above.
            eval = winProps.CF_ICAP48 : If eval = False Then
                rc = False
                AddHistoryLogEntryFilterRule(58855, CStr(rc), AssemblyID, InstructionID, -1, -1, 8, BomHistoryTargets.Window)
            End If

            ' The chain stops testing once eval becomes True, so the first answer equal to "3" or
            ' "4" decides. Example: door quantity "2" and sidelite quantity "4" fail the first
            ' three tests and match at the last one, so rc becomes False and rule 59265 is logged.
            eval = (winProps.QV7_DoorPanel_GlassQuantityAnswer = "3")
            If eval = False Then eval = (winProps.QV7_DoorPanel_GlassQuantityAnswer = "4")
            If eval = False Then eval = (winProps.QV8_SidelitePanel_SideliteGlassQuantityAnswer = "3")
            If eval = False Then eval = (winProps.QV8_SidelitePanel_SideliteGlassQuantityAnswer = "4")
            ' This rule rejects on a True result, unlike the CF rules above, which reject on
            ' False.
            If eval = True Then
                rc = False
                AddHistoryLogEntryFilterRule(59265, CStr(rc), AssemblyID, InstructionID, -1, -1, 8, BomHistoryTargets.Window)
            End If

            ' Worked case: a SteelFrame window whose sidelite glass family is "No Glass", with
            ' ICAP48 True and quantities "2", is rejected by the helper alone, so one entry
            ' (58596) is logged and False is returned.
            Return rc

        End Function

#Region "   Conditions "

        ''' <summary>
        ''' Door-panel glass rule, used only for non-SteelFrame windows. Rejects when the door glass
        ''' family is "No Glass" or the glass size answer contains any of the listed shape words.
        ''' </summary>
        Private Function CSAssemblyInstructionFiltering_Case114_R58595(SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer, rc As Boolean, winProps As WindowInfo_WNAIE114) As Boolean

            ' Each following test runs only while eval is still False, so the first match ends the
            ' chain and later IndexOf calls are skipped.
            Dim eval As Boolean = (winProps.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass")
            ' The IsNullOrEmpty guard treats a missing size answer as no match, so IndexOf is
            ' never called on Nothing. The search ignores case and matches anywhere in the text: a
            ' size answer of "Half arch" contains "Arch" and rejects.
            If eval = False Then eval = If(String.IsNullOrEmpty(winProps.QV3_DoorPanel_GlassSizeAnswer), False, winProps.QV3_DoorPanel_GlassSizeAnswer.IndexOf("Arch", System.StringComparison.InvariantCultureIgnoreCase) >= 0)
            If eval = False Then eval = If(String.IsNullOrEmpty(winProps.QV3_DoorPanel_GlassSizeAnswer), False, winProps.QV3_DoorPanel_GlassSizeAnswer.IndexOf("OVAL", System.StringComparison.InvariantCultureIgnoreCase) >= 0)
            If eval = False Then eval = If(String.IsNullOrEmpty(winProps.QV3_DoorPanel_GlassSizeAnswer), False, winProps.QV3_DoorPanel_GlassSizeAnswer.IndexOf("Scroll", System.StringComparison.InvariantCultureIgnoreCase) >= 0)
            If eval = False Then eval = If(String.IsNullOrEmpty(winProps.QV3_DoorPanel_GlassSizeAnswer), False, winProps.QV3_DoorPanel_GlassSizeAnswer.IndexOf("Camber", System.StringComparison.InvariantCultureIgnoreCase) >= 0)
            ' rc is only ever lowered here; when nothing matched, the caller's rc comes back
            ' unchanged, including a False it passed in.
            If eval = True Then
                rc = False
                ' Rule 9985 records a door-panel glass rejection for this assembly and
                ' instruction.
                AddHistoryLogEntryFilterRule(9985, CStr(rc), AssemblyID, InstructionID, -1, -1, 8, BomHistoryTargets.Window)
            End If
            Return rc

        End Function

        ''' <summary>
        ''' Sidelite glass rule, used only for SteelFrame windows. It mirrors the door-panel helper
        ''' but reads the sidelite family and size answers and checks a different set of shape
        ''' words, "Top" among them.
        ''' </summary>
        Private Function CSAssemblyInstructionFiltering_Case114_R58597(SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer, rc As Boolean, winProps As WindowInfo_WNAIE114) As Boolean

            ' The family test comes first, so a "No Glass" sidelite rejects without inspecting the
            ' size answer at all.
            Dim eval As Boolean = (winProps.QV5_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass")
            ' As in the door-panel helper, a null or empty sidelite size answer never matches, and
            ' the substring search ignores case, so "TOP HALF" matches "Top".
            If eval = False Then eval = If(String.IsNullOrEmpty(winProps.QV6_SidelitePanel_SideliteGlassSizeAnswer), False, winProps.QV6_SidelitePanel_SideliteGlassSizeAnswer.IndexOf("Top", System.StringComparison.InvariantCultureIgnoreCase) >= 0)
            If eval = False Then eval = If(String.IsNullOrEmpty(winProps.QV6_SidelitePanel_SideliteGlassSizeAnswer), False, winProps.QV6_SidelitePanel_SideliteGlassSizeAnswer.IndexOf("Arch", System.StringComparison.InvariantCultureIgnoreCase) >= 0)
            If eval = False Then eval = If(String.IsNullOrEmpty(winProps.QV6_SidelitePanel_SideliteGlassSizeAnswer), False, winProps.QV6_SidelitePanel_SideliteGlassSizeAnswer.IndexOf("OVAL", System.StringComparison.InvariantCultureIgnoreCase) >= 0)
            ' On a match, rc is forced to False and rule 58596 is logged; otherwise the incoming
            ' rc is returned as is.
            If eval = True Then
                rc = False
                AddHistoryLogEntryFilterRule(58596, CStr(rc), AssemblyID, InstructionID, -1, -1, 8, BomHistoryTargets.Window)
            End If
            Return rc

        End Function

#End Region

#End Region

        ' /////   1016. Door Sash Glass and glazing kit dividing Stops   /////
        Private Function CSAssemblyInstructionFiltering_Case121(SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
            ' Case121 through Case135 and Case682/683 all share one shape: a lazily cached ICAP114
            ' custom condition gates the instruction, and only the WindowInfo_WNAIE view type and
            ' the logged rule number differ.
            Dim rc As Boolean = True

            Dim winProps As New WindowInfo_WNAIE121(SourceWindow)

            ' CustomCondition runs only if this view still reports the ICAP114 value as unset, and
            ' the flag is cleared right after the value is stored.
            If winProps.CFNotSet_ICAP114 Then
                winProps.CF_ICAP114 = CustomCondition("ICAP114", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_ICAP114 = False
            End If

            ' A False ICAP114 result rejects the instruction; a True result leaves rc at its
            ' initial True.
            Dim eval As Boolean = winProps.CF_ICAP114 : If eval = False Then
                rc = False
                ' Rule 58598 marks this case's rejection; CStr(rc) is always "False" at this
                ' point.
                AddHistoryLogEntryFilterRule(58598, CStr(rc), AssemblyID, InstructionID, -1, -1, 8, BomHistoryTargets.Window)
            End If

            Return rc

        End Function

        ' /////   1018. Door Sash Vertical Bar Glass and Glazing kit dividing Stops   /////
        Private Function CSAssemblyInstructionFiltering_Case122(SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
            ' Same ICAP114 gate, read through WindowInfo_WNAIE122; a rejection logs rule 10025.
            Dim rc As Boolean = True

            Dim winProps As New WindowInfo_WNAIE122(SourceWindow)

            If winProps.CFNotSet_ICAP114 Then
                winProps.CF_ICAP114 = CustomCondition("ICAP114", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_ICAP114 = False
            End If

            Dim eval As Boolean = winProps.CF_ICAP114 : If eval = False Then
                rc = False
                AddHistoryLogEntryFilterRule(10025, CStr(rc), AssemblyID, InstructionID, -1, -1, 8, BomHistoryTargets.Window)
            End If

            Return rc

        End Function

        ' /////   1019. Door Sash Horizontal Bar Glass and Glazing kit dividing Stops   /////
        Private Function CSAssemblyInstructionFiltering_Case123(SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
            ' Same ICAP114 gate, read through WindowInfo_WNAIE123; a rejection logs rule 10030.
            Dim rc As Boolean = True

            Dim winProps As New WindowInfo_WNAIE123(SourceWindow)

            If winProps.CFNotSet_ICAP114 Then
                winProps.CF_ICAP114 = CustomCondition("ICAP114", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_ICAP114 = False
            End If

            Dim eval As Boolean = winProps.CF_ICAP114 : If eval = False Then
                rc = False
                AddHistoryLogEntryFilterRule(10030, CStr(rc), AssemblyID, InstructionID, -1, -1, 8, BomHistoryTargets.Window)
            End If

            Return rc

        End Function

        ' /////   1020. Panel Glass 3's and 4's   /////
        Private Function CSAssemblyInstructionFiltering_Case124(SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
            ' Same ICAP114 gate, read through WindowInfo_WNAIE124; a rejection logs rule 10035.
            ' Unlike Case114, it does not test the glass quantity answers for "3" or "4" itself.
            Dim rc As Boolean = True

            Dim winProps As New WindowInfo_WNAIE124(SourceWindow)

            If winProps.CFNotSet_ICAP114 Then
                winProps.CF_ICAP114 = CustomCondition("ICAP114", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_ICAP114 = False
            End If

            Dim eval As Boolean = winProps.CF_ICAP114 : If eval = False Then
                rc = False
                AddHistoryLogEntryFilterRule(10035, CStr(rc), AssemblyID, InstructionID, -1, -1, 8, BomHistoryTargets.Window)
            End If

            Return rc

        End Function

        ' /////   1022. Sidelite Glass Dividing Stops   /////
        Private Function CSAssemblyInstructionFiltering_Case125(SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
            ' Same ICAP114 gate, read through WindowInfo_WNAIE125; a rejection logs rule 10040.
            Dim rc As Boolean = True

            Dim winProps As New WindowInfo_WNAIE125(SourceWindow)

            If winProps.CFNotSet_ICAP114 Then
                winProps.CF_ICAP114 = CustomCondition("ICAP114", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_ICAP114 = False
            End If

            Dim eval As Boolean = winProps.CF_ICAP114 : If eval = False Then
                rc = False
                AddHistoryLogEntryFilterRule(10040, CStr(rc), AssemblyID, InstructionID, -1, -1, 8, BomHistoryTargets.Window)
            End If

            Return rc

        End Function

        ' /////   1023. Sidelite Sash Horizontal Bar Glass and Glazing kit dividing Stops   /////
        Private Function CSAssemblyInstructionFiltering_Case126(SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
            ' Same ICAP114 gate, read through WindowInfo_WNAIE126; a rejection logs rule 10045.
            Dim rc As Boolean = True

            Dim winProps As New WindowInfo_WNAIE126(SourceWindow)

            If winProps.CFNotSet_ICAP114 Then
                winProps.CF_ICAP114 = CustomCondition("ICAP114", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_ICAP114 = False
            End If

            Dim eval As Boolean = winProps.CF_ICAP114 : If eval = False Then
                rc = False
                AddHistoryLogEntryFilterRule(10045, CStr(rc), AssemblyID, InstructionID, -1, -1, 8, BomHistoryTargets.Window)
            End If

            Return rc

        End Function

        ' /////   1024. Sidelite Sash Vertical Bar Glass and Glazing kit dividing Stops   /////
        Private Function CSAssemblyInstructionFiltering_Case127(SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
            ' Same ICAP114 gate, read through WindowInfo_WNAIE127; a rejection logs rule 10050.
            Dim rc As Boolean = True

            Dim winProps As New WindowInfo_WNAIE127(SourceWindow)

            If winProps.CFNotSet_ICAP114 Then
                winProps.CF_ICAP114 = CustomCondition("ICAP114", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_ICAP114 = False
            End If

            Dim eval As Boolean = winProps.CF_ICAP114 : If eval = False Then
                rc = False
                AddHistoryLogEntryFilterRule(10050, CStr(rc), AssemblyID, InstructionID, -1, -1, 8, BomHistoryTargets.Window)
            End If

            Return rc

        End Function

        ' /////   1025. Panel Glass 3's and 4's   /////
        Private Function CSAssemblyInstructionFiltering_Case128(SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
            ' Same ICAP114 gate, read through WindowInfo_WNAIE128; a rejection logs rule 10055.
            Dim rc As Boolean = True

            Dim winProps As New WindowInfo_WNAIE128(SourceWindow)

            If winProps.CFNotSet_ICAP114 Then
                winProps.CF_ICAP114 = CustomCondition("ICAP114", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_ICAP114 = False
            End If

            Dim eval As Boolean = winProps.CF_ICAP114 : If eval = False Then
                rc = False
                AddHistoryLogEntryFilterRule(10055, CStr(rc), AssemblyID, InstructionID, -1, -1, 8, BomHistoryTargets.Window)
            End If

            Return rc

        End Function

        ' /////   1038. Factory Glazed Horizontal Bar Selected   /////
        Private Function CSAssemblyInstructionFiltering_Case129(SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
            ' Same ICAP114 gate, read through WindowInfo_WNAIE129; a rejection logs rule 10060.
            ' The next five cases share this header text but each logs its own rule number.
            Dim rc As Boolean = True

            Dim winProps As New WindowInfo_WNAIE129(SourceWindow)

            If winProps.CFNotSet_ICAP114 Then
                winProps.CF_ICAP114 = CustomCondition("ICAP114", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_ICAP114 = False
            End If

            Dim eval As Boolean = winProps.CF_ICAP114 : If eval = False Then
                rc = False
                AddHistoryLogEntryFilterRule(10060, CStr(rc), AssemblyID, InstructionID, -1, -1, 8, BomHistoryTargets.Window)
            End If

            Return rc

        End Function

        ' /////   1039. Factory Glazed Horizontal Bar Selected   /////
        Private Function CSAssemblyInstructionFiltering_Case130(SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
            ' Same ICAP114 gate, read through WindowInfo_WNAIE130; a rejection logs rule 10065.
            Dim rc As Boolean = True

            Dim winProps As New WindowInfo_WNAIE130(SourceWindow)

            If winProps.CFNotSet_ICAP114 Then
                winProps.CF_ICAP114 = CustomCondition("ICAP114", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_ICAP114 = False
            End If

            Dim eval As Boolean = winProps.CF_ICAP114 : If eval = False Then
                rc = False
                AddHistoryLogEntryFilterRule(10065, CStr(rc), AssemblyID, InstructionID, -1, -1, 8, BomHistoryTargets.Window)
            End If

            Return rc

        End Function

        ' /////   1040. Factory Glazed Horizontal Bar Selected   /////
        Private Function CSAssemblyInstructionFiltering_Case131(SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
            ' Same ICAP114 gate, read through WindowInfo_WNAIE131; a rejection logs rule 10070.
            Dim rc As Boolean = True

            Dim winProps As New WindowInfo_WNAIE131(SourceWindow)

            If winProps.CFNotSet_ICAP114 Then
                winProps.CF_ICAP114 = CustomCondition("ICAP114", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_ICAP114 = False
            End If

            Dim eval As Boolean = winProps.CF_ICAP114 : If eval = False Then
                rc = False
                AddHistoryLogEntryFilterRule(10070, CStr(rc), AssemblyID, InstructionID, -1, -1, 8, BomHistoryTargets.Window)
            End If

            Return rc

        End Function

        ' /////   1041. Factory Glazed Horizontal Bar Selected   /////
        Private Function CSAssemblyInstructionFiltering_Case132(SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
            ' Same ICAP114 gate, read through WindowInfo_WNAIE132; a rejection logs rule 10075.
            Dim rc As Boolean = True

            Dim winProps As New WindowInfo_WNAIE132(SourceWindow)

            If winProps.CFNotSet_ICAP114 Then
                winProps.CF_ICAP114 = CustomCondition("ICAP114", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_ICAP114 = False
            End If

            Dim eval As Boolean = winProps.CF_ICAP114 : If eval = False Then
                rc = False
                AddHistoryLogEntryFilterRule(10075, CStr(rc), AssemblyID, InstructionID, -1, -1, 8, BomHistoryTargets.Window)
            End If

            Return rc

        End Function

        ' /////   1043. Factory Glazed Horizontal Bar Selected   /////
        Private Function CSAssemblyInstructionFiltering_Case133(SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
            ' Same ICAP114 gate, read through WindowInfo_WNAIE133; a rejection logs rule 10080.
            Dim rc As Boolean = True

            Dim winProps As New WindowInfo_WNAIE133(SourceWindow)

            If winProps.CFNotSet_ICAP114 Then
                winProps.CF_ICAP114 = CustomCondition("ICAP114", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_ICAP114 = False
            End If

            Dim eval As Boolean = winProps.CF_ICAP114 : If eval = False Then
                rc = False
                AddHistoryLogEntryFilterRule(10080, CStr(rc), AssemblyID, InstructionID, -1, -1, 8, BomHistoryTargets.Window)
            End If

            Return rc

        End Function

        ' /////   1044. Factory Glazed Horizontal Bar Selected   /////
        Private Function CSAssemblyInstructionFiltering_Case134(SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
            ' Same ICAP114 gate, read through WindowInfo_WNAIE134; a rejection logs rule 10085.
            Dim rc As Boolean = True

            Dim winProps As New WindowInfo_WNAIE134(SourceWindow)

            If winProps.CFNotSet_ICAP114 Then
                winProps.CF_ICAP114 = CustomCondition("ICAP114", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_ICAP114 = False
            End If

            Dim eval As Boolean = winProps.CF_ICAP114 : If eval = False Then
                rc = False
                AddHistoryLogEntryFilterRule(10085, CStr(rc), AssemblyID, InstructionID, -1, -1, 8, BomHistoryTargets.Window)
            End If

            Return rc

        End Function

        ' /////   1045. Sidelite Vertical Bar Members   /////
        Private Function CSAssemblyInstructionFiltering_Case135(SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
            ' Same ICAP114 gate, read through WindowInfo_WNAIE135; a rejection logs rule 10090.
            Dim rc As Boolean = True

            Dim winProps As New WindowInfo_WNAIE135(SourceWindow)

            If winProps.CFNotSet_ICAP114 Then
                winProps.CF_ICAP114 = CustomCondition("ICAP114", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_ICAP114 = False
            End If

            Dim eval As Boolean = winProps.CF_ICAP114 : If eval = False Then
                rc = False
                AddHistoryLogEntryFilterRule(10090, CStr(rc), AssemblyID, InstructionID, -1, -1, 8, BomHistoryTargets.Window)
            End If

            Return rc

        End Function

        ' /////   1468. SteelIcon   /////
        Private Function CSAssemblyInstructionFiltering_Case682(SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
            ' Same ICAP114 gate, read through WindowInfo_WNAIE682; a rejection logs rule 58599.
            Dim rc As Boolean = True

            Dim winProps As New WindowInfo_WNAIE682(SourceWindow)

            If winProps.CFNotSet_ICAP114 Then
                winProps.CF_ICAP114 = CustomCondition("ICAP114", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_ICAP114 = False
            End If

            Dim eval As Boolean = winProps.CF_ICAP114 : If eval = False Then
                rc = False
                AddHistoryLogEntryFilterRule(58599, CStr(rc), AssemblyID, InstructionID, -1, -1, 8, BomHistoryTargets.Window)
            End If

            Return rc

        End Function

        ''' <summary>
        ''' Same ICAP114 gate, read through WindowInfo_WNAIE683; a rejection logs rule 58600. The
        ''' trailing logging arguments -1, -1, 8 and BomHistoryTargets.Window are identical at every
        ''' call in these functions.
        ''' </summary>
        Private Function CSAssemblyInstructionFiltering_Case683(SourceWindow As AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
            Dim rc As Boolean = True

            Dim winProps As New WindowInfo_WNAIE683(SourceWindow)

            If winProps.CFNotSet_ICAP114 Then
                winProps.CF_ICAP114 = CustomCondition("ICAP114", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_ICAP114 = False
            End If

            Dim eval As Boolean = winProps.CF_ICAP114 : If eval = False Then
                rc = False
                ' A new rejection rule added here needs its own rule number so its history entry
                ' can be told apart from the neighbouring ICAP114 cases.
                AddHistoryLogEntryFilterRule(58600, CStr(rc), AssemblyID, InstructionID, -1, -1, 8, BomHistoryTargets.Window)
            End If

            Return rc

        End Function

    #End Region

#End Region

End Class
