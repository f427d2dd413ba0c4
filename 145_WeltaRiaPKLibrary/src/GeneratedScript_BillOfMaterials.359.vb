' Computes bill-of-materials instruction values for windows by running a fixed sequence of rules.
' Each rule tests question answers or custom conditions and, when it holds, sets or extends the
' result string and logs a history entry under its rule number. Rules are not exclusive, so a
' later matching SetValue rule replaces what an earlier one wrote, while AddTo and Append rules
' build on the current value. Each case method builds a BOMRule bound to the window, its parent
' wrapping and its grille app, plus a per-call info object that holds the window's answers and
' caches custom-condition results.
Imports ZALDETIA.DataServices
Imports WeltaRia.ParadigmConstants
Imports ZALDETIA.Contracts.Attributes

Partial Public Class GeneratedScript_BillOfMaterials
   Inherits NonCS_BillOfMaterials

   ''' <summary>
   ''' Returns "EXT: " followed by the current assembly's "Exterior Frame Stopper Color" instruction
   ''' value. This happens only when the slab is Steel, the exterior frame is Wood and the moulding
   ''' answer is one of three listed values. Otherwise the rc passed in is returned unchanged, so
   ''' the caller's prior value survives. For example, Steel, Wood, "No Multipurpose Moulding" and a
   ''' stopper color of "White" give "EXT: White".
   ''' </summary>
   Private Function GetWindowInstructionValue_Case976_R84590(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV976, ByVal oAttributes As BOMLookupRoutineAttributes) As String
      Dim sValue As String = String.Empty
      ' Sets the rule number 84591 and case 976 on oRule before the CSRuleVariableValue calls that
      ' receive oRule.
      oRule.SetMainProperties(84591, 0, 976, 0, 0, 0)
      Dim bCondition As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", RuleVariableTypes.Text, winProps.QV2_UnitType_SlabMaterialAnswer, RuleSections.Questions, "Unit Type", "Slab Material")) = "Steel"
      bCondition = bCondition AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.Text, winProps.QV6_Frame_ExteriorFrameMaterialAnswer, RuleSections.Questions, "Frame", "Exterior Frame Material")) = "Wood"
      bCondition = bCondition AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Text, winProps.QV7_Frame_PVCMultipurposemouldingAnswer, RuleSections.Questions, "Frame", "PVC Multipurpose moulding")) = "No Multipurpose Moulding"
      ' The three alternatives share the Steel and Wood tests and differ only in the moulding
      ' answer. Each alternative is tried only when the ones before it failed, so any one of them
      ' is enough to make the rule hold.
      If Not bCondition Then
         bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", RuleVariableTypes.Text, winProps.QV2_UnitType_SlabMaterialAnswer, RuleSections.Questions, "Unit Type", "Slab Material")) = "Steel"
         bCondition = bCondition AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.Text, winProps.QV6_Frame_ExteriorFrameMaterialAnswer, RuleSections.Questions, "Frame", "Exterior Frame Material")) = "Wood"
         bCondition = bCondition AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Text, winProps.QV7_Frame_PVCMultipurposemouldingAnswer, RuleSections.Questions, "Frame", "PVC Multipurpose moulding")) = "PVC Multipurpose moulding"
      End If
      If Not bCondition Then
         bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", RuleVariableTypes.Text, winProps.QV2_UnitType_SlabMaterialAnswer, RuleSections.Questions, "Unit Type", "Slab Material")) = "Steel"
         bCondition = bCondition AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.Text, winProps.QV6_Frame_ExteriorFrameMaterialAnswer, RuleSections.Questions, "Frame", "Exterior Frame Material")) = "Wood"
         bCondition = bCondition AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Text, winProps.QV7_Frame_PVCMultipurposemouldingAnswer, RuleSections.Questions, "Frame", "PVC Multipurpose moulding")) = "Two Steps PVC Installation moulding with WS guard"
      End If
      If bCondition Then
         sValue = "EXT: "
         ' rc takes the prefix first so the stopper color is appended after it. The history shows
         ' a SetValue under 84591 followed by an Append under 84589.
         rc = sValue
         AddHistoryLogEntryStandardValueRule(84591, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, "EXT: ")
         ' Switches oRule to rule 84589 so the appended part is attributed to that rule rather
         ' than to 84591.
         oRule.SetMainProperties(84589, 0, 976, 0, 0, 0)
         sValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Exterior Frame Stopper Color")
         rc &= sValue
         AddHistoryLogEntryVirtualFunctionRule(84589, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Exterior Frame Stopper Color"})
      End If
      Return rc
   End Function

   ''' <summary>
   ''' Produces "1", "2", "3" or "4" from the moulding and mulling answers and several cached custom
   ''' conditions. Rules run in order and the last matching one wins. For example, assembly 17 with
   ''' "PVC Multipurpose moulding" and A11I519Csl false first takes "1", then rule 49315 sets "2".
   ''' Rule 49316 fails, the assembly-52 rules fail, and the result stays "2" unless AcI621Csa and
   ''' AcI621Crt both hold, which gives "4".
   ''' </summary>
   Private Function GetWindowInstructionValue_Case582(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
      Dim oGrilleApp As AGrilleApp
      Dim oAttributes As BOMLookupRoutineAttributes
      Dim oRule As BOMRule
      Dim oWindow As AWindow
      Dim oWrapping As MIREVELWrapping
      Dim rc As String = String.Empty
      oWindow = SourceWindow
      oWrapping = Nothing
      oGrilleApp = Nothing
      oWrapping = oWindow.ParentWrapping
      oGrilleApp = oWindow.Grilleapp
      oRule = New BOMRule()
      oRule.Window = oWindow
      oRule.Wrapping = oWrapping
      oRule.GrilleApp = oGrilleApp
      Dim sValue As String = String.Empty
      Dim bCondition As Boolean
      ' A new info object is built on every call, so the CFNotSet/CF flag caches last only for
      ' this one call.
      Dim winProps As New WindowInfo_WNAIV582(oWindow)
      oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
      ' Rule 49314 always matches, so rc starts as "1" for every assembly, including ones no later
      ' rule mentions.
      bCondition = True
      If bCondition Then
         sValue = "1"
         rc = sValue
         AddHistoryLogEntryStandardValueRule(49314, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, "1")
      End If
      oRule.SetMainProperties(49315, 17, 582, 0, 0, 0)
      ' AndAlso short-circuits, so the moulding answer is read through oRule only when AssemblyID
      ' is 17.
      bCondition = AssemblyID = 17 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Text, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Questions, "Frame", "PVC Multipurpose moulding")) = "PVC Multipurpose moulding"
      If bCondition Then
         ' The custom condition is evaluated once and stored. Rules 49315 and 49316 both test
         ' A11I519Csl but trigger CustomCondition at most one time between them.
         If winProps.CFNotSet_A11I519Csl Then
            winProps.CF_A11I519Csl = CustomCondition("A11I519Csl", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I519Csl = False
         End If
         ' Rule 49315 needs A11I519Csl to be false. The assembly-52 rules below use their flag
         ' without negation.
         bCondition = Not winProps.CF_A11I519Csl
      End If
      ' As a fallback, Box to Box modular mulling with this moulding sets "2" whatever the custom
      ' flag gave.
      If Not bCondition Then
         bCondition = AssemblyID = 17 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.Text, winProps.QV4_UnitType_MullingConstructionMethodAnswer, RuleSections.Questions, "Unit Type", "Mulling Construction Method")) = "Box to Box - Modular"
         bCondition = bCondition AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Text, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Questions, "Frame", "PVC Multipurpose moulding")) = "PVC Multipurpose moulding"
      End If
      If bCondition Then
         sValue = "2"
         rc = sValue
         AddHistoryLogEntryStandardValueRule(49315, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, "2")
      End If
      oRule.SetMainProperties(49316, 17, 582, 0, 0, 0)
      ' Mirrors rule 49315 but for the "Two Steps" moulding answer and the value "3". Because it
      ' runs later, it would override "2" if both held.
      bCondition = AssemblyID = 17 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Text, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Questions, "Frame", "PVC Multipurpose moulding")) = "Two Steps PVC Installation moulding with WS guard"
      If bCondition Then
         If winProps.CFNotSet_A11I519Csl Then
            winProps.CF_A11I519Csl = CustomCondition("A11I519Csl", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I519Csl = False
         End If
         bCondition = Not winProps.CF_A11I519Csl
      End If
      If Not bCondition Then
         bCondition = AssemblyID = 17 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.Text, winProps.QV4_UnitType_MullingConstructionMethodAnswer, RuleSections.Questions, "Unit Type", "Mulling Construction Method")) = "Box to Box - Modular"
         bCondition = bCondition AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Text, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Questions, "Frame", "PVC Multipurpose moulding")) = "Two Steps PVC Installation moulding with WS guard"
      End If
      If bCondition Then
         sValue = "3"
         rc = sValue
         AddHistoryLogEntryStandardValueRule(49316, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, "3")
      End If
      ' Rule 49305 sets "1" for assembly 52, the same value rule 49314 already gave.
      bCondition = AssemblyID = 52
      If bCondition Then
         sValue = "1"
         rc = sValue
         AddHistoryLogEntryStandardValueRule(49305, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, "1")
      End If
      oRule.SetMainProperties(49307, 52, 582, 0, 0, 0)
      bCondition = AssemblyID = 52 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Text, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Questions, "Frame", "PVC Multipurpose moulding")) = "PVC Multipurpose moulding"
      If bCondition Then
         If winProps.CFNotSet_AcI589Clt Then
            winProps.CF_AcI589Clt = CustomCondition("AcI589Clt", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI589Clt = False
         End If
         ' Here the cached AcI589Clt flag must be true for the rule to hold.
         bCondition = winProps.CF_AcI589Clt
      End If
      If Not bCondition Then
         bCondition = AssemblyID = 52 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.Text, winProps.QV4_UnitType_MullingConstructionMethodAnswer, RuleSections.Questions, "Unit Type", "Mulling Construction Method")) = "Box to Box - Modular"
         bCondition = bCondition AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Text, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Questions, "Frame", "PVC Multipurpose moulding")) = "PVC Multipurpose moulding"
      End If
      If bCondition Then
         sValue = "2"
         rc = sValue
         AddHistoryLogEntryStandardValueRule(49307, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, "2")
      End If
      oRule.SetMainProperties(49308, 52, 582, 0, 0, 0)
      bCondition = AssemblyID = 52 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Text, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Questions, "Frame", "PVC Multipurpose moulding")) = "Two Steps PVC Installation moulding with WS guard"
      If bCondition Then
         If winProps.CFNotSet_AcI589Clt Then
            winProps.CF_AcI589Clt = CustomCondition("AcI589Clt", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI589Clt = False
         End If
         bCondition = winProps.CF_AcI589Clt
      End If
      If Not bCondition Then
         bCondition = AssemblyID = 52 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.Text, winProps.QV4_UnitType_MullingConstructionMethodAnswer, RuleSections.Questions, "Unit Type", "Mulling Construction Method")) = "Box to Box - Modular"
         bCondition = bCondition AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Text, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Questions, "Frame", "PVC Multipurpose moulding")) = "Two Steps PVC Installation moulding with WS guard"
      End If
      If bCondition Then
         sValue = "3"
         rc = sValue
         AddHistoryLogEntryStandardValueRule(49308, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, "3")
      End If
      oRule.SetMainProperties(49309, 52, 582, 0, 0, 0)
      ' Rule 49309 needs non-modular mulling and AcI589Crt true. Because it runs after rules 49307
      ' and 49308, it replaces their "2" or "3" with "1".
      bCondition = AssemblyID = 52 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.Text, winProps.QV4_UnitType_MullingConstructionMethodAnswer, RuleSections.Questions, "Unit Type", "Mulling Construction Method")) <> "Box to Box - Modular"
      If bCondition Then
         If winProps.CFNotSet_AcI589Crt Then
            winProps.CF_AcI589Crt = CustomCondition("AcI589Crt", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI589Crt = False
         End If
         bCondition = winProps.CF_AcI589Crt
      End If
      If bCondition Then
         sValue = "1"
         rc = sValue
         AddHistoryLogEntryStandardValueRule(49309, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, "1")
      End If
      ' This last rule does not check AssemblyID, so any assembly can end with "4". AcI621Crt is
      ' computed only when AcI621Csa holds.
      If winProps.CFNotSet_AcI621Csa Then
         winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(oAttributes))
         winProps.CFNotSet_AcI621Csa = False
      End If
      bCondition = winProps.CF_AcI621Csa
      If bCondition Then
         If winProps.CFNotSet_AcI621Crt Then
            winProps.CF_AcI621Crt = CustomCondition("AcI621Crt", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI621Crt = False
         End If
         bCondition = winProps.CF_AcI621Crt
      End If
      If bCondition Then
         sValue = "4"
         rc = sValue
         AddHistoryLogEntryStandardValueRule(52878, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, "4")
      End If
      Return rc
   End Function

   ''' <summary>
   ''' Produces a width string. It starts from a sidelite or door panel width chosen by product
   ''' type. Assembly 122 replaces that with the current assembly's "Kick Panel Width". When
   ''' AcI621Csa holds, 1.3125 is then added to the result.
   ''' </summary>
   Private Function GetWindowInstructionValue_Case581(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
      Dim sngCurrent, sngAdd As Single
      Dim oGrilleApp As AGrilleApp
      Dim oAttributes As BOMLookupRoutineAttributes
      Dim oRule As BOMRule
      Dim oWindow As AWindow
      Dim oWrapping As MIREVELWrapping
      Dim rc As String = String.Empty
      oWindow = SourceWindow
      oWrapping = Nothing
      oGrilleApp = Nothing
      oWrapping = oWindow.ParentWrapping
      oGrilleApp = oWindow.Grilleapp
      oRule = New BOMRule()
      oRule.Window = oWindow
      oRule.Wrapping = oWrapping
      oRule.GrilleApp = oGrilleApp
      Dim sValue As String = String.Empty
      ' The accumulators start at zero before FormatAsSingle fills them during the add step.
      sngCurrent = 0
      sngAdd = 0
      Dim bCondition As Boolean
      Dim winProps As New WindowInfo_WNAIV581(oWindow)
      oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
      ' This test and the one at 204 are exact opposites, so exactly one of the two custom width
      ' functions runs on every call.
      bCondition = winProps.iPType = ProductTypes.Sidelite
      If bCondition Then
         sValue = CustomBOMValue("GetSidelitePanelWidth", New CustomBOMValueParam(oAttributes))
         rc = sValue
         AddHistoryLogEntryCustomFunctionRule(47401, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, "GetSidelitePanelWidth")
      End If
      bCondition = Not (winProps.iPType = ProductTypes.Sidelite)
      If bCondition Then
         sValue = CustomBOMValue("GetDoorPanelWidth", New CustomBOMValueParam(oAttributes))
         rc = sValue
         AddHistoryLogEntryCustomFunctionRule(47402, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, "GetDoorPanelWidth")
      End If
      ' For assembly 122 the kick panel width overwrites whichever panel width was set above.
      bCondition = AssemblyID = 122
      If bCondition Then
         sValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Kick Panel Width")
         rc = sValue
         AddHistoryLogEntryVirtualFunctionRule(57681, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Kick Panel Width"})
      End If
      If winProps.CFNotSet_AcI621Csa Then
         winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(oAttributes))
         winProps.CFNotSet_AcI621Csa = False
      End If
      bCondition = winProps.CF_AcI621Csa
      If bCondition Then
         ' The addend is kept as a string so the history entry records the same text that is
         ' added.
         sValue = "1.3125"
         ' When rc reads as a Single, the constant is added to it. For example, "30" becomes
         ' SingleToString of 31.3125.
         If FormatAsSingle(rc, sngCurrent) Then
            If FormatAsSingle(sValue, sngAdd) Then
               sngCurrent += sngAdd
               rc = SingleToString(sngCurrent)
            Else
               ' Reached only if the constant itself fails to read as a Single, in which case the
               ' constant replaces rc.
               rc = sValue
            End If
         ElseIf rc.Length = 0 Then
            rc = String.Format(m_sError, "50890", "add to")
         End If
         ' The AddTo entry is logged with the constant on every branch, including when rc became
         ' the error text.
         AddHistoryLogEntryStandardValueRule(50890, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddTo, BomHistoryTargets.InstructionValue, "1.3125")
      End If
      Return rc
   End Function

' These three classes repeat WindowInfo_WNAIV976 (GeneratedScript_BillOfMaterials.730.vb) and
' WindowInfo_WNAIV581/582 (.731.vb), whose fuller copies are built; these stay out of the build.
#If False Then
#Region "Window Information Classes"

   ''' <summary>
   ''' Captures the slab material, exterior frame material and moulding answers once at
   ''' construction. Rule code can then read them repeatedly without querying the window again.
   ''' </summary>
   Private Class WindowInfo_WNAIV976
      Inherits WindowInformation

      Dim msQV2_UnitType_SlabMaterialAnswer As String

      Public Sub New(ByVal objWindow As AWindow)
         MyBase.New(objWindow)

         ' Answers are looked up by question text. The private setter and ReadOnly auto-properties
         ' allow assignment only here in the constructor.
         Me.QV2_UnitType_SlabMaterialAnswer = Utilities.GetAnswerFromWindow(objWindow, "Slab Material")
         Me.QV6_Frame_ExteriorFrameMaterialAnswer = Utilities.GetAnswerFromWindow(objWindow, "Exterior Frame Material")
         Me.QV7_Frame_PVCMultipurposemouldingAnswer = Utilities.GetAnswerFromWindow(objWindow, "PVC Multipurpose moulding")

      End Sub

#Region "Public Properties"

      Public Property QV2_UnitType_SlabMaterialAnswer() As String
         Get
            Return msQV2_UnitType_SlabMaterialAnswer
         End Get
         Private Set(Value As String)
            msQV2_UnitType_SlabMaterialAnswer = Value
         End Set
      End Property

      Public ReadOnly Property QV6_Frame_ExteriorFrameMaterialAnswer() As String

      Public ReadOnly Property QV7_Frame_PVCMultipurposemouldingAnswer() As String

#End Region


   End Class

   ''' <summary>
   ''' Holds the moulding and mulling answers for case 582 together with the custom-condition cache
   ''' flags. The flags stay valid only for the life of one instance.
   ''' </summary>
   Private Class WindowInfo_WNAIV582
      Inherits WindowInformation

      Dim msQV2_Frame_PVCMultipurposemouldingAnswer As String

      Public Sub New(ByVal objWindow As AWindow)
         MyBase.New(objWindow)

         ' Captured before any rule runs, so every rule in the call sees the same answer values.
         Me.QV2_Frame_PVCMultipurposemouldingAnswer = Utilities.GetAnswerFromWindow(objWindow, "PVC Multipurpose moulding")
         Me.QV4_UnitType_MullingConstructionMethodAnswer = Utilities.GetAnswerFromWindow(objWindow, "Mulling Construction Method")

      End Sub

#Region "Public Properties"

      Public Property QV2_Frame_PVCMultipurposemouldingAnswer() As String
         Get
            Return msQV2_Frame_PVCMultipurposemouldingAnswer
         End Get
         Private Set(Value As String)
            msQV2_Frame_PVCMultipurposemouldingAnswer = Value
         End Set
      End Property

      Public ReadOnly Property QV4_UnitType_MullingConstructionMethodAnswer() As String

#Region "Internal Calcuation Flags"

      ''' <summary>
      ''' Each CFNotSet field starts True, meaning "not computed yet". Rule code clears it after
      ''' storing the CustomCondition result in the paired CF field, and every later read uses the
      ''' stored value.
      ''' </summary>
      Public CFNotSet_A11I519Csl As Boolean = True
      Public CF_A11I519Csl As Boolean

         Public CFNotSet_A11I519Crl As Boolean = True
         Public CF_A11I519Crl As Boolean

         Public CFNotSet_A11I519Ctl As Boolean = True
         Public CF_A11I519Ctl As Boolean

         Public CFNotSet_AcI589Clt As Boolean = True
         Public CF_AcI589Clt As Boolean

         Public CFNotSet_AcI589Crt As Boolean = True
         Public CF_AcI589Crt As Boolean

         Public CFNotSet_AcI621Csa As Boolean = True
         Public CF_AcI621Csa As Boolean

         Public CFNotSet_AcI621Crt As Boolean = True
         Public CF_AcI621Crt As Boolean

#End Region

#End Region


   End Class

   ''' <summary>
   ''' Carries no question answers, only the single cache pair for AcI621Csa that case 581 uses.
   ''' </summary>
   Private Class WindowInfo_WNAIV581
      Inherits WindowInformation

      Public Sub New(ByVal objWindow As AWindow)
         MyBase.New(objWindow)


      End Sub

#Region "Public Properties"


#Region "Internal Calcuation Flags"


         ''' <summary>
         ''' Same protocol as in the case 582 class: True until the first CustomCondition call
         ''' stores its result in CF_AcI621Csa.
         ''' </summary>
         Public CFNotSet_AcI621Csa As Boolean = True
         Public CF_AcI621Csa As Boolean

#End Region

#End Region


   End Class

#End Region
#End If

End Class
