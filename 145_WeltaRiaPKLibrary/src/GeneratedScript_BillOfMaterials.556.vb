Imports System.Math
Imports ZALDETIA.ProductStructure
Imports ZALDETIA.Framework
Imports ZALDETIA.Services.Print
Imports ZALDETIA.Services.Pools
Imports ZALDETIA.PropertyDictionary
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ' The following methods are used to calculate the values of selected BOM Parts from the GetPartValue
    ' method of the NonCS_BillOfMaterials class. 
    Private Function GetWindowPartValue_Case35(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        ' Works out the case 35 part value from the hardware peep quantity answer. Each rule tests
        ' the same answer against a different text, so at most one rule assigns a value. With no
        ' match the result stays the empty string and nothing is logged.
        Dim asaGrille As AGrilleApp
        Dim paradigmRule As BOMRule
        Dim targetWindow As AWindow
        Dim avsParentWrapping As MIREVELWrapping
        Dim QV_Value As String = String.Empty

        'Assign the AWindow
        targetWindow = SourceWindow

        'Get the ASAParentWrapping
        avsParentWrapping = Nothing
        asaGrille = Nothing
        ' SourceWindow must not be Nothing, because its members are read straight away. The
        ' instruction entry point below checks for this, but these part methods do not check it
        ' themselves.
        avsParentWrapping = targetWindow.ParentWrapping
        asaGrille = targetWindow.Grilleapp

        'Paradigm BOM Rule
        'Save typing...just copy these to your code and use them.  They're the most common ones.
        paradigmRule = New BOMRule
        paradigmRule.Window = targetWindow
        paradigmRule.Wrapping = avsParentWrapping ' you may want change these to the 
        paradigmRule.GrilleApp = asaGrille ' asaWrapping, allWindowInfo, etc.

        'Now do something with the Paradigm Rule Variables!
        Dim glassConfig As String = String.Empty
        Dim match As Boolean
        Dim winInfo As New WindowInfo_WNPV35(targetWindow)

        ' The first argument is the same number passed to the history log when this rule matches,
        ' so changing one means changing the other. The 35 matches this method's case number.
        paradigmRule.SetMainProperties(7500, 0, 0, 35, 0, 0)
        ' The answer must equal this text exactly, bracketed wording included. Any change to the
        ' answer text in the question stops this rule from matching.
        match = CSRuleVariableValue(paradigmRule, New RuleVariable("QV2_Hardware_PeepQuantityAnswer", RuleVariableTypes.Text, winInfo.QV2_Hardware_PeepQuantityAnswer, RuleSections.Question, "Hardware", "Peep Quantity")) = "1 (Operating Panel)"
        If match Then
            glassConfig = "1"
            QV_Value = glassConfig
            ' A history entry is written only when the rule matches, so the log shows which answer
            ' set the quantity.
            AddHistoryLogEntryStandardValueRule(7500, QV_Value, AssemblyID, -1, PartID, -1, BomHistoryActions.AssignValue, BomHistoryTargets.Part, "1")
        End If

        paradigmRule.SetMainProperties(53048, 0, 0, 35, 0, 0)
        match = CSRuleVariableValue(paradigmRule, New RuleVariable("QV2_Hardware_PeepQuantityAnswer", RuleVariableTypes.Text, winInfo.QV2_Hardware_PeepQuantityAnswer, RuleSections.Question, "Hardware", "Peep Quantity")) = "2 (Both Panels)"
        If match Then
            glassConfig = "2"
            QV_Value = glassConfig
            AddHistoryLogEntryStandardValueRule(53048, QV_Value, AssemblyID, -1, PartID, -1, BomHistoryActions.AssignValue, BomHistoryTargets.Part, "2")
        End If

        paradigmRule.SetMainProperties(53049, 0, 0, 35, 0, 0)
        ' Unlike the first two rules, this rule and the next compare against the bare numbers "3"
        ' and "4" with no bracketed text.
        match = CSRuleVariableValue(paradigmRule, New RuleVariable("QV2_Hardware_PeepQuantityAnswer", RuleVariableTypes.Text, winInfo.QV2_Hardware_PeepQuantityAnswer, RuleSections.Question, "Hardware", "Peep Quantity")) = "3"
        If match Then
            glassConfig = "3"
            QV_Value = glassConfig
            AddHistoryLogEntryStandardValueRule(53049, QV_Value, AssemblyID, -1, PartID, -1, BomHistoryActions.AssignValue, BomHistoryTargets.Part, "3")
        End If

        paradigmRule.SetMainProperties(53050, 0, 0, 35, 0, 0)
        match = CSRuleVariableValue(paradigmRule, New RuleVariable("QV2_Hardware_PeepQuantityAnswer", RuleVariableTypes.Text, winInfo.QV2_Hardware_PeepQuantityAnswer, RuleSections.Question, "Hardware", "Peep Quantity")) = "4"
        If match Then
            glassConfig = "4"
            QV_Value = glassConfig
            AddHistoryLogEntryStandardValueRule(53050, QV_Value, AssemblyID, -1, PartID, -1, BomHistoryActions.AssignValue, BomHistoryTargets.Part, "4")
        End If

        Return QV_Value

    End Function
    ''' <summary>
    ''' Case 38 has no condition. It always returns "4" and writes one history entry under 51512 on
    ''' every call.
    ''' </summary>
    Private Function GetWindowPartValue_Case38(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim asaGrille As AGrilleApp
        Dim paradigmRule As BOMRule
        Dim targetWindow As AWindow
        Dim avsParentWrapping As MIREVELWrapping
        Dim QV_Value As String = String.Empty

        'Assign the AWindow
        targetWindow = SourceWindow

        'Get the ASAParentWrapping
        avsParentWrapping = Nothing
        asaGrille = Nothing
        avsParentWrapping = targetWindow.ParentWrapping
        asaGrille = targetWindow.Grilleapp

        'Paradigm BOM Rule
        'Save typing...just copy these to your code and use them.  They're the most common ones.
        paradigmRule = New BOMRule
        paradigmRule.Window = targetWindow
        paradigmRule.Wrapping = avsParentWrapping ' you may want change these to the 
        paradigmRule.GrilleApp = asaGrille ' asaWrapping, allWindowInfo, etc.

        'Now do something with the Paradigm Rule Variables!
        Dim glassConfig As String = String.Empty
        ' The fixed True keeps the shape of a conditional rule. The value never depends on the
        ' window or the assembly.
        Dim match As Boolean = True
        If match Then
            glassConfig = "4"
            QV_Value = glassConfig
            AddHistoryLogEntryStandardValueRule(51512, QV_Value, AssemblyID, -1, PartID, -1, BomHistoryActions.AssignValue, BomHistoryTargets.Part, "4")
        End If

        Return QV_Value

    End Function
    ''' <summary>
    ''' Case 39 works the same way as case 38 but logs under 51511.
    ''' </summary>
    Private Function GetWindowPartValue_Case39(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim asaGrille As AGrilleApp
        Dim paradigmRule As BOMRule
        Dim targetWindow As AWindow
        Dim avsParentWrapping As MIREVELWrapping
        Dim QV_Value As String = String.Empty

        'Assign the AWindow
        targetWindow = SourceWindow

        'Get the ASAParentWrapping
        avsParentWrapping = Nothing
        asaGrille = Nothing
        avsParentWrapping = targetWindow.ParentWrapping
        asaGrille = targetWindow.Grilleapp

        'Paradigm BOM Rule
        'Save typing...just copy these to your code and use them.  They're the most common ones.
        paradigmRule = New BOMRule
        paradigmRule.Window = targetWindow
        paradigmRule.Wrapping = avsParentWrapping ' you may want change these to the 
        paradigmRule.GrilleApp = asaGrille ' asaWrapping, allWindowInfo, etc.

        'Now do something with the Paradigm Rule Variables!
        Dim glassConfig As String = String.Empty
        Dim match As Boolean = True
        If match Then
            glassConfig = "4"
            QV_Value = glassConfig
            AddHistoryLogEntryStandardValueRule(51511, QV_Value, AssemblyID, -1, PartID, -1, BomHistoryActions.AssignValue, BomHistoryTargets.Part, "4")
        End If

        Return QV_Value

    End Function
    Private Function GetWindowPartValue_Case19(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim asaGrille As AGrilleApp
        Dim paradigmRule As BOMRule
        Dim targetWindow As AWindow
        Dim avsParentWrapping As MIREVELWrapping
        Dim QV_Value As String = String.Empty

        'Assign the AWindow
        targetWindow = SourceWindow

        'Get the ASAParentWrapping
        avsParentWrapping = Nothing
        asaGrille = Nothing
        avsParentWrapping = targetWindow.ParentWrapping
        asaGrille = targetWindow.Grilleapp

        'Paradigm BOM Rule
        'Save typing...just copy these to your code and use them.  They're the most common ones.
        paradigmRule = New BOMRule
        paradigmRule.Window = targetWindow
        paradigmRule.Wrapping = avsParentWrapping ' you may want change these to the 
        paradigmRule.GrilleApp = asaGrille ' asaWrapping, allWindowInfo, etc.

        'Now do something with the Paradigm Rule Variables!
        Dim glassConfig As String = String.Empty
        ' Case 19 uses two exactly complementary conditions, so exactly one rule fires and the
        ' result is never empty. Assemblies 164 and 165 get "2", and every other assembly gets
        ' "1".
        Dim match As Boolean
        match = AssemblyID <> 164 AndAlso AssemblyID <> 165
        If match Then
            glassConfig = "1"
            QV_Value = glassConfig
            AddHistoryLogEntryStandardValueRule(14109, QV_Value, AssemblyID, -1, PartID, -1, BomHistoryActions.AssignValue, BomHistoryTargets.Part, "1")
        End If
        ' This test must stay the negation of the one above. If the two drifted apart, an assembly
        ' could get no value or be logged twice.
        match = AssemblyID = 164 OrElse AssemblyID = 165
        If match Then
            glassConfig = "2"
            QV_Value = glassConfig
            AddHistoryLogEntryStandardValueRule(65748, QV_Value, AssemblyID, -1, PartID, -1, BomHistoryActions.AssignValue, BomHistoryTargets.Part, "2")
        End If

        Return QV_Value

    End Function
    ''' <summary>
    ''' Case 22 starts from a default of "3" and raises it to "4" when the call height is over the
    ''' limit below.
    ''' </summary>
    Private Function GetWindowPartValue_Case22(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim asaGrille As AGrilleApp
        Dim paradigmRule As BOMRule
        Dim targetWindow As AWindow
        Dim avsParentWrapping As MIREVELWrapping
        Dim QV_Value As String = String.Empty

        'Assign the AWindow
        targetWindow = SourceWindow

        'Get the ASAParentWrapping
        avsParentWrapping = Nothing
        asaGrille = Nothing
        avsParentWrapping = targetWindow.ParentWrapping
        asaGrille = targetWindow.Grilleapp

        'Paradigm BOM Rule
        'Save typing...just copy these to your code and use them.  They're the most common ones.
        paradigmRule = New BOMRule
        paradigmRule.Window = targetWindow
        paradigmRule.Wrapping = avsParentWrapping ' you may want change these to the 
        paradigmRule.GrilleApp = asaGrille ' asaWrapping, allWindowInfo, etc.

        'Now do something with the Paradigm Rule Variables!
        Dim glassConfig As String = String.Empty
        Dim match As Boolean
        Dim winInfo As New WindowInfo_WNPV22(targetWindow)

        ' The default must run first. If it were placed after the height rule, it would overwrite
        ' "4" with "3". When the height rule also fires, the log holds two entries for one part,
        ' and the later value is the one returned.
        match = True
        If match Then
            glassConfig = "3"
            QV_Value = glassConfig
            AddHistoryLogEntryStandardValueRule(32718, QV_Value, AssemblyID, -1, PartID, -1, BomHistoryActions.AssignValue, BomHistoryTargets.Part, "3")
        End If
        ' The comparison is strictly greater than. A height of 87.625 stays "3", while 87.75 gives
        ' "4". The F suffix makes the limit a Single.
        match = winInfo.DV1_CallHeightValue > 87.625F
        If match Then
            glassConfig = "4"
            QV_Value = glassConfig
            AddHistoryLogEntryStandardValueRule(50321, QV_Value, AssemblyID, -1, PartID, -1, BomHistoryActions.AssignValue, BomHistoryTargets.Part, "4")
        End If

        Return QV_Value

    End Function
    ''' <summary>
    ''' Case 28 always returns "4" and logs under 50972.
    ''' </summary>
    Private Function GetWindowPartValue_Case28(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim asaGrille As AGrilleApp
        Dim paradigmRule As BOMRule
        Dim targetWindow As AWindow
        Dim avsParentWrapping As MIREVELWrapping
        Dim QV_Value As String = String.Empty

        'Assign the AWindow
        targetWindow = SourceWindow

        'Get the ASAParentWrapping
        avsParentWrapping = Nothing
        asaGrille = Nothing
        avsParentWrapping = targetWindow.ParentWrapping
        asaGrille = targetWindow.Grilleapp

        'Paradigm BOM Rule
        'Save typing...just copy these to your code and use them.  They're the most common ones.
        paradigmRule = New BOMRule
        paradigmRule.Window = targetWindow
        paradigmRule.Wrapping = avsParentWrapping ' you may want change these to the 
        paradigmRule.GrilleApp = asaGrille ' asaWrapping, allWindowInfo, etc.

        'Now do something with the Paradigm Rule Variables!
        Dim glassConfig As String = String.Empty
        Dim match As Boolean = True
        If match Then
            glassConfig = "4"
            QV_Value = glassConfig
            AddHistoryLogEntryStandardValueRule(50972, QV_Value, AssemblyID, -1, PartID, -1, BomHistoryActions.AssignValue, BomHistoryTargets.Part, "4")
        End If

        Return QV_Value

    End Function
    ''' <summary>
    ''' Case 29 always returns "1" and logs under 14136.
    ''' </summary>
    Private Function GetWindowPartValue_Case29(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim asaGrille As AGrilleApp
        Dim paradigmRule As BOMRule
        Dim targetWindow As AWindow
        Dim avsParentWrapping As MIREVELWrapping
        Dim QV_Value As String = String.Empty

        'Assign the AWindow
        targetWindow = SourceWindow

        'Get the ASAParentWrapping
        avsParentWrapping = Nothing
        asaGrille = Nothing
        avsParentWrapping = targetWindow.ParentWrapping
        asaGrille = targetWindow.Grilleapp

        'Paradigm BOM Rule
        'Save typing...just copy these to your code and use them.  They're the most common ones.
        paradigmRule = New BOMRule
        paradigmRule.Window = targetWindow
        paradigmRule.Wrapping = avsParentWrapping ' you may want change these to the 
        paradigmRule.GrilleApp = asaGrille ' asaWrapping, allWindowInfo, etc.

        'Now do something with the Paradigm Rule Variables!
        Dim glassConfig As String = String.Empty
        Dim match As Boolean = True
        If match Then
            glassConfig = "1"
            QV_Value = glassConfig
            AddHistoryLogEntryStandardValueRule(14136, QV_Value, AssemblyID, -1, PartID, -1, BomHistoryActions.AssignValue, BomHistoryTargets.Part, "1")
        End If

        Return QV_Value

    End Function
    ''' <summary>
    ''' Case 30 uses two assembly lists that share no ID, so at most one rule fires. An assembly in
    ''' neither list, for example 14, gets the empty string and no history entry.
    ''' </summary>
    Private Function GetWindowPartValue_Case30(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim asaGrille As AGrilleApp
        Dim paradigmRule As BOMRule
        Dim targetWindow As AWindow
        Dim avsParentWrapping As MIREVELWrapping
        Dim QV_Value As String = String.Empty

        'Assign the AWindow
        targetWindow = SourceWindow

        'Get the ASAParentWrapping
        avsParentWrapping = Nothing
        asaGrille = Nothing
        avsParentWrapping = targetWindow.ParentWrapping
        asaGrille = targetWindow.Grilleapp

        'Paradigm BOM Rule
        'Save typing...just copy these to your code and use them.  They're the most common ones.
        paradigmRule = New BOMRule
        paradigmRule.Window = targetWindow
        paradigmRule.Wrapping = avsParentWrapping ' you may want change these to the 
        paradigmRule.GrilleApp = asaGrille ' asaWrapping, allWindowInfo, etc.

        'Now do something with the Paradigm Rule Variables!
        Dim glassConfig As String = String.Empty
        Dim match As Boolean
        ' This list is not in numeric order, and 79 sits at the end. Read the whole line before
        ' adding or removing an ID.
        match = AssemblyID = 15 OrElse AssemblyID = 16 OrElse AssemblyID = 29 OrElse AssemblyID = 48 OrElse AssemblyID = 49 OrElse AssemblyID = 80 OrElse AssemblyID = 125 OrElse AssemblyID = 79
        If match Then
            glassConfig = "3"
            QV_Value = glassConfig
            AddHistoryLogEntryStandardValueRule(32709, QV_Value, AssemblyID, -1, PartID, -1, BomHistoryActions.AssignValue, BomHistoryTargets.Part, "3")
        End If
        ' If an ID were ever added to both lists, this later rule would win and "2" would be
        ' returned, with two history entries written.
        match = AssemblyID = 13 OrElse AssemblyID = 124
        If match Then
            glassConfig = "2"
            QV_Value = glassConfig
            AddHistoryLogEntryStandardValueRule(32710, QV_Value, AssemblyID, -1, PartID, -1, BomHistoryActions.AssignValue, BomHistoryTargets.Part, "2")
        End If

        Return QV_Value

    End Function
    ''' <summary>
    ''' Case 31 always returns "12" and logs under 50970.
    ''' </summary>
    Private Function GetWindowPartValue_Case31(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim asaGrille As AGrilleApp
        Dim paradigmRule As BOMRule
        Dim targetWindow As AWindow
        Dim avsParentWrapping As MIREVELWrapping
        Dim QV_Value As String = String.Empty

        'Assign the AWindow
        targetWindow = SourceWindow

        'Get the ASAParentWrapping
        avsParentWrapping = Nothing
        asaGrille = Nothing
        avsParentWrapping = targetWindow.ParentWrapping
        asaGrille = targetWindow.Grilleapp

        'Paradigm BOM Rule
        'Save typing...just copy these to your code and use them.  They're the most common ones.
        paradigmRule = New BOMRule
        paradigmRule.Window = targetWindow
        paradigmRule.Wrapping = avsParentWrapping ' you may want change these to the 
        paradigmRule.GrilleApp = asaGrille ' asaWrapping, allWindowInfo, etc.

        'Now do something with the Paradigm Rule Variables!
        Dim glassConfig As String = String.Empty
        Dim match As Boolean = True
        If match Then
            glassConfig = "12"
            QV_Value = glassConfig
            AddHistoryLogEntryStandardValueRule(50970, QV_Value, AssemblyID, -1, PartID, -1, BomHistoryActions.AssignValue, BomHistoryTargets.Part, "12")
        End If

        Return QV_Value

    End Function

    ' The following methods are used to calculate the values of selected BOM Instructions from the 
    ' GetPartInstructionValue method of the NonCS_BillOfMaterials class. 
    Public Overrides Function GetPartInstructionValue(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer) As String
        ' Assigning to the function name sets the return value. Any path that does not reach a
        ' case below returns the empty string.
        GetPartInstructionValue = String.Empty

        ' Every per-instruction method reads members of SourceWindow, so this guard must stay
        ' ahead of the Select Case.
        If SourceWindow Is Nothing Then Return GetPartInstructionValue

        ' An InstructionID with no case here returns the empty string rather than raising an
        ' error.
        Select Case InstructionID
            Case 1123
                GetPartInstructionValue = GetWindowPartInstructionValue_Case1123(SourceWindow, AssemblyID, PartID, InstructionID)
            Case 1107
                GetPartInstructionValue = GetWindowPartInstructionValue_Case1107(SourceWindow, AssemblyID, PartID, InstructionID)
            Case 647
                GetPartInstructionValue = GetWindowPartInstructionValue_Case647(SourceWindow, AssemblyID, PartID, InstructionID)
            Case 15
                GetPartInstructionValue = GetWindowPartInstructionValue_Case15(SourceWindow, AssemblyID, PartID, InstructionID)
            Case 991
                GetPartInstructionValue = GetWindowPartInstructionValue_Case991(SourceWindow, AssemblyID, PartID, InstructionID)
            Case 994
                GetPartInstructionValue = GetWindowPartInstructionValue_Case994(SourceWindow, AssemblyID, PartID, InstructionID)
            Case 753
                GetPartInstructionValue = GetWindowPartInstructionValue_Case753(SourceWindow, AssemblyID, PartID, InstructionID)
            Case 267
                GetPartInstructionValue = GetWindowPartInstructionValue_Case267(SourceWindow, AssemblyID, PartID, InstructionID)
            Case 975
                GetPartInstructionValue = GetWindowPartInstructionValue_Case975(SourceWindow, AssemblyID, PartID, InstructionID)
            Case 969
                GetPartInstructionValue = GetWindowPartInstructionValue_Case969(SourceWindow, AssemblyID, PartID, InstructionID)
            Case 904
                GetPartInstructionValue = GetWindowPartInstructionValue_Case904(SourceWindow, AssemblyID, PartID, InstructionID)
            Case 656
                GetPartInstructionValue = GetWindowPartInstructionValue_Case656(SourceWindow, AssemblyID, PartID, InstructionID)
            Case 1039
                GetPartInstructionValue = GetWindowPartInstructionValue_Case1039(SourceWindow, AssemblyID, PartID, InstructionID)
            Case 417
                GetPartInstructionValue = GetWindowPartInstructionValue_Case417(SourceWindow, AssemblyID, PartID, InstructionID)
            Case 1046
                GetPartInstructionValue = GetWindowPartInstructionValue_Case1046(SourceWindow, AssemblyID, PartID, InstructionID)
            Case 1047
                GetPartInstructionValue = GetWindowPartInstructionValue_Case1047(SourceWindow, AssemblyID, PartID, InstructionID)
            Case 1106
                GetPartInstructionValue = GetWindowPartInstructionValue_Case1106(SourceWindow, AssemblyID, PartID, InstructionID)
            Case 1055
                GetPartInstructionValue = GetWindowPartInstructionValue_Case1055(SourceWindow, AssemblyID, PartID, InstructionID)
            Case 803
                GetPartInstructionValue = GetWindowPartInstructionValue_Case803(SourceWindow, AssemblyID, PartID, InstructionID)
            Case 628
                GetPartInstructionValue = GetWindowPartInstructionValue_Case628(SourceWindow, AssemblyID, PartID, InstructionID)
        End Select

    End Function

    Private Function GetWindowPartInstructionValue_Case1123(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer) As String
        Dim asaGrille As AGrilleApp
        Dim paradigmRule As BOMRule
        Dim targetWindow As AWindow
        Dim avsParentWrapping As MIREVELWrapping
        Dim QV_Value As String = String.Empty

        'Assign the AWindow
        targetWindow = SourceWindow

        'Get the ASAParentWrapping
        avsParentWrapping = Nothing
        asaGrille = Nothing
        avsParentWrapping = targetWindow.ParentWrapping
        asaGrille = targetWindow.Grilleapp

        'Paradigm BOM Rule
        'Save typing...just copy these to your code and use them.  They're the most common ones.
        paradigmRule = New BOMRule
        paradigmRule.Window = targetWindow
        paradigmRule.Wrapping = avsParentWrapping ' you may want change these to the 
        paradigmRule.GrilleApp = asaGrille ' asaWrapping, allWindowInfo, etc.

        'Now do something with the GridleApp Variables!!!
        Dim QV_IV_Value As String = String.Empty
        ' Case 1123 always calls the custom routine. The routine is chosen by the name string, and
        ' the same string is repeated in the log entry, so both must be renamed together.
        Dim bomLrAttribs As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID, PartID)
        Dim match As Boolean = True
        If match Then
            QV_IV_Value = CustomBOMValue("GetCardinalGlassDescription", New CustomBOMValueParam(bomLrAttribs))
            QV_Value = QV_IV_Value
            AddHistoryLogEntryCustomFunctionRule(88242, QV_Value, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AssignValue, BomHistoryTargets.Instruction, "GetCardinalGlassDescription")
        End If

        Return QV_Value

    End Function
    Private Function GetWindowPartInstructionValue_Case1107(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer) As String
        Dim asaGrille As AGrilleApp
        Dim paradigmRule As BOMRule
        Dim targetWindow As AWindow
        Dim avsParentWrapping As MIREVELWrapping
        Dim QV_Value As String = String.Empty

        'Assign the AWindow
        targetWindow = SourceWindow

        'Get the ASAParentWrapping
        avsParentWrapping = Nothing
        asaGrille = Nothing
        avsParentWrapping = targetWindow.ParentWrapping
        asaGrille = targetWindow.Grilleapp

        'Paradigm BOM Rule
        'Save typing...just copy these to your code and use them.  They're the most common ones.
        paradigmRule = New BOMRule
        paradigmRule.Window = targetWindow
        paradigmRule.Wrapping = avsParentWrapping ' you may want change these to the 
        paradigmRule.GrilleApp = asaGrille ' asaWrapping, allWindowInfo, etc.

        'Now do something with the GridleApp Variables!!!
        Dim QV_IV_Value As String = String.Empty
        ' This follows the same pattern as case 1123, with a different routine name and log number
        ' 84672.
        Dim bomLrAttribs As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID, PartID)
        Dim match As Boolean = True
        If match Then
            QV_IV_Value = CustomBOMValue("GetGlassSizeCardinalPurchaseDescription", New CustomBOMValueParam(bomLrAttribs))
            QV_Value = QV_IV_Value
            AddHistoryLogEntryCustomFunctionRule(84672, QV_Value, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AssignValue, BomHistoryTargets.Instruction, "GetGlassSizeCardinalPurchaseDescription")
        End If

        Return QV_Value

    End Function
    Private Function GetWindowPartInstructionValue_Case647(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer) As String
        Dim asaGrille As AGrilleApp
        Dim paradigmRule As BOMRule
        Dim targetWindow As AWindow
        Dim avsParentWrapping As MIREVELWrapping
        Dim QV_Value As String = String.Empty

        'Assign the AWindow
        targetWindow = SourceWindow

        'Get the ASAParentWrapping
        avsParentWrapping = Nothing
        asaGrille = Nothing
        avsParentWrapping = targetWindow.ParentWrapping
        asaGrille = targetWindow.Grilleapp

        'Paradigm BOM Rule
        'Save typing...just copy these to your code and use them.  They're the most common ones.
        paradigmRule = New BOMRule
        paradigmRule.Window = targetWindow
        paradigmRule.Wrapping = avsParentWrapping ' you may want change these to the 
        paradigmRule.GrilleApp = asaGrille ' asaWrapping, allWindowInfo, etc.

        'Now do something with the GridleApp Variables!!!
        Dim QV_IV_Value As String = String.Empty
        Dim match As Boolean
        ' Case 647 returns the cover thermo cost only when the glazing answers allow it. Otherwise
        ' it returns the empty string and writes no log entry.
        Dim winInfo As New WindowInfo_WNPIV647(targetWindow)

        Dim bomLrAttribs As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID, PartID)
        ' The first argument matches the number logged below, and the fifth argument matches this
        ' instruction ID.
        paradigmRule.SetMainProperties(54557, 0, 0, 0, 647, 0)
        ' Not (A OrElse B) passes only for a non-awning whose door glazing method does not contain
        ' "Vent" in any casing. The IsNullOrEmpty test comes first, so IndexOf is never called on
        ' Nothing, and a blank answer counts as not containing "Vent". For example, "Vent Unit"
        ' and "vented" both fail, while "" passes.
        match = Not ((winInfo.iPType = ProductTypes.pkAwning) OrElse (Not String.IsNullOrEmpty(CSRuleVariableValue(paradigmRule, New RuleVariable("QV2_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Text, winInfo.QV2_DoorPanel_StandardGlazingMethodAnswer, RuleSections.Question, "Door Panel", "Standard Glazing Method"))) AndAlso CSRuleVariableValue(paradigmRule, New RuleVariable("QV2_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Text, winInfo.QV2_DoorPanel_StandardGlazingMethodAnswer, RuleSections.Question, "Door Panel", "Standard Glazing Method")).IndexOf("Vent", System.StringComparison.InvariantCultureIgnoreCase) >= 0))
        ' This is an exact text comparison. Only a method of exactly "Triple Sealed Unit" is
        ' excluded here.
        match = match AndAlso (CSRuleVariableValue(paradigmRule, New RuleVariable("QV2_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Text, winInfo.QV2_DoorPanel_StandardGlazingMethodAnswer, RuleSections.Question, "Door Panel", "Standard Glazing Method")) <> "Triple Sealed Unit")
        match = match AndAlso CSRuleVariableValue(paradigmRule, New RuleVariable("QV3_DoorPanel_StandardGlazingTypeAnswer", RuleVariableTypes.Text, winInfo.QV3_DoorPanel_StandardGlazingTypeAnswer, RuleSections.Question, "Door Panel", "Standard Glazing Type")) <> "Custom Door Glass"
        ' Awning products always reach this branch, because the test above rejects them. So
        ' awnings are judged on the sidelite answers and non-awnings on the door panel answers. A
        ' non-awning that fails the door checks stays unmatched, since the first line here
        ' requires an awning.
        If Not match Then
            match = (winInfo.iPType = ProductTypes.pkAwning) AndAlso (CSRuleVariableValue(paradigmRule, New RuleVariable("QV5_SidelitePanel_SideliteStandardGlazingMethodAnswer", RuleVariableTypes.Text, winInfo.QV5_SidelitePanel_SideliteStandardGlazingMethodAnswer, RuleSections.Question, "Sidelite Panel", "Sidelite Standard Glazing Method")) <> "Triple Sealed Unit")
            ' The double negation passes when the sidelite method is empty or lacks "Vent" in any
            ' casing. The empty check keeps IndexOf away from a Nothing value.
            match = match AndAlso Not (Not String.IsNullOrEmpty(CSRuleVariableValue(paradigmRule, New RuleVariable("QV5_SidelitePanel_SideliteStandardGlazingMethodAnswer", RuleVariableTypes.Text, winInfo.QV5_SidelitePanel_SideliteStandardGlazingMethodAnswer, RuleSections.Question, "Sidelite Panel", "Sidelite Standard Glazing Method"))) AndAlso CSRuleVariableValue(paradigmRule, New RuleVariable("QV5_SidelitePanel_SideliteStandardGlazingMethodAnswer", RuleVariableTypes.Text, winInfo.QV5_SidelitePanel_SideliteStandardGlazingMethodAnswer, RuleSections.Question, "Sidelite Panel", "Sidelite Standard Glazing Method")).IndexOf("Vent", System.StringComparison.InvariantCultureIgnoreCase) >= 0)
            ' The answer is compared with the literal exactly as written, so any change to the
            ' answer text must keep the two identical, character for character.
            match = match AndAlso CSRuleVariableValue(paradigmRule, New RuleVariable("QV6_SidelitePanel_SideliteStandardGlazingTypeAnswer", RuleVariableTypes.Text, winInfo.QV6_SidelitePanel_SideliteStandardGlazingTypeAnswer, RuleSections.Question, "Sidelite Panel", "Sidelite Standard Glazing Type")) <> "Custom Sidelite Glass "
        End If
        If match Then
            ' The routine is chosen by name, and the same name is written to the log. Renaming it
            ' means changing both strings.
            QV_IV_Value = CustomBOMValue("GetCoverThermoCost", New CustomBOMValueParam(bomLrAttribs))
            QV_Value = QV_IV_Value
            AddHistoryLogEntryCustomFunctionRule(54557, QV_Value, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AssignValue, BomHistoryTargets.Instruction, "GetCoverThermoCost")
        End If

        Return QV_Value

    End Function


End Class
