' Produces the part-ID string for one bill-of-materials part of a window, with one private
' function per case number. Each function points a new BOMRule at the window, its parent wrapping
' and its grille app, then builds its result rc in order: an unconditional Replace that sets a
' base value, then Append steps whose conditions read window answers through CSRuleVariableValue.
' Every change to rc is logged with a rule ID, the new rc and the added fragment. Case 249 passes
' rc, the rule, the window properties and the lookup attributes down through helper functions,
' each of which returns the updated string.
Imports ZALDETIA.DataServices
Imports ZALDETIA.DataObjects
Imports ZALDETIA.Language
Imports ZALDETIA.DatabaseServices.DataAccessHelper
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
#Region "Initialize"
    ''' <summary>
    ''' Builds the hook handle part ID as "HW-HD-" + handle type code + "-" + finish code. For
    ''' Allegro in Satin Chrome, rc goes from "HW-HD-" to "HW-HD-ALLEGRO30", then
    ''' "HW-HD-ALLEGRO30-", then "HW-HD-ALLEGRO30-SC". If the type or finish answer matches none of
    ''' the listed names, that piece is left out, so an unlisted type with Satin Chrome gives
    ''' "HW-HD--SC".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case260(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        
        ' Starts empty, and the first step assigns rather than appends, so the result holds only
        ' fragments added during this call.
        Dim rc As String = String.Empty
        Dim window As AWindow = SourceWindow
        Dim wrapping As MIREVELWrapping = Nothing
        Dim GrilleApp As AGrilleApp = Nothing
        ' The wrapping and grille app are read from the window only so they can be handed to the
        ' rule below; nothing else in this function uses them.
        wrapping = window.ParentWrapping
        GrilleApp = window.Grilleapp
        ' One rule object serves every condition in this function; each test is preceded by a
        ' SetMainProperties call that carries that step's rule ID, which is also the ID the step
        ' logs under.
        Dim oRule As BOMRule = New BOMRule()
        oRule.Window = window
        oRule.Wrapping = wrapping
        oRule.GrilleApp = GrilleApp
        Dim s As String = String.Empty
        ' Wrapper built from the window; every condition below reads either its handle type answer
        ' or its finish answer.
        Dim winProps As WindowInfo_WNPC260 = New WindowInfo_WNPC260(window)
        ' The condition is constant, so the prefix is always applied; the Replace action in the
        ' log marks that rc was overwritten rather than extended.
        If (True) Then
            s = "HW-HD-"
            rc = s
            ' Each log call gets the rule ID, the updated rc, the assembly and part IDs and the
            ' fragment just added; the two -1 arguments are the same at every log call in this
            ' file.
            AddHistoryLogEntryStandardValueRule(84641, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "HW-HD-")
        End If
        ' A (Hook Handle)
        oRule.SetMainProperties(84642, 0, 0, 260, 0, 0) ' oRule.SetMainProperties(elevType, side, masterSide, gridLine, locationID, testindex)
        ' All seven handle-type tests compare the same answer field against different literals, so
        ' as long as the answer reads the same each time, at most one type code is appended.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_MultiPointHandleTypeAnswer", RuleVariableTypes.WindowProperty, winProps.QV2_Hardware_MultiPointHandleTypeAnswer, _
RuleSections.Options, "Hardware", "Multi-Point Handle Type")) = "Allegro") Then
            s = "ALLEGRO30"
            ' The type code lands after "HW-HD-" and before the "-" separator added further down;
            ' moving these blocks below the separator would change the part ID layout.
            rc = rc + s
            AddHistoryLogEntryStandardValueRule(84642, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "ALLEGRO30")
        End If
        ' A (Hook Handle)
        oRule.SetMainProperties(84644, 0, 0, 260, 0, 0) ' oRule.SetMainProperties(elevType, side, masterSide, gridLine, locationID, testindex)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_MultiPointHandleTypeAnswer", RuleVariableTypes.WindowProperty, winProps.QV2_Hardware_MultiPointHandleTypeAnswer, _
