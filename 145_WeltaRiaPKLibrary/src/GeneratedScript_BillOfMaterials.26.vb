' Decides, per bill-of-materials assembly, whether a window keeps that assembly. Each filtering
' method starts from True, builds a fresh property snapshot of the source window and sets the
' result to False when one of its rules rejects the window. Every rejection is written to the BOM
' history through AddHistoryLogEntryFilterRule with the rule number, the result text and the
' assembly id, so the log records why an assembly dropped out. Some methods hand a series-specific
' glazing rule to a helper that takes the current result by value and returns it, possibly
' lowered. Others test custom conditions cached on the snapshot, so CustomCondition is called at
' most once per condition per snapshot.
Option Strict Off
Option Explicit On

Imports WeltaRia
Imports ZALDETIA.GraphicsInterface
Imports System.Math
Imports Microsoft.VisualBasic.Compatibility
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
    ''' <summary>
    ''' Keeps the assembly only for mulled or composite units built with the Double-Jamb Continuous
    ''' method. Any other configuration, or any other construction answer, rejects it under rule
    ''' 65746.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case164(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim winProps As WindowInfo_WNAE164
        ' This is the default result. VB returns the function-name variable when the body ends
        ' without an explicit Return, so this value stands unless a rule overwrites it.
        CSAssemblyFiltering_Case164 = True

        With SourceWindow
            winProps = New WindowInfo_WNAE164(SourceWindow)
            ' AndAlso binds tighter than OrElse, so this reads (not Mull and not Composite) OrElse
            ' (method differs). A Mull unit with any other method fails the second half and is
            ' rejected. A Composite unit with that exact answer passes both halves. An answer of
            ' Nothing compares like an empty string and is rejected.
            If (winProps.iPConf <> ProductConfigurations.Mull) AndAlso (winProps.iPConf <> ProductConfigurations.Composite) OrElse (winProps.QV2_UnitType_MullingConstructionMethodAnswer <> "Double-Jamb Continuous") Then
                CSAssemblyFiltering_Case164 = False
                ' CStr of the now-False result logs the text False. The three -1 arguments are the
                ' same in every call in this file.
                AddHistoryLogEntryFilterRule(65746, CStr(CSAssemblyFiltering_Case164), AssemblyID, -1, -1, -1, BomHistoryActions.Rule, BomHistoryTargets.WindowBom)
            End If
        End With
    End Function

    ''' <summary>
    ''' Rejects Right Jamb, Sill and Head under rule 69289, so among the frame-part answers only
    ''' Left Jamb keeps the assembly. An answer matching none of the three strings, including an
    ''' empty one, also keeps it.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case127(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim winProps As WindowInfo_WNAE127
        CSAssemblyFiltering_Case127 = True

        With SourceWindow
            winProps = New WindowInfo_WNAE127(SourceWindow)
            ' These are whole-string equality tests, so an answer worded differently from these
            ' literals does not match and leaves the result True.
            If (winProps.QV2_UnitType_UnitTypeAnswer = "Right Jamb") OrElse (winProps.QV2_UnitType_UnitTypeAnswer = "Sill") OrElse (winProps.QV2_UnitType_UnitTypeAnswer = "Head") Then
                CSAssemblyFiltering_Case127 = False
                AddHistoryLogEntryFilterRule(69289, CStr(CSAssemblyFiltering_Case127), AssemblyID, -1, -1, -1, BomHistoryActions.Rule, BomHistoryTargets.WindowBom)
            End If
        End With
    End Function

    ''' <summary>
    ''' Only series 1 and 18 are subject to the glazing rule. Every other series returns the default
    ''' True without writing any history entry.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case130(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim winProps As WindowInfo_WNAE130
        CSAssemblyFiltering_Case130 = True

        With SourceWindow
            winProps = New WindowInfo_WNAE130(SourceWindow)
            If (winProps.iSeriesID = 1) OrElse (winProps.iSeriesID = 18) Then
                ' The current result, True at this point, is passed in and replaced by the
                ' helper's return value, so the helper can only keep it or lower it.
                CSAssemblyFiltering_Case130 = CSAssemblyFiltering_Case130_R68136(SourceWindow, AssemblyID, CSAssemblyFiltering_Case130, winProps)
            End If
            Return CSAssemblyFiltering_Case130
        End With
    End Function

    ''' <summary>
    ''' Applies the glazing rule for Case130. rc arrives by value and becomes False for either
    ''' Interior Set Only answer (Single or Thermo), which is logged under rule 68135. Any other
    ''' answer returns rc as received.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case130_R68136(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNAE130) As Boolean
        If (winProps.QV2_Glass_GlazingMethodAnswer = "Interior Set Only, Single") OrElse (winProps.QV2_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo") Then
            rc = False
            AddHistoryLogEntryFilterRule(68135, CStr(rc), AssemblyID, -1, -1, -1, BomHistoryActions.Rule, BomHistoryTargets.WindowBom)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Rejects Sill, Left Jamb and Head under rule 69290, leaving Right Jamb as the frame-part
    ''' answer that keeps the assembly.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case128(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim winProps As WindowInfo_WNAE128
        CSAssemblyFiltering_Case128 = True

        With SourceWindow
            winProps = New WindowInfo_WNAE128(SourceWindow)
            If (winProps.QV2_UnitType_UnitTypeAnswer = "Sill") OrElse (winProps.QV2_UnitType_UnitTypeAnswer = "Left Jamb") OrElse (winProps.QV2_UnitType_UnitTypeAnswer = "Head") Then
                CSAssemblyFiltering_Case128 = False
                AddHistoryLogEntryFilterRule(69290, CStr(CSAssemblyFiltering_Case128), AssemblyID, -1, -1, -1, BomHistoryActions.Rule, BomHistoryTargets.WindowBom)
            End If
        End With
    End Function

    ''' <summary>
    ''' Same shape as Case130, with the series test written as 18 then 1. OrElse makes that order
    ''' irrelevant to the result.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case131(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim winProps As WindowInfo_WNAE131
        CSAssemblyFiltering_Case131 = True

        With SourceWindow
            winProps = New WindowInfo_WNAE131(SourceWindow)
            If (winProps.iSeriesID = 18) OrElse (winProps.iSeriesID = 1) Then
                CSAssemblyFiltering_Case131 = CSAssemblyFiltering_Case131_R68132(SourceWindow, AssemblyID, CSAssemblyFiltering_Case131, winProps)
            End If
            Return CSAssemblyFiltering_Case131
        End With
    End Function

    ''' <summary>
    ''' Rejects either Interior Set Only glazing answer and logs rule 68131. Because rc is ByVal,
    ''' the caller's variable changes only when the caller assigns the return value.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case131_R68132(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNAE131) As Boolean
        If (winProps.QV2_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo") OrElse (winProps.QV2_Glass_GlazingMethodAnswer = "Interior Set Only, Single") Then
            rc = False
            AddHistoryLogEntryFilterRule(68131, CStr(rc), AssemblyID, -1, -1, -1, BomHistoryActions.Rule, BomHistoryTargets.WindowBom)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Rejects Head, Right Jamb and Left Jamb under rule 69292, so Sill, or an answer outside those
    ''' three, keeps the assembly.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case129(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim winProps As WindowInfo_WNAE129
        CSAssemblyFiltering_Case129 = True

        With SourceWindow
            winProps = New WindowInfo_WNAE129(SourceWindow)
            If (winProps.QV2_UnitType_UnitTypeAnswer = "Head") OrElse (winProps.QV2_UnitType_UnitTypeAnswer = "Right Jamb") OrElse (winProps.QV2_UnitType_UnitTypeAnswer = "Left Jamb") Then
                CSAssemblyFiltering_Case129 = False
                AddHistoryLogEntryFilterRule(69292, CStr(CSAssemblyFiltering_Case129), AssemblyID, -1, -1, -1, BomHistoryActions.Rule, BomHistoryTargets.WindowBom)
            End If
        End With
    End Function

    ''' <summary>
    ''' Same series 1/18 glazing gate. A unit of series 5, for example, never reaches the helper and
    ''' keeps the assembly.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case132(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim winProps As WindowInfo_WNAE132
        CSAssemblyFiltering_Case132 = True

        With SourceWindow
            winProps = New WindowInfo_WNAE132(SourceWindow)
            If (winProps.iSeriesID = 1) OrElse (winProps.iSeriesID = 18) Then
                CSAssemblyFiltering_Case132 = CSAssemblyFiltering_Case132_R68138(SourceWindow, AssemblyID, CSAssemblyFiltering_Case132, winProps)
            End If
            Return CSAssemblyFiltering_Case132
        End With
    End Function

    ''' <summary>
    ''' Logs rule 68137 when the glazing method is Interior Set Only, Single or Thermo. Any other
    ''' answer, including an empty one, returns rc unchanged.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case132_R68138(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNAE132) As Boolean
        If (winProps.QV2_Glass_GlazingMethodAnswer = "Interior Set Only, Single") OrElse (winProps.QV2_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo") Then
            rc = False
            AddHistoryLogEntryFilterRule(68137, CStr(rc), AssemblyID, -1, -1, -1, BomHistoryActions.Rule, BomHistoryTargets.WindowBom)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Rejects Sill, Right Jamb and Left Jamb under rule 69291, so Head keeps the assembly.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case126(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim winProps As WindowInfo_WNAE126
        CSAssemblyFiltering_Case126 = True

        With SourceWindow
            winProps = New WindowInfo_WNAE126(SourceWindow)
            If (winProps.QV2_UnitType_UnitTypeAnswer = "Sill") OrElse (winProps.QV2_UnitType_UnitTypeAnswer = "Right Jamb") OrElse (winProps.QV2_UnitType_UnitTypeAnswer = "Left Jamb") Then
                CSAssemblyFiltering_Case126 = False
                AddHistoryLogEntryFilterRule(69291, CStr(CSAssemblyFiltering_Case126), AssemblyID, -1, -1, -1, BomHistoryActions.Rule, BomHistoryTargets.WindowBom)
            End If
        End With
    End Function

    ''' <summary>
    ''' Runs two independent checks, each able to reject and log on its own: first the custom
    ''' condition A11I596C4, then the steel style. If both fail, the history gets two entries (57232
    ''' and 57254) and the result stays False.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case146(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim winProps As WindowInfo_WNAE146
        CSAssemblyFiltering_Case146 = True

        With SourceWindow
            winProps = New WindowInfo_WNAE146(SourceWindow)
            ' CustomCondition is called only while the snapshot's not-set flag is True. Clearing
            ' the flag right after storing the answer makes later reads of this snapshot reuse the
            ' stored value instead of evaluating again.
            If winProps.CFNotSet_A11I596C4 Then
                ' The condition gets a new exclusion-parameter object built from the same source
                ' window.
                winProps.CF_A11I596C4 = CustomCondition("A11I596C4", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A11I596C4 = False
            End If
            ' A False condition rejects the assembly, but the method does not return early. The
            ' style rule below is still evaluated and can add its own log entry.
            If Not winProps.CF_A11I596C4 Then
                CSAssemblyFiltering_Case146 = False
                AddHistoryLogEntryFilterRule(57232, CStr(CSAssemblyFiltering_Case146), AssemblyID, -1, -1, -1, BomHistoryActions.Rule, BomHistoryTargets.WindowBom)
            End If
            ' Precedence groups this as (not TUWall and slab style differs) OrElse (TUWall and
            ' sidelite style differs). A TUWall unit is judged only by its sidelite style, and
            ' every other product type only by its door slab style. For example, a TUWall with
            ' Dynastie Moulding Pattern sidelites passes whatever its slab style is.
            If (winProps.iPType <> ProductTypes.TUWall) AndAlso (winProps.QV2_DoorPanel_SteelSlabStyleAnswer <> "Dynastie Moulding Pattern") OrElse (winProps.iPType = ProductTypes.TUWall) AndAlso (winProps.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Dynastie Moulding Pattern") Then
                CSAssemblyFiltering_Case146 = False
                AddHistoryLogEntryFilterRule(57254, CStr(CSAssemblyFiltering_Case146), AssemblyID, -1, -1, -1, BomHistoryActions.Rule, BomHistoryTargets.WindowBom)
            End If
        End With
    End Function

    ''' <summary>
    ''' Same two-step check as Case146, logging rule 57233 for the condition and 57255 for the
    ''' style.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case150(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim winProps As WindowInfo_WNAE150
        CSAssemblyFiltering_Case150 = True

        With SourceWindow
            winProps = New WindowInfo_WNAE150(SourceWindow)
            If winProps.CFNotSet_A11I596C4 Then
                winProps.CF_A11I596C4 = CustomCondition("A11I596C4", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A11I596C4 = False
            End If
            If Not winProps.CF_A11I596C4 Then
                CSAssemblyFiltering_Case150 = False
                AddHistoryLogEntryFilterRule(57233, CStr(CSAssemblyFiltering_Case150), AssemblyID, -1, -1, -1, BomHistoryActions.Rule, BomHistoryTargets.WindowBom)
            End If
            ' Same precedence as the style test in Case146: TUWall units are judged by the
            ' sidelite answer, all other product types by the slab answer.
            If (winProps.iPType <> ProductTypes.TUWall) AndAlso (winProps.QV2_DoorPanel_SteelSlabStyleAnswer <> "Dynastie Moulding Pattern") OrElse (winProps.iPType = ProductTypes.TUWall) AndAlso (winProps.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Dynastie Moulding Pattern") Then
                CSAssemblyFiltering_Case150 = False
                AddHistoryLogEntryFilterRule(57255, CStr(CSAssemblyFiltering_Case150), AssemblyID, -1, -1, -1, BomHistoryActions.Rule, BomHistoryTargets.WindowBom)
            End If
        End With
    End Function

    ''' <summary>
    ''' Same two-step check as Case146, with rules 57234 and 57256.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case154(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim winProps As WindowInfo_WNAE154
        CSAssemblyFiltering_Case154 = True

        With SourceWindow
            winProps = New WindowInfo_WNAE154(SourceWindow)
            If winProps.CFNotSet_A11I596C4 Then
                winProps.CF_A11I596C4 = CustomCondition("A11I596C4", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A11I596C4 = False
            End If
            If Not winProps.CF_A11I596C4 Then
                CSAssemblyFiltering_Case154 = False
                AddHistoryLogEntryFilterRule(57234, CStr(CSAssemblyFiltering_Case154), AssemblyID, -1, -1, -1, BomHistoryActions.Rule, BomHistoryTargets.WindowBom)
            End If
            If (winProps.iPType <> ProductTypes.TUWall) AndAlso (winProps.QV2_DoorPanel_SteelSlabStyleAnswer <> "Dynastie Moulding Pattern") OrElse (winProps.iPType = ProductTypes.TUWall) AndAlso (winProps.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Dynastie Moulding Pattern") Then
                CSAssemblyFiltering_Case154 = False
                AddHistoryLogEntryFilterRule(57256, CStr(CSAssemblyFiltering_Case154), AssemblyID, -1, -1, -1, BomHistoryActions.Rule, BomHistoryTargets.WindowBom)
            End If
        End With
    End Function

    ''' <summary>
    ''' Same two-step check as Case146, with rules 57235 and 57257.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case158(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim winProps As WindowInfo_WNAE158
        CSAssemblyFiltering_Case158 = True

        With SourceWindow
            winProps = New WindowInfo_WNAE158(SourceWindow)
            If winProps.CFNotSet_A11I596C4 Then
                winProps.CF_A11I596C4 = CustomCondition("A11I596C4", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A11I596C4 = False
            End If
            If Not winProps.CF_A11I596C4 Then
                CSAssemblyFiltering_Case158 = False
                AddHistoryLogEntryFilterRule(57235, CStr(CSAssemblyFiltering_Case158), AssemblyID, -1, -1, -1, BomHistoryActions.Rule, BomHistoryTargets.WindowBom)
            End If
            ' This is the last rule in the method, so a rejection here is the value the function
            ' returns.
            If (winProps.iPType <> ProductTypes.TUWall) AndAlso (winProps.QV2_DoorPanel_SteelSlabStyleAnswer <> "Dynastie Moulding Pattern") OrElse (winProps.iPType = ProductTypes.TUWall) AndAlso (winProps.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Dynastie Moulding Pattern") Then
                CSAssemblyFiltering_Case158 = False
                AddHistoryLogEntryFilterRule(57257, CStr(CSAssemblyFiltering_Case158), AssemblyID, -1, -1, -1, BomHistoryActions.Rule, BomHistoryTargets.WindowBom)
            End If
        End With
    End Function

    ''' <summary>
    ''' Rejects on custom conditions only when both A11I596C3 and A11I596C4 are False, and A11I596C4
    ''' is consulted only when A11I596C3 is False. The steel style rule after the label runs in
    ''' every case.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case141(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim winProps As WindowInfo_WNAE141
        CSAssemblyFiltering_Case141 = True

        With SourceWindow
            winProps = New WindowInfo_WNAE141(SourceWindow)
            ' A11I596C3 is cached on the snapshot with the same flag-then-clear pattern used for
            ' A11I596C4.
            If winProps.CFNotSet_A11I596C3 Then
                winProps.CF_A11I596C3 = CustomCondition("A11I596C3", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A11I596C3 = False
            End If
            If Not winProps.CF_A11I596C3 Then
                If winProps.CFNotSet_A11I596C4 Then
                    winProps.CF_A11I596C4 = CustomCondition("A11I596C4", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A11I596C4 = False
                End If
            Else
                ' A True A11I596C3 satisfies the condition pair, so this jump skips both
                ' evaluating A11I596C4 and the rejection test below. A11I596C4 is then never
                ' computed for this snapshot.
                GoTo EndSelect_2
            End If

            ' Reached only when A11I596C3 is False and A11I596C4 has been evaluated. A11I596C4
            ' True keeps the assembly, and A11I596C4 False rejects it under rule 57226.
            If Not (winProps.CF_A11I596C4) Then
                CSAssemblyFiltering_Case141 = False
                AddHistoryLogEntryFilterRule(57226, CStr(CSAssemblyFiltering_Case141), AssemblyID, -1, -1, -1, BomHistoryActions.Rule, BomHistoryTargets.WindowBom)
            End If
' Label names are scoped to their method, so each method here can use EndSelect_2 without
' clashing.
EndSelect_2:

            ' This style rule can reject the assembly even when the condition pair passed, and it
            ' then logs rule 57247.
            If (winProps.iPType <> ProductTypes.TUWall) AndAlso (winProps.QV2_DoorPanel_SteelSlabStyleAnswer <> "Dynastie Moulding Pattern") OrElse (winProps.iPType = ProductTypes.TUWall) AndAlso (winProps.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Dynastie Moulding Pattern") Then
                CSAssemblyFiltering_Case141 = False
                AddHistoryLogEntryFilterRule(57247, CStr(CSAssemblyFiltering_Case141), AssemblyID, -1, -1, -1, BomHistoryActions.Rule, BomHistoryTargets.WindowBom)
            End If
        End With
    End Function

    ''' <summary>
    ''' Same flow as Case141: a condition-pair rejection logs 57227 and a style rejection logs
    ''' 57248.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case145(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim winProps As WindowInfo_WNAE145
        CSAssemblyFiltering_Case145 = True

        With SourceWindow
            winProps = New WindowInfo_WNAE145(SourceWindow)
            If winProps.CFNotSet_A11I596C3 Then
                winProps.CF_A11I596C3 = CustomCondition("A11I596C3", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A11I596C3 = False
            End If
            If Not winProps.CF_A11I596C3 Then
                If winProps.CFNotSet_A11I596C4 Then
                    winProps.CF_A11I596C4 = CustomCondition("A11I596C4", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A11I596C4 = False
                End If
            Else
                ' Skips the A11I596C4 evaluation and its rejection test when A11I596C3 is True,
                ' just as in Case141.
                GoTo EndSelect_2
            End If

            If Not (winProps.CF_A11I596C4) Then
                CSAssemblyFiltering_Case145 = False
                AddHistoryLogEntryFilterRule(57227, CStr(CSAssemblyFiltering_Case145), AssemblyID, -1, -1, -1, BomHistoryActions.Rule, BomHistoryTargets.WindowBom)
            End If
EndSelect_2:

            If (winProps.iPType <> ProductTypes.TUWall) AndAlso (winProps.QV2_DoorPanel_SteelSlabStyleAnswer <> "Dynastie Moulding Pattern") OrElse (winProps.iPType = ProductTypes.TUWall) AndAlso (winProps.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Dynastie Moulding Pattern") Then
                CSAssemblyFiltering_Case145 = False
                AddHistoryLogEntryFilterRule(57248, CStr(CSAssemblyFiltering_Case145), AssemblyID, -1, -1, -1, BomHistoryActions.Rule, BomHistoryTargets.WindowBom)
            End If
        End With
    End Function

    ''' <summary>
    ''' Same flow as Case141, with rules 57228 for the condition pair and 57249 for the style.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case149(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim winProps As WindowInfo_WNAE149
        CSAssemblyFiltering_Case149 = True

        With SourceWindow
            winProps = New WindowInfo_WNAE149(SourceWindow)
            If winProps.CFNotSet_A11I596C3 Then
                winProps.CF_A11I596C3 = CustomCondition("A11I596C3", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A11I596C3 = False
            End If
            If Not winProps.CF_A11I596C3 Then
                If winProps.CFNotSet_A11I596C4 Then
                    winProps.CF_A11I596C4 = CustomCondition("A11I596C4", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A11I596C4 = False
                End If
            Else
                ' When A11I596C3 is True, only the style rule below decides this method's result.
                GoTo EndSelect_2
            End If

            If Not (winProps.CF_A11I596C4) Then
                CSAssemblyFiltering_Case149 = False
                AddHistoryLogEntryFilterRule(57228, CStr(CSAssemblyFiltering_Case149), AssemblyID, -1, -1, -1, BomHistoryActions.Rule, BomHistoryTargets.WindowBom)
            End If
EndSelect_2:

            If (winProps.iPType <> ProductTypes.TUWall) AndAlso (winProps.QV2_DoorPanel_SteelSlabStyleAnswer <> "Dynastie Moulding Pattern") OrElse (winProps.iPType = ProductTypes.TUWall) AndAlso (winProps.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Dynastie Moulding Pattern") Then
                CSAssemblyFiltering_Case149 = False
                AddHistoryLogEntryFilterRule(57249, CStr(CSAssemblyFiltering_Case149), AssemblyID, -1, -1, -1, BomHistoryActions.Rule, BomHistoryTargets.WindowBom)
            End If
        End With
    End Function

    ''' <summary>
    ''' Same flow as Case141, with rules 57229 for the condition pair and 57250 for the style.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case153(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim winProps As WindowInfo_WNAE153
        CSAssemblyFiltering_Case153 = True

        With SourceWindow
            winProps = New WindowInfo_WNAE153(SourceWindow)
            If winProps.CFNotSet_A11I596C3 Then
                winProps.CF_A11I596C3 = CustomCondition("A11I596C3", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A11I596C3 = False
            End If
            If Not winProps.CF_A11I596C3 Then
                If winProps.CFNotSet_A11I596C4 Then
                    winProps.CF_A11I596C4 = CustomCondition("A11I596C4", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A11I596C4 = False
                End If
            Else
                ' When A11I596C3 is True, the condition pair counts as passed and control
                ' continues at the style rule.
                GoTo EndSelect_2
            End If

            If Not (winProps.CF_A11I596C4) Then
                CSAssemblyFiltering_Case153 = False
                AddHistoryLogEntryFilterRule(57229, CStr(CSAssemblyFiltering_Case153), AssemblyID, -1, -1, -1, BomHistoryActions.Rule, BomHistoryTargets.WindowBom)
            End If
EndSelect_2:

            ' Whatever the condition pair decided, a style mismatch here still sets the result to
            ' False, so both rejections can be logged for one assembly.
            If (winProps.iPType <> ProductTypes.TUWall) AndAlso (winProps.QV2_DoorPanel_SteelSlabStyleAnswer <> "Dynastie Moulding Pattern") OrElse (winProps.iPType = ProductTypes.TUWall) AndAlso (winProps.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Dynastie Moulding Pattern") Then
                CSAssemblyFiltering_Case153 = False
                AddHistoryLogEntryFilterRule(57250, CStr(CSAssemblyFiltering_Case153), AssemblyID, -1, -1, -1, BomHistoryActions.Rule, BomHistoryTargets.WindowBom)
            End If
        End With
    End Function

End Class
