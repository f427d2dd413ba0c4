' Builds bill-of-materials instruction values for windows. Each GetWindowInstructionValue_CaseNNN
' function takes a source window with an assembly and instruction ID and puts the window, its
' parent wrapping and its grille app into a BOMRule. It then reads this case's question answers
' into a case-specific WindowInfo object and tests a fixed sequence of rule conditions against
' them. A matching rule either replaces the running result (enter data) or appends to it, and each
' applied rule is logged with its rule number and the value as it stands after the change. Where a
' case is split, the Case function tests the gating conditions and passes its current result,
' rule, answer object and lookup attributes to an _R helper, which returns the possibly changed
' value.
Imports WeltaRia
Imports WeltaRia.ProductTypes

Partial Public Class GeneratedScript_BillOfMaterials : Inherits NonCS_BillOfMaterials

#Region "     --- Window Value Functions ---"


    ''' <summary>
    ''' Returns a color code for case 939. It always starts from a lookup on the PVC base color
    ''' answer. If any condition in a chain of unit-type conditions holds, the R72584 helper may
    ''' replace that code with an aluminum exterior color code; with no match the base-color code is
    ''' returned unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case939(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim ReturnCommand As String
        Dim Window As WeltaRia.AWindow = SourceWindow
        Dim Wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim GrilleApp As WeltaRia.AGrilleApp = Nothing

        ' call a sub to parse the grille and window, and set them to the
        '  appropriate variables
        ReturnCommand = String.Empty
        ' The wrapping and grille app come straight from the window's own properties and are
        ' stored on the rule so later condition reads and logging see the whole window context.
        Wrapping = Window.ParentWrapping
        GrilleApp = Window.Grilleapp
        ' construct the BOMRule object
        Dim rule As New BOMRule()
        rule.Window = Window
        rule.Wrapping = Wrapping
        rule.GrilleApp = GrilleApp
        Dim returnValue As String
        Dim paramValue As String
        Dim delim = ""
        Dim bResult As Boolean
        ' get window values in a WinInfo structure
        Dim WinProp As New WindowInfo_WNAIV939(Window)
        ' parameters pairs the source window with the assembly ID; here it only feeds the
        ' custom-condition arguments and is handed on to the helper.
        Dim parameters As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' Rule properties are set before the lookup so the question read and the history entry
        ' that follow run under rule 72582.
        rule.SetMainProperties(72582, 0, 939, 0, 0, 0)
        ' Condition - TRUE
        bResult = True
        ' The condition is the literal True, so this lookup runs on every call and is the baseline
        ' value that later rules may override.
        If bResult Then
            rule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
            ' The base color answer becomes the key passed to the attribute lookup for table
            ' "450", matching the lookup properties set just above.
            paramValue = CSRuleVariableValue(rule, _
            New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Question, _
            WinProp.QV2_BaseColor_BaseColorAnswer, RuleSections.QuoteOptions, "Base Color", _
            "Base Color"))
            returnValue = DataAccess.LookupAttribute(paramValue, String.Empty, String.Empty, "450")
            ' Enter-data semantics: the lookup result replaces the empty starting value rather
            ' than being appended to it.
            ReturnCommand = returnValue
            AddHistoryLogEntryLookupTableRule(72582, ReturnCommand, AssemblyID, InstructionID, -1, -1, BomHistoryActions.EnterData, _
                BomHistoryTargets.InstructionValue, "Slider PVC Base Color Code")
        End If
        ' Switches the rule to 72584 before the unit-type conditions are read. The first condition
        ' needs product type 24 and the answer "Right Operating Panel (Exterior View)", and only
        ' then consults the AcI821Cfx custom condition.
        rule.SetMainProperties(72584, 0, 0, 0, 0, 0)
        ' Condition - Unit Type = Right Operating Panel (Exterior View)
        bResult = WinProp.iPType = 24 AndAlso CSRuleVariableValue(rule, _
        New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, _
        WinProp.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.ProductInformation, "Unit Type", _
        "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)"
        '(AAis189905) [610]
        If bResult Then
            ' Condition - Custom Condition
            If WinProp.CFNotSet_AcI821Cfx Then
                ' Custom conditions are evaluated lazily and cached on WinProp; clearing the
                ' CFNotSet flag right after means the same condition is not evaluated again for
                ' this answer object.
                WinProp.CF_AcI821Cfx = CustomCondition("AcI821Cfx", New CustomBOMValueConditionParam(parameters))
                WinProp.CFNotSet_AcI821Cfx = False
            End If
            ' In the right-operating-panel branch the custom condition must be true, whereas later
            ' branches use the negation of a different custom condition.
            bResult = WinProp.CF_AcI821Cfx
        End If
        ' Each following block runs only while bResult is still False, so the chain acts as an OR
        ' of its conditions and stops testing at the first one that holds. Here the unit must be a
        ' center panel answered "Left & Right Operating Panels" and AcI631Cmo must be false.
        If Not bResult Then
            ' Condition - Unit Type = Left & Right Operating Panels
            bResult = WinProp.iPType = ProductTypes.CenterPanel AndAlso CSRuleVariableValue(rule, _
            New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, _
            WinProp.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.ProductInformation, "Unit Type", _
            "Operating Panel (Exterior View)")) = "Left & Right Operating Panels"
            If bResult Then
                ' Condition - Custom Condition
                If WinProp.CFNotSet_AcI631Cmo Then
                    ' AcI631Cmo is cached the same way in two branches; whichever branch reaches
                    ' it first evaluates it, and the other reuses the stored result.
                    WinProp.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(parameters))
                    WinProp.CFNotSet_AcI631Cmo = False
                End If
                ' Negated, so this branch matches only when the custom condition is false.
                bResult = Not WinProp.CF_AcI631Cmo
            End If
        End If
        'AAis257004
        If Not bResult Then
            ' Condition - Assembly ID = 130
            bResult = (AssemblyID = 130) AndAlso WinProp.iPType = 26
        End If
        ' Reached only when neither the branches above nor the check for assembly 130 with product
        ' type 26 matched. This branch needs a center panel with the 3LITE right-operating answer
        ' and, again, AcI631Cmo false.
        If Not bResult Then
            ' Condition - Unit Type = Right Operating Panel (Exterior View 3LITE)
            bResult = WinProp.iPType = ProductTypes.CenterPanel AndAlso CSRuleVariableValue(rule, _
            New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, _
            WinProp.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.ProductInformation, "Unit Type", _
            "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View 3LITE)"
            'AAis257010
            If bResult Then
                ' Condition - Custom Condition
                If WinProp.CFNotSet_AcI631Cmo Then
                    WinProp.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(parameters))
                    WinProp.CFNotSet_AcI631Cmo = False
                End If
                ' If the left-and-right branch already evaluated AcI631Cmo, the cached value is
                ' reused here without calling CustomCondition again.
                bResult = Not WinProp.CF_AcI631Cmo
            End If
        End If
        ' Last alternative: assembly 130 and a center panel answered "Center Panel Operating
        ' Left"; no custom condition is involved.
        If Not bResult Then
            ' Condition - Assembly ID = 130
            bResult = (AssemblyID = 130) AndAlso _
                      WinProp.iPType = ProductTypes.CenterPanel AndAlso _
                      CSRuleVariableValue(rule, _
                      New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, _
                                       WinProp.QV4_UnitType_OperatingPanelExteriorViewAnswer, _
                                       RuleSections.ProductInformation, "Unit Type", _
                                       "Operating Panel (Exterior View)")) = "Center Panel Operating Left"
        End If
        ' Example: a center panel answered "Left & Right Operating Panels" with AcI631Cmo false
        ' sets bResult True, so the helper gets the chance to override the base color code looked
        ' up above.
        If bResult Then
            ' The current ReturnCommand is passed in so the helper can hand it back unchanged when
            ' its own condition fails.
            ReturnCommand = GetWindowInstructionValue_Case939_R72584(AssemblyID, _
                                                                     InstructionID, ReturnCommand, rule, _
                                                                     WinProp, parameters)
        End If
        GetWindowInstructionValue_Case939 = ReturnCommand
    End Function
    ''' <summary>
    ''' Applies rule 72583. When the exterior sash paint answer is exactly "Yes", rc is replaced
    ''' with the code looked up from the exterior aluminum base color in table "487". Any other
    ''' answer returns rc as passed.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case939_R72584(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV939, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim returnValue As String = String.Empty
        Dim paramValue As String
        Dim delim As String
        delim = ""
        ' Re-targets the rule from 72584 to 72583, so the question reads and the history entry
        ' below are attributed to this rule.
        oRule.SetMainProperties(72583, 0, 939, 0, 0, 0)
        ' Condition - Color / Finish - Paint Bellevue Mobile Sash Exterior = Yes
        If CSRuleVariableValue(oRule, _
        New RuleVariable("QV6_ColorFinish_PaintBellevueMobileSashExteriorAnswer", RuleVariableTypes.Question, _
        winProps.QV6_ColorFinish_PaintBellevueMobileSashExteriorAnswer, RuleSections.ProductInformation, _
        "Color / Finish", "Paint Bellevue Mobile Sash Exterior")) = "Yes" Then
            ' Lookup properties now point at the simplified aluminum exterior color table,
            ' replacing the PVC base color settings used by rule 72582.
            oRule.SetLookupProperties(404, 487, "Slider Aluminum Exterior Color Code Simplified")
            paramValue = CSRuleVariableValue(oRule, _
            New RuleVariable("QV7_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, _
            winProps.QV7_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.QuoteOptions, _
            "Base Color", "Exterior Aluminum Base Color"))
            ' The aluminum base color answer is the lookup key, and the result overwrites the base
            ' color code the caller passed in.
            returnValue = DataAccess.LookupAttribute(paramValue, String.Empty, String.Empty, "487")
            rc = returnValue
            AddHistoryLogEntryLookupTableRule(72583, rc, AssemblyID, InstructionID, -1, _
                -1, BomHistoryActions.EnterData, BomHistoryTargets.InstructionValue, "Slider Aluminum Exterior Color Code Simplified")
        End If
        GetWindowInstructionValue_Case939_R72584 = rc
    End Function

    ''' <summary>
    ''' Case 758 returns a frame dimension adjusted for the assembly, but only for windows whose
    ''' series ID is 1; any other series gets an empty string.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case758(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim ReturnCommand As String
        Dim Window As WeltaRia.AWindow = SourceWindow
        Dim Wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim GrilleApp As WeltaRia.AGrilleApp = Nothing

        ' call a sub to parse the grille and window, and set them to the
        '  appropriate variables
        ReturnCommand = String.Empty
        Wrapping = Window.ParentWrapping
        GrilleApp = Window.Grilleapp
        Dim rule As New BOMRule()
        rule.Window = Window
        rule.Wrapping = Wrapping
        rule.GrilleApp = GrilleApp
        Dim bResult As Boolean
        ' get window values in a WinInfo structure
        Dim WinProp As New WindowInfo_WNAIV758(Window)
        ' WinProp here only supplies iSeriesID, while parameters carries the window and assembly
        ' ID that the dimension lookups in the helper need.
        Dim parameters As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' The series check is the only gate; no main properties are set on rule in this function
        ' before the helper runs.
        bResult = WinProp.iSeriesID = 1
        If bResult Then 'aais216714
            ' ReturnCommand is still empty at this point, so the helper starts from an empty rc.
            ReturnCommand = GetWindowInstructionValue_Case758_R67258(AssemblyID, InstructionID, ReturnCommand, rule, _
            WinProp, parameters)
        End If
        GetWindowInstructionValue_Case758 = ReturnCommand
    End Function
    ''' <summary>
    ''' Produces a trimmed frame size. Assemblies 126 and 129 start from the frame width, and 127
    ''' and 128 from the frame height; each then subtracts a fixed allowance. Examples: assembly 126
    ''' with width 36 gives 36 - 2.6875 = 33.3125, and assembly 127 with height 48 gives 47.8125.
    ''' Any other assembly ID returns rc unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case758_R67258(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV758, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim InstValue As String = String.Empty
        ' FormatValue and FormatInstValue receive the parsed numbers from FormatAsSingle; they
        ' start at 0 and are reused by every subtraction block below.
        Dim FormatValue As Single = 0
        Dim FormatInstValue As Single = 0
        ' The width and height branches are keyed on different assembly IDs, so rc holds at most
        ' one fetched dimension before the subtraction step.
        If AssemblyID = 126 OrElse AssemblyID = 129 Then
            InstValue = GetWindowDimensionValue(oAttributes, "Frame Width")
            rc = InstValue
            ' Logged as a virtual-function rule with the dimension name, so the history shows
            ' which dimension was fetched and the value it produced.
            AddHistoryLogEntryVirtualFunctionRule(67255, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.EnterData, _
              BomHistoryTargets.InstructionValue, "Get Dimension Value (Window)", "Frame Width")
        End If
        If AssemblyID = 127 OrElse AssemblyID = 128 Then
            InstValue = GetWindowDimensionValue(oAttributes, "Frame Height")
            rc = InstValue
            AddHistoryLogEntryVirtualFunctionRule(67261, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.EnterData, _
              BomHistoryTargets.InstructionValue, "Get Dimension Value (Window)", "Frame Height")
        End If
        ' Each subtraction block follows the same pattern: parse rc, parse the constant, subtract,
        ' and write the difference back as text. The blocks use assembly IDs that do not overlap,
        ' so at most one subtraction applies per call.
        If AssemblyID = 126 Then
            InstValue = "2.6875"
            ' If rc does not parse as a number but is non-empty, it is left as is, so a
            ' non-numeric dimension text passes through unchanged.
            If FormatAsSingle(rc, FormatValue) Then
                If FormatAsSingle(InstValue, FormatInstValue) Then
                    FormatValue -= FormatInstValue
                    rc = SingleToString(FormatValue)
                Else
                    ' If the constant itself fails to parse, rc is replaced by the constant text
                    ' rather than by a difference.
                    rc = InstValue
                End If
            ElseIf rc.Length = 0 Then
                ' An empty rc means no dimension was obtained, so it becomes the m_sError template
                ' filled with the rule number and the operation name.
                rc = String.Format(m_sError, "67257", "subtract from")
            End If
            ' History is written whichever branch ran, so it records the difference, the
            ' passed-through text or the error message.
            AddHistoryLogEntryStandardValueRule(67257, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, _
                BomHistoryTargets.InstructionValue, "2.6875")
        End If
        ' Assembly 129 takes 3 off the frame width; for example, 30.5 becomes 27.5.
        If AssemblyID = 129 Then
            InstValue = "3"
            If FormatAsSingle(rc, FormatValue) Then
                If FormatAsSingle(InstValue, FormatInstValue) Then
                    FormatValue -= FormatInstValue
                    rc = SingleToString(FormatValue)
                Else
                    rc = InstValue
                End If
            ElseIf rc.Length = 0 Then
                ' Same empty-value handling as above, with rule number 67259 in the message.
                rc = String.Format(m_sError, "67259", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(67259, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, _
                BomHistoryTargets.InstructionValue, "3")
        End If
        ' Both height assemblies share the 0.1875 allowance; for example, a height of 60 becomes
        ' 59.8125.
        If AssemblyID = 127 OrElse AssemblyID = 128 Then
            InstValue = "0.1875"
            If FormatAsSingle(rc, FormatValue) Then
                If FormatAsSingle(InstValue, FormatInstValue) Then
                    FormatValue -= FormatInstValue
                    rc = SingleToString(FormatValue)
                Else
                    rc = InstValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "67262", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(67262, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, _
                BomHistoryTargets.InstructionValue, "0.1875")
        End If
        GetWindowInstructionValue_Case758_R67258 = rc
    End Function

    ''' <summary>
    ''' Case 922 maps the anodized sill extension answer to a code: "ESK" for the loose extension,
    ''' "ESI" for the plain one, and an empty string for any other answer.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case922(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim ReturnCommand As String
        Dim Window As WeltaRia.AWindow = SourceWindow
        Dim Wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim GrilleApp As WeltaRia.AGrilleApp = Nothing

        ' call a sub to parse the grille and window, and set them to the
        '  appropriate variables
        ReturnCommand = String.Empty
        Wrapping = Window.ParentWrapping
        GrilleApp = Window.Grilleapp
        ' construct the BOMRule object
        Dim rule As New BOMRule()
        rule.Window = Window
        rule.Wrapping = Wrapping
        rule.GrilleApp = GrilleApp
        Dim returnValue As String = String.Empty
        Dim bResult As Boolean
        ' get window values in a WinInfo structure
        Dim WinProp As New WindowInfo_WNAIV922(Window)
        ' Set properties for rule WNA049
        rule.SetMainProperties(72049, 0, 922, 0, 0, 0)
        ' begin rule WNA049 - Condition - Frame - Anodized Sill Extension = 1 1/4" Anodized Sill Extension - Loose
        bResult = CSRuleVariableValue(rule, _
         New RuleVariable("QV2_Frame_AnodizedSillExtensionAnswer", RuleVariableTypes.Question, _
         WinProp.QV2_Frame_AnodizedSillExtensionAnswer, RuleSections.ProductInformation, _
         "Frame", "Anodized Sill Extension")) = "1 1/4"" Anodized Sill Extension - Loose"
        ' end rule WNA049 - Action - Enter data as "ESK"
        If bResult Then
            ' The doubled quote in the compared text is VB escaping for a single inch mark, so the
            ' answer must read exactly 1 1/4" Anodized Sill Extension - Loose.
            returnValue = "ESK"
            ReturnCommand = returnValue
            ' Both rules use enter data. The two answers differ, so at most one fires; if both
            ' somehow did, the later block would overwrite the earlier one.
            AddHistoryLogEntryStandardValueRule(72049, ReturnCommand, AssemblyID, InstructionID, -1, _
                -1, BomHistoryActions.EnterData, BomHistoryTargets.InstructionValue, "ESK")
        End If
        ' Set properties for rule WNA050
        rule.SetMainProperties(72050, 0, 922, 0, 0, 0)
        ' begin rule WNA050 - Condition - Frame - Anodized Sill Extension = 1 1/4" Anodized Sill Extension
        bResult = CSRuleVariableValue(rule, _
         New RuleVariable("QV2_Frame_AnodizedSillExtensionAnswer", RuleVariableTypes.Question, _
         WinProp.QV2_Frame_AnodizedSillExtensionAnswer, RuleSections.ProductInformation, _
         "Frame", "Anodized Sill Extension")) = "1 1/4"" Anodized Sill Extension"
        ' end rule WNA050 - Action - Enter data as "ESI"
        If bResult Then
            ' The test is exact string equality, so the loose answer, which has the extra " -
            ' Loose" suffix, never matches this rule.
            returnValue = "ESI"
            ReturnCommand = returnValue
            AddHistoryLogEntryStandardValueRule(72050, ReturnCommand, AssemblyID, InstructionID, -1, _
                -1, BomHistoryActions.EnterData, BomHistoryTargets.InstructionValue, "ESI")
        End If
        GetWindowInstructionValue_Case922 = ReturnCommand
    End Function

    ''' <summary>
    ''' Case 796 builds a brickmould code by appending fragments in a fixed order. The order is the
    ''' "BM" prefix, an installation letter, a brickmould-type fragment, an "E" or "-" for the
    ''' anodized sill extension, and then size fragments for wood and capped brickmould. A "Nail Fin
    ''' Only" answer discards all of that and returns "NF".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case796(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim ReturnCommand As String
        Dim Window As WeltaRia.AWindow = SourceWindow
        Dim Wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim GrilleApp As WeltaRia.AGrilleApp = Nothing

        ' call a sub to parse the grille and window, and set them to the
        '  appropriate variables
        ReturnCommand = String.Empty
        Wrapping = Window.ParentWrapping
        GrilleApp = Window.Grilleapp
        ' construct the BOMRule object
        Dim rule As New BOMRule()
        rule.Window = Window
        rule.Wrapping = Wrapping
        rule.GrilleApp = GrilleApp
        Dim returnValue As String = String.Empty
        Dim bResult As Boolean
        ' get window values in a WinInfo structure
        Dim WinProp As New WindowInfo_WNAIV796(Window)
        ' Condition - TRUE
        bResult = True
        ' The prefix is appended unconditionally, so every result other than "NF" starts with
        ' "BM".
        If bResult Then
            returnValue = "BM"
            ' ReturnCommand starts empty, so appending here gives the same result as setting it.
            ReturnCommand &= returnValue
            AddHistoryLogEntryStandardValueRule(67962, ReturnCommand, AssemblyID, InstructionID, -1, _
                -1, BomHistoryActions.AppendData, BomHistoryTargets.InstructionValue, "BM")
        End If
        ' Set properties for rule WNA871
        rule.SetMainProperties(67963, 0, 796, 0, 0, 0)
        ' Condition - Frame - Brickmould Installation = Installed Brickmould
        bResult = CSRuleVariableValue(rule, _
         New RuleVariable("QV2_Frame_BrickmouldInstallationAnswer", RuleVariableTypes.Question, _
         WinProp.QV2_Frame_BrickmouldInstallationAnswer, RuleSections.ProductInformation, _
         "Frame", "Brickmould Installation")) = "Installed Brickmould"
        ' The installed and loose answers are distinct, so at most one of "I" or "K" follows the
        ' prefix, and neither is added for any other installation answer.
        If bResult Then
            returnValue = "I"
            ReturnCommand &= returnValue
            AddHistoryLogEntryStandardValueRule(67963, ReturnCommand, AssemblyID, InstructionID, -1, _
                -1, BomHistoryActions.AppendData, BomHistoryTargets.InstructionValue, "I")
        End If
        ' Set properties for rule WNA872
        rule.SetMainProperties(67964, 0, 796, 0, 0, 0)
        ' Condition - Frame - Brickmould Installation = Loose Brickmould
        bResult = CSRuleVariableValue(rule, _
         New RuleVariable("QV2_Frame_BrickmouldInstallationAnswer", RuleVariableTypes.Question, _
         WinProp.QV2_Frame_BrickmouldInstallationAnswer, RuleSections.ProductInformation, _
         "Frame", "Brickmould Installation")) = "Loose Brickmould"
        If bResult Then
            returnValue = "K"
            ReturnCommand &= returnValue
            AddHistoryLogEntryStandardValueRule(67964, ReturnCommand, AssemblyID, InstructionID, -1, _
                -1, BomHistoryActions.AppendData, BomHistoryTargets.InstructionValue, "K")
        End If
        ' Set properties for rule WNA873
        rule.SetMainProperties(67965, 0, 796, 0, 0, 0)
        ' Condition - Frame - Brickmould or Nail Fin = PVC Brickmould, Ext Sill 1 1/4"
        bResult = CSRuleVariableValue(rule, _
         New RuleVariable("QV3_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question, _
         WinProp.QV3_Frame_BrickmouldorNailFinAnswer, RuleSections.ProductInformation, _
         "Frame", "Brickmould or Nail Fin")) = "PVC Brickmould, Ext Sill 1 1/4"""
        ' The Brickmould or Nail Fin answer is compared against several exact texts in turn. Since
        ' it holds one value, at most one of the fragments tied to that question is appended, and
        ' its place in the code is fixed by where its block sits.
        If bResult Then
            returnValue = "-"
            ReturnCommand &= returnValue
            AddHistoryLogEntryStandardValueRule(67965, ReturnCommand, AssemblyID, InstructionID, -1, _
                -1, BomHistoryActions.AppendData, BomHistoryTargets.InstructionValue, "-")
        End If
        ' Set properties for rule WNA874
        rule.SetMainProperties(67966, 0, 796, 0, 0, 0)
        ' Condition - Frame - Brickmould or Nail Fin = PVC Brickmould w/Nail Fin, Ext Sill 1 1/4"
        bResult = CSRuleVariableValue(rule, _
         New RuleVariable("QV3_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question, _
         WinProp.QV3_Frame_BrickmouldorNailFinAnswer, RuleSections.ProductInformation, _
         "Frame", "Brickmould or Nail Fin")) = "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4"""
        ' The nail-fin variant of the PVC brickmould appends "N" where the plain variant appends
        ' "-".
        If bResult Then
            returnValue = "N"
            ReturnCommand &= returnValue
            AddHistoryLogEntryStandardValueRule(67966, ReturnCommand, AssemblyID, InstructionID, -1, _
                -1, BomHistoryActions.AppendData, BomHistoryTargets.InstructionValue, "N")
        End If
        ' Set properties for rule WNA875
        rule.SetMainProperties(67967, 0, 796, 0, 0, 0)
        ' Condition - Frame - Brickmould or Nail Fin = PVC Brickmould w/ J-Trim, Ext Sill 1 1/4"
        bResult = CSRuleVariableValue(rule, _
         New RuleVariable("QV3_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question, _
         WinProp.QV3_Frame_BrickmouldorNailFinAnswer, RuleSections.ProductInformation, _
         "Frame", "Brickmould or Nail Fin")) = "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4"""
        If bResult Then
            returnValue = "J"
            ReturnCommand &= returnValue
            AddHistoryLogEntryStandardValueRule(67967, ReturnCommand, AssemblyID, InstructionID, -1, _
                -1, BomHistoryActions.AppendData, BomHistoryTargets.InstructionValue, "J")
        End If
        ' Set properties for rule WNA876
        rule.SetMainProperties(73159, 0, 796, 0, 0, 0)
        ' Condition - Frame - Anodized Sill Extension = 1 1/4" Anodized Sill Extension
        bResult = CSRuleVariableValue(rule, _
         New RuleVariable("QV4_Frame_AnodizedSillExtensionAnswer", RuleVariableTypes.Question, _
         WinProp.QV4_Frame_AnodizedSillExtensionAnswer, RuleSections.ProductInformation, _
         "Frame", "Anodized Sill Extension")) = "1 1/4"" Anodized Sill Extension" OrElse CSRuleVariableValue(rule, _
         New RuleVariable("QV4_Frame_AnodizedSillExtensionAnswer", RuleVariableTypes.Question, _
         WinProp.QV4_Frame_AnodizedSillExtensionAnswer, RuleSections.ProductInformation, _
         "Frame", "Anodized Sill Extension")) = "1 1/4"" Anodized Sill Extension - Loose"
        ' The two reads accept either anodized answer. The following rule tests the exact
        ' negation, so for a given answer one of "E" or "-" is appended at this position.
        If bResult Then
            returnValue = "E"
            ReturnCommand &= returnValue
            AddHistoryLogEntryStandardValueRule(73159, ReturnCommand, AssemblyID, InstructionID, -1, _
                -1, BomHistoryActions.AppendData, BomHistoryTargets.InstructionValue, "E")
        End If
        ' Set properties for rule WNA951
        rule.SetMainProperties(73160, 0, 796, 0, 0, 0)
        ' Condition - Frame - Anodized Sill Extension <> 1 1/4" Anodized Sill Extension
        bResult = Not (CSRuleVariableValue(rule, _
         New RuleVariable("QV4_Frame_AnodizedSillExtensionAnswer", RuleVariableTypes.Question, _
         WinProp.QV4_Frame_AnodizedSillExtensionAnswer, RuleSections.ProductInformation, _
         "Frame", "Anodized Sill Extension")) = "1 1/4"" Anodized Sill Extension") AndAlso Not (CSRuleVariableValue(rule, _
         New RuleVariable("QV4_Frame_AnodizedSillExtensionAnswer", RuleVariableTypes.Question, _
         WinProp.QV4_Frame_AnodizedSillExtensionAnswer, RuleSections.ProductInformation, _
         "Frame", "Anodized Sill Extension")) = "1 1/4"" Anodized Sill Extension - Loose")
        ' Example: installed brickmould, "PVC Brickmould, Ext Sill 1 1/4"" and no anodized
        ' extension give "BM" & "I" & "-" & "-" = "BMI--"; with the anodized extension the result
        ' is "BMI-E".
        If bResult Then
            returnValue = "-"
            ReturnCommand &= returnValue
            AddHistoryLogEntryStandardValueRule(73160, ReturnCommand, AssemblyID, InstructionID, -1, _
                -1, BomHistoryActions.AppendData, BomHistoryTargets.InstructionValue, "-")
        End If
        ' Set properties for rule WNA877
        rule.SetMainProperties(67968, 0, 796, 0, 0, 0)
        ' Condition - Frame - Brickmould or Nail Fin = Wood Brickmould, 1 1/2"
        bResult = CSRuleVariableValue(rule, _
         New RuleVariable("QV3_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question, _
         WinProp.QV3_Frame_BrickmouldorNailFinAnswer, RuleSections.ProductInformation, _
         "Frame", "Brickmould or Nail Fin")) = "Wood Brickmould, 1 1/2"""
        ' Wood and capped brickmould sizes are appended after the sill-extension character; for
        ' example, installed "Wood Brickmould, 1 1/2"" without the extension gives "BMI-1W".
        If bResult Then
            returnValue = "1W"
            ReturnCommand &= returnValue
            AddHistoryLogEntryStandardValueRule(67968, ReturnCommand, AssemblyID, InstructionID, -1, _
                -1, BomHistoryActions.AppendData, BomHistoryTargets.InstructionValue, "1W")
        End If
        ' Set properties for rule WNA878
        rule.SetMainProperties(67969, 0, 796, 0, 0, 0)
        ' Condition - Frame - Brickmould or Nail Fin = PVC Capped Wood Brickmould, 1 1/2"
        bResult = CSRuleVariableValue(rule, _
         New RuleVariable("QV3_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question, _
         WinProp.QV3_Frame_BrickmouldorNailFinAnswer, RuleSections.ProductInformation, _
         "Frame", "Brickmould or Nail Fin")) = "PVC Capped Wood Brickmould, 1 1/2"""
        If bResult Then
            returnValue = "1C"
            ReturnCommand &= returnValue
            AddHistoryLogEntryStandardValueRule(67969, ReturnCommand, AssemblyID, InstructionID, -1, _
                -1, BomHistoryActions.AppendData, BomHistoryTargets.InstructionValue, "1C")
        End If
        ' Set properties for rule WNA879
        rule.SetMainProperties(67970, 0, 796, 0, 0, 0)
        ' Condition - Frame - Brickmould or Nail Fin = 2" Wood Brickmould
        bResult = CSRuleVariableValue(rule, _
         New RuleVariable("QV3_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question, _
         WinProp.QV3_Frame_BrickmouldorNailFinAnswer, RuleSections.ProductInformation, _
         "Frame", "Brickmould or Nail Fin")) = "2"" Wood Brickmould"
        If bResult Then
            returnValue = "2W"
            ReturnCommand &= returnValue
            AddHistoryLogEntryStandardValueRule(67970, ReturnCommand, AssemblyID, InstructionID, -1, _
                -1, BomHistoryActions.AppendData, BomHistoryTargets.InstructionValue, "2W")
        End If
        ' Rule 75553 is set just before its own condition, like the others, so the history entry
        ' below carries the same number.
        rule.SetMainProperties(75553, 0, 796, 0, 0, 0)  'AAis279348
        ' Condition - Frame - Brickmould or Nail Fin = Contour Wood Brickmould 2"
        bResult = CSRuleVariableValue(rule, _
         New RuleVariable("QV3_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question, _
         WinProp.QV3_Frame_BrickmouldorNailFinAnswer, RuleSections.ProductInformation, _
         "Frame", "Brickmould or Nail Fin")) = "Contour Wood Brickmould 2"""
        If bResult Then
            returnValue = "3W"
            ReturnCommand &= returnValue
            AddHistoryLogEntryStandardValueRule(75553, ReturnCommand, AssemblyID, InstructionID, -1, _
                -1, BomHistoryActions.AppendData, BomHistoryTargets.InstructionValue, "3W")
        End If
        ' Set properties for rule WNA880
        rule.SetMainProperties(67971, 0, 796, 0, 0, 0)
        ' Condition - Frame - Brickmould or Nail Fin = PVC Capped Wood Brickmould, Ext Sill 2"
        bResult = CSRuleVariableValue(rule, _
         New RuleVariable("QV3_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question, _
         WinProp.QV3_Frame_BrickmouldorNailFinAnswer, RuleSections.ProductInformation, _
         "Frame", "Brickmould or Nail Fin")) = "PVC Capped Wood Brickmould, Ext Sill 2"""
        If bResult Then
            returnValue = "2C"
            ReturnCommand &= returnValue
            AddHistoryLogEntryStandardValueRule(67971, ReturnCommand, AssemblyID, InstructionID, -1, _
                -1, BomHistoryActions.AppendData, BomHistoryTargets.InstructionValue, "2C")
        End If
        ' The contour capped variant shares the question and is appended as "3C".
        rule.SetMainProperties(75552, 0, 796, 0, 0, 0)  'AAis279338
        ' Condition - Frame - Brickmould or Nail Fin = Contour PVC Capped Wood Brickmould 2"
        bResult = CSRuleVariableValue(rule, _
         New RuleVariable("QV3_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question, _
         WinProp.QV3_Frame_BrickmouldorNailFinAnswer, RuleSections.ProductInformation, _
         "Frame", "Brickmould or Nail Fin")) = "Contour PVC Capped Wood Brickmould 2"""
        If bResult Then
            returnValue = "3C"
            ReturnCommand &= returnValue
            AddHistoryLogEntryStandardValueRule(75552, ReturnCommand, AssemblyID, InstructionID, -1, _
                -1, BomHistoryActions.AppendData, BomHistoryTargets.InstructionValue, "3C")
        End If

        'AAis282363
        rule.SetMainProperties(72052, 0, 796, 0, 0, 0)
        ' Condition - Frame - Brickmould or Nail Fin = Nail Fin Only
        bResult = CSRuleVariableValue(rule, _
         New RuleVariable("QV3_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question, _
         WinProp.QV3_Frame_BrickmouldorNailFinAnswer, RuleSections.ProductInformation, _
         "Frame", "Brickmould or Nail Fin")) = "Nail Fin Only"
        ' Nail Fin Only uses enter data, not append, so the "BM" prefix and any letters added
        ' above are replaced and the result is exactly "NF". This only works while the block stays
        ' last.
        If bResult Then
            returnValue = "NF"
            ReturnCommand = returnValue
            AddHistoryLogEntryStandardValueRule(72052, ReturnCommand, AssemblyID, InstructionID, -1, _
                -1, BomHistoryActions.EnterData, BomHistoryTargets.InstructionValue, "NF")
        End If
        GetWindowInstructionValue_Case796 = ReturnCommand
    End Function

    ''' <summary>
    ''' Case 793 returns a hardware code from the keyed option answer: "DB-I" for no key lock,
    ''' "DBKI" with a keylock, or empty for any other answer.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case793(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim ReturnCommand As String
        Dim Window As WeltaRia.AWindow = SourceWindow
        Dim Wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim GrilleApp As WeltaRia.AGrilleApp = Nothing

        ' call a sub to parse the grille and window, and set them to the
        '  appropriate variables
        ReturnCommand = String.Empty
        Wrapping = Window.ParentWrapping
        GrilleApp = Window.Grilleapp
        ' construct the BOMRule object
        Dim rule As New BOMRule()
        rule.Window = Window
        rule.Wrapping = Wrapping
        rule.GrilleApp = GrilleApp
        Dim returnValue As String = String.Empty
        Dim bResult As Boolean
        ' get window values in a WinInfo structure
        Dim WinProp As New WindowInfo_WNAIV793(Window)
        ' Set properties for rule WNA855
        rule.SetMainProperties(67937, 0, 793, 0, 0, 0)
        ' begin rule WNA855 - Condition - Hardware - Keyed Option = No Key Lock
        bResult = CSRuleVariableValue(rule, _
         New RuleVariable("QV2_Hardware_KeyedOptionAnswer", RuleVariableTypes.Question, _
         WinProp.QV2_Hardware_KeyedOptionAnswer, RuleSections.ProductInformation, _
         "Hardware", "Keyed Option")) = "No Key Lock"
        ' end rule WNA855 - Action - Enter data as "DB-I"
        If bResult Then
            returnValue = "DB-I"
            ' Appending to the empty start gives the same result as entering the value; the two
            ' answers are exclusive, so the two codes are never concatenated.
            ReturnCommand &= returnValue
            AddHistoryLogEntryStandardValueRule(67937, ReturnCommand, AssemblyID, InstructionID, -1, _
                -1, BomHistoryActions.AppendData, BomHistoryTargets.InstructionValue, "DB-I")
        End If
        ' Set properties for rule WNA856
        rule.SetMainProperties(67938, 0, 793, 0, 0, 0)
        ' begin rule WNA856 - Condition - Hardware - Keyed Option = With Keylock
        bResult = CSRuleVariableValue(rule, _
         New RuleVariable("QV2_Hardware_KeyedOptionAnswer", RuleVariableTypes.Question, _
         WinProp.QV2_Hardware_KeyedOptionAnswer, RuleSections.ProductInformation, _
         "Hardware", "Keyed Option")) = "With Keylock"
        ' end rule WNA856 - Action - Enter data as "DBKI"
        If bResult Then
            returnValue = "DBKI"
            ReturnCommand &= returnValue
            AddHistoryLogEntryStandardValueRule(67938, ReturnCommand, AssemblyID, InstructionID, -1, _
                -1, BomHistoryActions.AppendData, BomHistoryTargets.InstructionValue, "DBKI")
        End If
        GetWindowInstructionValue_Case793 = ReturnCommand
    End Function

#End Region

End Class
