' Decides, per assembly filter case, whether an assembly stays in the bill of materials for a
' window by reading that window's question answers through a case-specific WindowInfo_WNAE
' wrapper. Each case function starts with True (kept) and runs every rule in order without
' stopping at the first match. Each matching rule sets the result to False and records a history
' entry tagged with its rule number, so one assembly can log several reasons. Cases 211 and 212
' pass the Complete Unit branch to a helper. The helper receives the running result and the
' wrapper already built, and its return value becomes the case's result. In case 211 the helper
' can turn the result back to True and logs that as filtered in.
Imports System.Math
Imports WeltaRia.DataAccessInterface.QKBInterface.Common.QKBConstants

Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

#Region " CS Assembly Filtering/Filter Assembly Methods "

       ''' <summary>
       ''' Returns True to keep assembly AssemblyID for this window and False to drop it. Later
       ''' rules still run after one fails, so several rules can each log against the same assembly.
       ''' The three -1 arguments are passed unchanged by every log call in this region.
       ''' </summary>
       Private Function CSAssemblyFiltering_Case208(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
           Dim ReturnCode As Boolean = True
           Dim TheWindow As WeltaRia.AWindow = SourceWindow
           ' The wrapper is built from the window once per call and is only read inside the With
           ' block; no rule writes to it.
           With New WindowInfo_WNAE208(TheWindow)
               ' Only series IDs 18 and 1 pass. For example, series 5 fails both inequalities, so
               ' the assembly is dropped under rule 68741.
               If .iSeriesID <> 18 AndAlso .iSeriesID <> 1 Then
                   ReturnCode = False
				AddHistoryLogEntryFilterRule( _
					68741, _
					ReturnCode, _
					AssemblyID, _
					-1, _
					-1, _
					-1, _
					BomHistoryActions.AssemblyFilteredOut, _
					BomHistoryTargets.Assembly)
               End If
               ' Either of the two exterior-set glazing answers drops the assembly.
               If .QV2_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo" OrElse .QV2_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" Then
                   ReturnCode = False
				AddHistoryLogEntryFilterRule( _
					73054, _
					ReturnCode, _
					AssemblyID, _
					-1, _
					-1, _
					-1, _
					BomHistoryActions.AssemblyFilteredOut, _
					BomHistoryTargets.Assembly)
               End If
               ' AndAlso binds tighter than OrElse, so this reads as (Panel Only and internal
               ' options Yes and left interior row No) or (Glass Only and the same two answers).
               ' For example, Glass Only, Yes, No drops the assembly, while Glass Only, Yes, Yes
               ' keeps it.
               If .QV4_UnitType_UnitTypeAnswer = "Panel Only" AndAlso .QV5_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso .QV7_RequiredPanels_LeftPanelInteriorRowAnswer = "No" OrElse .QV4_UnitType_UnitTypeAnswer = "Glass Only" AndAlso .QV5_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso .QV7_RequiredPanels_LeftPanelInteriorRowAnswer = "No" Then
                   ReturnCode = False
				AddHistoryLogEntryFilterRule( _
					69359, _
					ReturnCode, _
					AssemblyID, _
					-1, _
					-1, _
					-1, _
					BomHistoryActions.AssemblyFilteredOut, _
					BomHistoryTargets.Assembly)
               End If
               ' This is a blocklist of ten unit types. Any other answer, including Complete Unit,
               ' leaves the result untouched here.
               If .QV4_UnitType_UnitTypeAnswer = "Brickmould" OrElse .QV4_UnitType_UnitTypeAnswer = "Screen Only" OrElse .QV4_UnitType_UnitTypeAnswer = "Right Jamb" OrElse .QV4_UnitType_UnitTypeAnswer = "Left Jamb" OrElse .QV4_UnitType_UnitTypeAnswer = "Jambs" OrElse .QV4_UnitType_UnitTypeAnswer = "Sill" OrElse .QV4_UnitType_UnitTypeAnswer = "Frame Only" OrElse .QV4_UnitType_UnitTypeAnswer = "Head" OrElse .QV4_UnitType_UnitTypeAnswer = "Sill Extension" OrElse .QV4_UnitType_UnitTypeAnswer = "Frame Extensions" Then
                   ReturnCode = False
				AddHistoryLogEntryFilterRule( _
					70202, _
					ReturnCode, _
					AssemblyID, _
					-1, _
					-1, _
					-1, _
					BomHistoryActions.AssemblyFilteredOut, _
					BomHistoryTargets.Assembly)
               End If
           End With
           ' The result is False if at least one rule matched, otherwise still True.
           Return ReturnCode
       End Function

       ''' <summary>
       ''' Runs the same four rules as case 208 under different rule numbers, except that the panel
       ''' rule reads the right interior row answer instead of the left.
       ''' </summary>
       Private Function CSAssemblyFiltering_Case209(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
           Dim ReturnCode As Boolean = True
           Dim TheWindow As WeltaRia.AWindow = SourceWindow
           With New WindowInfo_WNAE209(TheWindow)
               If .iSeriesID <> 18 AndAlso .iSeriesID <> 1 Then
                   ReturnCode = False
				AddHistoryLogEntryFilterRule( _
					68742, _
					ReturnCode, _
					AssemblyID, _
					-1, _
					-1, _
					-1, _
					BomHistoryActions.AssemblyFilteredOut, _
					BomHistoryTargets.Assembly)
               End If
               If .QV2_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo" OrElse .QV2_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" Then
                   ReturnCode = False
				AddHistoryLogEntryFilterRule( _
					73055, _
					ReturnCode, _
					AssemblyID, _
					-1, _
					-1, _
					-1, _
					BomHistoryActions.AssemblyFilteredOut, _
					BomHistoryTargets.Assembly)
               End If
               ' Grouped as in case 208: Panel Only or Glass Only, each paired with Yes on
               ' internal options and No on the right interior row.
               If .QV4_UnitType_UnitTypeAnswer = "Panel Only" AndAlso .QV5_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso .QV7_RequiredPanels_RightPanelInteriorRowAnswer = "No" OrElse .QV4_UnitType_UnitTypeAnswer = "Glass Only" AndAlso .QV5_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso .QV7_RequiredPanels_RightPanelInteriorRowAnswer = "No" Then
                   ReturnCode = False
				AddHistoryLogEntryFilterRule( _
					69361, _
					ReturnCode, _
					AssemblyID, _
					-1, _
					-1, _
					-1, _
					BomHistoryActions.AssemblyFilteredOut, _
					BomHistoryTargets.Assembly)
               End If
               If .QV4_UnitType_UnitTypeAnswer = "Brickmould" OrElse .QV4_UnitType_UnitTypeAnswer = "Screen Only" OrElse .QV4_UnitType_UnitTypeAnswer = "Right Jamb" OrElse .QV4_UnitType_UnitTypeAnswer = "Left Jamb" OrElse .QV4_UnitType_UnitTypeAnswer = "Jambs" OrElse .QV4_UnitType_UnitTypeAnswer = "Sill" OrElse .QV4_UnitType_UnitTypeAnswer = "Frame Only" OrElse .QV4_UnitType_UnitTypeAnswer = "Head" OrElse .QV4_UnitType_UnitTypeAnswer = "Sill Extension" OrElse .QV4_UnitType_UnitTypeAnswer = "Frame Extensions" Then
                   ReturnCode = False
				AddHistoryLogEntryFilterRule( _
					70204, _
					ReturnCode, _
					AssemblyID, _
					-1, _
					-1, _
					-1, _
					BomHistoryActions.AssemblyFilteredOut, _
					BomHistoryTargets.Assembly)
               End If
           End With
           Return ReturnCode
       End Function

       ''' <summary>
       ''' Filters a screen-related assembly by screen option and unit type, then lets the helper
       ''' below settle the Complete Unit case.
       ''' </summary>
       Private Function CSAssemblyFiltering_Case211(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
           Dim ReturnCode As Boolean = True
           Dim TheWindow As WeltaRia.AWindow = SourceWindow
           ' The wrapper is kept in a named variable rather than a bare With New, so the same
           ' instance can be handed to the helper without being rebuilt from the window.
           Dim TheInfo As New WindowInfo_WNAE211(TheWindow)
           With TheInfo
               If .QV2_Screen_ScreenOptionAnswer = "No Screen" OrElse .QV2_Screen_ScreenOptionAnswer = "None" Then
                   ReturnCode = False
				AddHistoryLogEntryFilterRule( _
					68743, _
					ReturnCode, _
					AssemblyID, _
					-1, _
					-1, _
					-1, _
					BomHistoryActions.AssemblyFilteredOut, _
					BomHistoryTargets.Assembly)
               End If
               ' Only Complete Unit and Screen Only survive this allowlist. For example, Panel
               ' Only is dropped under rule 69362.
               If .QV4_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso .QV4_UnitType_UnitTypeAnswer <> "Screen Only" Then
                   ReturnCode = False
				AddHistoryLogEntryFilterRule( _
					69362, _
					ReturnCode, _
					AssemblyID, _
					-1, _
					-1, _
					-1, _
					BomHistoryActions.AssemblyFilteredOut, _
					BomHistoryTargets.Assembly)
               End If
               If .QV4_UnitType_UnitTypeAnswer = "Complete Unit" Then
                   ' The helper's return value replaces ReturnCode. By this point the unit-type
                   ' rule cannot have fired, but the screen rule may have; in that case the
                   ' helper's filter-in rule cannot match, so the result stays False.
                   ReturnCode = CSAssemblyFiltering_Case211_R83724(SourceWindow, AssemblyID, ReturnCode, TheInfo)
               End If
           End With
           Return ReturnCode
       End Function
       ''' <summary>
       ''' rc arrives as the caller's running result and is returned after these two rules. winProps
       ''' is the caller's wrapper, and SourceWindow is accepted but not read here.
       ''' </summary>
       Private Function CSAssemblyFiltering_Case211_R83724(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNAE211) As Boolean
           With winProps
               ' Any of these three assembly answers drops the assembly under rule 83721.
               If .QV5_UnitType_AssemblyAnswer = "Assembled" OrElse .QV5_UnitType_AssemblyAnswer = "FA Mobile panel Loose Handle Kit" OrElse .QV5_UnitType_AssemblyAnswer = "FA Mobile panel Loose Handle Installed" Then
                   rc = False
				AddHistoryLogEntryFilterRule( _
					83721, _
					rc, _
					AssemblyID, _
					-1, _
					-1, _
					-1, _
					BomHistoryActions.AssemblyFilteredOut, _
					BomHistoryTargets.Assembly)
               End If
               ' Sets rc back to True and logs AssemblyFilteredIn, which overrides a False from
               ' the rule above. For example, Assembled with a real screen packaged separately
               ' ends True.
               If .QV2_Screen_ScreenOptionAnswer <> "No Screen" AndAlso .QV2_Screen_ScreenOptionAnswer <> "None" AndAlso .QV6_Screen_ScreenShippedSeparatelyAnswer = "Packaged Separately" Then
                   rc = True
				AddHistoryLogEntryFilterRule( _
					84020, _
					rc, _
					AssemblyID, _
					-1, _
					-1, _
					-1, _
					BomHistoryActions.AssemblyFilteredIn, _
					BomHistoryTargets.Assembly)
               End If
           End With
           Return rc
       End Function

       ''' <summary>
       ''' Keeps the assembly only when a brickmould or nail fin answer is given and the unit type
       ''' is not on the blocklist below.
       ''' </summary>
       Private Function CSAssemblyFiltering_Case213(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
           Dim ReturnCode As Boolean = True
           Dim TheWindow As WeltaRia.AWindow = SourceWindow
           With New WindowInfo_WNAE213(TheWindow)
               ' Unanswered and None are treated alike: having no brickmould or nail fin drops the
               ' assembly.
               If .QV2_Frame_BrickmouldorNailFinAnswer = "Unanswered" OrElse .QV2_Frame_BrickmouldorNailFinAnswer = "None" Then
                   ReturnCode = False
				AddHistoryLogEntryFilterRule( _
					72297, _
					ReturnCode, _
					AssemblyID, _
					-1, _
					-1, _
					-1, _
					BomHistoryActions.AssemblyFilteredOut, _
					BomHistoryTargets.Assembly)
               End If
               ' Grouped as (Unanswered and trim neither 3 sides nor 4 Sides) or (None and the
               ' same trim test). A match needs an answer that already fired rule 72297, so it
               ' adds a second history entry without changing the result.
               If .QV2_Frame_BrickmouldorNailFinAnswer = "Unanswered" AndAlso .QV3_Frame_InteriorPVCJTrim34Answer <> "3 sides" AndAlso .QV3_Frame_InteriorPVCJTrim34Answer <> "4 Sides" OrElse .QV2_Frame_BrickmouldorNailFinAnswer = "None" AndAlso .QV3_Frame_InteriorPVCJTrim34Answer <> "3 sides" AndAlso .QV3_Frame_InteriorPVCJTrim34Answer <> "4 Sides" Then
                   ReturnCode = False
				AddHistoryLogEntryFilterRule( _
					69305, _
					ReturnCode, _
					AssemblyID, _
					-1, _
					-1, _
					-1, _
					BomHistoryActions.AssemblyFilteredOut, _
					BomHistoryTargets.Assembly)
               End If
               ' A ten-entry unit-type blocklist, read in this case from the QV5 answer rather
               ' than QV4.
               If .QV5_UnitType_UnitTypeAnswer = "Glass Only" OrElse .QV5_UnitType_UnitTypeAnswer = "Screen Only" OrElse .QV5_UnitType_UnitTypeAnswer = "Head" OrElse .QV5_UnitType_UnitTypeAnswer = "Sill" OrElse .QV5_UnitType_UnitTypeAnswer = "Sill Extension" OrElse .QV5_UnitType_UnitTypeAnswer = "Right Jamb" OrElse .QV5_UnitType_UnitTypeAnswer = "Left Jamb" OrElse .QV5_UnitType_UnitTypeAnswer = "Jambs" OrElse .QV5_UnitType_UnitTypeAnswer = "Panel Only" OrElse .QV5_UnitType_UnitTypeAnswer = "Frame Extensions" Then
                   ReturnCode = False
				AddHistoryLogEntryFilterRule( _
					69306, _
					ReturnCode, _
					AssemblyID, _
					-1, _
					-1, _
					-1, _
					BomHistoryActions.AssemblyFilteredOut, _
					BomHistoryTargets.Assembly)
               End If
           End With
           Return ReturnCode
       End Function

       ''' <summary>
       ''' Two independent rules: one on the assembly answer, one on internal options combined with
       ''' unit type.
       ''' </summary>
       Private Function CSAssemblyFiltering_Case199(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
           Dim ReturnCode As Boolean = True
           Dim TheWindow As WeltaRia.AWindow = SourceWindow
           With New WindowInfo_WNAE199(TheWindow)
               ' Only the exact answer Assembled drops the assembly; every other assembly answer
               ' passes this rule.
               If .QV2_UnitType_AssemblyAnswer = "Assembled" Then
                   ReturnCode = False
				AddHistoryLogEntryFilterRule( _
					68646, _
					ReturnCode, _
					AssemblyID, _
					-1, _
					-1, _
					-1, _
					BomHistoryActions.AssemblyFilteredOut, _
					BomHistoryTargets.Assembly)
               End If
               ' Both conditions must hold. For example, Glass Only with internal options No keeps
               ' the assembly.
               If .QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso .QV4_UnitType_UnitTypeAnswer = "Glass Only" Then
                   ReturnCode = False
				AddHistoryLogEntryFilterRule( _
					72512, _
					ReturnCode, _
					AssemblyID, _
					-1, _
					-1, _
					-1, _
					BomHistoryActions.AssemblyFilteredOut, _
					BomHistoryTargets.Assembly)
               End If
           End With
           Return ReturnCode
       End Function

       ''' <summary>
       ''' Keeps the assembly only for assembly answers outside the list below and unit types inside
       ''' the six-entry allowlist.
       ''' </summary>
       Private Function CSAssemblyFiltering_Case210(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
           Dim ReturnCode As Boolean = True
           Dim TheWindow As WeltaRia.AWindow = SourceWindow
           With New WindowInfo_WNAE210(TheWindow)
               ' Any of these five assembly answers drops the assembly.
               If .QV2_UnitType_AssemblyAnswer = "Knocked Down (Frame Assembled)" OrElse .QV2_UnitType_AssemblyAnswer = "Knocked Down (Frame Assembled, Handle Installed)" OrElse .QV2_UnitType_AssemblyAnswer = "Assembled" OrElse .QV2_UnitType_AssemblyAnswer = "FA Mobile panel Loose Handle Kit" OrElse .QV2_UnitType_AssemblyAnswer = "FA Mobile panel Loose Handle Installed" Then
                   ReturnCode = False
				AddHistoryLogEntryFilterRule( _
					68647, _
					ReturnCode, _
					AssemblyID, _
					-1, _
					-1, _
					-1, _
					BomHistoryActions.AssemblyFilteredOut, _
					BomHistoryTargets.Assembly)
               End If
               ' This is an allowlist of six unit types. Anything else, such as Screen Only or
               ' Panel Only, drops the assembly under rule 69364.
               If .QV3_UnitType_UnitTypeAnswer <> "Frame Only" AndAlso .QV3_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso .QV3_UnitType_UnitTypeAnswer <> "Right Jamb" AndAlso .QV3_UnitType_UnitTypeAnswer <> "Left Jamb" AndAlso .QV3_UnitType_UnitTypeAnswer <> "Jambs" AndAlso .QV3_UnitType_UnitTypeAnswer <> "Frame Extensions" Then
                   ReturnCode = False
				AddHistoryLogEntryFilterRule( _
					69364, _
					ReturnCode, _
					AssemblyID, _
					-1, _
					-1, _
					-1, _
					BomHistoryActions.AssemblyFilteredOut, _
					BomHistoryTargets.Assembly)
               End If
           End With
           Return ReturnCode
       End Function

       ''' <summary>
       ''' Follows the same shape as case 211, but requires one of the two-screen options instead of
       ''' simply any screen.
       ''' </summary>
       Private Function CSAssemblyFiltering_Case212(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
           Dim ReturnCode As Boolean = True
           Dim TheWindow As WeltaRia.AWindow = SourceWindow
           ' Named for the same reason as in case 211: the Complete Unit helper reuses this
           ' instance.
           Dim TheInfo As New WindowInfo_WNAE212(TheWindow)
           With TheInfo
               ' Only Two Sliding Screens and Two Screens pass. For example, No Screen drops the
               ' assembly under rule 68737.
               If .QV2_Screen_ScreenOptionAnswer <> "Two Sliding Screens" AndAlso .QV2_Screen_ScreenOptionAnswer <> "Two Screens" Then
                   ReturnCode = False
				AddHistoryLogEntryFilterRule( _
					68737, _
					ReturnCode, _
					AssemblyID, _
					-1, _
					-1, _
					-1, _
					BomHistoryActions.AssemblyFilteredOut, _
					BomHistoryTargets.Assembly)
               End If
               ' Screen Only and Complete Unit are the only unit types kept.
               If .QV4_UnitType_UnitTypeAnswer <> "Screen Only" AndAlso .QV4_UnitType_UnitTypeAnswer <> "Complete Unit" Then
                   ReturnCode = False
				AddHistoryLogEntryFilterRule( _
					69363, _
					ReturnCode, _
					AssemblyID, _
					-1, _
					-1, _
					-1, _
					BomHistoryActions.AssemblyFilteredOut, _
					BomHistoryTargets.Assembly)
               End If
               If .QV4_UnitType_UnitTypeAnswer = "Complete Unit" Then
                   ' As in case 211, the helper's value becomes the result, but here it can only
                   ' keep or lower it.
                   ReturnCode = CSAssemblyFiltering_Case212_R83725(SourceWindow, AssemblyID, ReturnCode, TheInfo)
               End If
           End With
           Return ReturnCode
       End Function
       ''' <summary>
       ''' Unlike the case 211 helper, both rules here set rc to False, so a False passed in is
       ''' never turned back to True.
       ''' </summary>
       Private Function CSAssemblyFiltering_Case212_R83725(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNAE212) As Boolean
           With winProps
               If .QV5_UnitType_AssemblyAnswer = "Assembled" OrElse .QV5_UnitType_AssemblyAnswer = "FA Mobile panel Loose Handle Kit" OrElse .QV5_UnitType_AssemblyAnswer = "FA Mobile panel Loose Handle Installed" Then
                   rc = False
				AddHistoryLogEntryFilterRule( _
					83722, _
					rc, _
					AssemblyID, _
					-1, _
					-1, _
					-1, _
					BomHistoryActions.AssemblyFilteredOut, _
					BomHistoryTargets.Assembly)
               End If
               ' Grouped as (Two Sliding Screens and packaged separately) or (Two Screens and
               ' packaged separately). It matches exactly when the screen option passed the
               ' caller's screen rule and the screen ships packaged separately.
               If .QV2_Screen_ScreenOptionAnswer = "Two Sliding Screens" AndAlso .QV6_Screen_ScreenShippedSeparatelyAnswer = "Packaged Separately" OrElse .QV2_Screen_ScreenOptionAnswer = "Two Screens" AndAlso .QV6_Screen_ScreenShippedSeparatelyAnswer = "Packaged Separately" Then
                   rc = False
				AddHistoryLogEntryFilterRule( _
					84021, _
					rc, _
					AssemblyID, _
					-1, _
					-1, _
					-1, _
					BomHistoryActions.AssemblyFilteredOut, _
					BomHistoryTargets.Assembly)
               End If
           End With
           ' Returns rc, which ends True only if the caller passed True and neither rule above
           ' matched.
           Return rc
       End Function

#End Region

End Class
