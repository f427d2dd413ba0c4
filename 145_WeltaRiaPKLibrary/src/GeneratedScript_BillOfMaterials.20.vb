' Decides, case by case, whether a bill-of-materials assembly stays in the list. Each case reads
' answers from a window wrapper built around the source window and returns True to keep the
' assembly or False to drop it. Each case function starts from True and applies its rules in
' order. A matching rule sets the result to False and records its rule number through
' AddHistoryLogEntryFilterRule. Later rules still run, so one call can log several entries. Cases
' 200, 214 and 215 pass the partial result and the same wrapper to a follow-up rule function,
' which can only turn it to False, and no rule sets it back to True.
Imports System
Imports WeltaRia.PKLibrary.BillOfMaterials
Imports ZALDETIA.Interface
Imports ZALDETIA.DataServices
Imports ZALDETIA.ProductLibrary
Imports WeltaRia
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "CS Assembly Filtering Definitions"


    ''' <summary>
    ''' Case 204 drops panel-only or glass-only units that show internal options and answer "No" for
    ''' the center-right exterior panel row, and drops the ten listed component unit types.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case204(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean

        ' Starts as keep; the rules below can only clear it.
        Dim rc As Boolean = True

        ' The wrapper exists only inside the With block, because nothing else here needs it;
        ' Case200 names its wrapper so it can pass it on.
        With New WindowInfo_WNAE204(SourceWindow)


            ' The two branches differ only in unit type. The row answer must be exactly "No", so
            ' any other value, including an unanswered one, keeps the assembly under this rule.
            If (.QV2_UnitType_UnitTypeAnswer = "Panel Only" AndAlso .QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso .QV5_RequiredPanels_CenterRightPanelExteriorRowAnswer = "No") OrElse (.QV2_UnitType_UnitTypeAnswer = "Glass Only" AndAlso .QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso .QV5_RequiredPanels_CenterRightPanelExteriorRowAnswer = "No") Then

                rc = False

                ' rc.ToString is always "False" here because rc was set just above. The three -1
                ' arguments are the same fixed values at every call site in this file.
                AddHistoryLogEntryFilterRule(69356, rc.ToString, AssemblyID, -1, -1, -1, BomHistoryActions.Filter, BomHistoryTargets.Entry)

            End If


            ' Each of these ten unit types drops the assembly. "Complete Unit", "Panel Only" and
            ' "Glass Only" are not among them.
            If .QV2_UnitType_UnitTypeAnswer = "Brickmould" OrElse .QV2_UnitType_UnitTypeAnswer = "Screen Only" OrElse .QV2_UnitType_UnitTypeAnswer = "Right Jamb" OrElse .QV2_UnitType_UnitTypeAnswer = "Left Jamb" OrElse .QV2_UnitType_UnitTypeAnswer = "Jambs" OrElse .QV2_UnitType_UnitTypeAnswer = "Sill" OrElse .QV2_UnitType_UnitTypeAnswer = "Frame Only" OrElse .QV2_UnitType_UnitTypeAnswer = "Head" OrElse .QV2_UnitType_UnitTypeAnswer = "Sill Extension" OrElse .QV2_UnitType_UnitTypeAnswer = "Frame Extensions" Then

                rc = False

                AddHistoryLogEntryFilterRule(70199, rc.ToString, AssemblyID, -1, -1, -1, BomHistoryActions.Filter, BomHistoryTargets.Entry)

            End If

        End With

        Return rc

    End Function

    ''' <summary>
    ''' Case 200 applies the same two kinds of rules as Case204 but keys on the left exterior panel
    ''' row. It then sends complete units through a product-specific follow-up rule.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case200(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean

        Dim rc As Boolean = True

        ' Held in a named variable so the follow-up rule receives the same wrapper instead of
        ' building a new one.
        Dim WinProps As New WindowInfo_WNAE200(SourceWindow)

        With WinProps


            ' Unlike Case204, this tests <> "Yes". Any other answer, including an unanswered one,
            ' drops panel-only and glass-only units.
            If (.QV2_UnitType_UnitTypeAnswer = "Panel Only" AndAlso .QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso .QV5_RequiredPanels_LeftPanelExteriorRowAnswer <> "Yes") OrElse (.QV2_UnitType_UnitTypeAnswer = "Glass Only" AndAlso .QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso .QV5_RequiredPanels_LeftPanelExteriorRowAnswer <> "Yes") Then

                rc = False

                AddHistoryLogEntryFilterRule(69358, rc.ToString, AssemblyID, -1, -1, -1, BomHistoryActions.Filter, BomHistoryTargets.Entry)

            End If


            If .QV2_UnitType_UnitTypeAnswer = "Brickmould" OrElse .QV2_UnitType_UnitTypeAnswer = "Screen Only" OrElse .QV2_UnitType_UnitTypeAnswer = "Right Jamb" OrElse .QV2_UnitType_UnitTypeAnswer = "Left Jamb" OrElse .QV2_UnitType_UnitTypeAnswer = "Jambs" OrElse .QV2_UnitType_UnitTypeAnswer = "Sill" OrElse .QV2_UnitType_UnitTypeAnswer = "Frame Only" OrElse .QV2_UnitType_UnitTypeAnswer = "Head" OrElse .QV2_UnitType_UnitTypeAnswer = "Sill Extension" OrElse .QV2_UnitType_UnitTypeAnswer = "Frame Extensions" Then

                rc = False

                AddHistoryLogEntryFilterRule(70201, rc.ToString, AssemblyID, -1, -1, -1, BomHistoryActions.Filter, BomHistoryTargets.Entry)

            End If


            ' Only complete units reach the follow-up. Neither earlier rule can match "Complete
            ' Unit", so rc is still True when it is passed.
            If .QV2_UnitType_UnitTypeAnswer = "Complete Unit" Then

                rc = CSAssemblyFiltering_Case200_R83726(SourceWindow, AssemblyID, rc, _
                                                                WinProps:=WinProps)

            End If

        End With

        Return rc

    End Function

    ''' <summary>
    ''' Returns the incoming rc unchanged unless the product type and the answers match one of the
    ''' combinations below. A match returns False and logs rule 83720.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case200_R83726(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal rc As Boolean, ByVal WinProps As WindowInfo_WNAE200) As Boolean


        ' Mobile24b needs a "Loose Handle Kit" or "Loose Handle Installed" assembly answer plus
        ' center panel operating left or right. Mobile23 needs only one of those assembly answers.
        ' Mobile22 also needs the left operating panel answer. For example, Mobile22 with "Loose
        ' Handle Kit" and "Center Panel Operating Left" keeps the assembly.
        If (WinProps.iPType = ProductTypes.ZALDETIA_Mobile24b AndAlso WinProps.QV6_UnitType_AssemblyAnswer = "FA Mobile panel Loose Handle Kit" AndAlso WinProps.QV7_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left") OrElse (WinProps.iPType = ProductTypes.ZALDETIA_Mobile24b AndAlso WinProps.QV6_UnitType_AssemblyAnswer = "FA Mobile panel Loose Handle Installed" AndAlso WinProps.QV7_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left") OrElse (WinProps.iPType = ProductTypes.ZALDETIA_Mobile24b AndAlso WinProps.QV6_UnitType_AssemblyAnswer = "FA Mobile panel Loose Handle Kit" AndAlso WinProps.QV7_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right") OrElse (WinProps.iPType = ProductTypes.ZALDETIA_Mobile24b AndAlso WinProps.QV6_UnitType_AssemblyAnswer = "FA Mobile panel Loose Handle Installed" AndAlso WinProps.QV7_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right") OrElse (WinProps.iPType = ProductTypes.ZALDETIA_Mobile23 AndAlso WinProps.QV6_UnitType_AssemblyAnswer = "FA Mobile panel Loose Handle Kit") OrElse (WinProps.iPType = ProductTypes.ZALDETIA_Mobile23 AndAlso WinProps.QV6_UnitType_AssemblyAnswer = "FA Mobile panel Loose Handle Installed") OrElse (WinProps.iPType = ProductTypes.ZALDETIA_Mobile22 AndAlso WinProps.QV6_UnitType_AssemblyAnswer = "FA Mobile panel Loose Handle Kit" AndAlso WinProps.QV7_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View)") OrElse (WinProps.iPType = ProductTypes.ZALDETIA_Mobile22 AndAlso WinProps.QV6_UnitType_AssemblyAnswer = "FA Mobile panel Loose Handle Installed" AndAlso WinProps.QV7_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View)") Then

            rc = False

            AddHistoryLogEntryFilterRule(83720, rc.ToString, AssemblyID, -1, -1, -1, BomHistoryActions.Filter, BomHistoryTargets.Entry)

        End If

        Return rc

    End Function

    ''' <summary>
    ''' Case 214 filters on jamb width, then adds an extension-width rule for series 21 through 24.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case214(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean

        Dim rc As Boolean = True

        Dim WinProps As New WindowInfo_WNAE214(SourceWindow)

        With WinProps


            ' "Unanswered" and the jamb-extension choice pass this rule; every other jamb width
            ' drops the assembly.
            If .QV2_Frame_JambWidthAnswer <> "Unanswered" AndAlso .QV2_Frame_JambWidthAnswer <> "Other (Jamb Extension Included)" Then

                rc = False

                AddHistoryLogEntryFilterRule(69628, rc.ToString, AssemblyID, -1, -1, -1, BomHistoryActions.Filter, BomHistoryTargets.Entry)

            End If


            ' Series 21 to 24 also get the extension-width rule, whatever the first rule decided.
            ' A width already dropped above is dropped and logged again there.
            If .iSeriesID = 21 OrElse .iSeriesID = 22 OrElse .iSeriesID = 23 OrElse .iSeriesID = 24 Then

                rc = CSAssemblyFiltering_Case214_R89089(SourceWindow, AssemblyID, rc, _
                                                                WinProps:=WinProps)

            End If

        End With

        Return rc

    End Function

    Private Function CSAssemblyFiltering_Case214_R89089(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal rc As Boolean, ByVal WinProps As WindowInfo_WNAE214) As Boolean


        ' In VB, AndAlso binds tighter than OrElse, so this reads as one of four cases. The first
        ' is a width that is not the extension choice. The second and third are the extension
        ' choice with 9 1/4" or with 9 3/4". The fourth is the extension choice with Custom and an
        ' overall width of 9.75 or less. As a result, "Unanswered", which passed the first rule,
        ' is dropped here. For example, Custom at 10.5 keeps rc, while Custom at 9.75 drops it
        ' because the bound is inclusive. The doubled quote inside each literal is a single quote
        ' character.
        If WinProps.QV2_Frame_JambWidthAnswer <> "Other (Jamb Extension Included)" OrElse WinProps.QV2_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso WinProps.QV3_Frame_OtherJambExtensionWidthAnswer = "9 1/4"" (Extended to Interior)" OrElse WinProps.QV2_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso WinProps.QV3_Frame_OtherJambExtensionWidthAnswer = "9 3/4"" (Extended to Interior)" OrElse WinProps.QV2_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso WinProps.QV3_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso WinProps.QV4_Frame_CustomJambOverallWidthFloatValue <= 9.75 Then

            rc = False

            AddHistoryLogEntryFilterRule(89086, rc.ToString, AssemblyID, -1, -1, -1, BomHistoryActions.Filter, BomHistoryTargets.Entry)

        End If

        Return rc

    End Function

    ''' <summary>
    ''' Case 215 repeats Case214 rule for rule, logging its own rule numbers.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case215(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean

        Dim rc As Boolean = True

        Dim WinProps As New WindowInfo_WNAE215(SourceWindow)

        With WinProps


            ' Same test as in Case214 with the two comparisons swapped; the order does not change
            ' the result.
            If .QV2_Frame_JambWidthAnswer <> "Other (Jamb Extension Included)" AndAlso .QV2_Frame_JambWidthAnswer <> "Unanswered" Then

                rc = False

                AddHistoryLogEntryFilterRule(69629, rc.ToString, AssemblyID, -1, -1, -1, BomHistoryActions.Filter, BomHistoryTargets.Entry)

            End If


            If .iSeriesID = 21 OrElse .iSeriesID = 22 OrElse .iSeriesID = 23 OrElse .iSeriesID = 24 Then

                rc = CSAssemblyFiltering_Case215_R89090(SourceWindow, AssemblyID, rc, _
                                                                WinProps:=WinProps)

            End If

        End With

        Return rc

    End Function

    Private Function CSAssemblyFiltering_Case215_R89090(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal rc As Boolean, ByVal WinProps As WindowInfo_WNAE215) As Boolean


        ' Same condition as in R89089 but a separate copy, so a change to the jamb rules has to be
        ' made in both.
        If WinProps.QV2_Frame_JambWidthAnswer <> "Other (Jamb Extension Included)" OrElse WinProps.QV2_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso WinProps.QV3_Frame_OtherJambExtensionWidthAnswer = "9 1/4"" (Extended to Interior)" OrElse WinProps.QV2_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso WinProps.QV3_Frame_OtherJambExtensionWidthAnswer = "9 3/4"" (Extended to Interior)" OrElse WinProps.QV2_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso WinProps.QV3_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso WinProps.QV4_Frame_CustomJambOverallWidthFloatValue <= 9.75 Then

            rc = False

            AddHistoryLogEntryFilterRule(89087, rc.ToString, AssemblyID, -1, -1, -1, BomHistoryActions.Filter, BomHistoryTargets.Entry)

        End If

        Return rc

    End Function

    ''' <summary>
    ''' Case 207 first limits the assembly to two series, then applies Case204's unit-type rules
    ''' against the center-right interior row.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case207(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean

        Dim rc As Boolean = True

        With New WindowInfo_WNAE207(SourceWindow)


            ' Keeps only series 18 and 1. Other series are dropped here, and the unit-type rules
            ' below still run and may add more log entries.
            If Not .iSeriesID = 18 AndAlso Not .iSeriesID = 1 Then

                rc = False

                AddHistoryLogEntryFilterRule(68740, rc.ToString, AssemblyID, -1, -1, -1, BomHistoryActions.Filter, BomHistoryTargets.Entry)

            End If


            ' Same shape as Case204's first rule, but it checks the interior row rather than the
            ' exterior row.
            If (.QV2_UnitType_UnitTypeAnswer = "Panel Only" AndAlso .QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso .QV5_RequiredPanels_CenterRightPanelInteriorRowAnswer = "No") OrElse (.QV2_UnitType_UnitTypeAnswer = "Glass Only" AndAlso .QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso .QV5_RequiredPanels_CenterRightPanelInteriorRowAnswer = "No") Then

                rc = False

                AddHistoryLogEntryFilterRule(69357, rc.ToString, AssemblyID, -1, -1, -1, BomHistoryActions.Filter, BomHistoryTargets.Entry)

            End If


            If .QV2_UnitType_UnitTypeAnswer = "Brickmould" OrElse .QV2_UnitType_UnitTypeAnswer = "Screen Only" OrElse .QV2_UnitType_UnitTypeAnswer = "Right Jamb" OrElse .QV2_UnitType_UnitTypeAnswer = "Left Jamb" OrElse .QV2_UnitType_UnitTypeAnswer = "Jambs" OrElse .QV2_UnitType_UnitTypeAnswer = "Sill" OrElse .QV2_UnitType_UnitTypeAnswer = "Frame Only" OrElse .QV2_UnitType_UnitTypeAnswer = "Head" OrElse .QV2_UnitType_UnitTypeAnswer = "Sill Extension" OrElse .QV2_UnitType_UnitTypeAnswer = "Frame Extensions" Then

                rc = False

                AddHistoryLogEntryFilterRule(70200, rc.ToString, AssemblyID, -1, -1, -1, BomHistoryActions.Filter, BomHistoryTargets.Entry)

            End If

        End With

        ' False if any of the three rules matched; otherwise True.
        Return rc

    End Function

#End Region

End Class
