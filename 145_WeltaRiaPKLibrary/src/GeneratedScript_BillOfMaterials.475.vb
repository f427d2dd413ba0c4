' Builds part-number strings for individual window parts in a bill of materials, with one private
' function per part case. Each case function binds a new BOMRule to the window, its parent
' wrapping and its grille app. It wraps the window in a case-specific WindowInfo object that
' exposes the series ID and question answers. It then joins fixed segments, series-dependent
' prefixes and color codes looked up by table, and after each segment it writes a history entry
' holding the string built so far. The _R helpers take the running string, rule and WindowInfo
' from their caller and return the new string, which the caller stores back.
Option Strict Off
Option Explicit On
Imports System.Math
Imports WeltaRia.Interface
Imports WeltaRia.DataAccess
Imports System.Data.OleDb
Imports WeltaRia.ClassLibrary

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials



    ''' <summary>
    ''' Case 294 returns "RH__", then the base-color code from lookup table 450, then "PECN". For
    ''' series 1 the helper replaces the whole string with its "TH__" variant. For example, if the
    ''' lookup yields C, series 3 gives "RH__" &amp; C &amp; "PECN", while series 1 gives "TH__"
    ''' &amp; D &amp; "PCAV", where D comes from table 453.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case294(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim oWindow As AWindow
        Dim oVSAWrapping As MIREVELWrapping
        Dim oGrilleApp As AGrilleApp
        ' The string starts empty, so each segment below is either assigned or appended to a known
        ' state.
        Dim returnCode As String = String.Empty
        oWindow = SourceWindow
        oVSAWrapping = Nothing
        oGrilleApp = Nothing
        ' SourceWindow must not be Nothing, because its properties are read here before any rule
        ' or lookup runs.
        oVSAWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        ' One rule object carries the window context into CSRuleVariableValue for this whole
        ' function. Its IDs are reset by SetMainProperties and SetLookupProperties at each rule
        ' step.
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oVSAWrapping
        oRule.GrilleApp = oGrilleApp
        Dim oValues As String
        Dim val As String = String.Empty
        oValues = ""
        ' This is held in a named variable rather than only as a With target, so the same instance
        ' can be passed to the R61322 helper below.
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNPC294(oWindow)
        With winProps
            ' The guard is constant True, so this block runs for every window.
            If (True) Then
                Dim sBase As String
                val = "RH__"
                returnCode = val
                ' Each history call gets returnCode after the segment is applied. The log
                ' therefore records intermediate strings such as "RH__" before the color code is
                ' added.
                AddHistoryLogEntryStandardValueRule(60701, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.eSVR, BomHistoryTargets.ePartID, "RH__")
                ' The rule gets rule ID 60702 and lookup table 450 before the answer is read.
                ' These are the same IDs the lookup history entry below uses.
                oRule.SetMainProperties(60702, 0, 0, 294, 0, 0)
                oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
                ' The base-color answer is read through the configured rule and becomes the key
                ' for lookup table "450". The returned code is appended unchanged, so whatever the
                ' lookup returns for a key that has no match ends up in the part ID.
                sBase = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.eQATAFixed, .QV2_BaseColor_BaseColorAnswer, RuleSections.eQADtl, "Base Color", "Base Color"))
                val = DataAccess.LookupAttribute(sBase, String.Empty, String.Empty, "450")
                returnCode += val
                AddHistoryLogEntryLookupTableRule(60702, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.eLookup, BomHistoryTargets.ePartID, "Slider PVC Base Color Code")
                val = "PECN"
                returnCode += val
                AddHistoryLogEntryStandardValueRule(60705, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.eLookup, BomHistoryTargets.ePartID, "PECN")
            End If
            ' For series 1 the helper assigns a new string rather than appending. The
            ' "RH__...PECN" value built above is thrown away and survives only in the history
            ' entries written for it.
            If .iSeriesID = 1 Then
                returnCode = GetWindowPartIDValue_Case294_R61322(AssemblyID, PartID, returnCode, oRule, winProps)
            End If
        End With

        Return returnCode

    End Function


    ''' <summary>
    ''' This is the series-1 variant of case 294. It ignores the incoming rc and starts again from
    ''' "TH__", then appends the interior aluminum color code from table 453 and "PCAV". It reuses
    ''' the caller's rule object, so the property calls here change the same instance the caller
    ''' configured.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case294_R61322(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPC294) As String
        Dim val As String = String.Empty
        Dim oValues As String
        oValues = ""
        If (True) Then
            Dim sBase As String
            val = "TH__"
            ' This is an assignment, not an append, so the value passed in by the caller is
            ' replaced.
            rc = val
            AddHistoryLogEntryStandardValueRule(60889, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.eSVR, BomHistoryTargets.ePartID, "TH__")
            oRule.SetMainProperties(60890, 0, 0, 294, 0, 0)
            oRule.SetLookupProperties(389, 453, "Slider Aluminum Interior Color Code Simplified")
            ' There is no With block in this helper, so the interior aluminum answer is read
            ' explicitly from the caller's winProps.
            sBase = CSRuleVariableValue(oRule, New RuleVariable("QV3_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.eQATAFixed, winProps.QV3_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.eQADtl, "Base Color", "Interior Aluminum Base Color"))
            val = DataAccess.LookupAttribute(sBase, String.Empty, String.Empty, "453")
            rc += val
            AddHistoryLogEntryLookupTableRule(60890, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.eLookup, BomHistoryTargets.ePartID, "Slider Aluminum Interior Color Code Simplified")
            val = "PCAV"
            rc += val
            AddHistoryLogEntryStandardValueRule(60891, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.eLookup, BomHistoryTargets.ePartID, "PCAV")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Case 299 puts a prefix chosen by series in front of the base-color code and "VFPS". Series
    ''' 5, 4, 21 and 22 start with "SH__"; series 2, 6, 19, 23 and 24 start with "BH__". The two
    ''' sets do not overlap, so at most one prefix applies. Any other series, such as 1, leaves
    ''' returnCode empty, and the result is just the color code &amp; "VFPS".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case299(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim oWindow As AWindow
        Dim oVSAWrapping As MIREVELWrapping
        Dim oGrilleApp As AGrilleApp
        Dim returnCode As String = String.Empty
        oWindow = SourceWindow
        oVSAWrapping = Nothing
        oGrilleApp = Nothing
        oVSAWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oVSAWrapping
        oRule.GrilleApp = oGrilleApp
        Dim oValues As String
        Dim val As String = String.Empty
        oValues = ""
        ' The WindowInfo instance exists only for this With block; no other variable holds it.
        With New GeneratedScript_BillOfMaterials.WindowInfo_WNPC299(oWindow)
            If .iSeriesID = 5 OrElse .iSeriesID = 4 OrElse .iSeriesID = 21 OrElse .iSeriesID = 22 Then
                val = "SH__"
                returnCode = val
                AddHistoryLogEntryStandardValueRule(69263, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.eSVR, BomHistoryTargets.ePartID, "SH__")
            End If
            If .iSeriesID = 19 OrElse .iSeriesID = 2 OrElse .iSeriesID = 6 OrElse .iSeriesID = 23 OrElse .iSeriesID = 24 Then
                val = "BH__"
                returnCode = val
                AddHistoryLogEntryStandardValueRule(69264, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.eSVR, BomHistoryTargets.ePartID, "BH__")
            End If
            ' This runs whether or not a prefix was applied, so the lookup below always has rule
            ' ID 69265 configured.
            oRule.SetMainProperties(69265, 0, 0, 299, 0, 0)
            If True Then
                Dim sBase As String
                oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
                sBase = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.eQATAFixed, .QV2_BaseColor_BaseColorAnswer, RuleSections.eQADtl, "Base Color", "Base Color"))
                val = DataAccess.LookupAttribute(sBase, String.Empty, String.Empty, "450")
                ' The color code is appended to whatever prefix was chosen. With no prefix it is
                ' appended to String.Empty.
                returnCode += val
                AddHistoryLogEntryLookupTableRule(69265, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.eLookup, BomHistoryTargets.ePartID, "Slider PVC Base Color Code")
                val = "VFPS"
                returnCode += val
                AddHistoryLogEntryStandardValueRule(69266, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.eLookup, BomHistoryTargets.ePartID, "VFPS")
            End If
        End With

        Return returnCode

    End Function

    ''' <summary>
    ''' Case 315 returns "A---", then the base-color code from table 450, then "PA45", whatever the
    ''' series. For example, a lookup result C gives "A---" &amp; C &amp; "PA45".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case315(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim oWindow As AWindow
        Dim oVSAWrapping As MIREVELWrapping
        Dim oGrilleApp As AGrilleApp
        Dim returnCode As String = String.Empty
        oWindow = SourceWindow
        oVSAWrapping = Nothing
        oGrilleApp = Nothing
        oVSAWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oVSAWrapping
        oRule.GrilleApp = oGrilleApp
        Dim oValues As String
        Dim val As String = String.Empty
        oValues = ""
        ' Only the base-color answer is read from this wrapper; the series ID plays no part in
        ' this case.
        With New GeneratedScript_BillOfMaterials.WindowInfo_WNPC315(oWindow)
            If (True) Then
                Dim sBase As String
                val = "A---"
                returnCode = val
                AddHistoryLogEntryStandardValueRule(68676, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.eSVR, BomHistoryTargets.ePartID, "A---")
                oRule.SetMainProperties(68677, 0, 0, 315, 0, 0)
                oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
                sBase = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.eQATAFixed, .QV2_BaseColor_BaseColorAnswer, RuleSections.eQADtl, "Base Color", "Base Color"))
                val = DataAccess.LookupAttribute(sBase, String.Empty, String.Empty, "450")
                returnCode += val
                AddHistoryLogEntryLookupTableRule(68677, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.eLookup, BomHistoryTargets.ePartID, "Slider PVC Base Color Code")
                val = "PA45"
                returnCode += val
                AddHistoryLogEntryStandardValueRule(68678, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.eLookup, BomHistoryTargets.ePartID, "PA45")
            End If
        End With

        Return returnCode

    End Function

    ''' <summary>
    ''' Case 316 has the same shape as case 315, with an "NH__" prefix and a "TMUL" suffix around
    ''' the table-450 base-color code.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case316(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim oWindow As AWindow
        Dim oVSAWrapping As MIREVELWrapping
        Dim oGrilleApp As AGrilleApp
        Dim returnCode As String = String.Empty
        oWindow = SourceWindow
        oVSAWrapping = Nothing
        oGrilleApp = Nothing
        oVSAWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oVSAWrapping
        oRule.GrilleApp = oGrilleApp
        Dim oValues As String
        Dim val As String = String.Empty
        oValues = ""
        With New GeneratedScript_BillOfMaterials.WindowInfo_WNPC316(oWindow)
            If (True) Then
                Dim sBase As String
                val = "NH__"
                returnCode = val
                AddHistoryLogEntryStandardValueRule(68673, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.eSVR, BomHistoryTargets.ePartID, "NH__")
                ' The case number 316 passed here matches this function's case.
                oRule.SetMainProperties(68674, 0, 0, 316, 0, 0)
                oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
                sBase = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.eQATAFixed, .QV2_BaseColor_BaseColorAnswer, RuleSections.eQADtl, "Base Color", "Base Color"))
                val = DataAccess.LookupAttribute(sBase, String.Empty, String.Empty, "450")
                returnCode += val
                AddHistoryLogEntryLookupTableRule(68674, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.eLookup, BomHistoryTargets.ePartID, "Slider PVC Base Color Code")
                val = "TMUL"
                returnCode += val
                AddHistoryLogEntryStandardValueRule(68675, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.eLookup, BomHistoryTargets.ePartID, "TMUL")
            End If
        End With

        Return returnCode

    End Function

    ''' <summary>
    ''' Case 303 always returns the fixed "R---WVDRNAS", whatever the window's properties, and logs
    ''' one standard-value entry for it.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case303(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim oWindow As AWindow
        Dim oVSAWrapping As MIREVELWrapping
        Dim oGrilleApp As AGrilleApp
        Dim returnCode As String = String.Empty
        oWindow = SourceWindow
        oVSAWrapping = Nothing
        oGrilleApp = Nothing
        oVSAWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oVSAWrapping
        oRule.GrilleApp = oGrilleApp
        Dim val As String = String.Empty
        If (True) Then
            val = "R---WVDRNAS"
            returnCode = val
            AddHistoryLogEntryStandardValueRule(69269, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.eSVR, BomHistoryTargets.ePartID, "R---WVDRNAS")
        End If

        Return returnCode

    End Function

    ''' <summary>
    ''' Case 302 uses the prefix "S---" for series 5 or 21, "R---" for series 4 or 22, and no prefix
    ''' otherwise, then always appends "W#DPSCN". For example, series 4 gives "R---W#DPSCN" and
    ''' series 1 gives "W#DPSCN".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case302(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim oWindow As AWindow
        Dim oVSAWrapping As MIREVELWrapping
        Dim oGrilleApp As AGrilleApp
        Dim returnCode As String = String.Empty
        oWindow = SourceWindow
        oVSAWrapping = Nothing
        oGrilleApp = Nothing
        oVSAWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oVSAWrapping
        oRule.GrilleApp = oGrilleApp
        Dim val As String = String.Empty
        With New GeneratedScript_BillOfMaterials.WindowInfo_WNPC302(oWindow)
            ' The two series sets are disjoint, so the second check cannot overwrite the first.
            If .iSeriesID = 5 OrElse .iSeriesID = 21 Then
                val = "S---"
                returnCode = val
                AddHistoryLogEntryStandardValueRule(61431, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.eSVR, BomHistoryTargets.ePartID, "S---")
            End If
            If .iSeriesID = 4 OrElse .iSeriesID = 22 Then
                val = "R---"
                returnCode = val
                AddHistoryLogEntryStandardValueRule(68780, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.eSVR, BomHistoryTargets.ePartID, "R---")
            End If
            ' This appends rather than assigns, so it keeps any prefix chosen above.
            If (True) Then
                val = "W#DPSCN"
                returnCode += val
                AddHistoryLogEntryStandardValueRule(85546, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.eLookup, BomHistoryTargets.ePartID, "W#DPSCN")
            End If
        End With

        Return returnCode

    End Function

    ''' <summary>
    ''' Case 301 picks one of "S---", "R---" or "B---" and then appends "W#DPSFX". The three checks
    ''' run in order and each one assigns, so when more than one matches, the last match wins.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case301(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim oWindow As AWindow
        Dim oVSAWrapping As MIREVELWrapping
        Dim oGrilleApp As AGrilleApp
        Dim returnCode As String = String.Empty
        oWindow = SourceWindow
        oVSAWrapping = Nothing
        oGrilleApp = Nothing
        oVSAWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oVSAWrapping
        oRule.GrilleApp = oGrilleApp
        Dim val As String = String.Empty
        With New GeneratedScript_BillOfMaterials.WindowInfo_WNPC301(oWindow)
            If .iSeriesID = 5 OrElse .iSeriesID = 21 Then
                val = "S---"
                returnCode = val
                AddHistoryLogEntryStandardValueRule(61434, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.eSVR, BomHistoryTargets.ePartID, "S---")
            End If
            ' This must run before the condition below, because that condition calls
            ' CSRuleVariableValue with this rule. The value 68779 is also the ID of the "R---"
            ' history entry.
            oRule.SetMainProperties(68779, 0, 0, 301, 0, 0)
            ' OrElse stops at the first true test. The operating-panel answer is read only when
            ' the series is not 4 or 22, and it is read a second time only if the first comparison
            ' fails. Base product type 26 selects "R---" for any series. For example, a series-5
            ' window with "Center Panel Operating Left" first gets "S---" and is then overwritten
            ' here to "R---".
            If .iSeriesID = 4 OrElse .iSeriesID = 22 OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.eQATAFixed, .QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.eQAHdr, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.eQATAFixed, .QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.eQAHdr, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right" OrElse .iBasePType = 26 Then
                val = "R---"
                returnCode = val
                AddHistoryLogEntryStandardValueRule(68779, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.eSVR, BomHistoryTargets.ePartID, "R---")
            End If
            ' This check comes after the "R---" rule, so a series-2 window with base type 26 ends
            ' up as "B---W#DPSFX".
            If .iSeriesID = 2 OrElse .iSeriesID = 19 OrElse .iSeriesID = 6 OrElse .iSeriesID = 23 OrElse .iSeriesID = 24 Then
                val = "B---"
                returnCode = val
                AddHistoryLogEntryStandardValueRule(69393, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.eSVR, BomHistoryTargets.ePartID, "B---")
            End If
            ' The suffix is appended to whichever prefix survived, or to the empty string if no
            ' check matched.
            If (True) Then
                val = "W#DPSFX"
                returnCode += val
                AddHistoryLogEntryStandardValueRule(85539, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.eLookup, BomHistoryTargets.ePartID, "W#DPSFX")
            End If
        End With

        Return returnCode

    End Function

    ''' <summary>
    ''' Case 300 gives "T---GCPDPWS" for series 1 and "L---GCPDPWS" for series 18. Every other
    ''' series goes through R67833, which produces "R---W#DPSMO", "B---W#DPSMO" or a bare "W#DPSMO".
    ''' The three conditions exclude each other, so exactly one path sets the result.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case300(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim oWindow As AWindow
        Dim oVSAWrapping As MIREVELWrapping
        Dim oGrilleApp As AGrilleApp
        Dim returnCode As String = String.Empty
        oWindow = SourceWindow
        oVSAWrapping = Nothing
        oGrilleApp = Nothing
        oVSAWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oVSAWrapping
        oRule.GrilleApp = oGrilleApp
        Dim val As String = String.Empty
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNPC300(oWindow)
        With winProps
            If .iSeriesID <> 1 AndAlso .iSeriesID <> 18 Then
                ' The still-empty returnCode is passed in, and the helper's result becomes this
                ' function's return value.
                returnCode = GetWindowPartIDValue_Case300_R67833(AssemblyID, PartID, returnCode, oRule, winProps)
            End If
            ' Series 1 and 18 assign full fixed codes and never append anything.
            If .iSeriesID = 1 Then
                val = "T---GCPDPWS"
                returnCode = val
                AddHistoryLogEntryStandardValueRule(67832, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.eSVR, BomHistoryTargets.ePartID, "T---GCPDPWS")
            End If
            If .iSeriesID = 18 Then
                val = "L---GCPDPWS"
                returnCode = val
                AddHistoryLogEntryStandardValueRule(83818, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.eSVR, BomHistoryTargets.ePartID, "L---GCPDPWS")
            End If
        End With

        Return returnCode

    End Function

    ''' <summary>
    ''' This helper uses the prefix "R---" for series 5, 4, 21 and 22 and "B---" for series 2, 6,
    ''' 19, 23 and 24, then appends "W#DPSMO". rc arrives empty from the caller, so a series such as
    ''' 3 produces just "W#DPSMO".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case300_R67833(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPC300) As String
        Dim val As String = String.Empty
        If winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 Then
            val = "R---"
            rc = val
            AddHistoryLogEntryStandardValueRule(61390, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.eSVR, BomHistoryTargets.ePartID, "R---")
        End If
        If winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 6 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 Then
            val = "B---"
            rc = val
            AddHistoryLogEntryStandardValueRule(69394, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.eSVR, BomHistoryTargets.ePartID, "B---")
        End If
        ' The guard is always true, so the suffix is appended in every call.
        If (True) Then
            val = "W#DPSMO"
            rc += val
            AddHistoryLogEntryStandardValueRule(85544, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.eLookup, BomHistoryTargets.ePartID, "W#DPSMO")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Case 321 returns "R---", then the table-450 base-color code, then "*DPSFX", for every
    ''' series.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case321(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim oWindow As AWindow
        Dim oVSAWrapping As MIREVELWrapping
        Dim oGrilleApp As AGrilleApp
        Dim returnCode As String = String.Empty
        oWindow = SourceWindow
        oVSAWrapping = Nothing
        oGrilleApp = Nothing
        oVSAWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oVSAWrapping
        oRule.GrilleApp = oGrilleApp
        Dim oValues As String
        Dim val As String = String.Empty
        oValues = ""
        With New GeneratedScript_BillOfMaterials.WindowInfo_WNPC321(oWindow)
            If (True) Then
                Dim sBase As String
                val = "R---"
                returnCode = val
                AddHistoryLogEntryStandardValueRule(61384, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.eSVR, BomHistoryTargets.ePartID, "R---")
                oRule.SetMainProperties(61385, 0, 0, 321, 0, 0)
                oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
                sBase = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.eQATAFixed, .QV2_BaseColor_BaseColorAnswer, RuleSections.eQADtl, "Base Color", "Base Color"))
                val = DataAccess.LookupAttribute(sBase, String.Empty, String.Empty, "450")
                returnCode += val
                AddHistoryLogEntryLookupTableRule(61385, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.eLookup, BomHistoryTargets.ePartID, "Slider PVC Base Color Code")
                val = "*DPSFX"
                returnCode += val
                AddHistoryLogEntryStandardValueRule(61387, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.eLookup, BomHistoryTargets.ePartID, "*DPSFX")
            End If
        End With
        Return returnCode

    End Function

    ''' <summary>
    ''' Case 297 always returns the fixed "RH__APXST" and logs one entry for it.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case297(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim oWindow As AWindow
        Dim oVSAWrapping As MIREVELWrapping
        Dim oGrilleApp As AGrilleApp
        Dim returnCode As String = String.Empty
        oWindow = SourceWindow
        oVSAWrapping = Nothing
        oGrilleApp = Nothing
        oVSAWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oVSAWrapping
        oRule.GrilleApp = oGrilleApp
        Dim val As String = String.Empty
        If (True) Then
            val = "RH__APXST"
            returnCode = val
            AddHistoryLogEntryStandardValueRule(80046, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.eSVR, BomHistoryTargets.ePartID, "RH__APXST")
        End If

        Return returnCode

    End Function

    ''' <summary>
    ''' Case 308 builds "A---", the base-color code and "CRAL" for every window, and then series 1
    ''' replaces the whole string with "TL40WCALN". The lookup and its history entries still run for
    ''' series 1, so the log shows the discarded value before the replacement.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case308(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim oWindow As AWindow
        Dim oVSAWrapping As MIREVELWrapping
        Dim oGrilleApp As AGrilleApp
        Dim returnCode As String = String.Empty
        oWindow = SourceWindow
        oVSAWrapping = Nothing
        oGrilleApp = Nothing
        oVSAWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oVSAWrapping
        oRule.GrilleApp = oGrilleApp
        Dim oValues As String
        Dim val As String = String.Empty
        oValues = ""
        With New GeneratedScript_BillOfMaterials.WindowInfo_WNPC308(oWindow)
            If (True) Then
                Dim sBase As String
                val = "A---"
                returnCode = val
                AddHistoryLogEntryStandardValueRule(90106, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.eSVR, BomHistoryTargets.ePartID, "A---")
                oRule.SetMainProperties(60707, 0, 0, 308, 0, 0)
                oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
                sBase = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.eQATAFixed, .QV2_BaseColor_BaseColorAnswer, RuleSections.eQADtl, "Base Color", "Base Color"))
                val = DataAccess.LookupAttribute(sBase, String.Empty, String.Empty, "450")
                returnCode += val
                AddHistoryLogEntryLookupTableRule(60707, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.eLookup, BomHistoryTargets.ePartID, "Slider PVC Base Color Code")
                val = "CRAL"
                returnCode += val
                AddHistoryLogEntryStandardValueRule(60708, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.eLookup, BomHistoryTargets.ePartID, "CRAL")
            End If
            ' This is checked after the unconditional block and assigns rather than appends, which
            ' is why the series-1 result contains no color code.
            If .iSeriesID = 1 Then
                val = "TL40WCALN"
                returnCode = val
                AddHistoryLogEntryStandardValueRule(60883, returnCode, AssemblyID, -1, PartID, -1, BomHistoryActions.eSVR, BomHistoryTargets.ePartID, "TL40WCALN")
            End If
        End With

        Return returnCode

    End Function

    ''' <summary>
    ''' Case 287 sends the work to one of three helpers by series: 5, 4, 21 and 22 go to R62334; 1
    ''' and 18 go to R66841; 2, 6, 19, 23 and 24 go to R68398. The series sets are disjoint, so at
    ''' most one helper runs, and any other series returns String.Empty.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case287(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim oWindow As AWindow
        Dim oLookupRoutineAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
        Dim oVSAWrapping As MIREVELWrapping
        Dim oGrilleApp As AGrilleApp
        Dim returnCode As String = String.Empty
        oWindow = SourceWindow
        oVSAWrapping = Nothing
        oGrilleApp = Nothing
        oVSAWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oVSAWrapping
        oRule.GrilleApp = oGrilleApp
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNPC287(oWindow)
        With winProps
            ' This is built once from the original SourceWindow and AssemblyID, before the
            ' branches, and passed to whichever helper runs.
            oLookupRoutineAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
            If .iSeriesID = 5 OrElse .iSeriesID = 4 OrElse .iSeriesID = 21 OrElse .iSeriesID = 22 Then
                ' returnCode is still empty when it is passed in, and the helper's return value
                ' replaces it.
                returnCode = GetWindowPartIDValue_Case287_R62334(AssemblyID, PartID, returnCode, oRule, winProps, oLookupRoutineAttributes)
            End If
            If .iSeriesID = 1 OrElse .iSeriesID = 18 Then
                returnCode = GetWindowPartIDValue_Case287_R66841(AssemblyID, PartID, returnCode, oRule, winProps, oLookupRoutineAttributes)
            End If
            ' Because the series sets do not overlap, the order of these three checks does not
            ' change the result.
            If .iSeriesID = 2 OrElse .iSeriesID = 19 OrElse .iSeriesID = 6 OrElse .iSeriesID = 23 OrElse .iSeriesID = 24 Then
                returnCode = GetWindowPartIDValue_Case287_R68398(AssemblyID, PartID, returnCode, oRule, winProps, oLookupRoutineAttributes)
            End If
        End With

        Return returnCode

    End Function

End Class
