' Builds a window's part ID string for lookup case 286 by running a tree of rule routines that
' each take the current part ID, may replace it or append a fragment, and return it. The entry
' routine builds a BOMRule context, a WindowInfo_WNPC286 snapshot and lookup attributes once, then
' passes all three down every branch. Branches run in a fixed order and each one sees the string
' left by the branches before it. The snapshot also caches custom-condition results through paired
' CFNotSet_/CF_ flags, so a condition evaluated in one routine is reused by the later ones. Each
' change to the part ID is written to the BOM history log with the rule number that produced it.
Option Strict Off
Option Explicit On


Imports ZALDETIA.DataServices
Imports WeltaRia.ActiveReportSchema
Imports WeltaRia.DataServices
Imports WeltaRia.PKLibrary.PartNumberParser
Imports WeltaRia.PKLibrary.ScriptDebugger
Imports ZALDETIA.Utilities

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Generated Code"

#Region " Window PartID Lookups "

    ''' <summary>
    ''' Starts from an empty part ID and runs up to five series-gated branches in order, threading
    ''' rc through each. A series can match more than one branch: series 21 and 22 run R62365 and
    ''' then R89744, and series 23 and 24 run R68433 and then R89744. A series listed in none of the
    ''' gates, such as 3, returns String.Empty unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286( _
            ByVal SourceWindow As WeltaRia.AWindow, _
            ByVal AssemblyID As Integer, _
            ByVal PartID As Integer _
        ) As String

        'local variable(s)
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim oWindow As WeltaRia.AWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping
        Dim oGrilleApp As WeltaRia.AGrilleApp
        Dim oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
        Dim rc As String

        'initialize variable(s)
        rc = String.Empty
        oWindow = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        ' The rule object carries the window, wrapping and grille app into every
        ' CSRuleVariableValue call below. SetMainProperties later changes it in place, and it is
        ' shared by all sub-routines.
        oRule = New NonCS_BillOfMaterials.BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        ' A single snapshot per call holds the question answers and the custom-condition cache
        ' flags that every sub-routine reads and writes, so cached results last only for this one
        ' part ID evaluation.
        Dim winProps As WindowInfo_WNPC286 = New WindowInfo_WNPC286(oWindow)

        ' These attributes are wrapped into a CustomBOMValueConditionParam each time a custom
        ' condition has to be evaluated further down.
        oAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' Series 4, 5, 21 and 22 go through the product-type dispatcher. For 21 and 22 its result
        ' is handed on to R89744 at the end of this routine.
        If _
                winProps.iSeriesID = 5 OrElse _
                winProps.iSeriesID = 4 OrElse _
                winProps.iSeriesID = 22 OrElse _
                winProps.iSeriesID = 21 _
        Then

            rc = GetWindowPartIDValue_Case286_R62365( _
                    AssemblyID _
                  , PartID _
                  , rc _
                  , oRule _
                  , winProps _
                  , oAttributes _
                )
        End If

        ' The rule number is set before the condition because the condition itself calls
        ' CSRuleVariableValue, which reads its context from oRule.
        oRule.SetMainProperties(83844, 0, 0, 0, 0, 0)

        ' Series 1 qualifies unconditionally. Series 18 qualifies only when the Complete Door
        ' answer is the half-door text; the complete-door text is routed to R83876 below instead.
        ' A series-18 window with any other answer gets neither branch.
        If _
                winProps.iSeriesID = 1 OrElse _
                (winProps.iSeriesID = 18 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_Frame_CompleteDoorAnswer", 1, winProps.QV9_Frame_CompleteDoorAnswer, 0, "Frame", "Complete Door")) = "Half Door (1 Set of Panel)") _
        Then

            rc = GetWindowPartIDValue_Case286_R83844( _
                    AssemblyID _
                  , PartID _
                  , rc _
                  , oRule _
                  , winProps _
                  , oAttributes _
                )
        End If

        oRule.SetMainProperties(83876, 0, 0, 0, 0, 0)

        ' This is the exact-text counterpart of the series-18 test above, so for a given answer at
        ' most one of R83844 and R83876 runs.
        If _
                (winProps.iSeriesID = 18 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_Frame_CompleteDoorAnswer", 1, winProps.QV9_Frame_CompleteDoorAnswer, 0, "Frame", "Complete Door")) = "Complete Door (2 Sets of Panel)") _
        Then

            rc = GetWindowPartIDValue_Case286_R83876( _
                    AssemblyID _
                  , PartID _
                  , rc _
                  , oRule _
                  , winProps _
                  , oAttributes _
                )
        End If

        ' Series 23 and 24 match here and again in the last gate, so R89744 receives whatever
        ' R68433 produced.
        If _
                winProps.iSeriesID = 2 OrElse _
                winProps.iSeriesID = 19 OrElse _
                winProps.iSeriesID = 6 OrElse _
                winProps.iSeriesID = 24 OrElse _
                winProps.iSeriesID = 23 _
        Then

            rc = GetWindowPartIDValue_Case286_R68433( _
                    AssemblyID _
                  , PartID _
                  , rc _
                  , oRule _
                  , winProps _
                  , oAttributes _
                )
        End If

        ' This gate runs last on purpose, so it continues the part ID built by R62365 (series
        ' 21/22) or R68433 (series 23/24).
        If _
                winProps.iSeriesID = 21 OrElse _
                winProps.iSeriesID = 22 OrElse _
                winProps.iSeriesID = 23 OrElse _
                winProps.iSeriesID = 24 _
        Then

            rc = GetWindowPartIDValue_Case286_R89744( _
                    AssemblyID _
                  , PartID _
                  , rc _
                  , oRule _
                  , winProps _
                  , oAttributes _
                )
        End If


        ' The result is whatever the last matching branch returned, or String.Empty when no gate
        ' matched.
        Return rc
    End Function

    ''' <summary>
    ''' Picks routines by product type. The four If blocks are independent, so if several type tests
    ''' hold, each matching routine runs in turn on the rc returned by the one before it.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R62365( _
            ByVal AssemblyID As Integer, _
            ByVal PartID As Integer, _
            ByVal rc As String, _
            ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
            ByVal winProps As WindowInfo_WNPC286, _
            ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes _
        ) As String

        ' The first three tests compare the window's own product type iPType.
        If winProps.iPType = ProductTypes.PT_SINGLETRACKOB Then

            rc = GetWindowPartIDValue_Case286_R73554( _
                    AssemblyID _
                  , PartID _
                  , rc _
                  , oRule _
                  , winProps _
                  , oAttributes _
                )
        End If

        If winProps.iPType = ProductTypes.PT_DOUBLETRACKOB Then

            rc = GetWindowPartIDValue_Case286_R73556( _
                    AssemblyID _
                  , PartID _
                  , rc _
                  , oRule _
                  , winProps _
                  , oAttributes _
                )
        End If

        If winProps.iPType = ProductTypes.PT_EXPANDABLEDOUBLETRACKOB Then

            rc = GetWindowPartIDValue_Case286_R73558( _
                    AssemblyID _
                  , PartID _
                  , rc _
                  , oRule _
                  , winProps _
                  , oAttributes _
                )
        End If

        ' Triple track is tested against iBasePType rather than iPType.
        If winProps.iBasePType = ProductTypes.PT_TRIPLETRACKOB Then

            rc = GetWindowPartIDValue_Case286_R72440( _
                    AssemblyID _
                  , PartID _
                  , rc _
                  , oRule _
                  , winProps _
                  , oAttributes _
                )
        End If


        ' Returns the incoming rc untouched when no product type matches.
        Return rc
    End Function

    ''' <summary>
    ''' For single-track product types, this picks the base routines by series and custom condition
    ''' AcI1038CRen. It then appends single-letter fragments chosen by operating panel side, lock
    ''' type, assembly and custom condition AcI631Cmo. The order of the steps decides the order of
    ''' characters in the final part ID.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R73554( _
            ByVal AssemblyID As Integer, _
            ByVal PartID As Integer, _
            ByVal rc As String, _
            ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
            ByVal winProps As WindowInfo_WNPC286, _
            ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes _
        ) As String

        ' sValue keeps the appended literal separately so the history entry can record exactly
        ' what was added.
        Dim sValue As String = ""
        Dim bCondition As Boolean


        ' The gate is true for series 5 or 21 only when AcI1038CRen is false. Series 5 with the
        ' condition true leaves bCondition false, and the series-21 test that follows is then also
        ' false.
        bCondition = (winProps.iSeriesID = 5)
        If bCondition Then
            ' The condition is computed lazily: CustomCondition runs only while the NotSet flag is
            ' still raised. After the flag is cleared, every later check in this call reuses the
            ' stored CF_ value.
            If winProps.CFNotSet_AcI1038CRen Then
                winProps.CF_AcI1038CRen = CustomCondition("AcI1038CRen", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI1038CRen = False
            End If
            bCondition = Not winProps.CF_AcI1038CRen
        End If
        If Not bCondition Then
            bCondition = (winProps.iSeriesID = 21)
            If bCondition Then
                If winProps.CFNotSet_AcI1038CRen Then
                    winProps.CF_AcI1038CRen = CustomCondition("AcI1038CRen", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bCondition = Not winProps.CF_AcI1038CRen
            End If
        End If

        If bCondition Then

            rc = GetWindowPartIDValue_Case286_R73588( _
                    AssemblyID _
                  , PartID _
                  , rc _
                  , oRule _
                  , winProps _
                  , oAttributes _
                )
        End If

        ' This is the complement of the previous gate for series 5 and 21: they qualify here only
        ' when AcI1038CRen is true, so exactly one of R73588 and R73590 runs for them. Series 4
        ' and 22 qualify without consulting the condition.
        bCondition = (winProps.iSeriesID = 4)
        If Not bCondition Then
            bCondition = (winProps.iSeriesID = 5)
            If bCondition Then
                If winProps.CFNotSet_AcI1038CRen Then
                    winProps.CF_AcI1038CRen = CustomCondition("AcI1038CRen", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bCondition = winProps.CF_AcI1038CRen
            End If
        End If
        If Not bCondition Then
            bCondition = (winProps.iSeriesID = 22)
        End If
        If Not bCondition Then
            bCondition = (winProps.iSeriesID = 21)
            If bCondition Then
                If winProps.CFNotSet_AcI1038CRen Then
                    winProps.CF_AcI1038CRen = CustomCondition("AcI1038CRen", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bCondition = winProps.CF_AcI1038CRen
            End If
        End If

        If bCondition Then

            rc = GetWindowPartIDValue_Case286_R73590( _
                    AssemblyID _
                  , PartID _
                  , rc _
                  , oRule _
                  , winProps _
                  , oAttributes _
                )
        End If

        ' Rule 62403 appends "P" in two cases. One is a left panel whose lock type is neither
        ' mortise option and whose AcI631Cmo is true. The other is a right panel whose AcI631Cmo
        ' is false.
        oRule.SetMainProperties(62403, 0, 0, 286, 0, 0)

        ' CSRuleVariableValue is called once per comparison, so the lock type answer is read
        ' twice. AndAlso stops at the first false test.
        bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", 1, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, 0, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)" _
                AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", 1, winProps.QV6_Hardware_LockTypeAnswer, 0, "Hardware", "Lock Type")) <> "Mortise One Point" _
                AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", 1, winProps.QV6_Hardware_LockTypeAnswer, 0, "Hardware", "Lock Type")) <> "Mortise Two Point")
        ' AcI631Cmo is consulted only after the panel and lock tests pass, so the condition may
        ' stay unevaluated here and be computed by a later rule instead.
        If bCondition Then
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            bCondition = winProps.CF_AcI631Cmo
        End If
        ' This fallback is reached for every panel value when the first clause failed, but it can
        ' only succeed for the right panel, and with the inverted condition.
        If Not bCondition Then
            bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", 1, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, 0, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)")
            If bCondition Then
                If winProps.CFNotSet_AcI631Cmo Then
                    winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI631Cmo = False
                End If
                bCondition = Not winProps.CF_AcI631Cmo
            End If
        End If

        If bCondition Then


            sValue = "P"
            ' Appending comes before logging, so the history entry records the part ID as it
            ' stands after this fragment.
            rc = rc & sValue
            AddHistoryLogEntryStandardValueRule(62403, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ActionConcatenate, BomHistoryTargets.TargetPartId, sValue)
        End If


        ' Rule 62404 appends "1" only for assembly 130 with a left panel, the "Mortise One Point"
        ' lock and AcI631Cmo true.
        oRule.SetMainProperties(62404, 0, 0, 286, 0, 0)

        bCondition = ((AssemblyID = 130 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", 1, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, 0, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)") _
                AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", 1, winProps.QV6_Hardware_LockTypeAnswer, 0, "Hardware", "Lock Type")) = "Mortise One Point")
        If bCondition Then
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            bCondition = winProps.CF_AcI631Cmo
        End If

        If bCondition Then


            sValue = "1"
            rc = rc & sValue
            AddHistoryLogEntryStandardValueRule(62404, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ActionConcatenate, BomHistoryTargets.TargetPartId, sValue)
        End If


        ' Rule 62405 mirrors 62404 for "Mortise Two Point" and appends "2". Because the lock type
        ' cannot equal both texts, at most one of "1" and "2" is added.
        oRule.SetMainProperties(62405, 0, 0, 286, 0, 0)

        bCondition = ((AssemblyID = 130 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", 1, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, 0, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)") _
                AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", 1, winProps.QV6_Hardware_LockTypeAnswer, 0, "Hardware", "Lock Type")) = "Mortise Two Point")
        If bCondition Then
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            bCondition = winProps.CF_AcI631Cmo
        End If

        If bCondition Then


            sValue = "2"
            rc = rc & sValue
            AddHistoryLogEntryStandardValueRule(62405, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ActionConcatenate, BomHistoryTargets.TargetPartId, sValue)
        End If


        ' This uses the same gate as the R73588 call above, so R73593 runs exactly when R73588
        ' ran.
        bCondition = (winProps.iSeriesID = 5)
        If bCondition Then
            If winProps.CFNotSet_AcI1038CRen Then
                winProps.CF_AcI1038CRen = CustomCondition("AcI1038CRen", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI1038CRen = False
            End If
            bCondition = Not winProps.CF_AcI1038CRen
        End If
        If Not bCondition Then
            bCondition = (winProps.iSeriesID = 21)
            If bCondition Then
                If winProps.CFNotSet_AcI1038CRen Then
                    winProps.CF_AcI1038CRen = CustomCondition("AcI1038CRen", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bCondition = Not winProps.CF_AcI1038CRen
            End If
        End If

        If bCondition Then

            rc = GetWindowPartIDValue_Case286_R73593( _
                    AssemblyID _
                  , PartID _
                  , rc _
                  , oRule _
                  , winProps _
                  , oAttributes _
                )
        End If

        ' This uses the same gate as the R73590 call, so R73595 pairs with R73590.
        bCondition = (winProps.iSeriesID = 4)
        If Not bCondition Then
            bCondition = (winProps.iSeriesID = 5)
            If bCondition Then
                If winProps.CFNotSet_AcI1038CRen Then
                    winProps.CF_AcI1038CRen = CustomCondition("AcI1038CRen", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bCondition = winProps.CF_AcI1038CRen
            End If
        End If
        If Not bCondition Then
            bCondition = (winProps.iSeriesID = 22)
        End If
        If Not bCondition Then
            bCondition = (winProps.iSeriesID = 21)
            If bCondition Then
                If winProps.CFNotSet_AcI1038CRen Then
                    winProps.CF_AcI1038CRen = CustomCondition("AcI1038CRen", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bCondition = winProps.CF_AcI1038CRen
            End If
        End If

        If bCondition Then

            rc = GetWindowPartIDValue_Case286_R73595( _
                    AssemblyID _
                  , PartID _
                  , rc _
                  , oRule _
                  , winProps _
                  , oAttributes _
                )
        End If

        ' "F" is appended for a left panel when AcI631Cmo is false.
        oRule.SetMainProperties(86668, 0, 0, 286, 0, 0)

        bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", 1, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, 0, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)")
        If bCondition Then
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            bCondition = Not winProps.CF_AcI631Cmo
        End If

        If bCondition Then


            sValue = "F"
            rc = rc & sValue
            AddHistoryLogEntryStandardValueRule(86668, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ActionConcatenate, BomHistoryTargets.TargetPartId, sValue)
        End If


        ' "M" is appended for a right panel when AcI631Cmo is true. For example, a left panel with
        ' AcI631Cmo false gets "F" here and "L" below, while a right panel with it true gets "M"
        ' and "R".
        oRule.SetMainProperties(62384, 0, 0, 286, 0, 0)

        bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", 1, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, 0, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)")
        If bCondition Then
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            bCondition = winProps.CF_AcI631Cmo
        End If

        If bCondition Then


            sValue = "M"
            rc = rc & sValue
            AddHistoryLogEntryStandardValueRule(62384, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ActionConcatenate, BomHistoryTargets.TargetPartId, sValue)
        End If


        ' This is the same gate as the R73593 call, but it is further limited to assembly 131, so
        ' other assemblies never reach R86666.
        bCondition = (AssemblyID = 131 AndAlso winProps.iSeriesID = 5)
        If bCondition Then
            If winProps.CFNotSet_AcI1038CRen Then
                winProps.CF_AcI1038CRen = CustomCondition("AcI1038CRen", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI1038CRen = False
            End If
            bCondition = Not winProps.CF_AcI1038CRen
        End If
        If Not bCondition Then
            bCondition = (AssemblyID = 131 AndAlso winProps.iSeriesID = 21)
            If bCondition Then
                If winProps.CFNotSet_AcI1038CRen Then
                    winProps.CF_AcI1038CRen = CustomCondition("AcI1038CRen", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bCondition = Not winProps.CF_AcI1038CRen
            End If
        End If

        If bCondition Then

            rc = GetWindowPartIDValue_Case286_R86666( _
                    AssemblyID _
                  , PartID _
                  , rc _
                  , oRule _
                  , winProps _
                  , oAttributes _
                )
        End If

        ' There is no assembly restriction here: R86664 follows the R73590/R73595 gate for every
        ' assembly.
        bCondition = (winProps.iSeriesID = 4)
        If Not bCondition Then
            bCondition = (winProps.iSeriesID = 5)
            If bCondition Then
                If winProps.CFNotSet_AcI1038CRen Then
                    winProps.CF_AcI1038CRen = CustomCondition("AcI1038CRen", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bCondition = winProps.CF_AcI1038CRen
            End If
        End If
        If Not bCondition Then
            bCondition = (winProps.iSeriesID = 22)
        End If
        If Not bCondition Then
            bCondition = (winProps.iSeriesID = 21)
            If bCondition Then
                If winProps.CFNotSet_AcI1038CRen Then
                    winProps.CF_AcI1038CRen = CustomCondition("AcI1038CRen", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bCondition = winProps.CF_AcI1038CRen
            End If
        End If

        If bCondition Then

            rc = GetWindowPartIDValue_Case286_R86664( _
                    AssemblyID _
                  , PartID _
                  , rc _
                  , oRule _
                  , winProps _
                  , oAttributes _
                )
        End If

        ' "L" is added under the same condition as "F" (left panel, AcI631Cmo false).
        oRule.SetMainProperties(62387, 0, 0, 286, 0, 0)

        bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", 1, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, 0, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)")
        If bCondition Then
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            bCondition = Not winProps.CF_AcI631Cmo
        End If

        If bCondition Then


            sValue = "L"
            rc = rc & sValue
            AddHistoryLogEntryStandardValueRule(62387, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ActionConcatenate, BomHistoryTargets.TargetPartId, sValue)
        End If


        ' "R" is added under the same condition as "M" (right panel, AcI631Cmo true).
        oRule.SetMainProperties(62388, 0, 0, 286, 0, 0)

        bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", 1, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, 0, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)")
        If bCondition Then
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            bCondition = winProps.CF_AcI631Cmo
        End If

        If bCondition Then


            sValue = "R"
            rc = rc & sValue
            AddHistoryLogEntryStandardValueRule(62388, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ActionConcatenate, BomHistoryTargets.TargetPartId, sValue)
        End If


        ' If no rule matched, the returned rc equals the value passed in.
        Return rc
    End Function

    ''' <summary>
    ''' Resets the part ID for series 5 or 21, appends a base-color code from lookup table 450, then
    ''' may append "#MSS". When reached from R73554 the series test always holds, so the incoming rc
    ''' is always discarded there.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R73588( _
            ByVal AssemblyID As Integer, _
            ByVal PartID As Integer, _
            ByVal rc As String, _
            ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
            ByVal winProps As WindowInfo_WNPC286, _
            ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes _
        ) As String

        Dim rcTemp As String = String.Empty
        Dim Val1 As String = ""
        Dim bCondition As Boolean

        If _
                winProps.iSeriesID = 5 OrElse _
                winProps.iSeriesID = 21 _
        Then

            ' This replaces rc instead of appending, which is why it is logged as
            ' ActionStandardValue and not as a concatenation.
            rc = "SV__"
            AddHistoryLogEntryStandardValueRule(62362, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ActionStandardValue, BomHistoryTargets.TargetPartId, "SV__")
        End If


        oRule.SetMainProperties(62363, 0, 0, 286, 0, 0)

        ' The block always runs. SetMainProperties and SetLookupProperties prepare oRule before
        ' the base-color answer is read through it.
        If True Then


            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
            Val1 = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", 1, winProps.QV2_BaseColor_BaseColorAnswer, 1, "Base Color", "Base Color"))
            ' The base-color answer is the key in table "450", the same table number given to
            ' SetLookupProperties. The returned code is appended even when it is empty.
            rcTemp = Me.DataAccess.LookupAttribute(Val1, String.Empty, String.Empty, "450")
            rc = rc & rcTemp
            AddHistoryLogEntryLookupTableRule(62363, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ActionConcatenate, BomHistoryTargets.TargetPartId, "Slider PVC Base Color Code")
        End If


        oRule.SetMainProperties(62364, 0, 0, 286, 0, 0)

        ' "#MSS" follows the same left-with-false or right-with-true pattern for AcI631Cmo used in
        ' R73554. For example, a right panel with AcI631Cmo true gives "SV__" plus the color code
        ' plus "#MSS".
        bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", 1, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, 0, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)")
        If bCondition Then
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            bCondition = Not winProps.CF_AcI631Cmo
        End If
        If Not bCondition Then
            bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", 1, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, 0, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)")
            If bCondition Then
                If winProps.CFNotSet_AcI631Cmo Then
                    winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI631Cmo = False
                End If
                bCondition = winProps.CF_AcI631Cmo
            End If
        End If

        If bCondition Then


            rcTemp = "#MSS"
            rc = rc & rcTemp
            AddHistoryLogEntryStandardValueRule(62364, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ActionConcatenate, BomHistoryTargets.TargetPartId, "#MSS")
        End If


        ' For series 5 or 21 the result always begins with "SV__", whatever rc held on entry.
        Return rc
    End Function

    ''' <summary>
    ''' Picks a prefix by assembly and panel side, appends the base-color code, and appends "#MSR"
    ''' for every assembly except 130.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R73590( _
            ByVal AssemblyID As Integer, _
            ByVal PartID As Integer, _
            ByVal rc As String, _
            ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
            ByVal winProps As WindowInfo_WNPC286, _
            ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes _
        ) As String

        Dim rcTemp As String = String.Empty
        Dim Val1 As String = ""

        oRule.SetMainProperties(73587, 0, 0, 286, 0, 0)

        ' Rule 73587 sets "SV__" only for assembly 130 with a left panel.
        If _
                AssemblyID = 130 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", 1, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, 0, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)" _
        Then

            rc = "SV__"
            AddHistoryLogEntryStandardValueRule(73587, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ActionStandardValue, BomHistoryTargets.TargetPartId, "SV__")
        End If


        oRule.SetMainProperties(64550, 0, 0, 286, 0, 0)

        ' Rule 64550 covers assembly 130 with any non-left panel, any right panel, and assembly
        ' 131 with a left panel. It never overlaps rule 73587, so at most one prefix is written.
        ' Any other assembly with a non-right panel keeps the incoming rc.
        If _
                (AssemblyID = 130 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", 1, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, 0, "Unit Type", "Operating Panel (Exterior View)")) <> "Left Operating Panel (Exterior View)") _
                OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", 1, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, 0, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)" _
                OrElse (AssemblyID = 131 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", 1, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, 0, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)") _
        Then

            ' This overwrites rc in the same way as "SV__": earlier content is dropped, not
            ' extended.
            rc = "RV__"
            AddHistoryLogEntryStandardValueRule(64550, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ActionStandardValue, BomHistoryTargets.TargetPartId, "RV__")
        End If


        oRule.SetMainProperties(73591, 0, 0, 286, 0, 0)

        ' The color lookup is unconditional and mirrors R73588, so it always follows whichever
        ' prefix is in place.
        If True Then


            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
            Val1 = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", 1, winProps.QV2_BaseColor_BaseColorAnswer, 1, "Base Color", "Base Color"))
            rcTemp = Me.DataAccess.LookupAttribute(Val1, String.Empty, String.Empty, "450")
            rc = rc & rcTemp
            AddHistoryLogEntryLookupTableRule(73591, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ActionConcatenate, BomHistoryTargets.TargetPartId, "Slider PVC Base Color Code")
        End If


        ' For example, assembly 131 with a left panel yields "RV__", then the color code, then
        ' "#MSR". Assembly 130 with a left panel yields "SV__" and the color code only.
        If Not AssemblyID = 130 Then

            rcTemp = "#MSR"
            rc = rc & rcTemp
            AddHistoryLogEntryStandardValueRule(73564, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ActionConcatenate, BomHistoryTargets.TargetPartId, "#MSR")
        End If


        ' The color code is always part of the returned string, and "#MSR" is present for every
        ' assembly except 130.
        Return rc
    End Function

#End Region

#End Region

End Class