RuleSections.Options, "Hardware", "Multi-Point Handle Type")) = "Venice Narrow") Then
            s = "VENISE30"
            rc = rc + s
            AddHistoryLogEntryStandardValueRule(84644, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "VENISE30")
        End If
        ' A (Hook Handle)
        oRule.SetMainProperties(84645, 0, 0, 260, 0, 0) ' oRule.SetMainProperties(elevType, side, masterSide, gridLine, locationID, testindex)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_MultiPointHandleTypeAnswer", RuleVariableTypes.WindowProperty, winProps.QV2_Hardware_MultiPointHandleTypeAnswer, _
RuleSections.Options, "Hardware", "Multi-Point Handle Type")) = "Torino Narrow") Then
            s = "TORINO30"
            rc = rc + s
            AddHistoryLogEntryStandardValueRule(84645, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "TORINO30")
        End If
        ' A (Hook Handle)
        oRule.SetMainProperties(84646, 0, 0, 260, 0, 0) ' oRule.SetMainProperties(elevType, side, masterSide, gridLine, locationID, testindex)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_MultiPointHandleTypeAnswer", RuleVariableTypes.WindowProperty, winProps.QV2_Hardware_MultiPointHandleTypeAnswer, _
RuleSections.Options, "Hardware", "Multi-Point Handle Type")) = "Capri") Then
            s = "CAPRI45"
            rc = rc + s
            AddHistoryLogEntryStandardValueRule(84646, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "CAPRI45")
        End If
        ' A (Hook Handle)
        oRule.SetMainProperties(84647, 0, 0, 260, 0, 0) ' oRule.SetMainProperties(elevType, side, masterSide, gridLine, locationID, testindex)
        ' Literals are compared exactly, so "Venice Narrow" and "Venise" are separate answers,
        ' mapping to VENISE30 and VENISE45.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_MultiPointHandleTypeAnswer", RuleVariableTypes.WindowProperty, winProps.QV2_Hardware_MultiPointHandleTypeAnswer, _
RuleSections.Options, "Hardware", "Multi-Point Handle Type")) = "Venise") Then
            s = "VENISE45"
            rc = rc + s
            AddHistoryLogEntryStandardValueRule(84647, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "VENISE45")
        End If
        ' A (Hook Handle)
        oRule.SetMainProperties(84648, 0, 0, 260, 0, 0) ' oRule.SetMainProperties(elevType, side, masterSide, gridLine, locationID, testindex)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_MultiPointHandleTypeAnswer", RuleVariableTypes.WindowProperty, winProps.QV2_Hardware_MultiPointHandleTypeAnswer, _
RuleSections.Options, "Hardware", "Multi-Point Handle Type")) = "Torino") Then
            s = "TORINO45"
            rc = rc + s
            AddHistoryLogEntryStandardValueRule(84648, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "TORINO45")
        End If
        ' A (Hook Handle)
        oRule.SetMainProperties(85319, 0, 0, 260, 0, 0) ' oRule.SetMainProperties(elevType, side, masterSide, gridLine, locationID, testindex)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_MultiPointHandleTypeAnswer", RuleVariableTypes.WindowProperty, winProps.QV2_Hardware_MultiPointHandleTypeAnswer, _
RuleSections.Options, "Hardware", "Multi-Point Handle Type")) = "Roma") Then
            s = "ROMA55"
            rc = rc + s
            AddHistoryLogEntryStandardValueRule(85319, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "ROMA55")
        End If
        ' A (Hook Handle)
        If (True) Then
            ' The separator between type code and finish code is appended unconditionally, even
            ' when no type code matched, which is why an unmatched type leaves a double dash.
            s = "-"
            rc = rc + s
            AddHistoryLogEntryStandardValueRule(84649, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "-")
        End If
        ' A (Hook Handle)
        oRule.SetMainProperties(84650, 0, 0, 260, 0, 0) ' oRule.SetMainProperties(elevType, side, masterSide, gridLine, locationID, testindex)
        ' The finish tests repeat the same pattern on a different answer field, appending a code
        ' directly after the separator.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_MultiPointHandleFinishAnswer", RuleVariableTypes.WindowProperty, winProps.QV3_Hardware_MultiPointHandleFinishAnswer, _
