' Builds part ID strings for several window part cases of the bill of materials by joining fixed
' text with looked-up color codes, choosing the pieces from the window's series number and its
' configuration answers. Each Case entry method puts the window, its parent wrapping and its
' grille app into one BOMRule, builds that case's WindowInfo object, and tests series or answers
' to pick a helper. Helpers receive the string so far as rc, restart it with a SetValue step,
' append further pieces, and return it, so the caller must keep the returned value. The one
' BOMRule is shared and changed as it goes: SetMainProperties and SetLookupProperties are called
' on it just before answers are read, and those settings stay for later steps. Every assignment or
' append is paired with a history call that gets the rule number, the string at that moment and
' whether it was set or appended.
Imports ZALDETIA.Framework.Common
Imports ZALDETIA.Framework.Data


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
    
    ''' <summary>
    ''' Builds the case 405 part ID in three steps: fixed "TV__", then what table 487 returns for
    ''' the exterior aluminum base color answer, then "PCAV". With a lookup result X the return is
    ''' "TV__" &amp; X &amp; "PCAV". The incoming rc is thrown away by the first step.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case405_R67066(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC405) As String
        Dim sVar As String = ""
        Dim sLookupAnswer As String = String.Empty
        Dim bResult As Boolean = True
        ' bResult is set to True just above, so this block runs on every call.
        If bResult = True Then
            sLookupAnswer = "TV__"
            ' The first piece replaces rc rather than appending, which is why its history entry
            ' uses SetValue while the later pieces use AppendValue.
            rc = sLookupAnswer
            AddHistoryLogEntryStandardValueRule(67065, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartID, "TV__")
            
            ' oRule is given rule 67067 and its lookup table settings before the answer is read,
            ' so the read below is made with this rule's settings; they are still on oRule when
            ' the function returns.
            oRule.SetMainProperties(67067, 0, 0, 405, 0, 0)
            oRule.SetLookupProperties(404, 487, "Slider Aluminum Exterior Color Code Simplified")
            ' The answer is read with RuleSections.Lookup, not Condition, since it feeds a table
            ' lookup rather than a test.
            sVar = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Lookup, "Base Color", "Exterior Aluminum Base Color"))
            
            ' The answer is the first argument, with two empty strings and table "487". Whatever
            ' comes back, even an empty string, is appended as is.
            sLookupAnswer = DataAccess.LookupAttribute(sVar, (String.Empty), (String.Empty), "487")
            rc = rc & sLookupAnswer
            AddHistoryLogEntryLookupTableRule(67067, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "Slider Aluminum Exterior Color Code Simplified")
            
            sLookupAnswer = "PCAV"
            rc = rc & sLookupAnswer
            AddHistoryLogEntryStandardValueRule(67068, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "PCAV")
            
        End If
        Return rc
    End Function
    
    ''' <summary>
    ''' Returns the part ID for case 395. Series 2, 19, 5, 6 and 4 go to R66344, series 23, 24, 21
    ''' and 22 go to R88738, and any other series returns the empty string. The two lists share no
    ''' series, so at most one helper runs.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case395(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim window As WeltaRia.AWindow = SourceWindow
        Dim wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim grilleapp As WeltaRia.AGrilleApp = Nothing
        wrapping = window.ParentWrapping
        grilleapp = window.Grilleapp
        Dim thisPartValue As String = String.Empty
        ' A single rule instance carries the window, wrapping and grille app and is handed to the
        ' helper, which changes its main and lookup settings.
        Dim rule As New NonCS_BillOfMaterials.BOMRule
        rule.Window = window
        rule.Wrapping = wrapping
        rule.GrilleApp = grilleapp
        Dim bResult As Boolean
        Dim winProps As New WindowInfo_WNPC395(window)
        ' Each later test runs only while bResult is still False, so the chain stops at the first
        ' matching series.
        bResult = (winProps.iSeriesID = 2)
        If Not bResult Then bResult = (winProps.iSeriesID = 19)
        If Not bResult Then bResult = (winProps.iSeriesID = 5)
        If Not bResult Then bResult = (winProps.iSeriesID = 6)
        If Not bResult Then bResult = (winProps.iSeriesID = 4)
        If bResult Then
            thisPartValue = GetWindowPartIDValue_Case395_R66344(AssemblyID, PartID, thisPartValue, rule, winProps)
        End If
        ' bResult is recomputed from scratch, so the first group's result has no effect on this
        ' test.
        bResult = (winProps.iSeriesID = 23)
        If Not bResult Then bResult = (winProps.iSeriesID = 24)
        If Not bResult Then bResult = (winProps.iSeriesID = 21)
        If Not bResult Then bResult = (winProps.iSeriesID = 22)
        If bResult Then
            thisPartValue = GetWindowPartIDValue_Case395_R88738(AssemblyID, PartID, thisPartValue, rule, winProps)
        End If
        Return thisPartValue
    End Function
    
    ''' <summary>
    ''' Builds the case 395 part ID for the first series group: "RV__", the table 450 code for the
    ''' base color answer, "#VTR", then optional "MO", "FX" and a side letter. For assembly 127 with
    ''' answer "Left Operating Panel (Exterior View)" and lookup result X, the return is "RV__"
    ''' &amp; X &amp; "#VTRMOL".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case395_R66344(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC395) As String
        Dim sVar As String = ""
        Dim sLookupAnswer As String = String.Empty
        Dim bResult As Boolean = True
        If bResult = True Then
            sLookupAnswer = "RV__"
            rc = sLookupAnswer
            AddHistoryLogEntryStandardValueRule(66338, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartID, "RV__")
            
            oRule.SetMainProperties(66339, 0, 0, 395, 0, 0)
            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
            sVar = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.Lookup, "Base Color", "Base Color"))
            
            ' Same lookup form as the other helpers, here against table "450"; an empty result
            ' still lets "#VTR" follow straight after "RV__".
            sLookupAnswer = DataAccess.LookupAttribute(sVar, (String.Empty), (String.Empty), "450")
            rc = rc & sLookupAnswer
            AddHistoryLogEntryLookupTableRule(66339, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "Slider PVC Base Color Code")
            
            sLookupAnswer = "#VTR"
            rc = rc & sLookupAnswer
            AddHistoryLogEntryStandardValueRule(66340, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "#VTR")
            
        End If
        ' The steps from here sit outside the always-true block and append to rc as it stands
        ' after the base code.
        oRule.SetMainProperties(66341, 0, 0, 395, 0, 0)
        
        ' In VB comparison binds tighter than Not, so Not answer <> text means answer = text. This
        ' chain is True when assembly 128 has a right, right 3LITE, or left and right operating
        ' panel, or when assembly 127 has a left, left 3LITE, or left and right one. Each term
        ' reads the answer again through CSRuleVariableValue.
        bResult = (AssemblyID = 128 AndAlso Not CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Answer, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Condition, "Unit Type", "Operating Panel (Exterior View)")) <> "Right Operating Panel (Exterior View)")
        If Not bResult Then bResult = (AssemblyID = 128 AndAlso Not CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Answer, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Condition, "Unit Type", "Operating Panel (Exterior View)")) <> "Left & Right Operating Panels")
        If Not bResult Then bResult = (AssemblyID = 128 AndAlso Not CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Answer, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Condition, "Unit Type", "Operating Panel (Exterior View)")) <> "Right Operating Panel (Exterior View 3LITE)")
        If Not bResult Then bResult = (AssemblyID = 127 AndAlso Not CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Answer, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Condition, "Unit Type", "Operating Panel (Exterior View)")) <> "Left Operating Panel (Exterior View)")
        If Not bResult Then bResult = (AssemblyID = 127 AndAlso Not CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Answer, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Condition, "Unit Type", "Operating Panel (Exterior View)")) <> "Left Operating Panel (Exterior View 3LITE)")
        If Not bResult Then bResult = (AssemblyID = 127 AndAlso Not CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Answer, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Condition, "Unit Type", "Operating Panel (Exterior View)")) <> "Left & Right Operating Panels")
        If bResult Then
            ' "MO" is appended after "#VTR", before any "FX" or side letter.
            sLookupAnswer = "MO"
            rc = rc & sLookupAnswer
            AddHistoryLogEntryStandardValueRule(66341, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "MO")
            
        End If
        ' Reading Not … <> the same way, "FX" is appended for assembly 128 with a left or left
        ' 3LITE panel, for assembly 127 with a right or right 3LITE panel, for any sidelight base
        ' type, and for either center panel operating answer.
        oRule.SetMainProperties(66342, 0, 0, 395, 0, 0)
        
        bResult = (AssemblyID = 128 AndAlso Not CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Answer, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Condition, "Unit Type", "Operating Panel (Exterior View)")) <> "Left Operating Panel (Exterior View)")
        If Not bResult Then bResult = (AssemblyID = 128 AndAlso Not CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Answer, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Condition, "Unit Type", "Operating Panel (Exterior View)")) <> "Left Operating Panel (Exterior View 3LITE)")
        If Not bResult Then bResult = (AssemblyID = 127 AndAlso Not CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Answer, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Condition, "Unit Type", "Operating Panel (Exterior View)")) <> "Right Operating Panel (Exterior View)")
        If Not bResult Then bResult = (AssemblyID = 127 AndAlso Not CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Answer, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Condition, "Unit Type", "Operating Panel (Exterior View)")) <> "Right Operating Panel (Exterior View 3LITE)")
        ' The sidelight and center panel tests do not check the assembly, so they can add "FX" for
        ' any assembly number.
        If Not bResult Then bResult = (winProps.iBasePType = ProductTypes.Sidelight)
        If Not bResult Then bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Answer, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Condition, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left")
        If Not bResult Then bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Answer, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Condition, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right")
        ' The "FX" tests are separate from the "MO" tests, so a sidelight on assembly 128 with a
        ' right operating panel gets both, giving "MOFX".
        If bResult Then
            sLookupAnswer = "FX"
            rc = rc & sLookupAnswer
            AddHistoryLogEntryStandardValueRule(66342, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "FX")
            
        End If
        ' left or right
        bResult = (AssemblyID = 127)
        ' Only assemblies 127 and 128 get a side letter; any other assembly also fails every
        ' assembly-based "MO" and "FX" term, so it can gain only a sidelight or center panel "FX".
        If bResult Then
            sLookupAnswer = "L"
            rc = rc & sLookupAnswer
            AddHistoryLogEntryStandardValueRule(67445, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "L")
            
        End If
        ' Tested on its own; 127 and 128 cannot both hold, so at most one letter is appended.
        bResult = (AssemblyID = 128)
        If bResult Then
            sLookupAnswer = "R"
            rc = rc & sLookupAnswer
            AddHistoryLogEntryStandardValueRule(66343, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "R")
            
        End If
        Return rc
    End Function
    
    ''' <summary>
    ''' Returns the fixed "USE__RAW" for the second case 395 series group, replacing whatever rc
    ''' held; no answers are read here.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case395_R88738(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC395) As String
        Dim sLookupAnswer As String = String.Empty
        
        Dim bResult As Boolean = True
        If bResult = True Then
            sLookupAnswer = "USE__RAW"
            rc = sLookupAnswer
            AddHistoryLogEntryStandardValueRule(88739, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartID, "USE__RAW")
            
        End If
        Return rc
    End Function
    
    ''' <summary>
    ''' Returns the part ID for case 396, chosen by the lock type answer. Any lock other than
    ''' Mortise One Point, Mortise Two Point and Lift &amp; Slide Handle goes through R72030.
    ''' Mortise One Point gives a fixed code only for the White #141 or Cream White #137 base color,
    ''' and Mortise Two Point and Lift &amp; Slide Handle each give one fixed code. Mortise One
    ''' Point with any other color returns the empty string.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case396(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim window As WeltaRia.AWindow = SourceWindow
        Dim wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim grilleapp As WeltaRia.AGrilleApp = Nothing
        wrapping = window.ParentWrapping
        grilleapp = window.Grilleapp
        Dim thisPartValue As String = String.Empty
        Dim rule As New NonCS_BillOfMaterials.BOMRule
        rule.Window = window
        rule.Wrapping = wrapping
        rule.GrilleApp = grilleapp
        Dim sValue As String = String.Empty
        Dim bResult As Boolean
        Dim winProps As New WindowInfo_WNPC396(window)
        rule.SetMainProperties(72030, 0, 0, 0, 0, 0)
        ' The three AndAlso tests require the lock type to be none of the three named types; once
        ' one of them matches, the remaining reads are skipped.
        bResult = Not (CSRuleVariableValue(rule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Condition, "Hardware", "Lock Type")) = "Mortise One Point")
        bResult = (bResult AndAlso CSRuleVariableValue(rule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Condition, "Hardware", "Lock Type")) <> "Mortise Two Point")
        bResult = (bResult AndAlso CSRuleVariableValue(rule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Condition, "Hardware", "Lock Type")) <> "Lift & Slide Handle")
        If bResult Then
            thisPartValue = GetWindowPartIDValue_Case396_R72030(AssemblyID, PartID, thisPartValue, rule, winProps)
        End If
        ' From here each rule uses SetValue and so replaces thisPartValue outright. Their lock
        ' type and color conditions exclude each other and the first branch, so at most one of
        ' these assignments takes effect.
        rule.SetMainProperties(72029, 0, 0, 396, 0, 0)
        ' The color is read from the QV6 base color answer, and the lock type test is only
        ' evaluated when the color matches.
        bResult = (CSRuleVariableValue(rule, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, winProps.QV6_BaseColor_BaseColorAnswer, RuleSections.Condition, "Base Color", "Base Color")) = "White #141")
        bResult = (bResult AndAlso CSRuleVariableValue(rule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Condition, "Hardware", "Lock Type")) = "Mortise One Point")
        If bResult Then
            sValue = "A1PTVWKPR"
            thisPartValue = sValue
            AddHistoryLogEntryStandardValueRule(72029, thisPartValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartID, "A1PTVWKPR")
            
        End If
        rule.SetMainProperties(72032, 0, 0, 396, 0, 0)
        ' Same form as the rule above, with Cream White #137 giving "A1PTVCKPR" instead of
        ' "A1PTVWKPR".
        bResult = (CSRuleVariableValue(rule, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, winProps.QV6_BaseColor_BaseColorAnswer, RuleSections.Condition, "Base Color", "Base Color")) = "Cream White #137")
        bResult = (bResult AndAlso CSRuleVariableValue(rule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Condition, "Hardware", "Lock Type")) = "Mortise One Point")
        If bResult Then
            sValue = "A1PTVCKPR"
            thisPartValue = sValue
            AddHistoryLogEntryStandardValueRule(72032, thisPartValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartID, "A1PTVCKPR")
            
        End If
        rule.SetMainProperties(72033, 0, 0, 396, 0, 0)
        ' Mortise Two Point gives "A2PTVWKPR" for every base color, since no color is tested.
        bResult = (CSRuleVariableValue(rule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Condition, "Hardware", "Lock Type")) = "Mortise Two Point")
        If bResult Then
            sValue = "A2PTVWKPR"
            thisPartValue = sValue
            AddHistoryLogEntryStandardValueRule(72033, thisPartValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartID, "A2PTVWKPR")
            
        End If
        rule.SetMainProperties(80465, 0, 0, 396, 0, 0)
        ' Lift & Slide Handle likewise gives "B-L&SZNKPR" whatever the color.
        bResult = (CSRuleVariableValue(rule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Condition, "Hardware", "Lock Type")) = "Lift & Slide Handle")
        If bResult Then
            sValue = "B-L&SZNKPR"
            thisPartValue = sValue
            AddHistoryLogEntryStandardValueRule(80465, thisPartValue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartID, "B-L&SZNKPR")
            
        End If
        ' Empty when no branch above matched, for example Mortise One Point with a color other
        ' than the two tested.
        Return thisPartValue
    End Function
    
    ''' <summary>
    ''' Splits case 396's other lock types by series and branding between two builders. The first
    ''' chain matches series 5, 6 and 21, and series 19, 24 or 23 when the branding answer is
    ''' "Nuance". The second matches series 4, 2 and 22, and series 19, 23 or 24 when branding is
    ''' not "Nuance". The chains share no case, so at most one builder runs, and any other series
    ''' returns rc unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case396_R72030(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC396) As String
        oRule.SetMainProperties(66384, 0, 0, 0, 0, 0)
        
        Dim bResult As Boolean = (winProps.iSeriesID = 5)
        If Not bResult Then bResult = (winProps.iSeriesID = 6)
        ' Not answer <> "Nuance" parses as Not (answer <> "Nuance"), so this term holds only for
        ' series 19 with branding exactly "Nuance"; AndAlso skips the read for other series.
        If Not bResult Then bResult = (winProps.iSeriesID = 19 AndAlso Not CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Answer, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.Condition, "Unit Type", "Product Branding")) <> "Nuance")
        If Not bResult Then bResult = (winProps.iSeriesID = 21)
        If Not bResult Then bResult = (winProps.iSeriesID = 24 AndAlso Not CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Answer, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.Condition, "Unit Type", "Product Branding")) <> "Nuance")
        If Not bResult Then bResult = (winProps.iSeriesID = 23 AndAlso Not CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Answer, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.Condition, "Unit Type", "Product Branding")) <> "Nuance")
        If bResult Then
            ' The builder's return replaces rc, since the builder starts its string over.
            rc = GetWindowPartIDValue_Case396_R66384(AssemblyID, PartID, rc, oRule, winProps)
        End If
        ' R66384 leaves oRule on rule 66386 with its lookup settings, so the main properties are
        ' set again before these answers are read; the lookup settings are not reset.
        oRule.SetMainProperties(69839, 0, 0, 0, 0, 0)
        
        bResult = (winProps.iSeriesID = 4)
        If Not bResult Then bResult = (winProps.iSeriesID = 2)
        ' Here Not answer = "Nuance" parses as Not (answer = "Nuance"), so series 19 matches when
        ' branding is anything else, the complement of the earlier term.
        If Not bResult Then bResult = (winProps.iSeriesID = 19 AndAlso Not CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Answer, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.Condition, "Unit Type", "Product Branding")) = "Nuance")
        If Not bResult Then bResult = (winProps.iSeriesID = 22)
        If Not bResult Then bResult = (winProps.iSeriesID = 23 AndAlso Not CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Answer, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.Condition, "Unit Type", "Product Branding")) = "Nuance")
        If Not bResult Then bResult = (winProps.iSeriesID = 24 AndAlso Not CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ProductBrandingAnswer", RuleVariableTypes.Answer, winProps.QV4_UnitType_ProductBrandingAnswer, RuleSections.Condition, "Unit Type", "Product Branding")) = "Nuance")
        If bResult Then
            rc = GetWindowPartIDValue_Case396_R69839(AssemblyID, PartID, rc, oRule, winProps)
        End If
        Return rc
    End Function
    
    ''' <summary>
    ''' Builds "S---", the table 483 code for the QV6 base color answer, then "KPR". With lookup
    ''' result X the return is "S---" &amp; X &amp; "KPR".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case396_R66384(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC396) As String
        Dim sVar As String = ""
        Dim sLookupAnswer As String = String.Empty
        Dim bResult As Boolean = True
        If bResult = True Then
            sLookupAnswer = "S---"
            rc = sLookupAnswer
            AddHistoryLogEntryStandardValueRule(66383, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartID, "S---")
            
            oRule.SetMainProperties(66386, 0, 0, 396, 0, 0)
            oRule.SetLookupProperties(401, 483, "Slider PVC Base Color Code 2")
            sVar = CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, winProps.QV6_BaseColor_BaseColorAnswer, RuleSections.Lookup, "Base Color", "Base Color"))
            
            ' Table "483" is used here, while the second builder uses table "450" for the same
            ' answer.
            sLookupAnswer = DataAccess.LookupAttribute(sVar, (String.Empty), (String.Empty), "483")
            rc = rc & sLookupAnswer
            AddHistoryLogEntryLookupTableRule(66386, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "Slider PVC Base Color Code 2")
            
            sLookupAnswer = "KPR"
            rc = rc & sLookupAnswer
            AddHistoryLogEntryStandardValueRule(66402, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "KPR")
            
        End If
        Return rc
    End Function
    
    ''' <summary>
    ''' Builds "R---V", the table 450 code for the QV6 base color answer, then "KPR-2". With lookup
    ''' result X the return is "R---V" &amp; X &amp; "KPR-2".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case396_R69839(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC396) As String
        Dim sVar As String = ""
        Dim sLookupAnswer As String = String.Empty
        Dim bResult As Boolean = True
        If bResult = True Then
            sLookupAnswer = "R---V"
            rc = sLookupAnswer
            AddHistoryLogEntryStandardValueRule(69836, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartID, "R---V")
            
            oRule.SetMainProperties(69837, 0, 0, 396, 0, 0)
            ' These are the same lookup settings case 395 uses for its base color code, applied
            ' here to case 396's answer.
            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
            sVar = CSRuleVariableValue(oRule, New RuleVariable("QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, winProps.QV6_BaseColor_BaseColorAnswer, RuleSections.Lookup, "Base Color", "Base Color"))
            
            sLookupAnswer = DataAccess.LookupAttribute(sVar, (String.Empty), (String.Empty), "450")
            rc = rc & sLookupAnswer
            AddHistoryLogEntryLookupTableRule(69837, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "Slider PVC Base Color Code")
            
            sLookupAnswer = "KPR-2"
            rc = rc & sLookupAnswer
            AddHistoryLogEntryStandardValueRule(69838, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartID, "KPR-2")
            
        End If
        Return rc
    End Function
    
    ''' <summary>
    ''' Returns "RSCREWRPA" for series 2, 19, 5, 6, 4, 23, 24, 21 and 22, and the empty string for
    ''' any other series.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case397(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim window As WeltaRia.AWindow = SourceWindow
        Dim wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim grilleapp As WeltaRia.AGrilleApp = Nothing
        wrapping = window.ParentWrapping
        grilleapp = window.Grilleapp
        Dim thisPartValue As String = String.Empty
        Dim rule As New NonCS_BillOfMaterials.BOMRule
        rule.Window = window
        rule.Wrapping = wrapping
        rule.GrilleApp = grilleapp
        Dim bResult As Boolean
        Dim winProps As New WindowInfo_WNPC397(window)
        bResult = (winProps.iSeriesID = 2)
        If Not bResult Then bResult = (winProps.iSeriesID = 19)
        If Not bResult Then bResult = (winProps.iSeriesID = 5)
        If Not bResult Then bResult = (winProps.iSeriesID = 6)
        If Not bResult Then bResult = (winProps.iSeriesID = 4)
        If Not bResult Then bResult = (winProps.iSeriesID = 23)
        If Not bResult Then bResult = (winProps.iSeriesID = 24)
        If Not bResult Then bResult = (winProps.iSeriesID = 21)
        If Not bResult Then bResult = (winProps.iSeriesID = 22)
        ' All nine series share one helper, so the result does not depend on any answer.
        If bResult Then
            thisPartValue = GetWindowPartIDValue_Case397_R66565(AssemblyID, PartID, thisPartValue, rule, winProps)
        End If
        Return thisPartValue
    End Function
    
    ''' <summary>
    ''' Sets rc to the fixed "RSCREWRPA" with one SetValue history step; no answer is read.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case397_R66565(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC397) As String
        Dim sLookupAnswer As String = String.Empty
        
        Dim bResult As Boolean = True
        If bResult = True Then
            sLookupAnswer = "RSCREWRPA"
            rc = sLookupAnswer
            AddHistoryLogEntryStandardValueRule(66564, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartID, "RSCREWRPA")
            
        End If
        Return rc
    End Function
End Class
