
' Builds part ID strings for window bill-of-materials cases 46 and 47 through a chain of rule
' methods. Each method takes the current string rc, tests questionnaire answers held in a
' WindowInfo object, and returns rc either replaced by a value (history action AddToResult) or
' with a code appended (TransformAndAppend). The case 47 entry point sets up one BOMRule with the
' window, its parent wrapping and its grille app, then chooses one branch by series ID. The branch
' writes a prefix, lets color helpers append color codes and finishes with a suffix. Every rule
' that changes rc writes a history entry with its rule ID and the new rc. The shared BOMRule is
' given new settings by SetMainProperties before most conditions, so each test runs with the
' settings placed just before it.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
    
#Region "Parts IDs Processing Items"
    ''' <summary>
    ''' Returns "RV__" in place of the incoming rc when the paint color and the exterior color are
    ''' both something other than the gentek brown and black answers; otherwise rc comes back
    ''' unchanged. Because this replaces rc instead of appending to it, any codes already in rc are
    ''' lost when the rule fires.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case46_R85803(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC46, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sReturn As String = String.Empty
        
        ' Rule ID 85804 is set on the shared rule here and is also the ID written to the history
        ' log below.
        oRule.SetMainProperties(85804, 0, 0, 46, 0, 0)
        ' This is the same four-way test as rule 88315 in GetWindowPartIDValue_Case46_R85103, so
        ' "RV__" is written exactly when that method appends "VW".
        If (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Question, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) <> "A-19 gentek commercial brown") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Question, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) <> "A-23 gentek black") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) <> "A-23 gentek black") Then
            sReturn = "RV__"
            rc = sReturn
            AddHistoryLogEntryStandardValueRule(85804, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddToResult, BomHistoryTargets.PartIDValue, "RV__")
        End If
        Return rc
    End Function
    
    ''' <summary>
    ''' Appends a color code looked up from a table, keyed by the exterior aluminum base color
    ''' answer. The block always runs, so a lookup always happens on this path.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case46_R85101(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC46, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sReturn As String
        Dim sLookupColumnLabel As String = String.Empty
        
        sReturn = ""
        
        oRule.SetMainProperties(80258, 0, 0, 46, 0, 0)
        If True Then
            ' Points the shared rule at lookup table 387, column 451, before the answer is read,
            ' so the value and the history entry belong to that lookup.
            oRule.SetLookupProperties(387, 451, "Slider Aluminum Exterior Color Code")
            sReturn = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.BaseColor, "Base Color", "Exterior Aluminum Base Color"))
            ' The answer is the key and column "451" is the column read. Whatever comes back is
            ' appended as is, so an empty result leaves rc unchanged.
            sLookupColumnLabel = DataAccess.LookupAttribute(sReturn, String.Empty, String.Empty, "451")
            rc = rc & sLookupColumnLabel
            AddHistoryLogEntryLookupTableRule(80258, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.TransformAndAppend, BomHistoryTargets.PartIDValue, "Slider Aluminum Exterior Color Code")
        End If
        Return rc
    End Function
    
    ''' <summary>
    ''' Appends color codes from three rules in a fixed order: BR, then BK, then VW. VW fires
    ''' exactly when neither BR nor BK does. BR and BK can both fire. For example, paint color "A-19
    ''' gentek commercial brown" with exterior color "A-23 gentek black" turns rc "X" into "XBRBK".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case46_R85103(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC46, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sReturn As String = String.Empty
        
        oRule.SetMainProperties(85102, 0, 0, 46, 0, 0)
        ' Either the paint color or the exterior color answer alone is enough to match.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Question, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown") Then
            sReturn = "BR"
            rc = rc & sReturn
            AddHistoryLogEntryStandardValueRule(85102, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.TransformAndAppend, BomHistoryTargets.PartIDValue, "BR")
        End If
        
        oRule.SetMainProperties(85118, 0, 0, 46, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Question, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) = "A-23 gentek black") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) = "A-23 gentek black") Then
            sReturn = "BK"
            rc = rc & sReturn
            AddHistoryLogEntryStandardValueRule(85118, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.TransformAndAppend, BomHistoryTargets.PartIDValue, "BK")
        End If
        
        oRule.SetMainProperties(88315, 0, 0, 46, 0, 0)
        ' This is the negation of the BR and BK conditions combined: no brown and no black in
        ' either answer.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Question, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) <> "A-19 gentek commercial brown") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Question, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) <> "A-23 gentek black") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) <> "A-23 gentek black") Then
            sReturn = "VW"
            rc = rc & sReturn
            AddHistoryLogEntryStandardValueRule(88315, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.TransformAndAppend, BomHistoryTargets.PartIDValue, "VW")
        End If
        Return rc
    End Function
    
    ''' <summary>
    ''' Builds one BOMRule shared by every rule method for this window, then runs exactly one branch
    ''' chosen by series ID. The result string starts empty and is threaded through that branch.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case47(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oWindow As AWindow
        Dim oWrapping As MIREVELWrapping
        Dim oGrillApp As AGrilleApp
        Dim oRule As BOMRule
        Dim s As String = String.Empty
        oWindow = SourceWindow
        oWrapping = Nothing
        oGrillApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrillApp = oWindow.Grilleapp
        oRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrillApp
        ' The window properties object is created once here and passed down, so all helpers read
        ' the same snapshot of answers.
        Dim WindowProperties As New WindowInfo_WNPC47(oWindow)
        ' The three tests are mutually exclusive. Series 1 and 18 each get their own method, and
        ' every other series goes through GetWindowPartIDValue_Case47_R72529.
        If WindowProperties.iSeriesID <> 1 AndAlso WindowProperties.iSeriesID <> 18 Then
            s = GetWindowPartIDValue_Case47_R72529(AssemblyID, PartID, s, oRule, WindowProperties)
        End If
        If WindowProperties.iSeriesID = 1 Then
            s = GetWindowPartIDValue_Case47_R84973(AssemblyID, PartID, s, oRule, WindowProperties)
        End If
        If WindowProperties.iSeriesID = 18 Then
            s = GetWindowPartIDValue_Case47_R84974(AssemblyID, PartID, s, oRule, WindowProperties)
        End If
        Return s
    End Function
    
    ''' <summary>
    ''' Produces prefix, color codes, then "#TSC". For example, series 24 with base color "Black
    ''' (K-90421)" and paint "No" (and no white or cream answers) gives "BH__" then "BK" then
    ''' "#TSC", which is "BH__BK#TSC".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case47_R72529(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC47) As String
        Dim sReturn As String = String.Empty
        
        ' Always replaces the incoming rc with "RH__", so the result never depends on what the
        ' caller passed in. No SetMainProperties call precedes this block. The history entry
        ' carries rule 84954 directly.
        If True Then
            sReturn = "RH__"
            rc = sReturn
            AddHistoryLogEntryStandardValueRule(84954, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddToResult, BomHistoryTargets.PartIDValue, "RH__")
        End If
        
        oRule.SetMainProperties(89958, 0, 0, 47, 0, 0)
        ' AndAlso binds tighter than OrElse, so this reads as three alternatives, each requiring
        ' series 24. The first is White (K-1285) with none of the three exterior-paint answers.
        ' The second is Black (K-90421) with any paint answer. The third is Commercial Brown
        ' (K-7390) with any paint answer. A match overwrites "RH__" with "BH__".
        If winProps.iSeriesID = 24 AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.ColorFinish, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) <> "Exterior") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) <> "Yes (Exterior and Interior Same)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) <> "Yes (Exterior and Interior Different)") OrElse winProps.iSeriesID = 24 AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.ColorFinish, "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)") OrElse winProps.iSeriesID = 24 AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.ColorFinish, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)") Then
            sReturn = "BH__"
            rc = sReturn
            AddHistoryLogEntryStandardValueRule(89958, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddToResult, BomHistoryTargets.PartIDValue, "BH__")
        End If
        
        oRule.SetMainProperties(84962, 0, 0, 0, 0, 0)
        ' Unpainted ("No") or interior-only paint takes the base-color codes from
        ' GetWindowPartIDValue_Case47_R84962.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "No") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Interior") Then
            rc = GetWindowPartIDValue_Case47_R84962(AssemblyID, PartID, rc, oRule, winProps)
        End If
        
        oRule.SetMainProperties(84964, 0, 0, 0, 0, 0)
        ' The three exterior-paint answers go to GetWindowPartIDValue_Case47_R84964 instead. A
        ' paint answer in neither list skips both helpers, leaving "RH__#TSC" or "BH__#TSC".
        If (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Exterior") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)") Then
            rc = GetWindowPartIDValue_Case47_R84964(AssemblyID, PartID, rc, oRule, winProps)
        End If
        ' The suffix is appended last, after any color codes, on every path through this method.
        If True Then
            sReturn = "#TSC"
            rc = rc & sReturn
            AddHistoryLogEntryStandardValueRule(84957, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.TransformAndAppend, BomHistoryTargets.PartIDValue, "#TSC")
        End If
        Return rc
    End Function
    
    ''' <summary>
    ''' Each of the six rules is tested on its own and appends its code in turn: W, C, BR, BK, A,
    ''' SL. Several can fire together. For example, with the series not 19 or 24, base color "White
    ''' #141" and exterior aluminum "Clear Anodized", rc "RH__" becomes "RH__WA".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case47_R84962(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC47) As String
        Dim sReturn As String = String.Empty
        
        oRule.SetMainProperties(89490, 0, 0, 47, 0, 0)
        ' Because AndAlso binds tighter than OrElse, W fires in four cases. The first needs the
        ' series to be neither 19 nor 24 and the base color to be "White #141". The second and
        ' third need only the exterior aluminum color to be "White #141" or "White (K-1285)", with
        ' no series check. The fourth needs a base product type that is empty or lacks "Sliding"
        ' (case-insensitive) and a frame options color of "White (#141)".
        If winProps.iSeriesID <> 19 AndAlso winProps.iSeriesID <> 24 AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV5_BaseColor_BaseColorAnswer", RuleVariableTypes.Question, winProps.QV5_BaseColor_BaseColorAnswer, RuleSections.ColorFinish, "Base Color", "Base Color")) = "White #141") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.ColorFinish, "Base Color", "Exterior Aluminum Base Color")) = "White #141") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.ColorFinish, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)") OrElse (Not (Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso (winProps.sBasePType.IndexOf("Sliding", System.StringComparison.InvariantCultureIgnoreCase) >= 0))) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Question, winProps.QV6_ColorFinish_FrameOptionsColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Frame Options Color")) = "White (#141)") Then
            sReturn = "W"
            rc = rc & sReturn
            AddHistoryLogEntryStandardValueRule(89490, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.TransformAndAppend, BomHistoryTargets.PartIDValue, "W")
        End If
        
        oRule.SetMainProperties(89492, 0, 0, 47, 0, 0)
        ' C fires on base color "Cream White #137" alone, or when the base product type is empty
        ' or not sliding and the frame options color is "Cream White (#137)". No series check
        ' applies.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV5_BaseColor_BaseColorAnswer", RuleVariableTypes.Question, winProps.QV5_BaseColor_BaseColorAnswer, RuleSections.ColorFinish, "Base Color", "Base Color")) = "Cream White #137") OrElse (Not (Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso (winProps.sBasePType.IndexOf("Sliding", System.StringComparison.InvariantCultureIgnoreCase) >= 0))) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Question, winProps.QV6_ColorFinish_FrameOptionsColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Frame Options Color")) = "Cream White (#137)") Then
            sReturn = "C"
            rc = rc & sReturn
            AddHistoryLogEntryStandardValueRule(89492, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.TransformAndAppend, BomHistoryTargets.PartIDValue, "C")
        End If
        
        oRule.SetMainProperties(84965, 0, 0, 47, 0, 0)
        ' BR, BK, A and SL all test the single exterior aluminum answer, so at most one of those
        ' four fires, though W or C can still precede it.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.ColorFinish, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (A19)") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.ColorFinish, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)") Then
            sReturn = "BR"
            rc = rc & sReturn
            AddHistoryLogEntryStandardValueRule(84965, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.TransformAndAppend, BomHistoryTargets.PartIDValue, "BR")
        End If
        
        oRule.SetMainProperties(84966, 0, 0, 47, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.ColorFinish, "Base Color", "Exterior Aluminum Base Color")) = "Black (A23)") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.ColorFinish, "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)") Then
            sReturn = "BK"
            rc = rc & sReturn
            AddHistoryLogEntryStandardValueRule(84966, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.TransformAndAppend, BomHistoryTargets.PartIDValue, "BK")
        End If
        
        oRule.SetMainProperties(84963, 0, 0, 47, 0, 0)
        ' Unlike the brown and black rules, clear anodized and slate each match one exact answer
        ' string.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.ColorFinish, "Base Color", "Exterior Aluminum Base Color")) = "Clear Anodized" Then
            sReturn = "A"
            rc = rc & sReturn
            AddHistoryLogEntryStandardValueRule(84963, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.TransformAndAppend, BomHistoryTargets.PartIDValue, "A")
        End If
        
        oRule.SetMainProperties(84967, 0, 0, 47, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.ColorFinish, "Base Color", "Exterior Aluminum Base Color")) = "Slate (A33)" Then
            sReturn = "SL"
            rc = rc & sReturn
            AddHistoryLogEntryStandardValueRule(84967, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.TransformAndAppend, BomHistoryTargets.PartIDValue, "SL")
        End If
        Return rc
    End Function
#End Region
    
End Class
