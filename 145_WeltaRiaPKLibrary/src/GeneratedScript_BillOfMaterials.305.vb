' Computes bill-of-materials instruction values for windows as strings, for instruction cases 838,
' 839, 1082 and 1084. Entry methods for 839, 1082 and 1084 build a BOMRule holding the window, its
' parent wrapping and its grille app, plus a per-case window-info object, and then route by series
' ID, assembly ID or question answers into R-numbered helpers. Each helper takes the running value
' rc and returns a new one, so the order of calls decides the final value. Every set, add,
' subtract or lookup step logs a history entry under its rule number. Condition flags cached on
' the window-info object keep each custom condition from being evaluated more than once.
Option Strict Off
Option Explicit On

Imports PK3.BillOfMaterialsLibrary
Imports ZALDETIA.DataLayer
Imports ZALDETIA.ElevationsDataAccessInterface
Imports PK140.BillOfMaterialsLibrary
Imports ElevationsDataAccessInterface
Imports System.Windows.Forms
Imports PK1.BillOfMaterialsLibrary
Imports ZALDETIA.BaseObjects
Imports System

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


    ''' <summary>
    ''' Starts from the current assembly's Interior Extension Depth and makes three fixed
    ''' subtractions: .0625, 1 7/8 and 1 7/8. It subtracts a further .0625 when the interior frame
    ''' material answer is PVC Capped Inside. The incoming rc is replaced by the lookup. For
    ''' example, a depth that reads as 6 becomes 5.9375; if 1 7/8 parses as 1.875, the next two
    ''' steps give 4.0625 and 2.1875, and PVC Capped Inside then gives 2.125.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case838_R70840( _
      ByVal AssemblyID As Integer, _
      ByVal InstructionID As Integer, _
      ByVal rc As String, _
      ByVal oRule As BOMRule, _
      ByVal winProps As WindowInfo_WNAIV838, _
      ByVal oAttributes As BOMLookupRoutineAttributes) _
      As String

        Dim lValue As String = String.Empty
        ' dblValue holds the running number and dblFixed holds the parsed constant. Both are
        ' Single, so every step carries Single precision through SingleToString.
        Dim dblValue As Single = 0.0
        Dim dblFixed As Single = 0.0
        Dim booleanValue As Boolean

        '.0625 interior extensions were included in the RO above
        booleanValue = True

        ' booleanValue is forced True just above, so this block always runs.
        If booleanValue Then
            lValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Interior Extension Depth")
            ' rc now holds the looked-up depth; the entry below records where it came from.
            rc = lValue
            AddHistoryLogEntryVirtualFunctionRule(70840, rc, AssemblyID, InstructionID, -1, -1, _
                                        BomHistoryActions.GetOtherAssemblyInstructionValue, BomHistoryTargets.Value, _
                                        "GetOtherAssemblyInstructionValue", "Current Assembly", "Interior Extension Depth")
            lValue = ".0625"
            ' This pattern repeats throughout. When rc parses, the constant is subtracted. If rc
            ' parses but the constant does not, rc becomes the constant string. If rc does not
            ' parse and is empty, it becomes an error message built from m_sError and this rule
            ' number. A non-empty rc that does not parse passes through unchanged. The history
            ' entry is logged in every one of these cases.
            If FormatAsSingle(rc, dblValue) Then
                If FormatAsSingle(lValue, dblFixed) Then
                    dblValue -= dblFixed
                    rc = SingleToString(dblValue)
                Else
                    rc = lValue
                End If
            ElseIf rc.Length = 0 Then
                ' An empty depth lookup lands here. The later steps then receive this non-empty
                ' error text, and if it does not parse they pass it through unchanged.
                rc = String.Format(m_sError, 70851, "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(70851, rc, AssemblyID, InstructionID, , , BomHistoryActions.Subtract, BomHistoryTargets.Value, ".0625")
            lValue = "1 7/8"
            If FormatAsSingle(rc, dblValue) Then
                If FormatAsSingle(lValue, dblFixed) Then
                    dblValue -= dblFixed
                    rc = SingleToString(dblValue)
                Else
                    rc = lValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, 70837, "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(70837, rc, AssemblyID, InstructionID, , , BomHistoryActions.Subtract, BomHistoryTargets.Value, "1 7/8")
            lValue = "1 7/8"
            If FormatAsSingle(rc, dblValue) Then
                If FormatAsSingle(lValue, dblFixed) Then
                    dblValue -= dblFixed
                    rc = SingleToString(dblValue)
                Else
                    rc = lValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, 70839, "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(70839, rc, AssemblyID, InstructionID, , , BomHistoryActions.Subtract, BomHistoryTargets.Value, "1 7/8")
        End If

        ' Sets rule 70852 and case 838 on oRule before the question variable is read, so the
        ' evaluation runs with this rule's properties.
        oRule.SetMainProperties(70852, , 838)
        ' Only an answer equal to PVC Capped Inside triggers the extra .0625. Any other answer
        ' leaves rc as the three steps above left it.
        booleanValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.QuestionVariable, winProps.QV2_Frame_InteriorFrameMaterialAnswer, , "Frame", "Interior Frame Material")) = "PVC Capped Inside"
        If booleanValue Then
            lValue = ".0625"
            If FormatAsSingle(rc, dblValue) Then
                If FormatAsSingle(lValue, dblFixed) Then
                    dblValue -= dblFixed
                    rc = SingleToString(dblValue)
                Else
                    rc = lValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, 70852, "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(70852, rc, AssemblyID, InstructionID, , , BomHistoryActions.Subtract, BomHistoryTargets.Value, ".0625")
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Overwrites rc with 1.875 when the isInstMid(842,3,1)=L condition holds, and with 0.875
    ''' otherwise, so the incoming rc never survives. The condition result is cached on winProps.
    ''' Because the CFNotSet flag is cleared after the first evaluation, both tests read the same
    ''' stored value and exactly one branch runs.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case838_R70863( _
      ByVal AssemblyID As Integer, _
      ByVal InstructionID As Integer, _
      ByVal rc As String, _
      ByVal oRule As BOMRule, _
      ByVal winProps As WindowInfo_WNAIV838, _
      ByVal oAttributes As BOMLookupRoutineAttributes) _
      As String

        Dim lValue As String = String.Empty


        ' Evaluates the condition only the first time this winProps instance needs it.
        If winProps.CFNotSet_isInstMid84231L Then
            winProps.CF_isInstMid84231L = CustomCondition("isInstMid(842,3,1)=L", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isInstMid84231L = False
        End If
        If winProps.CF_isInstMid84231L Then
            lValue = "1.875"
            rc = lValue
            AddHistoryLogEntryStandardValueRule(69711, rc, AssemblyID, InstructionID, , , BomHistoryActions.Set, BomHistoryTargets.Value, "1.875")
        End If

        ' On this path the flag was already cleared above, so this is skipped and the Not test
        ' reads the cached result.
        If winProps.CFNotSet_isInstMid84231L Then
            winProps.CF_isInstMid84231L = CustomCondition("isInstMid(842,3,1)=L", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isInstMid84231L = False
        End If
        If Not winProps.CF_isInstMid84231L Then
            lValue = "0.875"
            rc = lValue
            AddHistoryLogEntryStandardValueRule(69712, rc, AssemblyID, InstructionID, , , BomHistoryActions.Set, BomHistoryTargets.Value, "0.875")
        End If


        Return rc

    End Function

    'Revised 12/15/2015 as per ticket ID 1555
    Private Function GetWindowInstructionValue_Case839(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' Returns an empty string for series 21 to 24. For any other series, it hands the empty rc
        ' to the R89653 chain and returns that chain's result. oRule and oAttributes are built
        ' once here and shared by every helper in the chain, and winProps carries the cached
        ' condition flags between them.
        Dim Window As WeltaRia.AWindow = SourceWindow
        Dim Wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim GrilleApp As WeltaRia.AGrilleApp = Nothing
        Dim rc As String = String.Empty

        Wrapping = Window.ParentWrapping
        GrilleApp = Window.Grilleapp
        ' oRule carries the window, wrapping and grille app into the helpers that evaluate
        ' question variables against it.
        Dim oRule As New BOMRule()
        oRule.Window = Window
        oRule.Wrapping = Wrapping
        oRule.GrilleApp = GrilleApp
        Dim winProps As New WindowInfo_WNAIV839(Window)
        ' oAttributes ties the lookups and custom conditions to this window and assembly.
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' Example: series 22 skips the call and the method returns String.Empty, while series 19
        ' enters the chain.
        If Not (winProps.iSeriesID = 21) AndAlso Not (winProps.iSeriesID = 22) AndAlso Not (winProps.iSeriesID = 23) AndAlso Not (winProps.iSeriesID = 24) Then

            rc = GetWindowInstructionValue_Case839_R89653(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)

        End If

        Return rc
    End Function

    ''' <summary>
    ''' Gate for case 839. The chain continues only when the IsInstLength842&gt;=4 condition holds;
    ''' otherwise rc comes back as passed in, which from the entry method is empty.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case839_R89653( _
              ByVal AssemblyID As Integer, _
              ByVal InstructionID As Integer, _
              ByVal rc As String, _
              ByVal oRule As BOMRule, _
              ByVal winProps As WindowInfo_WNAIV839, _
              ByVal oAttributes As BOMLookupRoutineAttributes) _
              As String


        ' This uses the same lazy caching as the other conditions: one evaluation per winProps
        ' instance.
        If winProps.CFNotSet_IsInstLength8424 Then
            winProps.CF_IsInstLength8424 = CustomCondition("IsInstLength842>=4", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsInstLength8424 = False
        End If
        If winProps.CF_IsInstLength8424 Then
            rc = GetWindowInstructionValue_Case839_R69776(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Chooses between two ways of computing the value using the IsInstLength842E4 condition:
    ''' R70845 when it holds, R70866 when it does not. R70845 does not touch these flags, so the
    ''' cached result stays fixed and exactly one of the two helpers runs.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case839_R69776( _
      ByVal AssemblyID As Integer, _
      ByVal InstructionID As Integer, _
      ByVal rc As String, _
      ByVal oRule As BOMRule, _
      ByVal winProps As WindowInfo_WNAIV839, _
      ByVal oAttributes As BOMLookupRoutineAttributes) _
      As String

        If winProps.CFNotSet_IsInstLength842E4 Then
            winProps.CF_IsInstLength842E4 = CustomCondition("IsInstLength842E4", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsInstLength842E4 = False
        End If
        If winProps.CF_IsInstLength842E4 Then
            rc = GetWindowInstructionValue_Case839_R70845(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        ' After the block above this does nothing; the Not test reuses the cached result.
        If winProps.CFNotSet_IsInstLength842E4 Then
            winProps.CF_IsInstLength842E4 = CustomCondition("IsInstLength842E4", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsInstLength842E4 = False
        End If
        If Not winProps.CF_IsInstLength842E4 Then
            rc = GetWindowInstructionValue_Case839_R70866(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Follows the same arithmetic as the case 838 version, but with a third 1 7/8 subtraction and
    ''' case 839 rule numbers. The value is the depth minus .0625, minus 1 7/8 three times, minus a
    ''' further .0625 for PVC Capped Inside. Example: if the depth reads as 8 and 1 7/8 parses as
    ''' 1.875, the steps give 7.9375, 6.0625, 4.1875 and 2.3125, then 2.25 with PVC Capped Inside.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case839_R70845( _
      ByVal AssemblyID As Integer, _
      ByVal InstructionID As Integer, _
      ByVal rc As String, _
      ByVal oRule As BOMRule, _
      ByVal winProps As WindowInfo_WNAIV839, _
      ByVal oAttributes As BOMLookupRoutineAttributes) _
      As String

        Dim lValue As String = String.Empty
        Dim dblValue As Single = 0.0
        Dim dblFixed As Single = 0.0
        Dim booleanValue As Boolean

        '.0625 interior extensions were included in the RO above
        booleanValue = True

        If booleanValue Then
            lValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Interior Extension Depth")
            ' Replaces the rc passed down the chain, so the value starts fresh from the lookup.
            rc = lValue
            AddHistoryLogEntryVirtualFunctionRule(70842, rc, AssemblyID, InstructionID, -1, -1, _
                                        BomHistoryActions.GetOtherAssemblyInstructionValue, BomHistoryTargets.Value, _
                                        "GetOtherAssemblyInstructionValue", "Current Assembly", "Interior Extension Depth")
            lValue = ".0625"
            If FormatAsSingle(rc, dblValue) Then
                If FormatAsSingle(lValue, dblFixed) Then
                    dblValue -= dblFixed
                    rc = SingleToString(dblValue)
                Else
                    rc = lValue
                End If
            ElseIf rc.Length = 0 Then
                ' The error text carries this step's rule number, 70853, matching the history
                ' entry logged next.
                rc = String.Format(m_sError, 70853, "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(70853, rc, AssemblyID, InstructionID, , , BomHistoryActions.Subtract, BomHistoryTargets.Value, ".0625")
            lValue = "1 7/8"
            If FormatAsSingle(rc, dblValue) Then
                If FormatAsSingle(lValue, dblFixed) Then
                    dblValue -= dblFixed
                    rc = SingleToString(dblValue)
                Else
                    rc = lValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, 70841, "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(70841, rc, AssemblyID, InstructionID, , , BomHistoryActions.Subtract, BomHistoryTargets.Value, "1 7/8")
            lValue = "1 7/8"
            If FormatAsSingle(rc, dblValue) Then
                If FormatAsSingle(lValue, dblFixed) Then
                    dblValue -= dblFixed
                    rc = SingleToString(dblValue)
                Else
                    rc = lValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, 70843, "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(70843, rc, AssemblyID, InstructionID, , , BomHistoryActions.Subtract, BomHistoryTargets.Value, "1 7/8")
            ' This third 1 7/8 subtraction has no counterpart in the case 838 helper.
            lValue = "1 7/8"
            If FormatAsSingle(rc, dblValue) Then
                If FormatAsSingle(lValue, dblFixed) Then
                    dblValue -= dblFixed
                    rc = SingleToString(dblValue)
                Else
                    rc = lValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, 70844, "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(70844, rc, AssemblyID, InstructionID, , , BomHistoryActions.Subtract, BomHistoryTargets.Value, "1 7/8")
        End If

        ' Rule 70854 and case 839 are set on oRule before the interior frame material question is
        ' evaluated.
        oRule.SetMainProperties(70854, , 839)
        booleanValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.QuestionVariable, winProps.QV2_Frame_InteriorFrameMaterialAnswer, , "Frame", "Interior Frame Material")) = "PVC Capped Inside"
        If booleanValue Then
            lValue = ".0625"
            If FormatAsSingle(rc, dblValue) Then
                If FormatAsSingle(lValue, dblFixed) Then
                    dblValue -= dblFixed
                    rc = SingleToString(dblValue)
                Else
                    rc = lValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, 70854, "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(70854, rc, AssemblyID, InstructionID, , , BomHistoryActions.Subtract, BomHistoryTargets.Value, ".0625")
        End If

        Return rc

    End Function


    ''' <summary>
    ''' Uses the same cached either-or pattern as R70863, but with the isInstMid(842,4,1)=L
    ''' condition and rules 69774 and 69775. The result is 1.875 when the condition holds and 0.875
    ''' otherwise, and it always replaces rc.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case839_R70866( _
      ByVal AssemblyID As Integer, _
      ByVal InstructionID As Integer, _
      ByVal rc As String, _
      ByVal oRule As BOMRule, _
      ByVal winProps As WindowInfo_WNAIV839, _
      ByVal oAttributes As BOMLookupRoutineAttributes) _
      As String

        Dim lValue As String = String.Empty


        If winProps.CFNotSet_isInstMid84241L Then
            winProps.CF_isInstMid84241L = CustomCondition("isInstMid(842,4,1)=L", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isInstMid84241L = False
        End If
        If winProps.CF_isInstMid84241L Then
            lValue = "1.875"
            rc = lValue
            AddHistoryLogEntryStandardValueRule(69774, rc, AssemblyID, InstructionID, , , BomHistoryActions.Set, BomHistoryTargets.Value, "1.875")
        End If

        If winProps.CFNotSet_isInstMid84241L Then
            winProps.CF_isInstMid84241L = CustomCondition("isInstMid(842,4,1)=L", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_isInstMid84241L = False
        End If
        If Not winProps.CF_isInstMid84241L Then
            lValue = "0.875"
            rc = lValue
            AddHistoryLogEntryStandardValueRule(69775, rc, AssemblyID, InstructionID, , , BomHistoryActions.Set, BomHistoryTargets.Value, "0.875")
        End If


        Return rc

    End Function
    ''' <summary>
    ''' Builds a frame dimension by assembly. Assemblies 379 and 380 take the frame-height path in
    ''' R84200, and 377 and 378 start from Frame Width; any other assembly matches no branch and
    ''' returns an empty string. For width, series 19 or 24 adds 0.125, and assembly 377 with series
    ''' 18 subtracts 7/16 z. Example: assembly 378, series 24, with a width reading 36, gives
    ''' 36.125; assembly 378 in series 18 keeps 36.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1082(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim Window As WeltaRia.AWindow = SourceWindow
        Dim Wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim GrilleApp As WeltaRia.AGrilleApp = Nothing
        Dim rc As String = String.Empty

        Wrapping = Window.ParentWrapping
        GrilleApp = Window.Grilleapp
        Dim oRule As New BOMRule()
        oRule.Window = Window
        oRule.Wrapping = Wrapping
        oRule.GrilleApp = GrilleApp
        Dim lValue As String = String.Empty
        Dim dblValue As Single = 0.0
        Dim dblFixed As Single = 0.0
        Dim winProps As New WindowInfo_WNAIV1082(Window)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' The later checks test only assemblies 377 and 378, so R84200's result for 379 and 380 is
        ' returned as is.
        If AssemblyID = 379 OrElse AssemblyID = 380 Then
            rc = GetWindowInstructionValue_Case1082_R84200(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        If AssemblyID = 377 OrElse AssemblyID = 378 Then
            lValue = GetWindowDimensionValue(oAttributes, "Frame Width")
            rc = lValue
            AddHistoryLogEntryVirtualFunctionRule(84075, rc, AssemblyID, InstructionID, , , BomHistoryActions.GetWindowDimensionValue, BomHistoryTargets.Value, "GetDimensionValue", "Frame Width")
        End If
        ' These pairs cover assemblies 377 and 378 in series 19 or 24, so they always follow the
        ' width lookup above.
        If (AssemblyID = 377 AndAlso winProps.iSeriesID = 19) OrElse _
           (AssemblyID = 378 AndAlso winProps.iSeriesID = 19) OrElse _
           (AssemblyID = 377 AndAlso winProps.iSeriesID = 24) OrElse _
           (AssemblyID = 378 AndAlso winProps.iSeriesID = 24) Then
            lValue = "0.125"
            If FormatAsSingle(rc, dblValue) Then
                If FormatAsSingle(lValue, dblFixed) Then
                    dblValue += dblFixed
                    rc = SingleToString(dblValue)
                Else
                    rc = lValue
                End If
            ElseIf rc.Length = 0 Then
                ' This branch is reached when the width lookup came back empty.
                rc = String.Format(m_sError, 84378, "add to")
            End If
            AddHistoryLogEntryStandardValueRule(84378, rc, AssemblyID, InstructionID, , , BomHistoryActions.Add, BomHistoryTargets.Value, "0.125")
        End If

        ' Applies to assembly 377 only. Series 18 cannot also be 19 or 24, so at most one of the
        ' two width adjustments applies.
        If AssemblyID = 377 AndAlso winProps.iSeriesID = 18 Then
            ' Whether FormatAsSingle reads this constant decides whether a number is subtracted or
            ' rc is replaced by the string itself.
            lValue = "7/16 z"
            If FormatAsSingle(rc, dblValue) Then
                If FormatAsSingle(lValue, dblFixed) Then
                    dblValue -= dblFixed
                    rc = SingleToString(dblValue)
                Else
                    rc = lValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, 85203, "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(85203, rc, AssemblyID, InstructionID, , , BomHistoryActions.Subtract, BomHistoryTargets.Value, "7/16 z")
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Starts from Frame Height, then subtracts 1 for series 19 or 7/16 z for series 18; every
    ''' other series keeps the raw height. Example: a height of 48 in series 19 gives 47. The
    ''' incoming rc is always replaced by the lookup.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1082_R84200( _
      ByVal AssemblyID As Integer, _
      ByVal InstructionID As Integer, _
      ByVal rc As String, _
      ByVal oRule As BOMRule, _
      ByVal winProps As WindowInfo_WNAIV1082, _
      ByVal oAttributes As BOMLookupRoutineAttributes) _
      As String

        Dim lValue As String = String.Empty
        Dim dblValue As Single = 0.0
        Dim dblFixed As Single = 0.0

        '-- Section for ValueFromFormula SetValue_Default in Case 84200 Get Window Instruction Value

        Dim booleanValue5 As Boolean = True
        ' booleanValue5 is always True, so the height lookup always runs.
        If booleanValue5 Then
            lValue = GetWindowDimensionValue(oAttributes, "Frame Height")
            rc = lValue
            AddHistoryLogEntryVirtualFunctionRule(84074, rc, AssemblyID, InstructionID, , , BomHistoryActions.GetWindowDimensionValue, BomHistoryTargets.Value, "GetDimensionValue", "Frame Height")
        End If


        ' Series 19 and series 18 sit in one If/ElseIf chain, so at most one deduction applies.
        Dim booleanValue3 As Boolean = winProps.iSeriesID = 19
        If booleanValue3 Then
            lValue = "1"
            If FormatAsSingle(rc, dblValue) Then
                If FormatAsSingle(lValue, dblFixed) Then
                    dblValue -= dblFixed
                    rc = SingleToString(dblValue)
                Else
                    rc = lValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, 84201, "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(84201, rc, AssemblyID, InstructionID, , , BomHistoryActions.Subtract, BomHistoryTargets.Value, "1")
        ElseIf winProps.iSeriesID = 18 Then
            lValue = "7/16 z"
            If FormatAsSingle(rc, dblValue) Then
                If FormatAsSingle(lValue, dblFixed) Then
                    dblValue -= dblFixed
                    rc = SingleToString(dblValue)
                Else
                    rc = lValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, 85204, "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(85204, rc, AssemblyID, InstructionID, , , BomHistoryActions.Subtract, BomHistoryTargets.Value, "7/16 Z")

        End If
        Return rc

    End Function


    'ticket #2503

    Private Function GetWindowInstructionValue_Case1084(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' Sets rc to 1.375 when the exterior frame extension answer is 1 3/8 Aluminum Extension.
        ' For assembly 378 only, it then lets R84208 reset rc from the sill extension answer. The
        ' order matters: a matching sill answer overrides the 1.375, and an unmatched one leaves
        ' it in place. Every other assembly returns 1.375 or an empty string.
        Dim Window As WeltaRia.AWindow = SourceWindow
        Dim Wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim GrilleApp As WeltaRia.AGrilleApp = Nothing
        Dim rc As String = String.Empty

        Wrapping = Window.ParentWrapping
        GrilleApp = Window.Grilleapp
        Dim oRule As New BOMRule()
        oRule.Window = Window
        oRule.Wrapping = Wrapping
        oRule.GrilleApp = GrilleApp
        Dim winProps As New WindowInfo_WNAIV1084(Window)

        ' Only the rule number is set here; the case argument is left out, unlike the calls in
        ' R84208.
        oRule.SetMainProperties(84207, , ) 'Ticket 2797
        ' This is an exact string comparison, so any other answer skips R84207 and leaves rc empty
        ' at this point.
        Dim booleanValue8 As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_LumaExteriorFrameExtensionAnswer", RuleVariableTypes.QuestionVariable, winProps.QV2_Frame_LumaExteriorFrameExtensionAnswer, , "Frame", "Luma Exterior Frame Extension")) = "1 3/8 Aluminum Extension"
        If booleanValue8 Then
            rc = GetWindowInstructionValue_Case1084_R84207(AssemblyID, InstructionID, rc, oRule, winProps)
        End If
        If AssemblyID = 378 Then
            rc = GetWindowInstructionValue_Case1084_R84208(AssemblyID, InstructionID, rc, oRule, winProps)

        End If
        Return rc

    End Function


    ''' <summary>
    ''' Always sets rc to 1.375 and records the set under rule 84205.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1084_R84207( _
      ByVal AssemblyID As Integer, _
      ByVal InstructionID As Integer, _
      ByVal rc As String, _
      ByVal oRule As BOMRule, _
      ByVal winProps As WindowInfo_WNAIV1084) _
      As String

        Dim lValue As String = String.Empty

        Dim booleanValue14 As Boolean = True
        If booleanValue14 Then
            lValue = "1.375"
            rc = lValue
            'ticket 2797
            AddHistoryLogEntryStandardValueRule(84205, rc, AssemblyID, InstructionID, , , BomHistoryActions.Set, BomHistoryTargets.Value, "1.375")

        End If

        Return rc

    End Function
    'ticket 2503
    Private Function GetWindowInstructionValue_Case1084_R84208( _
            ByVal AssemblyID As Integer, _
            ByVal InstructionID As Integer, _
            ByVal rc As String, _
            ByVal oRule As BOMRule, _
            ByVal winProps As WindowInfo_WNAIV1084) _
            As String

        ' Maps the sill extension answer to a decimal value: 1 1/4 becomes 1.25, 2 stays 2, 2 1/2
        ' becomes 2.5 and 4 stays 4. Each answer literal ends with Chr(34), a double-quote
        ' character, so the answer must carry that character to match. The one answer is tested
        ' against four distinct strings, so at most one check sets rc; with no match, rc keeps the
        ' value passed from Case1084.
        Dim lValue As String = String.Empty

        ' Each check sets its own rule number and case 1084 on oRule before the answer is
        ' evaluated. This way, the evaluation and its history entry share one number.
        oRule.SetMainProperties(84206, , 1084) 'ticket 2797

        Dim booleanValue8 As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_SillExtensionAnswer", RuleVariableTypes.QuestionVariable, winProps.QV3_Frame_SillExtensionAnswer, , "Frame", "Sill Extension")) = "1 1/4" & Chr(34)
        If booleanValue8 Then
            lValue = "1.25"
            rc = lValue
            AddHistoryLogEntryStandardValueRule(84206, rc, AssemblyID, InstructionID, , , BomHistoryActions.Set, BomHistoryTargets.Value, "1.25")

        End If


        oRule.SetMainProperties(84209, , 1084) 'ticket 2797

        ' The same question is evaluated again for each check, and booleanValue8 is reused to hold
        ' each result.
        booleanValue8 = CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_SillExtensionAnswer", RuleVariableTypes.QuestionVariable, winProps.QV3_Frame_SillExtensionAnswer, , "Frame", "Sill Extension")) = "2" & Chr(34)
        If booleanValue8 Then
            lValue = "2"
            rc = lValue
            AddHistoryLogEntryStandardValueRule(84209, rc, AssemblyID, InstructionID, , , BomHistoryActions.Set, BomHistoryTargets.Value, "2")

        End If


        oRule.SetMainProperties(84210, , 1084) 'ticket 2797

        booleanValue8 = CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_SillExtensionAnswer", RuleVariableTypes.QuestionVariable, winProps.QV3_Frame_SillExtensionAnswer, , "Frame", "Sill Extension")) = "2 1/2" & Chr(34)
        If booleanValue8 Then
            lValue = "2.5"
            rc = lValue
            AddHistoryLogEntryStandardValueRule(84210, rc, AssemblyID, InstructionID, , , BomHistoryActions.Set, BomHistoryTargets.Value, "2.5")

        End If


        oRule.SetMainProperties(84211, , 1084) 'ticket 2797

        booleanValue8 = CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_SillExtensionAnswer", RuleVariableTypes.QuestionVariable, winProps.QV3_Frame_SillExtensionAnswer, , "Frame", "Sill Extension")) = "4" & Chr(34)
        If booleanValue8 Then
            lValue = "4"
            rc = lValue
            AddHistoryLogEntryStandardValueRule(84211, rc, AssemblyID, InstructionID, , , BomHistoryActions.Set, BomHistoryTargets.Value, "4")
        End If


        ' Returns 1.25, 2, 2.5 or 4 on a match, and otherwise the caller's rc unchanged.
        Return rc

    End Function


End Class
