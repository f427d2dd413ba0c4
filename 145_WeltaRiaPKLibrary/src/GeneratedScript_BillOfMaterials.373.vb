Imports WeltaRia
Imports ZALDETIA.PKLibrary.ParadigmPlusToPKFramework
Imports ZALDETIA.Interface.ServerInterface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    '''  WNAIV Instructions for Cases: 
    '''  500,  --  Frame Head Stopper 4 Length
    '''  974,  --  FH Fin Size
    '''  496,  --  Frame Head Storm Fin
    '''  659  --  Frame Head Glide 5 Length

#Region "  Processing for: Frame Head Stopper 4 Length (Case # 500)  "

    'R80029->
    Private Function GetWindowInstructionValue_Case500_R80029( _
                                                 ByVal AssemblyID As Integer, ByVal InstructionID As Integer, _
                                                 ByVal rc As String, ByVal oRule As BOMRule, _
                                                 ByVal winProps As WindowInfo_WNAIV500, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' Inputs ( 'UQQ' ): 40011 Unit.Panel 4 Width, 
        ' Inputs ( 'TAQ' ): 855 A11I522Cac - Stopper Thickness for Single Action, 
        ' Inputs ( 'TAQ' ): 856 A11I522Csa - Stopper Size for SA, 
        ' Inputs ( 'AQQ' ): 1533 A11I522Csl - Stopper Size for SL, 40011 Unit.Panel 4 Width, 13055 Panel “A”. Hingeside, 13056 Panel “A”. Hingeside, 
        ' Outputs ( 'LGO' ): None, 

        ' User defined values
        Const def_80013_H_STRING As String = ".125"
        Const def_80014_H_STRING As String = "1.5"
        Const def_80015_H_STRING As String = ".125"

        ' Local variables
        Dim sResult As String = String.Empty
        Dim fStatic As Single = 0
        Dim fVariable As Single = 0

        Dim bOK As Boolean = True   '   Used with GoTo-like If block processing

        If bOK Then '40011 Unit.Panel 4 Width
            ' The incoming rc is discarded, and the Unit's Panel 4 Width becomes the base value
            ' that the offsets below adjust.
            sResult = GetOtherAssemblyInstructionValue(oAttributes, "Unit", "Panel4Width")
            rc = sResult
            AddHistoryLogEntryVirtualFunctionRule(80011, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Found, BomHistoryTargets.Result, "Get Other Assembly Instruction Value", "Unit", "Panel4Width")
        End If  'bOK

        ' CustomCondition runs at most once per winProps. Clearing the NotSet flag makes later
        ' checks on the same winProps reuse the stored result.
        If winProps.CFNotSet_A11I522Cac Then
            winProps.CF_A11I522Cac = CustomCondition( _
                      "A11I522Cac", _
                      New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I522Cac = False
        End If  'CFNotSet_A11I522Cac
        ' bOK is reset from the condition alone, so this step does not depend on the width lookup.
        ' The three steps run independently and each one adjusts rc on its own. Example: width 36
        ' with Cac and Csa true, and Csl true with neither hinge condition: 36 + .125 + 1.5 - .125
        ' = 37.5.
        bOK = winProps.CF_A11I522Cac
        If bOK Then '855 A11I522Cac - Stopper Thickness for Single Action
            sResult = def_80013_H_STRING
            ' A non-numeric rc is never overwritten here; it is replaced by the m_sError text only
            ' when empty, and any other text passes through unchanged to every later step.
            If FormatAsSingle(rc, fStatic) Then
                If FormatAsSingle(sResult, fVariable) Then
                    fStatic += fVariable
                    rc = SingleToString(fStatic)
                Else
                    rc = sResult
                End If  'FormatAsSingle(sResult, fVariable)
            Else
                If rc.Length = 0 Then rc = String.Format(m_sError, "80013", "add to")
            End If  'FormatAsSingle(rc, fStatic)
            ' The entry is logged even when rc is unchanged or holds error text. It records the
            ' constant that was applied, not whether the addition succeeded.
            AddHistoryLogEntryStandardValueRule(80013, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Adds, BomHistoryTargets.Result, CStr(def_80013_H_STRING))
        End If  'bOK

        If winProps.CFNotSet_A11I522Csa Then
            winProps.CF_A11I522Csa = CustomCondition( _
                      "A11I522Csa", _
                      New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I522Csa = False
        End If  'CFNotSet_A11I522Csa
        bOK = winProps.CF_A11I522Csa
        If bOK Then '856 A11I522Csa - Stopper Size for SA
            sResult = def_80014_H_STRING
            If FormatAsSingle(rc, fStatic) Then
                If FormatAsSingle(sResult, fVariable) Then
                    fStatic += fVariable
                    rc = SingleToString(fStatic)
                Else
                    rc = sResult
                End If  'FormatAsSingle(sResult, fVariable)
            Else
                If rc.Length = 0 Then rc = String.Format(m_sError, "80014", "add to")
            End If  'FormatAsSingle(rc, fStatic)
            AddHistoryLogEntryStandardValueRule(80014, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Adds, BomHistoryTargets.Result, CStr(def_80014_H_STRING))
        End If  'bOK

        If winProps.CFNotSet_A11I522Csl Then
            winProps.CF_A11I522Csl = CustomCondition( _
                      "A11I522Csl", _
                      New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I522Csl = False
        End If  'CFNotSet_A11I522Csl
        ' The subtraction needs Csl true and both hinge conditions false. If Csl is false, both
        ' hinge conditions are skipped, and they stay unevaluated on winProps.
        bOK = winProps.CF_A11I522Csl
        If bOK Then '1533 A11I522Csl - Stopper Size for SL
            If winProps.CFNotSet_IsHingedOnLeftSL Then
                winProps.CF_IsHingedOnLeftSL = CustomCondition( _
                          "IsHingedOnLeftSL", _
                          New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsHingedOnLeftSL = False
            End If  'CFNotSet_IsHingedOnLeftSL
            ' The hinge test only runs when Csl holds. If the panel is hinged on the left, bOK
            ' goes false and the right-hinge check and the subtraction are skipped.
            bOK = Not winProps.CF_IsHingedOnLeftSL
        End If  'bOK
        If bOK Then '1533 - 
            If winProps.CFNotSet_IsHingedOnRightSL Then
                winProps.CF_IsHingedOnRightSL = CustomCondition( _
                          "IsHingedOnRightSL", _
                          New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsHingedOnRightSL = False
            End If  'CFNotSet_IsHingedOnRightSL
            bOK = Not winProps.CF_IsHingedOnRightSL
        End If  'bOK
        If bOK Then '1533 A11I522Csl - Stopper Size for SL
            sResult = def_80015_H_STRING
            If FormatAsSingle(rc, fStatic) Then
                If FormatAsSingle(sResult, fVariable) Then
                    ' This is the only step that subtracts. Its error text says "subtract from",
                    ' and it logs a Subtracts action rather than Adds.
                    fStatic -= fVariable
                    rc = SingleToString(fStatic)
                Else
                    rc = sResult
                End If  'FormatAsSingle(sResult, fVariable)
            Else
                If rc.Length = 0 Then rc = String.Format(m_sError, "80015", "subtract from")
            End If  'FormatAsSingle(rc, fStatic)
            AddHistoryLogEntryStandardValueRule(80015, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtracts, BomHistoryTargets.Result, CStr(def_80015_H_STRING))
        End If  'bOK


        ' The return value can be numeric text, the unchanged input, or the m_sError text. Callers
        ' must not assume it parses as a number.
        Return rc

    End Function    'GetWindowInstructionValue_Case500_R80029

    'R22548  80031
    Private Function GetWindowInstructionValue_Case500_R80031( _
                                                 ByVal AssemblyID As Integer, ByVal InstructionID As Integer, _
                                                 ByVal rc As String, ByVal oRule As BOMRule, _
                                                 ByVal winProps As WindowInfo_WNAIV500, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' 40030 Current Assembly.Frame Head Stopper 4 Length, 
        '  Instruction ID: 1533, Instruction Data Type: 'Numeric'

        ' Inputs ( 'UQQ' ): 40030 Current Assembly. Frame Head Stopper 4 Length, 
        ' Outputs ( 'LGO' ): None, 

        ' Local variables
        Dim sResult As String = String.Empty

        Dim bOK As Boolean = True   '   Used with GoTo-like If block processing

        If bOK Then '40030 Current Assembly.Frame Head Stopper 4 Length
            ' The incoming rc is discarded; the result is the current assembly's own Frame Head
            ' Stopper 4 Length.
            sResult = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Frame Head Stopper 4 Length")
            rc = sResult
            AddHistoryLogEntryVirtualFunctionRule(80030, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Found, BomHistoryTargets.Result, "Get Other Assembly Instruction Value", "Current Assembly", "Frame Head Stopper 4 Length")
        End If  'bOK


        Return rc

    End Function    'GetWindowInstructionValue_Case500_R80031

#End Region '  Processing for: Frame Head Stopper 4 Length (Case # 500)  

#Region "  Processing for: FH Fin Size (Case # 974)  "

    Private Function GetWindowInstructionValue_Case974(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        '   Intent:  This function sets the FH Fin Size for windows

        '  Instruction ID: 2685, Instruction Data Type: 'Result Only'

        ' Outputs: None, 

        '   Program Data
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule

        Dim sResult As String = String.Empty

        Dim oWindow As AWindow
        Dim oWrapping As MIREVELWrapping
        Dim oGrilleapp As AGrilleApp

        oWindow = SourceWindow
        oWrapping = Nothing : oGrilleapp = Nothing

        ' SourceWindow is dereferenced here, so it must not be Nothing.
        oWrapping = oWindow.ParentWrapping
        oGrilleapp = oWindow.Grilleapp
        oRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleapp

        Dim sWS4Length As String = String.Empty

        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        Dim bOK As Boolean = True   '   Used with GoTo-like If block processing
        ' R81707
        If bOK Then '73888 - WS4 Length

            ' The same key text is used in the lookup and in the log entry below; keep the two in
            ' step.
            sWS4Length = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "WS4 Lenght")

            ' The WS4 length is returned as it stands, with no numeric conversion. An empty lookup
            ' gives an empty result.
            sResult = sWS4Length

            AddHistoryLogEntryVirtualFunctionRule(73888, sResult, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Found, BomHistoryTargets.Result, "Get Other Assembly Instruction Value", "Current Assembly", "WS4 Lenght")

        End If  'bOk

        Return sResult
    End Function    'GetWindowInstructionValue_Case974

#End Region '  Processing for: FH Fin Size (Case # 974)  

#Region "  Processing for: Frame Head Storm Fin (Case # 496)  "

    Private Function GetWindowInstructionValue_Case496(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        '  Intent:  This function sets the Frame Head Storm Fin for windows

        '  Instruction ID: 1529, Instruction Data Type: 'Numeric'
        ' Outputs: Result - Frame Head Storm Fin, 

        '   Program Data
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule

        Dim sResult As String = String.Empty

        Dim oWindow As AWindow
        Dim oWrapping As MIREVELWrapping
        Dim oGrilleapp As AGrilleApp

        oWindow = SourceWindow
        oWrapping = Nothing : oGrilleapp = Nothing

        ' SourceWindow is dereferenced here, so it must not be Nothing.
        oWrapping = oWindow.ParentWrapping
        oGrilleapp = oWindow.Grilleapp
        oRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleapp

        Dim sStatic As String = String.Empty
        Dim sTypeEnd As String = ""

        Dim oWinProps As New WindowInfo_WNAIV496(oWindow)
        ' Inputs ( 'UQQ' ): 5000 QV-2.Frame.Weatherstrip (Pick-List), 5550 QV-4.UnitType.Direct Set Sidelite Options (Pick-List), 5800 QV-5.Frame.Exterior Frame Material (Pick-List), 6100 QV-6.Frame.PVC Multipurpose moulding (Pick-List), 6600 QV-7.UnitType.Swing Orientation (Pick-List), 7400 QV-8.Frame.Polyflex Strip (Pick-List), 
        ' Outputs ( 'AQL' ): 97 A11I522Cfx - Frame Head Stopper 4, 40003 A11I517C4 - Direct Set?, 97 A11I522Cfx - Frame Head Stopper 4, 211 A11I522Cfd - Direct Capture Stile, 1708 A11I522Cf - FrameHeadStorm4:4, 97 A11I522Cfx - Frame Head Stopper 4, 211 A11I522Cfd - Direct Capture Stile, 1699 A11I522C+ - FrameHeadStorm4:3, 97 A11I522Cfx - Frame Head Stopper 4, 211 A11I522Cfd - Direct Capture Stile, 1708 A11I522Cf - FrameHeadStorm4:4, 97 A11I522Cfx - Frame Head Stopper 4, 211 A11I522Cfd - Direct Capture Stile, 1699 A11I522C+ - FrameHeadStorm4:3, 

        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' Each block sets its own rule number before reading answers through oRule. The number
        ' matches the history entry written for that block.
        oRule.SetMainProperties(33048, 0, 496, 0, 0, 0)
        Dim bOK As Boolean = True   '   Used with GoTo-like If block processing
        ' This block always runs and sets the starting result from the weatherstrip answer through
        ' field 321. If the lookup returns empty and no later condition holds, the method returns
        ' an empty string.
        If bOK Then '40000 QV-2.Attached Assembly.Weatherstrip (Pick-List)
            oRule.SetLookupProperties(277, 321, "Frame Weatherstrip Code")
            sTypeEnd = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.BomQuestion, oWinProps.QV2_Frame_WeatherstripAnswer, RuleSections.Frame, "Frame", "Weatherstrip"))
            'Pull value from LU table based on the existing value for Window.Weatherstrip Code (FieldID = 321)
            sStatic = DataAccess.LookupAttribute(sTypeEnd, String.Empty, String.Empty, "321")
            sResult = sStatic
            AddHistoryLogEntryLookupTableRule(33048, sResult, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Found, BomHistoryTargets.Result, "Frame Weatherstrip Code")
        End If  'bOK

        ' All three must hold to replace the weatherstrip lookup value with "COMP": Cfx, the
        ' Direct Set answer "PVC Direct Set", and A11I517C4. If Cfx fails, neither the answer nor
        ' A11I517C4 is read.
        oRule.SetMainProperties(79980, 0, 496, 0, 0, 0)
        If oWinProps.CFNotSet_A11I522Cfx Then
            oWinProps.CF_A11I522Cfx = CustomCondition( _
                      "A11I522Cfx", _
                      New CustomBOMValueConditionParam(oAttributes))
            oWinProps.CFNotSet_A11I522Cfx = False
        End If  'CFNotSet_A11I522Cfx
        bOK = oWinProps.CF_A11I522Cfx
        If bOK Then '40003 A11I517C4 - Direct Set?
            bOK = ( _
                      CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.BomQuestion, oWinProps.QV4_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.UnitType, "Unit Type", "Direct Set Sidelite Options")) = "PVC Direct Set" _
                  )
        End If  'bOK
        If bOK Then
            If oWinProps.CFNotSet_A11I517C4 Then
                oWinProps.CF_A11I517C4 = CustomCondition( _
                          "A11I517C4", _
                          New CustomBOMValueConditionParam(oAttributes))
                oWinProps.CFNotSet_A11I517C4 = False
            End If  'CFNotSet_A11I517C4
            bOK = oWinProps.CF_A11I517C4
        End If  'bOK
        If bOK Then '40003 - 
            sStatic = "COMP"
            sResult = sStatic
            AddHistoryLogEntryStandardValueRule(79980, sResult, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Found, BomHistoryTargets.Result, "COMP")
        End If  'bOK

        ' This block runs whatever came before. When Cfd holds, "FX" replaces the lookup value or
        ' "COMP", so it wins over both.
        If oWinProps.CFNotSet_A11I522Cfd Then
            oWinProps.CF_A11I522Cfd = CustomCondition( _
            "A11I522Cfd", _
            New CustomBOMValueConditionParam(oAttributes))
            oWinProps.CFNotSet_A11I522Cfd = False
        End If  'CFNotSet_A11I522Cfd
        bOK = oWinProps.CF_A11I522Cfd
        If bOK Then
            sStatic = "FX"
            sResult = sStatic
            AddHistoryLogEntryStandardValueRule(33368, sResult, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Found, BomHistoryTargets.Result, "FX")
        End If  'bOK

        oRule.SetMainProperties(43397, 0, 496, 0, 0, 0)
        '40004 QV-5.General.Exterior Frame Material (Pick-List)
        bOK = ( _
                  CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.BomQuestion, oWinProps.QV5_Frame_ExteriorFrameMaterialAnswer, RuleSections.UnitType, "Frame", "Exterior Frame Material")) = "Wood" _
                  AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.BomQuestion, oWinProps.QV6_Frame_PVCMultipurposemouldingAnswer, RuleSections.UnitType, "Frame", "PVC Multipurpose moulding")) = "No Door Stopper" _
              )
        If bOK Then '40004 - 
            ' Cfd was already evaluated above, so this check and the one in the Outswing branch
            ' only read the stored value.
            If oWinProps.CFNotSet_A11I522Cfd Then
                oWinProps.CF_A11I522Cfd = CustomCondition( _
                          "A11I522Cfd", _
                          New CustomBOMValueConditionParam(oAttributes))
                oWinProps.CFNotSet_A11I522Cfd = False
            End If  'CFNotSet_A11I522Cfd
            bOK = oWinProps.CF_A11I522Cfd
        End If  'bOK
        If bOK Then
            sStatic = "-C"
            sResult &= sStatic
            AddHistoryLogEntryStandardValueRule(43397, sResult, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Appends, BomHistoryTargets.Result, "-C")
        End If  'bOK

        ' "+P" is appended in two cases: Inswing with Polyflex Strip and Cf false, or Outswing
        ' with Polyflex Strip and Cfd false. Example: "FX-C" becomes "FX-C+P".
        oRule.SetMainProperties(61171, 0, 496, 0, 0, 0)
        '40005 QV-7.UnitType.Swing Orientation (Pick-List)
        bOK = ( _
                  CSRuleVariableValue(oRule, New RuleVariable("QV7_UnitType_SwingOrientationAnswer", RuleVariableTypes.BomQuestion, oWinProps.QV7_UnitType_SwingOrientationAnswer, RuleSections.UnitType, "Unit Type", "Swing Orientation")) = "Inswing" _
                  AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Frame_PolyflexStripAnswer", RuleVariableTypes.BomQuestion, oWinProps.QV8_Frame_PolyflexStripAnswer, RuleSections.UnitType, "Frame", "Polyflex Strip")) = "Polyflex Strip" _
              )
        If bOK Then
            If oWinProps.CFNotSet_A11I522Cf Then
                oWinProps.CF_A11I522Cf = CustomCondition( _
                          "A11I522Cf", _
                          New CustomBOMValueConditionParam(oAttributes))
                oWinProps.CFNotSet_A11I522Cf = False
            End If  'CFNotSet_A11I522Cf
            bOK = Not oWinProps.CF_A11I522Cf
        End If  'bOK

        ' The Outswing test runs only when the Inswing path failed, so "+P" is appended at most
        ' once.
        If Not bOK Then
            bOK = ( _
                CSRuleVariableValue(oRule, New RuleVariable("QV7_UnitType_SwingOrientationAnswer", RuleVariableTypes.BomQuestion, oWinProps.QV7_UnitType_SwingOrientationAnswer, RuleSections.UnitType, "Unit Type", "Swing Orientation")) = "Outswing" _
                AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Frame_PolyflexStripAnswer", RuleVariableTypes.BomQuestion, oWinProps.QV8_Frame_PolyflexStripAnswer, RuleSections.UnitType, "Frame", "Polyflex Strip")) = "Polyflex Strip" _
                                )
            If bOK Then '40005 - 
                If oWinProps.CFNotSet_A11I522Cfd Then
                    oWinProps.CF_A11I522Cfd = CustomCondition( _
                              "A11I522Cfd", _
                              New CustomBOMValueConditionParam(oAttributes))
                    oWinProps.CFNotSet_A11I522Cfd = False
                End If  'CFNotSet_A11I522Cfd
                bOK = Not oWinProps.CF_A11I522Cfd
            End If  'bOK
        End If  'Not bOK

        If bOK Then
            sStatic = "+P"
            sResult &= sStatic
            AddHistoryLogEntryStandardValueRule(61171, sResult, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Appends, BomHistoryTargets.Result, "+P")
        End If  'bOK


        Return sResult

    End Function    'GetWindowInstructionValue_Case496
#End Region '  Processing for: Frame Head Storm Fin (Case # 496)  

#Region "  Processing for: Frame Head Glide 5 Length  "

    'R81947: Initial Set
    Private Function GetWindowInstructionValue_Case659(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' Inputs ( 'UQQ' ): 13062 Door Panel.Zone, 13065 Sidelite Panel.Sidelite Zone, 

        ' Outputs ( 'LGO' ): Result - Frame Head Glide 5 Length, 

        ' Program Data
        Dim sResult As String = String.Empty
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule

        Dim oWindow As AWindow
        Dim oWrapping As MIREVELWrapping
        Dim oGrilleapp As AGrilleApp

        oWindow = SourceWindow
        oWrapping = Nothing : oGrilleapp = Nothing

        ' SourceWindow is dereferenced here, so it must not be Nothing.
        oWrapping = oWindow.ParentWrapping
        oGrilleapp = oWindow.Grilleapp
        oRule = New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleapp

        Dim sTokenValue As String = String.Empty
        ' bOK gets no initial value here, but it is always assigned at the product type test
        ' before it is read.
        Dim bOK As Boolean   '   Used with GoTo-like If block processing
        Dim oWinProps As New WindowInfo_WNAIV659(oWindow)


        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' The two tests are exact complements, so exactly one zone question is read. Sidelight
        ' vents use Sidelite Zone and every other product type uses Door Panel Zone.
        bOK = Not (oWinProps.iPType = ProductTypes.seSidelightVent)
        If bOK Then '13062 Door Panel.Zone
            sTokenValue = GetWindowQuestionCurrentStringValue(oAttributes, "Door Panel", "Zone")
            sResult = sTokenValue
            AddHistoryLogEntryVirtualFunctionRule(55871, sResult, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Found, BomHistoryTargets.Result, "Get Question String Value (Window)", "Door Panel", "Zone")
        End If  'bOK

        bOK = (oWinProps.iPType = ProductTypes.seSidelightVent)
        If bOK Then '13065 Sidelite Panel.Sidelite Zone
            sTokenValue = GetWindowQuestionCurrentStringValue(oAttributes, "Sidelite Panel", "Sidelite Zone")
            sResult = sTokenValue
            AddHistoryLogEntryVirtualFunctionRule(55873, sResult, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Found, BomHistoryTargets.Result, "Get Question String Value (Window)", "Sidelite Panel", "Sidelite Zone")
        End If  'bOK

        Return sResult

    End Function    'GetWindowInstructionValue_Case659

#End Region '  Processing for: Frame Head Glide 5 Length  

End Class
