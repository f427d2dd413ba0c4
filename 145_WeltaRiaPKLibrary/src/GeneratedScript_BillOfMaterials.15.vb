' Decides, per window case, whether one assembly stays in the bill of materials by checking three
' answers read from that window: the door glass family, the glass quantity and the unit type. Each
' function wraps the source window in its own WindowInfo_WNAE type and runs the same three
' independent checks. A failed check clears the result and writes a filter-rule entry to the
' history log through the inherited AddHistoryLogEntryFilterRule, using a rule number unique to
' that check and case. The functions share no state but that log, so they can be called in any
' order.
Option Strict Off
Option Explicit On

Imports System

Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials

#Region "CSAssemblyFiltering_Case265"
  ''' <summary>
  ''' Returns True only when the WNAE265 answers name a glazed family, a quantity outside "1" to
  ''' "5", and an accepted unit type. Example: a family outside the no-glass list, quantity "3" and
  ''' unit "Complete Unit" trip only the quantity check, so rule 80777 is logged once and the
  ''' function returns False.
  ''' </summary>
  Private Function CSAssemblyFiltering_Case265(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
    ' Starts as True, so the assembly is kept unless a check clears it; no step sets it back to
    ' True.
    Dim Pass As Boolean = True

    ' Each case builds its own wrapper type, so the same property names here read the WNAE265
    ' question set.
    Dim InfoClass As New WindowInfo_WNAE265(SourceWindow)
    ' Treats the "Unanswered" placeholder like the three no-glass families, so a window with no
    ' family choice drops the assembly.
    If (InfoClass.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse InfoClass.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse InfoClass.QV2_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" OrElse InfoClass.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
      Pass = False
      ' Pass is always False when this runs, so every entry written here records a rejection under
      ' rule 80766 for this AssemblyID. The three -1 arguments are identical in every check of the
      ' document.
      Me.AddHistoryLogEntryFilterRule(80766, Pass, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
    End If

    ' Quantities are matched as text, so only the exact strings "1" through "5" trip this. "6",
    ' "10" or a padded " 1" get past it.
    If (InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "2" OrElse InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "3" OrElse InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "4" OrElse InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "5") Then
      Pass = False
      Me.AddHistoryLogEntryFilterRule(80777, Pass, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
    End If

    ' This check is an allow-list, unlike the two block-lists above, so any unit type not named
    ' here clears Pass. That includes a blank or Nothing answer.
    If (InfoClass.QV5_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso InfoClass.QV5_UnitType_UnitTypeAnswer <> "Slab Only" AndAlso InfoClass.QV5_UnitType_UnitTypeAnswer <> "Glass Only") Then
      Pass = False
      Me.AddHistoryLogEntryFilterRule(81227, Pass, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
    End If

    ' No check returns early, so a window that fails two checks leaves two history entries behind
    ' one False result.
    Return Pass
  End Function
#End Region 'CSAssemblyFiltering_Case265

#Region "CSAssemblyFiltering_Case266"
  ''' <summary>
  ''' Same checks as case 265, but against WNAE266 answers and with a quantity block-list that
  ''' reaches "6". A quantity of "6", which case 265 lets through, fails here.
  ''' </summary>
  Private Function CSAssemblyFiltering_Case266(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
    Dim Pass As Boolean = True

    Dim InfoClass As New WindowInfo_WNAE266(SourceWindow)
    If (InfoClass.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse InfoClass.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse InfoClass.QV2_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" OrElse InfoClass.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
      Pass = False
      ' A no-glass or unanswered family is logged as rule 80767 in this case.
      Me.AddHistoryLogEntryFilterRule(80767, Pass, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
    End If

    ' "7" is the smallest single-digit quantity that survives in case 266.
    If (InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "2" OrElse InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "3" OrElse InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "4" OrElse InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "5" OrElse InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "6") Then
      Pass = False
      Me.AddHistoryLogEntryFilterRule(80781, Pass, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
    End If

    If (InfoClass.QV5_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso InfoClass.QV5_UnitType_UnitTypeAnswer <> "Slab Only" AndAlso InfoClass.QV5_UnitType_UnitTypeAnswer <> "Glass Only") Then
      Pass = False
      ' An unaccepted unit type in case 266 is logged under rule 81228.
      Me.AddHistoryLogEntryFilterRule(81228, Pass, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
    End If

    Return Pass
  End Function
#End Region 'CSAssemblyFiltering_Case266

#Region "CSAssemblyFiltering_Case267"
  ''' <summary>
  ''' Blocks quantities "1" through "7" for WNAE267. Example: family "Bore No Glass", quantity "8"
  ''' and unit "Slab Only" fail only the first check, log 80768 and return False.
  ''' </summary>
  Private Function CSAssemblyFiltering_Case267(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
    Dim Pass As Boolean = True

    Dim InfoClass As New WindowInfo_WNAE267(SourceWindow)
    If (InfoClass.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse InfoClass.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse InfoClass.QV2_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" OrElse InfoClass.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
      Pass = False
      Me.AddHistoryLogEntryFilterRule(80768, Pass, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
    End If

    ' Every check still runs after a failure above, so a quantity of "7" adds a second entry under
    ' rule 80785.
    If (InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "2" OrElse InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "3" OrElse InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "4" OrElse InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "5" OrElse InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "6" OrElse InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "7") Then
      Pass = False
      Me.AddHistoryLogEntryFilterRule(80785, Pass, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
    End If

    ' "Glass Only" passes this check even though the family check above may already have rejected
    ' the window. The two are evaluated separately.
    If (InfoClass.QV5_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso InfoClass.QV5_UnitType_UnitTypeAnswer <> "Slab Only" AndAlso InfoClass.QV5_UnitType_UnitTypeAnswer <> "Glass Only") Then
      Pass = False
      Me.AddHistoryLogEntryFilterRule(81229, Pass, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
    End If

    Return Pass
  End Function
#End Region 'CSAssemblyFiltering_Case267

#Region "CSAssemblyFiltering_Case257"
  ''' <summary>
  ''' The block-lists match case 267 exactly, including the "7" ceiling. Only the WNAE257 wrapper
  ''' and the rule numbers 80757, 80783 and 81210 differ.
  ''' </summary>
  Private Function CSAssemblyFiltering_Case257(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
    Dim Pass As Boolean = True

    ' Reads the WNAE257 answers. A result from a different case's wrapper would apply the wrong
    ' question set to this assembly.
    Dim InfoClass As New WindowInfo_WNAE257(SourceWindow)
    If (InfoClass.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse InfoClass.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse InfoClass.QV2_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" OrElse InfoClass.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
      Pass = False
      Me.AddHistoryLogEntryFilterRule(80757, Pass, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
    End If

    If (InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "2" OrElse InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "3" OrElse InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "4" OrElse InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "5" OrElse InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "6" OrElse InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "7") Then
      Pass = False
      ' A quantity of "4" here logs 80783, not the 80785 that case 267 writes for the same answer.
      Me.AddHistoryLogEntryFilterRule(80783, Pass, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
    End If

    If (InfoClass.QV5_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso InfoClass.QV5_UnitType_UnitTypeAnswer <> "Slab Only" AndAlso InfoClass.QV5_UnitType_UnitTypeAnswer <> "Glass Only") Then
      Pass = False
      Me.AddHistoryLogEntryFilterRule(81210, Pass, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
    End If

    Return Pass
  End Function
#End Region 'CSAssemblyFiltering_Case257

#Region "CSAssemblyFiltering_Case258"
  ''' <summary>
  ''' Extends the quantity block-list to "8" for WNAE258. Only "9", "0", multi-digit answers or
  ''' non-numeric text pass that check.
  ''' </summary>
  Private Function CSAssemblyFiltering_Case258(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
    Dim Pass As Boolean = True

    Dim InfoClass As New WindowInfo_WNAE258(SourceWindow)
    If (InfoClass.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse InfoClass.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse InfoClass.QV2_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" OrElse InfoClass.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
      Pass = False
      Me.AddHistoryLogEntryFilterRule(80758, Pass, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
    End If

    ' With "8" included, a quantity of "9" is the only single digit above zero that gets through.
    If (InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "2" OrElse InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "3" OrElse InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "4" OrElse InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "5" OrElse InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "6" OrElse InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "7" OrElse InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "8") Then
      Pass = False
      Me.AddHistoryLogEntryFilterRule(80787, Pass, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
    End If

    If (InfoClass.QV5_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso InfoClass.QV5_UnitType_UnitTypeAnswer <> "Slab Only" AndAlso InfoClass.QV5_UnitType_UnitTypeAnswer <> "Glass Only") Then
      Pass = False
      ' Rule 81211 records an unaccepted unit type for case 258.
      Me.AddHistoryLogEntryFilterRule(81211, Pass, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
    End If

    Return Pass
  End Function
#End Region 'CSAssemblyFiltering_Case258

#Region "CSAssemblyFiltering_Case259"
  ''' <summary>
  ''' Blocks every quantity from "1" to "9" for WNAE259. So among single digits only "0" passes,
  ''' along with "10" or higher and any non-digit text.
  ''' </summary>
  Private Function CSAssemblyFiltering_Case259(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
    Dim Pass As Boolean = True

    Dim InfoClass As New WindowInfo_WNAE259(SourceWindow)
    If (InfoClass.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse InfoClass.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse InfoClass.QV2_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" OrElse InfoClass.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
      Pass = False
      ' Rule 80759 marks a no-glass or unanswered family for case 259.
      Me.AddHistoryLogEntryFilterRule(80759, Pass, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
    End If

    If (InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "2" OrElse InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "3" OrElse InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "4" OrElse InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "5" OrElse InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "6" OrElse InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "7" OrElse InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "8" OrElse InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "9") Then
      Pass = False
      ' A quantity of "9" fails here under rule 80791, though case 258 lets it through.
      Me.AddHistoryLogEntryFilterRule(80791, Pass, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
    End If

    If (InfoClass.QV5_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso InfoClass.QV5_UnitType_UnitTypeAnswer <> "Slab Only" AndAlso InfoClass.QV5_UnitType_UnitTypeAnswer <> "Glass Only") Then
      Pass = False
      ' Rule 81203 records an unaccepted unit type for case 259.
      Me.AddHistoryLogEntryFilterRule(81203, Pass, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
    End If

    Return Pass
  End Function
#End Region 'CSAssemblyFiltering_Case259

#Region "CSAssemblyFiltering_Case264"
  ''' <summary>
  ''' Applies the case 259 limits, quantities "1" through "9", to the WNAE264 answers. It logs rules
  ''' 80760, 80792 and 81213 instead.
  ''' </summary>
  Private Function CSAssemblyFiltering_Case264(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
    Dim Pass As Boolean = True

    Dim InfoClass As New WindowInfo_WNAE264(SourceWindow)
    If (InfoClass.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse InfoClass.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse InfoClass.QV2_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" OrElse InfoClass.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
      Pass = False
      Me.AddHistoryLogEntryFilterRule(80760, Pass, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
    End If

    ' Example: quantity "12" is not one of the listed strings, so it passes even though it is
    ' larger than every blocked value.
    If (InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "2" OrElse InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "3" OrElse InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "4" OrElse InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "5" OrElse InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "6" OrElse InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "7" OrElse InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "8" OrElse InfoClass.QV3_DoorPanel_GlassQuantityAnswer = "9") Then
      Pass = False
      Me.AddHistoryLogEntryFilterRule(80792, Pass, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
    End If

    If (InfoClass.QV5_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso InfoClass.QV5_UnitType_UnitTypeAnswer <> "Slab Only" AndAlso InfoClass.QV5_UnitType_UnitTypeAnswer <> "Glass Only") Then
      Pass = False
      ' If all three checks fail here, the log holds 80760, 80792 and 81213 in that order,
      ' matching the order the checks run.
      Me.AddHistoryLogEntryFilterRule(81213, Pass, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
    End If

    ' True means no entry was written for this assembly during this call.
    Return Pass
  End Function
#End Region 'CSAssemblyFiltering_Case264

End Class
