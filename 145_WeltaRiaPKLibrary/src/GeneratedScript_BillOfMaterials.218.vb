' Produces text output values for bill-of-materials instructions, one private function per case
' number, each taking a window, an assembly ID and an instruction ID. Every function builds the
' same context first: it reads the window's parent wrapping and grille app and places them on a
' BOMRule. It then runs one or more rule steps in order, each of which may overwrite or
' arithmetically combine the running output string SCN_OUT, and logs each step that fires with a
' history entry carrying its rule number. Some steps assign fixed literals, others fetch a named
' instruction value from the current assembly through a lookup object built from the window and
' assembly ID, and conditional steps test question-and-answer rule variables read through
' WindowInfo helper objects. Later steps can replace or add to earlier results, so the order of
' steps inside a function decides what is returned.
Option Strict Off
Option Explicit On
Imports WeltaRia
Imports ZALDETIA.DataHandler


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


    ''' <summary>
    ''' Returns the bracketed text as a plain literal, and no lookup or substitution happens in this
    ''' method. The same literal is passed as the logged value, so the history entry shows exactly
    ''' what was returned.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case136(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
      Dim lcfvi_ciraWindow As WeltaRia.AWindow = SourceWindow
      Dim lcfvi_cira_WrapperData As WeltaRia.MIREVELWrapping = Nothing
      Dim lcfvi_cira_GrilleApp As WeltaRia.AGrilleApp = Nothing
      Dim lcfvi_birLog As NonCS_BillOfMaterials.BOMRule
      Dim lcfvi_cirreWRD As WeltaRia.MIREVELWrapping
      Dim lcfvi_VSACX As Boolean
      ' SCN_OUT is the running output. It starts empty and is the value returned when no step
      ' fires.
      Dim SCN_OUT As String = String.Empty

      ' Both context objects are read from the window before the BOMRule is filled, so
      ' SourceWindow must not be Nothing. A null window fails here with a NullReferenceException.
      lcfvi_cira_WrapperData = lcfvi_ciraWindow.ParentWrapping
      lcfvi_cira_GrilleApp = lcfvi_ciraWindow.Grilleapp
      ' The BOMRule holds the window, wrapping and grille app as context. In the methods with
      ' rule-variable conditions, it is the object passed to CSRuleVariableValue after
      ' SetMainProperties.
      lcfvi_birLog = New NonCS_BillOfMaterials.BOMRule
      lcfvi_birLog.Window = lcfvi_ciraWindow
      lcfvi_birLog.Wrapping = lcfvi_cira_WrapperData
      lcfvi_birLog.GrilleApp = lcfvi_cira_GrilleApp
      Dim SCRNAV_11001 As String = String.Empty
      ' The condition is fixed at True, so this step always fires and the function never returns
      ' the initial empty string.
      Dim SCRN_11001 As Boolean = True
      If SCRN_11001 Then
        SCRNAV_11001 = "[LIWorkOrderNumber]"
        SCN_OUT = SCRNAV_11001
        ' Logs the step under the rule number repeated in the trailing comment. Every plain
        ' assignment step in this class passes the two -1 arguments and the InstructionRule and
        ' InstructionOutput pair.
        AddHistoryLogEntryStandardValueRule(5557, SCN_OUT, AssemblyID, InstructionID, -1, -1, BomHistoryActions.InstructionRule, BomHistoryTargets.InstructionOutput, "[LIWorkOrderNumber]")            '*/'5557
      End If


      Return SCN_OUT
    End Function
    ''' <summary>
    ''' Returns the two-character text "00". As a string it does not equal "0", which matters to any
    ''' caller that compares text rather than numbers.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case143(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
      Dim lcfvi_ciraWindow As WeltaRia.AWindow = SourceWindow
      Dim lcfvi_cira_WrapperData As WeltaRia.MIREVELWrapping = Nothing
      Dim lcfvi_cira_GrilleApp As WeltaRia.AGrilleApp = Nothing
      Dim lcfvi_birLog As NonCS_BillOfMaterials.BOMRule
      Dim lcfvi_cirreWRD As WeltaRia.MIREVELWrapping
      Dim lcfvi_VSACX As Boolean
      Dim SCN_OUT As String = String.Empty

      lcfvi_cira_WrapperData = lcfvi_ciraWindow.ParentWrapping
      lcfvi_cira_GrilleApp = lcfvi_ciraWindow.Grilleapp
      lcfvi_birLog = New NonCS_BillOfMaterials.BOMRule
      lcfvi_birLog.Window = lcfvi_ciraWindow
      lcfvi_birLog.Wrapping = lcfvi_cira_WrapperData
      lcfvi_birLog.GrilleApp = lcfvi_cira_GrilleApp
      Dim SCRNAV_11002 As String = String.Empty
      Dim SCRN_11002 As Boolean = True
      If SCRN_11002 Then
        SCRNAV_11002 = "00"
        SCN_OUT = SCRNAV_11002
        AddHistoryLogEntryStandardValueRule(5558, SCN_OUT, AssemblyID, InstructionID, -1, -1, BomHistoryActions.InstructionRule, BomHistoryTargets.InstructionOutput, "00")            '*/'5558
      End If


      Return SCN_OUT
    End Function
    ''' <summary>
    ''' Returns the literal "0". The history entry records the same text, so changing the value
    ''' means changing both the assignment and the last logged argument.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case145(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
      Dim lcfvi_ciraWindow As WeltaRia.AWindow = SourceWindow
      Dim lcfvi_cira_WrapperData As WeltaRia.MIREVELWrapping = Nothing
      Dim lcfvi_cira_GrilleApp As WeltaRia.AGrilleApp = Nothing
      Dim lcfvi_birLog As NonCS_BillOfMaterials.BOMRule
      Dim lcfvi_cirreWRD As WeltaRia.MIREVELWrapping
      Dim lcfvi_VSACX As Boolean
      Dim SCN_OUT As String = String.Empty

      lcfvi_cira_WrapperData = lcfvi_ciraWindow.ParentWrapping
      lcfvi_cira_GrilleApp = lcfvi_ciraWindow.Grilleapp
      lcfvi_birLog = New NonCS_BillOfMaterials.BOMRule
      lcfvi_birLog.Window = lcfvi_ciraWindow
      lcfvi_birLog.Wrapping = lcfvi_cira_WrapperData
      lcfvi_birLog.GrilleApp = lcfvi_cira_GrilleApp
      Dim SCRNAV_11003 As String = String.Empty
      Dim SCRN_11003 As Boolean = True
      If SCRN_11003 Then
        SCRNAV_11003 = "0"
        SCN_OUT = SCRNAV_11003
        AddHistoryLogEntryStandardValueRule(5559, SCN_OUT, AssemblyID, InstructionID, -1, -1, BomHistoryActions.InstructionRule, BomHistoryTargets.InstructionOutput, "0")            '*/'5559
      End If


      Return SCN_OUT
    End Function
    ''' <summary>
    ''' Returns a single space rather than an empty string. A caller testing Length or
    ''' String.IsNullOrEmpty sees a value, while String.IsNullOrWhiteSpace still treats it as blank.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case144(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
      Dim lcfvi_ciraWindow As WeltaRia.AWindow = SourceWindow
      Dim lcfvi_cira_WrapperData As WeltaRia.MIREVELWrapping = Nothing
      Dim lcfvi_cira_GrilleApp As WeltaRia.AGrilleApp = Nothing
      Dim lcfvi_birLog As NonCS_BillOfMaterials.BOMRule
      Dim lcfvi_cirreWRD As WeltaRia.MIREVELWrapping
      Dim lcfvi_VSACX As Boolean
      Dim SCN_OUT As String = String.Empty

      lcfvi_cira_WrapperData = lcfvi_ciraWindow.ParentWrapping
      lcfvi_cira_GrilleApp = lcfvi_ciraWindow.Grilleapp
      lcfvi_birLog = New NonCS_BillOfMaterials.BOMRule
      lcfvi_birLog.Window = lcfvi_ciraWindow
      lcfvi_birLog.Wrapping = lcfvi_cira_WrapperData
      lcfvi_birLog.GrilleApp = lcfvi_cira_GrilleApp
      Dim SCRNAV_11004 As String = String.Empty
      Dim SCRN_11004 As Boolean = True
      If SCRN_11004 Then
        SCRNAV_11004 = " "
        SCN_OUT = SCRNAV_11004
        AddHistoryLogEntryStandardValueRule(5560, SCN_OUT, AssemblyID, InstructionID, -1, -1, BomHistoryActions.InstructionRule, BomHistoryTargets.InstructionOutput, " ")            '*/'5560
      End If


      Return SCN_OUT
    End Function
    ''' <summary>
    ''' Chooses between the current assembly's Bore Backset instruction value and "0" using the
    ''' custom condition ICAP223. The condition is computed only when the cache fields on the
    ''' WindowInfo object show it is not yet set.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case146(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
      Dim lcfvi_ciraWindow As WeltaRia.AWindow = SourceWindow
      Dim lcfvi_cira_WrapperData As WeltaRia.MIREVELWrapping = Nothing
      Dim lcfvi_cira_GrilleApp As WeltaRia.AGrilleApp = Nothing
      Dim lcfvi_vcira As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
      Dim lcfvi_birLog As NonCS_BillOfMaterials.BOMRule
      Dim lcfvi_cirreWRD As WeltaRia.MIREVELWrapping
      Dim lcfvi_VSACX As Boolean
      Dim SCN_OUT As String = String.Empty

      lcfvi_cira_WrapperData = lcfvi_ciraWindow.ParentWrapping
      lcfvi_cira_GrilleApp = lcfvi_ciraWindow.Grilleapp
      lcfvi_birLog = New NonCS_BillOfMaterials.BOMRule
      lcfvi_birLog.Window = lcfvi_ciraWindow
      lcfvi_birLog.Wrapping = lcfvi_cira_WrapperData
      lcfvi_birLog.GrilleApp = lcfvi_cira_GrilleApp
      Dim SCRNAV_11005 As String = String.Empty
      Dim SCRN_11005 As Boolean
      ' The WindowInfo object carries the cached condition result CF_ICAP223 and its not-set flag
      ' CFNotSet_ICAP223 for this window.
      Dim lcfvi_CICAP223data As New GeneratedScript_BillOfMaterials.WindowInfo_WNAIV146(lcfvi_ciraWindow)

      ' The lookup object ties instruction reads to this window and AssemblyID. It is also wrapped
      ' into the parameter passed to CustomCondition.
      lcfvi_vcira = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
      ' Calls CustomCondition only while the not-set flag is raised, then clears the flag so the
      ' second test below reuses the stored result instead of evaluating again.
      If lcfvi_CICAP223data.CFNotSet_ICAP223 Then
        lcfvi_CICAP223data.CF_ICAP223 = CustomCondition("ICAP223", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(lcfvi_vcira))
        lcfvi_CICAP223data.CFNotSet_ICAP223 = False
      End If
      SCRN_11005 = (lcfvi_CICAP223data.CF_ICAP223)
      If SCRN_11005 Then
        ' When the condition holds, the Bore Backset value fetched from the current assembly
        ' becomes the output as returned by the lookup.
        SCRNAV_11005 = GetOtherAssemblyInstructionValue(lcfvi_vcira, "Current Assembly", "Bore Backset")
        SCN_OUT = SCRNAV_11005
        AddHistoryLogEntryVirtualFunctionRule(5561, SCN_OUT, AssemblyID, InstructionID, -1, -1, BomHistoryActions.InstructionRule, BomHistoryTargets.InstructionOutput, "Get Other Assembly Instruction Value", "Current Assembly", "Bore Backset")        '*/'5561
      End If
      ' By this point the first block has normally cleared the flag, so both branches read the
      ' same stored value and exactly one of them fires.
      If lcfvi_CICAP223data.CFNotSet_ICAP223 Then
        lcfvi_CICAP223data.CF_ICAP223 = CustomCondition("ICAP223", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(lcfvi_vcira))
        lcfvi_CICAP223data.CFNotSet_ICAP223 = False
      End If
      ' This is the negated test of the same stored value: when CF_ICAP223 is False the output is
      ' "0", logged under a different rule number than the true branch.
      SCRN_11005 = Not (lcfvi_CICAP223data.CF_ICAP223)
      If SCRN_11005 Then
        SCRNAV_11005 = "0"
        SCN_OUT = SCRNAV_11005
        AddHistoryLogEntryStandardValueRule(59030, SCN_OUT, AssemblyID, InstructionID, -1, -1, BomHistoryActions.InstructionRule, BomHistoryTargets.InstructionOutput, "0")            '*/'59030
      End If


      Return SCN_OUT
    End Function
    ''' <summary>
    ''' Returns the current assembly's KVAL.4.126.10 instruction value when the door panel or the
    ''' sidelite panel glass quantity answer is exactly "2". Otherwise it returns the empty string
    ''' set at the start.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case147(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
      Dim lcfvi_ciraWindow As WeltaRia.AWindow = SourceWindow
      Dim lcfvi_cira_WrapperData As WeltaRia.MIREVELWrapping = Nothing
      Dim lcfvi_cira_GrilleApp As WeltaRia.AGrilleApp = Nothing
      Dim lcfvi_vcira As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
      Dim lcfvi_birLog As NonCS_BillOfMaterials.BOMRule
      Dim lcfvi_cirreWRD As WeltaRia.MIREVELWrapping
      Dim lcfvi_VSACX As Boolean
      Dim SCN_OUT As String = String.Empty

      lcfvi_cira_WrapperData = lcfvi_ciraWindow.ParentWrapping
      lcfvi_cira_GrilleApp = lcfvi_ciraWindow.Grilleapp
      lcfvi_birLog = New NonCS_BillOfMaterials.BOMRule
      lcfvi_birLog.Window = lcfvi_ciraWindow
      lcfvi_birLog.Wrapping = lcfvi_cira_WrapperData
      lcfvi_birLog.GrilleApp = lcfvi_cira_GrilleApp
      Dim SCRNAV_11006 As String = String.Empty
      '*/'59264
      Dim SCRN_11006 As Boolean
      Dim lcfvi_CIQV2_DoorPanel_GlassQuantityAnswerdata As New GeneratedScript_BillOfMaterials.WindowInfo_WNAIV147(lcfvi_ciraWindow)

      ' The lookup object must exist before GetOtherAssemblyInstructionValue is called, because it
      ' supplies the window and AssemblyID for the read.
      lcfvi_vcira = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
      ' SetMainProperties runs before the rule-variable reads, so the BOMRule carries this rule
      ' number and case number 147 while CSRuleVariableValue uses it.
      lcfvi_birLog.SetMainProperties(59264, 0, 147, 0, 0, 0)
      ' The answer is compared as text with "2", so answers such as "2.0" or " 2" do not match.
      SCRN_11006 = (CSRuleVariableValue(lcfvi_birLog, New RuleVariable("QV2_DoorPanel_GlassQuantityAnswer", RuleVariableTypes.QandAVariable, lcfvi_CIQV2_DoorPanel_GlassQuantityAnswerdata.QV2_DoorPanel_GlassQuantityAnswer, eComponents.AllComponents, "Door Panel", "Glass Quantity")) = "2")
      ' The sidelite answer is read only when the door panel test failed, which gives a
      ' short-circuit OR. Door "1" with sidelite "2" still fires the lookup, and door "2" skips
      ' the sidelite read entirely.
      If Not (SCRN_11006) Then
        SCRN_11006 = (CSRuleVariableValue(lcfvi_birLog, New RuleVariable("QV4_SidelitePanel_SideliteGlassQuantityAnswer", RuleVariableTypes.QandAVariable, lcfvi_CIQV2_DoorPanel_GlassQuantityAnswerdata.QV4_SidelitePanel_SideliteGlassQuantityAnswer, eComponents.AllComponents, "Sidelite Panel", "Sidelite Glass Quantity")) = "2")
      End If
      If SCRN_11006 Then
        SCRNAV_11006 = GetOtherAssemblyInstructionValue(lcfvi_vcira, "Current Assembly", "KVAL.4.126.10")
        SCN_OUT = SCRNAV_11006
        AddHistoryLogEntryVirtualFunctionRule(59264, SCN_OUT, AssemblyID, InstructionID, -1, -1, BomHistoryActions.InstructionRule, BomHistoryTargets.InstructionOutput, "Get Other Assembly Instruction Value", "Current Assembly", "KVAL.4.126.10")
      End If


      Return SCN_OUT
    End Function
    ''' <summary>
    ''' Always returns the current assembly's Glass Cut Out Width instruction value as fetched, with
    ''' no conversion.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case148(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
      Dim lcfvi_ciraWindow As WeltaRia.AWindow = SourceWindow
      Dim lcfvi_cira_WrapperData As WeltaRia.MIREVELWrapping = Nothing
      Dim lcfvi_cira_GrilleApp As WeltaRia.AGrilleApp = Nothing
      Dim lcfvi_vcira As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
      Dim lcfvi_birLog As NonCS_BillOfMaterials.BOMRule
      Dim lcfvi_cirreWRD As WeltaRia.MIREVELWrapping
      Dim lcfvi_VSACX As Boolean
      Dim SCN_OUT As String = String.Empty

      lcfvi_cira_WrapperData = lcfvi_ciraWindow.ParentWrapping
      lcfvi_cira_GrilleApp = lcfvi_ciraWindow.Grilleapp
      lcfvi_birLog = New NonCS_BillOfMaterials.BOMRule
      lcfvi_birLog.Window = lcfvi_ciraWindow
      lcfvi_birLog.Wrapping = lcfvi_cira_WrapperData
      lcfvi_birLog.GrilleApp = lcfvi_cira_GrilleApp
      Dim SCRNAV_11007 As String = String.Empty
      lcfvi_vcira = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
      Dim SCRN_11007 As Boolean = True
      If SCRN_11007 Then
        SCRNAV_11007 = GetOtherAssemblyInstructionValue(lcfvi_vcira, "Current Assembly", "Glass Cut Out Width")
        SCN_OUT = SCRNAV_11007
        AddHistoryLogEntryVirtualFunctionRule(5563, SCN_OUT, AssemblyID, InstructionID, -1, -1, BomHistoryActions.InstructionRule, BomHistoryTargets.InstructionOutput, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Cut Out Width")        '*/'5563
      End If


      Return SCN_OUT
    End Function
    ''' <summary>
    ''' Always returns the current assembly's Glass Cut Out Height instruction value as fetched. It
    ''' mirrors the width case above.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case149(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
      Dim lcfvi_ciraWindow As WeltaRia.AWindow = SourceWindow
      Dim lcfvi_cira_WrapperData As WeltaRia.MIREVELWrapping = Nothing
      Dim lcfvi_cira_GrilleApp As WeltaRia.AGrilleApp = Nothing
      Dim lcfvi_vcira As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
      Dim lcfvi_birLog As NonCS_BillOfMaterials.BOMRule
      Dim lcfvi_cirreWRD As WeltaRia.MIREVELWrapping
      Dim lcfvi_VSACX As Boolean
      Dim SCN_OUT As String = String.Empty

      lcfvi_cira_WrapperData = lcfvi_ciraWindow.ParentWrapping
      lcfvi_cira_GrilleApp = lcfvi_ciraWindow.Grilleapp
      lcfvi_birLog = New NonCS_BillOfMaterials.BOMRule
      lcfvi_birLog.Window = lcfvi_ciraWindow
      lcfvi_birLog.Wrapping = lcfvi_cira_WrapperData
      lcfvi_birLog.GrilleApp = lcfvi_cira_GrilleApp
      Dim SCRNAV_11008 As String = String.Empty
      lcfvi_vcira = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
      Dim SCRN_11008 As Boolean = True
      If SCRN_11008 Then
        SCRNAV_11008 = GetOtherAssemblyInstructionValue(lcfvi_vcira, "Current Assembly", "Glass Cut Out Height")
        SCN_OUT = SCRNAV_11008
        AddHistoryLogEntryVirtualFunctionRule(5564, SCN_OUT, AssemblyID, InstructionID, -1, -1, BomHistoryActions.InstructionRule, BomHistoryTargets.InstructionOutput, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Cut Out Height")        '*/'5564
      End If


      Return SCN_OUT
    End Function
    ''' <summary>
    ''' Builds a numeric sum in steps. It starts with the KVAL.4.156.10 value, adds Glass Cut Out
    ''' Width, then adds 3 or 5 depending on panel width when a door or sidelite glass quantity
    ''' answer is "2".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case150(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
      Dim lcfvi_ciraWindow As WeltaRia.AWindow = SourceWindow
      Dim lcfvi_cira_WrapperData As WeltaRia.MIREVELWrapping = Nothing
      Dim lcfvi_cira_GrilleApp As WeltaRia.AGrilleApp = Nothing
      Dim lcfvi_vcira As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
      Dim lcfvi_birLog As NonCS_BillOfMaterials.BOMRule
      Dim lcfvi_cirreWRD As WeltaRia.MIREVELWrapping
      Dim lcfvi_VSACX As Boolean
      Dim SCN_OUT As String = String.Empty

      lcfvi_cira_WrapperData = lcfvi_ciraWindow.ParentWrapping
      lcfvi_cira_GrilleApp = lcfvi_ciraWindow.Grilleapp
      lcfvi_birLog = New NonCS_BillOfMaterials.BOMRule
      lcfvi_birLog.Window = lcfvi_ciraWindow
      lcfvi_birLog.Wrapping = lcfvi_cira_WrapperData
      lcfvi_birLog.GrilleApp = lcfvi_cira_GrilleApp
      Dim SCRNAV_11009 As String = String.Empty
      ' These hold the accumulator and operand for the additions. Each addition reloads the
      ' accumulator from SCN_OUT, so values pass between steps only through the output string.
      Dim lcfvi_VSACV As Single = 0
      Dim lcfvi_VSACV_1 As Single = 0
      Dim SCRN_11009 As Boolean
      Dim lcfvi_CIDV1_PanelWidthValuedata As New GeneratedScript_BillOfMaterials.WindowInfo_WNAIV150(lcfvi_ciraWindow)

      lcfvi_vcira = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
      SCRN_11009 = (True)
      If SCRN_11009 Then
        ' The first step sets the running output to the KVAL value before anything is added to it.
        SCRNAV_11009 = GetOtherAssemblyInstructionValue(lcfvi_vcira, "Current Assembly", "KVAL.4.156.10")
        SCN_OUT = SCRNAV_11009
        AddHistoryLogEntryVirtualFunctionRule(58564, SCN_OUT, AssemblyID, InstructionID, -1, -1, BomHistoryActions.InstructionRule, BomHistoryTargets.InstructionOutput, "Get Other Assembly Instruction Value", "Current Assembly", "KVAL.4.156.10")
        ' The second value goes into the step variable rather than the output, so it can be added
        ' to the first.
        SCRNAV_11009 = GetOtherAssemblyInstructionValue(lcfvi_vcira, "Current Assembly", "Glass Cut Out Width")
        ' Addition happens only when both texts convert to Single. If the running value converts
        ' but the addend does not, the addend text replaces the output. Example: "10" and "20.5"
        ' give 30.5, rendered back to text by SingleToString.
        If FormatAsSingle(SCN_OUT, lcfvi_VSACV) Then
          If FormatAsSingle(SCRNAV_11009, lcfvi_VSACV_1) Then
            lcfvi_VSACV += lcfvi_VSACV_1
            SCN_OUT = SingleToString(lcfvi_VSACV)
          Else
            SCN_OUT = SCRNAV_11009
          End If
        ElseIf SCN_OUT.Length = 0 Then
          SCN_OUT = String.Format(m_sError, "58565", "add to")
        End If
        ' This is logged as OperationRule rather than InstructionRule, which marks an arithmetic
        ' step on the existing output, not a plain assignment.
        AddHistoryLogEntryVirtualFunctionRule(58565, SCN_OUT, AssemblyID, InstructionID, -1, -1, BomHistoryActions.OperationRule, BomHistoryTargets.InstructionOutput, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Cut Out Width")        '*/'58565
      End If
      ' Sets the rule number used for the door and sidelite glass quantity reads of the plus-3
      ' step.
      lcfvi_birLog.SetMainProperties(58566, 0, 150, 0, 0, 0)
      ' A panel width at or below 29.75, together with a glass quantity of "2" on the door panel,
      ' selects the plus-3 step. If the door test fails, the sidelite panel is tried instead.
      ' AndAlso skips the rule-variable read when the width test fails.
      SCRN_11009 = (lcfvi_CIDV1_PanelWidthValuedata.DV1_PanelWidthValue <= 29.75!) AndAlso ((CSRuleVariableValue(lcfvi_birLog, New RuleVariable("QV3_DoorPanel_GlassQuantityAnswer", RuleVariableTypes.QandAVariable, lcfvi_CIDV1_PanelWidthValuedata.QV3_DoorPanel_GlassQuantityAnswer, eComponents.AllComponents, "Door Panel", "Glass Quantity")) = "2"))
      If Not ((SCRN_11009)) Then
        SCRN_11009 = (lcfvi_CIDV1_PanelWidthValuedata.DV1_PanelWidthValue <= 29.75!) AndAlso ((CSRuleVariableValue(lcfvi_birLog, New RuleVariable("QV5_SidelitePanel_SideliteGlassQuantityAnswer", RuleVariableTypes.QandAVariable, lcfvi_CIDV1_PanelWidthValuedata.QV5_SidelitePanel_SideliteGlassQuantityAnswer, eComponents.AllComponents, "Sidelite Panel", "Sidelite Glass Quantity")) = "2"))
      End If
      If SCRN_11009 Then
        SCRNAV_11009 = "3"
        ' Follows the same conversion rules as the first addition. Example: a running "30.5" plus
        ' "3" gives 33.5.
        If FormatAsSingle(SCN_OUT, lcfvi_VSACV) Then
          If FormatAsSingle(SCRNAV_11009, lcfvi_VSACV_1) Then
            lcfvi_VSACV += lcfvi_VSACV_1
            SCN_OUT = SingleToString(lcfvi_VSACV)
          Else
            SCN_OUT = SCRNAV_11009
          End If
        ElseIf SCN_OUT.Length = 0 Then
          SCN_OUT = String.Format(m_sError, "58566", "add to")
        End If
        AddHistoryLogEntryStandardValueRule(58566, SCN_OUT, AssemblyID, InstructionID, -1, -1, BomHistoryActions.OperationRule, BomHistoryTargets.InstructionOutput, "3")        '*/'58566
      End If
      ' The plus-5 step uses the strict opposite width test, so for any one width at most one of
      ' the 3 and 5 additions applies. A width of exactly 29.75 takes the plus-3 path.
      lcfvi_birLog.SetMainProperties(58568, 0, 150, 0, 0, 0)
      SCRN_11009 = (lcfvi_CIDV1_PanelWidthValuedata.DV1_PanelWidthValue > 29.75!) AndAlso ((CSRuleVariableValue(lcfvi_birLog, New RuleVariable("QV3_DoorPanel_GlassQuantityAnswer", RuleVariableTypes.QandAVariable, lcfvi_CIDV1_PanelWidthValuedata.QV3_DoorPanel_GlassQuantityAnswer, eComponents.AllComponents, "Door Panel", "Glass Quantity")) = "2"))
      If Not ((SCRN_11009)) Then
        SCRN_11009 = (lcfvi_CIDV1_PanelWidthValuedata.DV1_PanelWidthValue > 29.75!) AndAlso ((CSRuleVariableValue(lcfvi_birLog, New RuleVariable("QV5_SidelitePanel_SideliteGlassQuantityAnswer", RuleVariableTypes.QandAVariable, lcfvi_CIDV1_PanelWidthValuedata.QV5_SidelitePanel_SideliteGlassQuantityAnswer, eComponents.AllComponents, "Sidelite Panel", "Sidelite Glass Quantity")) = "2"))
      End If
      ' Example: KVAL "10", cut-out width "20", panel width 32 and door glass quantity "2" give 10
      ' + 20 = 30, skip the plus-3 step, then 30 + 5 = 35.
      If SCRN_11009 Then
        SCRNAV_11009 = "5"
        If FormatAsSingle(SCN_OUT, lcfvi_VSACV) Then
          If FormatAsSingle(SCRNAV_11009, lcfvi_VSACV_1) Then
            lcfvi_VSACV += lcfvi_VSACV_1
            SCN_OUT = SingleToString(lcfvi_VSACV)
          Else
            SCN_OUT = SCRNAV_11009
          End If
        ElseIf SCN_OUT.Length = 0 Then
          SCN_OUT = String.Format(m_sError, "58568", "add to")
        End If
        AddHistoryLogEntryStandardValueRule(58568, SCN_OUT, AssemblyID, InstructionID, -1, -1, BomHistoryActions.OperationRule, BomHistoryTargets.InstructionOutput, "5")        '*/'58568
      End If


      ' When neither glass quantity answer is "2", the result is just the sum from the first step.
      Return SCN_OUT
    End Function
    ''' <summary>
    ''' Always returns the current assembly's KVAL.5.126.10 instruction value as fetched, with no
    ''' conversion or arithmetic.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case151(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
      Dim lcfvi_ciraWindow As WeltaRia.AWindow = SourceWindow
      Dim lcfvi_cira_WrapperData As WeltaRia.MIREVELWrapping = Nothing
      Dim lcfvi_cira_GrilleApp As WeltaRia.AGrilleApp = Nothing
      Dim lcfvi_vcira As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
      Dim lcfvi_birLog As NonCS_BillOfMaterials.BOMRule
      Dim lcfvi_cirreWRD As WeltaRia.MIREVELWrapping
      Dim lcfvi_VSACX As Boolean
      Dim SCN_OUT As String = String.Empty

      lcfvi_cira_WrapperData = lcfvi_ciraWindow.ParentWrapping
      lcfvi_cira_GrilleApp = lcfvi_ciraWindow.Grilleapp
      lcfvi_birLog = New NonCS_BillOfMaterials.BOMRule
      lcfvi_birLog.Window = lcfvi_ciraWindow
      lcfvi_birLog.Wrapping = lcfvi_cira_WrapperData
      lcfvi_birLog.GrilleApp = lcfvi_cira_GrilleApp
      Dim SCRNAV_11010 As String = String.Empty
      lcfvi_vcira = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
      Dim SCRN_11010 As Boolean = True
      If SCRN_11010 Then
        SCRNAV_11010 = GetOtherAssemblyInstructionValue(lcfvi_vcira, "Current Assembly", "KVAL.5.126.10")
        SCN_OUT = SCRNAV_11010
        AddHistoryLogEntryVirtualFunctionRule(5568, SCN_OUT, AssemblyID, InstructionID, -1, -1, BomHistoryActions.InstructionRule, BomHistoryTargets.InstructionOutput, "Get Other Assembly Instruction Value", "Current Assembly", "KVAL.5.126.10")        '*/'5568
      End If


      Return SCN_OUT
    End Function
    ''' <summary>
    ''' Returns the fixed text "0" through a step that always fires.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case152(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
      Dim lcfvi_ciraWindow As WeltaRia.AWindow = SourceWindow
      Dim lcfvi_cira_WrapperData As WeltaRia.MIREVELWrapping = Nothing
      Dim lcfvi_cira_GrilleApp As WeltaRia.AGrilleApp = Nothing
      Dim lcfvi_birLog As NonCS_BillOfMaterials.BOMRule
      Dim lcfvi_cirreWRD As WeltaRia.MIREVELWrapping
      Dim lcfvi_VSACX As Boolean
      Dim SCN_OUT As String = String.Empty

      lcfvi_cira_WrapperData = lcfvi_ciraWindow.ParentWrapping
      lcfvi_cira_GrilleApp = lcfvi_ciraWindow.Grilleapp
      lcfvi_birLog = New NonCS_BillOfMaterials.BOMRule
      lcfvi_birLog.Window = lcfvi_ciraWindow
      lcfvi_birLog.Wrapping = lcfvi_cira_WrapperData
      lcfvi_birLog.GrilleApp = lcfvi_cira_GrilleApp
      Dim SCRNAV_11011 As String = String.Empty
      Dim SCRN_11011 As Boolean = True
      If SCRN_11011 Then
        SCRNAV_11011 = "0"
        SCN_OUT = SCRNAV_11011
        AddHistoryLogEntryStandardValueRule(5569, SCN_OUT, AssemblyID, InstructionID, -1, -1, BomHistoryActions.InstructionRule, BomHistoryTargets.InstructionOutput, "0")            '*/'5569
      End If


      Return SCN_OUT
    End Function
    ''' <summary>
    ''' Returns the fixed text "0" through a step that always fires, logged under its own rule
    ''' number.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case153(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
      Dim lcfvi_ciraWindow As WeltaRia.AWindow = SourceWindow
      Dim lcfvi_cira_WrapperData As WeltaRia.MIREVELWrapping = Nothing
      Dim lcfvi_cira_GrilleApp As WeltaRia.AGrilleApp = Nothing
      Dim lcfvi_birLog As NonCS_BillOfMaterials.BOMRule
      Dim lcfvi_cirreWRD As WeltaRia.MIREVELWrapping
      Dim lcfvi_VSACX As Boolean
      Dim SCN_OUT As String = String.Empty

      lcfvi_cira_WrapperData = lcfvi_ciraWindow.ParentWrapping
      lcfvi_cira_GrilleApp = lcfvi_ciraWindow.Grilleapp
      lcfvi_birLog = New NonCS_BillOfMaterials.BOMRule
      lcfvi_birLog.Window = lcfvi_ciraWindow
      lcfvi_birLog.Wrapping = lcfvi_cira_WrapperData
      lcfvi_birLog.GrilleApp = lcfvi_cira_GrilleApp
      Dim SCRNAV_11012 As String = String.Empty
      Dim SCRN_11012 As Boolean = True
      If SCRN_11012 Then
        SCRNAV_11012 = "0"
        SCN_OUT = SCRNAV_11012
        AddHistoryLogEntryStandardValueRule(5570, SCN_OUT, AssemblyID, InstructionID, -1, -1, BomHistoryActions.InstructionRule, BomHistoryTargets.InstructionOutput, "0")            '*/'5570
      End If


      Return SCN_OUT
    End Function
    ''' <summary>
    ''' Returns the text "0." with its trailing period kept exactly as written, so a text comparison
    ''' with "0" fails.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case154(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
      Dim lcfvi_ciraWindow As WeltaRia.AWindow = SourceWindow
      Dim lcfvi_cira_WrapperData As WeltaRia.MIREVELWrapping = Nothing
      Dim lcfvi_cira_GrilleApp As WeltaRia.AGrilleApp = Nothing
      Dim lcfvi_birLog As NonCS_BillOfMaterials.BOMRule
      Dim lcfvi_cirreWRD As WeltaRia.MIREVELWrapping
      Dim lcfvi_VSACX As Boolean
      Dim SCN_OUT As String = String.Empty

      lcfvi_cira_WrapperData = lcfvi_ciraWindow.ParentWrapping
      lcfvi_cira_GrilleApp = lcfvi_ciraWindow.Grilleapp
      lcfvi_birLog = New NonCS_BillOfMaterials.BOMRule
      lcfvi_birLog.Window = lcfvi_ciraWindow
      lcfvi_birLog.Wrapping = lcfvi_cira_WrapperData
      lcfvi_birLog.GrilleApp = lcfvi_cira_GrilleApp
      Dim SCRNAV_11013 As String = String.Empty
      Dim SCRN_11013 As Boolean = True
      If SCRN_11013 Then
        SCRNAV_11013 = "0."
        SCN_OUT = SCRNAV_11013
        AddHistoryLogEntryStandardValueRule(5571, SCN_OUT, AssemblyID, InstructionID, -1, -1, BomHistoryActions.InstructionRule, BomHistoryTargets.InstructionOutput, "0.")            '*/'5571
      End If


      Return SCN_OUT
    End Function
    ''' <summary>
    ''' Returns the fixed text "0" through a step that always fires.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case155(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
      Dim lcfvi_ciraWindow As WeltaRia.AWindow = SourceWindow
      Dim lcfvi_cira_WrapperData As WeltaRia.MIREVELWrapping = Nothing
      Dim lcfvi_cira_GrilleApp As WeltaRia.AGrilleApp = Nothing
      Dim lcfvi_birLog As NonCS_BillOfMaterials.BOMRule
      Dim lcfvi_cirreWRD As WeltaRia.MIREVELWrapping
      Dim lcfvi_VSACX As Boolean
      Dim SCN_OUT As String = String.Empty

      lcfvi_cira_WrapperData = lcfvi_ciraWindow.ParentWrapping
      lcfvi_cira_GrilleApp = lcfvi_ciraWindow.Grilleapp
      lcfvi_birLog = New NonCS_BillOfMaterials.BOMRule
      lcfvi_birLog.Window = lcfvi_ciraWindow
      lcfvi_birLog.Wrapping = lcfvi_cira_WrapperData
      lcfvi_birLog.GrilleApp = lcfvi_cira_GrilleApp
      Dim SCRNAV_11014 As String = String.Empty
      Dim SCRN_11014 As Boolean = True
      If SCRN_11014 Then
        SCRNAV_11014 = "0"
        SCN_OUT = SCRNAV_11014
        AddHistoryLogEntryStandardValueRule(5572, SCN_OUT, AssemblyID, InstructionID, -1, -1, BomHistoryActions.InstructionRule, BomHistoryTargets.InstructionOutput, "0")            '*/'5572
      End If


      Return SCN_OUT
    End Function
    ''' <summary>
    ''' Returns "0" unless the door or sidelite glass size answer contains "Round". In that case it
    ''' returns half of the current assembly's KVAL.5.136.10 value.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case156(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
      Dim lcfvi_ciraWindow As WeltaRia.AWindow = SourceWindow
      Dim lcfvi_cira_WrapperData As WeltaRia.MIREVELWrapping = Nothing
      Dim lcfvi_cira_GrilleApp As WeltaRia.AGrilleApp = Nothing
      Dim lcfvi_vcira As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
      Dim lcfvi_birLog As NonCS_BillOfMaterials.BOMRule
      Dim lcfvi_cirreWRD As WeltaRia.MIREVELWrapping
      Dim lcfvi_VSACX As Boolean
      Dim SCN_OUT As String = String.Empty

      lcfvi_cira_WrapperData = lcfvi_ciraWindow.ParentWrapping
      lcfvi_cira_GrilleApp = lcfvi_ciraWindow.Grilleapp
      lcfvi_birLog = New NonCS_BillOfMaterials.BOMRule
      lcfvi_birLog.Window = lcfvi_ciraWindow
      lcfvi_birLog.Wrapping = lcfvi_cira_WrapperData
      lcfvi_birLog.GrilleApp = lcfvi_cira_GrilleApp
      Dim SCRNAV_11015 As String = String.Empty
      Dim lcfvi_VSACV As Single = 0
      Dim lcfvi_VSACV_1 As Single = 0
      Dim SCRN_11015 As Boolean
      Dim lcfvi_CIQV2_DoorPanel_GlassSizeAnswerdata As New GeneratedScript_BillOfMaterials.WindowInfo_WNAIV156(lcfvi_ciraWindow)

      lcfvi_vcira = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
      ' This default step always fires first, so the function returns "0" rather than an empty
      ' string when the Round test fails.
      SCRN_11015 = (True)
      If SCRN_11015 Then
        SCRNAV_11015 = "0"
        SCN_OUT = SCRNAV_11015
        AddHistoryLogEntryStandardValueRule(5573, SCN_OUT, AssemblyID, InstructionID, -1, -1, BomHistoryActions.InstructionRule, BomHistoryTargets.InstructionOutput, "0")            '*/'5573
      End If
      ' Sets the rule number used while the glass size answers are read.
      lcfvi_birLog.SetMainProperties(59031, 0, 156, 0, 0, 0)
      ' The null-or-empty check runs before IndexOf, so a missing answer gives False instead of an
      ' exception. The match is case-insensitive and can appear anywhere in the text, so "Half
      ' round" also matches. The answer is fetched twice through CSRuleVariableValue.
      SCRN_11015 = (Not (String.IsNullOrEmpty(CSRuleVariableValue(lcfvi_birLog, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.QandAVariable, lcfvi_CIQV2_DoorPanel_GlassSizeAnswerdata.QV2_DoorPanel_GlassSizeAnswer, eComponents.AllComponents, "Door Panel", "Glass Size")))) AndAlso ((CSRuleVariableValue(lcfvi_birLog, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.QandAVariable, lcfvi_CIQV2_DoorPanel_GlassSizeAnswerdata.QV2_DoorPanel_GlassSizeAnswer, eComponents.AllComponents, "Door Panel", "Glass Size")).IndexOf("Round", StringComparison.InvariantCultureIgnoreCase) >= 0)))
      If Not ((SCRN_11015)) Then
        ' The sidelite glass size is tested only when the door panel test fails.
        SCRN_11015 = (Not (String.IsNullOrEmpty(CSRuleVariableValue(lcfvi_birLog, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.QandAVariable, lcfvi_CIQV2_DoorPanel_GlassSizeAnswerdata.QV4_SidelitePanel_SideliteGlassSizeAnswer, eComponents.AllComponents, "Sidelite Panel", "Sidelite Glass Size")))) AndAlso ((CSRuleVariableValue(lcfvi_birLog, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.QandAVariable, lcfvi_CIQV2_DoorPanel_GlassSizeAnswerdata.QV4_SidelitePanel_SideliteGlassSizeAnswer, eComponents.AllComponents, "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Round", StringComparison.InvariantCultureIgnoreCase) >= 0)))
      End If
      If SCRN_11015 Then
        SCRNAV_11015 = GetOtherAssemblyInstructionValue(lcfvi_vcira, "Current Assembly", "KVAL.5.136.10")
        SCN_OUT = SCRNAV_11015
        AddHistoryLogEntryVirtualFunctionRule(59031, SCN_OUT, AssemblyID, InstructionID, -1, -1, BomHistoryActions.InstructionRule, BomHistoryTargets.InstructionOutput, "Get Other Assembly Instruction Value", "Current Assembly", "KVAL.5.136.10")
        ' The rule number is switched for the division step, so the BOMRule context and the
        ' history entry differ from the lookup step.
        lcfvi_birLog.SetMainProperties(59032, 0, 156, 0, 0, 0)
        SCRNAV_11015 = "2"
        ' Divides by 2 under the same conversion rules as the additions in case 150, so "25"
        ' becomes 12.5 through SingleToString. A non-numeric lookup result is returned unchanged,
        ' and an empty one becomes the m_sError message with "divide by". The divisor is the
        ' constant "2", so it is never zero.
        If FormatAsSingle(SCN_OUT, lcfvi_VSACV) Then
          If FormatAsSingle(SCRNAV_11015, lcfvi_VSACV_1) Then
            lcfvi_VSACV /= lcfvi_VSACV_1
            SCN_OUT = SingleToString(lcfvi_VSACV)
          Else
            SCN_OUT = SCRNAV_11015
          End If
        ElseIf SCN_OUT.Length = 0 Then
          SCN_OUT = String.Format(m_sError, "59032", "divide by")
        End If
        AddHistoryLogEntryStandardValueRule(59032, SCN_OUT, AssemblyID, InstructionID, -1, -1, BomHistoryActions.OperationRule, BomHistoryTargets.InstructionOutput, "2")        '*/'59032
      End If


      Return SCN_OUT
    End Function

  End Class
