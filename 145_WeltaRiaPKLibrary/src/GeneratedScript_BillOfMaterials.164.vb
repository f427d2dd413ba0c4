' Computes the text value of two window bill-of-materials instructions, numbered 13 and 27, by
' running a fixed sequence of rules over one window. Each method builds a WindowInfo object and a
' BOMLookupRoutineAttributes for the window and assembly, and prepares one shared BOMRule. Then
' each rule whose conditions hold replaces or adjusts a running string value and writes a history
' entry. Later rules see the value left by earlier ones, so the order of the blocks is the order
' of evaluation. Custom conditions are computed at most once per WindowInfo object, guarded by
' CFNotSet flags, and Case 13 hands its running value and WindowInfo to a second method for
' window-only rules.
Imports WeltaRia
Imports ZALDETIA.DataServices
Imports WeltaRia.PKLibrary.NonCS_BillOfMaterials

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials

    ' *************************************************************************************
    '  The following 3300-level functions contain all of the VB code that was generated
    '  auto-magically. These functions are getting "too big to fix" In a single routine.
    '  That's a real bad DotNet limitation that ran afoul with an undocumented 
    '  windows memory issue from the old VB 6 days.
    '
    '******************************* WINDOW SECTION ***************************************

    Private Function GetWindowInstructionValue_Case13(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        ' Running result; each applied rule replaces or adjusts it, and it is what the function
        ' returns.
        Dim sCurrentVal As String

        ' Holds the answers and cached custom-condition results read by the conditions below; it
        ' is also passed to GetWindowInstructionValue_Case13_R72645, so conditions cached there
        ' are written onto this same object.
        Dim oAWindowInfo As WindowInfo_WNAIV13

        ' Text form of the value a rule works with and of the amount it adds; the two Single
        ' variables hold their parsed forms for the Add Value rule.
        Dim cOldVal As String
        Dim cAddVal As String
        Dim fCurVal As Single
        Dim fAddVal As Single

        Dim oBOMAttributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim oWind As AWindow
        Dim oWrap As MIREVELWrapping
        Dim oGA As AGrilleApp

        Dim bDoInstruction As Boolean

        'Initialize Variables

        oWind = SourceWindow
        sCurrentVal = String.Empty

        oWrap = Nothing
        oGA = Nothing

        oWrap = oWind.ParentWrapping
        oGA = oWind.Grilleapp

        ' One BOMRule is reused by every rule in the method. SetMainProperties is called again
        ' before each condition that passes oRule to CSRuleVariableValue, so that call sees the
        ' rule number most recently set.
        oRule = New BOMRule
        oRule.Window = oWind
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oGA

        cOldVal = "0.0"
        cAddVal = "0.0"
        fCurVal = 0.0#
        fAddVal = 0.0#

        ' Both objects are built anew on each call, so custom conditions cached on oAWindowInfo do
        ' not carry over between calls.
        oAWindowInfo = New WindowInfo_WNAIV13(oWind)
        oBOMAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        bDoInstruction = True

        '---------------------------
        '<Rule type="Value Setting">
        '<AddValue>0.0</AddValue>
        '<OldValue>0.0</OldValue>
        '</Rule>
        '---------------------------

        bDoInstruction = True
        If bDoInstruction Then


            ' This first rule runs unconditionally and starts the result from the window's Frame
            ' Height, discarding the empty initial value.
            cOldVal = GetWindowDimensionValue(oBOMAttributes, "Frame Height")
            sCurrentVal = cOldVal

            'Begin Custom Code "wnaiv13-SpareInfo" 
            'End Custom Code "wnaiv13-SpareInfo" 

            'History logging - rule: Get Dimension Value (Window)
            Call AddHistoryLogEntryVirtualFunctionRule(18, sCurrentVal, AssemblyID, InstructionID, , , BomHistoryActions.GenerateBOM, BomHistoryTargets.BomText, "Get Dimension Value (Window)", "Frame Height")

        End If

        ' Assembly 15 or 16 takes the first decrease; the second check is tried only when the
        ' first did not match, so the two act as alternatives.
        bDoInstruction = False
        If AssemblyID = 15 Then
            bDoInstruction = True
        Else
            bDoInstruction = False
        End If

        If bDoInstruction = False Then
            If AssemblyID = 16 Then
                bDoInstruction = True
            Else
                bDoInstruction = False
            End If

        End If

        If bDoInstruction Then


            cAddVal = "0.0625"
            ' The decrease is computed from oBOMAttributes, not from sCurrentVal, and its result
            ' replaces sCurrentVal outright.
            cOldVal = DecreaseWindowDimensionValue(oBOMAttributes, "Frame Height", "0.0625")
            sCurrentVal = cOldVal

            'Begin Custom Code "wnaiv13-SpareInfo" 
            'End Custom Code "wnaiv13-SpareInfo" 

            'History logging - rule: Decrease Dimension Value (Window)
            Call AddHistoryLogEntryVirtualFunctionRule(26752, sCurrentVal, AssemblyID, InstructionID, , , BomHistoryActions.GenerateBOM, BomHistoryTargets.BomText, "Decrease Dimension Value (Window)", "Frame Height", "0.0625")

        End If

        ' Same assemblies as above, further limited to a negative DV1_CallHeightValue; this block
        ' is independent of the previous one, so both can apply in one call.
        bDoInstruction = False
        If (AssemblyID = 15 AndAlso oAWindowInfo.DV1_CallHeightValue < 0) Then
            bDoInstruction = True
        Else
            bDoInstruction = False
        End If

        If bDoInstruction = False Then
            If (AssemblyID = 16 AndAlso oAWindowInfo.DV1_CallHeightValue < 0) Then
                bDoInstruction = True
            Else
                bDoInstruction = False
            End If

        End If

        If bDoInstruction Then


            cAddVal = "0.125"
            cOldVal = DecreaseWindowDimensionValue(oBOMAttributes, "Frame Height", "0.125")
            sCurrentVal = cOldVal

            'Begin Custom Code "wnaiv13-SpareInfo" 
            'End Custom Code "wnaiv13-SpareInfo" 

            'History logging - rule: Decrease Dimension Value (Window)
            Call AddHistoryLogEntryVirtualFunctionRule(66251, sCurrentVal, AssemblyID, InstructionID, , , BomHistoryActions.GenerateBOM, BomHistoryTargets.BomText, "Decrease Dimension Value (Window)", "Frame Height", "0.125")

        End If

        ' Third independent decrease, for assemblies 15 and 16 whose sill type answer is exactly
        ' "Handicapped"; any other spelling or an empty answer skips it.
        bDoInstruction = False
        If (AssemblyID = 15 AndAlso (oAWindowInfo.QV3_Frame_SillTypeAnswer = "Handicapped")) Then
            bDoInstruction = True
        Else
            bDoInstruction = False
        End If

        If bDoInstruction = False Then
            If (AssemblyID = 16 AndAlso (oAWindowInfo.QV3_Frame_SillTypeAnswer = "Handicapped")) Then
                bDoInstruction = True
            Else
                bDoInstruction = False
            End If

        End If

        If bDoInstruction Then


            cAddVal = "0.5"
            cOldVal = DecreaseWindowDimensionValue(oBOMAttributes, "Frame Height", "0.5")
            sCurrentVal = cOldVal

            'Begin Custom Code "wnaiv13-SpareInfo" 
            'End Custom Code "wnaiv13-SpareInfo" 

            'History logging - rule: Decrease Dimension Value (Window)
            Call AddHistoryLogEntryVirtualFunctionRule(53868, sCurrentVal, AssemblyID, InstructionID, , , BomHistoryActions.GenerateBOM, BomHistoryTargets.BomText, "Decrease Dimension Value (Window)", "Frame Height", "0.5")

        End If

        ' Sets rule 55273 before the two conditions below, both of which pass oRule to
        ' CSRuleVariableValue.
        oRule.SetMainProperties(55273, 125, 13, 0, 0, 0)
        bDoInstruction = False
        ' Assembly 80 or 125, product type Window, and a transom frame material that
        ' CSRuleVariableValue resolves to exactly "Welded PVC".
        If (AssemblyID = 80 AndAlso (oAWindowInfo.iPType = ProductTypes.Window) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.VB, oAWindowInfo.QV4_Frame_TransomFrameMaterialAnswer, RuleSections.Window, "Frame", "Transom Frame Material")) = "Welded PVC")) Then
            bDoInstruction = True
        Else
            bDoInstruction = False
        End If

        If bDoInstruction = False Then
            If (AssemblyID = 125 AndAlso (oAWindowInfo.iPType = ProductTypes.Window) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.VB, oAWindowInfo.QV4_Frame_TransomFrameMaterialAnswer, RuleSections.Window, "Frame", "Transom Frame Material")) = "Welded PVC")) Then
                bDoInstruction = True
            Else
                bDoInstruction = False
            End If

        End If

        If bDoInstruction Then


            cAddVal = ".25"

            ' Add Value rule: both the current value and the amount must parse as Single before
            ' they are summed. For example, a current value of 47.5 becomes 47.75 and is turned
            ' back into text by SingleToString.
            If FormatAsSingle(sCurrentVal, fCurVal) Then
                If FormatAsSingle(cAddVal, fAddVal) Then
                    fCurVal += fAddVal
                    sCurrentVal = SingleToString(fCurVal)
                Else
                    ' If the amount cannot be parsed, the amount text itself becomes the result.
                    sCurrentVal = cAddVal
                End If

            Else
                ' An unparsable current value is left as it is unless it is empty; an empty one is
                ' replaced by the m_sError format filled with the rule number and the verb.
                If sCurrentVal.Length = 0 Then
                    sCurrentVal = String.Format(m_sError, "55273", "add to")
                End If

            End If

            'History logging - rule: Add Value
            Call AddHistoryLogEntryStandardValueRule(55273, sCurrentVal, AssemblyID, InstructionID, , , BomHistoryActions.Add, BomHistoryTargets.BomText, ".25")

        End If


        ' Decided from oWind.ProductType, not from the oAWindowInfo.iPType tested above; the
        ' follow-on rules receive the running value and return the adjusted one.
        bDoInstruction = (oWind.ProductType = ProductTypes.Window)
        If bDoInstruction Then

            sCurrentVal = GetWindowInstructionValue_Case13_R72645(AssemblyID, InstructionID, sCurrentVal, oRule, oAWindowInfo, oBOMAttributes)
        End If

        ' If no rule after the first applied, this is still the Frame Height text from the first
        ' rule.
        Return sCurrentVal

    End Function
    ''' <summary>
    ''' Applies the two Prep for BM subtraction rules to the value rc handed in by
    ''' GetWindowInstructionValue_Case13 and returns the result. It reuses that caller's BOMRule,
    ''' WindowInfo and attributes, so rule numbers set here change the caller's oRule, and cached
    ''' custom conditions are stored on the caller's object.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case13_R72645(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV13, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        'this "MERGE" instruction must enforce mutually exclusive conditions on this cond branch subset.
        Dim cAddVal As String
        Dim fCurVal As Single
        Dim fAddVal As Single

        Dim bDoInstruction As Boolean

        cAddVal = "0.0"
        fCurVal = 0.0#
        fAddVal = 0.0#

        ' Rule 66522 subtracts 0.5 when the Prep for BM (Top) answer, resolved through
        ' CSRuleVariableValue, is exactly "Yes".
        oRule.SetMainProperties(66522, 0, 13, 0, 0, 0)
        bDoInstruction = (CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_PrepforBMTopAnswer", RuleVariableTypes.VB, winProps.QV5_Frame_PrepforBMTopAnswer, RuleSections.Window, "Frame", "Prep for BM (Top)")) = "Yes")
        If bDoInstruction Then

            cAddVal = ".5"

            ' Same parse-then-adjust pattern as the Add Value rule, but subtracting: an rc of 80
            ' becomes 79.5.
            If FormatAsSingle(rc, fCurVal) Then
                If FormatAsSingle(cAddVal, fAddVal) Then
                    fCurVal -= fAddVal
                    rc = SingleToString(fCurVal)
                Else
                    rc = cAddVal
                End If

            Else
                ' An empty unparsable rc becomes the error text for rule 66522; a non-empty
                ' unparsable rc passes through unchanged.
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "66522", "subtract from")
                End If

            End If

            'History logging - rule: Subtract Value
            Call AddHistoryLogEntryStandardValueRule(66522, rc, AssemblyID, InstructionID, , , BomHistoryActions.Subtract, BomHistoryTargets.BomText, ".5")

        End If

        ' Rule 66523 is evaluated independently of 66522. With both Prep answers Yes and the
        ' sidelite condition false, the value drops by 1.0 in total, for example from 80 to 79.
        oRule.SetMainProperties(66523, 0, 13, 0, 0, 0)
        bDoInstruction = (CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_PrepforBMBottomAnswer", RuleVariableTypes.VB, winProps.QV6_Frame_PrepforBMBottomAnswer, RuleSections.Window, "Frame", "Prep for BM (Bottom)")) = "Yes")
        If bDoInstruction Then
            ' The custom condition is computed only the first time it is needed on this winProps
            ' and is read from the cached field afterwards.
            If winProps.CFNotSet_IsGroundLevelDirectSetSeparateSidelite Then
                winProps.CF_IsGroundLevelDirectSetSeparateSidelite = CustomCondition("IsGroundLevelDirectSetSeparateSidelite", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsGroundLevelDirectSetSeparateSidelite = False
            End If

            ' The bottom subtraction is skipped when custom condition
            ' IsGroundLevelDirectSetSeparateSidelite is true.
            bDoInstruction = Not (winProps.CF_IsGroundLevelDirectSetSeparateSidelite)
        End If

        If bDoInstruction Then

            cAddVal = ".5"

            If FormatAsSingle(rc, fCurVal) Then
                If FormatAsSingle(cAddVal, fAddVal) Then
                    fCurVal -= fAddVal
                    rc = SingleToString(fCurVal)
                Else
                    rc = cAddVal
                End If

            Else
                If rc.Length = 0 Then
                    ' Error text for an empty unparsable value carries rule number 66523.
                    rc = String.Format(m_sError, "66523", "subtract from")
                End If

            End If

            'History logging - rule: Subtract Value
            Call AddHistoryLogEntryStandardValueRule(66523, rc, AssemblyID, InstructionID, , , BomHistoryActions.Subtract, BomHistoryTargets.BomText, ".5")

        End If


        Return rc

    End Function


    ''' <summary>
    ''' Instruction 27 looks up a value from the Frame Thickness answer. It then overrides that
    ''' value with a fixed 1.1875 when any of four assembly and custom-condition combinations holds
    ''' for a Wood transom frame.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case27(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sCurrentVal As String

        Dim oAWindowInfo As WindowInfo_WNAIV27

        Dim oBOMAttributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim oWind As AWindow
        Dim oWrap As MIREVELWrapping
        Dim oGA As AGrilleApp

        Dim bDoInstruction As Boolean

        ' Intermediate results of the lookup rule: the frame thickness answer, and the attribute
        ' found for it.
        Dim sTempSpec As String
        Dim sTempAttribute As String

        'Initialize Variables

        oWind = SourceWindow
        sCurrentVal = String.Empty
        sTempSpec = String.Empty
        sTempAttribute = ""
        oWrap = Nothing
        oGA = Nothing

        oWrap = oWind.ParentWrapping
        oGA = oWind.Grilleapp

        oRule = New BOMRule
        oRule.Window = oWind
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oGA

        ' A fresh WindowInfo is built on each call, so custom conditions cached below last only
        ' for this call.
        oAWindowInfo = New WindowInfo_WNAIV27(oWind)
        oBOMAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        bDoInstruction = True

        '--------------
        '<RuleLookupTable>
        '<KeyColumn>238</KeyColumn>
        '<ValueColumn>272</ValueColumn>
        '<FromValue>OldValue</FromValue>
        '<RuleVariable type="ParadigmPlus">
        '	<Name>Frame Setup(Basic Window,Frame Thickness)</Name>
        '	<Equals>Lookup Table</Equals>
        '</RuleVariable>
        '</RuleLookupTable>
        '--------------

        bDoInstruction = True
        ' The Lookup Table rule runs unconditionally. The frame thickness answer is used as the
        ' key, and the attribute from column "272" becomes the starting result. If no set of the
        ' value rule below matches, this lookup result is what the method returns.
        If bDoInstruction Then
            ' Rule 5434 and its lookup columns are set before the answer is read, since
            ' CSRuleVariableValue receives oRule.
            oRule.SetMainProperties(5434, 0, 27, 0, 0, 0)
            oRule.SetLookupProperties(238, 272, "Frame Thickness")

            ' Retrieve the value
            sTempSpec = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_FrameThicknessAnswer", RuleVariableTypes.VB, oAWindowInfo.QV2_Frame_FrameThicknessAnswer, RuleSections.Wrapping, "Frame", "Frame Thickness"))

            ' Lookup the criteria
            sTempAttribute = DirectCast(Me, VSAPKLibrary).DataAccess.LookupAttribute(sTempSpec, String.Empty, String.Empty, "272")
            ' set the return value
            sCurrentVal = sTempAttribute

            'History logging - rule: Lookup Table
            Call AddHistoryLogEntryLookupTableRule(5434, sCurrentVal, AssemblyID, InstructionID, , , BomHistoryActions.GenerateBOM, BomHistoryTargets.BomText, "Frame Thickness")

        End If

        '-------------
        '<Rule type="Value">
        '<Value>1.1875</Value>
        '<OldValue>OldValue</OldValue>
        '<Target>co58531_BOMText_ReturnValue</Target>
        '
        '<RuleVariable type="ParadigmPlus">
        '	<Name>Frame Setup(Transom Frame Material)</Name>
        '	<Equals>Wood</Equals>
        '	</RuleVariable>
        '
        '	<RuleVariable type="Macro">
        '	<Name>A11I681Cstructural</Name>
        '</RuleVariable>
        '
        '	<RuleVariable type="Macro">
        '	<Name>A11I652Cleft</Name>
        '</RuleVariable>
        '</Rule>
        '
        '<Rule type="Value">
        '	<Value>1.1875</Value>
        '	<OldValue>OldValue</OldValue>
        '	<Target>co58531_BOMText_ReturnValue</Target>
        '
        '	<RuleVariable type="ParadigmPlus">
        '	<Name>Frame Setup(Transom Frame Material)</Name>
        '	<Equals>Wood</Equals>
        '	</RuleVariable>
        '
        '	<RuleVariable type="Macro">
        '	<Name>A11I681Cstructural</Name>
        '</RuleVariable>
        '
        '	<RuleVariable type="Macro">
        '	<Name>A11I652Cright</Name>
        '</RuleVariable>
        '</Rule>
        '
        '<Rule type="Value">
        '	<Value>1.1875</Value>
        '	<OldValue>OldValue</OldValue>
        '	<Target>co58531_BOMText_ReturnValue</Target>
        '
        '	<RuleVariable type="ParadigmPlus">
        '	<Name>Frame Setup(Transom Frame Material)</Name>
        '	<Equals>Wood</Equals>
        '	</RuleVariable>
        '
        '	<RuleVariable type="Macro">
        '	<Name>A11I681Cstructural</Name>
        '</RuleVariable>
        '
        '	<RuleVariable type="Macro">
        '	<Name>A11I652Ccenter</Name>
        '</RuleVariable>
        '</Rule>
        '
        '-------------
        oRule.SetMainProperties(58531, 0, 27, 0, 0, 0)
        ' Value rule 58531 has four alternative condition sets, tried in order. Each later set
        ' runs only while bDoInstruction is still False, so the first set that passes decides the
        ' outcome. Set one is assembly 125 with structural and left.
        bDoInstruction = False
        If (AssemblyID = 125 AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.VB, oAWindowInfo.QV3_Frame_TransomFrameMaterialAnswer, RuleSections.Window, "Frame", "Transom Frame Material")) = "Wood")) Then
            bDoInstruction = True
        Else
            bDoInstruction = False
        End If

        If bDoInstruction Then
            ' Each custom condition is computed the first time any set needs it and is then reused
            ' from oAWindowInfo; the transom material check, by contrast, calls
            ' CSRuleVariableValue again in every set.
            If bDoInstruction = True AndAlso oAWindowInfo.CFNotSet_A11I681Cstructural = True Then
                oAWindowInfo.CF_A11I681Cstructural = CustomCondition("A11I681Cstructural", New CustomBOMValueConditionParam(oBOMAttributes))
                oAWindowInfo.CFNotSet_A11I681Cstructural = False
            End If

            ' A false structural result stops set one here, and the left condition is never
            ' computed.
            bDoInstruction = oAWindowInfo.CF_A11I681Cstructural
        End If

        If bDoInstruction Then
            If bDoInstruction = True AndAlso oAWindowInfo.CFNotSet_A11I652Cleft = True Then
                oAWindowInfo.CF_A11I652Cleft = CustomCondition("A11I652Cleft", New CustomBOMValueConditionParam(oBOMAttributes))
                oAWindowInfo.CFNotSet_A11I652Cleft = False
            End If

            bDoInstruction = oAWindowInfo.CF_A11I652Cleft
        End If

        ' Set two: assembly 80 with structural and right.
        If bDoInstruction = False Then
            If (AssemblyID = 80 AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.VB, oAWindowInfo.QV3_Frame_TransomFrameMaterialAnswer, RuleSections.Window, "Frame", "Transom Frame Material")) = "Wood")) Then
                bDoInstruction = True
            Else
                bDoInstruction = False
            End If

            If bDoInstruction Then
                If bDoInstruction = True AndAlso oAWindowInfo.CFNotSet_A11I681Cstructural = True Then
                    oAWindowInfo.CF_A11I681Cstructural = CustomCondition("A11I681Cstructural", New CustomBOMValueConditionParam(oBOMAttributes))
                    oAWindowInfo.CFNotSet_A11I681Cstructural = False
                End If

                bDoInstruction = oAWindowInfo.CF_A11I681Cstructural
            End If

            If bDoInstruction Then
                If bDoInstruction = True AndAlso oAWindowInfo.CFNotSet_A11I652Cright = True Then
                    oAWindowInfo.CF_A11I652Cright = CustomCondition("A11I652Cright", New CustomBOMValueConditionParam(oBOMAttributes))
                    oAWindowInfo.CFNotSet_A11I652Cright = False
                End If

                bDoInstruction = oAWindowInfo.CF_A11I652Cright
            End If

        End If

        ' Set three: assembly 80 with structural and center. For example, assembly 80 with Wood,
        ' structural true, right false and center true fails set two at right, then passes here
        ' using the cached structural result.
        If bDoInstruction = False Then
            If (AssemblyID = 80 AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.VB, oAWindowInfo.QV3_Frame_TransomFrameMaterialAnswer, RuleSections.Window, "Frame", "Transom Frame Material")) = "Wood")) Then
                bDoInstruction = True
            Else
                bDoInstruction = False
            End If

            If bDoInstruction Then
                If bDoInstruction = True AndAlso oAWindowInfo.CFNotSet_A11I681Cstructural = True Then
                    oAWindowInfo.CF_A11I681Cstructural = CustomCondition("A11I681Cstructural", New CustomBOMValueConditionParam(oBOMAttributes))
                    oAWindowInfo.CFNotSet_A11I681Cstructural = False
                End If

                bDoInstruction = oAWindowInfo.CF_A11I681Cstructural
            End If

            If bDoInstruction Then
                If bDoInstruction = True AndAlso oAWindowInfo.CFNotSet_A11I652Ccenter = True Then
                    oAWindowInfo.CF_A11I652Ccenter = CustomCondition("A11I652Ccenter", New CustomBOMValueConditionParam(oBOMAttributes))
                    oAWindowInfo.CFNotSet_A11I652Ccenter = False
                End If

                bDoInstruction = oAWindowInfo.CF_A11I652Ccenter
            End If
        End If

        ' Set four: assembly 125 with structural and center, reached only when set one failed.
        If bDoInstruction = False Then
            If (AssemblyID = 125 AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.VB, oAWindowInfo.QV3_Frame_TransomFrameMaterialAnswer, RuleSections.Window, "Frame", "Transom Frame Material")) = "Wood")) Then
                bDoInstruction = True
            Else
                bDoInstruction = False
            End If

            If bDoInstruction Then
                If bDoInstruction = True AndAlso oAWindowInfo.CFNotSet_A11I681Cstructural = True Then
                    oAWindowInfo.CF_A11I681Cstructural = CustomCondition("A11I681Cstructural", New CustomBOMValueConditionParam(oBOMAttributes))
                    oAWindowInfo.CFNotSet_A11I681Cstructural = False
                End If

                bDoInstruction = oAWindowInfo.CF_A11I681Cstructural
            End If

            If bDoInstruction Then
                If bDoInstruction = True AndAlso oAWindowInfo.CFNotSet_A11I652Ccenter = True Then
                    oAWindowInfo.CF_A11I652Ccenter = CustomCondition("A11I652Ccenter", New CustomBOMValueConditionParam(oBOMAttributes))
                    oAWindowInfo.CFNotSet_A11I652Ccenter = False
                End If

                bDoInstruction = oAWindowInfo.CF_A11I652Ccenter
            End If

        End If

        ' When any set matched, the fixed 1.1875 replaces the lookup result.
        If bDoInstruction Then


            sCurrentVal = "1.1875"

            'History logging - rule: Value
            Call AddHistoryLogEntryStandardValueRule(58531, sCurrentVal, AssemblyID, InstructionID, , , BomHistoryActions.GenerateBOM, BomHistoryTargets.BomText, "1.1875")

        End If

        ' Either the lookup result or 1.1875.
        Return sCurrentVal

    End Function


End Class
