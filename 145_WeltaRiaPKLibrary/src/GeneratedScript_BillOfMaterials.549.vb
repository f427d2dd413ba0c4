' Computes a bill-of-materials part quantity for window part cases 330 and 331 by turning a
' glass-quantity answer of "1" through "10" into the quantity text, and logs which rule set it.
' For case 331, GetWindowPartValue_Case331 wraps the source window, its parent wrapping and its
' grille app in a BOMRule, takes a WindowInfo_WNPV331 snapshot, and then either sends listed
' assemblies to R81192 or gives every other assembly a fixed "1". R81192 picks one of two ladders
' by product type: steel garage doors read the sidelite answer (R81160), and every other product
' reads the door panel answer (R81158). Each ladder step first calls oRule.SetMainProperties with
' its own rule number and then reads the answer. On a match it overwrites the running result and
' writes a history entry, so the incoming result comes back unchanged when no step matches. R81191
' for case 330 uses the same steps but accepts a match on either answer.
Imports ZALDETIA.DataLayer
Imports WeltaRia.PKLibrary.NonCS_BillOfMaterials


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials




#Region " Window Part Rule Value ******************************************"
    ''' <summary>
    ''' Case 330 ladder with ten steps, one per quantity "1" to "10", where a step matches when
    ''' either the door panel answer or the sidelite answer equals its value. Both answers are
    ''' tested in every step, so two steps can match and the later one wins. For example, a door
    ''' answer of "2" and a sidelite answer of "5" first set "2" under rule 54702, then "5" under
    ''' rule 74182, and "5" is returned.
    ''' </summary>
    Private Function GetWindowPartValue_Case330_R81191(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPV330) As String
        ' Holds only the value just matched before it is copied into rc; it is never returned
        ' itself.
        Dim re As String = String.Empty
        ' The last argument is the case number (330) and the first is the rule number of the step
        ' that follows. This call must come before that step's CSRuleVariableValue calls, so that
        ' each read is made under its own rule.
        oRule.SetMainProperties(54700, 0, 0, 330, 0, 0)
        ' OrElse short-circuits, so the sidelite answer is only read, under this rule, when the
        ' door panel answer does not match. The comparison is on text, so "01" or " 1" will not
        ' match "1".
        If Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassQuantityAnswer", RuleVariableTypes.GenericText, winProps.QV2_DoorPanel_GlassQuantityAnswer, RuleSections.General, "Door Panel", "Glass Quantity")) = "1" OrElse _
           Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassQuantityAnswer", RuleVariableTypes.GenericText, winProps.QV4_SidelitePanel_SideliteGlassQuantityAnswer, RuleSections.General, "Sidelite Panel", "Sidelite Glass Quantity")) = "1" Then
            re = "1"
            ' rc is passed ByVal, so this assignment changes only the local copy, and the caller
            ' sees it only through the Return at the end.
            rc = re
            ' The history entry carries the rule number, the new value, the assembly and the part,
            ' and it targets the part quantity. The two -1 arguments are fixed at -1 in every
            ' entry in this file.
            Me.AddHistoryLogEntryStandardValueRule(54700, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "1")
        End If
        oRule.SetMainProperties(54702, 0, 0, 330, 0, 0)
        If Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassQuantityAnswer", RuleVariableTypes.GenericText, winProps.QV2_DoorPanel_GlassQuantityAnswer, RuleSections.General, "Door Panel", "Glass Quantity")) = "2" OrElse _
           Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassQuantityAnswer", RuleVariableTypes.GenericText, winProps.QV4_SidelitePanel_SideliteGlassQuantityAnswer, RuleSections.General, "Sidelite Panel", "Sidelite Glass Quantity")) = "2" Then
            re = "2"
            rc = re
            Me.AddHistoryLogEntryStandardValueRule(54702, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "2")
        End If
        oRule.SetMainProperties(57623, 0, 0, 330, 0, 0)
        If Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassQuantityAnswer", RuleVariableTypes.GenericText, winProps.QV2_DoorPanel_GlassQuantityAnswer, RuleSections.General, "Door Panel", "Glass Quantity")) = "3" OrElse _
           Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassQuantityAnswer", RuleVariableTypes.GenericText, winProps.QV4_SidelitePanel_SideliteGlassQuantityAnswer, RuleSections.General, "Sidelite Panel", "Sidelite Glass Quantity")) = "3" Then
            re = "3"
            rc = re
            Me.AddHistoryLogEntryStandardValueRule(57623, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "3")
        End If
        oRule.SetMainProperties(57624, 0, 0, 330, 0, 0)
        If Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassQuantityAnswer", RuleVariableTypes.GenericText, winProps.QV2_DoorPanel_GlassQuantityAnswer, RuleSections.General, "Door Panel", "Glass Quantity")) = "4" OrElse _
           Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassQuantityAnswer", RuleVariableTypes.GenericText, winProps.QV4_SidelitePanel_SideliteGlassQuantityAnswer, RuleSections.General, "Sidelite Panel", "Sidelite Glass Quantity")) = "4" Then
            re = "4"
            rc = re
            Me.AddHistoryLogEntryStandardValueRule(57624, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "4")
        End If
        ' Rule numbers are not consecutive across the ladder (54700, 54702, 57623, 57624, 74182,
        ' then 81170 to 81174). The quantity is tied to the step's position in the ladder, not to
        ' the rule number.
        oRule.SetMainProperties(74182, 0, 0, 330, 0, 0)
        If Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassQuantityAnswer", RuleVariableTypes.GenericText, winProps.QV2_DoorPanel_GlassQuantityAnswer, RuleSections.General, "Door Panel", "Glass Quantity")) = "5" OrElse _
           Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassQuantityAnswer", RuleVariableTypes.GenericText, winProps.QV4_SidelitePanel_SideliteGlassQuantityAnswer, RuleSections.General, "Sidelite Panel", "Sidelite Glass Quantity")) = "5" Then
            re = "5"
            rc = re
            Me.AddHistoryLogEntryStandardValueRule(74182, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "5")
        End If
        oRule.SetMainProperties(81170, 0, 0, 330, 0, 0)
        If Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassQuantityAnswer", RuleVariableTypes.GenericText, winProps.QV2_DoorPanel_GlassQuantityAnswer, RuleSections.General, "Door Panel", "Glass Quantity")) = "6" OrElse _
           Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassQuantityAnswer", RuleVariableTypes.GenericText, winProps.QV4_SidelitePanel_SideliteGlassQuantityAnswer, RuleSections.General, "Sidelite Panel", "Sidelite Glass Quantity")) = "6" Then
            re = "6"
            rc = re
            Me.AddHistoryLogEntryStandardValueRule(81170, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "6")
        End If
        oRule.SetMainProperties(81171, 0, 0, 330, 0, 0)
        If Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassQuantityAnswer", RuleVariableTypes.GenericText, winProps.QV2_DoorPanel_GlassQuantityAnswer, RuleSections.General, "Door Panel", "Glass Quantity")) = "7" OrElse _
           Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassQuantityAnswer", RuleVariableTypes.GenericText, winProps.QV4_SidelitePanel_SideliteGlassQuantityAnswer, RuleSections.General, "Sidelite Panel", "Sidelite Glass Quantity")) = "7" Then
            re = "7"
            rc = re
            Me.AddHistoryLogEntryStandardValueRule(81171, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "7")
        End If
        oRule.SetMainProperties(81172, 0, 0, 330, 0, 0)
        If Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassQuantityAnswer", RuleVariableTypes.GenericText, winProps.QV2_DoorPanel_GlassQuantityAnswer, RuleSections.General, "Door Panel", "Glass Quantity")) = "8" OrElse _
           Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassQuantityAnswer", RuleVariableTypes.GenericText, winProps.QV4_SidelitePanel_SideliteGlassQuantityAnswer, RuleSections.General, "Sidelite Panel", "Sidelite Glass Quantity")) = "8" Then
            re = "8"
            rc = re
            Me.AddHistoryLogEntryStandardValueRule(81172, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "8")
        End If
        oRule.SetMainProperties(81173, 0, 0, 330, 0, 0)
        If Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassQuantityAnswer", RuleVariableTypes.GenericText, winProps.QV2_DoorPanel_GlassQuantityAnswer, RuleSections.General, "Door Panel", "Glass Quantity")) = "9" OrElse _
           Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassQuantityAnswer", RuleVariableTypes.GenericText, winProps.QV4_SidelitePanel_SideliteGlassQuantityAnswer, RuleSections.General, "Sidelite Panel", "Sidelite Glass Quantity")) = "9" Then
            re = "9"
            rc = re
            Me.AddHistoryLogEntryStandardValueRule(81173, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "9")
        End If
        oRule.SetMainProperties(81174, 0, 0, 330, 0, 0)
        ' The last step, for "10". Any answer outside "1" to "10", including an empty one, matches
        ' no step at all.
        If Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassQuantityAnswer", RuleVariableTypes.GenericText, winProps.QV2_DoorPanel_GlassQuantityAnswer, RuleSections.General, "Door Panel", "Glass Quantity")) = "10" OrElse _
           Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassQuantityAnswer", RuleVariableTypes.GenericText, winProps.QV4_SidelitePanel_SideliteGlassQuantityAnswer, RuleSections.General, "Sidelite Panel", "Sidelite Glass Quantity")) = "10" Then
            re = "10"
            rc = re
            Me.AddHistoryLogEntryStandardValueRule(81174, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "10")
        End If


        ' Returns the last matched quantity, or the caller's rc unchanged when nothing matched.
        Return rc
    End Function

    ''' <summary>
    ''' Entry point for case 331. It builds the shared rule context and answer snapshot once and
    ''' then chooses between the rule ladders and the fixed default. The result is the quantity
    ''' text, or an empty string when a listed assembly's answers match no step.
    ''' </summary>
    Private Function GetWindowPartValue_Case331(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim retVal As String = String.Empty
        Dim aWin As AWindow = SourceWindow
        Dim aWrap As MIREVELWrapping = Nothing
        Dim aGrille As AGrilleApp = Nothing
        ' Wrapping and grille app come from the window itself, so all three objects describe the
        ' same window when the rules are evaluated.
        aWrap = aWin.ParentWrapping
        aGrille = aWin.Grilleapp
        ' This one BOMRule is handed down and reused by every ladder step. Each step retargets it
        ' through SetMainProperties instead of creating its own.
        Dim oRule As BOMRule = New BOMRule() With {.Window = aWin, .Wrapping = aWrap, .GrilleApp = aGrille}
        Dim sVal As String = String.Empty

        ' The answers that the ladders compare are read from this snapshot of the window, not from
        ' aWin directly.
        Dim WI As New WindowInfo_WNPV331(aWin)
        ' Assemblies 20, 42, 43, 44, 66 and 168 get their quantity from the glass-quantity rules.
        ' retVal is still empty here, so it is what comes back if no step matches.
        If AssemblyID = 20 OrElse AssemblyID = 42 OrElse AssemblyID = 43 OrElse _
            AssemblyID = 44 OrElse AssemblyID = 66 OrElse AssemblyID = 168 _
             Then

            ' For example, assembly 42 on a product that is not a steel garage door, with a door
            ' panel answer of "3", returns "3" logged under rule 57621.
            retVal = Me.GetWindowPartValue_Case331_R81192(AssemblyID, PartID, retVal, oRule, WI)
        End If

        ' This test is the exact complement of the one above, so only one of the two branches runs
        ' for any AssemblyID.
        If (Not AssemblyID = 20) AndAlso (Not AssemblyID = 42) AndAlso (Not AssemblyID = 43) AndAlso (Not AssemblyID = 44) AndAlso (Not AssemblyID = 66) AndAlso (Not AssemblyID = 168) Then
            ' Every assembly outside the list gets a quantity of "1" without any answer being
            ' read. For example, assembly 7 returns "1" and logs rule 81189.
            sVal = "1"
            'rule 81189
            retVal = sVal
            Me.AddHistoryLogEntryStandardValueRule(81189, retVal, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "1")
        End If

        ' Either the ladder's result, the fixed "1", or an empty string when a listed assembly
        ' matched nothing.
        Return retVal
    End Function

    ''' <summary>
    ''' Splits case 331 by product type. The two tests are complements, so one ladder runs per call,
    ''' and rc is passed through to it so that an unmatched ladder returns the caller's value.
    ''' </summary>
    Private Function GetWindowPartValue_Case331_R81192(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPV331) As String
        If Not winProps.iPType = ProductTypes.SteelGarageDoor Then
            ' Products other than steel garage doors take their quantity from the door panel glass
            ' answer.
            rc = Me.GetWindowPartValue_Case331_R81158(AssemblyID, PartID, rc, oRule, winProps)
        End If
        If winProps.iPType = ProductTypes.SteelGarageDoor Then
            ' Steel garage doors take their quantity from the sidelite glass answer instead.
            rc = Me.GetWindowPartValue_Case331_R81160(AssemblyID, PartID, rc, oRule, winProps)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Door panel ladder for case 331, for quantities "1" to "10". Each step tests only
    ''' QV2_DoorPanel_GlassQuantityAnswer, so the sidelite answer has no effect here.
    ''' </summary>
    Private Function GetWindowPartValue_Case331_R81158(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPV331) As String
        Dim re As String = String.Empty
        ' Same order as in case 330: retarget the shared rule with this step's rule number and
        ' case 331, then read the answer under it.
        oRule.SetMainProperties(54634, 0, 0, 331, 0, 0)
        ' Unlike case 330, there is no OrElse on the sidelite answer, so exactly one variable is
        ' read per step.
        If Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassQuantityAnswer", RuleVariableTypes.GenericText, winProps.QV2_DoorPanel_GlassQuantityAnswer, RuleSections.General, "Door Panel", "Glass Quantity")) = "1" Then
            re = "1"
            rc = re
            ' Logged as a SetValue on the part quantity under this step's rule number. The value
            ' logged and the value returned are the same text.
            Me.AddHistoryLogEntryStandardValueRule(54634, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "1")
        End If
        oRule.SetMainProperties(54636, 0, 0, 331, 0, 0)
        If Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassQuantityAnswer", RuleVariableTypes.GenericText, winProps.QV2_DoorPanel_GlassQuantityAnswer, RuleSections.General, "Door Panel", "Glass Quantity")) = "2" Then
            re = "2"
            rc = re
            Me.AddHistoryLogEntryStandardValueRule(54636, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "2")
        End If
        oRule.SetMainProperties(57621, 0, 0, 331, 0, 0)
        If Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassQuantityAnswer", RuleVariableTypes.GenericText, winProps.QV2_DoorPanel_GlassQuantityAnswer, RuleSections.General, "Door Panel", "Glass Quantity")) = "3" Then
            re = "3"
            rc = re
            Me.AddHistoryLogEntryStandardValueRule(57621, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "3")
        End If
        oRule.SetMainProperties(57622, 0, 0, 331, 0, 0)
        If Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassQuantityAnswer", RuleVariableTypes.GenericText, winProps.QV2_DoorPanel_GlassQuantityAnswer, RuleSections.General, "Door Panel", "Glass Quantity")) = "4" Then
            re = "4"
            rc = re
            Me.AddHistoryLogEntryStandardValueRule(57622, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "4")
        End If
        oRule.SetMainProperties(74181, 0, 0, 331, 0, 0)
        ' The rule numbers jump here too (57622, then 74181, then 81153 to 81157), while the
        ' matched quantity keeps rising by one per step.
        If Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassQuantityAnswer", RuleVariableTypes.GenericText, winProps.QV2_DoorPanel_GlassQuantityAnswer, RuleSections.General, "Door Panel", "Glass Quantity")) = "5" Then
            re = "5"
            rc = re
            Me.AddHistoryLogEntryStandardValueRule(74181, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "5")
        End If
        oRule.SetMainProperties(81153, 0, 0, 331, 0, 0)
        If Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassQuantityAnswer", RuleVariableTypes.GenericText, winProps.QV2_DoorPanel_GlassQuantityAnswer, RuleSections.General, "Door Panel", "Glass Quantity")) = "6" Then
            re = "6"
            rc = re
            Me.AddHistoryLogEntryStandardValueRule(81153, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "6")
        End If
        oRule.SetMainProperties(81154, 0, 0, 331, 0, 0)
        If Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassQuantityAnswer", RuleVariableTypes.GenericText, winProps.QV2_DoorPanel_GlassQuantityAnswer, RuleSections.General, "Door Panel", "Glass Quantity")) = "7" Then
            re = "7"
            rc = re
            Me.AddHistoryLogEntryStandardValueRule(81154, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "7")
        End If
        oRule.SetMainProperties(81155, 0, 0, 331, 0, 0)
        If Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassQuantityAnswer", RuleVariableTypes.GenericText, winProps.QV2_DoorPanel_GlassQuantityAnswer, RuleSections.General, "Door Panel", "Glass Quantity")) = "8" Then
            re = "8"
            rc = re
            Me.AddHistoryLogEntryStandardValueRule(81155, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "8")
        End If
        oRule.SetMainProperties(81156, 0, 0, 331, 0, 0)
        If Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassQuantityAnswer", RuleVariableTypes.GenericText, winProps.QV2_DoorPanel_GlassQuantityAnswer, RuleSections.General, "Door Panel", "Glass Quantity")) = "9" Then
            re = "9"
            rc = re
            Me.AddHistoryLogEntryStandardValueRule(81156, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "9")
        End If
        oRule.SetMainProperties(81157, 0, 0, 331, 0, 0)
        ' Final step. An answer such as "0", "11" or "" falls through every step and leaves rc as
        ' it came in.
        If Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_GlassQuantityAnswer", RuleVariableTypes.GenericText, winProps.QV2_DoorPanel_GlassQuantityAnswer, RuleSections.General, "Door Panel", "Glass Quantity")) = "10" Then
            re = "10"
            rc = re
            Me.AddHistoryLogEntryStandardValueRule(81157, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "10")
        End If


        ' The caller's rc when no step matched, otherwise the quantity of the last matching step.
        Return rc
    End Function

    ''' <summary>
    ''' Sidelite ladder for case 331, for quantities "1" to "10". Its rule numbers run from 81159
    ''' and then 81161 to 81169, skipping 81160.
    ''' </summary>
    Private Function GetWindowPartValue_Case331_R81160(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPV331) As String
        Dim re As String = String.Empty
        oRule.SetMainProperties(81159, 0, 0, 331, 0, 0)
        ' Only the sidelite answer is read on this path, because R81192 sends only steel garage
        ' doors here.
        If Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassQuantityAnswer", RuleVariableTypes.GenericText, winProps.QV4_SidelitePanel_SideliteGlassQuantityAnswer, RuleSections.General, "Sidelite Panel", "Sidelite Glass Quantity")) = "1" Then
            re = "1"
            rc = re
            ' For example, a sidelite answer of "1" gives "1" and logs it under rule 81159.
            Me.AddHistoryLogEntryStandardValueRule(81159, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "1")
        End If
        oRule.SetMainProperties(81161, 0, 0, 331, 0, 0)
        If Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassQuantityAnswer", RuleVariableTypes.GenericText, winProps.QV4_SidelitePanel_SideliteGlassQuantityAnswer, RuleSections.General, "Sidelite Panel", "Sidelite Glass Quantity")) = "2" Then
            re = "2"
            rc = re
            Me.AddHistoryLogEntryStandardValueRule(81161, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "2")
        End If
        oRule.SetMainProperties(81162, 0, 0, 331, 0, 0)
        If Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassQuantityAnswer", RuleVariableTypes.GenericText, winProps.QV4_SidelitePanel_SideliteGlassQuantityAnswer, RuleSections.General, "Sidelite Panel", "Sidelite Glass Quantity")) = "3" Then
            re = "3"
            rc = re
            Me.AddHistoryLogEntryStandardValueRule(81162, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "3")
        End If
        oRule.SetMainProperties(81163, 0, 0, 331, 0, 0)
        If Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassQuantityAnswer", RuleVariableTypes.GenericText, winProps.QV4_SidelitePanel_SideliteGlassQuantityAnswer, RuleSections.General, "Sidelite Panel", "Sidelite Glass Quantity")) = "4" Then
            re = "4"
            rc = re
            Me.AddHistoryLogEntryStandardValueRule(81163, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "4")
        End If
        oRule.SetMainProperties(81164, 0, 0, 331, 0, 0)
        If Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassQuantityAnswer", RuleVariableTypes.GenericText, winProps.QV4_SidelitePanel_SideliteGlassQuantityAnswer, RuleSections.General, "Sidelite Panel", "Sidelite Glass Quantity")) = "5" Then
            re = "5"
            rc = re
            Me.AddHistoryLogEntryStandardValueRule(81164, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "5")
        End If
        oRule.SetMainProperties(81165, 0, 0, 331, 0, 0)
        If Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassQuantityAnswer", RuleVariableTypes.GenericText, winProps.QV4_SidelitePanel_SideliteGlassQuantityAnswer, RuleSections.General, "Sidelite Panel", "Sidelite Glass Quantity")) = "6" Then
            re = "6"
            rc = re
            Me.AddHistoryLogEntryStandardValueRule(81165, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "6")
        End If
        oRule.SetMainProperties(81166, 0, 0, 331, 0, 0)
        If Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassQuantityAnswer", RuleVariableTypes.GenericText, winProps.QV4_SidelitePanel_SideliteGlassQuantityAnswer, RuleSections.General, "Sidelite Panel", "Sidelite Glass Quantity")) = "7" Then
            re = "7"
            rc = re
            Me.AddHistoryLogEntryStandardValueRule(81166, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "7")
        End If
        oRule.SetMainProperties(81167, 0, 0, 331, 0, 0)
        If Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassQuantityAnswer", RuleVariableTypes.GenericText, winProps.QV4_SidelitePanel_SideliteGlassQuantityAnswer, RuleSections.General, "Sidelite Panel", "Sidelite Glass Quantity")) = "8" Then
            re = "8"
            rc = re
            Me.AddHistoryLogEntryStandardValueRule(81167, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "8")
        End If
        oRule.SetMainProperties(81168, 0, 0, 331, 0, 0)
        If Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassQuantityAnswer", RuleVariableTypes.GenericText, winProps.QV4_SidelitePanel_SideliteGlassQuantityAnswer, RuleSections.General, "Sidelite Panel", "Sidelite Glass Quantity")) = "9" Then
            re = "9"
            rc = re
            Me.AddHistoryLogEntryStandardValueRule(81168, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "9")
        End If
        oRule.SetMainProperties(81169, 0, 0, 331, 0, 0)
        ' A sidelite answer of "10" is the highest value handled, and anything above it leaves rc
        ' unchanged.
        If Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassQuantityAnswer", RuleVariableTypes.GenericText, winProps.QV4_SidelitePanel_SideliteGlassQuantityAnswer, RuleSections.General, "Sidelite Panel", "Sidelite Glass Quantity")) = "10" Then
            re = "10"
            rc = re
            Me.AddHistoryLogEntryStandardValueRule(81169, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartQuantity, "10")
        End If


        ' Same contract as the door panel ladder: the matched quantity, or the incoming rc when no
        ' step matched.
        Return rc
    End Function


#End Region

End Class
