Imports System.Data.SqlClient
Imports WeltaRia
Imports ZALDETIA.DataLayer
Imports ZALDETIA.Services.Tracing
Imports ZALDETIA.Services
Imports ZALDETIA.BusinessLayer

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


#Region " GetWindowInstructionValue() Routines "

    ''' <summary>
    ''' Returns the current float answer to Discounting / Projects (%) as a string for the BOM
    ''' value. No condition is checked.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1098(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        '************************************************************************************
        '* Purpose:
        '*   This function replaces the VBScript code process as a Custom Table Variable Rule.
        '************************************************************************************

        '^^^CodePro.Ignore(CSharp.PreventSideEffects)

        Dim rc As String = String.Empty

        Dim oParentWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrille As AGrilleApp = Nothing
        Dim oWindow As AWindow = SourceWindow
        Dim oRule As NonCS_BillOfMaterials.BOMRule = Nothing


        ' SourceWindow is dereferenced here before anything else, so it must not be Nothing.
        oParentWrap = oWindow.ParentWrapping
        oGrille = oWindow.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oParentWrap
        oRule.GrilleApp = oGrille

        'Local Variables.
        Dim bRC As Boolean


        'Add Local Routine Specific Header Variables.

        Dim lookupTableResult As String = String.Empty
        Dim lookupAttributeResult As String = String.Empty


        Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


        '--------------------------------------------------------------------
        ' Instruction to be executed [01A]
        '--------------------------------------------------------------------
        bRC = True   'Need to default flag (local) to True for first instruction.
        ' bRC is always True at this point, so the read and its history entry run on every call.
        If bRC Then

            'Use this method if you just need the current answer without any properties.
            lookupTableResult = GetWindowQuestionCurrentFloatValue(oAttributes, "Discounting", "Projects (%)")

            'Assign value to local variable
            rc = lookupTableResult

            'Begin Validate Section Access Permission [01B]

            'The legacy VBS code did not have an equivalent.  This entry is not necessary but was added to
            '                   mimic the behavior of the code, which applies no logic other than presetting variables to 
            '                   default values.
            AddHistoryLogEntryVirtualFunctionRule(84499, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, _
                                                  BomHistoryTargets.CurrentValue, "Get Question Float Value (Window)", "Discounting", "Projects (%)")

        End If


        ' rc is whatever the question read returned; this routine adds no default.
        Return rc

    End Function


    ''' <summary>
    ''' Returns the current float answer to Discounting / Promotional Discount (%) as a string. No
    ''' condition is checked.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1096(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        '************************************************************************************
        '* Purpose:
        '*   This function replaces the VBScript code process as a Custom Table Variable Rule.
        '************************************************************************************

        '^^^CodePro.Ignore(CSharp.PreventSideEffects)

        Dim rc As String = String.Empty

        Dim oParentWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrille As AGrilleApp = Nothing
        Dim oWindow As AWindow = SourceWindow
        Dim oRule As NonCS_BillOfMaterials.BOMRule = Nothing


        oParentWrap = oWindow.ParentWrapping
        oGrille = oWindow.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oParentWrap
        oRule.GrilleApp = oGrille

        'Local Variables.
        Dim bRC As Boolean


        'Add Local Routine Specific Header Variables.

        Dim lookupTableResult As String = String.Empty
        Dim lookupAttributeResult As String = String.Empty


        Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


        '--------------------------------------------------------------------
        ' Instruction to be executed [01A]
        '--------------------------------------------------------------------
        bRC = True   'Need to default flag (local) to True for first instruction.
        ' The group and question names in the read and in the history entry must stay identical,
        ' or the log would name a question other than the one read.
        If bRC Then

            'Use this method if you just need the current answer without any properties.
            lookupTableResult = GetWindowQuestionCurrentFloatValue(oAttributes, "Discounting", "Promotional Discount (%)")

            'Assign value to local variable
            rc = lookupTableResult

            'Begin Validate Section Access Permission [01B]

            'The legacy VBS code did not have an equivalent.  This entry is not necessary but was added to
            '                   mimic the behavior of the code, which applies no logic other than presetting variables to 
            '                   default values.
            AddHistoryLogEntryVirtualFunctionRule(84500, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, _
                                                  BomHistoryTargets.CurrentValue, "Get Question Float Value (Window)", "Discounting", "Promotional Discount (%)")

        End If


        Return rc

    End Function

    ''' <summary>
    ''' Returns the current float answer to Discounting / Showroom (%) as a string. No condition is
    ''' checked.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1097(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        '************************************************************************************
        '* Purpose:
        '*   This function replaces the VBScript code process as a Custom Table Variable Rule.
        '************************************************************************************

        '^^^CodePro.Ignore(CSharp.PreventSideEffects)

        Dim rc As String = String.Empty

        Dim oParentWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrille As AGrilleApp = Nothing
        Dim oWindow As AWindow = SourceWindow
        Dim oRule As NonCS_BillOfMaterials.BOMRule = Nothing


        oParentWrap = oWindow.ParentWrapping
        oGrille = oWindow.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oParentWrap
        oRule.GrilleApp = oGrille

        'Local Variables.
        Dim bRC As Boolean


        'Add Local Routine Specific Header Variables.

        Dim lookupTableResult As String = String.Empty
        Dim lookupAttributeResult As String = String.Empty


        Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


        '--------------------------------------------------------------------
        ' Instruction to be executed [01A]
        '--------------------------------------------------------------------
        bRC = True   'Need to default flag (local) to True for first instruction.
        If bRC Then

            'Use this method if you just need the current answer without any properties.
            lookupTableResult = GetWindowQuestionCurrentFloatValue(oAttributes, "Discounting", "Showroom (%)")

            'Assign value to local variable
            rc = lookupTableResult

            'Begin Validate Section Access Permission [01B]

            'The legacy VBS code did not have an equivalent.  This entry is not necessary but was added to
            '                   mimic the behavior of the code, which applies no logic other than presetting variables to 
            '                   default values.
            AddHistoryLogEntryVirtualFunctionRule(84501, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, _
                                                  BomHistoryTargets.CurrentValue, "Get Question Float Value (Window)", "Discounting", "Showroom (%)")

        End If


        Return rc

    End Function

    ''' <summary>
    ''' Returns the current float answer to the additional discount (%) question under Discounting
    ''' as a string. No condition is checked.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1104(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        '************************************************************************************
        '* Purpose:
        '*   This function replaces the VBScript code process as a Custom Table Variable Rule.
        '************************************************************************************

        '^^^CodePro.Ignore(CSharp.PreventSideEffects)

        Dim rc As String = String.Empty

        Dim oParentWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrille As AGrilleApp = Nothing
        Dim oWindow As AWindow = SourceWindow
        Dim oRule As NonCS_BillOfMaterials.BOMRule = Nothing


        oParentWrap = oWindow.ParentWrapping
        oGrille = oWindow.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oParentWrap
        oRule.GrilleApp = oGrille

        'Local Variables.
        Dim bRC As Boolean


        'Add Local Routine Specific Header Variables.

        Dim lookupTableResult As String = String.Empty
        Dim lookupAttributeResult As String = String.Empty


        Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


        '--------------------------------------------------------------------
        ' Instruction to be executed [01A]
        '--------------------------------------------------------------------
        bRC = True   'Need to default flag (local) to True for first instruction.
        If bRC Then

            'Use this method if you just need the current answer without any properties.
            lookupTableResult = GetWindowQuestionCurrentFloatValue(oAttributes, "Discounting", "Rona Additional Discount (%)")

            'Assign value to local variable
            rc = lookupTableResult

            'Begin Validate Section Access Permission [01B]

            'The legacy VBS code did not have an equivalent.  This entry is not necessary but was added to
            '                   mimic the behavior of the code, which applies no logic other than presetting variables to 
            '                   default values.
            AddHistoryLogEntryVirtualFunctionRule(84557, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, _
                                                  BomHistoryTargets.CurrentValue, "Get Question Float Value (Window)", "Discounting", "Rona Additional Discount (%)")

        End If


        Return rc

    End Function

    ''' <summary>
    ''' Returns the current float answer to Discounting / Volume Rebate (%) as a string. No
    ''' condition is checked.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1103(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        '************************************************************************************
        '* Purpose:
        '*   This function replaces the VBScript code process as a Custom Table Variable Rule.
        '************************************************************************************

        '^^^CodePro.Ignore(CSharp.PreventSideEffects)

        Dim rc As String = String.Empty

        Dim oParentWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrille As AGrilleApp = Nothing
        Dim oWindow As AWindow = SourceWindow
        Dim oRule As NonCS_BillOfMaterials.BOMRule = Nothing


        oParentWrap = oWindow.ParentWrapping
        oGrille = oWindow.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oParentWrap
        oRule.GrilleApp = oGrille

        'Local Variables.
        Dim bRC As Boolean


        'Add Local Routine Specific Header Variables.

        Dim lookupTableResult As String = String.Empty
        Dim lookupAttributeResult As String = String.Empty


        Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


        '--------------------------------------------------------------------
        ' Instruction to be executed [01A]
        '--------------------------------------------------------------------
        bRC = True   'Need to default flag (local) to True for first instruction.
        ' Each discount routine logs under its own rule id (84499, 84500, 84501, 84557, 84559), so
        ' a new one needs an id of its own.
        If bRC Then

            'Use this method if you just need the current answer without any properties.
            lookupTableResult = GetWindowQuestionCurrentFloatValue(oAttributes, "Discounting", "Volume Rebate (%)")

            'Assign value to local variable
            rc = lookupTableResult

            'Begin Validate Section Access Permission [01B]

            'The legacy VBS code did not have an equivalent.  This entry is not necessary but was added to
            '                   mimic the behavior of the code, which applies no logic other than presetting variables to 
            '                   default values.
            AddHistoryLogEntryVirtualFunctionRule(84559, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, _
                                                  BomHistoryTargets.CurrentValue, "Get Question Float Value (Window)", "Discounting", "Volume Rebate (%)")

        End If


        Return rc

    End Function


    ''' <summary>
    ''' Returns the small description for the unit. For product type 83 a service part gets the
    ''' fixed text "Service" instead.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case672(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        '************************************************************************************
        '* Purpose:
        '*   This function replaces the VBScript code process as a Custom Table Variable Rule.
        '************************************************************************************

        '^^^CodePro.Ignore(CSharp.PreventSideEffects)

        Dim rc As String = String.Empty

        Dim oParentWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrille As AGrilleApp = Nothing
        Dim oWindow As AWindow = SourceWindow
        Dim oRule As NonCS_BillOfMaterials.BOMRule = Nothing


        oParentWrap = oWindow.ParentWrapping
        oGrille = oWindow.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oParentWrap
        oRule.GrilleApp = oGrille

        'Local Variables.
        Dim bRC As Boolean
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNAIV672(oWindow)


        'Add Local Routine Specific Header Variables.

        Dim lookupTableResult As String = String.Empty
        Dim lookupAttributeResult As String = String.Empty


        Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


        '--------------------------------------------------------------------
        ' Instruction to be executed [01A]
        '--------------------------------------------------------------------
        bRC = True   'Need to default flag (local) to True for first instruction.
        If bRC Then
            'Note that VBS rule 57388 also attempts to set ListLabel to the display value if it is not given a value in the instruction.
            '               The method CustomBOMValue("GenerateSmallDescription") handles this for us.
            lookupTableResult = CustomBOMValue("GenerateSmallDescription", New NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))

            'Assign value to local variable
            rc = lookupTableResult
            'Begin Validate Section Access Permission [01B]

            AddHistoryLogEntryCustomFunctionRule(57388, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, _
                                              BomHistoryTargets.CurrentValue, "GenerateSmallDescription")
            'End Validate Section Access Permission [01B]
        End If

        '--------------------------------------------------------------------
        'Routine for ProductType = Lineal
        '--------------------------------------------------------------------
        bRC = (winProps.iPType = 83) '(Lineal)
        ' This runs after the small description is built so that "Service" can replace it.
        ' Reversing the two steps would let the description overwrite the override. Every other
        ' product type returns the description as is.
        If bRC Then
            rc = GetWindowInstructionValue_Case672_R90471(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If


        Return rc

    End Function

    ''' <summary>
    ''' Lineal-only step of Case672. It receives the small description already built and either
    ''' returns it unchanged or replaces it with the literal "Service".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case672_R90471(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
                                                    ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV672, _
                                                    ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        '************************************************************************************
        '* Purpose:
        '*   Handles execution of Instructions 03xx
        '************************************************************************************

        '^^^CodePro.Ignore(CSharp.PreventSideEffects)

        Dim iRC As Integer = 0  'Function return value.
        Dim bRC As Boolean = False  'Boolean return value.
        Dim iCount As Integer = 0   'Loop/Array index counter.
        Dim sValue As String = String.Empty
        Dim sSQL As String = String.Empty

        'Add Local Routine Specific Header Variables.



        '--------------------------------------------------------------------------------
        ' Instruction to be executed [03AA]
        '--------------------------------------------------------------------------------
        oRule.SetMainProperties(90470, 0, 672, 0, 0, 0)
        ' Rule 90470 is the id set on oRule just above and the id logged when the override
        ' applies, so change both together. This test matches when the Part Category answer
        ' contains "Service" anywhere, in any letter case under the invariant culture, so "Service
        ' Kit" and "SERVICE" both count. The IsNullOrEmpty test comes first because AndAlso then
        ' skips IndexOf, which would throw on Nothing.
        bRC = Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV2_Parts_PartCategoryStringValue", RuleVariableTypes.Question, winProps.QV2_Parts_PartCategoryStringValue, RuleSections.User, "Parts", "Part Category"))) AndAlso _
              CSRuleVariableValue(oRule, New RuleVariable("QV2_Parts_PartCategoryStringValue", RuleVariableTypes.Question, winProps.QV2_Parts_PartCategoryStringValue, RuleSections.User, "Parts", "Part Category")).IndexOf("Service", StringComparison.InvariantCultureIgnoreCase) >= 0
        ' Part Number is only examined when Part Category did not match. Either answer alone is
        ' enough to give "Service".
        If Not bRC Then
            bRC = Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV3_Parts_PartNumberStringValue", RuleVariableTypes.Question, winProps.QV3_Parts_PartNumberStringValue, RuleSections.User, "Parts", "Part Number"))) AndAlso _
                  CSRuleVariableValue(oRule, New RuleVariable("QV3_Parts_PartNumberStringValue", RuleVariableTypes.Question, winProps.QV3_Parts_PartNumberStringValue, RuleSections.User, "Parts", "Part Number")).IndexOf("Service", StringComparison.InvariantCultureIgnoreCase) >= 0
        End If

        ' When neither answer contains "Service", rc comes back as passed in, so the caller keeps
        ' its small description.
        If bRC Then
            sValue = "Service"
            'Use this method when you have a value that needs processed and
            'the AddHistoryLogEntry() function takes the correct number of parameters.
            rc = sValue
            AddHistoryLogEntryStandardValueRule(90470, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, _
                                                BomHistoryTargets.CurrentValue, "Service")
        End If

        Return rc

    End Function
    ''' <summary>
    ''' Returns "Yes" when the Door For Project answer is "Yes", and "No" otherwise.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1111(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        '************************************************************************************
        '* Purpose:
        '*   This function replaces the VBScript code process as a Custom Table Variable Rule.
        '************************************************************************************

        '^^^CodePro.Ignore(CSharp.PreventSideEffects)

        Dim rc As String = String.Empty

        Dim oParentWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrille As AGrilleApp = Nothing
        Dim oWindow As AWindow = SourceWindow
        Dim oRule As NonCS_BillOfMaterials.BOMRule = Nothing


        oParentWrap = oWindow.ParentWrapping
        oGrille = oWindow.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oParentWrap
        oRule.GrilleApp = oGrille

        'Local Variables.
        Dim bRC As Boolean
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNAIV1111(oWindow)


        'Add Local Routine Specific Header Variables.

        Dim lookupTableResult As String = String.Empty
        Dim lookupAttributeResult As String = String.Empty


        '--------------------------------------------------------------------
        ' Instruction to be executed [01A]
        '--------------------------------------------------------------------
        bRC = True   'Need to default flag (local) to True for first instruction.
        If bRC Then
            lookupTableResult = "No"

            'Assign value to local variable
            rc = lookupTableResult
            'Begin Validate Section Access Permission [01B]

            AddHistoryLogEntryStandardValueRule(85639, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, _
                                              BomHistoryTargets.CurrentValue, "No")
            'End Validate Section Access Permission [01B]
        End If


        ' The default has to be set and logged before this check. On a match rc is overwritten,
        ' and the log then shows both 85639 and 85640 for one call.
        oRule.SetMainProperties(85640, 0, 1111, 0, 0, 0)
        ' Any other answer, including an empty one, leaves the default "No".
        bRC = (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DoorForProjectAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_DoorForProjectAnswer, RuleSections.User, "Unit Type", "Door For Project")) = "Yes")
        If bRC Then
            lookupTableResult = "Yes"

            'Use this method when you have a value that needs processed and
            'the AddHistoryLogEntry() function takes the correct number of parameters.
            rc = lookupTableResult
            AddHistoryLogEntryStandardValueRule(85640, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, _
                                                BomHistoryTargets.CurrentValue, "Yes")
        End If


        Return rc
    End Function
    ''' <summary>
    ''' Returns the display name of the Hardware / Door Knocker answer, not its stored value. No
    ''' condition is checked.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case200(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        '************************************************************************************
        '* Purpose:
        '*   This function replaces the VBScript code process as a Custom Table Variable Rule.
        '************************************************************************************

        '^^^CodePro.Ignore(CSharp.PreventSideEffects)

        Dim rc As String = String.Empty

        Dim oParentWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrille As AGrilleApp = Nothing
        Dim oWindow As AWindow = SourceWindow
        Dim oRule As NonCS_BillOfMaterials.BOMRule = Nothing


        oParentWrap = oWindow.ParentWrapping
        oGrille = oWindow.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oParentWrap
        oRule.GrilleApp = oGrille

        'Local Variables.
        Dim bRC As Boolean


        'Add Local Routine Specific Header Variables.

        Dim lookupTableResult As String = String.Empty
        Dim lookupAttributeResult As String = String.Empty


        Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


        '--------------------------------------------------------------------
        ' Instruction to be executed [01A]
        '--------------------------------------------------------------------
        bRC = True   'Need to default flag (local) to True for first instruction.
        ' bRC is always True, so the display name and its history entry are produced on every
        ' call.
        If bRC Then

            'Use this method if you just need the current answer without any properties.
            lookupTableResult = GetWindowQuestionCurrentAnswerDisplayName(oAttributes, "Hardware", "Door Knocker")

            'Assign value to local variable
            rc = lookupTableResult

            'Begin Validate Section Access Permission [01B]

            'The legacy VBS code did not have an equivalent.  This entry is not necessary but was added to
            '                   mimic the behavior of the code, which applies no logic other than presetting variables to 
            '                   default values.
            AddHistoryLogEntryVirtualFunctionRule(51075, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, _
                                                  BomHistoryTargets.CurrentValue, "Get Question Current Answer Display Name (Window)", "Hardware", "Door Knocker")

        End If


        Return rc
    End Function

    ''' <summary>
    ''' Returns the slab material attribute for the unit's Slab Material answer. That answer is read
    ''' from the Configuration section, not the User section used by the other question reads here.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case701(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        '************************************************************************************
        '* Purpose:
        '*   This function replaces the VBScript code process as a Custom Table Variable Rule.
        '************************************************************************************

        '^^^CodePro.Ignore(CSharp.PreventSideEffects)

        Dim rc As String = String.Empty

        Dim oParentWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrille As AGrilleApp = Nothing
        Dim oWindow As AWindow = SourceWindow
        Dim oRule As NonCS_BillOfMaterials.BOMRule = Nothing


        oParentWrap = oWindow.ParentWrapping
        oGrille = oWindow.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oParentWrap
        oRule.GrilleApp = oGrille

        'Local Variables.
        Dim bRC As Boolean


        'Add Local Routine Specific Header Variables.

        Dim lookupTableResult As String = String.Empty
        Dim sSlabMaterialAnswer As String = ""
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNAIV701(oWindow)

        ' Rule 61338 set here is the same id written to the history log for the lookup.
        oRule.SetMainProperties(61338, 0, 701, 0, 0, 0)

        '----------------------------------------------------------------------
        ' Execute Instruction 01A
        '----------------------------------------------------------------------
        bRC = True
        If bRC Then
            ' Table 455 named here is the same table passed as the string "455" to LookupAttribute
            ' below, so change both together.
            oRule.SetLookupProperties(391, 455, "Door Slab Material")

            sSlabMaterialAnswer = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_SlabMaterialAnswer, RuleSections.Configuration, "Unit Type", "Slab Material"))
            ' The slab material answer is the only key. rc takes whatever LookupAttribute returns,
            ' because this routine supplies no fallback value.
            lookupTableResult = DataAccess.LookupAttribute(sSlabMaterialAnswer, String.Empty, String.Empty, "455")

            'Assign value to local variable
            rc = lookupTableResult
            'Begin Validate Section Access Permission [01B]

            AddHistoryLogEntryLookupTableRule(61338, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, _
                                              BomHistoryTargets.CurrentValue, "Door Slab Material")
            'End Validate Section Access Permission [01B]
        End If


        Return rc
    End Function

    ''' <summary>
    ''' Returns the door position label for panel and slab doors. The label depends on the base
    ''' product type and the AssemblyID; any other base product type returns String.Empty.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case729(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        '************************************************************************************
        '* Purpose:
        '*   This function replaces the VBScript code process as a Custom Table Variable Rule.
        '************************************************************************************

        '^^^CodePro.Ignore(CSharp.PreventSideEffects)

        Dim rc As String = String.Empty

        Dim oParentWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrille As AGrilleApp = Nothing
        Dim oWindow As AWindow = SourceWindow
        Dim oRule As NonCS_BillOfMaterials.BOMRule = Nothing


        oParentWrap = oWindow.ParentWrapping
        oGrille = oWindow.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oParentWrap
        oRule.GrilleApp = oGrille

        'Local Variables.
        Dim bRC As Boolean
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNAIV729(oWindow)


        'Add Local Routine Specific Header Variables.



        '--------------------------------------------------------------------
        'Routine for ProductType = 5/4 Panel Door
        '--------------------------------------------------------------------
        bRC = (winProps.iBasePType = 35)
        ' The four base product type tests compare the same integer, so at most one routine runs
        ' and their order does not matter.
        If bRC Then
            rc = GetWindowInstructionValue_Case729_R65558(AssemblyID, InstructionID, rc, oRule, winProps)
        End If

        '--------------------------------------------------------------------
        'Routine for ProductType = 5/4 Slab Door
        '--------------------------------------------------------------------
        bRC = (winProps.iBasePType = 36)
        If bRC Then
            rc = GetWindowInstructionValue_Case729_R65560(AssemblyID, InstructionID, rc, oRule, winProps)
        End If

        '--------------------------------------------------------------------
        'Routine for ProductType = 6/4 Panel Door
        '--------------------------------------------------------------------
        bRC = (winProps.iBasePType = 37)
        If bRC Then
            rc = GetWindowInstructionValue_Case729_R65567(AssemblyID, InstructionID, rc, oRule, winProps)
        End If

        '--------------------------------------------------------------------
        'Routine for ProductType = 8/4 Panel Door
        '--------------------------------------------------------------------
        bRC = (winProps.iBasePType = 38)
        If bRC Then
            rc = GetWindowInstructionValue_Case729_R65572(AssemblyID, InstructionID, rc, oRule, winProps)
        End If


        ' This is String.Empty when the base product type is none of 35 to 38, or when the chosen
        ' routine has no branch for this AssemblyID.
        Return rc

    End Function


    ''' <summary>
    ''' Every assembly gets "CENTER" for this product type; AssemblyID plays no part here.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case729_R65558(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
                                                    ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV729) As String
        '************************************************************************************
        '* Purpose:
        '*   Handles execution of Instructions 03xx
        '************************************************************************************

        '^^^CodePro.Ignore(CSharp.PreventSideEffects)

        Dim iRC As Integer = 0  'Function return value.
        Dim bRC As Boolean = False  'Boolean return value.
        Dim iCount As Integer = 0   'Loop/Array index counter.
        Dim sValue As String = String.Empty
        Dim sSQL As String = String.Empty

        'Add Local Routine Specific Header Variables.



        '--------------------------------------------------------------------------------
        ' Instruction to be executed [03AA]
        '--------------------------------------------------------------------------------
        bRC = True
        If bRC Then
            sValue = "CENTER"

            'Use this method when you have a value that needs processed and
            'the AddHistoryLogEntry() function takes the correct number of parameters.
            rc = sValue
            AddHistoryLogEntryStandardValueRule(65557, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, _
                                                BomHistoryTargets.CurrentValue, "CENTER")

        End If


        Return rc

    End Function


    ''' <summary>
    ''' Two-position slab door. Assemblies 17 and 18 give "LEFT", and 30 and 36 give "RIGHT". Any
    ''' other AssemblyID returns rc unchanged, which is String.Empty from the caller.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case729_R65560(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
                                                    ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV729) As String
        '************************************************************************************
        '* Purpose:
        '*   Handles execution of Instructions 03xx
        '************************************************************************************

        '^^^CodePro.Ignore(CSharp.PreventSideEffects)

        Dim iRC As Integer = 0  'Function return value.
        Dim bRC As Boolean = False  'Boolean return value.
        Dim iCount As Integer = 0   'Loop/Array index counter.
        Dim sValue As String = String.Empty
        Dim sSQL As String = String.Empty

        'Add Local Routine Specific Header Variables.



        '--------------------------------------------------------------------------------
        ' Instruction to be executed [03AA]
        '--------------------------------------------------------------------------------
        bRC = ((AssemblyID = 18) Or (AssemblyID = 17))
        ' The AssemblyID pairs in this routine do not overlap, so at most one branch assigns rc
        ' and logs.
        If bRC Then
            sValue = "LEFT"

            'Use this method when you have a value that needs processed and
            'the AddHistoryLogEntry() function takes the correct number of parameters.
            rc = sValue
            AddHistoryLogEntryStandardValueRule(65559, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, _
                                                BomHistoryTargets.CurrentValue, "LEFT")

        End If

        '----------------------------------------------------------------------------------
        ' Instruction to be executed [03 - AssemblyID]
        '----------------------------------------------------------------------------------
        bRC = ((AssemblyID = 36) Or (AssemblyID = 30))
        If bRC Then
            sValue = "RIGHT"

            'Use this method when you have a value that needs processed and
            'the AddHistoryLogEntry() function takes the correct number of parameters.
            rc = sValue
            AddHistoryLogEntryStandardValueRule(65561, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, _
                                                BomHistoryTargets.CurrentValue, "RIGHT")

        End If


        Return rc

    End Function

    ''' <summary>
    ''' Three positions: 17/18 give "LEFT", 30/36 give "CENTER" and 31/37 give "RIGHT". Assemblies
    ''' 30 and 36 mean "RIGHT" for the 5/4 slab door but "CENTER" here, so a label for an AssemblyID
    ''' cannot be shared across product types.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case729_R65567(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
                                                    ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV729) As String
        '************************************************************************************
        '* Purpose:
        '*   Handles execution of Instructions 03xx
        '************************************************************************************

        '^^^CodePro.Ignore(CSharp.PreventSideEffects)

        Dim iRC As Integer = 0  'Function return value.
        Dim bRC As Boolean = False  'Boolean return value.
        Dim iCount As Integer = 0   'Loop/Array index counter.
        Dim sValue As String = String.Empty
        Dim sSQL As String = String.Empty

        'Add Local Routine Specific Header Variables.



        '--------------------------------------------------------------------------------
        ' Instruction to be executed [03AA]
        '--------------------------------------------------------------------------------
        bRC = ((AssemblyID = 18) Or (AssemblyID = 17))
        If bRC Then
            sValue = "LEFT"

            'Use this method when you have a value that needs processed and
            'the AddHistoryLogEntry() function takes the correct number of parameters.
            rc = sValue
            AddHistoryLogEntryStandardValueRule(65562, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, _
                                                BomHistoryTargets.CurrentValue, "LEFT")

        End If

        '----------------------------------------------------------------------------------
        ' Instruction to be executed [03 - AssemblyID]
        '----------------------------------------------------------------------------------
        bRC = ((AssemblyID = 36) Or (AssemblyID = 30))
        ' Same AssemblyID pair as the "RIGHT" branch of the 5/4 slab routine, but the label here
        ' is "CENTER".
        If bRC Then
            sValue = "CENTER"

            'Use this method when you have a value that needs processed and
            'the AddHistoryLogEntry() function takes the correct number of parameters.
            rc = sValue
            AddHistoryLogEntryStandardValueRule(65570, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, _
                                                BomHistoryTargets.CurrentValue, "CENTER")

        End If

        '----------------------------------------------------------------------------------
        ' Instruction to be executed [03 - AssemblyID]
        '----------------------------------------------------------------------------------
        bRC = ((AssemblyID = 37) Or (AssemblyID = 31))
        If bRC Then
            sValue = "RIGHT"

            'Use this method when you have a value that needs processed and
            'the AddHistoryLogEntry() function takes the correct number of parameters.
            rc = sValue
            AddHistoryLogEntryStandardValueRule(65569, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, _
                                                BomHistoryTargets.CurrentValue, "RIGHT")

        End If


        Return rc

    End Function

    ''' <summary>
    ''' Four positions: 17/18 give "LEFT", 30/36 give "CENTER-LEFT", 31/37 give "CENTER-RIGHT" and
    ''' 32/38 give "RIGHT". A new position needs a pair that overlaps none of these and a history
    ''' rule id of its own.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case729_R65572(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
                                                    ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV729) As String
        '************************************************************************************
        '* Purpose:
        '*   Handles execution of Instructions 03xx
        '************************************************************************************

        '^^^CodePro.Ignore(CSharp.PreventSideEffects)

        Dim iRC As Integer = 0  'Function return value.
        Dim bRC As Boolean = False  'Boolean return value.
        Dim iCount As Integer = 0   'Loop/Array index counter.
        Dim sValue As String = String.Empty
        Dim sSQL As String = String.Empty

        'Add Local Routine Specific Header Variables.



        '--------------------------------------------------------------------------------
        ' Instruction to be executed [03AA]
        '--------------------------------------------------------------------------------
        bRC = ((AssemblyID = 18) Or (AssemblyID = 17))
        If bRC Then
            sValue = "LEFT"

            'Use this method when you have a value that needs processed and
            'the AddHistoryLogEntry() function takes the correct number of parameters.
            rc = sValue
            AddHistoryLogEntryStandardValueRule(65571, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, _
                                                BomHistoryTargets.CurrentValue, "LEFT")

        End If

        '----------------------------------------------------------------------------------
        ' Instruction to be executed [03 - AssemblyID]
        '----------------------------------------------------------------------------------
        bRC = ((AssemblyID = 36) Or (AssemblyID = 30))
        If bRC Then
            sValue = "CENTER-LEFT"

            'Use this method when you have a value that needs processed and
            'the AddHistoryLogEntry() function takes the correct number of parameters.
            rc = sValue
            AddHistoryLogEntryStandardValueRule(65573, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, _
                                                BomHistoryTargets.CurrentValue, "CENTER-LEFT")

        End If

        '----------------------------------------------------------------------------------
        ' Instruction to be executed [03 - AssemblyID]
        '----------------------------------------------------------------------------------
        bRC = ((AssemblyID = 37) Or (AssemblyID = 31))
        If bRC Then
            sValue = "CENTER-RIGHT"

            'Use this method when you have a value that needs processed and
            'the AddHistoryLogEntry() function takes the correct number of parameters.
            rc = sValue
            AddHistoryLogEntryStandardValueRule(65574, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, _
                                                BomHistoryTargets.CurrentValue, "CENTER-RIGHT")

        End If

        '----------------------------------------------------------------------------------
        ' Instruction to be executed [03 - AssemblyID]
        '----------------------------------------------------------------------------------
        bRC = ((AssemblyID = 38) Or (AssemblyID = 32))
        ' Only this product type has a branch for 32 and 38. For those assemblies the other door
        ' routines return String.Empty.
        If bRC Then
            sValue = "RIGHT"

            'Use this method when you have a value that needs processed and
            'the AddHistoryLogEntry() function takes the correct number of parameters.
            rc = sValue
            AddHistoryLogEntryStandardValueRule(65575, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, _
                                                BomHistoryTargets.CurrentValue, "RIGHT")

        End If


        Return rc

    End Function
    ''' <summary>
    ''' Always returns "YES" in upper case; no condition is checked.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1037(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        '************************************************************************************
        '* Purpose:
        '*   This function replaces the VBScript code process as a Custom Table Variable Rule.
        '************************************************************************************

        '^^^CodePro.Ignore(CSharp.PreventSideEffects)

        Dim rc As String = String.Empty

        Dim oParentWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrille As AGrilleApp = Nothing
        Dim oWindow As AWindow = SourceWindow
        Dim oRule As NonCS_BillOfMaterials.BOMRule = Nothing


        oParentWrap = oWindow.ParentWrapping
        oGrille = oWindow.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oParentWrap
        oRule.GrilleApp = oGrille

        'Local Variables.
        Dim bRC As Boolean


        'Add Local Routine Specific Header Variables.

        Dim lookupTableResult As String = String.Empty
        Dim lookupAttributeResult As String = String.Empty


        '--------------------------------------------------------------------
        ' Instruction to be executed [01A]
        '--------------------------------------------------------------------
        bRC = True   'Need to default flag (local) to True for first instruction.
        ' bRC is always True, so every call logs rule 76828 once.
        If bRC Then
            lookupTableResult = "YES"

            'Assign value to local variable
            rc = lookupTableResult
            'Begin Validate Section Access Permission [01B]

            AddHistoryLogEntryStandardValueRule(76828, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, _
                                              BomHistoryTargets.CurrentValue, "YES")
            'End Validate Section Access Permission [01B]
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Returns "N" by default and "Y" only for assembly 39 with base product type 26 in series 5,
    ''' 18 or 21.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1114(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        '************************************************************************************
        '* Purpose:
        '*   This function replaces the VBScript code process as a Custom Table Variable Rule.
        '************************************************************************************

        '^^^CodePro.Ignore(CSharp.PreventSideEffects)

        Dim rc As String = String.Empty

        Dim oParentWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrille As AGrilleApp = Nothing
        Dim oWindow As AWindow = SourceWindow
        Dim oRule As NonCS_BillOfMaterials.BOMRule = Nothing


        oParentWrap = oWindow.ParentWrapping
        oGrille = oWindow.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oParentWrap
        oRule.GrilleApp = oGrille

        'Local Variables.
        Dim bRC As Boolean
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNAIV1114(oWindow)


        'Add Local Routine Specific Header Variables.

        Dim lookupTableResult As String = String.Empty
        Dim lookupAttributeResult As String = String.Empty


        '--------------------------------------------------------------------
        ' Instruction to be executed [01A]
        '--------------------------------------------------------------------
        bRC = True   'Need to default flag (local) to True for first instruction.
        If bRC Then

            ' Flags here are the single letters "N" and "Y", while Case1111 uses "No"/"Yes" and
            ' Case1037 uses "YES". Each routine yields its literal exactly as written, so changing
            ' spelling or case changes the BOM value.
            lookupTableResult = "N"

            'Assign value to local variable
            rc = lookupTableResult
            'Begin Validate Section Access Permission [01B]

            AddHistoryLogEntryStandardValueRule(85815, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, _
                                              BomHistoryTargets.CurrentValue, "N")
            'End Validate Section Access Permission [01B]
        End If

        ' The three clauses differ only in series, so this means AssemblyID 39, base product type
        ' 26, and a series of 5, 18 or 21. For example, assembly 39 with type 26 and series 18
        ' gives "Y", while the same unit in series 6 keeps "N".
        If ((AssemblyID = 39) AndAlso winProps.iBasePType = 26 AndAlso winProps.iSeriesID = 5) OrElse _
           ((AssemblyID = 39) AndAlso winProps.iBasePType = 26 AndAlso winProps.iSeriesID = 18) OrElse _
           ((AssemblyID = 39) AndAlso winProps.iBasePType = 26 AndAlso winProps.iSeriesID = 21) Then
            lookupTableResult = "Y"
            rc = lookupTableResult
            ' When this applies, the log holds two entries for the call, 85815 for the default and
            ' then 85816 for the override.
            AddHistoryLogEntryStandardValueRule(85816, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, _
                                                BomHistoryTargets.CurrentValue, "Y")

        End If

        Return rc
    End Function
    ''' <summary>
    ''' Always returns "DP"; no condition is checked.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case541(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        '************************************************************************************
        '* Purpose:
        '*   This function replaces the VBScript code process as a Custom Table Variable Rule.
        '************************************************************************************

        '^^^CodePro.Ignore(CSharp.PreventSideEffects)

        Dim rc As String = String.Empty

        Dim oParentWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrille As AGrilleApp = Nothing
        Dim oWindow As AWindow = SourceWindow
        Dim oRule As NonCS_BillOfMaterials.BOMRule = Nothing


        oParentWrap = oWindow.ParentWrapping
        oGrille = oWindow.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oParentWrap
        oRule.GrilleApp = oGrille

        'Local Variables.
        Dim bRC As Boolean


        'Add Local Routine Specific Header Variables.

        Dim lookupTableResult As String = String.Empty
        Dim lookupAttributeResult As String = String.Empty


        '--------------------------------------------------------------------
        ' Instruction to be executed [01A]
        '--------------------------------------------------------------------
        bRC = True   'Need to default flag (local) to True for first instruction.
        ' bRC is always True, so every call logs rule 44599 once.
        If bRC Then
            lookupTableResult = "DP"

            'Assign value to local variable
            rc = lookupTableResult
            'Begin Validate Section Access Permission [01B]

            AddHistoryLogEntryStandardValueRule(44599, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Use, _
                                              BomHistoryTargets.CurrentValue, "DP")
            'End Validate Section Access Permission [01B]
        End If

        Return rc
    End Function
#End Region

End Class