RuleSections.Options, "Hardware", "Multi-Point Handle Finish")) = "Polished Chrome") Then
            s = "PC"
            rc = rc + s
            AddHistoryLogEntryStandardValueRule(84650, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "PC")
        End If
        ' A (Hook Handle)
        oRule.SetMainProperties(84652, 0, 0, 260, 0, 0) ' oRule.SetMainProperties(elevType, side, masterSide, gridLine, locationID, testindex)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_MultiPointHandleFinishAnswer", RuleVariableTypes.WindowProperty, winProps.QV3_Hardware_MultiPointHandleFinishAnswer, _
RuleSections.Options, "Hardware", "Multi-Point Handle Finish")) = "Satin Chrome") Then
            s = "SC"
            rc = rc + s
            AddHistoryLogEntryStandardValueRule(84652, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "SC")
        End If
        ' A (Hook Handle)
        oRule.SetMainProperties(84653, 0, 0, 260, 0, 0) ' oRule.SetMainProperties(elevType, side, masterSide, gridLine, locationID, testindex)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_MultiPointHandleFinishAnswer", RuleVariableTypes.WindowProperty, winProps.QV3_Hardware_MultiPointHandleFinishAnswer, _
RuleSections.Options, "Hardware", "Multi-Point Handle Finish")) = "Satin Nickel") Then
            s = "SN"
            rc = rc + s
            AddHistoryLogEntryStandardValueRule(84653, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "SN")
        End If
        ' A (Hook Handle)
        oRule.SetMainProperties(84654, 0, 0, 260, 0, 0) ' oRule.SetMainProperties(elevType, side, masterSide, gridLine, locationID, testindex)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_MultiPointHandleFinishAnswer", RuleVariableTypes.WindowProperty, winProps.QV3_Hardware_MultiPointHandleFinishAnswer, _
RuleSections.Options, "Hardware", "Multi-Point Handle Finish")) = "Polished Brass") Then
            s = "BR"
            rc = rc + s
            AddHistoryLogEntryStandardValueRule(84654, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "BR")
        End If
        ' A (Hook Handle)
        oRule.SetMainProperties(84655, 0, 0, 260, 0, 0) ' oRule.SetMainProperties(elevType, side, masterSide, gridLine, locationID, testindex)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_MultiPointHandleFinishAnswer", RuleVariableTypes.WindowProperty, winProps.QV3_Hardware_MultiPointHandleFinishAnswer, _
RuleSections.Options, "Hardware", "Multi-Point Handle Finish")) = "Antique Brass") Then
            s = "AB"
            rc = rc + s
            AddHistoryLogEntryStandardValueRule(84655, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "AB")
        End If
        ' A (Hook Handle)
        oRule.SetMainProperties(84656, 0, 0, 260, 0, 0) ' oRule.SetMainProperties(elevType, side, masterSide, gridLine, locationID, testindex)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_MultiPointHandleFinishAnswer", RuleVariableTypes.WindowProperty, winProps.QV3_Hardware_MultiPointHandleFinishAnswer, _
RuleSections.Options, "Hardware", "Multi-Point Handle Finish")) = "Pewter") Then
            s = "PW"
            rc = rc + s
            AddHistoryLogEntryStandardValueRule(84656, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "PW")
        End If
        ' A (Hook Handle)
        oRule.SetMainProperties(84657, 0, 0, 260, 0, 0) ' oRule.SetMainProperties(elevType, side, masterSide, gridLine, locationID, testindex)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_MultiPointHandleFinishAnswer", RuleVariableTypes.WindowProperty, winProps.QV3_Hardware_MultiPointHandleFinishAnswer, _
