Option Strict Off
Option Explicit On


Imports WeltaRia.DataAccessInterface.PublicEnums
Imports WeltaRia.DataAccessInterface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "GetWindowInstructionValue Functions"
  '-------------------------------------------------------------------------------------------------------------------
  '-- Function to replace the contents of a single case from the GetWindowInstructionValue function, 
  '-- using RULE GROUPS with default order layout.
  '-------------------------------------------------------------------------------------------------------------------
  Private Function GetWindowInstructionValue_Case253(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

    '-------------------------------------------------------------------------------------
    ' Most functions in a generated BOM script will not use all these variable definitions.
    '-------------------------------------------------------------------------------------
    Dim objParentWrapping As MIREVELWrapping
    Dim objGrilleApp As AGrilleApp
    Dim GrilleAppInfo As GrilleAppInfo_WNAIV253
    Dim BOMLookupRoutineAttributes As BOMLookupRoutineAttributes
    Dim wna As BOMRule
    Dim objSourceWindow As AWindow

    '-------------------------------------------------------------------------------------
    ' Initialize objects equal to Nothing for proper initialization.
    '-------------------------------------------------------------------------------------
    Dim strResults As String = String.Empty
    Dim ReturnValue As String

    '-------------------------------------------------------------------------------------
    ' Initialize all object variables to the objects of the current WNA
    '-------------------------------------------------------------------------------------
    objSourceWindow = SourceWindow
    objParentWrapping = Nothing
    objGrilleApp = Nothing
    ' SourceWindow must not be Nothing, because its members are read here without a check.
    objParentWrapping = objSourceWindow.ParentWrapping
    objGrilleApp = objSourceWindow.Grilleapp

    '-------------------------------------------------------------------------------------
    ' Initialize the main rule object.
    '-------------------------------------------------------------------------------------
    wna = New BOMRule()
    wna.Window = objSourceWindow
    wna.Wrapping = objParentWrapping
    wna.GrilleApp = objGrilleApp


    '-------------------------------------------------------------------------------------
    ' Initialize other objects.
    '-------------------------------------------------------------------------------------
    Dim lookupKey As String = String.Empty
    Dim strNote As String = ""
    Dim blnDefaultPart As Boolean
    GrilleAppInfo = New GrilleAppInfo_WNAIV253(objGrilleApp)
    Dim WindowInfo As New WindowInfo_WNAIV253(objSourceWindow)

    '-------------------------------------------------------------------------------------
    ' CONTENTS COPIED AND PASTED FROM Generated_Script.vb:GetWindowInstructionValue()
    ' Compare the BOM instruction ("case value") to each one on the list and then 
    ' replace the code between CASE and END CASE with the code from the old BOM.
    '-------------------------------------------------------------------------------------

    BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


    '***************************************************************************************************
    '* Part: 47638, QV Option: 0, 
    '* 
    '* Base Rule: Glass Grill Base Color
    '*     Lookup using RuleVariable: QV1_ga_GrilleColorAnswer , GrilleColor
    '***************************************************************************************************
    wna.SetMainProperties(47638, 0, 253, 0, 0, 0) 'The 0 is a place holder for the partnumber of the Override-BOM   

        ' The base lookup always runs and sets the default grille colour. Any rule further down
        ' that matches overrides it.
        blnDefaultPart = True 
        If blnDefaultPart Then
            wna.SetLookupProperties(118, 139, "Glass Grill Base Color")
            lookupKey = CSRuleVariableValue(wna, New RuleVariable("QV1_ga_GrilleColorAnswer", RuleVariableTypes.GrilleApp, GrilleAppInfo.QV1_ga_GrilleColorAnswer, RuleSections.Units, "", "Grille Color"))
                
      ' The attribute ID string must stay equal to the second argument of SetLookupProperties
      ' above (139). Every lookup block in this function keeps that pairing.
      ReturnValue = DataAccess.LookupAttribute(lookupKey, String.Empty, String.Empty, "139")

            strResults = ReturnValue
          
            AddHistoryLogEntryLookupTableRule(47638, strResults, AssemblyID, InstructionID,,,, BomHistoryTargets.Part, "Glass Grill Base Color")
            
            
        End If

    '***************************************************************************************************
    '* Part: 50493, QV Option: 0, 
    '* 
    '* Standard Value Rule: White
    '* Category: None
    '***************************************************************************************************
    wna.SetMainProperties(50493, 0, 253, 0, 0, 0) 'The 0 is a place holder for the partnumber of the Override-BOM   
      ' This rule tests a window answer, not a grille answer, so it applies to commodity doors
      ' whatever grille colour was looked up above.
      blnDefaultPart = CSRuleVariableValue(wna, New RuleVariable("QV3_UnitType_CommodityDoorAnswer", RuleVariableTypes.GrilleApp, WindowInfo.QV3_UnitType_CommodityDoorAnswer, RuleSections.Unspecified, "Unit Type", "Commodity Door")) = "Commodity Door"
        If blnDefaultPart Then
            
            ' For commodity doors this overrides the looked-up base colour. The paint rules below
            ' can still override it in turn.
            ReturnValue = "White"
            strResults = ReturnValue
            AddHistoryLogEntryStandardValueRule(50493, strResults, AssemblyID, InstructionID,,,, BomHistoryTargets.Part, "White")
            
        End If

    '***************************************************************************************************
    '* Part: 28025, QV Option: 0, 
    '* 
    '* Base Rule: Paint Grills Both Sides
    '*     Lookup using RuleVariable: QV5_ga_PaintedColorAnswer , PaintGrillsBothSides
    '***************************************************************************************************
    wna.SetMainProperties(28025, 0, 253, 0, 0, 0) 'The 0 is a place holder for the partnumber of the Override-BOM   
      ' Only "Painted Interior and Exterior" selects this rule; the Paint Grilles answer is not
      ' checked here.
      blnDefaultPart = CSRuleVariableValue(wna, New RuleVariable("QV4_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.GrilleApp, GrilleAppInfo.QV4_ga_PaintedgrillconfigurationAnswer, RuleSections.Unspecified, "", "Painted grill configuration")) = "Painted Interior and Exterior"
        If blnDefaultPart Then
            wna.SetLookupProperties(308, 355, "Paint Grills Both Sides")
            lookupKey = CSRuleVariableValue(wna, New RuleVariable("QV5_ga_PaintedColorAnswer", RuleVariableTypes.GrilleApp, GrilleAppInfo.QV5_ga_PaintedColorAnswer, RuleSections.Units, "", "Painted Color"))
                
      ReturnValue = DataAccess.LookupAttribute(lookupKey, String.Empty, String.Empty, "355")

            strResults = ReturnValue
          
            AddHistoryLogEntryLookupTableRule(28025, strResults, AssemblyID, InstructionID,,,, BomHistoryTargets.Part, "Paint Grills Both Sides")
            
            
        End If

    '***************************************************************************************************
    '* Part: 47636, QV Option: 0, 
    '* 
    '* Base Rule: Paint Grills Both Sides
    '*     Lookup using RuleVariable: QV5_ga_PaintedColorAnswer , PaintGrillsBothSides
    '***************************************************************************************************
    wna.SetMainProperties(47636, 0, 253, 0, 0, 0) 'The 0 is a place holder for the partnumber of the Override-BOM   
      ' AndAlso binds tighter than OrElse, so this reads as (Paint Grilles = "Yes" AndAlso
      ' "Painted Exterior Side Only") OrElse (Paint Grilles = "Yes" AndAlso "Painted Interior and
      ' Exterior"). In the second case part 28025 above also matches. This block then replaces its
      ' result with a lookup from the same table 355 using the same painted colour key.
      blnDefaultPart = CSRuleVariableValue(wna, New RuleVariable("QV6_ga_PaintGrillesAnswer", RuleVariableTypes.GrilleApp, GrilleAppInfo.QV6_ga_PaintGrillesAnswer, RuleSections.Unspecified, "", "Paint Grilles")) = "Yes" AndAlso CSRuleVariableValue(wna, New RuleVariable("QV4_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.GrilleApp, GrilleAppInfo.QV4_ga_PaintedgrillconfigurationAnswer, RuleSections.Unspecified, "", "Painted grill configuration")) = "Painted Exterior Side Only" OrElse CSRuleVariableValue(wna, New RuleVariable("QV6_ga_PaintGrillesAnswer", RuleVariableTypes.GrilleApp, GrilleAppInfo.QV6_ga_PaintGrillesAnswer, RuleSections.Unspecified, "", "Paint Grilles")) = "Yes" AndAlso CSRuleVariableValue(wna, New RuleVariable("QV4_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.GrilleApp, GrilleAppInfo.QV4_ga_PaintedgrillconfigurationAnswer, RuleSections.Unspecified, "", "Painted grill configuration")) = "Painted Interior and Exterior"
        If blnDefaultPart Then
            wna.SetLookupProperties(308, 355, "Paint Grills Both Sides")
            lookupKey = CSRuleVariableValue(wna, New RuleVariable("QV5_ga_PaintedColorAnswer", RuleVariableTypes.GrilleApp, GrilleAppInfo.QV5_ga_PaintedColorAnswer, RuleSections.Units, "", "Painted Color"))
                
      ReturnValue = DataAccess.LookupAttribute(lookupKey, String.Empty, String.Empty, "355")

            strResults = ReturnValue
          
            AddHistoryLogEntryLookupTableRule(47636, strResults, AssemblyID, InstructionID,,,, BomHistoryTargets.Part, "Paint Grills Both Sides")
            
            
        End If

    '***************************************************************************************************
    '* Part: 79866, QV Option: 0, 
    '* 
    '* Base Rule: Paint Grills Exterior
    '*     Lookup using RuleVariable: QV7_ga_ExteriorPaintColorAnswer , PaintGrillsExterior
    '***************************************************************************************************
    wna.SetMainProperties(79866, 0, 253, 0, 0, 0) 'The 0 is a place holder for the partnumber of the Override-BOM   
      ' Only the "Different Colors" configuration reads the exterior paint colour answer and table
      ' 356. The other paint rules use the shared painted colour answer and table 355.
      blnDefaultPart = CSRuleVariableValue(wna, New RuleVariable("QV6_ga_PaintGrillesAnswer", RuleVariableTypes.GrilleApp, GrilleAppInfo.QV6_ga_PaintGrillesAnswer, RuleSections.Unspecified, "", "Paint Grilles")) = "Yes" AndAlso CSRuleVariableValue(wna, New RuleVariable("QV4_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.GrilleApp, GrilleAppInfo.QV4_ga_PaintedgrillconfigurationAnswer, RuleSections.Unspecified, "", "Painted grill configuration")) = "Painted Exterior And Interior Different Colors"
        If blnDefaultPart Then
            wna.SetLookupProperties(309, 356, "Paint Grills Exterior")
            lookupKey = CSRuleVariableValue(wna, New RuleVariable("QV7_ga_ExteriorPaintColorAnswer", RuleVariableTypes.GrilleApp, GrilleAppInfo.QV7_ga_ExteriorPaintColorAnswer, RuleSections.Units, "", "Exterior Paint Color"))
                
      ReturnValue = DataAccess.LookupAttribute(lookupKey, String.Empty, String.Empty, "356")

            strResults = ReturnValue
          
            AddHistoryLogEntryLookupTableRule(79866, strResults, AssemblyID, InstructionID,,,, BomHistoryTargets.Part, "Paint Grills Exterior")
            
            
        End If

    '***************************************************************************************************
    '* Part: 50501, QV Option: 0, 
    '* 
    '* Custom Routine GetGrillCustomColor with return type of String
    '* Category: None
    '***************************************************************************************************
    wna.SetMainProperties(50501, 0, 253, 0, 0, 0) 'The 0 is a place holder for the partnumber of the Override-BOM   
      ' Three AndAlso groups joined by OrElse. Each group needs a painted grill configuration
      ' other than "Unanswered", "None" or "Painted Interior Side Only". Each also needs one
      ' painted colour: "Color match", "Reproduction of Color Match" or "Other Gentek Color" in
      ' turn.
      blnDefaultPart = CSRuleVariableValue(wna, New RuleVariable("QV4_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.GrilleApp, GrilleAppInfo.QV4_ga_PaintedgrillconfigurationAnswer, RuleSections.Unspecified, "", "Painted grill configuration")) <> "Unanswered" AndAlso CSRuleVariableValue(wna, New RuleVariable("QV4_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.GrilleApp, GrilleAppInfo.QV4_ga_PaintedgrillconfigurationAnswer, RuleSections.Unspecified, "", "Painted grill configuration")) <> "None" AndAlso CSRuleVariableValue(wna, New RuleVariable("QV4_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.GrilleApp, GrilleAppInfo.QV4_ga_PaintedgrillconfigurationAnswer, RuleSections.Unspecified, "", "Painted grill configuration")) <> "Painted Interior Side Only" AndAlso CSRuleVariableValue(wna, New RuleVariable("QV5_ga_PaintedColorAnswer", RuleVariableTypes.GrilleApp, GrilleAppInfo.QV5_ga_PaintedColorAnswer, RuleSections.Unspecified, "", "Painted Color")) = "Color match" OrElse CSRuleVariableValue(wna, New RuleVariable("QV4_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.GrilleApp, GrilleAppInfo.QV4_ga_PaintedgrillconfigurationAnswer, RuleSections.Unspecified, "", "Painted grill configuration")) <> "Unanswered" AndAlso CSRuleVariableValue(wna, New RuleVariable("QV4_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.GrilleApp, GrilleAppInfo.QV4_ga_PaintedgrillconfigurationAnswer, RuleSections.Unspecified, "", "Painted grill configuration")) <> "None" AndAlso CSRuleVariableValue(wna, New RuleVariable("QV4_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.GrilleApp, GrilleAppInfo.QV4_ga_PaintedgrillconfigurationAnswer, RuleSections.Unspecified, "", "Painted grill configuration")) <> "Painted Interior Side Only" AndAlso CSRuleVariableValue(wna, New RuleVariable("QV5_ga_PaintedColorAnswer", RuleVariableTypes.GrilleApp, GrilleAppInfo.QV5_ga_PaintedColorAnswer, RuleSections.Unspecified, "", "Painted Color")) = "Reproduction of Color Match" OrElse CSRuleVariableValue(wna, New RuleVariable("QV4_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.GrilleApp, GrilleAppInfo.QV4_ga_PaintedgrillconfigurationAnswer, RuleSections.Unspecified, "", "Painted grill configuration")) <> "Unanswered" AndAlso CSRuleVariableValue(wna, New RuleVariable("QV4_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.GrilleApp, GrilleAppInfo.QV4_ga_PaintedgrillconfigurationAnswer, RuleSections.Unspecified, "", "Painted grill configuration")) <> "None" AndAlso CSRuleVariableValue(wna, New RuleVariable("QV4_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.GrilleApp, GrilleAppInfo.QV4_ga_PaintedgrillconfigurationAnswer, RuleSections.Unspecified, "", "Painted grill configuration")) <> "Painted Interior Side Only" AndAlso CSRuleVariableValue(wna, New RuleVariable("QV5_ga_PaintedColorAnswer", RuleVariableTypes.GrilleApp, GrilleAppInfo.QV5_ga_PaintedColorAnswer, RuleSections.Unspecified, "", "Painted Color")) = "Other Gentek Color"
        If blnDefaultPart Then
                
                ReturnValue = CustomBOMValue("GetGrillCustomColor", New CustomBOMValueParam(BOMLookupRoutineAttributes))
                strResults = ReturnValue
                AddHistoryLogEntryCustomFunctionRule(50501, strResults, AssemblyID, InstructionID,,,, BomHistoryTargets.Part, "GetGrillCustomColor")
        End If

    '***************************************************************************************************
    '* Part: 74726, QV Option: 0, 
    '* 
    '* Standard Value Rule:   
    '* Category: None
    '***************************************************************************************************
    wna.SetMainProperties(74726, 0, 253, 0, 0, 0) 'The 0 is a place holder for the partnumber of the Override-BOM   
      ' Series 18 is tried first and series 1 below, both with the same glazing answer. Either one
      ' must also pass the custom condition DoesAssemblyNameContainInteriorRow before the value is
      ' set.
      blnDefaultPart = WindowInfo.iSeriesID = 18 AndAlso CSRuleVariableValue(wna, New RuleVariable("QV9_Glass_GlazingMethodAnswer", RuleVariableTypes.GrilleApp, WindowInfo.QV9_Glass_GlazingMethodAnswer, RuleSections.Unspecified, "Glass", "Glazing Method")) = "Thermo Exterior & Interior"
        If blnDefaultPart Then
            ' The custom condition result is cached on WindowInfo and the NotSet flag is cleared.
            ' This means CustomCondition runs at most once for this WindowInfo.
            If WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                WindowInfo.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(BOMLookupRoutineAttributes))
                WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow = False
            End If
            blnDefaultPart = WindowInfo.CF_DoesAssemblyNameContainInteriorRow
        End If
        ' This is reached whenever the series 18 path did not set the part. That includes a series
        ' 18 window whose custom condition was false, which then fails the series 1 test here.
        If Not blnDefaultPart Then
            blnDefaultPart = WindowInfo.iSeriesID = 1 AndAlso CSRuleVariableValue(wna, New RuleVariable("QV9_Glass_GlazingMethodAnswer", RuleVariableTypes.GrilleApp, WindowInfo.QV9_Glass_GlazingMethodAnswer, RuleSections.Unspecified, "Glass", "Glazing Method")) = "Thermo Exterior & Interior"
            If blnDefaultPart Then
                If WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    WindowInfo.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(BOMLookupRoutineAttributes))
                    WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                blnDefaultPart = WindowInfo.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If
        If blnDefaultPart Then
            
            ' A single space, not String.Empty. When this rule matches it replaces any colour set
            ' by the rules above, and the result is non-empty. That keeps it distinct from the
            ' String.Empty returned when nothing matches.
            ReturnValue = " "
            strResults = ReturnValue
            AddHistoryLogEntryStandardValueRule(74726, strResults, AssemblyID, InstructionID,,,, BomHistoryTargets.Part, " ")
            
        End If

        ' Every rule that matches overwrites strResults, so the last matching rule in this order
        ' wins. If no rule matches, the caller gets String.Empty. Moving a rule block changes
        ' which value is returned.
        Return strResults


  End Function

  '-------------------------------------------------------------------------------------------------------------------
  '-- Function to replace the contents of a single case from the GetWindowInstructionValue function, 
  '-- using RULE GROUPS with default order layout.
  '-------------------------------------------------------------------------------------------------------------------
  Private Function GetWindowInstructionValue_Case868(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

    '-------------------------------------------------------------------------------------
    ' Most functions in a generated BOM script will not use all these variable definitions.
    '-------------------------------------------------------------------------------------
    Dim objParentWrapping As MIREVELWrapping
    Dim objGrilleApp As AGrilleApp
    Dim BOMLookupRoutineAttributes As BOMLookupRoutineAttributes
    Dim wna As BOMRule
    Dim objSourceWindow As AWindow

    '-------------------------------------------------------------------------------------
    ' Initialize objects equal to Nothing for proper initialization.
    '-------------------------------------------------------------------------------------
    Dim strResults As String = String.Empty
    Dim ReturnValue As String

    '-------------------------------------------------------------------------------------
    ' Initialize all object variables to the objects of the current WNA
    '-------------------------------------------------------------------------------------
    objSourceWindow = SourceWindow
    objParentWrapping = Nothing
    objGrilleApp = Nothing
    objParentWrapping = objSourceWindow.ParentWrapping
    objGrilleApp = objSourceWindow.Grilleapp

    '-------------------------------------------------------------------------------------
    ' Initialize the main rule object.
    '-------------------------------------------------------------------------------------
    wna = New BOMRule()
    wna.Window = objSourceWindow
    wna.Wrapping = objParentWrapping
    wna.GrilleApp = objGrilleApp


    '-------------------------------------------------------------------------------------
    ' Initialize other objects.
    '-------------------------------------------------------------------------------------
    Dim lookupKey As String = String.Empty
    Dim blnDefaultPart As Boolean
    Dim dblTemp1 As Single = 0
    Dim dblTemp2 As Single = 0
    Dim WindowInfo As New WindowInfo_WNAIV868(objSourceWindow)

    '-------------------------------------------------------------------------------------
    ' CONTENTS COPIED AND PASTED FROM Generated_Script.vb:GetWindowInstructionValue()
    ' Compare the BOM instruction ("case value") to each one on the list and then 
    ' replace the code between CASE and END CASE with the code from the old BOM.
    '-------------------------------------------------------------------------------------

    BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


    '=================================================================================================
    '= GRILL NUMBER WIDE OUTPUT SETTINGS
    '=-----------------------------------------------------------------------------------------------
        '=   Part:   70227, QV Option: 6.1, 2.1
        '=   Rule:   Horizontal Glider/Picture/Awning/Aluminum Casement/Above the Seat/Lifestyle
        blnDefaultPart = WindowInfo.iGPI = 1 OrElse WindowInfo.iGPI = 5
            If blnDefaultPart Then
                
                ' For iGPI 1 or 5 the width comes from GetGrillNumberWideValue alone, with no HDLO
                ' value added.
                ReturnValue = CustomBOMValue("GetGrillNumberWideValue", New CustomBOMValueParam(BOMLookupRoutineAttributes))
                strResults = ReturnValue
                AddHistoryLogEntryCustomFunctionRule(70227, strResults, AssemblyID, InstructionID,,,, BomHistoryTargets.Part, "GetGrillNumberWideValue")
            End If
    '=   Part:   70229, QV Option: 6.7, 2.5
    '=   Rule:   FS40/Stand Alone 2'-6/Stand Alone 3'-0
        blnDefaultPart = WindowInfo.iGPI = 2
            If blnDefaultPart Then
                
                ReturnValue = CustomBOMValue("GetGrillSupportWide", New CustomBOMValueParam(BOMLookupRoutineAttributes))
                strResults = ReturnValue
                AddHistoryLogEntryCustomFunctionRule(70229, strResults, AssemblyID, InstructionID,,,, BomHistoryTargets.Part, "GetGrillSupportWide")

                ' ADD UNIT TOTALS 
                ' -- Add the total for this part to the total for other parts with the same criteria (note key fields)

 ReturnValue= CustomBOMValue("GetGrillHDLO", New CustomBOMValueParam(BOMLookupRoutineAttributes))
                             ' When FormatAsSingle accepts both values, the HDLO value is added to
                             ' the support width. For example, "2.5" and "1.25" give "3.75". The
                             ' sum is held as a Single, so the result carries Single precision.
                             If FormatAsSingle (strResults, dblTemp1) Then
                                 If FormatAsSingle (ReturnValue, dblTemp2) Then
                                     dblTemp1 = dblTemp1 + dblTemp2
                                     strResults = SingleToString (dblTemp1)
                                 Else
                                     ' When the HDLO value is not accepted as a number, it
                                     ' replaces the support width result instead of being added to
                                     ' it.
                                     strResults = ReturnValue
                                 End If
                             Else
                                 ' ADDED 2003.03.21
                                 ' This handles the case of the first part at an instruction level having a zero or blank result.
                                 If strResults.Length = 0 Then
                              ' An empty support width result turns into the error text for part
                              ' 70231. A support width result that is non-empty but not numeric is
                              ' kept unchanged.
                              strResults = String.Format(m_sError,  "70231", "add to")
                                         
                                 End If
                             End If

                ' This is logged as part 70231 with the AddTo action, as an entry separate from
                ' the 70229 one above. The history then shows both the base width and the combined
                ' value.
                AddHistoryLogEntryCustomFunctionRule(70231, strResults, AssemblyID, InstructionID,,, BomHistoryActions.AddTo, BomHistoryTargets.Part, "GetGrillHDLO")

            End If

        ' iGPI 1 or 5 and iGPI 2 exclude each other, so at most one block sets strResults. Any
        ' other iGPI returns String.Empty.
        Return strResults


  End Function
#End Region

End Class
