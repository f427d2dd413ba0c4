' Computes bill-of-materials instruction values for a window by running numbered rules in a fixed
' order. Each rule stamps its id on a shared BOMRule and tests answered options read through
' CSRuleVariableValue. When a rule matches, it changes a running string result and writes a
' history entry. The Case574 helpers take a running value rc and return it changed, so they can be
' chained; the Case480 and Case872 methods build their own rule context from a window and start
' from an empty string. A later matching rule can overwrite or extend an earlier one, so rule
' order decides the result. Custom condition results are cached on the winProps object passed in,
' so that object carries state between calls.
Imports ClassLibrary.AccessResultEnum
Imports ClassLibrary.StringHelper
Imports ClassLibrary.DataAccessWrapper
Imports ClassLibrary.BooleanHelper
Imports PKLIB_DBFunctions = WeltaRia.PKLibrary._DBFunctions

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


    ''' <summary>
    ''' Replaces rc with the custom sidelite panel width, then subtracts offsets. It subtracts
    ''' either .375 or 2.9375: the first and last rules test the same answer with &lt;&gt; and =
    ''' against "PVC Direct Set". The frame thickness lookup may be subtracted in between. Example:
    ''' a width of 30 with "PVC Direct Set" skips rule 62767, usually skips 61459, and ends as 30 -
    ''' 2.9375 = 27.0625.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case574_R62766(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV574, oAttributes As BOMLookupRoutineAttributes) As String
        Dim fDimTotal As Single = 0
        Dim fDimValue As Single = 0
        Dim sLUAnswerLookupValue As String = ""
        Dim sDimValue As String = String.Empty
        ' The block always runs, so the incoming rc is discarded and the custom value becomes the
        ' base for every later subtraction.
        If True Then
            sDimValue = CustomBOMValue("GetSidelitePanelWidth", New CustomBOMValueParam(oAttributes))
            rc = sDimValue
            AddHistoryLogEntryCustomFunctionRule(49409, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Formatted, BomHistoryTargets.Entire, "GetSidelitePanelWidth")
        End If

        ' Each rule sets its id and case 574 on oRule before its condition is evaluated through
        ' CSRuleVariableValue, so the rule variables are read in that rule's context.
        oRule.SetMainProperties(62767, 0, 574, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.CodeSelectioninput, winProps.QV6_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Condition, "Unit Type", "Direct Set Sidelite Options")) <> "PVC Direct Set" Then
            sDimValue = ".375"
            ' rc is changed only when both the running total and the offset parse as numbers.
            ' Example: "30" minus ".375" gives 29.625.
            If FormatAsSingle(rc, fDimTotal) Then
                If FormatAsSingle(sDimValue, fDimValue) Then
                    fDimTotal = fDimTotal - fDimValue
                    rc = SingleToString(fDimTotal)
                Else
                    ' If the offset cannot be parsed, the offset text itself replaces the running
                    ' value.
                    rc = sDimValue
                End If
            Else
                ' An unparseable rc is kept as it is, unless it is empty. In that case it becomes
                ' the m_sError message filled with the rule id and the verb, so the failure is
                ' visible in the result.
                If rc.Length = 0 Then rc = String.Format(m_sError, "62767", "subtract from")
            End If
            ' The history entry is written whenever the condition matched, even when no
            ' subtraction happened.
            AddHistoryLogEntryStandardValueRule(62767, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtracted, BomHistoryTargets.Entire, ".375")
        End If

        oRule.SetMainProperties(61459, 0, 574, 0, 0, 0)
        ' AndAlso binds tighter than OrElse. The rule therefore matches when the unit is not a
        ' transom and the sidelite option is none of "Unanswered", "Steel Sidelite" or "PVC Direct
        ' Set", or whenever the mulling method is "Box to Box - Modular", whatever the product
        ' configuration.
        If winProps.iPConf <> ProductConfigurations.Transom AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.CodeSelectioninput, winProps.QV6_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Condition, "Unit Type", "Direct Set Sidelite Options")) <> "Unanswered" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.CodeSelectioninput, winProps.QV6_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Condition, "Unit Type", "Direct Set Sidelite Options")) <> "Steel Sidelite" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.CodeSelectioninput, winProps.QV6_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Condition, "Unit Type", "Direct Set Sidelite Options")) <> "PVC Direct Set" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.CodeSelectioninput, winProps.QV7_UnitType_MullingConstructionMethodAnswer, RuleSections.Condition, "Unit Type", "Mulling Construction Method")) = "Box to Box - Modular" Then
            ' The frame thickness answer is the key into attribute 294 of the "Frame Thickness
            ' Difference" lookup. The looked-up text is then subtracted like the fixed offsets.
            oRule.SetLookupProperties(261, 294, "Frame Thickness Difference")
            sLUAnswerLookupValue = CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_FrameThicknessAnswer", RuleVariableTypes.CodeSelectioninput, winProps.QV3_Frame_FrameThicknessAnswer, RuleSections.Actual, "Frame", "Frame Thickness"))
            sDimValue = DataAccess.LookupAttribute(sLUAnswerLookupValue, String.Empty, String.Empty, "294")
            If FormatAsSingle(rc, fDimTotal) Then
                If FormatAsSingle(sDimValue, fDimValue) Then
                    fDimTotal = fDimTotal - fDimValue
                    rc = SingleToString(fDimTotal)
                Else
                    rc = sDimValue
                End If
            Else
                ' Same empty-input handling as above, but the message carries rule id 61459.
                If rc.Length = 0 Then rc = String.Format(m_sError, "61459", "subtract from")
            End If
            AddHistoryLogEntryLookupTableRule(61459, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtracted, BomHistoryTargets.Entire, "Frame Thickness Difference")
        End If

        oRule.SetMainProperties(49412, 0, 574, 0, 0, 0)
        ' This is the exact complement of the rule 62767 condition, so this 2.9375 offset replaces
        ' the .375 offset and never adds to it.
        If CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.CodeSelectioninput, winProps.QV6_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Condition, "Unit Type", "Direct Set Sidelite Options")) = "PVC Direct Set" Then
            sDimValue = "2.9375"
            If FormatAsSingle(rc, fDimTotal) Then
                If FormatAsSingle(sDimValue, fDimValue) Then
                    fDimTotal = fDimTotal - fDimValue
                    rc = SingleToString(fDimTotal)
                Else
                    rc = sDimValue
                End If
            Else
                If rc.Length = 0 Then rc = String.Format(m_sError, "49412", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(49412, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtracted, BomHistoryTargets.Entire, "2.9375")
        End If

        ' Returns the panel width less whichever offsets applied, or an error or unparsed text if
        ' parsing failed along the way.
        Return rc
    End Function

    ''' <summary>
    ''' Adds the frame thickness lookup value to rc once or twice. The first rule applies when the
    ''' structural condition holds together with left, right or center. The second rule adds it
    ''' again for center alone. Example: rc "20" with a center result and a lookup of 0.5 becomes
    ''' 20.5, then 21.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case574_R62760(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV574, oAttributes As BOMLookupRoutineAttributes) As String
        Dim fDimTotal As Single = 0
        Dim fDimValue As Single = 0
        Dim sLUAnswerLookupValue As String = ""
        Dim sDimValue As String = String.Empty

        oRule.SetMainProperties(58529, 0, 574, 0, 0, 0)
        ' Custom conditions are evaluated at most once per winProps. The NotSet flag is cleared
        ' after the first call, and later checks, including those in other helpers sharing the
        ' same winProps, reuse the cached CF value.
        If winProps.CFNotSet_A11I681Cstructural Then
            winProps.CF_A11I681Cstructural = CustomCondition("A11I681Cstructural", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I681Cstructural = False
        End If
        ' bCondition builds structural AND (left OR right OR center). Each branch below runs only
        ' while the condition is still false. The left, right and center conditions are therefore
        ' evaluated only when an earlier one failed.
        Dim bCondition As Boolean = winProps.CF_A11I681Cstructural
        If bCondition Then
            If winProps.CFNotSet_A11I652Cleft Then
                winProps.CF_A11I652Cleft = CustomCondition("A11I652Cleft", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I652Cleft = False
            End If
            bCondition = winProps.CF_A11I652Cleft
        End If
        If Not bCondition Then
            ' By here the structural flag has already been cleared, so this reuses the cached
            ' value rather than calling CustomCondition again.
            If winProps.CFNotSet_A11I681Cstructural Then
                winProps.CF_A11I681Cstructural = CustomCondition("A11I681Cstructural", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I681Cstructural = False
            End If
            bCondition = winProps.CF_A11I681Cstructural
            If bCondition Then
                If winProps.CFNotSet_A11I652Cright Then
                    winProps.CF_A11I652Cright = CustomCondition("A11I652Cright", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I652Cright = False
                End If
                bCondition = winProps.CF_A11I652Cright
            End If
        End If
        If Not bCondition Then
            If winProps.CFNotSet_A11I681Cstructural Then
                winProps.CF_A11I681Cstructural = CustomCondition("A11I681Cstructural", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I681Cstructural = False
            End If
            bCondition = winProps.CF_A11I681Cstructural
            If bCondition Then
                If winProps.CFNotSet_A11I652Ccenter Then
                    winProps.CF_A11I652Ccenter = CustomCondition("A11I652Ccenter", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I652Ccenter = False
                End If
                bCondition = winProps.CF_A11I652Ccenter
            End If
        End If
        ' A single add is made however many of the left, right or center branches could have
        ' matched, because the branches stop once bCondition is true.
        If bCondition Then
            oRule.SetLookupProperties(261, 294, "Frame Thickness Difference")
            sLUAnswerLookupValue = CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_FrameThicknessAnswer", RuleVariableTypes.CodeSelectioninput, winProps.QV3_Frame_FrameThicknessAnswer, RuleSections.Actual, "Frame", "Frame Thickness"))
            sDimValue = DataAccess.LookupAttribute(sLUAnswerLookupValue, String.Empty, String.Empty, "294")
            If FormatAsSingle(rc, fDimTotal) Then
                If FormatAsSingle(sDimValue, fDimValue) Then
                    ' Here the lookup value is added, the opposite of the subtractions in the
                    ' panel width helper.
                    fDimTotal = fDimTotal + fDimValue
                    rc = SingleToString(fDimTotal)
                Else
                    rc = sDimValue
                End If
            Else
                ' An empty, unparseable rc becomes the error message with rule id 58529 and the
                ' verb "add to".
                If rc.Length = 0 Then rc = String.Format(m_sError, "58529", "add to")
            End If
            AddHistoryLogEntryLookupTableRule(58529, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Added, BomHistoryTargets.Entire, "Frame Thickness Difference")
        End If

        ' This rule is independent of the one above. For a center result the same lookup is added
        ' a second time on top of rule 58529's result.
        oRule.SetMainProperties(58530, 0, 574, 0, 0, 0)
        If winProps.CFNotSet_A11I681Cstructural Then
            winProps.CF_A11I681Cstructural = CustomCondition("A11I681Cstructural", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I681Cstructural = False
        End If
        ' bCondition is reset from the cached structural flag, so the outcome of the left, right
        ' and center chain does not carry over.
        bCondition = winProps.CF_A11I681Cstructural
        If bCondition Then
            If winProps.CFNotSet_A11I652Ccenter Then
                winProps.CF_A11I652Ccenter = CustomCondition("A11I652Ccenter", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I652Ccenter = False
            End If
            bCondition = winProps.CF_A11I652Ccenter
        End If
        If bCondition Then
            oRule.SetLookupProperties(261, 294, "Frame Thickness Difference")
            sLUAnswerLookupValue = CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_FrameThicknessAnswer", RuleVariableTypes.CodeSelectioninput, winProps.QV3_Frame_FrameThicknessAnswer, RuleSections.Actual, "Frame", "Frame Thickness"))
            sDimValue = DataAccess.LookupAttribute(sLUAnswerLookupValue, String.Empty, String.Empty, "294")
            If FormatAsSingle(rc, fDimTotal) Then
                If FormatAsSingle(sDimValue, fDimValue) Then
                    fDimTotal = fDimTotal + fDimValue
                    rc = SingleToString(fDimTotal)
                Else
                    rc = sDimValue
                End If
            Else
                If rc.Length = 0 Then rc = String.Format(m_sError, "58530", "add to")
            End If
            AddHistoryLogEntryLookupTableRule(58530, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Added, BomHistoryTargets.Entire, "Frame Thickness Difference")
        End If

        ' Returns rc unchanged if neither rule matched.
        Return rc
    End Function

    ''' <summary>
    ''' Replaces rc with the window's "Frame Width" dimension only for series 20. For any other
    ''' series the incoming rc is passed through unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case574_R68715(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV574, oAttributes As BOMLookupRoutineAttributes) As String

        Dim sDimValue As String = String.Empty
        If winProps.iSeriesID = 20 Then
            sDimValue = GetWindowDimensionValue(oAttributes, "Frame Width")
            rc = sDimValue
            ' The history entry records the dimension name passed to the virtual function as a
            ' one-element argument array.
            AddHistoryLogEntryVirtualFunctionRule(68714, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Formatted, BomHistoryTargets.Entire, "Get Dimension Value (Window)", New String(0) {"Frame Width"})
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Builds a part code for the glass moulding, starting from an empty string. The code comes
    ''' from a lookup on the sidelite or door answer, may get a resin suffix, and may then be
    ''' overwritten by the blinds rules. A window matching no rule returns an empty string.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case480(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sReturnvalue As String = String.Empty
        Dim window As AWindow = SourceWindow
        Dim wrapping As MIREVELWrapping = Nothing
        Dim grilleapp As AGrilleApp = Nothing
        ' The rule context carries the window, its parent wrapping and its grille app so that rule
        ' variables can be resolved against them.
        wrapping = window.ParentWrapping
        grilleapp = window.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = window
        oRule.Wrapping = wrapping
        oRule.GrilleApp = grilleapp
        Dim sLUAnswerLookupValue As String = ""
        Dim sPartCode As String = String.Empty

        'WNAIV480
        Dim winProps As New WindowInfo_WNAIV480(window)
        oRule.SetMainProperties(28329, 0, 480, 0, 0, 0)
        ' Rules 28329 and 47661 test opposite product types, so exactly one of them sets the base
        ' part code from its own lookup table.
        If winProps.iPType = ProductTypes.Sidelite Then
            'Set the Lookup Properties and call Lookup(UseXValue is Empty)
            oRule.SetLookupProperties(352, 404, "Glass Moulding Name Sidelite")
            sLUAnswerLookupValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.CodeSelectioninput, winProps.QV2_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.Actual, "Sidelite Panel", "Sidelite Glass Moulding"))
            ' The lookup is keyed by the moulding answer and returns attribute 404 of the sidelite
            ' table. The door branch below uses attribute 403 of its own table instead.
            sPartCode = DataAccess.LookupAttribute(sLUAnswerLookupValue, String.Empty, String.Empty, "404")
            sReturnvalue = sPartCode
            AddHistoryLogEntryLookupTableRule(28329, sReturnvalue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Formatted, BomHistoryTargets.Entire, "Glass Moulding Name Sidelite")
        End If
        oRule.SetMainProperties(47661, 0, 480, 0, 0, 0)
        If winProps.iPType <> ProductTypes.Sidelite Then
            'Set the Lookup Properties and call Lookup(UseXValue is Empty)
            oRule.SetLookupProperties(351, 403, "Glass Moulding Name Doors")
            sLUAnswerLookupValue = CSRuleVariableValue(oRule, New RuleVariable("QV4_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.CodeSelectioninput, winProps.QV4_DoorPanel_GlassMouldingAnswer, RuleSections.Actual, "Door Panel", "Glass Moulding"))
            sPartCode = DataAccess.LookupAttribute(sLUAnswerLookupValue, String.Empty, String.Empty, "403")
            sReturnvalue = sPartCode
            AddHistoryLogEntryLookupTableRule(47661, sReturnvalue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Formatted, BomHistoryTargets.Entire, "Glass Moulding Name Doors")
        End If
        oRule.SetMainProperties(76683, 0, 480, 0, 0, 0)
        ' AndAlso binds tighter than OrElse. The suffix applies when a non-sidelite door has the
        ' flat resin moulding, or when a sidelite has the flat resin sidelite moulding. Each
        ' product type checks only its own answer.
        If winProps.iPType <> ProductTypes.Sidelite AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.CodeSelectioninput, winProps.QV4_DoorPanel_GlassMouldingAnswer, RuleSections.Condition, "Door Panel", "Glass Moulding")) = "Flat Resin Glass Moulding" OrElse winProps.iPType = ProductTypes.Sidelite AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.CodeSelectioninput, winProps.QV2_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.Condition, "Sidelite Panel", "Sidelite Glass Moulding")) = "Flat Resin Glass Moulding" Then
            sPartCode = "- RESIN"
            ' The suffix is appended directly to the looked-up code. A code "ABC" becomes "ABC-
            ' RESIN", and an empty lookup result leaves just "- RESIN".
            sReturnvalue &= sPartCode
            AddHistoryLogEntryStandardValueRule(76683, sReturnvalue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Appended, BomHistoryTargets.Entire, "- RESIN")
        End If
        oRule.SetMainProperties(79421, 0, 480, 0, 0, 0)
        ' This applies only to non-sidelite products. It matches either enclosed blinds glass in
        ' the "ODL Complete Line Glass" family, or the mini-blinds glazing method in the "Standard
        ' Complete Line" family.
        If winProps.iPType <> ProductTypes.Sidelite AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_ODLGlassNameAnswer", RuleVariableTypes.CodeSelectioninput, winProps.QV5_DoorPanel_ODLGlassNameAnswer, RuleSections.Condition, "Door Panel", "ODL Glass Name")) = "Light-Touch Enclosed Blinds" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.CodeSelectioninput, winProps.QV6_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Condition, "Door Panel", "Door Glass Family")) = "ODL Complete Line Glass" OrElse winProps.iPType <> ProductTypes.Sidelite AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.CodeSelectioninput, winProps.QV6_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Condition, "Door Panel", "Door Glass Family")) = "Standard Complete Line" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.CodeSelectioninput, winProps.QV7_DoorPanel_StandardGlazingMethodAnswer, RuleSections.Condition, "Door Panel", "Standard Glazing Method")) = "Mini-Blinds, Raise/Lower and Tilt, Low E" Then
            sPartCode = "INCLUDED WITH GLASS"
            ' Assignment rather than append: this discards the looked-up code and any resin
            ' suffix.
            sReturnvalue = sPartCode
            AddHistoryLogEntryStandardValueRule(79421, sReturnvalue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Formatted, BomHistoryTargets.Entire, "INCLUDED WITH GLASS")
        End If
        oRule.SetMainProperties(79422, 0, 480, 0, 0, 0)
        ' This is the sidelite counterpart of the rule above, using the sidelite glass family and
        ' sidelite glass name answers.
        If winProps.iPType = ProductTypes.Sidelite AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.CodeSelectioninput, winProps.QV8_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.Condition, "Sidelite Panel", "Sidelite Glass Family")) = "ODL Complete Line Glass" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_SidelitePanel_SideliteODLGlassNameAnswer", RuleVariableTypes.CodeSelectioninput, winProps.QV9_SidelitePanel_SideliteODLGlassNameAnswer, RuleSections.Condition, "Sidelite Panel", "Sidelite ODL Glass Name")) = "Light-Touch Enclosed Blinds" Then
            sPartCode = "INCLUDED WITH GLASS"
            sReturnvalue = sPartCode
            AddHistoryLogEntryStandardValueRule(79422, sReturnvalue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Formatted, BomHistoryTargets.Entire, "INCLUDED WITH GLASS")
        End If
        Return sReturnvalue
    End Function

    ''' <summary>
    ''' Chooses a color word from the series and color answers. Only series 18 and 1 are handled;
    ''' every other series returns an empty string.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case872(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sReturnvalue As String = String.Empty
        Dim window As AWindow = SourceWindow
        Dim wrapping As MIREVELWrapping = Nothing
        Dim grilleapp As AGrilleApp = Nothing
        wrapping = window.ParentWrapping
        grilleapp = window.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = window
        oRule.Wrapping = wrapping
        oRule.GrilleApp = grilleapp
        Dim sPartCode As String = String.Empty

        'WNAIV872
        Dim winProps As New WindowInfo_WNAIV872(window)
        oRule.SetMainProperties(70251, 0, 872, 0, 0, 0)
        ' For series 18, WHITE here and BLACK below test the same answer with = and <>, so exactly
        ' one of them applies.
        If winProps.iSeriesID = 18 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_GlazingVinylColorAnswer", RuleVariableTypes.CodeSelectioninput, winProps.QV2_ColorFinish_GlazingVinylColorAnswer, RuleSections.Condition, "Color / Finish", "Glazing Vinyl Color")) = "White" Then
            sPartCode = "WHITE"
            sReturnvalue = sPartCode
            AddHistoryLogEntryStandardValueRule(70251, sReturnvalue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Formatted, BomHistoryTargets.Entire, "WHITE")
        End If
        oRule.SetMainProperties(72646, 0, 872, 0, 0, 0)
        ' For series 1, CREAM applies when either the exterior or the interior base color matches
        ' its listed value.
        If winProps.iSeriesID = 1 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.CodeSelectioninput, winProps.QV4_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Condition, "Base Color", "Exterior Aluminum Base Color")) = "White #137 (Cream)" OrElse winProps.iSeriesID = 1 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.CodeSelectioninput, winProps.QV5_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Condition, "Base Color", "Interior Aluminum Base Color")) = "White #141" Then
            sPartCode = "CREAM"
            sReturnvalue = sPartCode
            AddHistoryLogEntryStandardValueRule(72646, sReturnvalue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Formatted, BomHistoryTargets.Entire, "CREAM")
        End If
        oRule.SetMainProperties(70252, 0, 872, 0, 0, 0)
        ' The BLACK rule runs last. For series 1 it requires both colors to differ from the values
        ' the CREAM rule tests, so it never overwrites CREAM. Example: series 1 with interior
        ' "White #141" gives CREAM only.
        If winProps.iSeriesID = 18 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_GlazingVinylColorAnswer", RuleVariableTypes.CodeSelectioninput, winProps.QV2_ColorFinish_GlazingVinylColorAnswer, RuleSections.Condition, "Color / Finish", "Glazing Vinyl Color")) <> "White" OrElse winProps.iSeriesID = 1 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.CodeSelectioninput, winProps.QV4_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Condition, "Base Color", "Exterior Aluminum Base Color")) <> "White #137 (Cream)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.CodeSelectioninput, winProps.QV5_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Condition, "Base Color", "Interior Aluminum Base Color")) <> "White #141" Then
            sPartCode = "BLACK"
            sReturnvalue = sPartCode
            AddHistoryLogEntryStandardValueRule(70252, sReturnvalue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Formatted, BomHistoryTargets.Entire, "BLACK")
        End If
        Return sReturnvalue
    End Function

End Class