RuleSections.Options, "Hardware", "Multi-Point Handle Finish")) = "Dark Bronze") Then
            s = "DB"
            rc = rc + s
            AddHistoryLogEntryStandardValueRule(84657, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "DB")
        End If
        ' A (Hook Handle)
        oRule.SetMainProperties(84658, 0, 0, 260, 0, 0) ' oRule.SetMainProperties(elevType, side, masterSide, gridLine, locationID, testindex)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_MultiPointHandleFinishAnswer", RuleVariableTypes.WindowProperty, winProps.QV3_Hardware_MultiPointHandleFinishAnswer, _
RuleSections.Options, "Hardware", "Multi-Point Handle Finish")) = "Black") Then
            s = "BK"
            rc = rc + s
            AddHistoryLogEntryStandardValueRule(84658, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "BK")
        End If
        ' A (Hook Handle)
        oRule.SetMainProperties(84659, 0, 0, 260, 0, 0) ' oRule.SetMainProperties(elevType, side, masterSide, gridLine, locationID, testindex)
        ' ORB is the only three-letter finish code here, so part IDs from this case do not have a
        ' fixed length.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_MultiPointHandleFinishAnswer", RuleVariableTypes.WindowProperty, winProps.QV3_Hardware_MultiPointHandleFinishAnswer, _
RuleSections.Options, "Hardware", "Multi-Point Handle Finish")) = "Oil Rubbed Bronze") Then
            s = "ORB"
            rc = rc + s
            AddHistoryLogEntryStandardValueRule(84659, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "ORB")
        End If
        ' Never empty, because the prefix and the separator are both unconditional.
        Return rc
    End Function
    ''' <summary>
    ''' Case 261 always returns "MP_ScrewsPTO"; the rule object is prepared, but no condition reads
    ''' it, so the window's answers do not affect the result.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case261(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        
        Dim rc As String = String.Empty
        Dim window As AWindow = SourceWindow
        Dim wrapping As MIREVELWrapping = Nothing
        Dim GrilleApp As AGrilleApp = Nothing
        wrapping = window.ParentWrapping
        GrilleApp = window.Grilleapp
        Dim oRule As BOMRule = New BOMRule()
        oRule.Window = window
        oRule.Wrapping = wrapping
        oRule.GrilleApp = GrilleApp
        Dim s As String = String.Empty
        If (True) Then
            s = "MP_ScrewsPTO"
            rc = s
            ' Replace overwrites the empty rc, and this single log entry is the whole history for
            ' this case.
            AddHistoryLogEntryStandardValueRule(49420, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "MP_ScrewsPTO")
        End If
        ' A (PTO Part - MP_Screws)
        Return rc
    End Function
    ''' <summary>
    ''' Case 262 always returns "MP_CentralKeeperPTO"; like case 261 it has no conditions, so the
    ''' window's answers do not change the result.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case262(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        
        Dim rc As String = String.Empty
        Dim window As AWindow = SourceWindow
        Dim wrapping As MIREVELWrapping = Nothing
        Dim GrilleApp As AGrilleApp = Nothing
        wrapping = window.ParentWrapping
        GrilleApp = window.Grilleapp
        Dim oRule As BOMRule = New BOMRule()
        oRule.Window = window
        oRule.Wrapping = wrapping
        oRule.GrilleApp = GrilleApp
        Dim s As String = String.Empty
        If (True) Then
            s = "MP_CentralKeeperPTO"
            rc = s
            AddHistoryLogEntryStandardValueRule(49418, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "MP_CentralKeeperPTO")
        End If
        ' A (PTO Part - MP_CentralKeeper)
        Return rc
    End Function
    ''' <summary>
    ''' Builds the multi-point keeper part ID as "HMPKEEPER-" followed by a finish code; Dark Bronze
    ''' gives "HMPKEEPER-DB". Unlike case 260, there is no handle-type segment and no second
    ''' separator.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case263(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        
        Dim rc As String = String.Empty
        Dim window As AWindow = SourceWindow
        Dim wrapping As MIREVELWrapping = Nothing
        Dim GrilleApp As AGrilleApp = Nothing
        wrapping = window.ParentWrapping
        GrilleApp = window.Grilleapp
        Dim oRule As BOMRule = New BOMRule()
        oRule.Window = window
        oRule.Wrapping = wrapping
        oRule.GrilleApp = GrilleApp
        Dim s As String = String.Empty
        ' This case reads the finish answer from a QV2 field of its own window-info type, while
        ' case 260 reads a QV3 field of a different type for the same question.
        Dim winProps As WindowInfo_WNPC263 = New WindowInfo_WNPC263(window)
        If (True) Then
            s = "HMPKEEPER-"
            rc = s
            ' The prefix ends with its own dash, so the finish code is appended directly after it.
            AddHistoryLogEntryStandardValueRule(84631, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "HMPKEEPER-")
        End If
        ' A (Hook Multi-Point Keeper)
        oRule.SetMainProperties(84632, 0, 0, 263, 0, 0) ' oRule.SetMainProperties(elevType, side, masterSide, gridLine, locationID, testindex)
        ' If no listed finish matches, the part ID stays "HMPKEEPER-" with the trailing dash.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_MultiPointHandleFinishAnswer", RuleVariableTypes.WindowProperty, winProps.QV2_Hardware_MultiPointHandleFinishAnswer, _
RuleSections.Options, "Hardware", "Multi-Point Handle Finish")) = "Polished Chrome") Then
            s = "PC"
            rc = rc + s
            AddHistoryLogEntryStandardValueRule(84632, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "PC")
        End If
        ' A (Hook Multi-Point Keeper)
        oRule.SetMainProperties(84633, 0, 0, 263, 0, 0) ' oRule.SetMainProperties(elevType, side, masterSide, gridLine, locationID, testindex)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_MultiPointHandleFinishAnswer", RuleVariableTypes.WindowProperty, winProps.QV2_Hardware_MultiPointHandleFinishAnswer, _
