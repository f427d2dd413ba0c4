' Builds bill-of-materials instruction value strings for a single window, with one private
' function per assembly case; each takes the window plus the assembly and instruction ids and
' returns a string. Every function first packs the window, its parent wrapping and its grille app
' into a BOMRule. It then either concatenates fixed key fragments chosen from the window's glass
' moulding answer (911 and 910), returns that answer's backend name (1058), or picks a grille
' position keyword from the assembly id (1056). In the moulding cases the product type decides
' whether the door panel question or the sidelite panel question is read. After each fragment is
' chosen, the running string is passed to a history-log call, so the log records the build step by
' step.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Partial Declarations"


#Region " Assembly Instruction Generated Cases "
    
#Region "AssemblyID = 911"
    
    ''' <summary>
    ''' Result is "HA___", then exactly one of "SVGMC" or "WCGM", then "C", "F" or "M" when the
    ''' moulding answer matches, then "EX". For example, a door panel answered "PVC Interior / PVC
    ''' Exterior" gives "HA___" + "WCGM" + "C" + "EX" = "HA___WCGMCEX".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case911(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim pWindow As WeltaRia.AWindow = SourceWindow
        Dim pWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim pGrilleApp As WeltaRia.AGrilleApp = Nothing
        ' Reading ParentWrapping dereferences the window, so SourceWindow must not be Nothing or a
        ' NullReferenceException is raised here.
        pWrapping = pWindow.ParentWrapping
        pGrilleApp = pWindow.Grilleapp
        
        
        ' The rule object carries the window context into every CSRuleVariableValue call below and
        ' is re-tagged by SetMainProperties before each check.
        Dim aRule As New NonCS_BillOfMaterials.BOMRule
        aRule.Window = pWindow
        aRule.Wrapping = pWrapping
        aRule.GrilleApp = pGrilleApp

        Dim tmpKeyValue As String = String.Empty
        Dim returnStr As String = String.Empty

        ' Supplies iPType, which selects door panel versus sidelite panel, and the stored answers
        ' passed into each RuleVariable.
        Dim pWindowInfo As New WindowInfo_WNAIV911(pWindow)
                    'HA: Hardware "Customer Picks" Kit
        If True Then 'KEY RULE
          ' Plain assignment rather than &= makes this the start of the string; every later
          ' fragment is appended to it.
          tmpKeyValue = "HA___"
          returnStr = tmpKeyValue
          ' Logged as SimpleLookup because it sets the value; the later entries use
          ' AppendToInstructionValue and log the whole string built so far.
          AddHistoryLogEntryStandardValueRule(71667, returnStr, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SimpleLookup, BomHistoryTargets.InstructionValue, "HA___")
        End If

        ' The first argument matches the id logged for the same step below, so a history entry can
        ' be traced to the rule that was active during its check.
        aRule.SetMainProperties(71668, 0, 911, 0, 0, 0)
        ' In VB, Not binds more loosely than = and <>, so "Not x <> s" means x = s. This branch
        ' runs when the non-transom door panel answer, or the transom sidelite answer, is exactly
        ' "Stainable Woodgrain Glass Moulding".
        If (Not pWindowInfo.iPType = ProductTypes.TransomPanel AndAlso Not CSRuleVariableValue(aRule, New RuleVariable("QV2_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.Question, pWindowInfo.QV2_DoorPanel_GlassMouldingAnswer, RuleSections.NA, "Door Panel", "Glass Moulding")) <> "Stainable Woodgrain Glass Moulding") OrElse (pWindowInfo.iPType = ProductTypes.TransomPanel AndAlso Not CSRuleVariableValue(aRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.Question, pWindowInfo.QV4_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.NA, "Sidelite Panel", "Sidelite Glass Moulding")) <> "Stainable Woodgrain Glass Moulding") Then
                  'Append the Key Value
                  tmpKeyValue = "SVGMC"
                  returnStr &= tmpKeyValue
                  AddHistoryLogEntryStandardValueRule(71668, returnStr, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendToInstructionValue, BomHistoryTargets.InstructionValue, "SVGMC")
        End If
        aRule.SetMainProperties(71669, 0, 911, 0, 0, 0)
        ' Same test without Not, so it fires when the answer is anything other than "Stainable
        ' Woodgrain Glass Moulding". Together with the previous check, exactly one of SVGMC or
        ' WCGM is appended, provided CSRuleVariableValue returns the same answer on both calls.
        If (Not pWindowInfo.iPType = ProductTypes.TransomPanel AndAlso CSRuleVariableValue(aRule, New RuleVariable("QV2_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.Question, pWindowInfo.QV2_DoorPanel_GlassMouldingAnswer, RuleSections.NA, "Door Panel", "Glass Moulding")) <> "Stainable Woodgrain Glass Moulding") OrElse (pWindowInfo.iPType = ProductTypes.TransomPanel AndAlso CSRuleVariableValue(aRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.Question, pWindowInfo.QV4_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.NA, "Sidelite Panel", "Sidelite Glass Moulding")) <> "Stainable Woodgrain Glass Moulding") Then
                  'Append the Key Value
                  tmpKeyValue = "WCGM"
                  returnStr &= tmpKeyValue
                  AddHistoryLogEntryStandardValueRule(71669, returnStr, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendToInstructionValue, BomHistoryTargets.InstructionValue, "WCGM")
        End If
        aRule.SetMainProperties(71670, 0, 911, 0, 0, 0)
        ' Appends "C" only when the selected answer equals "PVC Interior / PVC Exterior"; on an
        ' empty or unmatched answer nothing is added.
        If (Not pWindowInfo.iPType = ProductTypes.TransomPanel AndAlso Not CSRuleVariableValue(aRule, New RuleVariable("QV2_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.Question, pWindowInfo.QV2_DoorPanel_GlassMouldingAnswer, RuleSections.NA, "Door Panel", "Glass Moulding")) <> "PVC Interior / PVC Exterior") OrElse (pWindowInfo.iPType = ProductTypes.TransomPanel AndAlso Not CSRuleVariableValue(aRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.Question, pWindowInfo.QV4_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.NA, "Sidelite Panel", "Sidelite Glass Moulding")) <> "PVC Interior / PVC Exterior") Then
                  'Append the Key Value
                  tmpKeyValue = "C"
                  returnStr &= tmpKeyValue
                  AddHistoryLogEntryStandardValueRule(71670, returnStr, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendToInstructionValue, BomHistoryTargets.InstructionValue, "C")
        End If
        aRule.SetMainProperties(71671, 0, 911, 0, 0, 0)
        ' Appends "F" only for an exact "Flat Resin Glass Moulding" answer.
        If (Not pWindowInfo.iPType = ProductTypes.TransomPanel AndAlso Not CSRuleVariableValue(aRule, New RuleVariable("QV2_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.Question, pWindowInfo.QV2_DoorPanel_GlassMouldingAnswer, RuleSections.NA, "Door Panel", "Glass Moulding")) <> "Flat Resin Glass Moulding") OrElse (pWindowInfo.iPType = ProductTypes.TransomPanel AndAlso Not CSRuleVariableValue(aRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.Question, pWindowInfo.QV4_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.NA, "Sidelite Panel", "Sidelite Glass Moulding")) <> "Flat Resin Glass Moulding") Then
                  'Append the Key Value
                  tmpKeyValue = "F"
                  returnStr &= tmpKeyValue
                  AddHistoryLogEntryStandardValueRule(71671, returnStr, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendToInstructionValue, BomHistoryTargets.InstructionValue, "F")
        End If
        aRule.SetMainProperties(71672, 0, 911, 0, 0, 0)
        ' Appends "M" only for an exact "Contemporary PVC" answer. The three answers are different
        ' strings, so at most one of C, F and M is added.
        If (Not pWindowInfo.iPType = ProductTypes.TransomPanel AndAlso Not CSRuleVariableValue(aRule, New RuleVariable("QV2_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.Question, pWindowInfo.QV2_DoorPanel_GlassMouldingAnswer, RuleSections.NA, "Door Panel", "Glass Moulding")) <> "Contemporary PVC") OrElse (pWindowInfo.iPType = ProductTypes.TransomPanel AndAlso Not CSRuleVariableValue(aRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.Question, pWindowInfo.QV4_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.NA, "Sidelite Panel", "Sidelite Glass Moulding")) <> "Contemporary PVC") Then
                  'Append the Key Value
                  tmpKeyValue = "M"
                  returnStr &= tmpKeyValue
                  AddHistoryLogEntryStandardValueRule(71672, returnStr, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendToInstructionValue, BomHistoryTargets.InstructionValue, "M")
        End If
        	'EX: Exclude (No WNAE Answers)
	If True Then 'KEY RULE
		  ' Unconditional, so every result from this case ends in "EX", even when no moulding
		  ' answer matched.
		  tmpKeyValue = "EX"
		  returnStr &= tmpKeyValue
		  AddHistoryLogEntryStandardValueRule(71673, returnStr, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendToInstructionValue, BomHistoryTargets.InstructionValue, "EX")
	End If
        ' Shortest possible result is "HA___WCGMEX", produced when the answer matches none of the
        ' listed strings.
        Return returnStr
    End Function
#End Region
    
#Region "AssemblyID = 910"
    
    ''' <summary>
    ''' Built the same way as case 911, but "C" also covers "PVC Interior / Aluminum Ext", "M" is
    ''' checked before "F", and the fixed suffix is "IN". For example, a transom with sidelite
    ''' answer "PVC Interior / Aluminum Ext" gives "HA___WCGMCIN".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case910(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim pWindow As WeltaRia.AWindow = SourceWindow
        Dim pWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim pGrilleApp As WeltaRia.AGrilleApp = Nothing
        pWrapping = pWindow.ParentWrapping
        pGrilleApp = pWindow.Grilleapp
        
        
        Dim aRule As New NonCS_BillOfMaterials.BOMRule
        aRule.Window = pWindow
        aRule.Wrapping = pWrapping
        aRule.GrilleApp = pGrilleApp

        Dim tmpKeyValue As String = String.Empty
        Dim returnStr As String = String.Empty

        Dim pWindowInfo As New WindowInfo_WNAIV910(pWindow)
        'HA: Hardware "Customer Picks" Kit
        If True Then 'KEY RULE
          ' Assignment starts the string; the later steps append to it.
          tmpKeyValue = "HA___"
          returnStr = tmpKeyValue
          AddHistoryLogEntryStandardValueRule(71654, returnStr, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SimpleLookup, BomHistoryTargets.InstructionValue, "HA___")
        End If

        ' Re-tags the shared rule with this step's id before the answer is read again.
        aRule.SetMainProperties(71655, 0, 910, 0, 0, 0)
        ' Because of how Not binds, this is an equality test against "Stainable Woodgrain Glass
        ' Moulding" on whichever panel question the product type selects.
        If (Not pWindowInfo.iPType = ProductTypes.TransomPanel AndAlso Not CSRuleVariableValue(aRule, New RuleVariable("QV2_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.Question, pWindowInfo.QV2_DoorPanel_GlassMouldingAnswer, RuleSections.NA, "Door Panel", "Glass Moulding")) <> "Stainable Woodgrain Glass Moulding") OrElse (pWindowInfo.iPType = ProductTypes.TransomPanel AndAlso Not CSRuleVariableValue(aRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.Question, pWindowInfo.QV4_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.NA, "Sidelite Panel", "Sidelite Glass Moulding")) <> "Stainable Woodgrain Glass Moulding") Then
                  'Append the Key Value
                  tmpKeyValue = "SVGMC"
                  returnStr &= tmpKeyValue
                  AddHistoryLogEntryStandardValueRule(71655, returnStr, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendToInstructionValue, BomHistoryTargets.InstructionValue, "SVGMC")
        End If
        aRule.SetMainProperties(71656, 0, 910, 0, 0, 0)
        ' Without Not this is the inequality test, so SVGMC and WCGM exclude each other.
        If (Not pWindowInfo.iPType = ProductTypes.TransomPanel AndAlso CSRuleVariableValue(aRule, New RuleVariable("QV2_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.Question, pWindowInfo.QV2_DoorPanel_GlassMouldingAnswer, RuleSections.NA, "Door Panel", "Glass Moulding")) <> "Stainable Woodgrain Glass Moulding") OrElse (pWindowInfo.iPType = ProductTypes.TransomPanel AndAlso CSRuleVariableValue(aRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.Question, pWindowInfo.QV4_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.NA, "Sidelite Panel", "Sidelite Glass Moulding")) <> "Stainable Woodgrain Glass Moulding") Then
                  'Append the Key Value
                  tmpKeyValue = "WCGM"
                  returnStr &= tmpKeyValue
                  AddHistoryLogEntryStandardValueRule(71656, returnStr, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendToInstructionValue, BomHistoryTargets.InstructionValue, "WCGM")
        End If
        aRule.SetMainProperties(71657, 0, 910, 0, 0, 0)
        ' Four OrElse clauses: two test for "PVC Interior / PVC Exterior" and two for "PVC
        ' Interior / Aluminum Ext". Either answer appends a single "C", and because one answer
        ' cannot equal both strings, "C" is never added twice.
        If (Not pWindowInfo.iPType = ProductTypes.TransomPanel AndAlso Not CSRuleVariableValue(aRule, New RuleVariable("QV2_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.Question, pWindowInfo.QV2_DoorPanel_GlassMouldingAnswer, RuleSections.NA, "Door Panel", "Glass Moulding")) <> "PVC Interior / PVC Exterior") OrElse (pWindowInfo.iPType = ProductTypes.TransomPanel AndAlso Not CSRuleVariableValue(aRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.Question, pWindowInfo.QV4_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.NA, "Sidelite Panel", "Sidelite Glass Moulding")) <> "PVC Interior / PVC Exterior") OrElse (Not pWindowInfo.iPType = ProductTypes.TransomPanel AndAlso Not CSRuleVariableValue(aRule, New RuleVariable("QV2_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.Question, pWindowInfo.QV2_DoorPanel_GlassMouldingAnswer, RuleSections.NA, "Door Panel", "Glass Moulding")) <> "PVC Interior / Aluminum Ext") OrElse (pWindowInfo.iPType = ProductTypes.TransomPanel AndAlso Not CSRuleVariableValue(aRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.Question, pWindowInfo.QV4_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.NA, "Sidelite Panel", "Sidelite Glass Moulding")) <> "PVC Interior / Aluminum Ext") Then
                  'Append the Key Value
                  tmpKeyValue = "C"
                  returnStr &= tmpKeyValue
                  AddHistoryLogEntryStandardValueRule(71657, returnStr, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendToInstructionValue, BomHistoryTargets.InstructionValue, "C")
        End If
        aRule.SetMainProperties(71658, 0, 910, 0, 0, 0)
        ' "M" is tested before "F" here, so a Contemporary PVC door gives "HA___WCGMMIN".
        If (Not pWindowInfo.iPType = ProductTypes.TransomPanel AndAlso Not CSRuleVariableValue(aRule, New RuleVariable("QV2_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.Question, pWindowInfo.QV2_DoorPanel_GlassMouldingAnswer, RuleSections.NA, "Door Panel", "Glass Moulding")) <> "Contemporary PVC") OrElse (pWindowInfo.iPType = ProductTypes.TransomPanel AndAlso Not CSRuleVariableValue(aRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.Question, pWindowInfo.QV4_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.NA, "Sidelite Panel", "Sidelite Glass Moulding")) <> "Contemporary PVC") Then
                  'Append the Key Value
                  tmpKeyValue = "M"
                  returnStr &= tmpKeyValue
                  AddHistoryLogEntryStandardValueRule(71658, returnStr, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendToInstructionValue, BomHistoryTargets.InstructionValue, "M")
        End If
        aRule.SetMainProperties(71659, 0, 910, 0, 0, 0)
        ' Appends "F" for an exact "Flat Resin Glass Moulding" answer, e.g. "HA___WCGMFIN".
        If (Not pWindowInfo.iPType = ProductTypes.TransomPanel AndAlso Not CSRuleVariableValue(aRule, New RuleVariable("QV2_DoorPanel_GlassMouldingAnswer", RuleVariableTypes.Question, pWindowInfo.QV2_DoorPanel_GlassMouldingAnswer, RuleSections.NA, "Door Panel", "Glass Moulding")) <> "Flat Resin Glass Moulding") OrElse (pWindowInfo.iPType = ProductTypes.TransomPanel AndAlso Not CSRuleVariableValue(aRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassMouldingAnswer", RuleVariableTypes.Question, pWindowInfo.QV4_SidelitePanel_SideliteGlassMouldingAnswer, RuleSections.NA, "Sidelite Panel", "Sidelite Glass Moulding")) <> "Flat Resin Glass Moulding") Then
                  'Append the Key Value
                  tmpKeyValue = "F"
                  returnStr &= tmpKeyValue
                  AddHistoryLogEntryStandardValueRule(71659, returnStr, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendToInstructionValue, BomHistoryTargets.InstructionValue, "F")
        End If
        	'IN: Interior Unit
	If True Then 'KEY RULE
		  ' Fixed suffix; every result of this case ends in "IN".
		  tmpKeyValue = "IN"
		  returnStr &= tmpKeyValue
		  AddHistoryLogEntryStandardValueRule(71660, returnStr, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendToInstructionValue, BomHistoryTargets.InstructionValue, "IN")
	End If
        ' Returns the concatenated key; it always contains at least "HA___", one of SVGMC or WCGM,
        ' and "IN".
        Return returnStr
    End Function
#End Region
#Region "AssemblyID = 1058"
    
    ''' <summary>
    ''' Returns the backend name of the window's current glass moulding answer rather than a
    ''' composed key, reading the sidelite question for transom panels and the door panel question
    ''' otherwise.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1058(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim pWindow As WeltaRia.AWindow = SourceWindow
        Dim pWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim pGrilleApp As WeltaRia.AGrilleApp = Nothing
        pWrapping = pWindow.ParentWrapping
        pGrilleApp = pWindow.Grilleapp
        
        
        Dim aRule As New NonCS_BillOfMaterials.BOMRule
        aRule.Window = pWindow
        aRule.Wrapping = pWrapping
        aRule.GrilleApp = pGrilleApp

        Dim tmpKeyValue As String = String.Empty
        Dim returnStr As String = String.Empty

        Dim pWindowInfo As New WindowInfo_WNAIV1058(pWindow)
        ' Built from the original SourceWindow and the caller's AssemblyID; this is the only input
        ' to the backend-name lookups below.
        Dim pLookupRoutineAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        
        'Get Question Current Answer Backend Name (Window)
        If Not pWindowInfo.iPType = ProductTypes.TransomPanel Then
            
          ' Whatever the lookup returns, including an empty string, becomes the result unchanged.
          tmpKeyValue = GetWindowQuestionCurrentAnswerBackendName(pLookupRoutineAttributes, "Door Panel", "Glass Moulding")
          returnStr = tmpKeyValue
          ' Logged through the virtual-function variant, which also records the routine label and
          ' the section and question names used.
          AddHistoryLogEntryVirtualFunctionRule(81258, returnStr, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SimpleLookup, BomHistoryTargets.InstructionValue, "Get Question Current Answer Backend Name (Window)", "Door Panel", "Glass Moulding")
        End If
        ' This is the exact complement of the previous condition, so exactly one lookup runs and
        ' returnStr is set once.
        If pWindowInfo.iPType = ProductTypes.TransomPanel Then
            
          tmpKeyValue = GetWindowQuestionCurrentAnswerBackendName(pLookupRoutineAttributes, "Sidelite Panel", "Sidelite Glass Moulding")
          returnStr = tmpKeyValue
          AddHistoryLogEntryVirtualFunctionRule(81259, returnStr, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SimpleLookup, BomHistoryTargets.InstructionValue, "Get Question Current Answer Backend Name (Window)", "Sidelite Panel", "Sidelite Glass Moulding")
        End If
        
        ' Empty only if the chosen lookup itself returned an empty string, since one branch always
        ' assigns.
        Return returnStr
    End Function
#End Region
#Region "AssemblyID = 1056"
    
    ''' <summary>
    ''' Maps the AssemblyID argument to a grille position keyword. It tests the passed id, not 1056,
    ''' so the same function serves many assemblies.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1056(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim pWindow As WeltaRia.AWindow = SourceWindow
        Dim pWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim pGrilleApp As WeltaRia.AGrilleApp = Nothing
        pWrapping = pWindow.ParentWrapping
        pGrilleApp = pWindow.Grilleapp
        
        
        Dim aRule As New NonCS_BillOfMaterials.BOMRule
        aRule.Window = pWindow
        aRule.Wrapping = pWrapping
        aRule.GrilleApp = pGrilleApp

        Dim tmpKeyValue As String = String.Empty
        Dim returnStr As String = String.Empty

        	'NONE: Position – No Grille Inboard or Outboard
	If True Then 'KEY RULE
		  ' Default answer; it is kept only if none of the three lists below contains the
		  ' AssemblyID.
		  tmpKeyValue = "NONE"
		  returnStr = tmpKeyValue
		  AddHistoryLogEntryStandardValueRule(81046, returnStr, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SimpleLookup, BomHistoryTargets.InstructionValue, "NONE")
	End If
        	'EXT: Position – Exterior Application Only
	If AssemblyID = 223 OrElse AssemblyID = 280 OrElse AssemblyID = 281 OrElse AssemblyID = 283 OrElse AssemblyID = 282 OrElse AssemblyID = 284 OrElse AssemblyID = 285 OrElse AssemblyID = 286 OrElse AssemblyID = 287 OrElse AssemblyID = 288 OrElse AssemblyID = 225 OrElse AssemblyID = 299 OrElse AssemblyID = 298 OrElse AssemblyID = 300 OrElse AssemblyID = 301 OrElse AssemblyID = 302 OrElse AssemblyID = 303 OrElse AssemblyID = 304 OrElse AssemblyID = 305 OrElse AssemblyID = 306 OrElse AssemblyID = 226 OrElse AssemblyID = 307 OrElse AssemblyID = 308 OrElse AssemblyID = 309 OrElse AssemblyID = 310 OrElse AssemblyID = 311 OrElse AssemblyID = 312 OrElse AssemblyID = 313 OrElse AssemblyID = 314 OrElse AssemblyID = 315 OrElse AssemblyID = 227 OrElse AssemblyID = 316 OrElse AssemblyID = 317 OrElse AssemblyID = 319 OrElse AssemblyID = 318 OrElse AssemblyID = 320 OrElse AssemblyID = 321 OrElse AssemblyID = 322 OrElse AssemblyID = 323 OrElse AssemblyID = 324 OrElse AssemblyID = 228 OrElse AssemblyID = 325 OrElse AssemblyID = 326 OrElse AssemblyID = 327 OrElse AssemblyID = 328 OrElse AssemblyID = 329 OrElse AssemblyID = 330 OrElse AssemblyID = 331 OrElse AssemblyID = 332 OrElse AssemblyID = 333 OrElse AssemblyID = 233 Then 'KEY RULE
		  ' The list covers 223, 225 through 228, 233 and the ranges 280–288, 298–306, 307–315,
		  ' 316–324 and 325–333. Each match replaces the value instead of appending, so for
		  ' example 300 yields "EXT".
		  tmpKeyValue = "EXT"
		  returnStr = tmpKeyValue
		  AddHistoryLogEntryStandardValueRule(81043, returnStr, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SimpleLookup, BomHistoryTargets.InstructionValue, "EXT")
	End If
        	'INT: Position- Interior Only
	If AssemblyID = 224 OrElse AssemblyID = 289 OrElse AssemblyID = 290 OrElse AssemblyID = 291 OrElse AssemblyID = 292 OrElse AssemblyID = 293 OrElse AssemblyID = 294 OrElse AssemblyID = 295 OrElse AssemblyID = 296 OrElse AssemblyID = 297 OrElse AssemblyID = 229 OrElse AssemblyID = 334 OrElse AssemblyID = 335 OrElse AssemblyID = 337 OrElse AssemblyID = 336 OrElse AssemblyID = 338 OrElse AssemblyID = 339 OrElse AssemblyID = 340 OrElse AssemblyID = 341 OrElse AssemblyID = 342 OrElse AssemblyID = 230 OrElse AssemblyID = 343 OrElse AssemblyID = 344 OrElse AssemblyID = 345 OrElse AssemblyID = 346 OrElse AssemblyID = 347 OrElse AssemblyID = 348 OrElse AssemblyID = 349 OrElse AssemblyID = 350 OrElse AssemblyID = 351 OrElse AssemblyID = 231 OrElse AssemblyID = 352 OrElse AssemblyID = 353 OrElse AssemblyID = 354 OrElse AssemblyID = 355 OrElse AssemblyID = 356 OrElse AssemblyID = 357 OrElse AssemblyID = 358 OrElse AssemblyID = 359 OrElse AssemblyID = 360 OrElse AssemblyID = 232 OrElse AssemblyID = 361 OrElse AssemblyID = 362 OrElse AssemblyID = 363 OrElse AssemblyID = 364 OrElse AssemblyID = 365 OrElse AssemblyID = 366 OrElse AssemblyID = 367 OrElse AssemblyID = 368 OrElse AssemblyID = 369 OrElse AssemblyID = 234 Then 'KEY RULE
		  ' The list covers 224, 229 through 232, 234 and the ranges 289–297, 334–342, 343–351,
		  ' 352–360 and 361–369. It shares no id with the EXT list, so a later overwrite never
		  ' hides an EXT match.
		  tmpKeyValue = "INT"
		  returnStr = tmpKeyValue
		  AddHistoryLogEntryStandardValueRule(81044, returnStr, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SimpleLookup, BomHistoryTargets.InstructionValue, "INT")
	End If
        	'BOTH: Position – Both Exterior and Interior Bars
	If AssemblyID = 20 OrElse AssemblyID = 20 OrElse AssemblyID = 42 OrElse AssemblyID = 43 OrElse AssemblyID = 44 OrElse AssemblyID = 66 OrElse AssemblyID = 168 Then 'KEY RULE
		  ' Matches 20, 42, 43, 44, 66 and 168; the repeated 20 has no effect. None of these
		  ' appear in the EXT or INT lists.
		  tmpKeyValue = "BOTH"
		  returnStr = tmpKeyValue
		  AddHistoryLogEntryStandardValueRule(81045, returnStr, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SimpleLookup, BomHistoryTargets.InstructionValue, "BOTH")
	End If

        ' Because the three lists are disjoint, at most one keyword replaces the default: 290
        ' gives "INT", 42 gives "BOTH", and an unlisted id such as 500 gives "NONE".
        Return returnStr
    End Function
#End Region

#End Region


#End Region
End Class
