Partial Public Class GeneratedScript_BillOfMaterials
   Inherits NonCS_BillOfMaterials

   ''' <summary>
   ''' Returns True to keep the instruction row and False to drop it. The row is dropped only when
   ''' the ICAP355 condition for the window is False, and every drop writes rule 59093 to the
   ''' history log first.
   ''' </summary>
   Private Function CSAssemblyInstructionFiltering_Case368(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
      'Window section
      '  If Then do the following...
      '    Check if filter set

      '    Compare values
      '        Exclude BOM row if Not True
      'TF
      Dim Value As Boolean = True
      ' This refers to the same window as SourceWindow and is only handed to the WindowInfo
      ' wrapper; the condition parameter below is still built from SourceWindow.
      Dim WindObject_WNAIE368 = SourceWindow
      'Check if filter needs to be set
      With New WindowInfo_WNAIE368(WindObject_WNAIE368)
         ' CustomCondition runs only while the not-set flag is True; once the flag is cleared,
         ' CF_ICAP355 is read as stored and is not evaluated again through this wrapper until the
         ' flag is set again.
         If .CFNotSet_ICAP355 Then
            ' The key string must stay in step with the ICAP355 members it fills, or one
            ' condition's result would be stored under another condition's name.
            .CF_ICAP355 = CustomCondition("ICAP355", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            ' The flag is cleared only after the value is stored, so if CustomCondition throws,
            ' the flag stays set and the next check evaluates again instead of reading an unset
            ' value.
            .CFNotSet_ICAP355 = False
         End If
         ' Only a False condition excludes the row; True leaves Value at its starting True and
         ' falls through to the final return.
         If Not .CF_ICAP355 Then
            Value = False
            ' The entry is written before returning, so every exclusion is recorded. Value is
            ' always False at this point, and every rule in this file passes the same two -1
            ' arguments.
            AddHistoryLogEntryFilterRule(59093, Value, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.ApplyingInstructionBooleanComparisonResult, NonCS_BillOfMaterials.BomHistoryTargets.WindowRowInstruction)
            Return Value '(ExcludeRowFromResults)
         End If
      End With

      Return Value 'Default (include row in results)
   End Function

   ''' <summary>
   ''' Keeps the row unless ICAP355 is False; that exclusion is logged as rule 59094.
   ''' </summary>
   Private Function CSAssemblyInstructionFiltering_Case370(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
      'Window section
      '  If Then do the following...
      '    Check if filter set

      '    Compare values
      '        Exclude BOM row if Not True
      'TF
      Dim Value As Boolean = True
      Dim WindObject_WNAIE370 = SourceWindow
      'Check if filter needs to be set
      With New WindowInfo_WNAIE370(WindObject_WNAIE370)
         If .CFNotSet_ICAP355 Then
            .CF_ICAP355 = CustomCondition("ICAP355", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            .CFNotSet_ICAP355 = False
         End If
         If Not .CF_ICAP355 Then
            Value = False
            AddHistoryLogEntryFilterRule(59094, Value, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.ApplyingInstructionBooleanComparisonResult, NonCS_BillOfMaterials.BomHistoryTargets.WindowRowInstruction)
            Return Value '(ExcludeRowFromResults)
         End If
      End With

      Return Value 'Default (include row in results)
   End Function

   ''' <summary>
   ''' Keeps the row unless ICAP355 is False; that exclusion is logged as rule 59095.
   ''' </summary>
   Private Function CSAssemblyInstructionFiltering_Case369(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
      'Window section
      '  If Then do the following...
      '    Check if filter set

      '    Compare values
      '        Exclude BOM row if Not True
      'TF
      Dim Value As Boolean = True
      Dim WindObject_WNAIE369 = SourceWindow
      'Check if filter needs to be set
      With New WindowInfo_WNAIE369(WindObject_WNAIE369)
         If .CFNotSet_ICAP355 Then
            .CF_ICAP355 = CustomCondition("ICAP355", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            .CFNotSet_ICAP355 = False
         End If
         If Not .CF_ICAP355 Then
            Value = False
            AddHistoryLogEntryFilterRule(59095, Value, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.ApplyingInstructionBooleanComparisonResult, NonCS_BillOfMaterials.BomHistoryTargets.WindowRowInstruction)
            Return Value '(ExcludeRowFromResults)
         End If
      End With

      Return Value 'Default (include row in results)
   End Function

   ''' <summary>
   ''' Keeps the row unless ICAP355 is False; that exclusion is logged as rule 59096.
   ''' </summary>
   Private Function CSAssemblyInstructionFiltering_Case371(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
      'Window section
      '  If Then do the following...
      '    Check if filter set

      '    Compare values
      '        Exclude BOM row if Not True
      'TF
      Dim Value As Boolean = True
      Dim WindObject_WNAIE371 = SourceWindow
      'Check if filter needs to be set
      With New WindowInfo_WNAIE371(WindObject_WNAIE371)
         If .CFNotSet_ICAP355 Then
            .CF_ICAP355 = CustomCondition("ICAP355", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            .CFNotSet_ICAP355 = False
         End If
         If Not .CF_ICAP355 Then
            Value = False
            AddHistoryLogEntryFilterRule(59096, Value, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.ApplyingInstructionBooleanComparisonResult, NonCS_BillOfMaterials.BomHistoryTargets.WindowRowInstruction)
            Return Value '(ExcludeRowFromResults)
         End If
      End With

      Return Value 'Default (include row in results)
   End Function

   ''' <summary>
   ''' Keeps the row unless ICAP355 is False; that exclusion is logged as rule 59097.
   ''' </summary>
   Private Function CSAssemblyInstructionFiltering_Case372(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
      'Window section
      '  If Then do the following...
      '    Check if filter set

      '    Compare values
      '        Exclude BOM row if Not True
      'TF
      Dim Value As Boolean = True
      Dim WindObject_WNAIE372 = SourceWindow
      'Check if filter needs to be set
      With New WindowInfo_WNAIE372(WindObject_WNAIE372)
         If .CFNotSet_ICAP355 Then
            .CF_ICAP355 = CustomCondition("ICAP355", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            .CFNotSet_ICAP355 = False
         End If
         If Not .CF_ICAP355 Then
            Value = False
            AddHistoryLogEntryFilterRule(59097, Value, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.ApplyingInstructionBooleanComparisonResult, NonCS_BillOfMaterials.BomHistoryTargets.WindowRowInstruction)
            Return Value '(ExcludeRowFromResults)
         End If
      End With

      Return Value 'Default (include row in results)
   End Function

   ''' <summary>
   ''' Keeps the row unless ICAP355 is False; that exclusion is logged as rule 59098.
   ''' </summary>
   Private Function CSAssemblyInstructionFiltering_Case373(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
      'Window section
      '  If Then do the following... thru .....
      '      Check if filter set

      '      Compare values
      '          Exclude BOM row if Not True ... 
      'TF
      Dim Value As Boolean = True
      Dim WindObject_WNAIE373 = SourceWindow
      'Check if filter needs to be set
      With New WindowInfo_WNAIE373(WindObject_WNAIE373)
         If .CFNotSet_ICAP355 Then
            .CF_ICAP355 = CustomCondition("ICAP355", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            .CFNotSet_ICAP355 = False
         End If
         If Not .CF_ICAP355 Then
            Value = False
            AddHistoryLogEntryFilterRule(59098, Value, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.ApplyingInstructionBooleanComparisonResult, NonCS_BillOfMaterials.BomHistoryTargets.WindowRowInstruction)
            Return Value '(ExcludeRowFromResults)
         End If
      End With

      Return Value 'Default (include row in results)
   End Function

   ''' <summary>
   ''' Keeps the row unless ICAP355 is False; that exclusion is logged as rule 59099.
   ''' </summary>
   Private Function CSAssemblyInstructionFiltering_Case374(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
      'Window section
      '  If Then do the following...
      '    Check if filter set

      '    Compare values
      '        Exclude BOM row if Not True
      'TF
      Dim Value As Boolean = True
      Dim WindObject_WNAIE374 = SourceWindow
      'Check if filter needs to be set
      With New WindowInfo_WNAIE374(WindObject_WNAIE374)
         If .CFNotSet_ICAP355 Then
            .CF_ICAP355 = CustomCondition("ICAP355", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            .CFNotSet_ICAP355 = False
         End If
         If Not .CF_ICAP355 Then
            Value = False
            AddHistoryLogEntryFilterRule(59099, Value, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.ApplyingInstructionBooleanComparisonResult, NonCS_BillOfMaterials.BomHistoryTargets.WindowRowInstruction)
            Return Value '(ExcludeRowFromResults)
         End If
      End With

      Return Value 'Default (include row in results)
   End Function

   ''' <summary>
   ''' Keeps the row unless ICAP355 is False; that exclusion is logged as rule 59100.
   ''' </summary>
   Private Function CSAssemblyInstructionFiltering_Case375(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
      'Window section
      '  If Then do the following...
      '    Check if filter set

      '    Compare values
      '        Exclude BOM row if Not True
      'TF
      Dim Value As Boolean = True
      Dim WindObject_WNAIE375 = SourceWindow
      'Check if filter needs to be set
      With New WindowInfo_WNAIE375(WindObject_WNAIE375)
         If .CFNotSet_ICAP355 Then
            .CF_ICAP355 = CustomCondition("ICAP355", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            .CFNotSet_ICAP355 = False
         End If
         If Not .CF_ICAP355 Then
            Value = False
            AddHistoryLogEntryFilterRule(59100, Value, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.ApplyingInstructionBooleanComparisonResult, NonCS_BillOfMaterials.BomHistoryTargets.WindowRowInstruction)
            Return Value '(ExcludeRowFromResults)
         End If
      End With

      Return Value 'Default (include row in results)
   End Function

   ''' <summary>
   ''' Keeps the row unless ICAP355 is False; that exclusion is logged as rule 59101.
   ''' </summary>
   Private Function CSAssemblyInstructionFiltering_Case376(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
      'Window section
      '  If Then do the following...
      '    Check if filter set

      '    Compare values
      '        Exclude BOM row if Not True
      'TF
      Dim Value As Boolean = True
      Dim WindObject_WNAIE376 = SourceWindow
      'Check if filter needs to be set
      With New WindowInfo_WNAIE376(WindObject_WNAIE376)
         If .CFNotSet_ICAP355 Then
            .CF_ICAP355 = CustomCondition("ICAP355", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            .CFNotSet_ICAP355 = False
         End If
         If Not .CF_ICAP355 Then
            Value = False
            AddHistoryLogEntryFilterRule(59101, Value, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.ApplyingInstructionBooleanComparisonResult, NonCS_BillOfMaterials.BomHistoryTargets.WindowRowInstruction)
            Return Value '(ExcludeRowFromResults)
         End If
      End With

      Return Value 'Default (include row in results)
   End Function

   ''' <summary>
   ''' Keeps the row unless ICAP355 is False; that exclusion is logged as rule 59102.
   ''' </summary>
   Private Function CSAssemblyInstructionFiltering_Case377(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
      'Window section
      '  If Then do the following...
      '    Check if filter set

      '    Compare values
      '        Exclude BOM row if Not True
      'TF
      Dim Value As Boolean = True
      Dim WindObject_WNAIE377 = SourceWindow
      'Check if filter needs to be set
      With New WindowInfo_WNAIE377(WindObject_WNAIE377)
         If .CFNotSet_ICAP355 Then
            .CF_ICAP355 = CustomCondition("ICAP355", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            .CFNotSet_ICAP355 = False
         End If
         If Not .CF_ICAP355 Then
            Value = False
            AddHistoryLogEntryFilterRule(59102, Value, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.ApplyingInstructionBooleanComparisonResult, NonCS_BillOfMaterials.BomHistoryTargets.WindowRowInstruction)
            Return Value '(ExcludeRowFromResults)
         End If
      End With

      Return Value 'Default (include row in results)
   End Function

   ''' <summary>
   ''' Keeps the row unless ICAP355 is False; that exclusion is logged as rule 59103.
   ''' </summary>
   Private Function CSAssemblyInstructionFiltering_Case378(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
      'Window section
      '  If Then do the following...
      '    Check if filter set

      '    Compare values
      '        Exclude BOM row if Not True
      'TF
      Dim Value As Boolean = True
      Dim WindObject_WNAIE378 = SourceWindow
      'Check if filter needs to be set
      With New WindowInfo_WNAIE378(WindObject_WNAIE378)
         If .CFNotSet_ICAP355 Then
            .CF_ICAP355 = CustomCondition("ICAP355", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            .CFNotSet_ICAP355 = False
         End If
         If Not .CF_ICAP355 Then
            Value = False
            AddHistoryLogEntryFilterRule(59103, Value, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.ApplyingInstructionBooleanComparisonResult, NonCS_BillOfMaterials.BomHistoryTargets.WindowRowInstruction)
            Return Value '(ExcludeRowFromResults)
         End If
      End With

      Return Value 'Default (include row in results)
   End Function

   ''' <summary>
   ''' Keeps the row unless ICAP355 is False; that exclusion is logged as rule 59104.
   ''' </summary>
   Private Function CSAssemblyInstructionFiltering_Case382(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
      'Window section
      '  If Then do the following...
      '    Check if filter set

      '    Compare values
      '        Exclude BOM row if Not True
      'TF
      Dim Value As Boolean = True
      Dim WindObject_WNAIE382 = SourceWindow
      'Check if filter needs to be set
      With New WindowInfo_WNAIE382(WindObject_WNAIE382)
         If .CFNotSet_ICAP355 Then
            .CF_ICAP355 = CustomCondition("ICAP355", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            .CFNotSet_ICAP355 = False
         End If
         If Not .CF_ICAP355 Then
            Value = False
            AddHistoryLogEntryFilterRule(59104, Value, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.ApplyingInstructionBooleanComparisonResult, NonCS_BillOfMaterials.BomHistoryTargets.WindowRowInstruction)
            Return Value '(ExcludeRowFromResults)
         End If
      End With

      Return Value 'Default (include row in results)
   End Function

   ''' <summary>
   ''' Keeps the row unless ICAP355 is False; that exclusion is logged as rule 59105.
   ''' </summary>
   Private Function CSAssemblyInstructionFiltering_Case380(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
      'Window section
      '  If Then do the following...
      '    Check if filter set

      '    Compare values
      '        Exclude BOM row if Not True
      'TF
      Dim Value As Boolean = True
      Dim WindObject_WNAIE380 = SourceWindow
      'Check if filter needs to be set
      With New WindowInfo_WNAIE380(WindObject_WNAIE380)
         If .CFNotSet_ICAP355 Then
            .CF_ICAP355 = CustomCondition("ICAP355", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            .CFNotSet_ICAP355 = False
         End If
         If Not .CF_ICAP355 Then
            Value = False
            AddHistoryLogEntryFilterRule(59105, Value, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.ApplyingInstructionBooleanComparisonResult, NonCS_BillOfMaterials.BomHistoryTargets.WindowRowInstruction)
            Return Value '(ExcludeRowFromResults)
         End If
      End With

      Return Value 'Default (include row in results)
   End Function

   ''' <summary>
   ''' Keeps the row unless ICAP355 is False; that exclusion is logged as rule 59106.
   ''' </summary>
   Private Function CSAssemblyInstructionFiltering_Case381(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
      'Window section
      '  If Then do the following...
      '    Check if filter set

      '    Compare values
      '        Exclude BOM row if Not True
      'TF
      Dim Value As Boolean = True
      Dim WindObject_WNAIE381 = SourceWindow
      'Check if filter needs to be set
      With New WindowInfo_WNAIE381(WindObject_WNAIE381)
         If .CFNotSet_ICAP355 Then
            .CF_ICAP355 = CustomCondition("ICAP355", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            .CFNotSet_ICAP355 = False
         End If
         If Not .CF_ICAP355 Then
            Value = False
            AddHistoryLogEntryFilterRule(59106, Value, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.ApplyingInstructionBooleanComparisonResult, NonCS_BillOfMaterials.BomHistoryTargets.WindowRowInstruction)
            Return Value '(ExcludeRowFromResults)
         End If
      End With

      Return Value 'Default (include row in results)
   End Function

   ''' <summary>
   ''' Keeps the row unless ICAP355 is False; that exclusion is logged as rule 59107.
   ''' </summary>
   Private Function CSAssemblyInstructionFiltering_Case356(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
      'Window section
      '  If Then do the following...
      '    Check if filter set

      '    Compare values
      '        Exclude BOM row if Not True
      'TF
      Dim Value As Boolean = True
      Dim WindObject_WNAIE356 = SourceWindow
      'Check if filter needs to be set
      With New WindowInfo_WNAIE356(WindObject_WNAIE356)
         If .CFNotSet_ICAP355 Then
            .CF_ICAP355 = CustomCondition("ICAP355", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            .CFNotSet_ICAP355 = False
         End If
         If Not .CF_ICAP355 Then
            Value = False
            AddHistoryLogEntryFilterRule(59107, Value, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.ApplyingInstructionBooleanComparisonResult, NonCS_BillOfMaterials.BomHistoryTargets.WindowRowInstruction)
            Return Value '(ExcludeRowFromResults)
         End If
      End With

      Return Value 'Default (include row in results)
   End Function

   ''' <summary>
   ''' Keeps the row unless ICAP355 is False; that exclusion is logged as rule 59108.
   ''' </summary>
   Private Function CSAssemblyInstructionFiltering_Case357(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
      'Window section
      '  If Then do the following...
      '    Check if filter set

      '    Compare values
      '        Exclude BOM row if Not True
      'TF
      Dim Value As Boolean = True
      Dim WindObject_WNAIE357 = SourceWindow
      'Check if filter needs to be set
      With New WindowInfo_WNAIE357(WindObject_WNAIE357)
         If .CFNotSet_ICAP355 Then
            .CF_ICAP355 = CustomCondition("ICAP355", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            .CFNotSet_ICAP355 = False
         End If
         If Not .CF_ICAP355 Then
            Value = False
            AddHistoryLogEntryFilterRule(59108, Value, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.ApplyingInstructionBooleanComparisonResult, NonCS_BillOfMaterials.BomHistoryTargets.WindowRowInstruction)
            Return Value '(ExcludeRowFromResults)
         End If
      End With

      Return Value 'Default (include row in results)
   End Function

   ''' <summary>
   ''' Keeps the row unless ICAP355 is False; that exclusion is logged as rule 59109.
   ''' </summary>
   Private Function CSAssemblyInstructionFiltering_Case358(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
      'Window section
      '  If Then do the following...
      '    Check if filter set

      '    Compare values
      '        Exclude BOM row if Not True
      'TF
      Dim Value As Boolean = True
      Dim WindObject_WNAIE358 = SourceWindow
      'Check if filter needs to be set
      With New WindowInfo_WNAIE358(WindObject_WNAIE358)
         If .CFNotSet_ICAP355 Then
            .CF_ICAP355 = CustomCondition("ICAP355", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            .CFNotSet_ICAP355 = False
         End If
         If Not .CF_ICAP355 Then
            Value = False
            AddHistoryLogEntryFilterRule(59109, Value, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.ApplyingInstructionBooleanComparisonResult, NonCS_BillOfMaterials.BomHistoryTargets.WindowRowInstruction)
            Return Value '(ExcludeRowFromResults)
         End If
      End With

      Return Value 'Default (include row in results)
   End Function

   ''' <summary>
   ''' Keeps the row unless ICAP355 is False; that exclusion is logged as rule 59110.
   ''' </summary>
   Private Function CSAssemblyInstructionFiltering_Case359(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
      'Window section
      '  If Then do the following...
      '    Check if filter set

      '    Compare values
      '        Exclude BOM row if Not True
      'TF
      Dim Value As Boolean = True
      Dim WindObject_WNAIE359 = SourceWindow
      'Check if filter needs to be set
      With New WindowInfo_WNAIE359(WindObject_WNAIE359)
         If .CFNotSet_ICAP355 Then
            .CF_ICAP355 = CustomCondition("ICAP355", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            .CFNotSet_ICAP355 = False
         End If
         If Not .CF_ICAP355 Then
            Value = False
            AddHistoryLogEntryFilterRule(59110, Value, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.ApplyingInstructionBooleanComparisonResult, NonCS_BillOfMaterials.BomHistoryTargets.WindowRowInstruction)
            Return Value '(ExcludeRowFromResults)
         End If
      End With

      Return Value 'Default (include row in results)
   End Function

   ''' <summary>
   ''' Keeps the row unless ICAP355 is False; that exclusion is logged as rule 59111.
   ''' </summary>
   Private Function CSAssemblyInstructionFiltering_Case360(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
      'Window section
      '  If Then do the following... thru .....
      '      Check if filter set

      '      Compare values
      '          Exclude BOM row if Not True ... 
      'TF
      Dim Value As Boolean = True
      Dim WindObject_WNAIE360 = SourceWindow
      'Check if filter needs to be set
      With New WindowInfo_WNAIE360(WindObject_WNAIE360)
         If .CFNotSet_ICAP355 Then
            .CF_ICAP355 = CustomCondition("ICAP355", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            .CFNotSet_ICAP355 = False
         End If
         If Not .CF_ICAP355 Then
            Value = False
            AddHistoryLogEntryFilterRule(59111, Value, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.ApplyingInstructionBooleanComparisonResult, NonCS_BillOfMaterials.BomHistoryTargets.WindowRowInstruction)
            Return Value '(ExcludeRowFromResults)
         End If
      End With

      Return Value 'Default (include row in results)
   End Function

   ''' <summary>
   ''' Keeps the row unless ICAP355 is False; that exclusion is logged as rule 59112.
   ''' </summary>
   Private Function CSAssemblyInstructionFiltering_Case361(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
      'Window section
      '  If Then do the following...
      '    Check if filter set

      '    Compare values
      '        Exclude BOM row if Not True
      'TF
      Dim Value As Boolean = True
      Dim WindObject_WNAIE361 = SourceWindow
      'Check if filter needs to be set
      With New WindowInfo_WNAIE361(WindObject_WNAIE361)
         If .CFNotSet_ICAP355 Then
            .CF_ICAP355 = CustomCondition("ICAP355", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            .CFNotSet_ICAP355 = False
         End If
         If Not .CF_ICAP355 Then
            Value = False
            AddHistoryLogEntryFilterRule(59112, Value, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.ApplyingInstructionBooleanComparisonResult, NonCS_BillOfMaterials.BomHistoryTargets.WindowRowInstruction)
            Return Value '(ExcludeRowFromResults)
         End If
      End With

      Return Value 'Default (include row in results)
   End Function

   ''' <summary>
   ''' Always returns False, so this row is excluded for every window; the ICAP48 check below only
   ''' decides which history entries are written.
   ''' </summary>
   Private Function CSAssemblyInstructionFiltering_Case383(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
      'Window section
      '  If Then do the following... thru .....
      '      Exclude BOM row No matter what!!! ... 
      '      Check if filter set

      '      Compare values
      '          Exclude BOM row if Not True ... 
      'TF
      Dim Value As Boolean = True
      Dim WindObject_WNAIE383 = SourceWindow
      With New WindowInfo_WNAIE383(WindObject_WNAIE383)
         ' This branch runs on every call: Value becomes False and rule 58785 is logged, but there
         ' is no Return, so the ICAP48 check still follows.
         If True Then
            Value = False
            AddHistoryLogEntryFilterRule(58785, Value, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.ApplyingInstructionBooleanComparisonResult, NonCS_BillOfMaterials.BomHistoryTargets.WindowRowInstruction)
         End If
         'Check if filter needs to be set
         If .CFNotSet_ICAP48 Then
            ' ICAP48 is still evaluated and stored here, even though its result can no longer
            ' bring the row back.
            .CF_ICAP48 = CustomCondition("ICAP48", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            .CFNotSet_ICAP48 = False
         End If
         ' When ICAP48 is False, a second entry (59113) is written after 58785, so one excluded
         ' row can leave two log entries.
         If Not .CF_ICAP48 Then
            Value = False
            AddHistoryLogEntryFilterRule(59113, Value, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.ApplyingInstructionBooleanComparisonResult, NonCS_BillOfMaterials.BomHistoryTargets.WindowRowInstruction)
            Return Value '(ExcludeRowFromResults)
         End If
      End With

      ' Value was already set to False by the unconditional branch, so this line also excludes the
      ' row.
      Return Value 'Default (include row in results)
   End Function

   ''' <summary>
   ''' This rule follows the same pattern but is keyed on ICAP383 instead of ICAP355. It excludes
   ''' the row and logs rule 58786 when ICAP383 is False.
   ''' </summary>
   Private Function CSAssemblyInstructionFiltering_Case390(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
      'Window section
      '  If Then do the following...
      '    Check if filter set

      '    Compare values
      '        Exclude BOM row if Not True
      'TF
      Dim Value As Boolean = True
      Dim WindObject_WNAIE390 = SourceWindow
      'Check if filter needs to be set
      With New WindowInfo_WNAIE390(WindObject_WNAIE390)
         ' ICAP383 has its own not-set flag and stored value, separate from those for ICAP355 and
         ' ICAP48, so evaluating one never marks another as set.
         If .CFNotSet_ICAP383 Then
            .CF_ICAP383 = CustomCondition("ICAP383", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            .CFNotSet_ICAP383 = False
         End If
         If Not .CF_ICAP383 Then
            Value = False
            AddHistoryLogEntryFilterRule(58786, Value, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.ApplyingInstructionBooleanComparisonResult, NonCS_BillOfMaterials.BomHistoryTargets.WindowRowInstruction)
            Return Value '(ExcludeRowFromResults)
         End If
      End With

      Return Value 'Default (include row in results)
   End Function

   ''' <summary>
   ''' Keeps the row unless ICAP383 is False; that exclusion is logged as rule 59114.
   ''' </summary>
   Private Function CSAssemblyInstructionFiltering_Case391(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
      'Window section
      '  If Then do the following...
      '    Check if filter set

      '    Compare values
      '        Exclude BOM row if Not True
      'TF
      Dim Value As Boolean = True
      Dim WindObject_WNAIE391 = SourceWindow
      'Check if filter needs to be set
      With New WindowInfo_WNAIE391(WindObject_WNAIE391)
         If .CFNotSet_ICAP383 Then
            .CF_ICAP383 = CustomCondition("ICAP383", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            .CFNotSet_ICAP383 = False
         End If
         If Not .CF_ICAP383 Then
            Value = False
            AddHistoryLogEntryFilterRule(59114, Value, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.ApplyingInstructionBooleanComparisonResult, NonCS_BillOfMaterials.BomHistoryTargets.WindowRowInstruction)
            Return Value '(ExcludeRowFromResults)
         End If
      End With

      Return Value 'Default (include row in results)
   End Function

   ''' <summary>
   ''' Keeps the row unless ICAP383 is False; that exclusion is logged as rule 58788.
   ''' </summary>
   Private Function CSAssemblyInstructionFiltering_Case392(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
      'Window section
      '  If Then do the following...
      '    Check if filter set

      '    Compare values
      '        Exclude BOM row if Not True
      'TF
      Dim Value As Boolean = True
      Dim WindObject_WNAIE392 = SourceWindow
      'Check if filter needs to be set
      With New WindowInfo_WNAIE392(WindObject_WNAIE392)
         If .CFNotSet_ICAP383 Then
            .CF_ICAP383 = CustomCondition("ICAP383", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            .CFNotSet_ICAP383 = False
         End If
         If Not .CF_ICAP383 Then
            Value = False
            AddHistoryLogEntryFilterRule(58788, Value, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.ApplyingInstructionBooleanComparisonResult, NonCS_BillOfMaterials.BomHistoryTargets.WindowRowInstruction)
            Return Value '(ExcludeRowFromResults)
         End If
      End With

      Return Value 'Default (include row in results)
   End Function

   ''' <summary>
   ''' Keeps the row unless ICAP383 is False; that exclusion is logged as rule 58789.
   ''' </summary>
   Private Function CSAssemblyInstructionFiltering_Case393(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
      'Window section
      '  If Then do the following...
      '    Check if filter set

      '    Compare values
      '        Exclude BOM row if Not True
      'TF
      Dim Value As Boolean = True
      Dim WindObject_WNAIE393 = SourceWindow
      'Check if filter needs to be set
      With New WindowInfo_WNAIE393(WindObject_WNAIE393)
         If .CFNotSet_ICAP383 Then
            .CF_ICAP383 = CustomCondition("ICAP383", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            .CFNotSet_ICAP383 = False
         End If
         If Not .CF_ICAP383 Then
            Value = False
            AddHistoryLogEntryFilterRule(58789, Value, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.ApplyingInstructionBooleanComparisonResult, NonCS_BillOfMaterials.BomHistoryTargets.WindowRowInstruction)
            Return Value '(ExcludeRowFromResults)
         End If
      End With

      Return Value 'Default (include row in results)
   End Function

   ''' <summary>
   ''' Keeps the row unless ICAP383 is False; that exclusion is logged as rule 58790.
   ''' </summary>
   Private Function CSAssemblyInstructionFiltering_Case394(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
      'Window section
      '  If Then do the following... thru .....
      '      Check if filter set

      '      Compare values
      '          Exclude BOM row if Not True ... 
      'TF
      Dim Value As Boolean = True
      Dim WindObject_WNAIE394 = SourceWindow
      'Check if filter needs to be set
      With New WindowInfo_WNAIE394(WindObject_WNAIE394)
         If .CFNotSet_ICAP383 Then
            .CF_ICAP383 = CustomCondition("ICAP383", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            .CFNotSet_ICAP383 = False
         End If
         If Not .CF_ICAP383 Then
            Value = False
            AddHistoryLogEntryFilterRule(58790, Value, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.ApplyingInstructionBooleanComparisonResult, NonCS_BillOfMaterials.BomHistoryTargets.WindowRowInstruction)
            Return Value '(ExcludeRowFromResults)
         End If
      End With

      Return Value 'Default (include row in results)
   End Function

   ''' <summary>
   ''' Keeps the row unless ICAP383 is False; that exclusion is logged as rule 58791.
   ''' </summary>
   Private Function CSAssemblyInstructionFiltering_Case395(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
      'Window section
      '  If Then do the following...
      '    Check if filter set

      '    Compare values
      '        Exclude BOM row if Not True
      'TF
      Dim Value As Boolean = True
      Dim WindObject_WNAIE395 = SourceWindow
      'Check if filter needs to be set
      With New WindowInfo_WNAIE395(WindObject_WNAIE395)
         If .CFNotSet_ICAP383 Then
            .CF_ICAP383 = CustomCondition("ICAP383", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            .CFNotSet_ICAP383 = False
         End If
         If Not .CF_ICAP383 Then
            Value = False
            AddHistoryLogEntryFilterRule(58791, Value, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.ApplyingInstructionBooleanComparisonResult, NonCS_BillOfMaterials.BomHistoryTargets.WindowRowInstruction)
            Return Value '(ExcludeRowFromResults)
         End If
      End With

      Return Value 'Default (include row in results)
   End Function

   ''' <summary>
   ''' Keeps the row unless ICAP383 is False; that exclusion is logged as rule 58792.
   ''' </summary>
   Private Function CSAssemblyInstructionFiltering_Case396(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
      'Window section
      '  If Then do the following...
      '    Check if filter set

      '    Compare values
      '        Exclude BOM row if Not True
      'TF
      Dim Value As Boolean = True
      Dim WindObject_WNAIE396 = SourceWindow
      'Check if filter needs to be set
      With New WindowInfo_WNAIE396(WindObject_WNAIE396)
         If .CFNotSet_ICAP383 Then
            .CF_ICAP383 = CustomCondition("ICAP383", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            .CFNotSet_ICAP383 = False
         End If
         If Not .CF_ICAP383 Then
            Value = False
            AddHistoryLogEntryFilterRule(58792, Value, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.ApplyingInstructionBooleanComparisonResult, NonCS_BillOfMaterials.BomHistoryTargets.WindowRowInstruction)
            Return Value '(ExcludeRowFromResults)
         End If
      End With

      Return Value 'Default (include row in results)
   End Function

End Class