RuleSections.Options, "Hardware", "Multi-Point Handle Finish")) = "Satin Chrome") Then
            s = "SC"
            rc = rc + s
            AddHistoryLogEntryStandardValueRule(84633, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "SC")
        End If
        ' A (Hook Multi-Point Keeper)
        oRule.SetMainProperties(84634, 0, 0, 263, 0, 0) ' oRule.SetMainProperties(elevType, side, masterSide, gridLine, locationID, testindex)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_MultiPointHandleFinishAnswer", RuleVariableTypes.WindowProperty, winProps.QV2_Hardware_MultiPointHandleFinishAnswer, _
RuleSections.Options, "Hardware", "Multi-Point Handle Finish")) = "Satin Nickel") Then
            s = "SN"
            rc = rc + s
            AddHistoryLogEntryStandardValueRule(84634, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "SN")
        End If
        ' A (Hook Multi-Point Keeper)
        oRule.SetMainProperties(84635, 0, 0, 263, 0, 0) ' oRule.SetMainProperties(elevType, side, masterSide, gridLine, locationID, testindex)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_MultiPointHandleFinishAnswer", RuleVariableTypes.WindowProperty, winProps.QV2_Hardware_MultiPointHandleFinishAnswer, _
RuleSections.Options, "Hardware", "Multi-Point Handle Finish")) = "Polished Brass") Then
            s = "BR"
            rc = rc + s
            AddHistoryLogEntryStandardValueRule(84635, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "BR")
        End If
        ' A (Hook Multi-Point Keeper)
        oRule.SetMainProperties(84636, 0, 0, 263, 0, 0) ' oRule.SetMainProperties(elevType, side, masterSide, gridLine, locationID, testindex)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_MultiPointHandleFinishAnswer", RuleVariableTypes.WindowProperty, winProps.QV2_Hardware_MultiPointHandleFinishAnswer, _
