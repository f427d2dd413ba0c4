' Computes instruction values for window parts by taking the incoming value rc, sometimes
' replacing it with an instruction value read from the current assembly, and then adding or
' subtracting fixed fractional amounts when part, series, product type, assembly and answer tests
' pass. Every method shares one signature and returns rc, so the caller gets its own text back
' when no rule fires. Numeric work round-trips through FormatAsSingle and SingleToString, and each
' rule that fires writes a history entry carrying its rule number, action and operand. Custom
' conditions are evaluated lazily and cached in paired CF_ and CFNotSet_ fields on winProps, so
' repeated checks reuse the first result. Before a rule reads answers through CSRuleVariableValue,
' oRule.SetMainProperties is called with that rule's number.
Option Explicit On
Option Strict On

Imports System
Imports WeltaRia.BusinessObjects
Imports WeltaRia.Enums
Imports ZALDETIA.Utilities.TypeProvider
''' <summary>
''' The GeneratedScript_BillOfMaterials class contains all
''' of the neccessary information in order to create the Bill Of Materials.
''' </summary>
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
#Region "Window Part Instruction Values for case 15"

    ''' <summary>
    ''' Applies two rules in order to the incoming rc. Rule 66895 adds 0.125 for parts 287 and 421
    ''' with no further test. Rule 80216 then subtracts 0.75 only for part 421 on INVS products in
    ''' series 5 or 21 that have a negative DV10_CallWidthValue, a center-panel left or right answer
    ''' and a true AcI631Cmo custom condition. Both rules can fire for part 421: rc "36" becomes
    ''' 36.125 and then 35.375. For any other part rc is returned unchanged.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case15_R74074(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV15, ByVal winProps As WindowInfo_WNPIV15, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' sOperator holds the operand as text so it is parsed by the same FormatAsSingle path as
        ' rc, with sig_ifvalue receiving the number.
        Dim sOperator As String = String.Empty
        Dim sig_instructionvalue, sig_ifvalue As Single
        sig_instructionvalue = 0
        sig_ifvalue = 0
        ' Rule 66895 runs without SetMainProperties because it reads no rule variables, only
        ' PartID.
        If (PartID = 287 OrElse PartID = 421) Then
            'Here we will add 1/8 to the istruction value
            sOperator = "0.125"
            ' FormatAsSingle reports whether rc parsed and writes the number into
            ' sig_instructionvalue; "36" parses, so 36 + 0.125 = 36.125 is written back into rc as
            ' text.
            If Me.FormatAsSingle(rc, sig_instructionvalue) Then
                If Me.FormatAsSingle(sOperator, sig_ifvalue) Then
                    sig_instructionvalue = sig_instructionvalue + sig_ifvalue
                    rc = Me.SingleToString(sig_instructionvalue)
                Else
                    ' If the operand itself does not parse, rc is replaced by the operand text
                    ' rather than left at its old value.
                    rc = sOperator
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "66895", "add to")
            End If
            ' The entry is written whenever the part test passed, whether rc was adjusted,
            ' replaced by the operand or replaced by the error text, so the history records the
            ' final rc.
            AddHistoryLogEntryStandardValueRule(66895, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AddTo, BomHistoryTargets.InstructionValue, "0.125")
        End If

        ' Registers rule 80216 on oRule before CSRuleVariableValue reads the unit-type answer
        ' through it.
        oRule.SetMainProperties(80216, 0, 0, 0, 15, 0)
        Dim bCondition As Boolean
        ' The four clauses differ only in series (5 or 21) and in the left or right answer.
        ' AndAlso stops at the first false test, so the answer lookup only runs for part 421 INVS
        ' units with a negative call width.
        bCondition = (PartID = 421 AndAlso winProps.iPType = ProductTypes.INVS AndAlso winProps.iSeriesID = 5 AndAlso winProps.DV10_CallWidthValue < 0 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.MSAccess, (winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer), RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left")
        If bCondition Then
            ' The custom condition is computed only when the cheaper tests pass and only while the
            ' NotSet flag is still True. Clearing the flag makes later checks reuse CF_AcI631Cmo
            ' instead of calling CustomCondition again.
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            bCondition = winProps.CF_AcI631Cmo
        End If
        ' Each Not bCondition block tries the next clause only if every earlier one failed, so the
        ' chain acts as an OR. A clause that passed its property tests but had a false custom
        ' condition still lets the next clause run.
        If Not bCondition Then
            bCondition = (PartID = 421 AndAlso winProps.iPType = ProductTypes.INVS AndAlso winProps.iSeriesID = 5 AndAlso winProps.DV10_CallWidthValue < 0 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.MSAccess, (winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer), RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right")
            If bCondition Then
                If winProps.CFNotSet_AcI631Cmo Then
                    winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI631Cmo = False
                End If
                bCondition = winProps.CF_AcI631Cmo
            End If
        End If
        If Not bCondition Then
            bCondition = (PartID = 421 AndAlso winProps.iPType = ProductTypes.INVS AndAlso winProps.iSeriesID = 21 AndAlso winProps.DV10_CallWidthValue < 0 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.MSAccess, (winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer), RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left")
            If bCondition Then
                If winProps.CFNotSet_AcI631Cmo Then
                    winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI631Cmo = False
                End If
                bCondition = winProps.CF_AcI631Cmo
            End If
        End If
        If Not bCondition Then
            bCondition = (PartID = 421 AndAlso winProps.iPType = ProductTypes.INVS AndAlso winProps.iSeriesID = 21 AndAlso winProps.DV10_CallWidthValue < 0 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.MSAccess, (winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer), RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right")
            If bCondition Then
                If winProps.CFNotSet_AcI631Cmo Then
                    winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI631Cmo = False
                End If
                bCondition = winProps.CF_AcI631Cmo
            End If
        End If
        ' Subtracts 0.75 from the value already adjusted by rule 66895. For part 421 with rc "36"
        ' that rule gave 36.125, so the result here is 35.375.
        If bCondition Then
            'Here we will subtract 3/4 from the istruction value
            sOperator = "0.75"
            If Me.FormatAsSingle(rc, sig_instructionvalue) Then
                If Me.FormatAsSingle(sOperator, sig_ifvalue) Then
                    sig_instructionvalue = sig_instructionvalue - sig_ifvalue
                    rc = Me.SingleToString(sig_instructionvalue)
                Else
                    rc = sOperator
                End If
            ElseIf rc.Length = 0 Then
                ' Same error path as above, filled with rule number 80216 and "subtract from".
                rc = String.Format(m_sError, "80216", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(80216, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SubtractFrom, BomHistoryTargets.InstructionValue, "0.75")
        End If
        Return rc

    End Function


    ''' <summary>
    ''' Applies three independent add-0.75 rules to rc for parts 287 and 421, each tested and logged
    ''' separately, so up to 2.25 can be added. Rule 69852 covers series 4, 5, 22 and 21. Rule 74310
    ''' covers series 5 and 21 on non-Procom32 products. Rule 72466 covers assembly 132 when the
    ''' operating-panel answer is neither center-panel value. Example: part 287 in assembly 132,
    ''' series 5, a non-Procom32 product, both custom conditions true and another panel answer turns
    ''' "30" into 30.75, then 31.5, then 32.25.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case15_R69853(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV15, ByVal winProps As WindowInfo_WNPIV15, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sOperator As String = String.Empty
        Dim sig_instructionvalue, sig_ifvalue As Single
        sig_instructionvalue = 0
        sig_ifvalue = 0
        Dim bCondition As Boolean
        ' The series 4 and 22 clauses need only AcI631Cmo, while the series 5 and 21 clauses need
        ' AcI1038CRen and then AcI631Cmo.
        bCondition = (PartID = 287 AndAlso winProps.iSeriesID = 4)
        If bCondition Then
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            bCondition = winProps.CF_AcI631Cmo
        End If
        If Not bCondition Then
            bCondition = (PartID = 421 AndAlso winProps.iSeriesID = 4)
            If bCondition Then
                If winProps.CFNotSet_AcI631Cmo Then
                    winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI631Cmo = False
                End If
                bCondition = winProps.CF_AcI631Cmo
            End If
        End If
        ' For series 5, AcI1038CRen is checked first. If it is False the second If is skipped, so
        ' AcI631Cmo is neither computed nor consulted, and bCondition stays False for the next
        ' clause.
        If Not bCondition Then
            bCondition = (PartID = 287 AndAlso winProps.iSeriesID = 5)
            If bCondition Then
                If winProps.CFNotSet_AcI1038CRen Then
                    winProps.CF_AcI1038CRen = CustomCondition("AcI1038CRen", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bCondition = winProps.CF_AcI1038CRen
            End If
            ' Reaching here with bCondition True means AcI1038CRen held; the result is then
            ' replaced by AcI631Cmo, so both conditions must be true.
            If bCondition Then
                If winProps.CFNotSet_AcI631Cmo Then
                    winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI631Cmo = False
                End If
                bCondition = winProps.CF_AcI631Cmo
            End If
        End If
        If Not bCondition Then
            bCondition = (PartID = 421 AndAlso winProps.iSeriesID = 5)
            If bCondition Then
                If winProps.CFNotSet_AcI1038CRen Then
                    winProps.CF_AcI1038CRen = CustomCondition("AcI1038CRen", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bCondition = winProps.CF_AcI1038CRen
            End If
            If bCondition Then
                If winProps.CFNotSet_AcI631Cmo Then
                    winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI631Cmo = False
                End If
                bCondition = winProps.CF_AcI631Cmo
            End If
        End If
        If Not bCondition Then
            ' The series 22 clauses follow the series 4 pattern and need only AcI631Cmo.
            bCondition = (PartID = 287 AndAlso winProps.iSeriesID = 22)
            If bCondition Then
                If winProps.CFNotSet_AcI631Cmo Then
                    winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI631Cmo = False
                End If
                bCondition = winProps.CF_AcI631Cmo
            End If
        End If
        If Not bCondition Then
            bCondition = (PartID = 421 AndAlso winProps.iSeriesID = 22)
            If bCondition Then
                If winProps.CFNotSet_AcI631Cmo Then
                    winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI631Cmo = False
                End If
                bCondition = winProps.CF_AcI631Cmo
            End If
        End If
        If Not bCondition Then
            bCondition = (PartID = 287 AndAlso winProps.iSeriesID = 21)
            If bCondition Then
                If winProps.CFNotSet_AcI1038CRen Then
                    winProps.CF_AcI1038CRen = CustomCondition("AcI1038CRen", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bCondition = winProps.CF_AcI1038CRen
            End If
            If bCondition Then
                If winProps.CFNotSet_AcI631Cmo Then
                    winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI631Cmo = False
                End If
                bCondition = winProps.CF_AcI631Cmo
            End If
        End If
        If Not bCondition Then
            bCondition = (PartID = 421 AndAlso winProps.iSeriesID = 21)
            If bCondition Then
                If winProps.CFNotSet_AcI1038CRen Then
                    winProps.CF_AcI1038CRen = CustomCondition("AcI1038CRen", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bCondition = winProps.CF_AcI1038CRen
            End If
            If bCondition Then
                If winProps.CFNotSet_AcI631Cmo Then
                    winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI631Cmo = False
                End If
                bCondition = winProps.CF_AcI631Cmo
            End If
        End If
        ' Rule 69852 adds 0.75 once. A part that passes any of the eight clauses gets this single
        ' addition, not one addition per clause.
        If bCondition Then
            'Here we will add 3/4 to the istruction value
            sOperator = "0.75"
            If Me.FormatAsSingle(rc, sig_instructionvalue) Then
                If Me.FormatAsSingle(sOperator, sig_ifvalue) Then
                    sig_instructionvalue = sig_instructionvalue + sig_ifvalue
                    rc = Me.SingleToString(sig_instructionvalue)
                Else
                    rc = sOperator
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "69852", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(69852, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AddTo, BomHistoryTargets.InstructionValue, "0.75")
        End If

        ' bCondition is reassigned outright here, so the outcome of rule 69852 has no influence on
        ' rule 74310, and a unit in series 5 or 21 can receive both additions.
        bCondition = (PartID = 287 AndAlso winProps.iPType <> ProductTypes.Procom32 AndAlso winProps.iSeriesID = 5)
        If bCondition Then
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            bCondition = winProps.CF_AcI631Cmo
        End If
        If Not bCondition Then
            bCondition = (PartID = 421 AndAlso winProps.iPType <> ProductTypes.Procom32 AndAlso winProps.iSeriesID = 5)
            If bCondition Then
                If winProps.CFNotSet_AcI631Cmo Then
                    winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI631Cmo = False
                End If
                bCondition = winProps.CF_AcI631Cmo
            End If
        End If
        If Not bCondition Then
            bCondition = (PartID = 287 AndAlso winProps.iPType <> ProductTypes.Procom32 AndAlso winProps.iSeriesID = 21)
            If bCondition Then
                If winProps.CFNotSet_AcI631Cmo Then
                    winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI631Cmo = False
                End If
                bCondition = winProps.CF_AcI631Cmo
            End If
        End If
        If Not bCondition Then
            bCondition = (PartID = 421 AndAlso winProps.iPType <> ProductTypes.Procom32 AndAlso winProps.iSeriesID = 21)
            If bCondition Then
                If winProps.CFNotSet_AcI631Cmo Then
                    winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI631Cmo = False
                End If
                bCondition = winProps.CF_AcI631Cmo
            End If
        End If
        ' Adds another 0.75 on top of any earlier addition; from 30.75 this gives 31.5.
        If bCondition Then
            'Here we will add 3/4 to the istruction value
            sOperator = "0.75"
            If Me.FormatAsSingle(rc, sig_instructionvalue) Then
                If Me.FormatAsSingle(sOperator, sig_ifvalue) Then
                    sig_instructionvalue = sig_instructionvalue + sig_ifvalue
                    rc = Me.SingleToString(sig_instructionvalue)
                Else
                    rc = sOperator
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "74310", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(74310, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AddTo, BomHistoryTargets.InstructionValue, "0.75")
        End If

        ' Rule 72466 is registered on oRule before the answer is read. The earlier rules in this
        ' method set no main properties because they only test winProps fields.
        oRule.SetMainProperties(72466, 0, 0, 0, 15, 0)
        ' Both halves require assembly 132 and test the same answer twice to exclude the two
        ' center-panel values, so any other answer passes. No custom condition is involved in this
        ' rule.
        If (AssemblyID = 132 AndAlso PartID = 287 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.MSAccess, (winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer), RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Left" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.MSAccess, (winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer), RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Right") OrElse (AssemblyID = 132 AndAlso PartID = 421 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.MSAccess, (winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer), RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Left" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.MSAccess, (winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer), RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Right") Then
            'Here we will add 3/4 to the istruction value
            sOperator = "0.75"
            If Me.FormatAsSingle(rc, sig_instructionvalue) Then
                If Me.FormatAsSingle(sOperator, sig_ifvalue) Then
                    sig_instructionvalue = sig_instructionvalue + sig_ifvalue
                    rc = Me.SingleToString(sig_instructionvalue)
                Else
                    rc = sOperator
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "72466", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(72466, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AddTo, BomHistoryTargets.InstructionValue, "0.75")
        End If

        ' Returns rc after all three rules; if none fired, it is the caller's value unchanged.
        Return rc

    End Function


    ''' <summary>
    ''' Replaces rc with the "Slider Sash Height" instruction value of the current assembly,
    ''' discarding the incoming value, and logs rule 66900 as a SetTo.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case15_R66901(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV15, ByVal winProps As WindowInfo_WNPIV15, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sAssemblyIV As String = String.Empty
        If (True) Then
            sAssemblyIV = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Sash Height")
            rc = sAssemblyIV
            Me.AddHistoryLogEntryVirtualFunctionRule(66900, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetTo, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Sash Height")
        End If
        ' The block always runs, and no parsing or error substitution is applied, so the looked-up
        ' value is returned exactly as received.
        Return rc
    End Function


    ''' <summary>
    ''' Performs the same lookup of the current assembly's "Slider Sash Height" as the rule above,
    ''' but logs it under rule number 66909.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case15_R66910(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV15, ByVal winProps As WindowInfo_WNPIV15, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sAssemblyIV As String = String.Empty
        If (True) Then
            sAssemblyIV = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Sash Height")
            rc = sAssemblyIV
            Me.AddHistoryLogEntryVirtualFunctionRule(66909, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetTo, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Sash Height")
        End If
        Return rc
    End Function


    ''' <summary>
    ''' Sets rc to the current assembly's "Slider Sash Width", then subtracts a part-dependent
    ''' amount: 3.625 for every part except 316, and 3.375 for part 316. The two tests are
    ''' complementary, so exactly one subtraction happens. A width of 40 becomes 36.375, or 36.625
    ''' for part 316.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case15_R72097(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV15, ByVal winProps As WindowInfo_WNPIV15, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sOperator As String = String.Empty
        Dim sig_instructionvalue, sig_ifvalue As Single
        sig_instructionvalue = 0
        sig_ifvalue = 0
        Dim sAssemblyIV As String = String.Empty
        If (True) Then
            sAssemblyIV = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Sash Width")
            rc = sAssemblyIV
            Me.AddHistoryLogEntryVirtualFunctionRule(72096, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetTo, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Sash Width")
        End If

        ' Works on the looked-up width, not on the caller's rc, which was overwritten above.
        If (PartID <> 316) Then
            'Here we will subtract 3-5/8 from the istruction value
            sOperator = "3.625"
            If Me.FormatAsSingle(rc, sig_instructionvalue) Then
                If Me.FormatAsSingle(sOperator, sig_ifvalue) Then
                    sig_instructionvalue = sig_instructionvalue - sig_ifvalue
                    rc = Me.SingleToString(sig_instructionvalue)
                Else
                    rc = sOperator
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "72098", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(72098, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SubtractFrom, BomHistoryTargets.InstructionValue, "3.625")
        End If

        ' Because part 316 skipped the previous block, rc here is still the raw width.
        If (PartID = 316) Then
            'Here we will subtract 3-3/8 from the istruction value
            sOperator = "3.375"
            If Me.FormatAsSingle(rc, sig_instructionvalue) Then
                If Me.FormatAsSingle(sOperator, sig_ifvalue) Then
                    sig_instructionvalue = sig_instructionvalue - sig_ifvalue
                    rc = Me.SingleToString(sig_instructionvalue)
                Else
                    rc = sOperator
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "72099", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(72099, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SubtractFrom, BomHistoryTargets.InstructionValue, "3.375")
        End If

        Return rc

    End Function
    ''' <summary>
    ''' Sets rc to the current assembly's "Slider Sash Width" and always subtracts 3.9375. It logs
    ''' rule 68599 for the lookup and rule 69860 for the subtraction; a width of 40 gives 36.0625.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case15_R68600(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV15, ByVal winProps As WindowInfo_WNPIV15, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sOperator As String = String.Empty
        Dim sig_instructionvalue, sig_ifvalue As Single
        sig_instructionvalue = 0
        sig_ifvalue = 0
        Dim sAssemblyIV As String = String.Empty
        If (True) Then
            sAssemblyIV = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Sash Width")
            rc = sAssemblyIV
            Me.AddHistoryLogEntryVirtualFunctionRule(68599, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetTo, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Sash Width")

            'Here we will subtract 3-15/16 from the istruction value
            sOperator = "3.9375"
            ' 3.9375 is exactly representable as a Single, so 40 - 3.9375 yields exactly 36.0625.
            If Me.FormatAsSingle(rc, sig_instructionvalue) Then
                If Me.FormatAsSingle(sOperator, sig_ifvalue) Then
                    sig_instructionvalue = sig_instructionvalue - sig_ifvalue
                    rc = Me.SingleToString(sig_instructionvalue)
                Else
                    rc = sOperator
                End If
            ElseIf rc.Length = 0 Then
                ' An empty width leads to the error text for rule 69860, and the history entry
                ' below still records it.
                rc = String.Format(m_sError, "69860", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(69860, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SubtractFrom, BomHistoryTargets.InstructionValue, "3.9375")
        End If

        Return rc
    End Function


    ''' <summary>
    ''' Sets rc to the current assembly's "Slider Sash Height" and always subtracts 0.03125. It logs
    ''' rule 68597 for the lookup and rule 69861 for the subtraction; a height of 30 gives 29.96875.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case15_R68598(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV15, ByVal winProps As WindowInfo_WNPIV15, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sOperator As String = String.Empty
        Dim sig_instructionvalue, sig_ifvalue As Single
        sig_instructionvalue = 0
        sig_ifvalue = 0
        Dim sAssemblyIV As String = String.Empty
        If (True) Then

            sAssemblyIV = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Sash Height")
            rc = sAssemblyIV
            Me.AddHistoryLogEntryVirtualFunctionRule(68597, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetTo, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Sash Height")

            'Here we will subtract 1/32 from the istruction value
            sOperator = "0.03125"
            ' The subtraction sees the looked-up height, so the caller's rc has no effect on the
            ' result.
            If Me.FormatAsSingle(rc, sig_instructionvalue) Then
                If Me.FormatAsSingle(sOperator, sig_ifvalue) Then
                    sig_instructionvalue = sig_instructionvalue - sig_ifvalue
                    rc = Me.SingleToString(sig_instructionvalue)
                Else
                    rc = sOperator
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "69861", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(69861, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SubtractFrom, BomHistoryTargets.InstructionValue, "0.03125")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Replaces rc with the current assembly's "Screen Width" instruction value and logs rule 66929
    ''' as a SetTo. No arithmetic is applied, so the value is returned exactly as looked up.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case15_R66931(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV15, ByVal winProps As WindowInfo_WNPIV15, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sAssemblyIV As String = String.Empty
        If (True) Then
            sAssemblyIV = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Screen Width")
            rc = sAssemblyIV
            Me.AddHistoryLogEntryVirtualFunctionRule(66929, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetTo, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", "Current Assembly", "Screen Width")
        End If
        Return rc
    End Function

#End Region


End Class
