
' Computes bill-of-materials instruction values for windows as strings, with one entry function
' per case number and a helper function for each nested rule. Each entry function wraps the source
' window, its parent wrapping and its grille app in a BOMRule, starts from a default string and
' runs rule blocks in order. A later block that matches overwrites the value an earlier block set.
' Helpers take the running value as rc and return it unchanged when their condition fails, so
' callers can assign their result without checking. Each value set is followed by a history log
' entry holding the value at that point.
Imports System.Math
Imports WeltaRia.CoreInterfaces
Imports WeltaRia.DataInterfaces
Imports WeltaRia.BusinessObjects

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


    ''' <summary>
    ''' Case 267 rule. For parts 610 and 611, when the paint answer is anything but "No", it first
    ''' fills the value from the current assembly's Exterior Frame Color instruction, then runs the
    ''' exterior colour check. Example: part 610, paint "Yes" and exterior "A-23 gentek black" give
    ''' the frame colour here and "No" after the nested rule. Part 612 returns rc untouched.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R88129(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sReturn = String.Empty
        ' SetMainProperties is called before each condition block, so the CSRuleVariableValue
        ' calls in that block run against oRule in that rule's state. The number passed here is
        ' also the one logged below.
        oRule.SetMainProperties(88127, 0, 0, 0, 267, 0)
        If (((PartID = 610) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.StringType, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.BaseColor_ColorFinish, "Color / Finish", "Paint")) <> "No"))) OrElse (((PartID = 611) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.StringType, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.BaseColor_ColorFinish, "Color / Finish", "Paint")) <> "No"))) Then
            sReturn = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Exterior Frame Color")
            ' rc is passed ByVal, so this assignment only reaches the caller through the Return at
            ' the end.
            rc = sReturn
            Me.AddHistoryLogEntryVirtualFunctionRule(88127, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.ConstantAdded, BomHistoryTargets.BomInstructionValue, "Get Other Assembly Instruction Value", "Current Assembly", "Exterior Frame Color")

        End If
        ' This block runs even when the first block did not match. Its nested rule repeats the
        ' same part and paint test before it sets anything.
        oRule.SetMainProperties(88131, 0, 0, 0, 0, 0)
        If ((CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.StringType, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.BaseColor_ColorFinish, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.StringType, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.BaseColor_ColorFinish, "Color / Finish", "Exterior Color")) = "A-23 gentek black") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.StringType, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.BaseColor_ColorFinish, "Color / Finish", "Exterior Color")) = "A-33 gentek slate")) Then
            rc = GetWindowPartInstructionValue_Case267_R88131(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Nested rule for the three listed exterior colours. Under the same part 610/611 and paint
    ''' test as its caller, it replaces the value with the literal "No"; otherwise it returns rc as
    ''' received.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R88131(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sReturn = String.Empty
        oRule.SetMainProperties(88130, 0, 0, 0, 267, 0)
        If (((PartID = 610) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.StringType, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.BaseColor_ColorFinish, "Color / Finish", "Paint")) <> "No"))) OrElse (((PartID = 611) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.StringType, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.BaseColor_ColorFinish, "Color / Finish", "Paint")) <> "No"))) Then
            sReturn = "No"
            rc = sReturn
            Me.AddHistoryLogEntryStandardValueRule(88130, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.ConstantAdded, BomHistoryTargets.BomInstructionValue, "No")



        End If

        Return rc
    End Function

    ''' <summary>
    ''' Builds a combined colour label from the current assembly's exterior and interior frame
    ''' colour instructions and discards the incoming rc. Example: exterior "White" and interior
    ''' "Oak" give "EXT:White/ INT:Oak". This separator has no leading space, unlike the case 975
    ''' version.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R74403(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sReturn = String.Empty
        ' The condition is constant, so the block always runs. The first step logs ConstantAdded,
        ' and each later step logs ConstantConcatenated with the string built so far.
        If (1 = 1) Then
            sReturn = "EXT:"
            rc = sReturn
            Me.AddHistoryLogEntryStandardValueRule(74406, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.ConstantAdded, BomHistoryTargets.BomInstructionValue, "EXT:")
            sReturn = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Exterior Frame Color")
            rc &= sReturn
            Me.AddHistoryLogEntryVirtualFunctionRule(74411, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.ConstantConcatenated, BomHistoryTargets.BomInstructionValue, "Get Other Assembly Instruction Value", "Current Assembly", "Exterior Frame Color")
            sReturn = "/ INT:"
            rc &= sReturn
            Me.AddHistoryLogEntryStandardValueRule(74413, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.ConstantConcatenated, BomHistoryTargets.BomInstructionValue, "/ INT:")
            sReturn = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Interior Frame Color")
            rc &= sReturn
            Me.AddHistoryLogEntryVirtualFunctionRule(74412, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.ConstantConcatenated, BomHistoryTargets.BomInstructionValue, "Get Other Assembly Instruction Value", "Current Assembly", "Interior Frame Color")

        End If
        Return rc
    End Function

    ''' <summary>
    ''' Entry point for case 975. The value defaults to "No" and is replaced by the
    ''' exterior/interior label only when the base colour answer is "Cream White #137", the frame
    ''' height value is at least 83 and the series passes the nested filter. Example: height 82.9
    ''' stays "No", while height 83 with series 4 gives the label. SourceWindow must not be Nothing,
    ''' because its ParentWrapping and Grilleapp are read at once.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case975(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer) As String
        Dim sReturn = String.Empty
        Dim oWindow As AWindow = SourceWindow
        Dim oVSAWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oVSAWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule = New BOMRule()

        oRule.Window = oWindow
        oRule.Wrapping = oVSAWrapping
        oRule.GrilleApp = oGrilleApp

        Dim sTemp As String = String.Empty
        Dim bConditionsMet As Boolean
        Dim winProps = New WindowInfo_WNPIV975(oWindow)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID, PartID)
        ' Sets and logs the default first, so a history entry for "No" is recorded even when a
        ' later rule overwrites it.
        If (1 = 1) Then
            sTemp = "No"
            sReturn = sTemp
            Me.AddHistoryLogEntryStandardValueRule(73951, sReturn, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.ConstantAdded, BomHistoryTargets.BomInstructionValue, "No")
        End If
        oRule.SetMainProperties(73960, 0, 0, 0, 0, 0)
        ' Both tests must hold; AndAlso skips reading the height when the colour does not match.
        If ((CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.StringType, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.BaseColor_ColorFinish, "Base Color", "Base Color")) = "Cream White #137") AndAlso (winProps.DV3_FrameHeightValue >= 83)) Then
            sReturn = GetWindowPartInstructionValue_Case975_R73960(AssemblyID, PartID, InstructionID, sReturn, oRule, winProps, oAttributes)
        End If
        Return sReturn
    End Function

    ''' <summary>
    ''' Series filter for case 975: only series IDs 2, 4, 5, 6, 21, 22 and 23 go on to build the
    ''' label. Any other series, for example 18, keeps the "No" passed in as rc.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case975_R73960(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPIV975, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        If ((winProps.iSeriesID = 5) OrElse (winProps.iSeriesID = 4) OrElse (winProps.iSeriesID = 6) OrElse (winProps.iSeriesID = 2) OrElse (winProps.iSeriesID = 21) OrElse (winProps.iSeriesID = 22) OrElse (winProps.iSeriesID = 23)) Then
            rc = GetWindowPartInstructionValue_Case975_R73964(AssemblyID, PartID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Builds the same label as the case 267 builder but with " / INT:" as the separator, so
    ''' exterior "White" and interior "Oak" give "EXT:White / INT:Oak". The first step overwrites
    ''' the incoming "No".
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case975_R73964(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPIV975, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sReturn = String.Empty
        If (1 = 1) Then
            sReturn = "EXT:"
            rc = sReturn
            Me.AddHistoryLogEntryStandardValueRule(73952, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.ConstantAdded, BomHistoryTargets.BomInstructionValue, "EXT:")
            sReturn = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Exterior Frame Color")
            rc &= sReturn
            Me.AddHistoryLogEntryVirtualFunctionRule(73962, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.ConstantConcatenated, BomHistoryTargets.BomInstructionValue, "Get Other Assembly Instruction Value", "Current Assembly", "Exterior Frame Color")
            sReturn = " / INT:"
            rc &= sReturn
            Me.AddHistoryLogEntryStandardValueRule(73961, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.ConstantConcatenated, BomHistoryTargets.BomInstructionValue, " / INT:")
            sReturn = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Interior Frame Color")
            rc &= sReturn
            Me.AddHistoryLogEntryVirtualFunctionRule(73963, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.ConstantConcatenated, BomHistoryTargets.BomInstructionValue, "Get Other Assembly Instruction Value", "Current Assembly", "Interior Frame Color")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Entry point for case 969. Parts 341 and 79 take the current assembly's Slab Width
    ''' instruction value. Every other part returns an empty string with no history entry.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case969(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer) As String
        Dim sReturn = String.Empty
        Dim oWindow As AWindow = SourceWindow
        Dim oVSAWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oVSAWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule = New BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oVSAWrapping
        oRule.GrilleApp = oGrilleApp
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID, PartID)
        If ((PartID = 341) OrElse (PartID = 79)) Then
            sReturn = GetWindowPartInstructionValue_Case969_R73692(AssemblyID, PartID, InstructionID, sReturn, oRule, oAttributes)

        End If
        Return sReturn
    End Function

    ''' <summary>
    ''' Copies the Slab Width instruction value as is, replaces rc and logs it as ConstantAdded.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case969_R73692(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sReturn = String.Empty
        If (1 = 1) Then
            sReturn = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slab Width")
            rc = sReturn
            Me.AddHistoryLogEntryVirtualFunctionRule(73689, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.ConstantAdded, BomHistoryTargets.BomInstructionValue, "Get Other Assembly Instruction Value", "Current Assembly", "Slab Width")


        End If
        Return rc
    End Function

    ''' <summary>
    ''' Entry point for case 904. The starting value comes from the Case904_S3 helper, and one later
    ''' rule may overwrite it.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case904(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer) As String
        Dim sReturn = String.Empty
        Dim oWindow As AWindow = SourceWindow
        Dim oVSAWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oVSAWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule = New BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oVSAWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sTemp As String = String.Empty
        Dim bConditionsMet As Boolean
        Dim winProps = New WindowInfo_WNPIV904(oWindow)
        If (1 = 1) Then
            ' The constant condition means the helper is always called. Its result is what the
            ' function returns when the aluminium rule below does not match.
            sReturn = GetWindowPartInstructionValue_Case904_S3(AssemblyID, PartID, InstructionID, sReturn, oRule, winProps)
        End If
        ' Example: part 550, series 18 and Luma Extension Material answer "Aluminum" give
        ' "ALUMINIUM", spelled that way, whatever the helper returned. Part 550 in series 17 keeps
        ' the helper's value.
        oRule.SetMainProperties(84308, 0, 0, 0, 904, 0)
        If ((PartID = 550) AndAlso (winProps.iSeriesID = 18) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_LumaExtensionMaterialAnswer", RuleVariableTypes.StringType, winProps.QV3_Frame_LumaExtensionMaterialAnswer, RuleSections.BaseColor_ColorFinish, "Frame", "Luma Extension Material")) = "Aluminum")) Then
            sTemp = "ALUMINIUM"
            sReturn = sTemp
            Me.AddHistoryLogEntryStandardValueRule(84308, sReturn, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.ConstantAdded, BomHistoryTargets.BomInstructionValue, "ALUMINIUM")

        End If

        Return sReturn
    End Function

End Class
