' Builds part-number strings for window bill-of-materials cases 287, 291 and 281 by joining fixed
' codes, lookup-table codes and a custom-function value onto a running string, rc. A history entry
' is written after each piece is added. The case entry methods take a window and build a BOMRule
' context from the window, its parent wrapping and its grille app, along with a per-case
' WindowInfo object. They then pass rc down through rule methods, whose names end in a rule ID.
' Each rule method receives rc ByVal, appends to it or replaces it, and returns it, so every
' caller must store the return value. Conditions read estimating-question answers through
' CSRuleVariableValue, using the shared oRule after a SetMainProperties call.
Imports WeltaRia.PKLibrary.[Shared]


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Script Generated Case Methods"
    ''' <summary>
    ''' Appends up to three pieces to the incoming rc and returns the result: a prefix letter, the
    ''' GETCURRENTAINST804 custom value, and a trailing letter. The letters depend on AssemblyID,
    ''' the base product type and the operating-panel answer. For example, AssemblyID 130 with type
    ''' _40 and answer "Left Operating Panel (Exterior View)" returns rc &amp; "M" &amp; custom
    ''' &amp; "L". AssemblyID 131 with the same type and answer returns rc &amp; "F" &amp; custom,
    ''' with no trailing letter.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case287_R68412(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPC287, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        'assumes that all properties of winProps have been initialized and that 
        'oRule's Window, Wrapping, and GrilleApp properties have been set

        Dim sTemp As String = String.Empty

        ' The rule properties set here are the ones in effect when oRule is passed to
        ' CSRuleVariableValue in the condition below, so this call has to come before that
        ' condition.
        oRule.SetMainProperties(68410, 0, 0, 287, 0, 0)
        ' AndAlso binds tighter than OrElse, so this reads (130 and Left) or (131 and Right). The
        ' test at the "F" rule pairs the same answers the other way round. So for assembly 130 or
        ' 131 with either of these answers, exactly one of "M" and "F" is added. Any other
        ' assembly or answer gets neither letter.
        If AssemblyID = 130 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.EstimatingQuestion, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Wrapping, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)" OrElse AssemblyID = 131 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.EstimatingQuestion, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Wrapping, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)" Then
            sTemp = "M"
            rc &= sTemp
            ' The logged value is rc after the append, so the history shows the part number as it
            ' grows, along with the rule ID and the literal that was added.
            Me.AddHistoryLogEntryStandardValueRule(68410, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddedPart, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "M")
        End If

        oRule.SetMainProperties(68411, 0, 0, 287, 0, 0)
        If AssemblyID = 130 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.EstimatingQuestion, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Wrapping, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)" OrElse AssemblyID = 131 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.EstimatingQuestion, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Wrapping, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)" Then
            sTemp = "F"
            rc &= sTemp
            Me.AddHistoryLogEntryStandardValueRule(68411, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddedPart, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "F")
        End If

        ' This step has no condition, so the custom value is appended on every call even when no
        ' prefix letter was added. It is logged under 68404 without a SetMainProperties call of
        ' its own.
        sTemp = Me.CustomBOMValue("GETCURRENTAINST804", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))
        rc &= sTemp
        Me.AddHistoryLogEntryCustomFunctionRule(68404, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddedPart, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "GETCURRENTAINST804")

        oRule.SetMainProperties(68405, 0, 0, 287, 0, 0)
        ' This groups as (130, _40, Left) or (130, _50) or (173, _60). So assembly 130 with type
        ' _50 gets "L" whatever the panel answer is, and 173 gets "L" only with type _60.
        If AssemblyID = 130 AndAlso winProps.iBasePType = WeltaRia.ProductTypes._40 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.EstimatingQuestion, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Wrapping, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)" OrElse AssemblyID = 130 AndAlso winProps.iBasePType = WeltaRia.ProductTypes._50 OrElse AssemblyID = 173 AndAlso winProps.iBasePType = WeltaRia.ProductTypes._60 Then
            sTemp = "L"
            rc &= sTemp
            Me.AddHistoryLogEntryStandardValueRule(68405, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddedPart, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "L")
        End If

        oRule.SetMainProperties(68408, 0, 0, 287, 0, 0)
        ' This mirrors the "L" test using 131, 172 and the Right answer. The "L" test needs
        ' assembly 130 or 173 and this one needs 131 or 172, so at most one trailing letter is
        ' ever added.
        If AssemblyID = 131 AndAlso winProps.iBasePType = WeltaRia.ProductTypes._40 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.EstimatingQuestion, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Wrapping, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)" OrElse AssemblyID = 131 AndAlso winProps.iBasePType = WeltaRia.ProductTypes._50 OrElse AssemblyID = 172 AndAlso winProps.iBasePType = WeltaRia.ProductTypes._60 Then
            sTemp = "R"
            rc &= sTemp
            Me.AddHistoryLogEntryStandardValueRule(68408, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddedPart, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "R")
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Chooses between the non-center and the center sub-rule based on the operating-panel answer.
    ''' The two conditions are exact complements over the same two center answers, so for a given
    ''' answer exactly one of R68425 and R68424 runs. Its result is stored back into rc.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case287_R68415(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPC287, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        'assumes that all properties of winProps have been initialized and that 
        'oRule's Window, Wrapping, and GrilleApp properties have been set

        oRule.SetMainProperties(68425, 0, 0, 0, 0, 0)
        ' The answer is fetched twice, and the branch runs only when it is neither "Center Panel
        ' Operating Right" nor "Center Panel Operating Left".
        If CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.EstimatingQuestion, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Wrapping, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Right" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.EstimatingQuestion, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Wrapping, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Left" Then
            rc = Me.GetWindowPartIDValue_Case287_R68425(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        ' This call runs even when the first branch was taken, so oRule always leaves this method
        ' set to rule 68424.
        oRule.SetMainProperties(68424, 0, 0, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.EstimatingQuestion, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Wrapping, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.EstimatingQuestion, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Wrapping, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right" Then
            rc = Me.GetWindowPartIDValue_Case287_R68424(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Handles the non-center layout and reads only AssemblyID. Assembly 132 starts with "F" and
    ''' assemblies 130 and 131 with "M", then the custom value follows. After that, 130 adds "L" and
    ''' 131 adds "R". For example, 131 gives rc &amp; "M" &amp; custom &amp; "R", 132 gives rc &amp;
    ''' "F" &amp; custom, and any other ID gets only the custom value.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case287_R68425(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPC287, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        'assumes that all properties of winProps have been initialized and that 
        'oRule's Window, Wrapping, and GrilleApp properties have been set

        Dim sTemp As String = String.Empty

        If AssemblyID = 132 Then
            sTemp = "F"
            rc &= sTemp
            Me.AddHistoryLogEntryStandardValueRule(68414, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddedPart, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "F")
        End If

        ' Assemblies 130 and 131 share the "M" prefix here and are told apart only by the trailing
        ' letter added after the custom value.
        If AssemblyID = 130 OrElse AssemblyID = 131 Then
            sTemp = "M"
            rc &= sTemp
            Me.AddHistoryLogEntryStandardValueRule(68416, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddedPart, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "M")
        End If

        ' The custom value always lands between the prefix letter and the hand letter, so the
        ' order of these steps is the order of the characters in the part number.
        sTemp = Me.CustomBOMValue("GETCURRENTAINST804", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))
        rc &= sTemp
        Me.AddHistoryLogEntryCustomFunctionRule(68420, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddedPart, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "GETCURRENTAINST804")

        If AssemblyID = 130 Then
            sTemp = "L"
            rc &= sTemp
            Me.AddHistoryLogEntryStandardValueRule(68427, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddedPart, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "L")
        End If

        If AssemblyID = 131 Then
            sTemp = "R"
            rc &= sTemp
            Me.AddHistoryLogEntryStandardValueRule(68428, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddedPart, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "R")
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Handles the center layout. The prefix letters are swapped compared with R68425: 132 gets "M"
    ''' and 130 or 131 get "F". Only assembly 132 gets a trailing letter, chosen from the center
    ''' answer. For example, 132 with "Center Panel Operating Right" gives rc &amp; "M" &amp; custom
    ''' &amp; "R", while 130 gives rc &amp; "F" &amp; custom.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case287_R68424(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPC287, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        'assumes that all properties of winProps have been initialized and that 
        'oRule's Window, Wrapping, and GrilleApp properties have been set

        Dim sTemp As String = String.Empty

        If AssemblyID = 132 Then
            sTemp = "M"
            rc &= sTemp
            Me.AddHistoryLogEntryStandardValueRule(68423, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddedPart, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "M")
        End If

        If AssemblyID = 130 OrElse AssemblyID = 131 Then
            sTemp = "F"
            rc &= sTemp
            Me.AddHistoryLogEntryStandardValueRule(68422, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddedPart, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "F")
        End If

        ' Like the other rule methods, this appends the custom value with no condition. It is
        ' logged here under 68426.
        sTemp = Me.CustomBOMValue("GETCURRENTAINST804", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))
        rc &= sTemp
        Me.AddHistoryLogEntryCustomFunctionRule(68426, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddedPart, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "GETCURRENTAINST804")

        ' The rule is set right before its condition because the condition reads the answer
        ' through oRule. The same ID, 68429, is used for the log entry.
        oRule.SetMainProperties(68429, 0, 0, 287, 0, 0)
        ' The two center answers exclude each other, so assembly 132 gets either "L" or "R" and
        ' never both.
        If AssemblyID = 132 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.EstimatingQuestion, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Wrapping, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left" Then
            sTemp = "L"
            rc &= sTemp
            Me.AddHistoryLogEntryStandardValueRule(68429, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddedPart, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "L")
        End If

        ' Rule 73551 follows the same set-then-test order as 68429 and is also logged under its
        ' own ID.
        oRule.SetMainProperties(73551, 0, 0, 287, 0, 0)
        If AssemblyID = 132 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.EstimatingQuestion, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Wrapping, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right" Then
            sTemp = "R"
            rc &= sTemp
            Me.AddHistoryLogEntryStandardValueRule(73551, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddedPart, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "R")
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Follows the same three-part pattern, keyed on assemblies 130/131 versus 172/173, and reads
    ''' only AssemblyID. For example, 173 gives rc &amp; "M" &amp; custom &amp; "L", 172 gives rc
    ''' &amp; "M" &amp; custom &amp; "R", and 130 gives rc &amp; "F" &amp; custom.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case287_R68418(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPC287, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        'assumes that all properties of winProps have been initialized and that 
        'oRule's Window, Wrapping, and GrilleApp properties have been set

        Dim sTemp As String = String.Empty

        If AssemblyID = 130 OrElse AssemblyID = 131 Then
            sTemp = "F"
            rc &= sTemp
            Me.AddHistoryLogEntryStandardValueRule(68419, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddedPart, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "F")
        End If

        ' The "M" prefix goes to 172 and 173, the two IDs that receive a trailing letter below.
        ' 130 and 131 get "F" and no trailing letter.
        If AssemblyID = 173 OrElse AssemblyID = 172 Then
            sTemp = "M"
            rc &= sTemp
            Me.AddHistoryLogEntryStandardValueRule(68417, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddedPart, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "M")
        End If

        ' This step is unconditional, so an AssemblyID outside 130, 131, 172 and 173 still gets
        ' the custom value.
        sTemp = Me.CustomBOMValue("GETCURRENTAINST804", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))
        rc &= sTemp
        Me.AddHistoryLogEntryCustomFunctionRule(68421, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddedPart, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "GETCURRENTAINST804")

        If AssemblyID = 172 Then
            sTemp = "R"
            rc &= sTemp
            Me.AddHistoryLogEntryStandardValueRule(68431, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddedPart, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "R")
        End If

        If AssemblyID = 173 Then
            sTemp = "L"
            rc &= sTemp
            Me.AddHistoryLogEntryStandardValueRule(68430, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddedPart, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "L")
        End If

        Return rc
    End Function
    ''' <summary>
    ''' The entry point for case 291. It builds the rule context and winProps, then starts rc fresh
    ''' as "RH__" &amp; base color code &amp; "PBTR" &amp; sill depth code, using two lookup tables.
    ''' When the sill condition holds, it passes rc to R88682, which may replace rc completely, and
    ''' returns the final string.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case291(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        'needed for measurements
        Dim rc As String = String.Empty
        ' Reading ParentWrapping and Grilleapp directly from the window means a Nothing
        ' SourceWindow raises a NullReferenceException here.
        Dim window As WeltaRia.AWindow = SourceWindow
        Dim wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim grilleapp As WeltaRia.AGrilleApp = Nothing
        wrapping = window.ParentWrapping
        grilleapp = window.Grilleapp
        ' oRule carries the window, wrapping and grille app that the rule methods' header comments
        ' expect to be set before they run.
        Dim oRule As New NonCS_BillOfMaterials.BOMRule()
        oRule.Window = window
        oRule.Wrapping = wrapping
        oRule.GrilleApp = grilleapp

        'need to declare a variable for every lookup table value
        Dim sTemp As String = String.Empty
        ' sTemp2 holds the question answer that is used as the lookup key, and sTemp holds the
        ' code returned by the lookup.
        Dim sTemp2 As String = String.Empty



        'need to create an instance of a windows information class to populate its members
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNPC291(window)

        ' The flag is a local constant True, so the block below always runs and cannot be switched
        ' off from outside.
        Dim bAssignCatNum As Boolean = True

        If bAssignCatNum Then

            ' rc is assigned here, not appended, so any earlier value is discarded. In this file,
            ' assignments are logged as AddedString and appends as AddedPart.
            sTemp = "RH__"
            rc = sTemp
            Me.AddHistoryLogEntryStandardValueRule(60752, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddedString, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "RH__")

            oRule.SetMainProperties(60753, 0, 0, 291, 0, 0)
            ' The second argument, 450, matches the table ID string passed to LookupAttribute two
            ' lines below, so the two must be changed together.
            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
            ' The base color answer is read through CSRuleVariableValue with oRule set for rule
            ' 60753, and not straight from winProps.
            sTemp2 = Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.EstimatingQuestion, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.Window, "Base Color", "Base Color"))
            ' DirectCast requires the running object to be a WeltaRia.VSAPKLibrary, or it throws
            ' InvalidCastException. The returned code is appended as is, with no check for an
            ' empty result.
            sTemp = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupAttribute(sTemp2, String.Empty, String.Empty, "450")
            rc &= sTemp
            Me.AddHistoryLogEntryLookupTableRule(60753, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddedPart, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "Slider PVC Base Color Code")

            ' "PBTR" sits between the two lookup codes, which gives the order "RH__", color code,
            ' "PBTR", depth code.
            sTemp = "PBTR"
            rc &= sTemp
            Me.AddHistoryLogEntryStandardValueRule(60754, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddedPart, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "PBTR")

            oRule.SetMainProperties(60755, 0, 0, 291, 0, 0)
            ' This uses the same pattern as the color lookup. Table 526 appears both here and in
            ' the LookupAttribute call, and the key is the QV4 base jamb depth answer.
            oRule.SetLookupProperties(432, 526, "Frame Sill Depth Code (Slider)")
            sTemp2 = Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_BaseJambDepthAnswer", RuleVariableTypes.EstimatingQuestion, winProps.QV4_Frame_BaseJambDepthAnswer, RuleSections.Window, "Frame", "Base Jamb Depth"))
            sTemp = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupAttribute(sTemp2, String.Empty, String.Empty, "526")
            rc &= sTemp
            Me.AddHistoryLogEntryLookupTableRule(60755, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddedPart, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "Frame Sill Depth Code (Slider)")

        End If

        ' This rule ID only frames the condition below and is not logged in this method.
        oRule.SetMainProperties(88682, 0, 0, 0, 0, 0)
        ' This groups as "All PVC Sill" for any series, or "Aluminum Sill" only for series 21, 22,
        ' 23 or 24. For anything else, rc keeps the RH__ string built above.
        If CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_SillTypeAnswer", RuleVariableTypes.EstimatingQuestion, winProps.QV5_Frame_SillTypeAnswer, RuleSections.Wrapping, "Frame", "Sill Type")) = "All PVC Sill" OrElse winProps.iSeriesID = 21 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_SillTypeAnswer", RuleVariableTypes.EstimatingQuestion, winProps.QV5_Frame_SillTypeAnswer, RuleSections.Wrapping, "Frame", "Sill Type")) = "Aluminum Sill" OrElse winProps.iSeriesID = 22 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_SillTypeAnswer", RuleVariableTypes.EstimatingQuestion, winProps.QV5_Frame_SillTypeAnswer, RuleSections.Wrapping, "Frame", "Sill Type")) = "Aluminum Sill" OrElse winProps.iSeriesID = 23 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_SillTypeAnswer", RuleVariableTypes.EstimatingQuestion, winProps.QV5_Frame_SillTypeAnswer, RuleSections.Wrapping, "Frame", "Sill Type")) = "Aluminum Sill" OrElse winProps.iSeriesID = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_SillTypeAnswer", RuleVariableTypes.EstimatingQuestion, winProps.QV5_Frame_SillTypeAnswer, RuleSections.Wrapping, "Frame", "Sill Type")) = "Aluminum Sill" Then
            rc = Me.GetWindowPartIDValue_Case291_R88682(AssemblyID, PartID, rc, oRule, winProps)
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Splits on jamb width. Answers of exactly 5 3/8" or 6 5/8" go to R88683, and everything else
    ''' goes to R88684. The two tests are complements, so exactly one of them runs.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case291_R88682(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPC291) As String
        'assumes that all properties of winProps have been initialized and that 
        'oRule's Window, Wrapping, and GrilleApp properties have been set

        oRule.SetMainProperties(88683, 0, 0, 0, 0, 0)
        ' The doubled quote inside each literal stands for one quotation mark, so the answer has
        ' to end with the inch mark to match.
        If CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_JambWidthAnswer", RuleVariableTypes.EstimatingQuestion, winProps.QV6_Frame_JambWidthAnswer, RuleSections.Wrapping, "Frame", "Jamb Width")) = "5 3/8""" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_JambWidthAnswer", RuleVariableTypes.EstimatingQuestion, winProps.QV6_Frame_JambWidthAnswer, RuleSections.Wrapping, "Frame", "Jamb Width")) = "6 5/8""" Then
            rc = Me.GetWindowPartIDValue_Case291_R88683(AssemblyID, PartID, rc, oRule, winProps)
        End If

        oRule.SetMainProperties(88684, 0, 0, 0, 0, 0)
        ' This is the exact negation of the test at rule 88683, including an empty or unexpected
        ' answer.
        If CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_JambWidthAnswer", RuleVariableTypes.EstimatingQuestion, winProps.QV6_Frame_JambWidthAnswer, RuleSections.Wrapping, "Frame", "Jamb Width")) <> "5 3/8""" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_JambWidthAnswer", RuleVariableTypes.EstimatingQuestion, winProps.QV6_Frame_JambWidthAnswer, RuleSections.Wrapping, "Frame", "Jamb Width")) <> "6 5/8""" Then
            rc = Me.GetWindowPartIDValue_Case291_R88684(AssemblyID, PartID, rc, oRule, winProps)
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Replaces rc instead of appending to it. When called from Case291, a series outside 21 to 24
    ''' can only arrive with "All PVC Sill" and becomes "AH__WPAPS5". Series 21 to 24 with "All PVC
    ''' Sill" becomes "AH__WVAPS5-2". Series 21 to 24 with "Aluminum Sill" matches neither test and
    ''' keeps the RH__ string.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case291_R88683(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPC291) As String
        'assumes that all properties of winProps have been initialized and that 
        'oRule's Window, Wrapping, and GrilleApp properties have been set

        Dim sTemp As String = String.Empty

        ' This test and the one below exclude each other by series, so at most one replacement
        ' happens.
        If winProps.iSeriesID <> 21 AndAlso winProps.iSeriesID <> 22 AndAlso winProps.iSeriesID <> 23 AndAlso winProps.iSeriesID <> 24 Then
            sTemp = "AH__WPAPS5"
            rc = sTemp
            Me.AddHistoryLogEntryStandardValueRule(88499, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddedString, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "AH__WPAPS5")
        End If

        oRule.SetMainProperties(88501, 0, 0, 291, 0, 0)
        ' Each clause pairs one series in 21 to 24 with "All PVC Sill". The grouping follows
        ' AndAlso binding tighter than OrElse.
        If winProps.iSeriesID = 21 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_SillTypeAnswer", RuleVariableTypes.EstimatingQuestion, winProps.QV5_Frame_SillTypeAnswer, RuleSections.Wrapping, "Frame", "Sill Type")) = "All PVC Sill" OrElse winProps.iSeriesID = 22 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_SillTypeAnswer", RuleVariableTypes.EstimatingQuestion, winProps.QV5_Frame_SillTypeAnswer, RuleSections.Wrapping, "Frame", "Sill Type")) = "All PVC Sill" OrElse winProps.iSeriesID = 23 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_SillTypeAnswer", RuleVariableTypes.EstimatingQuestion, winProps.QV5_Frame_SillTypeAnswer, RuleSections.Wrapping, "Frame", "Sill Type")) = "All PVC Sill" OrElse winProps.iSeriesID = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_SillTypeAnswer", RuleVariableTypes.EstimatingQuestion, winProps.QV5_Frame_SillTypeAnswer, RuleSections.Wrapping, "Frame", "Sill Type")) = "All PVC Sill" Then
            sTemp = "AH__WVAPS5-2"
            rc = sTemp
            Me.AddHistoryLogEntryStandardValueRule(88501, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddedString, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "AH__WVAPS5-2")
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Always replaces rc with "AH__WVAPS7", because the flag below is a constant True. For any
    ''' qualifying sill whose jamb width is not one of the two listed values, the case 291 result is
    ''' exactly this string, and the RH__ code built earlier is dropped.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case291_R88684(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPC291) As String
        'assumes that all properties of winProps have been initialized and that 
        'oRule's Window, Wrapping, and GrilleApp properties have been set

        Dim sTemp As String = String.Empty

        Dim bAssignCatNum As Boolean = True

        If bAssignCatNum Then

            sTemp = "AH__WVAPS7"
            rc = sTemp
            Me.AddHistoryLogEntryStandardValueRule(88685, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddedString, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "AH__WVAPS7")

        End If

        Return rc
    End Function
    ''' <summary>
    ''' The entry point for case 281. It uses the same context setup as case 291. It starts rc as
    ''' "RH__PRWRB1" and appends the sill depth code from table 526, keyed on the QV2 base jamb
    ''' depth answer. Only series 1 passes rc on for further rule processing. For example, series 2
    ''' returns "RH__PRWRB1" &amp; depth code.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case281(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        'needed for measurements
        Dim rc As String = String.Empty
        Dim window As WeltaRia.AWindow = SourceWindow
        Dim wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim grilleapp As WeltaRia.AGrilleApp = Nothing
        wrapping = window.ParentWrapping
        grilleapp = window.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule()
        oRule.Window = window
        oRule.Wrapping = wrapping
        oRule.GrilleApp = grilleapp

        'need to declare a variable for every lookup table value
        Dim sTemp As String = String.Empty
        Dim sTemp2 As String = String.Empty



        'need to create an instance of a windows information class to populate its members
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNPC281(window)

        ' This is also a constant True, so the starting code and the depth lookup always run.
        Dim bAssignCatNum As Boolean = True

        If bAssignCatNum Then

            sTemp = "RH__PRWRB1"
            rc = sTemp
            Me.AddHistoryLogEntryStandardValueRule(60748, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddedString, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "RH__PRWRB1")

            oRule.SetMainProperties(60749, 0, 0, 281, 0, 0)
            ' Table 526 is shared with case 291's sill depth lookup, but the key here comes from a
            ' differently numbered question property.
            oRule.SetLookupProperties(432, 526, "Frame Sill Depth Code (Slider)")
            sTemp2 = Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BaseJambDepthAnswer", RuleVariableTypes.EstimatingQuestion, winProps.QV2_Frame_BaseJambDepthAnswer, RuleSections.Window, "Frame", "Base Jamb Depth"))
            sTemp = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupAttribute(sTemp2, String.Empty, String.Empty, "526")
            rc &= sTemp
            Me.AddHistoryLogEntryLookupTableRule(60749, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddedPart, NonCS_BillOfMaterials.BomHistoryTargets.PartNumber, "Frame Sill Depth Code (Slider)")

        End If

        ' For series 1, rc is replaced by whatever R67780 returns for the built string. Every
        ' other series returns the RH__PRWRB1 string unchanged.
        If winProps.iSeriesID = 1 Then
            rc = Me.GetWindowPartIDValue_Case281_R67780(AssemblyID, PartID, rc, oRule, winProps)
        End If

        Return rc
    End Function
#End Region

End Class