RuleSections.Options, "Hardware", "Multi-Point Handle Finish")) = "Antique Brass") Then
            s = "AB"
            rc = rc + s
            AddHistoryLogEntryStandardValueRule(84636, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "AB")
        End If
        ' A (Hook Multi-Point Keeper)
        oRule.SetMainProperties(84637, 0, 0, 263, 0, 0) ' oRule.SetMainProperties(elevType, side, masterSide, gridLine, locationID, testindex)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_MultiPointHandleFinishAnswer", RuleVariableTypes.WindowProperty, winProps.QV2_Hardware_MultiPointHandleFinishAnswer, _
RuleSections.Options, "Hardware", "Multi-Point Handle Finish")) = "Pewter") Then
            s = "PW"
            rc = rc + s
            AddHistoryLogEntryStandardValueRule(84637, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "PW")
        End If
        ' A (Hook Multi-Point Keeper)
        oRule.SetMainProperties(84638, 0, 0, 263, 0, 0) ' oRule.SetMainProperties(elevType, side, masterSide, gridLine, locationID, testindex)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_MultiPointHandleFinishAnswer", RuleVariableTypes.WindowProperty, winProps.QV2_Hardware_MultiPointHandleFinishAnswer, _
RuleSections.Options, "Hardware", "Multi-Point Handle Finish")) = "Black") Then
            s = "BK"
            rc = rc + s
            AddHistoryLogEntryStandardValueRule(84638, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "BK")
        End If
        ' A (Hook Multi-Point Keeper)
        oRule.SetMainProperties(84640, 0, 0, 263, 0, 0) ' oRule.SetMainProperties(elevType, side, masterSide, gridLine, locationID, testindex)
        ' Each step logs under the same rule ID it passes to SetMainProperties; here that is
        ' 84640, and the Oil Rubbed Bronze step below uses 84639.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_MultiPointHandleFinishAnswer", RuleVariableTypes.WindowProperty, winProps.QV2_Hardware_MultiPointHandleFinishAnswer, _
RuleSections.Options, "Hardware", "Multi-Point Handle Finish")) = "Dark Bronze") Then
            s = "DB"
            rc = rc + s
            AddHistoryLogEntryStandardValueRule(84640, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "DB")
        End If
        ' A (Hook Multi-Point Keeper)
        oRule.SetMainProperties(84639, 0, 0, 263, 0, 0) ' oRule.SetMainProperties(elevType, side, masterSide, gridLine, locationID, testindex)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_MultiPointHandleFinishAnswer", RuleVariableTypes.WindowProperty, winProps.QV2_Hardware_MultiPointHandleFinishAnswer, _
