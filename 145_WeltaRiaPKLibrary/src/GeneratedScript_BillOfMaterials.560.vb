' Resolves one instruction value for a window part by testing a fixed series of assembly and part
' combinations in order. Each matching block fetches a window dimension or another instruction of
' the current assembly through the base class helpers, stores it in rc and records a history entry
' with its own rule number. The blocks are separate If statements, not an ElseIf chain, so one
' call can match several of them; each match overwrites rc and logs again, and the last match
' decides the result.
Imports System.Text.StringBuilder
Imports System.Reflection
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.ProductTypes


Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials

#Region "Script Execute Function"

#Region "Rule 56211"

  ''' <summary>
  ''' rc is passed ByVal, so the caller's variable is not changed; the caller gets only the returned
  ''' string, which is the incoming rc when no condition matches. InstructionID does not affect
  ''' which value is chosen and is only passed through to the history entries.
  ''' </summary>
  Private Function GetWindowPartInstructionValue_Case15_R56211(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV15, ByVal winProps As WindowInfo_WNPIV15, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim sValue As String = String.Empty

    ' PartID 207 matches under any assembly, while 203 and 610 match only under assemblies 80 and
    ' 125. No later block tests these pairs, so Frame Height stays the result for them.
    If (PartID = 207 OrElse _
        (AssemblyID = 80 AndAlso PartID = 203) OrElse _
        (AssemblyID = 125 AndAlso PartID = 203) OrElse _
        (AssemblyID = 80 AndAlso PartID = 610) OrElse _
        (AssemblyID = 125 AndAlso PartID = 610)) Then
      sValue = GetWindowDimensionValue(oAttributes, "Frame Height")
      rc = sValue

      AddHistoryLogEntryVirtualFunctionRule(88121, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.GetSomeValue, BomHistoryTargets.Window, "Get Dimension Value (Window)", New String() {"Frame Height"})
    End If

    ' This block runs only for the gas product type; for other types, PartID 108 keeps whatever rc
    ' it came in with.
    If (PartID = 108 AndAlso winProps.iPType = ProductTypes.Gas) Then
      sValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "WeatherStrip Cut Length")
      rc = sValue

      AddHistoryLogEntryVirtualFunctionRule(53060, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.GetSomeValue, BomHistoryTargets.Window, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "WeatherStrip Cut Length"})
    End If

    ' This block overlaps the one at 54. For example, assembly 79 with PartID 203 matches both, so
    ' Frame Width is read twice and two history entries are written with the same value, first
    ' 52966 and then 88123.
    If ((AssemblyID = 79 AndAlso PartID = 203) OrElse _
        (AssemblyID = 124 AndAlso PartID = 203) OrElse _
        (AssemblyID = 79 AndAlso PartID = 7) OrElse _
        (AssemblyID = 124 AndAlso PartID = 7)) Then
      sValue = GetWindowDimensionValue(oAttributes, "Frame Width")
      rc = sValue

      AddHistoryLogEntryVirtualFunctionRule(52966, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.GetSomeValue, BomHistoryTargets.Window, "Get Dimension Value (Window)", New String() {"Frame Width"})
    End If

    ' These pairs also match the block at 76, which repeats the 2.75 decrease on Frame Width and
    ' logs 88126 after 52964. Each call reads from oAttributes rather than from rc, so the
    ' decrease is not applied twice.
    If ((AssemblyID = 79 AndAlso PartID = 210) OrElse _
        (AssemblyID = 124 AndAlso PartID = 210)) Then
      sValue = DecreaseWindowDimensionValue(oAttributes, "Frame Width", "2.75")
      rc = sValue

      AddHistoryLogEntryVirtualFunctionRule(52964, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.GetSomeValue, BomHistoryTargets.Window, "Decrease Dimension Value (Window)", New String() {"Frame Width", "2.75"})
    End If

    If ((AssemblyID = 79 AndAlso PartID = 203) OrElse _
        (AssemblyID = 124 AndAlso PartID = 203) OrElse _
        (AssemblyID = 79 AndAlso PartID = 7) OrElse _
        (AssemblyID = 124 AndAlso PartID = 7) OrElse _
        (AssemblyID = 79 AndAlso PartID = 610) OrElse _
        (AssemblyID = 124 AndAlso PartID = 610)) Then
      sValue = GetWindowDimensionValue(oAttributes, "Frame Width")
      rc = sValue

      AddHistoryLogEntryVirtualFunctionRule(88123, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.GetSomeValue, BomHistoryTargets.Window, "Get Dimension Value (Window)", New String() {"Frame Width"})
    End If

    ' Assemblies 80 and 125 use Frame Height for parts 210 and 611. The next block handles the
    ' same parts for assemblies 79 and 124, using Frame Width instead.
    If ((AssemblyID = 80 AndAlso PartID = 210) OrElse _
        (AssemblyID = 125 AndAlso PartID = 210) OrElse _
        (AssemblyID = 80 AndAlso PartID = 611) OrElse _
        (AssemblyID = 125 AndAlso PartID = 611)) Then
      sValue = DecreaseWindowDimensionValue(oAttributes, "Frame Height", "2.75")
      rc = sValue

      AddHistoryLogEntryVirtualFunctionRule(88125, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.GetSomeValue, BomHistoryTargets.Window, "Decrease Dimension Value (Window)", New String() {"Frame Height", "2.75"})
    End If

    If ((AssemblyID = 79 AndAlso PartID = 210) OrElse _
        (AssemblyID = 124 AndAlso PartID = 210) OrElse _
        (AssemblyID = 79 AndAlso PartID = 611) OrElse _
        (AssemblyID = 124 AndAlso PartID = 611)) Then
      sValue = DecreaseWindowDimensionValue(oAttributes, "Frame Width", "2.75")
      rc = sValue

      AddHistoryLogEntryVirtualFunctionRule(88126, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.GetSomeValue, BomHistoryTargets.Window, "Decrease Dimension Value (Window)", New String() {"Frame Width", "2.75"})
    End If

    ' PartID 280 also matches the block at 100, so it is logged first as 52979 and then again as
    ' 53010. PartID 279 matches only that later block.
    If (PartID = 280) Then
      sValue = GetWindowDimensionValue(oAttributes, "Frame Width")
      rc = sValue

      AddHistoryLogEntryVirtualFunctionRule(52979, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.GetSomeValue, BomHistoryTargets.Window, "Get Dimension Value (Window)", New String() {"Frame Width"})
    End If

    If (PartID = 198 AndAlso winProps.iPType = ProductTypes.Gas) Then
      sValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Interior Capping Cut Length")
      rc = sValue

      AddHistoryLogEntryVirtualFunctionRule(53905, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.GetSomeValue, BomHistoryTargets.Window, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Interior Capping Cut Length"})
    End If

    If (PartID = 280 OrElse PartID = 279) Then
      sValue = GetWindowDimensionValue(oAttributes, "Frame Width")
      rc = sValue

      AddHistoryLogEntryVirtualFunctionRule(53010, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.GetSomeValue, BomHistoryTargets.Window, "Get Dimension Value (Window)", New String() {"Frame Width"})
    End If

    ' This is the last block tested, and no other block matches PartID 242, so its value is never
    ' overwritten.
    If (PartID = 242) Then
      sValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Stopper Cut Length")
      rc = sValue

      AddHistoryLogEntryVirtualFunctionRule(57387, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.GetSomeValue, BomHistoryTargets.Window, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Stopper Cut Length"})
    End If

    Return rc
  End Function

#End Region

#End Region

End Class
