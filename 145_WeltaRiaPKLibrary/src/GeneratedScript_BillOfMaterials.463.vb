' Builds part-number strings for assembly code 286 by running a fixed sequence of rules. Each rule
' either resets or appends a fragment to the running string rc, then writes a history entry with
' its rule number and the action taken. R73598 and R73600 each start with a prefix chosen by
' AssemblyID (130, 131 or 132), append a base-color code from lookup table 450 and add
' option-dependent letters. For series 21 and 22 they also branch into a two-helper chain that may
' add -H3. Answers are read through CSRuleVariableValue after oRule is pointed at the current rule
' with SetMainProperties, and because rc is passed by value every method returns the updated
' string for the caller to assign back.
Imports WeltaRia.DataAccessInterface
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
#Region "   Auto Generated BOM Methods"
#Region "      Part Number Methods By Assembly Code"
#Region "         Part Number Methods for Assembly Code 286 (WNPC286)"
    ''' <summary>
    ''' Composes the part number for assemblies 130, 131 and 132. For any other AssemblyID neither
    ''' prefix rule fires, so the incoming rc is kept and only the lookup fragment is appended.
    ''' Trace for 130 with lock Mortise One Point, the custom condition True, panel Left Operating
    ''' Panel (Exterior View 3LITE) and series 21: SV__, the color code, no P, then 1, PSS, MO and
    ''' -H3, giving SV__&lt;color&gt;1PSSMO-H3.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R73598(ByVal AssemblyID As Integer, _
                                                         ByVal PartID As Integer, _
                                                         ByVal rc As String, _
                                                         ByVal oRule As BOMRule, _
                                                         ByVal winProps As WindowInfo_WNPC286, _
                                                         ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' Holds the outcome of the multi-part tests for rules 86989 through 86992. It is
        ' reassigned, not accumulated, at the start of each rule.
        Dim iReturn As Boolean
        ' partNumberValue holds only the current rule's fragment, while rc accumulates the whole
        ' part number.
        Dim partNumberValue As String = String.Empty
        Dim tempString As String
        Dim lookupValue As String

        tempString = ""

        ' The prefix rules use SetPartNumber and assign rc outright, discarding what the caller
        ' passed in. Assembly 130 and the 131/132 pair are disjoint, so at most one prefix fires.
        If (AssemblyID = 130) Then
            partNumberValue = "SV__"
            ' rc is updated before the history call, so each entry records the string as it stands
            ' after that rule.
            rc = partNumberValue
            ' add history record
            AddHistoryLogEntryStandardValueRule(73555, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetPartNumber, BomHistoryTargets.Part, "SV__")
        End If

        If (AssemblyID = 131 OrElse AssemblyID = 132) Then
            partNumberValue = "RV__"
            rc = partNumberValue
            ' add history record
            AddHistoryLogEntryStandardValueRule(73559, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetPartNumber, BomHistoryTargets.Part, "RV__")
        End If

        '++ LOOKUP TABLE
        oRule.SetMainProperties(73561, 0, 0, 286, 0, 0)

        ' The condition is constant, so the lookup block runs for every assembly.
        ' SetLookupProperties tags oRule with the table details before the answer is read.
        If True Then
            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")

            ' The base-color answer from winProps is read through the rule engine and used as the
            ' key for DataAccess.LookupAttribute against table 450. Whatever comes back is
            ' appended; a Nothing or empty result adds no characters.
            lookupValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Attribute, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.Product_Configuration, "Base Color", "Base Color"))
            partNumberValue = DataAccess.LookupAttribute(lookupValue, String.Empty, String.Empty, "450")
            rc = rc & partNumberValue

            ' add history record
            AddHistoryLogEntryLookupTableRule(73561, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendPartNumber, BomHistoryTargets.Part, "Slider PVC Base Color Code")
        End If

        ' 131 and 132 get #MSR right after the color code. For 130 the next fragment comes from
        ' the P rule below.
        If (AssemblyID = 131 OrElse AssemblyID = 132) Then
            partNumberValue = "#MSR"
            rc = rc & partNumberValue
            ' add history record
            AddHistoryLogEntryStandardValueRule(73688, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendPartNumber, BomHistoryTargets.Part, "#MSR")
        End If

        ' The P rule is an OR of three tests evaluated in order. Each test is tried only when the
        ' previous one left iReturn False.
        oRule.SetMainProperties(86989, 0, 0, 286, 0, 0)

        ' First test: assembly 130 with a lock type other than both mortise options, and the
        ' custom condition True. The lock answer is read once per comparison.
        iReturn = (AssemblyID = 130 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Attribute, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Product_Options, "Hardware", "Lock Type")) <> "Mortise One Point" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Attribute, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Product_Options, "Hardware", "Lock Type")) <> "Mortise Two Point")
        If (iReturn) Then
            ' The custom condition is evaluated only while CFNotSet_AcI631Cmo is True. Its result
            ' is then cached in winProps, so later rules in this call, and later calls with the
            ' same winProps, reuse it instead of calling CustomCondition again.
            If (winProps.CFNotSet_AcI631Cmo) Then
                winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            iReturn = winProps.CF_AcI631Cmo
        End If
        ' Second test: assembly 130 with the custom condition False. Together with the first test,
        ' this means 130 with a non-mortise lock always gets P, whichever way the condition falls.
        If (Not iReturn) Then
            iReturn = (AssemblyID = 130)
            If (iReturn) Then
                If (winProps.CFNotSet_AcI631Cmo) Then
                    winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI631Cmo = False
                End If
                iReturn = Not winProps.CF_AcI631Cmo
            End If
        End If
        ' Third test: assembly 130 with the Right Operating Panel (Exterior View 3LITE) answer.
        ' This is the only way a mortise lock with the condition True still gets P.
        If (Not iReturn) Then
            iReturn = (AssemblyID = 130 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Attribute, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Product_Options, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View 3LITE)")
        End If

        ' Example: 130 with Mortise Two Point and the condition False fails test one and passes
        ' test two, so P is appended.
        If (iReturn) Then
            partNumberValue = "P"
            rc = rc & partNumberValue
            ' add history record
            AddHistoryLogEntryStandardValueRule(86989, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendPartNumber, BomHistoryTargets.Part, "P")
        End If

        oRule.SetMainProperties(86991, 0, 0, 286, 0, 0)

        ' Rule 86991 appends 1 for assembly 130 when the panel is not the Right 3LITE answer, the
        ' lock is Mortise One Point and the cached condition is True. The condition is computed
        ' here if no earlier rule needed it.
        iReturn = (AssemblyID = 130 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Attribute, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Product_Options, "Unit Type", "Operating Panel (Exterior View)")) <> "Right Operating Panel (Exterior View 3LITE)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Attribute, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Product_Options, "Hardware", "Lock Type")) = "Mortise One Point")
        If (iReturn) Then
            If (winProps.CFNotSet_AcI631Cmo) Then
                winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            iReturn = winProps.CF_AcI631Cmo
        End If

        If (iReturn) Then
            partNumberValue = "1"
            rc = rc & partNumberValue
            ' add history record
            AddHistoryLogEntryStandardValueRule(86991, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendPartNumber, BomHistoryTargets.Part, "1")
        End If

        oRule.SetMainProperties(86992, 0, 0, 286, 0, 0)

        ' This rule has the same shape as the one above, for Mortise Two Point. The lock answer
        ' cannot equal both values, so at most one of 1 and 2 is appended.
        iReturn = (AssemblyID = 130 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Attribute, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Product_Options, "Unit Type", "Operating Panel (Exterior View)")) <> "Right Operating Panel (Exterior View 3LITE)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Attribute, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Product_Options, "Hardware", "Lock Type")) = "Mortise Two Point")
        If (iReturn) Then
            If (winProps.CFNotSet_AcI631Cmo) Then
                winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            iReturn = winProps.CF_AcI631Cmo
        End If

        If (iReturn) Then
            partNumberValue = "2"
            rc = rc & partNumberValue
            ' add history record
            AddHistoryLogEntryStandardValueRule(86992, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendPartNumber, BomHistoryTargets.Part, "2")
        End If

        ' PSS follows the lock digit for 130 unconditionally, so the order of these blocks fixes
        ' the character order of the result. Standard-value rules that test only AssemblyID do not
        ' call SetMainProperties, so oRule keeps the previous rule's properties.
        If (AssemblyID = 130) Then
            partNumberValue = "PSS"
            rc = rc & partNumberValue
            ' add history record
            AddHistoryLogEntryStandardValueRule(73570, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendPartNumber, BomHistoryTargets.Part, "PSS")
        End If

        oRule.SetMainProperties(73574, 0, 0, 286, 0, 0)

        ' MO is added for 130 when the panel answer is either Left Operating Panel (Exterior View
        ' 3LITE) or Left & Right Operating Panels. The AssemblyID test is repeated in each OR
        ' branch.
        If ((AssemblyID = 130 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Attribute, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Product_Options, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View 3LITE)") OrElse _
            (AssemblyID = 130 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Attribute, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Product_Options, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels")) Then
            partNumberValue = "MO"
            rc = rc & partNumberValue
            ' add history record
            AddHistoryLogEntryStandardValueRule(73574, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendPartNumber, BomHistoryTargets.Part, "MO")
        End If

        ' Series 21 and 22 go through the R89839 chain, which can insert -H3 between MO and FX.
        ' The returned string replaces rc.
        If (winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22) Then
            rc = GetWindowPartIDValue_Case286_R89839(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        oRule.SetMainProperties(73575, 0, 0, 286, 0, 0)

        ' FX is appended only for the Right 3LITE panel answer, so it never appears together with
        ' MO for the same assembly.
        If (AssemblyID = 130 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Attribute, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Product_Options, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View 3LITE)") Then
            partNumberValue = "FX"
            rc = rc & partNumberValue
            ' add history record
            AddHistoryLogEntryStandardValueRule(73575, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendPartNumber, BomHistoryTargets.Part, "FX")
        End If

        ' The side suffixes are split across four blocks in this order, so 132 ends with F-L and
        ' 131 with M-R. Example: 131 yields RV__, the color code, #MSR, then M-R.
        If (AssemblyID = 132) Then
            partNumberValue = "F-"
            rc = rc & partNumberValue
            ' add history record
            AddHistoryLogEntryStandardValueRule(62370, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendPartNumber, BomHistoryTargets.Part, "F-")
        End If

        If (AssemblyID = 131) Then
            partNumberValue = "M-"
            rc = rc & partNumberValue
            ' add history record
            AddHistoryLogEntryStandardValueRule(86766, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendPartNumber, BomHistoryTargets.Part, "M-")
        End If

        If (AssemblyID = 132) Then
            partNumberValue = "L"
            rc = rc & partNumberValue
            ' add history record
            AddHistoryLogEntryStandardValueRule(73583, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendPartNumber, BomHistoryTargets.Part, "L")
        End If

        If (AssemblyID = 131) Then
            partNumberValue = "R"
            rc = rc & partNumberValue
            ' add history record
            AddHistoryLogEntryStandardValueRule(73711, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendPartNumber, BomHistoryTargets.Part, "R")
        End If

        ' rc is returned even when nothing after the lookup fired.
        Return rc
    End Function

    ''' <summary>
    ''' Gate for the series 21/22 branch of R73598. It passes rc on to R89846 only when the lock
    ''' type is one of the two mortise options; otherwise it returns rc unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R89839(ByVal AssemblyID As Integer, _
                                                         ByVal PartID As Integer, _
                                                         ByVal rc As String, _
                                                         ByVal oRule As BOMRule, _
                                                         ByVal winProps As WindowInfo_WNPC286, _
                                                         ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' This gate rule passes 0 where the other rules here pass 286 as the fourth argument, and
        ' the lock answer below is read under these properties.
        oRule.SetMainProperties(89846, 0, 0, 0, 0, 0)

        If (CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Attribute, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Product_Options, "Hardware", "Lock Type")) = "Mortise One Point" OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Attribute, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Product_Options, "Hardware", "Lock Type")) = "Mortise Two Point") Then
            rc = GetWindowPartIDValue_Case286_R89846(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Appends -H3 for assembly 130 with a left or left-and-right panel answer. It is reached only
    ''' from R89839, so the series and mortise-lock conditions already hold.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R89846(ByVal AssemblyID As Integer, _
                                                         ByVal PartID As Integer, _
                                                         ByVal rc As String, _
                                                         ByVal oRule As BOMRule, _
                                                         ByVal winProps As WindowInfo_WNPC286, _
                                                         ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim partNumberValue As String = String.Empty

        ' Rule 89838 replaces the gate rule's properties on oRule before the panel answer is read.
        oRule.SetMainProperties(89838, 0, 0, 286, 0, 0)

        If ((AssemblyID = 130 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Attribute, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Product_Options, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View 3LITE)") OrElse _
            (AssemblyID = 130 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Attribute, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Product_Options, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels")) Then
            partNumberValue = "-H3"
            rc = rc & partNumberValue
            ' add history record
            AddHistoryLogEntryStandardValueRule(89838, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendPartNumber, BomHistoryTargets.Part, "-H3")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Counterpart of R73598 with the assembly roles swapped: 132 takes SV__ and the lock-driven
    ''' letters, while 130 and 131 take RV__. It evaluates no custom condition, and oAttributes is
    ''' only forwarded to the series helper. Example: 130 gives RV__, the color code, P and PSF; 131
    ''' gives RV__, the color code, #MSR and F-L.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R73600(ByVal AssemblyID As Integer, _
                                                         ByVal PartID As Integer, _
                                                         ByVal rc As String, _
                                                         ByVal oRule As BOMRule, _
                                                         ByVal winProps As WindowInfo_WNPC286, _
                                                         ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim iReturn As Boolean
        Dim partNumberValue As String = String.Empty
        Dim tempString As String
        Dim lookupValue As String

        tempString = ""

        ' Prefix rules overwrite rc through SetPartNumber. Assembly 132 and the 130/131 pair are
        ' disjoint, and any other AssemblyID keeps the incoming rc.
        If (AssemblyID = 132) Then
            partNumberValue = "SV__"
            rc = partNumberValue
            ' add history record
            AddHistoryLogEntryStandardValueRule(73599, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetPartNumber, BomHistoryTargets.Part, "SV__")
        End If

        If (AssemblyID = 131 OrElse AssemblyID = 130) Then
            partNumberValue = "RV__"
            rc = partNumberValue
            ' add history record
            AddHistoryLogEntryStandardValueRule(73601, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetPartNumber, BomHistoryTargets.Part, "RV__")
        End If


        '++ 8/25/15: LOOKUP TABLE
        oRule.SetMainProperties(73602, 0, 0, 286, 0, 0)

        ' This block runs for every assembly. It performs the same lookup as R73598 but is logged
        ' under rule 73602.
        If True Then
            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")

            lookupValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Attribute, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.Product_Configuration, "Base Color", "Base Color"))
            partNumberValue = DataAccess.LookupAttribute(lookupValue, String.Empty, String.Empty, "450")
            rc = rc & partNumberValue

            ' add history record
            AddHistoryLogEntryLookupTableRule(73602, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendPartNumber, BomHistoryTargets.Part, "Slider PVC Base Color Code")
        End If

        ' Unlike R73598, only 131 gets #MSR here.
        If (AssemblyID = 131) Then
            partNumberValue = "#MSR"
            rc = rc & partNumberValue
            ' add history record
            AddHistoryLogEntryStandardValueRule(64569, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendPartNumber, BomHistoryTargets.Part, "#MSR")
        End If

        oRule.SetMainProperties(86376, 0, 0, 286, 0, 0)

        ' P goes to 130 always, and to 132 only when the lock type is neither mortise option. 131
        ' never gets P.
        iReturn = (AssemblyID = 130)
        If (Not iReturn) Then
            iReturn = (AssemblyID = 132 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Attribute, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Product_Options, "Hardware", "Lock Type")) <> "Mortise One Point" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Attribute, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Product_Options, "Hardware", "Lock Type")) <> "Mortise Two Point")
        End If

        If (iReturn) Then
            partNumberValue = "P"
            rc = rc & partNumberValue
            ' add history record
            AddHistoryLogEntryStandardValueRule(86376, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendPartNumber, BomHistoryTargets.Part, "P")
        End If

        oRule.SetMainProperties(86378, 0, 0, 286, 0, 0)

        ' 132 with Mortise One Point appends 1, and the next rule appends 2 for Mortise Two Point.
        ' A non-mortise 132 took P above, so exactly one of P, 1 or 2 is added for 132.
        If ((AssemblyID = 132 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Attribute, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Product_Options, "Hardware", "Lock Type")) = ("Mortise One Point"))) Then
            partNumberValue = "1"
            rc = rc & partNumberValue
            ' add history record
            AddHistoryLogEntryStandardValueRule(86378, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendPartNumber, BomHistoryTargets.Part, "1")
        End If

        oRule.SetMainProperties(86379, 0, 0, 286, 0, 0)

        If ((AssemblyID = 132 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Attribute, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Product_Options, "Hardware", "Lock Type")) = ("Mortise Two Point"))) Then
            partNumberValue = "2"
            rc = rc & partNumberValue
            ' add history record
            AddHistoryLogEntryStandardValueRule(86379, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendPartNumber, BomHistoryTargets.Part, "2")
        End If

        ' PSS for 132 and PSF for 130 occupy the same position in the string.
        If (AssemblyID = 132) Then
            partNumberValue = "PSS"
            rc = rc & partNumberValue
            ' add history record
            AddHistoryLogEntryStandardValueRule(73698, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendPartNumber, BomHistoryTargets.Part, "PSS")
        End If

        If (AssemblyID = 130) Then
            partNumberValue = "PSF"
            rc = rc & partNumberValue
            '++ add history record
            AddHistoryLogEntryStandardValueRule(73572, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendPartNumber, BomHistoryTargets.Part, "PSF")
        End If

        ' MO for 132 is unconditional here, unlike R73598, where it depends on the panel answer.
        If (AssemblyID = 132) Then
            partNumberValue = "MO"
            rc = rc & partNumberValue
            ' add history record
            AddHistoryLogEntryStandardValueRule(73701, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendPartNumber, BomHistoryTargets.Part, "MO")
        End If

        '++ SeriesID 21 / 22 Case Statement
        If (winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22) Then
            ' Example: 132 with Mortise Two Point and series 22 yields SV__, the color code, 2,
            ' PSS, MO and then -H3 from the helper chain.
            rc = GetWindowPartIDValue_Case286_R89841(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        ' 131 receives both side fragments in one block, so its string ends with F-L.
        If (AssemblyID = 131) Then
            partNumberValue = "F-"
            rc = rc & partNumberValue
            ' add history record
            AddHistoryLogEntryStandardValueRule(73702, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendPartNumber, BomHistoryTargets.Part, "F-")

            partNumberValue = "L"
            rc = rc & partNumberValue
            ' add history record
            AddHistoryLogEntryStandardValueRule(73706, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendPartNumber, BomHistoryTargets.Part, "L")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Gate for the series branch of R73600. It forwards to R89847 only for the two mortise lock
    ''' types and otherwise returns rc unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R89841(ByVal AssemblyID As Integer, _
                                                         ByVal PartID As Integer, _
                                                         ByVal rc As String, _
                                                         ByVal oRule As BOMRule, _
                                                         ByVal winProps As WindowInfo_WNPC286, _
                                                         ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' As in R89839, this gate rule passes 0 as the fourth argument.
        oRule.SetMainProperties(89847, 0, 0, 0, 0, 0)

        If (CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Attribute, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Product_Options, "Hardware", "Lock Type")) = ("Mortise One Point") OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Attribute, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Product_Options, "Hardware", "Lock Type")) = ("Mortise Two Point")) Then
            rc = GetWindowPartIDValue_Case286_R89847(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Appends -H3 for assembly 132 only. It tests no answers and does not call SetMainProperties,
    ''' so oRule still carries the properties of rule 89847 set by its caller.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R89847(ByVal AssemblyID As Integer, _
                                                         ByVal PartID As Integer, _
                                                         ByVal rc As String, _
                                                         ByVal oRule As BOMRule, _
                                                         ByVal winProps As WindowInfo_WNPC286, _
                                                         ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim partNumberValue As String = String.Empty

        If (AssemblyID = 132) Then
            partNumberValue = "-H3"
            rc = rc & partNumberValue
            ' add history record
            AddHistoryLogEntryStandardValueRule(89840, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendPartNumber, BomHistoryTargets.Part, "-H3")
        End If

        Return rc
    End Function
#End Region
#End Region
#End Region
End Class
