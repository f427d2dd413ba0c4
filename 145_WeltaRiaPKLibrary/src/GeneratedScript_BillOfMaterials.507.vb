' Builds the physical part-number string for a window BOM part, with one private function for each
' case number (71, 78, 79, 85, 94), called with the source window, assembly ID and part ID. Each
' function wraps the window, its parent wrapping and its grille application in a BOMRule, then
' runs its rules in order. A rule either replaces the accumulated string or appends to it, and an
' AddHistoryLogEntry call records the rule number and the string as it stands after that step.
' Conditions come from questionnaire answers read through CSRuleVariableValue, from lookup tables
' read through DataAccess.LookupAttribute, or from named custom conditions cached on a per-case
' WindowInfo object behind CFNotSet flags. Larger rule groups run in helper functions that take
' the current string and return it, possibly replaced, so call order decides which value wins.
Imports WeltaRia.PKLibrary.NonCS_BillOfMaterials
Imports ZALDETIA.PK140.PKLibrary
Imports System

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Builds HA-, then a weatherstrip colour code from lookup table 381, then PBCS, and then adds
    ''' -L, -R and -OS as their conditions hold. The suffix checks are independent of each other, so
    ''' several can be added. For example, if the lookup returns AB, both custom conditions are true
    ''' and the swing answer is Outswing, the result is HA-ABPBCS-L-R-OS; with none of them true it
    ''' is HA-ABPBCS.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case71(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        ' Rule for Window Parts  

        Dim rc As String = String.Empty
        Dim oWin As AWindow = SourceWindow
        Dim oMIREVELWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        ' ParentWrapping and Grilleapp are read straight from SourceWindow, so a Nothing window
        ' fails here with a NullReferenceException before any rule runs.
        oMIREVELWrapping = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp

        ' The rule object is passed into every CSRuleVariableValue call, so its main and lookup
        ' properties must be set for the rule being evaluated before the answer is read.
        Dim oRule As BOMRule = New BOMRule
        'setup the bomrule properties.
        oRule.Window = oWin
        oRule.Wrapping = oMIREVELWrapping
        oRule.GrilleApp = oGrilleApp

        Dim sPartName As String = String.Empty
        Dim sValue As String = String.Empty

        Dim bResult As Boolean

        '-------------- Data Initialization Block

        ' VariableInitBlock
        Dim oWindowInfo As New WindowInfo_WNPC71(oWin)

        Dim oCustomAttributes As BOMLookupRoutineAttributes
        ' This attribute bundle pairs the window with the assembly ID and is the argument wrapped
        ' into every CustomCondition call in this function.
        oCustomAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        'rule Property Block.
        bResult = True
        ' bResult was just set to True, so this block always runs and the part number always
        ' starts from HA-.
        If bResult = True Then
            sPartName = "HA-"
            rc = sPartName
            ' SetValueToAttribute marks the start of the string: rc is assigned here, not appended
            ' to, and the history entry records the value rc holds after this step.
            AddHistoryLogEntryStandardValueRule(86247, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValueToAttribute, BomHistoryTargets.PartPhysicalPartNumber, "HA-")

            'first set next rule property block.
            oRule.SetMainProperties(86249, 0, 0, 71, 0, 0)
            ' Points oRule at table 381 before the answer is read; the same table ID is then
            ' passed as text to LookupAttribute.
            oRule.SetLookupProperties(334, 381, "Frame WeatherStrip Color Code")
            ' The colour answer is read under the lookup-table section, so it serves as the lookup
            ' key rather than as a unit condition.
            sValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripColorAnswer", RuleVariableTypes.Answer, oWindowInfo.QV2_Frame_WeatherstripColorAnswer, RuleSections.LookupTable, "Frame", "Weatherstrip Color"))
            ' DirectCast requires this instance to be a VSAPKLibrary at run time, or an
            ' InvalidCastException is thrown. The looked-up code is appended unchanged, so an
            ' empty result leaves rc as HA- and then PBCS follows directly.
            sPartName = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(sValue, String.Empty, String.Empty, "381")
            rc &= sPartName
            AddHistoryLogEntryLookupTableRule(86249, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartPhysicalPartNumber, "Frame WeatherStrip Color Code")

            sPartName = "PBCS"
            rc &= sPartName
            AddHistoryLogEntryStandardValueRule(86251, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartPhysicalPartNumber, "PBCS")
        End If
        ' The custom condition is computed only while its CFNotSet flag is True, and the flag is
        ' then cleared. Later checks of the same condition on this WindowInfo therefore reuse the
        ' stored result instead of calling CustomCondition again.
        If oWindowInfo.CFNotSet_AcI432Clt = True Then
            oWindowInfo.CF_AcI432Clt = CustomCondition("AcI432Clt", New CustomBOMValueConditionParam(oCustomAttributes))
            oWindowInfo.CFNotSet_AcI432Clt = False
        End If
        'property Clause.
        bResult = oWindowInfo.CF_AcI432Clt
        If bResult = True Then
            sPartName = "-L"
            rc &= sPartName
            AddHistoryLogEntryStandardValueRule(13929, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartPhysicalPartNumber, "-L")
        End If
        ' This check is independent of the -L check, so a window for which both conditions hold
        ' gets -L-R, in that order.
        If oWindowInfo.CFNotSet_AcI432Crt = True Then
            oWindowInfo.CF_AcI432Crt = CustomCondition("AcI432Crt", New CustomBOMValueConditionParam(oCustomAttributes))
            oWindowInfo.CFNotSet_AcI432Crt = False
        End If
        'property Clause.
        bResult = oWindowInfo.CF_AcI432Crt
        If bResult = True Then
            sPartName = "-R"
            rc &= sPartName
            AddHistoryLogEntryStandardValueRule(13930, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartPhysicalPartNumber, "-R")
        End If


        '--------------Main Rules for Variables that are of Type Measurement. 
        '-------------- First set the Main Properties for next rule...


        'And Clauses for Recipes.
        'first set next rule property block.
        oRule.SetMainProperties(81814, 0, 0, 71, 0, 0)


        'First Set Property (or attribute) Block for next rule.
        'first Active Clause.
        bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_SwingOrientationAnswer", RuleVariableTypes.Answer, oWindowInfo.QV4_UnitType_SwingOrientationAnswer, RuleSections.Unit, "Unit Type", "Swing Orientation")) = "Outswing")


        'property Clause.
        If bResult = True Then
            ' Only the exact answer text Outswing appends -OS; any other answer leaves rc
            ' unchanged.
            sPartName = "-OS"
            rc &= sPartName
            AddHistoryLogEntryStandardValueRule(81814, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartPhysicalPartNumber, "-OS")
        End If

        ' The result is never empty here, because HA- and PBCS are always written before any
        ' condition is tested.
        Return rc
    End Function

    ''' <summary>
    ''' Has no conditions: every call returns ARGONGAS and logs one history entry under rule 16,
    ''' whatever the window, assembly or part.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case78(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim rc As String = String.Empty
        Dim oWin As AWindow = SourceWindow
        Dim oMIREVELWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oMIREVELWrapping = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp

        Dim oRule As BOMRule = New BOMRule
        'setup the bomrule properties.
        oRule.Window = oWin
        oRule.Wrapping = oMIREVELWrapping
        oRule.GrilleApp = oGrilleApp

        Dim sPartName As String = String.Empty

        Dim bResult As Boolean

        '-------------- Data Initialization Block

        'rule Property Block.
        bResult = True
        If bResult = True Then
            sPartName = "ARGONGAS"
            rc = sPartName
            AddHistoryLogEntryStandardValueRule(16, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValueToAttribute, BomHistoryTargets.PartPhysicalPartNumber, "ARGONGAS")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Starts from the slab code returned by the GetSlabCode custom value, then lets two helper
    ''' rule groups overwrite it. R86530 runs when the slab is not in a track point; R73292 runs
    ''' when the door or sidelite steel style matches one of six listed XE styles. Both helpers
    ''' replace rc rather than append, so the later one that fires decides the result. For example,
    ''' a slab that is not in a track point becomes PTO_Slab, and then becomes PTO_NOVATECH only if
    ''' the conditions in R73292 also hold.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case79(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        ' End Plates for Doors and (Fixed) Slabs 

        Dim rc As String = String.Empty
        Dim oWin As AWindow = SourceWindow
        Dim oMIREVELWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oMIREVELWrapping = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp

        Dim oRule As BOMRule = New BOMRule
        'setup the bomrule properties.
        oRule.Window = oWin
        oRule.Wrapping = oMIREVELWrapping
        oRule.GrilleApp = oGrilleApp

        Dim sPartName As String = String.Empty

        Dim bResult As Boolean

        '-------------- Data Initialization Block

        ' VariableInitBlock
        Dim sSlabCode As String = String.Empty

        ' This one WindowInfo instance is handed to both helpers, so a condition cached on it here
        ' is not evaluated again inside them.
        Dim oWindowInfo As New WindowInfo_WNPC79(oWin)

        Dim oCustomAttributes As BOMLookupRoutineAttributes
        oCustomAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        'rule Property Block.
        bResult = True
        If bResult = True Then
            ' Logged as a custom-function rule because the value comes from CustomBOMValue rather
            ' than from a fixed string or a table.
            sSlabCode = CustomBOMValue("GetSlabCode", New CustomBOMValueParam(oCustomAttributes))
            sPartName = sSlabCode
            rc = sPartName
            AddHistoryLogEntryCustomFunctionRule(45419, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValueToAttribute, BomHistoryTargets.PartPhysicalPartNumber, "GetSlabCode")
        End If
        ' Caches IsSlabInTrackPoint on oWindowInfo; R86530 later finds the flag already set.
        If oWindowInfo.CFNotSet_IsSlabInTrackPoint = True Then
            oWindowInfo.CF_IsSlabInTrackPoint = CustomCondition("IsSlabInTrackPoint", New CustomBOMValueConditionParam(oCustomAttributes))
            oWindowInfo.CFNotSet_IsSlabInTrackPoint = False
        End If
        'property Clause.
        bResult = Not oWindowInfo.CF_IsSlabInTrackPoint
        ' Negated, so the helper runs only when the slab is not in a track point.
        If bResult = True Then

            ' rc is passed by value, so the helper's replacement takes effect only through this
            ' assignment of its return value.
            rc = GetWindowPartIDValue_Case79_R86530(AssemblyID, PartID, rc, oRule, oWindowInfo, oCustomAttributes)
        End If


        '--------------Main Rules for Variables that are of Type Measurement. 
        '-------------- First set the Main Properties for next rule...


        'And Clauses for Recipes.
        'first set next rule property block.
        oRule.SetMainProperties(73292, 0, 0, 0, 0, 0)


        'First Set Property (or attribute) Block for next rule.
        'Or Clauses for Recipes.
        'first active clause.
        bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_SteelSlabStyleAnswer", RuleVariableTypes.Answer, oWindowInfo.QV5_DoorPanel_SteelSlabStyleAnswer, RuleSections.Unit, "Door Panel", "Steel Slab Style")) = "2-Panel 48 XE Slab")

        'second active Clause.
        If bResult = False Then
            ' Each further clause runs only while no earlier clause has matched. The door style is
            ' compared with two values, then the sidelite style with four, stopping at the first
            ' match.
            bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_SteelSlabStyleAnswer", RuleVariableTypes.Answer, oWindowInfo.QV5_DoorPanel_SteelSlabStyleAnswer, RuleSections.Unit, "Door Panel", "Steel Slab Style")) = "3-Panel XE Slab")
        End If
        'third active Clause.
        If bResult = False Then
            bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV6_SidelitePanel_SteelSideliteStyleAnswer", RuleVariableTypes.Answer, oWindowInfo.QV6_SidelitePanel_SteelSideliteStyleAnswer, RuleSections.Unit, "Sidelite Panel", "Steel Sidelite Style")) = "1-Panel 36 XE")
        End If
        'fourth active Clause.
        If bResult = False Then
            bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV6_SidelitePanel_SteelSideliteStyleAnswer", RuleVariableTypes.Answer, oWindowInfo.QV6_SidelitePanel_SteelSideliteStyleAnswer, RuleSections.Unit, "Sidelite Panel", "Steel Sidelite Style")) = "1-Panel 48 XE")
        End If
        'fifth active Clause.
        If bResult = False Then
            bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV6_SidelitePanel_SteelSideliteStyleAnswer", RuleVariableTypes.Answer, oWindowInfo.QV6_SidelitePanel_SteelSideliteStyleAnswer, RuleSections.Unit, "Sidelite Panel", "Steel Sidelite Style")) = "2-Panel 48 XE Slab")
        End If
        'sixth active Clause.
        If bResult = False Then
            bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV6_SidelitePanel_SteelSideliteStyleAnswer", RuleVariableTypes.Answer, oWindowInfo.QV6_SidelitePanel_SteelSideliteStyleAnswer, RuleSections.Unit, "Sidelite Panel", "Steel Sidelite Style")) = "3-Panel XE Slab")
        End If
        'property Clause.
        If bResult = True Then

            rc = GetWindowPartIDValue_Case79_R73292(AssemblyID, PartID, rc, oRule, oWindowInfo, oCustomAttributes)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Rule 45344 replaces rc with PTO_Slab when the slab is not in a track point, or when the door
    ''' or sidelite is a custom made slab; otherwise it returns rc unchanged. winProps is the
    ''' caller's WindowInfo, so the track-point flag is normally cached already.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case79_R86530(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC79, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim rslt As String = String.Empty

        oRule.SetMainProperties(45344, 0, 0, 79, 0, 0)


        'First Set Property (or attribute) Block for next rule.
        'Or Clauses for Recipes.
        'first active clause.
        If winProps.CFNotSet_IsSlabInTrackPoint = True Then
            winProps.CF_IsSlabInTrackPoint = CustomCondition("IsSlabInTrackPoint", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsSlabInTrackPoint = False
        End If
        ' When called from Case79, the flag is cached and False, so this first clause is already
        ' True. The custom-slab answers are then never read, and the result is PTO_Slab.
        Dim bOrResult As Boolean = Not winProps.CF_IsSlabInTrackPoint
        'second active Clause.
        If bOrResult = False Then
            bOrResult = (CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_CustomSlabMadeToOrderAnswer", RuleVariableTypes.Answer, winProps.QV2_DoorPanel_CustomSlabMadeToOrderAnswer, RuleSections.Unit, "Door Panel", "Custom Slab Made To Order")) = "Custom Made Slab")
        End If
        'third active Clause.
        If bOrResult = False Then
            bOrResult = (CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer", RuleVariableTypes.Answer, winProps.QV4_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer, RuleSections.Unit, "Sidelite Panel", "Sidelite Custom Slab Made To Order")) = "Custom Made Slab")
        End If
        'property Clause.
        If bOrResult = True Then
            ' rslt only stages the value; the caller keeps the returned rc.
            rslt = "PTO_Slab"
            rc = rslt
            AddHistoryLogEntryStandardValueRule(45344, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValueToAttribute, BomHistoryTargets.PartPhysicalPartNumber, "PTO_Slab")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Runs two rules in turn, and each may replace rc with PTO_NOVATECH. Rule 73291 holds on a
    ''' door path or, failing that, a sidelite path. The door path needs assembly not 52, a door
    ''' moulding style that is neither Unanswered nor None, and both AcI959Cpto and the
    ''' door-moulding visibility condition true. The sidelite path needs assembly 52, a sidelite
    ''' moulding style that is neither None nor Unanswered, and AcI959Cpto true. Rule 73517 holds
    ''' when the door or sidelite steel style is 2-Panel 48 XE Slab and A11I554C84 is true.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case79_R73292(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC79, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim rslt As String = String.Empty

        oRule.SetMainProperties(73291, 0, 0, 79, 0, 0)


        'First Set Property (or attribute) Block for next rule.
        'Or Clauses for Recipes.
        'first active clause.
        Dim bOrResult As Boolean
        ' OrElse short-circuits, so for assembly 52 the door moulding answer is never read and the
        ' door path fails at once.
        If AssemblyID = 52 OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_DoorPanel_PrestigeMouldingStyleAnswer", RuleVariableTypes.Answer, winProps.QV7_DoorPanel_PrestigeMouldingStyleAnswer, RuleSections.Unit, "Door Panel", "Prestige Moulding Style")) = "Unanswered" Then
            bOrResult = False
        Else
            bOrResult = True
        End If
        'second active Clause.
        If bOrResult = False OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_DoorPanel_PrestigeMouldingStyleAnswer", RuleVariableTypes.Answer, winProps.QV7_DoorPanel_PrestigeMouldingStyleAnswer, RuleSections.Unit, "Door Panel", "Prestige Moulding Style")) = "None" Then
            ' Builds on the previous result: once it is False it stays False without reading the
            ' answer again. True here means the answer is neither Unanswered nor None.
            bOrResult = False
        Else
            bOrResult = True
        End If
        'third active Clause.
        If bOrResult = True Then

            ' Evaluated only after the answer tests pass, so AcI959Cpto is not computed when the
            ' moulding style is unanswered or None.
            If winProps.CFNotSet_AcI959Cpto = True Then
                winProps.CF_AcI959Cpto = CustomCondition("AcI959Cpto", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI959Cpto = False
            End If
            bOrResult = winProps.CF_AcI959Cpto
        End If
        'fourth active Clause.
        If bOrResult = True Then

            ' The condition name includes a pipe-separated question path and is passed to
            ' CustomCondition exactly as written.
            If winProps.CFNotSet_isQuestVisibleDoorPanelPrestigeMouldingStyle = True Then
                winProps.CF_isQuestVisibleDoorPanelPrestigeMouldingStyle = CustomCondition("isQuestVisibleDoorPanel|PrestigeMouldingStyle", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isQuestVisibleDoorPanelPrestigeMouldingStyle = False
            End If
            bOrResult = winProps.CF_isQuestVisibleDoorPanelPrestigeMouldingStyle
        End If
        ' The sidelite path is tried only when the door path failed, and it recomputes bOrResult
        ' from scratch.
        If bOrResult = False Then
            'fifth active Clause.
            If AssemblyID <> 52 OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SidelitePrestigeMouldingStyleAnswer", RuleVariableTypes.Answer, winProps.QV8_SidelitePanel_SidelitePrestigeMouldingStyleAnswer, RuleSections.Unit, "Sidelite Panel", "Sidelite Prestige Moulding Style")) = "None" Then
                ' Mirrors the door path, but here the assembly must be exactly 52, so the door and
                ' sidelite paths cover separate assemblies.
                bOrResult = False
            Else
                bOrResult = True
            End If
            'sixth active Clause.
            If bOrResult = False OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SidelitePrestigeMouldingStyleAnswer", RuleVariableTypes.Answer, winProps.QV8_SidelitePanel_SidelitePrestigeMouldingStyleAnswer, RuleSections.Unit, "Sidelite Panel", "Sidelite Prestige Moulding Style")) = "Unanswered" Then
                bOrResult = False
            Else
                bOrResult = True
            End If
            'seventh active Clause.
            If bOrResult = True Then

                ' If the door path already evaluated AcI959Cpto, this reuses the cached value
                ' instead of calling CustomCondition again.
                If winProps.CFNotSet_AcI959Cpto = True Then
                    winProps.CF_AcI959Cpto = CustomCondition("AcI959Cpto", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI959Cpto = False
                End If
                bOrResult = winProps.CF_AcI959Cpto
            End If
        End If
        'property Clause.
        If bOrResult = True Then
            rslt = "PTO_NOVATECH"
            rc = rslt
            AddHistoryLogEntryStandardValueRule(73291, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValueToAttribute, BomHistoryTargets.PartPhysicalPartNumber, "PTO_NOVATECH")
        End If


        '--------------Main Rules for Variables that are of Type Measurement. 
        '-------------- First set the Main Properties for next rule...


        'And Clauses for Recipes.
        'first set next rule property block.
        oRule.SetMainProperties(73517, 0, 0, 79, 0, 0)


        'First Set Property (or attribute) Block for next rule.
        'Or Clauses for Recipes.
        'first active clause.
        bOrResult = (CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_SteelSlabStyleAnswer", RuleVariableTypes.Answer, winProps.QV5_DoorPanel_SteelSlabStyleAnswer, RuleSections.Unit, "Door Panel", "Steel Slab Style")) = "2-Panel 48 XE Slab")
        ' The door and sidelite clauses both require A11I554C84, and thanks to its flag it is
        ' computed at most once across them.
        If bOrResult = True Then

            If winProps.CFNotSet_A11I554C84 = True Then
                winProps.CF_A11I554C84 = CustomCondition("A11I554C84", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I554C84 = False
            End If
            bOrResult = winProps.CF_A11I554C84
        End If
        'second active Clause.
        If bOrResult = False Then
            bOrResult = (CSRuleVariableValue(oRule, New RuleVariable("QV6_SidelitePanel_SteelSideliteStyleAnswer", RuleVariableTypes.Answer, winProps.QV6_SidelitePanel_SteelSideliteStyleAnswer, RuleSections.Unit, "Sidelite Panel", "Steel Sidelite Style")) = "2-Panel 48 XE Slab")
            If bOrResult = True Then

                If winProps.CFNotSet_A11I554C84 = True Then
                    winProps.CF_A11I554C84 = CustomCondition("A11I554C84", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I554C84 = False
                End If
                bOrResult = winProps.CF_A11I554C84
            End If

        End If
        'property Clause.
        If bOrResult = True Then
            ' Same value as rule 73291 but logged under 73517, so the history shows which rule set
            ' it. If both rules fire, two entries record the same PTO_NOVATECH.
            rslt = "PTO_NOVATECH"
            rc = rslt
            AddHistoryLogEntryStandardValueRule(73517, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValueToAttribute, BomHistoryTargets.PartPhysicalPartNumber, "PTO_NOVATECH")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Chooses one of two fixed part numbers by series: series 18 gives LVSC/LVCWSGR, and any other
    ''' series ID gives AVSC/LVCWSGR. The two tests are complements, so each call writes exactly one
    ''' history entry.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case85(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        ' Engineered Head/Sill WLG Extrusions (note this Rule should cover only 3 Official Parts, two of which are AVSC for VicPsxTrack units and the other one is LVSC for JVL VicPsxTrack units (and hence was identified separately).  

        Dim rc As String = String.Empty
        Dim oWin As AWindow = SourceWindow
        Dim oMIREVELWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oMIREVELWrapping = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp

        Dim oRule As BOMRule = New BOMRule
        'setup the bomrule properties.
        oRule.Window = oWin
        oRule.Wrapping = oMIREVELWrapping
        oRule.GrilleApp = oGrilleApp

        Dim sPartName As String = String.Empty

        Dim bResult As Boolean

        '-------------- Data Initialization Block

        ' VariableInitBlock
        Dim oWindowInfo As New WindowInfo_WNPC85(oWin)

        'And Clauses for Recipes.
        'first set next rule property block.

        'First Set Property (or attribute) Block for next rule.
        'First Active recipe.
        bResult = Not (oWindowInfo.iSeriesID = 18)

        'property Clause.
        If bResult = True Then
            sPartName = "AVSC/LVCWSGR"
            rc = sPartName
            AddHistoryLogEntryStandardValueRule(88225, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValueToAttribute, BomHistoryTargets.PartPhysicalPartNumber, "AVSC/LVCWSGR")
        End If
        'first active recipe.
        bResult = (oWindowInfo.iSeriesID = 18)

        'property Clause.
        If bResult = True Then
            sPartName = "LVSC/LVCWSGR"
            rc = sPartName
            AddHistoryLogEntryStandardValueRule(69541, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValueToAttribute, BomHistoryTargets.PartPhysicalPartNumber, "LVSC/LVCWSGR")
        End If

        Return rc
    End Function


    ''' <summary>
    ''' Builds HA___, then a colour code or W, then VICF or VICS, but only for assemblies 15, 16, 80
    ''' and 125. Each of these has its own custom condition (A15I709Cs, A16I709Cs, A80I709Cs,
    ''' A125I709Cs): when it is false the window gets the colour lookup and VICF, and when true it
    ''' gets W and VICS. Assemblies 80 and 125 also pass through helper R80123 and, with a Welded
    ''' PVC transom frame, through R82556. For example, assembly 15 with a false condition and a
    ''' lookup result of XY gives HA___XYVICF; with a true condition it gives HA___WVICS. Other
    ''' assemblies return just HA___.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case94(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        ' Frame and Sash outer PVC Insert-Extrusion  

        Dim rc As String = String.Empty
        Dim oWin As AWindow = SourceWindow
        Dim oMIREVELWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oMIREVELWrapping = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp

        Dim oRule As BOMRule = New BOMRule
        'setup the bomrule properties.
        oRule.Window = oWin
        oRule.Wrapping = oMIREVELWrapping
        oRule.GrilleApp = oGrilleApp

        Dim sPartName As String = String.Empty
        Dim sValue As String = String.Empty

        Dim bResult As Boolean

        '-------------- Data Initialization Block

        ' VariableInitBlock
        Dim oWindowInfo As New WindowInfo_WNPC94(oWin)

        Dim oCustomAttributes As BOMLookupRoutineAttributes
        oCustomAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        'rule Property Block.
        bResult = True
        If bResult = True Then
            ' Unconditional start value, which the later rules here append to, apart from the
            ' helpers that receive rc and return it.
            sPartName = "HA___"
            rc = sPartName
            AddHistoryLogEntryStandardValueRule(8321, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValueToAttribute, BomHistoryTargets.PartPhysicalPartNumber, "HA___")
        End If


        '--------------Main Rules for Variables that are of Type Measurement. 
        '-------------- First set the Main Properties for next rule...


        'And Clauses for Recipes.
        'first set next rule property block.
        oRule.SetMainProperties(50297, 0, 0, 94, 0, 0)


        'First Set Property (or attribute) Block for next rule.
        'first Active recipe.
        bResult = (AssemblyID = 15)
        'Or Clauses for Recipes.
        'first active clause.
        If bResult = True Then
            ' For a given assembly only its own clause can pass, because the AssemblyID test fails
            ' first for the others and their flags are never evaluated.
            If oWindowInfo.CFNotSet_A15I709Cs = True Then
                oWindowInfo.CF_A15I709Cs = CustomCondition("A15I709Cs", New CustomBOMValueConditionParam(oCustomAttributes))
                oWindowInfo.CFNotSet_A15I709Cs = False
            End If
            bResult = Not oWindowInfo.CF_A15I709Cs
        End If
        'second active Clause.
        If bResult = False Then
            bResult = (AssemblyID = 16)
            If bResult = True Then
                If oWindowInfo.CFNotSet_A16I709Cs = True Then
                    oWindowInfo.CF_A16I709Cs = CustomCondition("A16I709Cs", New CustomBOMValueConditionParam(oCustomAttributes))
                    oWindowInfo.CFNotSet_A16I709Cs = False
                End If
                bResult = Not oWindowInfo.CF_A16I709Cs
            End If
        End If
        'third active Clause.
        If bResult = False Then
            bResult = (AssemblyID = 80)
            If bResult = True Then
                If oWindowInfo.CFNotSet_A80I709Cs = True Then
                    oWindowInfo.CF_A80I709Cs = CustomCondition("A80I709Cs", New CustomBOMValueConditionParam(oCustomAttributes))
                    oWindowInfo.CFNotSet_A80I709Cs = False
                End If
                bResult = Not oWindowInfo.CF_A80I709Cs
            End If
        End If
        'fourth active Clause.
        If bResult = False Then
            bResult = (AssemblyID = 125)
            If bResult = True Then
                If oWindowInfo.CFNotSet_A125I709Cs = True Then
                    oWindowInfo.CF_A125I709Cs = CustomCondition("A125I709Cs", New CustomBOMValueConditionParam(oCustomAttributes))
                    oWindowInfo.CFNotSet_A125I709Cs = False
                End If
                bResult = Not oWindowInfo.CF_A125I709Cs
            End If
        End If
        'property Clause.
        If bResult = True Then
            ' Lookup properties are set only when the negated-condition test passes, pointing
            ' oRule at table 382 just before the frame colour answer is read.
            oRule.SetLookupProperties(335, 382, "Frame PVC Color Code (EntranceDoor)")
            sValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Answer, oWindowInfo.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.LookupTable, "Color / Finish", "Frame Options Color"))
            ' The table ID is passed as text, and the returned code is appended directly after
            ' HA___.
            sPartName = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(sValue, String.Empty, String.Empty, "382")
            rc &= sPartName
            AddHistoryLogEntryLookupTableRule(50297, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartPhysicalPartNumber, "Frame PVC Color Code (EntranceDoor)")
        End If
        'first active recipe.
        bResult = (AssemblyID = 15)
        'Or Clauses for Recipes.
        'first active clause.
        If bResult = True Then
            ' Same four-assembly test as above but without the Not. For any one assembly, either
            ' this block appends W or the lookup block appends a colour code, never both. The
            ' flags were cached by the first test, so no CustomCondition call is repeated.
            If oWindowInfo.CFNotSet_A15I709Cs = True Then
                oWindowInfo.CF_A15I709Cs = CustomCondition("A15I709Cs", New CustomBOMValueConditionParam(oCustomAttributes))
                oWindowInfo.CFNotSet_A15I709Cs = False
            End If
            bResult = oWindowInfo.CF_A15I709Cs
        End If
        'second active Clause.
        If bResult = False Then
            bResult = (AssemblyID = 16)
            If bResult = True Then
                If oWindowInfo.CFNotSet_A16I709Cs = True Then
                    oWindowInfo.CF_A16I709Cs = CustomCondition("A16I709Cs", New CustomBOMValueConditionParam(oCustomAttributes))
                    oWindowInfo.CFNotSet_A16I709Cs = False
                End If
                bResult = oWindowInfo.CF_A16I709Cs
            End If
        End If
        'third active Clause.
        If bResult = False Then
            bResult = (AssemblyID = 80)
            If bResult = True Then
                If oWindowInfo.CFNotSet_A80I709Cs = True Then
                    oWindowInfo.CF_A80I709Cs = CustomCondition("A80I709Cs", New CustomBOMValueConditionParam(oCustomAttributes))
                    oWindowInfo.CFNotSet_A80I709Cs = False
                End If
                bResult = oWindowInfo.CF_A80I709Cs
            End If
        End If
        'fourth active Clause.
        If bResult = False Then
            bResult = (AssemblyID = 125)
            If bResult = True Then
                If oWindowInfo.CFNotSet_A125I709Cs = True Then
                    oWindowInfo.CF_A125I709Cs = CustomCondition("A125I709Cs", New CustomBOMValueConditionParam(oCustomAttributes))
                    oWindowInfo.CFNotSet_A125I709Cs = False
                End If
                bResult = oWindowInfo.CF_A125I709Cs
            End If
        End If
        'property Clause.
        If bResult = True Then
            sPartName = "W"
            rc &= sPartName
            AddHistoryLogEntryStandardValueRule(64522, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartPhysicalPartNumber, "W")
        End If


        '--------------Main Rules for Variables that are of Type Measurement. 
        '-------------- First set the Main Properties for next rule...


        'And Clauses for Recipes.
        'first set next rule property block.

        'First Set Property (or attribute) Block for next rule.
        'Or Clauses for Recipes.
        'first active clause.
        bResult = (AssemblyID = 80)
        'second active Clause.
        If bResult = False Then
            ' Assemblies 80 and 125 go through the helper, which receives the partly built rc and
            ' may return it changed before VICF or VICS is appended.
            bResult = (AssemblyID = 125)
        End If
        'property Clause.
        If bResult = True Then

            rc = GetWindowPartIDValue_Case94_R80123(AssemblyID, PartID, rc, oRule, oWindowInfo, oCustomAttributes)
        End If


        '--------------Main Rules for Variables that are of Type Measurement. 
        '-------------- First set the Main Properties for next rule...


        'And Clauses for Recipes.
        'first set next rule property block.

        'First Set Property (or attribute) Block for next rule.
        'Or Clauses for Recipes.
        'first active clause.
        bResult = (AssemblyID = 15)
        ' Repeats the negated four-assembly test using the cached flags, so VICF goes to the same
        ' windows that received the colour lookup.
        If bResult = True Then
            If oWindowInfo.CFNotSet_A15I709Cs = True Then
                oWindowInfo.CF_A15I709Cs = CustomCondition("A15I709Cs", New CustomBOMValueConditionParam(oCustomAttributes))
                oWindowInfo.CFNotSet_A15I709Cs = False
            End If
            bResult = Not oWindowInfo.CF_A15I709Cs
        End If
        'second active Clause.
        If bResult = False Then
            bResult = (AssemblyID = 16)
            If bResult = True Then
                If oWindowInfo.CFNotSet_A16I709Cs = True Then
                    oWindowInfo.CF_A16I709Cs = CustomCondition("A16I709Cs", New CustomBOMValueConditionParam(oCustomAttributes))
                    oWindowInfo.CFNotSet_A16I709Cs = False
                End If
                bResult = Not oWindowInfo.CF_A16I709Cs
            End If
        End If
        'third active Clause.
        If bResult = False Then
            bResult = (AssemblyID = 80)
            If bResult = True Then
                If oWindowInfo.CFNotSet_A80I709Cs = True Then
                    oWindowInfo.CF_A80I709Cs = CustomCondition("A80I709Cs", New CustomBOMValueConditionParam(oCustomAttributes))
                    oWindowInfo.CFNotSet_A80I709Cs = False
                End If
                bResult = Not oWindowInfo.CF_A80I709Cs
            End If
        End If
        'fourth active Clause.
        If bResult = False Then
            bResult = (AssemblyID = 125)
            If bResult = True Then
                If oWindowInfo.CFNotSet_A125I709Cs = True Then
                    oWindowInfo.CF_A125I709Cs = CustomCondition("A125I709Cs", New CustomBOMValueConditionParam(oCustomAttributes))
                    oWindowInfo.CFNotSet_A125I709Cs = False
                End If
                bResult = Not oWindowInfo.CF_A125I709Cs
            End If
        End If
        'property Clause.
        If bResult = True Then
            sPartName = "VICF"
            rc &= sPartName
            AddHistoryLogEntryStandardValueRule(61721, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartPhysicalPartNumber, "VICF")
        End If
        'first active recipe.
        bResult = (AssemblyID = 15)
        'Or Clauses for Recipes.
        'first active clause.
        If bResult = True Then
            ' Complementary test: the windows that received W get VICS.
            If oWindowInfo.CFNotSet_A15I709Cs = True Then
                oWindowInfo.CF_A15I709Cs = CustomCondition("A15I709Cs", New CustomBOMValueConditionParam(oCustomAttributes))
                oWindowInfo.CFNotSet_A15I709Cs = False
            End If
            bResult = oWindowInfo.CF_A15I709Cs
        End If
        'second active Clause.
        If bResult = False Then
            bResult = (AssemblyID = 16)
            If bResult = True Then
                If oWindowInfo.CFNotSet_A16I709Cs = True Then
                    oWindowInfo.CF_A16I709Cs = CustomCondition("A16I709Cs", New CustomBOMValueConditionParam(oCustomAttributes))
                    oWindowInfo.CFNotSet_A16I709Cs = False
                End If
                bResult = oWindowInfo.CF_A16I709Cs
            End If
        End If
        'third active Clause.
        If bResult = False Then
            bResult = (AssemblyID = 80)
            If bResult = True Then
                If oWindowInfo.CFNotSet_A80I709Cs = True Then
                    oWindowInfo.CF_A80I709Cs = CustomCondition("A80I709Cs", New CustomBOMValueConditionParam(oCustomAttributes))
                    oWindowInfo.CFNotSet_A80I709Cs = False
                End If
                bResult = oWindowInfo.CF_A80I709Cs
            End If
        End If
        'fourth active Clause.
        If bResult = False Then
            bResult = (AssemblyID = 125)
            If bResult = True Then
                If oWindowInfo.CFNotSet_A125I709Cs = True Then
                    oWindowInfo.CF_A125I709Cs = CustomCondition("A125I709Cs", New CustomBOMValueConditionParam(oCustomAttributes))
                    oWindowInfo.CFNotSet_A125I709Cs = False
                End If
                bResult = oWindowInfo.CF_A125I709Cs
            End If
        End If
        'property Clause.
        If bResult = True Then
            sPartName = "VICS"
            rc &= sPartName
            AddHistoryLogEntryStandardValueRule(61723, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartPhysicalPartNumber, "VICS")
        End If


        '--------------Main Rules for Variables that are of Type Measurement. 
        '-------------- First set the Main Properties for next rule...


        'And Clauses for Recipes.
        'first set next rule property block.
        oRule.SetMainProperties(82556, 0, 0, 0, 0, 0)


        'First Set Property (or attribute) Block for next rule.
        'Or Clauses for Recipes.
        'first active clause.
        If AssemblyID <> 80 OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.Answer, oWindowInfo.QV4_Frame_TransomFrameMaterialAnswer, RuleSections.Unit, "Frame", "Transom Frame Material")) <> "Welded PVC" Then
            ' Inverted form: the result is False when the assembly is not 80 or when the transom
            ' frame material is anything other than Welded PVC. It is True only for assembly 80
            ' with Welded PVC, and the answer is read only for assembly 80.
            bResult = False
        Else
            bResult = True
        End If
        'second active Clause.
        If bResult = False Then
            ' Same test for assembly 125, reached only when the assembly-80 clause failed.
            If AssemblyID <> 125 OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.Answer, oWindowInfo.QV4_Frame_TransomFrameMaterialAnswer, RuleSections.Unit, "Frame", "Transom Frame Material")) <> "Welded PVC" Then
                bResult = False
            Else
                bResult = True
            End If
        End If
        'property Clause.
        If bResult = True Then

            ' Last rule group: whatever the helper returns becomes the function's result, so it
            ' can override everything built above.
            rc = GetWindowPartIDValue_Case94_R82556(AssemblyID, PartID, rc, oRule, oWindowInfo, oCustomAttributes)
        End If

        Return rc
    End Function

End Class
