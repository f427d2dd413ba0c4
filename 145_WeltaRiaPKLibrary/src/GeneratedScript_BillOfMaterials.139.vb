' Each function works out the string value of one window assembly instruction by running its rules
' in a fixed order. Each matching rule overwrites the running value and logs a history entry under
' that rule's ID, so the last matching rule decides the result. Custom condition results are
' cached on the WindowInfo object through paired CFNotSet flags, so each condition runs at most
' once per object. Case262 picks one of two rule helpers by base product type and passes its empty
' starting value through that helper.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


#Region "Value Accumulator Functions"

    ''' <summary>
    ''' Starts from the value passed in as rc and returns it unchanged when no group matches. Two OR
    ''' groups of custom conditions run in turn, and the second overrides the first. Example: if
    ''' AcI532Chngw is false and AcI532Cstkw is true, rc becomes "RT". If AcI532Cwhng is then true,
    ''' rc becomes "LT" and both rule IDs, 57606 and 57607, are logged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case432_R66003(
        ByVal AssemblyID As Integer, 
        ByVal InstructionID As Integer, 
        ByVal rc As String, 
        ByVal oRule As BOMRule, 
        ByVal winProps As WindowInfo_WNAIV432, 
        ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sValueReturned As String = String.Empty
        ' The condition is run only while its NotSet flag is still set, and the flag is then
        ' cleared. Later calls with the same winProps reuse the cached result instead of calling
        ' CustomCondition again.
        If winProps.CFNotSet_AcI532Chngw Then
            winProps.CF_AcI532Chngw = CustomCondition("AcI532Chngw", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI532Chngw = False
        End If
        Dim bConditionResult As Boolean = winProps.CF_AcI532Chngw
        If Not bConditionResult Then
            ' AcI532Cstkw is checked only when AcI532Chngw is false, so OR short-circuiting also
            ' skips its first evaluation and caching.
            If winProps.CFNotSet_AcI532Cstkw Then
                winProps.CF_AcI532Cstkw = CustomCondition("AcI532Cstkw", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI532Cstkw = False
            End If
            bConditionResult = winProps.CF_AcI532Cstkw
        End If
        If bConditionResult Then
            sValueReturned = "RT"
            rc = sValueReturned
            Me.AddHistoryLogEntryStandardValueRule(57606, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.NoAction, BomHistoryTargets.ProductAssemblyString, "RT")
        End If
        ' This group is checked whether or not the "RT" group matched, which is why "LT" takes
        ' priority when both match.
        If winProps.CFNotSet_AcI532Cwhng Then
            winProps.CF_AcI532Cwhng = CustomCondition("AcI532Cwhng", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI532Cwhng = False
        End If
        bConditionResult = winProps.CF_AcI532Cwhng
        If Not bConditionResult Then
            If winProps.CFNotSet_AcI532Cwstk Then
                winProps.CF_AcI532Cwstk = CustomCondition("AcI532Cwstk", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI532Cwstk = False
            End If
            bConditionResult = winProps.CF_AcI532Cwstk
        End If
        If bConditionResult Then
            sValueReturned = "LT"
            rc = sValueReturned
            Me.AddHistoryLogEntryStandardValueRule(57607, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.NoAction, BomHistoryTargets.ProductAssemblyString, "LT")
        End If
        ' Returning rc rather than sValueReturned keeps the caller's incoming value when neither
        ' group matches.
        Return rc
    End Function

    ''' <summary>
    ''' Always seeds the value from the GetEndOfJambMachining custom function, then lets rules 51489
    ''' and 55247 override it in that order. Example: with sill type "Plywood Sill" and glazing
    ''' "Esquire Glass", the result passes through "Flush Cut" and ends as "Dado Cut.".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case625(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sReturnValue As String = String.Empty

        Dim oWindow As AWindow =  SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oApp = oWindow.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oApp

        Dim sResult As String = String.Empty
        Dim bRuleResult As Boolean

        Dim oWNAIV As New WindowInfo_WNAIV625(oWindow)
        Dim lookupAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' This rule has no condition, so the custom function result is always the starting value
        ' and is always logged as 51078.
        bRuleResult = True
        If bRuleResult Then
            sResult = CustomBOMValue("GetEndOfJambMachining", New CustomBOMValueParam(lookupAttributes))

            sReturnValue = sResult
            Me.AddHistoryLogEntryCustomFunctionRule(51078, sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.NoAction, BomHistoryTargets.ProductAssemblyString, "GetEndOfJambMachining")
        End If
        ' The rule is reset with the ID of the rule about to be tested, the same ID later written
        ' to history, before CSRuleVariableValue reads the question value through it.
        oRule.SetMainProperties(51489, 0, 625, 0, 0, 0)
        ' Two comparisons form an OR on the Frame sill type answer. The second lookup runs only
        ' when the answer is not "Handicapped".
        bRuleResult = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.QuestionValue, oWNAIV.QV2_Frame_SillTypeAnswer, 0, "Frame", "Sill Type")) = "Handicapped"
        If Not bRuleResult Then
            bRuleResult = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.QuestionValue, oWNAIV.QV2_Frame_SillTypeAnswer, 0, "Frame", "Sill Type")) = "Plywood Sill"
        End If
        If bRuleResult Then
            sResult = "Flush Cut"

            sReturnValue = sResult
            Me.AddHistoryLogEntryStandardValueRule(51489, sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.NoAction, BomHistoryTargets.ProductAssemblyString, "Flush Cut")
        End If
        ' Checked even after a sill match, so an "Esquire Glass" glazing answer replaces "Flush
        ' Cut".
        oRule.SetMainProperties(55247, 0, 625, 0, 0, 0)
        bRuleResult = CSRuleVariableValue(oRule, New RuleVariable("QV4_DoorPanel_StandardGlazingTypeAnswer", RuleVariableTypes.QuestionValue, oWNAIV.QV4_DoorPanel_StandardGlazingTypeAnswer, 0, "Door Panel", "Standard Glazing Type")) = "Esquire Glass"
        If bRuleResult Then
            sResult = "Dado Cut."

            sReturnValue = sResult
            Me.AddHistoryLogEntryStandardValueRule(55247, sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.NoAction, BomHistoryTargets.ProductAssemblyString, "Dado Cut.")
        End If
        Return sReturnValue
    End Function

    ''' <summary>
    ''' Has one unconditional rule, so it always returns "BRICK PREP" and logs rule 8074. No window
    ''' data affects the result.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case239(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sReturnValue As String = String.Empty

        Dim oWindow As AWindow =  SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oApp = oWindow.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oApp

        Dim sResult As String = String.Empty
        Dim bRuleResult As Boolean

        bRuleResult = True
        If bRuleResult Then
            sResult = "BRICK PREP"

            sReturnValue = sResult
            Me.AddHistoryLogEntryStandardValueRule(8074, sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.NoAction, BomHistoryTargets.ProductAssemblyString, "BRICK PREP")
        End If
        Return sReturnValue
    End Function

    ''' <summary>
    ''' Returns the current string answer to the Frame question "Prep for brick dimension" and logs
    ''' it as a virtual function rule with rule 44548. The value is passed through as read.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case540(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sReturnValue As String = String.Empty

        Dim oWindow As AWindow =  SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oApp = oWindow.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oApp

        Dim sResult As String = String.Empty
        Dim bRuleResult As Boolean

        Dim lookupAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        bRuleResult = True
        If bRuleResult Then
            sResult = GetWindowQuestionCurrentStringValue(lookupAttributes, "Frame", "Prep for brick dimension")
            
            sReturnValue = sResult
            Me.AddHistoryLogEntryVirtualFunctionRule(44548, sReturnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.NoAction, BomHistoryTargets.ProductAssemblyString, "Get Question String Value (Window)", "Frame", "Prep for brick dimension")
        End If
        Return sReturnValue
    End Function

    ''' <summary>
    ''' The two tests are exact opposites, so exactly one helper runs each call and its result is
    ''' returned. Example: a base type of "Double Sliding" contains "sliding" when case is ignored,
    ''' so it goes to R69323.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case262(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sReturnValue As String = String.Empty

        Dim oWindow As AWindow =  SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oApp = oWindow.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oApp

        Dim bRuleResult As Boolean
        Dim oWNAIV As New WindowInfo_WNAIV262(oWindow)
        ' The outer Not sends a null or empty base type, and any type without "sliding", to
        ' R69322.
        bRuleResult = Not (Not String.IsNullOrEmpty(oWNAIV.sBasePType) AndAlso oWNAIV.sBasePType.IndexOf("sliding", System.StringComparison.InvariantCultureIgnoreCase) >= 0)
        If bRuleResult Then
            sReturnValue = GetWindowInstructionValue_Case262_R69322(AssemblyID, InstructionID, sReturnValue, oRule, oWNAIV)
        End If
        ' IsNullOrEmpty is checked first so IndexOf is never called on a Nothing base type.
        bRuleResult = Not String.IsNullOrEmpty(oWNAIV.sBasePType) AndAlso oWNAIV.sBasePType.IndexOf("sliding", System.StringComparison.InvariantCultureIgnoreCase) >= 0
        If bRuleResult Then
            sReturnValue = GetWindowInstructionValue_Case262_R69323(AssemblyID, InstructionID, sReturnValue, oRule, oWNAIV)
        End If
        Return sReturnValue
    End Function
#End Region

End Class
