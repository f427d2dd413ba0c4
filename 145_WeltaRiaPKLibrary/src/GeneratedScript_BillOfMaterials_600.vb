' Builds part ID strings for several window cases of the bill of materials by joining fixed code
' fragments and, for cases 462 and 463, a value from lookup table 450. The case 462, 463, 466 and
' 474 functions prepare a BOMRule from the window, its parent wrapping and its grille app. Cases
' 462, 463 and 474 then build the code themselves, while case 466 passes the running result rc
' through a chain of rule functions that each return it. A step logged as InsertStandardValue
' replaces rc, and a step logged as SetObservedProp appends to it, so the order of the calls
' decides the final string. The shared oRule is re-stamped by SetMainProperties before each answer
' is read, and the rule number logged for a branch usually matches the one just set.
#If Not PocketKnife Then
#If Not PK10 Then
Imports ZALDETIA.Data
Imports ZALDETIA.DataServices
#End If
Imports System
Imports System.Data.SqlClient
Imports System.Math
Imports ZALDETIA.ErrorReporting
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "    Windows    "


    ''' <summary>
    ''' Both checks read the same lock type answer, so at most one branch can match. Either match
    ''' replaces rc with the same code. When the answer is neither "Mortise One Point" nor "Mortise
    ''' Two Point", rc comes back exactly as it was passed in.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case472_R89891(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC472, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim bv As String = String.Empty
        Dim fv As String = String.Empty
        ' The rule number and case 472 are stamped on the shared oRule before the answer is read,
        ' and the same number goes to the history log if this branch fires.
        oRule.SetMainProperties(89887, 0, 0, 472, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Text, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.UnitType, "Hardware", "Lock Type")) = "Mortise One Point" Then
            bv = "AV__RFPMU1PT-H3"
            rc = bv
            AddHistoryLogEntryStandardValueRule(89887, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.InsertStandardValue, BomHistoryTargets.PartId, "AV__RFPMU1PT-H3")
        End If
        oRule.SetMainProperties(89889, 0, 0, 472, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Text, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.UnitType, "Hardware", "Lock Type")) = "Mortise Two Point" Then
            bv = "AV__RFPMU1PT-H3"
            rc = bv
            AddHistoryLogEntryStandardValueRule(89889, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.InsertStandardValue, BomHistoryTargets.PartId, "AV__RFPMU1PT-H3")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Chooses between two replacement codes based on a custom condition that is cached on
    ''' winProps. When the condition is false the result is "SV__RFMRS", and when it is true it is
    ''' "RV__RFPMU". The two tests are exact negations, so exactly one branch runs and the incoming
    ''' rc is always overwritten.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case472_R69012(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC472, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim bv As String = String.Empty
        Dim fv As String = String.Empty
        ' The condition is evaluated lazily, only while the NotSet flag is still true. Clearing
        ' the flag afterwards means later rule functions sharing this winProps reuse the stored
        ' result instead of calling CustomCondition again.
        If winProps.CFNotSet_StockPartSartsWith285R Then
            winProps.CF_StockPartSartsWith285R = CustomCondition("StockPartSartsWith285|R", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_StockPartSartsWith285R = False
        End If
        If Not winProps.CF_StockPartSartsWith285R Then
            bv = "SV__RFMRS"
            rc = bv
            AddHistoryLogEntryStandardValueRule(69010, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.InsertStandardValue, BomHistoryTargets.PartId, "SV__RFMRS")
        End If
        ' The flag was already cleared above, so CustomCondition is not called a second time and
        ' the branch below tests the same cached value.
        If winProps.CFNotSet_StockPartSartsWith285R Then
            winProps.CF_StockPartSartsWith285R = CustomCondition("StockPartSartsWith285|R", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_StockPartSartsWith285R = False
        End If
        If winProps.CF_StockPartSartsWith285R Then
            bv = "RV__RFPMU"
            rc = bv
            AddHistoryLogEntryStandardValueRule(69020, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.InsertStandardValue, BomHistoryTargets.PartId, "RV__RFPMU")
        End If
        Return rc
    End Function


    ''' <summary>
    ''' Returns "A---WFSDS-STEEL" for every window and logs rule 90223 once. No window property or
    ''' answer affects the result.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case474(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim wnd As AWindow = SourceWindow
        Dim wrpg As MIREVELWrapping = Nothing
        Dim ga As AGrilleApp = Nothing
        wrpg = wnd.ParentWrapping
        ga = wnd.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = wnd
        oRule.Wrapping = wrpg
        oRule.GrilleApp = ga
        Dim bv As String = String.Empty
        If True Then
            bv = "A---WFSDS-STEEL"
            rc = bv
            AddHistoryLogEntryStandardValueRule(90223, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.InsertStandardValue, BomHistoryTargets.PartId, "A---WFSDS-STEEL")
        End If
        Return rc
    End Function


    ''' <summary>
    ''' Produces "DH__" + base color code + "RVFP--L" and logs each of the three steps. For example,
    ''' if the lookup returned "X", rc would go "DH__", then "DH__X", then "DH__XRVFP--L". Each log
    ''' call receives the partial string built so far.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case462(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim wnd As AWindow = SourceWindow
        Dim wrpg As MIREVELWrapping = Nothing
        Dim ga As AGrilleApp = Nothing
        wrpg = wnd.ParentWrapping
        ga = wnd.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = wnd
        oRule.Wrapping = wrpg
        oRule.GrilleApp = ga
        Dim bv As String = String.Empty
        Dim fv As String = ""
        Dim winProps As New WindowInfo_WNPC462(wnd)
        If True Then
            bv = "DH__"
            rc = bv
            ' The first step assigns rather than appends, so this is where rc starts for the case.
            AddHistoryLogEntryStandardValueRule(68701, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.InsertStandardValue, BomHistoryTargets.PartId, "DH__")
            oRule.SetMainProperties(68702, 0, 0, 462, 0, 0)
            ' The table id 450 set here matches the literal "450" passed to LookupAttribute below,
            ' so both must change together.
            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
            fv = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Text, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.BaseColor, "Base Color", "Base Color"))
            ' The base color answer read through the rule variable becomes the lookup key, with
            ' the other two keys left empty. The returned value is appended as is, and a Nothing
            ' result adds no text under VB string concatenation.
            bv = Me.DataAccess.LookupAttribute(fv, String.Empty, String.Empty, "450")
            rc &= bv
            AddHistoryLogEntryLookupTableRule(68702, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetObservedProp, BomHistoryTargets.PartId, "Slider PVC Base Color Code")
            ' The suffix is appended after the lookup value, so the color code always sits between
            ' "DH__" and "RVFP--L".
            bv = "RVFP--L"
            rc &= bv
            AddHistoryLogEntryStandardValueRule(68703, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetObservedProp, BomHistoryTargets.PartId, "RVFP--L")
        End If
        Return rc
    End Function


    ''' <summary>
    ''' Mirrors case 462 with its own rule numbers (68704 to 68706), case number 463 and the suffix
    ''' "RVFP--R" instead of "RVFP--L". Any change to the lookup step likely has to be made in both
    ''' functions.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case463(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim wnd As AWindow = SourceWindow
        Dim wrpg As MIREVELWrapping = Nothing
        Dim ga As AGrilleApp = Nothing
        wrpg = wnd.ParentWrapping
        ga = wnd.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = wnd
        oRule.Wrapping = wrpg
        oRule.GrilleApp = ga
        Dim bv As String = String.Empty
        Dim fv As String = ""
        Dim winProps As New WindowInfo_WNPC463(wnd)
        If True Then
            bv = "DH__"
            rc = bv
            AddHistoryLogEntryStandardValueRule(68704, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.InsertStandardValue, BomHistoryTargets.PartId, "DH__")
            oRule.SetMainProperties(68705, 0, 0, 463, 0, 0)
            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
            fv = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Text, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.BaseColor, "Base Color", "Base Color"))
            bv = Me.DataAccess.LookupAttribute(fv, String.Empty, String.Empty, "450")
            rc &= bv
            AddHistoryLogEntryLookupTableRule(68705, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetObservedProp, BomHistoryTargets.PartId, "Slider PVC Base Color Code")
            bv = "RVFP--R"
            rc &= bv
            AddHistoryLogEntryStandardValueRule(68706, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetObservedProp, BomHistoryTargets.PartId, "RVFP--R")
        End If
        Return rc
    End Function


    ''' <summary>
    ''' Dispatches on the series ID to one of two rule chains. The two series lists do not overlap,
    ''' so at most one chain runs. A series in neither list returns the empty string set at the
    ''' start.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case466(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim rc As String = String.Empty
        Dim wnd As AWindow = SourceWindow
        Dim wrpg As MIREVELWrapping = Nothing
        Dim ga As AGrilleApp = Nothing
        wrpg = wnd.ParentWrapping
        ga = wnd.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = wnd
        oRule.Wrapping = wrpg
        oRule.GrilleApp = ga
        Dim winProps As New WindowInfo_WNPC466(wnd)
        ' oAttributes wraps the source window and assembly and is handed down the chain. Within
        ' the functions shown, it is not read further.
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        If (winProps.iSeriesID = 2) OrElse (winProps.iSeriesID = 19) OrElse (winProps.iSeriesID = 6) OrElse (winProps.iSeriesID = 24) OrElse (winProps.iSeriesID = 23) Then
            rc = GetWindowPartIDValue_Case466_R68862(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        If (winProps.iSeriesID = 4) OrElse (winProps.iSeriesID = 5) OrElse (winProps.iSeriesID = 21) OrElse (winProps.iSeriesID = 22) Then
            rc = GetWindowPartIDValue_Case466_R68952(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Restarts rc as "BV__", appends a color letter and "VW", then adds a suffix chosen by the
    ''' base product type. For example, series 2 with "White #141" and product type
    ''' SelectedPktAndWPC gives "BV__", then "BV__W", then "BV__WVW", then "BV__WVWPS". A color
    ''' other than the two listed adds no letter.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case466_R68862(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC466, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim bv As String = String.Empty
        Dim fv As String = String.Empty
        If True Then
            bv = "BV__"
            rc = bv
            AddHistoryLogEntryStandardValueRule(68861, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.InsertStandardValue, BomHistoryTargets.PartId, "BV__")
        End If
        oRule.SetMainProperties(68863, 0, 0, 466, 0, 0)
        ' Cream White and White are tested separately with their own rule numbers. The answer can
        ' equal at most one of them, so no more than one letter is appended.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Text, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.UnitType, "Base Color", "Base Color")) = "Cream White #137" Then
            bv = "C"
            rc &= bv
            AddHistoryLogEntryStandardValueRule(68863, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetObservedProp, BomHistoryTargets.PartId, "C")
        End If
        oRule.SetMainProperties(68864, 0, 0, 466, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Text, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.UnitType, "Base Color", "Base Color")) = "White #141" Then
            bv = "W"
            rc &= bv
            AddHistoryLogEntryStandardValueRule(68864, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetObservedProp, BomHistoryTargets.PartId, "W")
        End If
        If True Then
            bv = "VW"
            rc &= bv
            AddHistoryLogEntryStandardValueRule(68867, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetObservedProp, BomHistoryTargets.PartId, "VW")
        End If
        ' This test and the next are exact opposites, so exactly one of R72459 and R68868 runs for
        ' every window that reaches this point.
        If winProps.iBasePType = ProductTypes.SelectedPktAndWPC Then
            rc = GetWindowPartIDValue_Case466_R72459(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        If Not (winProps.iBasePType = ProductTypes.SelectedPktAndWPC) Then
            rc = GetWindowPartIDValue_Case466_R68868(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Appends "PS" unless the series is 19 or 24, in which case it appends "PH". The conditions
    ''' are complementary, so exactly one two-letter suffix is added.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case466_R72459(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC466, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim bv As String = String.Empty
        Dim fv As String = String.Empty
        If (winProps.iSeriesID <> 19) AndAlso (winProps.iSeriesID <> 24) Then
            bv = "PS"
            rc &= bv
            AddHistoryLogEntryStandardValueRule(89731, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetObservedProp, BomHistoryTargets.PartId, "PS")
        End If
        If (winProps.iSeriesID = 19) OrElse (winProps.iSeriesID = 24) Then
            bv = "PH"
            rc &= bv
            AddHistoryLogEntryStandardValueRule(72457, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetObservedProp, BomHistoryTargets.PartId, "PH")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Runs three independent checks in a fixed order, each preceded by its own SetMainProperties
    ''' call. The first two choose a panel suffix by assembly, and the third can hand off to R80437.
    ''' That hand-off can reset rc to "BV__…" through R80438, discarding suffixes appended here,
    ''' which is why it must stay last.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case466_R68868(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC466, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        oRule.SetMainProperties(68873, 0, 0, 0, 0, 0)
        ' Assemblies 130 and 173 qualify outright. Assembly 132 qualifies only for the two
        ' center-panel answers. For assembly 132, the answer can be read up to twice because of
        ' OrElse short-circuiting.
        If (AssemblyID = 130) OrElse (AssemblyID = 173) OrElse (AssemblyID = 132 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Text, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right") OrElse (AssemblyID = 132 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Text, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left") Then
            rc = GetWindowPartIDValue_Case466_R68873(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        oRule.SetMainProperties(68871, 0, 0, 0, 0, 0)
        ' For assembly 132 this condition is the exact complement of the previous one, so a 132
        ' window gets exactly one of the two suffixes. Assemblies other than 130, 131, 132, 172
        ' and 173 get neither.
        If (AssemblyID = 131) OrElse (AssemblyID = 172) OrElse (AssemblyID = 132 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Text, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Left" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Text, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Right") Then
            rc = GetWindowPartIDValue_Case466_R68871(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        ' The lock type check is independent of the assembly checks above, so it can run after
        ' either suffix has already been appended.
        oRule.SetMainProperties(80437, 0, 0, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Text, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.UnitType, "Hardware", "Lock Type")) = "Lift & Slide Handle" Then
            rc = GetWindowPartIDValue_Case466_R80437(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Same PS/PH choice as R72459 but logged under rule numbers 89739 and 68866. It is reached
    ''' through the assembly test in R68868 rather than through the product type.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case466_R68873(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC466, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim bv As String = String.Empty
        Dim fv As String = String.Empty
        If (winProps.iSeriesID <> 19) AndAlso (winProps.iSeriesID <> 24) Then
            bv = "PS"
            rc &= bv
            AddHistoryLogEntryStandardValueRule(89739, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetObservedProp, BomHistoryTargets.PartId, "PS")
        End If
        If (winProps.iSeriesID = 19) OrElse (winProps.iSeriesID = 24) Then
            bv = "PH"
            rc &= bv
            AddHistoryLogEntryStandardValueRule(68866, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetObservedProp, BomHistoryTargets.PartId, "PH")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Appends "MS" for most series and "MH" for series 19 and 24. The two tests are complementary,
    ''' so exactly one suffix is added.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case466_R68871(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC466, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim bv As String = String.Empty
        Dim fv As String = String.Empty
        If (winProps.iSeriesID <> 19) AndAlso (winProps.iSeriesID <> 24) Then
            bv = "MS"
            rc &= bv
            AddHistoryLogEntryStandardValueRule(89741, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetObservedProp, BomHistoryTargets.PartId, "MS")
        End If
        If (winProps.iSeriesID = 19) OrElse (winProps.iSeriesID = 24) Then
            bv = "MH"
            rc &= bv
            AddHistoryLogEntryStandardValueRule(68883, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetObservedProp, BomHistoryTargets.PartId, "MH")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Calls R80438 only for five listed combinations of assembly, product type and operating panel
    ''' answer. Assembly 173 needs only the LiftSlideDoorPlusFixedPK product type, with no answer
    ''' check. If nothing matches, rc keeps the suffix appended earlier in R68868.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case466_R80437(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC466, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        oRule.SetMainProperties(80438, 0, 0, 0, 0, 0)
        If (AssemblyID = 130 AndAlso winProps.iPType = ProductTypes.LiftSlideFixedBessPK AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Text, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)") OrElse (AssemblyID = 132 AndAlso winProps.iPType = ProductTypes.LiftSlideEgressFixedBessPK AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Text, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left") OrElse (AssemblyID = 130 AndAlso winProps.iPType = ProductTypes.LiftSlideEgressFixedBessPK AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Text, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels") OrElse (AssemblyID = 173 AndAlso winProps.iPType = ProductTypes.LiftSlideDoorPlusFixedPK) OrElse (AssemblyID = 130 AndAlso winProps.iPType = ProductTypes.LiftSlideEgressFixedBessPK AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Text, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View 3LITE)") Then
            rc = GetWindowPartIDValue_Case466_R80438(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Rebuilds rc from scratch: "BV__", an optional color letter, then "VLPS" for series 2 or 23
    ''' or "VLPH" for series 19 or 24. For example, series 24 with "Cream White #137" gives
    ''' "BV__CVLPH". Series 6, which also reaches this chain, receives no series suffix.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case466_R80438(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC466, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim bv As String = String.Empty
        Dim fv As String = String.Empty
        If True Then
            bv = "BV__"
            ' Assigning instead of appending drops everything built so far, including the "VW" and
            ' panel suffixes from the earlier steps.
            rc = bv
            AddHistoryLogEntryStandardValueRule(80436, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.InsertStandardValue, BomHistoryTargets.PartId, "BV__")
        End If
        oRule.SetMainProperties(80439, 0, 0, 466, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Text, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.UnitType, "Base Color", "Base Color")) = "Cream White #137" Then
            bv = "C"
            rc &= bv
            AddHistoryLogEntryStandardValueRule(80439, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetObservedProp, BomHistoryTargets.PartId, "C")
        End If
        oRule.SetMainProperties(80440, 0, 0, 466, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Text, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.UnitType, "Base Color", "Base Color")) = "White #141" Then
            bv = "W"
            rc &= bv
            AddHistoryLogEntryStandardValueRule(80440, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetObservedProp, BomHistoryTargets.PartId, "W")
        End If
        ' These two series tests are not complementary. A series outside 2, 19, 23 and 24 ends
        ' after the color letter.
        If (winProps.iSeriesID = 2) OrElse (winProps.iSeriesID = 23) Then
            bv = "VLPS"
            rc &= bv
            AddHistoryLogEntryStandardValueRule(88143, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetObservedProp, BomHistoryTargets.PartId, "VLPS")
        End If
        If (winProps.iSeriesID = 19) OrElse (winProps.iSeriesID = 24) Then
            bv = "VLPH"
            rc &= bv
            AddHistoryLogEntryStandardValueRule(88144, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetObservedProp, BomHistoryTargets.PartId, "VLPH")
        End If
        Return rc
    End Function

#End Region

End Class
#End If