RuleSections.Options, "Hardware", "Multi-Point Handle Finish")) = "Oil Rubbed Bronze") Then
            s = "ORB"
            rc = rc + s
            AddHistoryLogEntryStandardValueRule(84639, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "ORB")
        End If
        ' Returns the prefix plus the finish code, if one matched.
        Return rc
    End Function
    ''' <summary>
    ''' Picks the multi-point mechanism part: "HMP-MECHANISM-79" by default, replaced by
    ''' "HMP-MECHANISM-95" only when the frame height value equals 98.625.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case264(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        
        Dim rc As String = String.Empty
        Dim window As AWindow = SourceWindow
        Dim wrapping As MIREVELWrapping = Nothing
        Dim GrilleApp As AGrilleApp = Nothing
        wrapping = window.ParentWrapping
        GrilleApp = window.Grilleapp
        Dim oRule As BOMRule = New BOMRule()
        oRule.Window = window
        oRule.Wrapping = wrapping
        oRule.GrilleApp = GrilleApp
        Dim s As String = String.Empty
        Dim winProps As WindowInfo_WNPC264 = New WindowInfo_WNPC264(window)
        If (True) Then
            s = "HMP-MECHANISM-79"
            rc = s
            AddHistoryLogEntryStandardValueRule(84608, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "HMP-MECHANISM-79")
        End If
        ' A (Hook Multi-Point Mechanism)
        If (winProps.DV1_FrameHeightValue = 98.625F) Then
            ' The height test is an exact equality. 98.625 (98 + 5/8) has an exact binary form, so
            ' the literal carries no rounding; any other height, such as 98.6 or 98.63, keeps the
            ' -79 part. Replace discards the default, so the two part names are never combined.
            s = "HMP-MECHANISM-95"
            rc = s
            AddHistoryLogEntryStandardValueRule(84609, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "HMP-MECHANISM-95")
        End If
        ' A (Hook Multi-Point Mechanism)
        Return rc
    End Function
    ''' <summary>
    ''' Case 249 evaluates a custom condition and the PVC multipurpose moulding answer, then runs up
    ''' to two helper chains, each taking the current rc and returning a new one.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case249(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        
        ' Passed by value into the helpers and replaced with what they return.
        Dim rc As String = String.Empty
        Dim window As AWindow = SourceWindow
        Dim wrapping As MIREVELWrapping = Nothing
        Dim GrilleApp As AGrilleApp = Nothing
        wrapping = window.ParentWrapping
        GrilleApp = window.Grilleapp
        Dim oRule As BOMRule = New BOMRule()
        oRule.Window = window
        oRule.Wrapping = wrapping
        oRule.GrilleApp = GrilleApp
        ' Besides the answers, this wrapper carries a cached custom-condition result and a not-set
        ' flag, which both guards below read and write.
        Dim winProps As WindowInfo_WNPC249 = New WindowInfo_WNPC249(window)
        ' Added by Lookup Routine on 4/5/2012 7:00:11 PM 
        Dim oAttributes As BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' Sets the rule context for the moulding answer read in the combined condition below; the
        ' helpers set their own IDs before their own tests.
        oRule.SetMainProperties(84758, 0, 0, 0, 0, 0) ' oRule.SetMainProperties(elevType, side, masterSide, gridLine, locationID, testindex)
        ' Lazy evaluation: CustomCondition is called only while the flag shows no cached result,
        ' and the result is stored on winProps for later reads.
        If (winProps.CFNotSet_A13I510Cclp) Then
            ' The condition gets the lookup attributes built from the source window and assembly
            ' ID, wrapped in a CustomBOMValueConditionParam.
            winProps.CF_A13I510Cclp = CustomCondition("A13I510Cclp", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A13I510Cclp = False
        End If
        ' OrElse short-circuits, so when the custom condition is true the moulding answer is not
        ' read here at all. When it is false, the branch runs only for "Aluminum Capping Clip".
        If (winProps.CF_A13I510Cclp OrElse _
CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.WindowProperty, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, _
RuleSections.Options, "Frame", "PVC Multipurpose moulding")) = "Aluminum Capping Clip") Then
            ' The helper's return value replaces rc.
            rc = GetWindowPartIDValue_Case249_R84758(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        ' Same guard as above; that block already cleared the flag, so the cached value is reused
        ' here instead of calling CustomCondition again.
        If (winProps.CFNotSet_A13I510Cclp) Then
            winProps.CF_A13I510Cclp = CustomCondition("A13I510Cclp", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A13I510Cclp = False
        End If
        ' Runs whenever the custom condition is false, so at least one branch always runs. With a
        ' false condition and the answer "Aluminum Capping Clip", both helpers run, and the first
        ' one's result feeds the second. With a true condition, only the first branch runs.
        If (Not winProps.CF_A13I510Cclp) Then
            ' Receives rc as the first branch left it, or the empty string if that branch was
            ' skipped.
            rc = GetWindowPartIDValue_Case249_R66280(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        ' Holds the output of whichever helpers ran, the later one taking precedence wherever it
        ' replaces rather than appends.
        Return rc
    End Function
    ''' <summary>
    ''' Splits on the moulding answer: any value other than "Aluminum Capping Clip" goes to the
    ''' R84759 chain, and that value goes to R84763. Entered through a true custom condition, either
    ''' side can run; entered through the answer alone, only the R84763 side can run.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case249_R84758(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPC249, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        
        ' Resets the rule context to this step's ID before the answer is read again.
        oRule.SetMainProperties(84759, 0, 0, 0, 0, 0) ' oRule.SetMainProperties(elevType, side, masterSide, gridLine, locationID, testindex)
        ' The answer is read again rather than passed down, so it is evaluated with this step's
        ' rule ID in effect.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.WindowProperty, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, _
RuleSections.Options, "Frame", "PVC Multipurpose moulding")) <> "Aluminum Capping Clip") Then
            rc = GetWindowPartIDValue_Case249_R84759(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        ' A (Archway)
        oRule.SetMainProperties(84763, 0, 0, 0, 0, 0) ' oRule.SetMainProperties(elevType, side, masterSide, gridLine, locationID, testindex)
        ' The exact opposite of the test above, so as long as the answer reads the same both
        ' times, exactly one of the two calls runs.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.WindowProperty, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, _
RuleSections.Options, "Frame", "PVC Multipurpose moulding")) = "Aluminum Capping Clip") Then
            rc = GetWindowPartIDValue_Case249_R84763(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        ' A (Window Trim Accessory)
        Return rc
    End Function
    ''' <summary>
    ''' Builds the archway part ID as "HA___" + the code looked up in table 382 for the frame
    ''' options color answer + "VCLP"; the first Replace discards any rc passed in.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case249_R84759(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPC249, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        
        Dim sColorFinishAnswer As String
        Dim s As String = String.Empty
        ' Reset before use, so the lookup key is defined even before the answer is read.
        sColorFinishAnswer = ""
        If (True) Then
            s = "HA___"
            ' Replace discards whatever rc arrived with, including output of earlier steps in the
            ' calling chain.
            rc = s
            AddHistoryLogEntryStandardValueRule(84761, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Replace, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "HA___")
            ' Added by Lookup Routine on 4/5/2012 6:14:15 PM 
            oRule.SetMainProperties(84760, 0, 0, 249, 0, 0)
            ' Records the lookup identifiers and display name on the rule; the same display name
            ' is written to the history entry after the lookup.
            oRule.SetLookupProperties(335, 382, "Frame PVC Color Code (EntranceDoor)")
            ' The color answer comes from the color/finish selection section, while the moulding
            ' answer comes from the options section.
            sColorFinishAnswer = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.WindowProperty, winProps.QV4_ColorFinish_FrameOptionsColorAnswer, _
RuleSections.ColorFinishSelection, "Color / Finish", "Frame Options Color"))
            ' A (Lookup Table)
            s = Me.DataAccess.LookupAttribute(sColorFinishAnswer, String.Empty, String.Empty, "382")
            ' The looked-up value is appended as returned. If it is empty, the result is
            ' "HA___VCLP"; with a value X, the result is "HA___XVCLP".
            rc = rc + s
            ' Lookup steps use a separate log method that records the table's display name instead
            ' of the appended fragment.
            AddHistoryLogEntryLookupTableRule(84760, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "Frame PVC Color Code (EntranceDoor)")
            s = "VCLP"
            ' The suffix must follow the looked-up code, so it is added only after the lookup, and
            ' it is logged under its own rule ID.
            rc = rc + s
            AddHistoryLogEntryStandardValueRule(84757, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.PartID, "VCLP")
        End If
        ' A (Archway)
        Return rc
    End Function
#End Region

End Class
