' Works out the part value string for single parts of a window assembly's bill of materials, with
' one function per part-value case. Each case builds a BOMRule around the window, its wrapping and
' its grille application. It then applies its rules in a fixed order: a rule whose condition holds
' either overwrites the running value or adds a constant to it, and writes a history entry under
' its own rule id. Case390 passes the running string through nested rule functions that branch on
' assembly id, series id, configuration text and question answers. Before a rule reads a question
' answer through CSRuleVariableValue, SetMainProperties stamps the shared BOMRule with that rule's
' id.
Imports System.Math
Imports System.Reflection

Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Main Script Driven BOM Functions - called for each part in assembly BOMs"

    ''' <summary>
    ''' Case394 always returns ".5". Its only rule is unconditional, so the window affects nothing
    ''' here except the history entry that gets written.
    ''' </summary>
    Private Function GetWindowPartValue_Case394( _
    ByVal SourceWindow As WeltaRia.AWindow, _
    ByVal AssemblyID As Integer, _
    ByVal PartID As Integer) As String

        ' sRuleCheck holds the value the case returns. It would stay empty only if no rule fired,
        ' but the first rule of this case always fires.
        Dim sRuleCheck As String = String.Empty
        Dim oWin As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        ' SourceWindow is dereferenced here without a check, so callers must pass a window. Its
        ' wrapping and grille application are copied onto oRule so the rule object carries the
        ' full window context.
        oWrapping = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp
        Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sReturnValue As String = String.Empty
        Dim bContinue As Boolean = True

        ' bContinue is set to True just above, so this block always runs.
        If bContinue Then
            sReturnValue = ".5"
            sRuleCheck = sReturnValue
            ' The history entry records the rule id, the value now held, the assembly and part
            ' ids, a SetValue action on the part value, and the literal the rule applied.
            Call AddHistoryLogEntryStandardValueRule(66329, sRuleCheck, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.PartValue, ".5")
        End If

        Return sRuleCheck
    End Function 'GetWindowPartValue_Case394
    ''' <summary>
    ''' Case395 always returns "1", logged under rule 66346. No window data changes the result.
    ''' </summary>
    Private Function GetWindowPartValue_Case395( _
    ByVal SourceWindow As WeltaRia.AWindow, _
    ByVal AssemblyID As Integer, _
    ByVal PartID As Integer) As String

        ' Same setup as the other cases. oRule gets the window, wrapping and grille application
        ' even though this case asks no question.
        Dim sRuleCheck As String = String.Empty
        Dim oWin As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp
        Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sReturnValue As String = String.Empty
        Dim bContinue As Boolean = True

        If bContinue Then
            sReturnValue = "1"
            sRuleCheck = sReturnValue
            Call AddHistoryLogEntryStandardValueRule(66346, sRuleCheck, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.PartValue, "1")
        End If

        Return sRuleCheck
    End Function 'GetWindowPartValue_Case395
    ''' <summary>
    ''' Case396 starts at "1" and replaces it with "2" when the lock type answer is "Lift &amp;
    ''' Slide Handle". Because the second rule overwrites rather than adds, its result wins whenever
    ''' it fires.
    ''' </summary>
    Private Function GetWindowPartValue_Case396( _
    ByVal SourceWindow As WeltaRia.AWindow, _
    ByVal AssemblyID As Integer, _
    ByVal PartID As Integer) As String

        Dim sRuleCheck As String = String.Empty
        Dim oWin As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp
        Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sReturnValue As String = String.Empty
        ' The window wrapper supplies the lock type answer that is handed to CSRuleVariableValue
        ' below.
        Dim WinProperties As WindowInfo_WNPV396 = New WindowInfo_WNPV396(oWin)
        Dim bContinue As Boolean = True

        If bContinue Then
            ' This is the default value, which is kept when the lock type rule does not match.
            sReturnValue = "1"
            sRuleCheck = sReturnValue
            Call AddHistoryLogEntryStandardValueRule(66422, sRuleCheck, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.PartValue, "1")
        End If

        ' Rule id 86343 is the same id the lock type rule logs under, so oRule is stamped with it
        ' before the answer is read.
        Call oRule.SetMainProperties(86343, 0, 0, 396, 0, 0)

        ' Any answer other than "Lift & Slide Handle" leaves the value at "1".
        bContinue = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", ScriptUtilities_2014.RuleVariableTypes.AnswerVariable, WinProperties.QV2_Hardware_LockTypeAnswer, ScriptUtilities_2014.RuleSections.Frame, "Hardware", "Lock Type")) = "Lift & Slide Handle")
        If bContinue Then
            sReturnValue = "2"
            sRuleCheck = sReturnValue
            Call AddHistoryLogEntryStandardValueRule(86343, sRuleCheck, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.PartValue, "2")
        End If

        Return sRuleCheck
    End Function 'GetWindowPartValue_Case396
    ''' <summary>
    ''' Case387 always returns "1", recorded as rule 62417.
    ''' </summary>
    Private Function GetWindowPartValue_Case387( _
    ByVal SourceWindow As WeltaRia.AWindow, _
    ByVal AssemblyID As Integer, _
    ByVal PartID As Integer) As String

        Dim sRuleCheck As String = String.Empty
        Dim oWin As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp
        Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sReturnValue As String = String.Empty
        Dim bContinue As Boolean = True

        If bContinue Then
            sReturnValue = "1"
            sRuleCheck = sReturnValue
            Call AddHistoryLogEntryStandardValueRule(62417, sRuleCheck, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.PartValue, "1")
        End If

        Return sRuleCheck
    End Function 'GetWindowPartValue_Case387
    ''' <summary>
    ''' Case388 always returns "1", recorded as rule 62418.
    ''' </summary>
    Private Function GetWindowPartValue_Case388( _
    ByVal SourceWindow As WeltaRia.AWindow, _
    ByVal AssemblyID As Integer, _
    ByVal PartID As Integer) As String

        Dim sRuleCheck As String = String.Empty
        Dim oWin As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp
        Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sReturnValue As String = String.Empty
        Dim bContinue As Boolean = True

        If bContinue Then
            sReturnValue = "1"
            sRuleCheck = sReturnValue
            Call AddHistoryLogEntryStandardValueRule(62418, sRuleCheck, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.PartValue, "1")
        End If

        Return sRuleCheck
    End Function 'GetWindowPartValue_Case388
    ''' <summary>
    ''' Case389 always returns "1", recorded as rule 62419.
    ''' </summary>
    Private Function GetWindowPartValue_Case389( _
    ByVal SourceWindow As WeltaRia.AWindow, _
    ByVal AssemblyID As Integer, _
    ByVal PartID As Integer) As String

        Dim sRuleCheck As String = String.Empty
        Dim oWin As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp
        Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sReturnValue As String = String.Empty
        Dim bContinue As Boolean = True

        If bContinue Then
            sReturnValue = "1"
            sRuleCheck = sReturnValue
            Call AddHistoryLogEntryStandardValueRule(62419, sRuleCheck, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.PartValue, "1")
        End If

        Return sRuleCheck
    End Function 'GetWindowPartValue_Case389
    ''' <summary>
    ''' Case385 always returns "1", recorded as rule 62420.
    ''' </summary>
    Private Function GetWindowPartValue_Case385( _
    ByVal SourceWindow As WeltaRia.AWindow, _
    ByVal AssemblyID As Integer, _
    ByVal PartID As Integer) As String

        Dim sRuleCheck As String = String.Empty
        Dim oWin As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp
        Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sReturnValue As String = String.Empty
        Dim bContinue As Boolean = True

        If bContinue Then
            sReturnValue = "1"
            sRuleCheck = sReturnValue
            Call AddHistoryLogEntryStandardValueRule(62420, sRuleCheck, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.PartValue, "1")
        End If

        Return sRuleCheck
    End Function 'GetWindowPartValue_Case385
    ''' <summary>
    ''' Case390 starts every part at "0" and then applies its rules in order. Each rule either sets
    ''' the value or passes it to nested rule functions that return an updated value. Example:
    ''' assembly 14, series 1, with a configuration containing "Sliding", goes from "0" to "120".
    ''' Series 1 skips both series branches, the configuration text skips the third branch, and
    ''' assembly 14 is neither 21 nor 213.
    ''' </summary>
    Private Function GetWindowPartValue_Case390( _
    ByVal SourceWindow As WeltaRia.AWindow, _
    ByVal AssemblyID As Integer, _
    ByVal PartID As Integer) As String

        Dim sRuleCheck As String = String.Empty
        Dim oWin As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        Dim oParent As WeltaRia.AWindowset = Nothing
        oWrapping = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp
        ' Only this case reads the parent window set, and it does so to build WSProperties for the
        ' nested rules.
        oParent = oWin.ParentWindowset
        Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sReturnValue As String = String.Empty
        ' These wrappers are built once and passed unchanged to every nested rule function, so
        ' each one reads the same window, window set and grille application data.
        Dim GAProperties As GrilleAppInfo_WNPV390 = New GrilleAppInfo_WNPV390(oGrilleApp)
        Dim WinProperties As WindowInfo_WNPV390 = New WindowInfo_WNPV390(oWin)
        Dim WSProperties As WindowSetInfo_WNPV390 = New WindowSetInfo_WNPV390(oParent)
        Dim aAttributes As BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        Dim bContinue As Boolean = True

        If bContinue Then
            ' This is the base value for every assembly. The additive nested rules build on it.
            sReturnValue = "0"
            sRuleCheck = sReturnValue
            Call AddHistoryLogEntryStandardValueRule(69427, sRuleCheck, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.PartValue, "0")
        End If

        ' Assembly 14 replaces the base with "120". This is a set, not an add, and anything added
        ' later starts from 120.
        bContinue = (AssemblyID = 14)
        If bContinue Then
            sReturnValue = "120"
            sRuleCheck = sReturnValue
            Call AddHistoryLogEntryStandardValueRule(62746, sRuleCheck, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.SetValue, NonCS_BillOfMaterials.BomHistoryTargets.PartValue, "120")
        End If

        ' Series 18 goes through R83629, which only acts for assemblies 126 and 129 and adds onto
        ' whatever value is held at this point.
        bContinue = (WinProperties.iSeriesID = 18)
        If bContinue Then
            sRuleCheck = GetWindowPartValue_Case390_R83629(AssemblyID, PartID, sRuleCheck, oRule, GAProperties, WinProperties, WSProperties, aAttributes)
        End If

        ' The IsNullOrEmpty test comes before IndexOf so that a missing base type makes the
        ' condition false instead of throwing. The explicit series 18 exclusion means this branch
        ' and the series 18 branch never both run.
        bContinue = (WinProperties.iSeriesID <> 1) AndAlso Not (WinProperties.iSeriesID = 18) AndAlso Not String.IsNullOrEmpty(WinProperties.sBasePType) AndAlso WinProperties.sBasePType.IndexOf("Sliding", System.StringComparison.InvariantCultureIgnoreCase) >= 0
        If bContinue Then
            sRuleCheck = GetWindowPartValue_Case390_R67688(AssemblyID, PartID, sRuleCheck, oRule, GAProperties, WinProperties, WSProperties, aAttributes)
        End If

        ' The negation makes this true when the configuration text is empty or does not contain
        ' "Sliding". Windows with no configuration text therefore take this branch.
        bContinue = String.IsNullOrEmpty(WinProperties.sPConf) OrElse WinProperties.sPConf.IndexOf("Sliding", System.StringComparison.InvariantCultureIgnoreCase) < 0
        If bContinue Then
            ' Both rules run in turn, and the second receives the value the first returned, so
            ' their order matters.
            sRuleCheck = GetWindowPartValue_Case390_R70354(AssemblyID, PartID, sRuleCheck, oRule, GAProperties, WinProperties, WSProperties, aAttributes)
            sRuleCheck = GetWindowPartValue_Case390_R80715(AssemblyID, PartID, sRuleCheck, oRule, GAProperties, WinProperties, WSProperties, aAttributes)
        End If

        ' Rule id 69417 matches the rule function called below. oRule is stamped with it before
        ' the brickmould answer is read.
        Call oRule.SetMainProperties(69417, 0, 0, 0, 0, 0)

        ' The check applies only to assemblies 21 and 213, and the answer must not be "Nail Fin
        ' Only", "None" or "Unanswered". AndAlso short-circuits, so for any other assembly
        ' CSRuleVariableValue is never called. For 21 or 213 the answer is fetched again for each
        ' comparison.
        bContinue = (AssemblyID = 21 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV16_Frame_BrickmouldorNailFinAnswer", ScriptUtilities_2014.RuleVariableTypes.AnswerVariable, WinProperties.QV16_Frame_BrickmouldorNailFinAnswer, ScriptUtilities_2014.RuleSections.Frame, "Frame", "Brickmould or Nail Fin")) <> "Nail Fin Only" AndAlso Not (CSRuleVariableValue(oRule, New RuleVariable("QV16_Frame_BrickmouldorNailFinAnswer", ScriptUtilities_2014.RuleVariableTypes.AnswerVariable, WinProperties.QV16_Frame_BrickmouldorNailFinAnswer, ScriptUtilities_2014.RuleSections.Frame, "Frame", "Brickmould or Nail Fin")) = "None") AndAlso Not (CSRuleVariableValue(oRule, New RuleVariable("QV16_Frame_BrickmouldorNailFinAnswer", ScriptUtilities_2014.RuleVariableTypes.AnswerVariable, WinProperties.QV16_Frame_BrickmouldorNailFinAnswer, ScriptUtilities_2014.RuleSections.Frame, "Frame", "Brickmould or Nail Fin")) = "Unanswered")) OrElse (AssemblyID = 213 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV16_Frame_BrickmouldorNailFinAnswer", ScriptUtilities_2014.RuleVariableTypes.AnswerVariable, WinProperties.QV16_Frame_BrickmouldorNailFinAnswer, ScriptUtilities_2014.RuleSections.Frame, "Frame", "Brickmould or Nail Fin")) <> "Nail Fin Only" AndAlso Not (CSRuleVariableValue(oRule, New RuleVariable("QV16_Frame_BrickmouldorNailFinAnswer", ScriptUtilities_2014.RuleVariableTypes.AnswerVariable, WinProperties.QV16_Frame_BrickmouldorNailFinAnswer, ScriptUtilities_2014.RuleSections.Frame, "Frame", "Brickmould or Nail Fin")) = "None") AndAlso Not (CSRuleVariableValue(oRule, New RuleVariable("QV16_Frame_BrickmouldorNailFinAnswer", ScriptUtilities_2014.RuleVariableTypes.AnswerVariable, WinProperties.QV16_Frame_BrickmouldorNailFinAnswer, ScriptUtilities_2014.RuleSections.Frame, "Frame", "Brickmould or Nail Fin")) = "Unanswered"))
        If bContinue Then
            sRuleCheck = GetWindowPartValue_Case390_R69417(AssemblyID, PartID, sRuleCheck, oRule, GAProperties, WinProperties, WSProperties, aAttributes)
        End If

        ' The result is whatever the last rule that fired left behind. It is "0" if only the base
        ' rule applied.
        Return sRuleCheck
    End Function 'GetWindowPartValue_Case390
#End Region

#Region "BOMRule Processing Functions - Called only from Window Rule cases, nested at least once in the main Script driven functions"

    ''' <summary>
    ''' R83629 routes by assembly: 126 goes to R83617 and 129 goes to R83618. Both tests compare the
    ''' same id for equality, so at most one runs, and any other assembly returns rc unchanged.
    ''' </summary>
    Private Function GetWindowPartValue_Case390_R83629(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390 _
        , ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim bContinue As Boolean = (AssemblyID = 126)
        If bContinue Then
            rc = GetWindowPartValue_Case390_R83617(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If

        bContinue = (AssemblyID = 129)
        If bContinue Then
            rc = GetWindowPartValue_Case390_R83618(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If

        Return rc
    End Function 'GetWindowPartValue_Case390_R83629
    ''' <summary>
    ''' R83617 adds 90, then 120 and 240 for series 18, then 30, then 30 more for a complete door.
    ''' Starting from "0", this gives 90, 210, 450, 480, or 510 with a complete door. The series
    ''' test always holds when the function is reached through Case390, which only calls R83629 for
    ''' series 18.
    ''' </summary>
    Private Function GetWindowPartValue_Case390_R83617(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390 _
        , ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' dSum and dValue are Single. Whole-number sums like these stay exact, and each add reuses
        ' the variables.
        Dim dSum As Single = 0
        Dim dValue As Single = 0
        Dim sValue As String = String.Empty
        Dim bContinue As Boolean = True
        ' This block always runs. FormatAsSingle parses rc into dSum. If rc is numeric, the
        ' constant is added and the total written back through SingleToString. If the constant
        ' fails to parse, the constant replaces the total.
        If bContinue Then
            sValue = "90"
            If FormatAsSingle(rc, dSum) Then
                If FormatAsSingle(sValue, dValue) Then
                    dSum += dValue
                    rc = SingleToString(dSum)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "83604", "add to")
            End If
            ' The entry is written in every outcome, numeric or not. It records rc as it now
            ' stands along with the literal "90".
            Call AddHistoryLogEntryStandardValueRule(83604, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddTo, NonCS_BillOfMaterials.BomHistoryTargets.PartValue, "90")
        End If

        ' Both series 18 additions run in order, each building on the value the previous one
        ' returned.
        bContinue = (winProps.iSeriesID = 18)
        If bContinue Then
            rc = GetWindowPartValue_Case390_R83606(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
            rc = GetWindowPartValue_Case390_R83609(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If

        ' This 30 is added unconditionally after the series additions.
        bContinue = True
        If bContinue Then
            sValue = "30"
            If FormatAsSingle(rc, dSum) Then
                If FormatAsSingle(sValue, dValue) Then
                    dSum += dValue
                    rc = SingleToString(dSum)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "83611", "add to")
            End If
            Call AddHistoryLogEntryStandardValueRule(83611, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddTo, NonCS_BillOfMaterials.BomHistoryTargets.PartValue, "30")
        End If

        ' Rule id 83615 matches R83615, which is called just below. oRule is stamped with it
        ' before the complete-door answer is read.
        Call oRule.SetMainProperties(83615, 0, 0, 0, 0, 0)

        ' Only the exact answer "Complete Door (2 Sets of Panel)" adds the extra 30. Any other
        ' answer returns rc as it stands.
        bContinue = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_CompleteDoorAnswer", ScriptUtilities_2014.RuleVariableTypes.AnswerVariable, winProps.QV2_Frame_CompleteDoorAnswer, ScriptUtilities_2014.RuleSections.Frame, "Frame", "Complete Door")) = "Complete Door (2 Sets of Panel)")
        If bContinue Then
            rc = GetWindowPartValue_Case390_R83615(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If

        Return rc
    End Function 'GetWindowPartValue_Case390_R83617
    ''' <summary>
    ''' R83606 adds 120 to rc under rule 83607, using the same parse, add and fallback steps as the
    ''' other add rules. For example, "90" becomes "210".
    ''' </summary>
    Private Function GetWindowPartValue_Case390_R83606(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390 _
        , ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim dSum As Single = 0
        Dim dValue As Single = 0
        Dim sValue As String = String.Empty
        Dim bContinue As Boolean = True
        ' This block always runs. An empty rc becomes error text naming rule 83607, and a
        ' non-numeric rc is kept as is.
        If bContinue Then
            sValue = "120"
            If FormatAsSingle(rc, dSum) Then
                If FormatAsSingle(sValue, dValue) Then
                    dSum += dValue
                    rc = SingleToString(dSum)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "83607", "add to")
            End If
            Call AddHistoryLogEntryStandardValueRule(83607, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddTo, NonCS_BillOfMaterials.BomHistoryTargets.PartValue, "120")
        End If

        Return rc
    End Function 'GetWindowPartValue_Case390_R83606
    ''' <summary>
    ''' R83609 adds 240 under rule 83610. In the R83617 chain it follows R83606, so "210" becomes
    ''' "450".
    ''' </summary>
    Private Function GetWindowPartValue_Case390_R83609(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390 _
        , ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim dSum As Single = 0
        Dim dValue As Single = 0
        Dim sValue As String = String.Empty
        Dim bContinue As Boolean = True
        ' The history entry is logged whether or not the addition succeeded, with the value that
        ' resulted.
        If bContinue Then
            sValue = "240"
            If FormatAsSingle(rc, dSum) Then
                If FormatAsSingle(sValue, dValue) Then
                    dSum += dValue
                    rc = SingleToString(dSum)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "83610", "add to")
            End If
            Call AddHistoryLogEntryStandardValueRule(83610, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddTo, NonCS_BillOfMaterials.BomHistoryTargets.PartValue, "240")
        End If

        Return rc
    End Function 'GetWindowPartValue_Case390_R83609
    ''' <summary>
    ''' R83615 adds 30 under rule 83612 for complete doors. For example, "480" becomes "510".
    ''' </summary>
    Private Function GetWindowPartValue_Case390_R83615(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390 _
        , ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim dSum As Single = 0
        Dim dValue As Single = 0
        Dim sValue As String = String.Empty
        Dim bContinue As Boolean = True
        ' As in the other add rules, rc is read as a Single, the constant is added, and the result
        ' is written back as text.
        If bContinue Then
            sValue = "30"
            If FormatAsSingle(rc, dSum) Then
                If FormatAsSingle(sValue, dValue) Then
                    dSum += dValue
                    rc = SingleToString(dSum)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "83612", "add to")
            End If
            Call AddHistoryLogEntryStandardValueRule(83612, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddTo, NonCS_BillOfMaterials.BomHistoryTargets.PartValue, "30")
        End If

        Return rc
    End Function 'GetWindowPartValue_Case390_R83615
    ''' <summary>
    ''' R83618 adds 90, 120 and 180 unconditionally, then 45 for a complete door, then 30. Starting
    ''' from "0", this gives 90, 210, 390, then 435 for a complete door, and ends at 420 or 465.
    ''' </summary>
    Private Function GetWindowPartValue_Case390_R83618(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390 _
        , ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim dSum As Single = 0
        Dim dValue As Single = 0
        Dim sValue As String = String.Empty
        Dim bContinue As Boolean = True
        ' Each of the three additions below is logged under its own rule id: 83616, 83621 and
        ' 83623.
        If bContinue Then
            sValue = "90"
            If FormatAsSingle(rc, dSum) Then
                If FormatAsSingle(sValue, dValue) Then
                    dSum += dValue
                    rc = SingleToString(dSum)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "83616", "add to")
            End If
            Call AddHistoryLogEntryStandardValueRule(83616, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddTo, NonCS_BillOfMaterials.BomHistoryTargets.PartValue, "90")

            ' Each step reparses the rc left by the previous step. If rc was empty on entry, the
            ' first step turns it into error text and later steps see that text instead of a
            ' number.
            sValue = "120"
            If FormatAsSingle(rc, dSum) Then
                If FormatAsSingle(sValue, dValue) Then
                    dSum += dValue
                    rc = SingleToString(dSum)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "83621", "add to")
            End If
            Call AddHistoryLogEntryStandardValueRule(83621, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddTo, NonCS_BillOfMaterials.BomHistoryTargets.PartValue, "120")

            ' After this step the value is 390 greater than on entry, assuming rc was numeric.
            sValue = "180"
            If FormatAsSingle(rc, dSum) Then
                If FormatAsSingle(sValue, dValue) Then
                    dSum += dValue
                    rc = SingleToString(dSum)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "83623", "add to")
            End If
            Call AddHistoryLogEntryStandardValueRule(83623, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddTo, NonCS_BillOfMaterials.BomHistoryTargets.PartValue, "180")
        End If

        ' Rule id 83624 matches R83624, which is called just below. oRule is stamped with it
        ' before the complete-door answer is read.
        Call oRule.SetMainProperties(83624, 0, 0, 0, 0, 0)

        ' The complete-door answer here is the same window answer that R83617 checks. Only the
        ' exact text triggers the 45 addition.
        bContinue = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_CompleteDoorAnswer", ScriptUtilities_2014.RuleVariableTypes.AnswerVariable, winProps.QV2_Frame_CompleteDoorAnswer, ScriptUtilities_2014.RuleSections.Frame, "Frame", "Complete Door")) = "Complete Door (2 Sets of Panel)")
        If bContinue Then
            rc = GetWindowPartValue_Case390_R83624(AssemblyID, PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
        End If

        ' This 30 is added last and unconditionally, so it applies whether or not the
        ' complete-door addition ran.
        bContinue = True
        If bContinue Then
            sValue = "30"
            If FormatAsSingle(rc, dSum) Then
                If FormatAsSingle(sValue, dValue) Then
                    dSum += dValue
                    rc = SingleToString(dSum)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "83627", "add to")
            End If
            Call AddHistoryLogEntryStandardValueRule(83627, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddTo, NonCS_BillOfMaterials.BomHistoryTargets.PartValue, "30")
        End If

        Return rc
    End Function 'GetWindowPartValue_Case390_R83618
    ''' <summary>
    ''' R83624 adds 45 under rule 83625 for complete doors reached through the assembly 129 path.
    ''' For example, "390" becomes "435".
    ''' </summary>
    Private Function GetWindowPartValue_Case390_R83624(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390 _
        , ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim dSum As Single = 0
        Dim dValue As Single = 0
        Dim sValue As String = String.Empty
        Dim bContinue As Boolean = True
        ' This block always runs and follows the same parse, add and fallback steps, logging the
        ' result with the literal "45".
        If bContinue Then
            sValue = "45"
            If FormatAsSingle(rc, dSum) Then
                If FormatAsSingle(sValue, dValue) Then
                    dSum += dValue
                    rc = SingleToString(dSum)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "83625", "add to")
            End If
            Call AddHistoryLogEntryStandardValueRule(83625, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AddTo, NonCS_BillOfMaterials.BomHistoryTargets.PartValue, "45")
        End If

        Return rc
    End Function 'GetWindowPartValue_Case390_R83624
#End Region

#Region "Support Structures"

#End Region

End Class 'GeneratedScript_BillOfMaterials
