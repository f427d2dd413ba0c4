' Builds bill-of-materials instruction text for two cases. For window part instruction 628, fixed
' labels are joined with values read from other instructions of the current assembly and from
' custom routines. For wrapping instruction 672, the value comes from a custom description
' routine. After each piece is appended, a history entry is written with the string as it stands
' and the rule number that added it. The two window methods take an incoming rc and cache
' custom-condition results on the shared winProps object, so each named condition is computed at
' most once per object. Only instruction 672 is reached from GetInstructionValue here.
Imports System.Data.Common

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "WINDOW & PART INSTRUCTION VALUES"

#Region "Window Part Instruction Case 628"

    ''' <summary>
    ''' Builds the value for part 79 from labelled segments: cut-out size, an optional shape value,
    ''' bore, dead bolt, backset and height, latch preparation, and an executive panel style. For
    ''' any other PartID, only the shape segment can be added. That segment is the custom
    ''' GETCURRENTAINST578 value, used when the AcI578Crectangle condition is false. The incoming rc
    ''' is kept and appended to unless the cut-out segment applies, which replaces it.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case628_R56218( _
        ByVal AssemblyID As Integer, _
        ByVal PartID As Integer, _
        ByVal InstructionID As Integer, _
        ByVal rc As String, _
        ByVal oRule As BOMRule, _
        ByVal winProps As WindowInfo_WNPIV628, _
        ByVal oAttributes As BOMLookupRoutineAttributes _
        ) As String
        Dim instValue As String = String.Empty
        Dim bCondition As Boolean

        ' The PartID test comes first so ICAP576 is never evaluated for other parts.
        ' CFNotSet_ICAP576 marks whether CF_ICAP576 already holds a result, so the custom
        ' condition runs once per winProps object.
        bCondition = PartID = 79
        If bCondition Then
            If winProps.CFNotSet_ICAP576 Then
                winProps.CF_ICAP576 = Me.CustomCondition("ICAP576", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_ICAP576 = False
            End If
            bCondition = winProps.CF_ICAP576
        End If
        ' The cut-out segment assigns rc instead of appending, which discards any incoming rc.
        ' That is why its history entry uses New_Or_Changed_Instruction_Value while every later
        ' piece uses Attached_Standard_Value_To_Value.
        If bCondition Then
            instValue = "CUT OUT: "
            rc = instValue
            ' Each history call receives the whole rc built so far, not just the fragment. For
            ' example, after the width "10" is appended, rc is "CUT OUT: 10".
            Me.AddHistoryLogEntryStandardValueRule(54322, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.New_Or_Changed_Instruction_Value, BomHistoryTargets.Value, "CUT OUT: ")
            instValue = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Cut Out Width")
            rc = [String].Concat(rc, instValue)
            Me.AddHistoryLogEntryVirtualFunctionRule(54323, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Attached_Standard_Value_To_Value, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Get Other Assembly Instruction Value", "Current Assembly", _
                                                  "Glass Cut Out Width")
            instValue = " X "
            rc = [String].Concat(rc, instValue)
            Me.AddHistoryLogEntryStandardValueRule(54325, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Attached_Standard_Value_To_Value, BomHistoryTargets.Value, " X ")
            instValue = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Cut Out Height")
            rc = [String].Concat(rc, instValue)
            Me.AddHistoryLogEntryVirtualFunctionRule(54324, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Attached_Standard_Value_To_Value, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Get Other Assembly Instruction Value", "Current Assembly", _
                                                  "Glass Cut Out Height")
        End If
        ' Unlike the other segments, this check has no PartID guard. The rectangle condition is
        ' therefore evaluated, and cached, for every part, and the space plus custom value is
        ' appended whenever it is false.
        If winProps.CFNotSet_AcI578Crectangle Then
            winProps.CF_AcI578Crectangle = Me.CustomCondition("AcI578Crectangle", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI578Crectangle = False
        End If
        bCondition = Not winProps.CF_AcI578Crectangle
        If bCondition Then
            instValue = " "
            rc = [String].Concat(rc, instValue)
            Me.AddHistoryLogEntryStandardValueRule(60948, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Attached_Standard_Value_To_Value, BomHistoryTargets.Value, " ")
            ' The custom routine receives a parameter built from the same oAttributes, so it sees
            ' the same assembly context as the instruction lookups.
            instValue = Me.CustomBOMValue("GETCURRENTAINST578", New CustomBOMValueParam(oAttributes))
            rc = [String].Concat(rc, instValue)
            Me.AddHistoryLogEntryCustomFunctionRule(60947, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Attached_Standard_Value_To_Value, BomHistoryTargets.Value, "GETCURRENTAINST578")
        End If
        ' ICAP215 gates the bore segment. It is tested again further down for the backset segment,
        ' and that second test reads the cached flag instead of calling CustomCondition again.
        bCondition = PartID = 79
        If bCondition Then
            If winProps.CFNotSet_ICAP215 Then
                winProps.CF_ICAP215 = Me.CustomCondition("ICAP215", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_ICAP215 = False
            End If
            bCondition = winProps.CF_ICAP215
        End If
        If bCondition Then
            instValue = " BORE: "
            rc = [String].Concat(rc, instValue)
            Me.AddHistoryLogEntryStandardValueRule(54326, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Attached_Standard_Value_To_Value, BomHistoryTargets.Value, " BORE: ")
            instValue = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Lock Bore")
            rc = [String].Concat(rc, instValue)
            Me.AddHistoryLogEntryVirtualFunctionRule(54327, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Attached_Standard_Value_To_Value, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Get Other Assembly Instruction Value", "Current Assembly", _
                                                  "Lock Bore")
        End If
        ' When ICAP220 holds, the dead bolt and its offset are appended with " - " separators and
        ' a fixed "DB" suffix. Example: bolt "A" and offset "2" append " - A - 2DB".
        bCondition = PartID = 79
        If bCondition Then
            If winProps.CFNotSet_ICAP220 Then
                winProps.CF_ICAP220 = Me.CustomCondition("ICAP220", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_ICAP220 = False
            End If
            bCondition = winProps.CF_ICAP220
        End If
        If bCondition Then
            instValue = " - "
            rc = [String].Concat(rc, instValue)
            Me.AddHistoryLogEntryStandardValueRule(54328, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Attached_Standard_Value_To_Value, BomHistoryTargets.Value, " - ")
            instValue = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Dead Bolt")
            rc = [String].Concat(rc, instValue)
            Me.AddHistoryLogEntryVirtualFunctionRule(54329, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Attached_Standard_Value_To_Value, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Get Other Assembly Instruction Value", "Current Assembly", _
                                                  "Dead Bolt")
            instValue = " - "
            rc = [String].Concat(rc, instValue)
            Me.AddHistoryLogEntryStandardValueRule(54330, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Attached_Standard_Value_To_Value, BomHistoryTargets.Value, " - ")
            instValue = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Dead Bolt Offset")
            rc = [String].Concat(rc, instValue)
            Me.AddHistoryLogEntryVirtualFunctionRule(54331, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Attached_Standard_Value_To_Value, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Get Other Assembly Instruction Value", "Current Assembly", _
                                                  "Dead Bolt Offset")
            instValue = "DB"
            rc = [String].Concat(rc, instValue)
            Me.AddHistoryLogEntryStandardValueRule(54332, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Attached_Standard_Value_To_Value, BomHistoryTargets.Value, "DB")
        End If
        ' This is the second use of ICAP215. CFNotSet_ICAP215 is already False if the bore block
        ' evaluated it, so only the cached CF_ICAP215 is read.
        bCondition = PartID = 79
        If bCondition Then
            If winProps.CFNotSet_ICAP215 Then
                winProps.CF_ICAP215 = Me.CustomCondition("ICAP215", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_ICAP215 = False
            End If
            bCondition = winProps.CF_ICAP215
        End If
        If bCondition Then
            instValue = " BACKSET:"
            rc = [String].Concat(rc, instValue)
            Me.AddHistoryLogEntryStandardValueRule(54336, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Attached_Standard_Value_To_Value, BomHistoryTargets.Value, " BACKSET:")
            instValue = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Bore Backset")
            rc = [String].Concat(rc, instValue)
            Me.AddHistoryLogEntryVirtualFunctionRule(54333, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Attached_Standard_Value_To_Value, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Get Other Assembly Instruction Value", "Current Assembly", _
                                                  "Bore Backset")
            instValue = " HEIGHT: "
            rc = [String].Concat(rc, instValue)
            Me.AddHistoryLogEntryStandardValueRule(54335, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Attached_Standard_Value_To_Value, BomHistoryTargets.Value, " HEIGHT: ")
            instValue = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Bore Height")
            rc = [String].Concat(rc, instValue)
            Me.AddHistoryLogEntryVirtualFunctionRule(54334, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Attached_Standard_Value_To_Value, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Get Other Assembly Instruction Value", "Current Assembly", _
                                                  "Bore Height")
        End If
        ' ICAP552 adds the latch preparation after " / ".
        bCondition = PartID = 79
        If bCondition Then
            If winProps.CFNotSet_ICAP552 Then
                winProps.CF_ICAP552 = Me.CustomCondition("ICAP552", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_ICAP552 = False
            End If
            bCondition = winProps.CF_ICAP552
        End If
        If bCondition Then
            instValue = " / "
            rc = [String].Concat(rc, instValue)
            Me.AddHistoryLogEntryStandardValueRule(54338, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Attached_Standard_Value_To_Value, BomHistoryTargets.Value, " / ")
            instValue = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Latch preparation")
            rc = [String].Concat(rc, instValue)
            Me.AddHistoryLogEntryVirtualFunctionRule(54337, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Attached_Standard_Value_To_Value, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Get Other Assembly Instruction Value", "Current Assembly", _
                                                  "Latch preparation")
        End If
        ' oRule is set to rule 59009 before the question lookups below. It is then switched to
        ' 59008 just before the style lookup, so each step runs under the number matching its
        ' history entry.
        oRule.SetMainProperties(59009, 0, 0, 79, 628, 0)
        ' AndAlso binds tighter than OrElse, so these are two alternatives. For a window panel the
        ' sidelite style answer is checked; for any other product type the slab style answer is
        ' checked. Each alternative needs part 79, and only the question matching the product type
        ' is read.
        If PartID = 79 AndAlso winProps.iPType = ProductTypes.WindowPanel AndAlso Me.CSRuleVariableValue(oRule, New RuleVariable("QV2_SidelitePanel_SteelSideliteStyleAnswer", RuleVariableTypes.QuestionAnswerValue, winProps.QV2_SidelitePanel_SteelSideliteStyleAnswer, RuleSections.Questions, "Sidelite Panel", "Steel Sidelite Style")) = "Executive Panel" OrElse _
         PartID = 79 AndAlso winProps.iPType <> ProductTypes.WindowPanel AndAlso Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_DoorPanel_SteelSlabStyleAnswer", RuleVariableTypes.QuestionAnswerValue, winProps.QV4_DoorPanel_SteelSlabStyleAnswer, RuleSections.Questions, "Door Panel", "Steel Slab Style")) = "Executive Panel" Then
            instValue = " "
            rc = [String].Concat(rc, instValue)
            Me.AddHistoryLogEntryStandardValueRule(59009, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Attached_Standard_Value_To_Value, BomHistoryTargets.Value, " ")
            oRule.SetMainProperties(59008, 0, 0, 79, 628, 0)
            instValue = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Noble Panel Style")
            rc = [String].Concat(rc, instValue)
            Me.AddHistoryLogEntryVirtualFunctionRule(59008, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Attached_Standard_Value_To_Value, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Get Other Assembly Instruction Value", "Current Assembly", _
                                                  "Noble Panel Style")
        End If
        ' Example for part 79 with only ICAP576 true and the rectangle condition true: width "10"
        ' and height "20" give "CUT OUT: 10 X 20".
        Return rc
    End Function

    ''' <summary>
    ''' Builds the value for parts 330 and 331 as moulding width " X " height, then an optional
    ''' shape, a space, and an optional moulding type. For any other part, only the moulding-type
    ''' step is tried, and its guard also needs part 330 or 331, so rc comes back unchanged.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case628_R56227( _
        ByVal AssemblyID As Integer, _
        ByVal PartID As Integer, _
        ByVal InstructionID As Integer, _
        ByVal rc As String, _
        ByVal oRule As BOMRule, _
        ByVal winProps As WindowInfo_WNPIV628, _
        ByVal oAttributes As BOMLookupRoutineAttributes _
        ) As String
        Dim instValue As String = String.Empty
        Dim bCondition As Boolean

        ' This branch assigns rc instead of appending, so for these two parts any incoming rc is
        ' replaced by the moulding width.
        If PartID = 331 OrElse PartID = 330 Then
            instValue = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Moulding Width")
            rc = instValue
            Me.AddHistoryLogEntryVirtualFunctionRule(54623, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.New_Or_Changed_Instruction_Value, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Get Other Assembly Instruction Value", "Current Assembly", _
                                                  "Glass Moulding Width")
            instValue = " X "
            rc = [String].Concat(rc, instValue)
            Me.AddHistoryLogEntryStandardValueRule(54626, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Attached_Standard_Value_To_Value, BomHistoryTargets.Value, " X ")
            instValue = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Moulding Height")
            rc = [String].Concat(rc, instValue)
            Me.AddHistoryLogEntryVirtualFunctionRule(54628, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Attached_Standard_Value_To_Value, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Get Other Assembly Instruction Value", "Current Assembly", _
                                                  "Glass Moulding Height")
        End If
        ' The shape is excluded for assemblies 55–60, 68–71 and 111–120. The same assembly list is
        ' repeated for part 330 here and for part 331 below.
        bCondition = AssemblyID <> 55 AndAlso AssemblyID <> 56 AndAlso AssemblyID <> 57 AndAlso AssemblyID <> 58 AndAlso AssemblyID <> 59 AndAlso AssemblyID <> 71 AndAlso AssemblyID <> 70 AndAlso AssemblyID <> 69 AndAlso AssemblyID <> 68 AndAlso AssemblyID <> 60 AndAlso AssemblyID <> 111 AndAlso AssemblyID <> 112 AndAlso AssemblyID <> 113 AndAlso AssemblyID <> 114 AndAlso _
         AssemblyID <> 115 AndAlso AssemblyID <> 116 AndAlso AssemblyID <> 117 AndAlso AssemblyID <> 118 AndAlso AssemblyID <> 119 AndAlso AssemblyID <> 120 AndAlso PartID = 330
        If bCondition Then
            If winProps.CFNotSet_AcI578Crectangle Then
                winProps.CF_AcI578Crectangle = Me.CustomCondition("AcI578Crectangle", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI578Crectangle = False
            End If
            bCondition = Not winProps.CF_AcI578Crectangle
        End If
        ' The second test only runs when the first is false. Together they mean: assembly not
        ' excluded, part 330 or 331, and the rectangle condition false. For example, assembly 61
        ' with part 331 fails the first test on PartID and passes the second. The cache means the
        ' custom condition is called once at most.
        If Not bCondition Then
            bCondition = AssemblyID <> 55 AndAlso AssemblyID <> 56 AndAlso AssemblyID <> 57 AndAlso AssemblyID <> 58 AndAlso AssemblyID <> 59 AndAlso AssemblyID <> 71 AndAlso AssemblyID <> 70 AndAlso AssemblyID <> 69 AndAlso AssemblyID <> 68 AndAlso AssemblyID <> 60 AndAlso AssemblyID <> 111 AndAlso AssemblyID <> 112 AndAlso AssemblyID <> 113 AndAlso AssemblyID <> 114 AndAlso _
             AssemblyID <> 115 AndAlso AssemblyID <> 116 AndAlso AssemblyID <> 117 AndAlso AssemblyID <> 118 AndAlso AssemblyID <> 119 AndAlso AssemblyID <> 120 AndAlso PartID = 331
            If bCondition Then
                If winProps.CFNotSet_AcI578Crectangle Then
                    winProps.CF_AcI578Crectangle = Me.CustomCondition("AcI578Crectangle", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI578Crectangle = False
                End If
                bCondition = Not winProps.CF_AcI578Crectangle
            End If
        End If
        ' When the shape applies, it is appended after a space. Example: "24 X 36" with shape
        ' "OVAL" becomes "24 X 36 OVAL".
        If bCondition Then
            instValue = " "
            rc = [String].Concat(rc, instValue)
            Me.AddHistoryLogEntryStandardValueRule(56414, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Attached_Standard_Value_To_Value, BomHistoryTargets.Value, " ")
            instValue = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Shape")
            rc = [String].Concat(rc, instValue)
            Me.AddHistoryLogEntryVirtualFunctionRule(56413, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Attached_Standard_Value_To_Value, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Get Other Assembly Instruction Value", "Current Assembly", _
                                                  "Glass Shape")
        End If
        ' A trailing space is added for both parts whether or not the shape was added, so the
        ' moulding type below is always separated from the preceding text.
        If PartID = 331 OrElse PartID = 330 Then
            instValue = " "
            rc = [String].Concat(rc, instValue)
            Me.AddHistoryLogEntryStandardValueRule(54630, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Attached_Standard_Value_To_Value, BomHistoryTargets.Value, " ")
        End If
        ' oRule carries rule 54632, the same number used in the moulding-type history entry, while
        ' the question answers are read.
        oRule.SetMainProperties(54632, 0, 0, 330, 628, 0)
        ' The four alternatives pair each part with its product type. A non-window-panel product
        ' reads the door panel glass moulding answer, and a window panel reads the sidelite glass
        ' moulding answer. The moulding type is appended when the chosen answer is anything other
        ' than "Unanswered".
        If PartID = 331 AndAlso winProps.iPType <> ProductTypes.WindowPanel AndAlso Me.CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.QuestionAnswerValue, winProps.QV5_DoorPanel_GlassMouldingAnswer, RuleSections.Questions, "Door Panel", "Glass Moulding")) <> "Unanswered" OrElse _
         PartID = 330 AndAlso winProps.iPType <> ProductTypes.WindowPanel AndAlso Me.CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.QuestionAnswerValue, winProps.QV5_DoorPanel_GlassMouldingAnswer, RuleSections.Questions, "Door Panel", "Glass Moulding")) <> "Unanswered" OrElse PartID = 330 AndAlso winProps.iPType = ProductTypes.WindowPanel AndAlso Me.CSRuleVariableValue(oRule, New RuleVariable("QV6_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.QuestionAnswerValue, winProps.QV6_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.Questions, "Sidelite Panel", "Sidelite Glass Moulding")) <> "Unanswered" OrElse _
         PartID = 331 AndAlso winProps.iPType = ProductTypes.WindowPanel AndAlso Me.CSRuleVariableValue(oRule, New RuleVariable("QV6_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.QuestionAnswerValue, winProps.QV6_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.Questions, "Sidelite Panel", "Sidelite Glass Moulding")) <> "Unanswered" Then
            instValue = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass/Noble Panel Moulding Type")
            rc = [String].Concat(rc, instValue)
            Me.AddHistoryLogEntryVirtualFunctionRule(54632, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Attached_Standard_Value_To_Value, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Get Other Assembly Instruction Value", "Current Assembly", _
                                                  "Glass/Noble Panel Moulding Type")
        End If
        ' Example for part 330, assembly 61, shape shown and moulding answered: "24 X 36 OVAL "
        ' followed by the moulding type value.
        Return rc
    End Function

#End Region

#End Region

#Region "INSTRUCTION VALUES"

    ''' <summary>
    ''' Entry point that maps an instruction number to its builder. Only 672 is handled here; any
    ''' other number, or a Nothing SourceCommon, returns an empty string.
    ''' </summary>
    Public Overrides Function GetInstructionValue( _
        ByVal SourceCommon As WeltaRia.MIREVELCommon, _
        ByVal AssemblyID As Integer, _
        ByVal InstructionID As Integer _
        ) As String
        Dim rc As String = String.Empty

        ' The early return keeps the builder from dereferencing SourceCommon.Windows when there is
        ' no source.
        If SourceCommon Is Nothing Then Return rc
        Select Case InstructionID
            Case 672
                rc = Me.GetWrappingInstructionValue_Case672(SourceCommon, AssemblyID, InstructionID)
        End Select

        Return rc
    End Function

#Region "Wrapping Instruction Case 672"

    ''' <summary>
    ''' Produces the value for instruction 672 by calling the GenerateSmallDescription custom
    ''' routine for the given assembly.
    ''' </summary>
    Private Function GetWrappingInstructionValue_Case672( _
        ByVal SourceCommon As WeltaRia.MIREVELCommon, _
        ByVal AssemblyID As Integer, _
        ByVal InstructionID As Integer _
        ) As String
        Dim rc As String = String.Empty
        Dim oWindow As WeltaRia.AWindow = Nothing
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        ' Only the first window is used. With no windows, the window, wrapping and grille app stay
        ' Nothing and are still put on oRule.
        If SourceCommon.Windows.Count > 0 Then
            oWindow = SourceCommon.Windows.Item(0)
            oWrapping = oWindow.ParentWrapping
            oGrilleApp = oWindow.Grilleapp
        End If
        ' oRule is filled with the window context before any lookups, although the custom routine
        ' below is given only oAttributes.
        Dim oRule As New BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim instValue As String = String.Empty
        ' The attributes pair SourceCommon with AssemblyID; the custom routine reads its context
        ' through this object.
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceCommon, AssemblyID)
        If True Then
            ' The routine's result becomes the whole instruction value; nothing is concatenated
            ' before or after it.
            instValue = Me.CustomBOMValue("GenerateSmallDescription", New CustomBOMValueParam(oAttributes))
            rc = instValue
            ' The history entry passes -1 for the part because this instruction is not tied to a
            ' part. It uses the Other target rather than Value.
            Me.AddHistoryLogEntryCustomFunctionRule(57807, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.New_Or_Changed_Instruction_Value, NonCS_BillOfMaterials.BomHistoryTargets.Other, "GenerateSmallDescription")
        End If

        Return rc
    End Function

#End Region

#End Region

#Region "WINDOW INFO"

    Private Partial Class WindowInfo_WNAE12
        ''' <summary>
        ''' Holds a window together with the unit type question group, three of its questions, and
        ''' each question's answer text in matching QV fields.
        ''' </summary>
        Public oWindow As WeltaRia.AWindow
        Public Group1_UnitType As WeltaRia.QuestionGroup
        Public Q2_UnitType_MullingConstructionMethod As WeltaRia.Question
        Public QV2_UnitType_MullingConstructionMethodAnswer As String
        Public Q3_UnitType_UnitType As WeltaRia.Question
        Public QV3_UnitType_UnitTypeAnswer As String
        Public Q4_UnitType_CommodityDoor As WeltaRia.Question
        Public QV4_UnitType_CommodityDoorAnswer As String
    End Class

#End Region

End Class
