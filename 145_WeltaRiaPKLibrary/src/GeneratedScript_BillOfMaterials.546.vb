Imports ZALDETIA.ProductDatabaseCore
Imports ZALDETIA.ProductComponents
Imports WeltaRiaLibrary
Imports ZALDETIA.DatabaseAccessCore
Imports WeltaRia
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Generated Script"

#Region "GetWindowPartValueCode - Begins Case Statements"

    ''' <summary>
    ''' Maps the staining-kit quantity answers "1" through "6" to the same quantity. Any other
    ''' answer matches none of the checks, including an empty one or one that only differs in
    ''' spacing, such as " 1". In that case the function returns String.Empty and writes no
    ''' history entry.
    ''' </summary>
    Private Function GetWindowPartValue_Case343(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        ' SourceWindow must not be Nothing. The property reads that follow would throw
        ' NullReferenceException.
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrille As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping  '12/16/2012 Changed to call property directly rather than function because this had gone from 50 calls to 7000+ calls per BOM generation
        oGrille = oWindow.Grilleapp  '12/16/2012 Changed to call property directly rather than function because this had gone from 50 calls to 7000+ calls per BOM generation

        Dim lastvalue As String = String.Empty
        ' One rule object is reused for all checks below, and SetMainProperties resets its IDs
        ' before each one.
        Dim rule As New BOMRule
        rule.Window = oWindow
        rule.Wrapping = oWrapping
        rule.GrilleApp = oGrille
        Dim rc As String = String.Empty

        Dim boolResult As Boolean

        ' Window answers are captured once here and read by every check below.
        Dim winProps As New WindowInfo_WNPV343(oWindow)

        'Script Begin -----------------------------------------------------------------------------------------------
        'Constant PID     Table Name 18   Disp Name 18    Table Name 245  Disp Name 245
        'PartID:60633     WP18            Fab Taped       WNPV245         QV2_ColorFinish_StainingKitQuantityAnswer

        rule.SetMainProperties(60633, Nothing, Nothing, 343, Nothing, Nothing)
        ' The rule is set to 60633 before this check, and each following check sets its own
        ' ID. A later match overwrites rc and lastvalue, so the last matching check decides
        ' the result.
        If "1" = CSRuleVariableValue(rule, New RuleVariable("QV2_ColorFinish_StainingKitQuantityAnswer", RuleVariableTypes.RuleValue, winProps.QV2_ColorFinish_StainingKitQuantityAnswer, RuleSections.None, "Color / Finish", "Staining Kit Quantity")) Then
            rc = "1"

            'Set Window Part Value and Add Log History
            lastvalue = rc
            ' The last argument records the literal quantity in the history, matching rc at
            ' this point.
            AddHistoryLogEntryStandardValueRule(60633, lastvalue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetMultiples, BomHistoryTargets.Quantity, "1") 'Add Part BOM History
        End If

        rule.SetMainProperties(60634, Nothing, Nothing, 343, Nothing, Nothing)
        If "2" = CSRuleVariableValue(rule, New RuleVariable("QV2_ColorFinish_StainingKitQuantityAnswer", RuleVariableTypes.RuleValue, winProps.QV2_ColorFinish_StainingKitQuantityAnswer, RuleSections.None, "Color / Finish", "Staining Kit Quantity")) Then
            rc = "2"

            'Set Window Part Value and Add Log History
            lastvalue = rc
            AddHistoryLogEntryStandardValueRule(60634, lastvalue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetMultiples, BomHistoryTargets.Quantity, "2") 'Add Part BOM History
        End If

        rule.SetMainProperties(60635, Nothing, Nothing, 343, Nothing, Nothing)
        If "3" = CSRuleVariableValue(rule, New RuleVariable("QV2_ColorFinish_StainingKitQuantityAnswer", RuleVariableTypes.RuleValue, winProps.QV2_ColorFinish_StainingKitQuantityAnswer, RuleSections.None, "Color / Finish", "Staining Kit Quantity")) Then
            rc = "3"

            'Set Window Part Value and Add Log History
            lastvalue = rc
            AddHistoryLogEntryStandardValueRule(60635, lastvalue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetMultiples, BomHistoryTargets.Quantity, "3") 'Add Part BOM History
        End If

        rule.SetMainProperties(60636, Nothing, Nothing, 343, Nothing, Nothing)
        If "4" = CSRuleVariableValue(rule, New RuleVariable("QV2_ColorFinish_StainingKitQuantityAnswer", RuleVariableTypes.RuleValue, winProps.QV2_ColorFinish_StainingKitQuantityAnswer, RuleSections.None, "Color / Finish", "Staining Kit Quantity")) Then
            rc = "4"

            'Set Window Part Value and Add Log History
            lastvalue = rc
            AddHistoryLogEntryStandardValueRule(60636, lastvalue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetMultiples, BomHistoryTargets.Quantity, "4") 'Add Part BOM History
        End If

        rule.SetMainProperties(60637, Nothing, Nothing, 343, Nothing, Nothing)
        If "5" = CSRuleVariableValue(rule, New RuleVariable("QV2_ColorFinish_StainingKitQuantityAnswer", RuleVariableTypes.RuleValue, winProps.QV2_ColorFinish_StainingKitQuantityAnswer, RuleSections.None, "Color / Finish", "Staining Kit Quantity")) Then
            rc = "5"

            'Set Window Part Value and Add Log History
            lastvalue = rc
            AddHistoryLogEntryStandardValueRule(60637, lastvalue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetMultiples, BomHistoryTargets.Quantity, "5") 'Add Part BOM History
        End If

        rule.SetMainProperties(60638, Nothing, Nothing, 343, Nothing, Nothing)
        If "6" = CSRuleVariableValue(rule, New RuleVariable("QV2_ColorFinish_StainingKitQuantityAnswer", RuleVariableTypes.RuleValue, winProps.QV2_ColorFinish_StainingKitQuantityAnswer, RuleSections.None, "Color / Finish", "Staining Kit Quantity")) Then
            rc = "6"

            'Set Window Part Value and Add Log History
            lastvalue = rc
            AddHistoryLogEntryStandardValueRule(60638, lastvalue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetMultiples, BomHistoryTargets.Quantity, "6") 'Add Part BOM History
        End If


        ' lastvalue stays empty unless one of the six checks matched.
        Return (lastvalue)

    End Function
    ''' <summary>
    ''' Always returns "1" and logs one entry for 60688. No window answer is consulted.
    ''' </summary>
    Private Function GetWindowPartValue_Case344(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrille As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping  '12/16/2012 Changed to call property directly rather than function because this had gone from 50 calls to 7000+ calls per BOM generation
        oGrille = oWindow.Grilleapp  '12/16/2012 Changed to call property directly rather than function because this had gone from 50 calls to 7000+ calls per BOM generation

        Dim lastvalue As String = String.Empty
        Dim rule As New BOMRule
        rule.Window = oWindow
        rule.Wrapping = oWrapping
        rule.GrilleApp = oGrille
        Dim rc As String = String.Empty

        Dim boolResult As Boolean

        'Script Begin -----------------------------------------------------------------------------------------------
        'Flat Screen     10319           FLAT SCREEN
        rc = "1"

        'Set Window Part Value and Add Log History
        lastvalue = rc
        ' lastvalue is set before logging so the history entry and the return value agree.
        AddHistoryLogEntryStandardValueRule(60688, lastvalue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetMultiples, BomHistoryTargets.Quantity, "1") 'Add Part BOM History

        Return (lastvalue)

    End Function
    ''' <summary>
    ''' Returns "1" for every series except 13, 14 and 16. Those three get String.Empty and no
    ''' history entry.
    ''' </summary>
    Private Function GetWindowPartValue_Case288(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrille As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping  '12/16/2012 Changed to call property directly rather than function because this had gone from 50 calls to 7000+ calls per BOM generation
        oGrille = oWindow.Grilleapp  '12/16/2012 Changed to call property directly rather than function because this had gone from 50 calls to 7000+ calls per BOM generation

        Dim lastvalue As String = String.Empty
        Dim rule As New BOMRule
        rule.Window = oWindow
        rule.Wrapping = oWrapping
        rule.GrilleApp = oGrille
        Dim rc As String = String.Empty

        Dim boolResult As Boolean

        ' Read once here; only iSeriesID is used below.
        Dim winProps As New WindowInfo_WNPV288(oWindow)

        'Script Begin -----------------------------------------------------------------------------------------------
        '1069            10030           Stock Section Frame

        If Not winProps.iSeriesID = 14 AndAlso Not winProps.iSeriesID = 13 AndAlso Not winProps.iSeriesID = 16 Then
            rc = "1"
            'Set Window Part Value and Add Log History
            lastvalue = rc
            AddHistoryLogEntryStandardValueRule(60469, lastvalue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetMultiples, BomHistoryTargets.Quantity, "1") 'Add Part BOM History
        End If

        Return (lastvalue)

    End Function
    ''' <summary>
    ''' Always returns "1", logged under 60714.
    ''' </summary>
    Private Function GetWindowPartValue_Case290(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrille As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping  '12/16/2012 Changed to call property directly rather than function because this had gone from 50 calls to 7000+ calls per BOM generation
        oGrille = oWindow.Grilleapp  '12/16/2012 Changed to call property directly rather than function because this had gone from 50 calls to 7000+ calls per BOM generation

        Dim lastvalue As String = String.Empty
        Dim rule As New BOMRule
        rule.Window = oWindow
        rule.Wrapping = oWrapping
        rule.GrilleApp = oGrille
        Dim rc As String = String.Empty

        Dim boolResult As Boolean


        'Script Begin -----------------------------------------------------------------------------------------------
        'Constant PID     Table Name 20   Disp Name 20  
        'PartID:60714     WP20            Sash Alum Ext.
        'No script needed.
        rc = "1"

        'Set Window Part Value and Add Log History
        lastvalue = rc
        ' The logged value and the returned value are the same constant.
        AddHistoryLogEntryStandardValueRule(60714, lastvalue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetMultiples, BomHistoryTargets.Quantity, "1") 'Add Part BOM History

        Return (lastvalue)

    End Function
    ''' <summary>
    ''' Always returns "1", logged under 60715.
    ''' </summary>
    Private Function GetWindowPartValue_Case282(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrille As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping  '12/16/2012 Changed to call property directly rather than function because this had gone from 50 calls to 7000+ calls per BOM generation
        oGrille = oWindow.Grilleapp  '12/16/2012 Changed to call property directly rather than function because this had gone from 50 calls to 7000+ calls per BOM generation

        Dim lastvalue As String = String.Empty
        Dim rule As New BOMRule
        rule.Window = oWindow
        rule.Wrapping = oWrapping
        rule.GrilleApp = oGrille
        Dim rc As String = String.Empty

        Dim boolResult As Boolean

        'Script Begin -----------------------------------------------------------------------------------------------
        'Constant PID   Table Name 16   Disp Name 16  
        'PartID:60715   WP16            Sash


        'No script needed.
        rc = "1"

        'Set Window Part Value and Add Log History
        lastvalue = rc
        AddHistoryLogEntryStandardValueRule(60715, lastvalue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetMultiples, BomHistoryTargets.Quantity, "1") 'Add Part BOM History

        Return (lastvalue)

    End Function
    ''' <summary>
    ''' Always returns "1", logged under 61449.
    ''' </summary>
    Private Function GetWindowPartValue_Case283(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrille As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping  '12/16/2012 Changed to call property directly rather than function because this had gone from 50 calls to 7000+ calls per BOM generation
        oGrille = oWindow.Grilleapp  '12/16/2012 Changed to call property directly rather than function because this had gone from 50 calls to 7000+ calls per BOM generation

        Dim lastvalue As String = String.Empty
        Dim rule As New BOMRule
        rule.Window = oWindow
        rule.Wrapping = oWrapping
        rule.GrilleApp = oGrille
        Dim rc As String = String.Empty

        Dim boolResult As Boolean

        'Script Begin -----------------------------------------------------------------------------------------------
        'Constant PID   Table Name 104  Disp Name 104  
        'PartID:61449   WP104          Rain Lip


        'No script needed.
        rc = "1"

        'Set Window Part Value and Add Log History
        lastvalue = rc
        AddHistoryLogEntryStandardValueRule(61449, lastvalue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetMultiples, BomHistoryTargets.Quantity, "1") 'Add Part BOM History

        Return (lastvalue)

    End Function
    ''' <summary>
    ''' Quantity is 1 by default, and 2 when the shelf answer is "Exterior And Interior
    ''' Decorative Shelves".
    ''' </summary>
    Private Function GetWindowPartValue_Case337(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrille As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping  '12/16/2012 Changed to call property directly rather than function because this had gone from 50 calls to 7000+ calls per BOM generation
        oGrille = oWindow.Grilleapp  '12/16/2012 Changed to call property directly rather than function because this had gone from 50 calls to 7000+ calls per BOM generation

        Dim lastvalue As String = String.Empty
        Dim rule As New BOMRule
        rule.Window = oWindow
        rule.Wrapping = oWrapping
        rule.GrilleApp = oGrille
        Dim rc As String = String.Empty

        Dim boolResult As Boolean

        Dim winProps As New WindowInfo_WNPV337(oWindow)

        'Script Begin -----------------------------------------------------------------------------------------------
        'Constant PID Table Name 276  Disp Name 276          Table Name 176  Disp Name 176
        'PartID:57666  WP276          Decorative Shelf        WNPV176         QV2_DoorPanel_DecorativeShelfAnswer

        rc = "1"
        'Set Window Part Value and Add Log History
        lastvalue = rc
        ' This entry is always logged. When the shelf check below matches, a second entry for
        ' 57667 follows. The history then holds both entries, and the later "2" is returned.
        AddHistoryLogEntryStandardValueRule(57666, lastvalue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetMultiples, BomHistoryTargets.Quantity, "1") 'Add Part BOM History


        rule.SetMainProperties(57667, Nothing, Nothing, 337, Nothing, Nothing)
        ' Exact string comparison. Any other answer leaves the quantity at 1.
        If "Exterior And Interior Decorative Shelves" = CSRuleVariableValue(rule, New RuleVariable("QV2_DoorPanel_DecorativeShelfAnswer", RuleVariableTypes.RuleValue, winProps.QV2_DoorPanel_DecorativeShelfAnswer, RuleSections.None, "Door Panel", "Decorative Shelf")) Then
            rc = "2"

            'Set Window Part Value and Add Log History
            lastvalue = rc
            AddHistoryLogEntryStandardValueRule(57667, lastvalue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetMultiples, BomHistoryTargets.Quantity, "2") 'Add Part BOM History

        End If

        Return (lastvalue)

    End Function
    ''' <summary>
    ''' Stop molding quantity is 1, or 2 for base product types 25 and 26.
    ''' </summary>
    Private Function GetWindowPartValue_Case317(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrille As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping  '12/16/2012 Changed to call property directly rather than function because this had gone from 50 calls to 7000+ calls per BOM generation
        oGrille = oWindow.Grilleapp  '12/16/2012 Changed to call property directly rather than function because this had gone from 50 calls to 7000+ calls per BOM generation

        Dim lastvalue As String = String.Empty
        Dim rule As New BOMRule
        rule.Window = oWindow
        rule.Wrapping = oWrapping
        rule.GrilleApp = oGrille
        Dim rc As String = String.Empty

        Dim boolResult As Boolean

        Dim winProps As New WindowInfo_WNPV317(oWindow)

        'Script Begin -----------------------------------------------------------------------------------------------
        'Constant PID     Table Name 124  Disp Name 124          Table Name 123  Disp Name 123
        'PartID:70102     WP124           Stop Molding            WNPV123         DV1_PerformanceValue
        'PartID:70543     W7108           Stop Molding            WNPV123         DV1_PerformanceValue
        'Case 25: 10009 = ''50 PER SERIES''
        'Case 26: 10010 = ''70 PER SERIES''


        rc = "1"

        'Set Window Part Value and Add Log History
        lastvalue = rc
        AddHistoryLogEntryStandardValueRule(70102, lastvalue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetMultiples, BomHistoryTargets.Quantity, "1") 'Add Part BOM History

        ' The second entry is logged under 70543 rather than 70102. A type 25 or 26 window
        ' therefore gets two history entries and returns "2".
        If winProps.iBasePType = 25 OrElse winProps.iBasePType = 26 Then
            rc = "2"

            'Set Window Part Value and Add Log History
            lastvalue = rc
            AddHistoryLogEntryStandardValueRule(70543, lastvalue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetMultiples, BomHistoryTargets.Quantity, "2") 'Add Part BOM History
        End If

        Return (lastvalue)

    End Function
    ''' <summary>
    ''' Always returns "1", logged under 62338.
    ''' </summary>
    Private Function GetWindowPartValue_Case286(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrille As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping  '12/16/2012 Changed to call property directly rather than function because this had gone from 50 calls to 7000+ calls per BOM generation
        oGrille = oWindow.Grilleapp  '12/16/2012 Changed to call property directly rather than function because this had gone from 50 calls to 7000+ calls per BOM generation

        Dim lastvalue As String = String.Empty
        Dim rule As New BOMRule
        rule.Window = oWindow
        rule.Wrapping = oWrapping
        rule.GrilleApp = oGrille
        Dim rc As String = String.Empty

        Dim boolResult As Boolean

        'Script Begin -----------------------------------------------------------------------------------------------
        'Dim_10_Wide_Angle_Bracket__Qty.
        'Set Window Part Value and Add Log History
        rc = "1"
        lastvalue = rc
        ' The history entry for 62338 is written on every call.
        AddHistoryLogEntryStandardValueRule(62338, lastvalue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetMultiples, BomHistoryTargets.Quantity, "1") 'Add Part BOM History

        Return (lastvalue)

    End Function
    ''' <summary>
    ''' Always returns "2", logged under 69867.
    ''' </summary>
    Private Function GetWindowPartValue_Case298(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrille As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping  '12/16/2012 Changed to call property directly rather than function because this had gone from 50 calls to 7000+ calls per BOM generation
        oGrille = oWindow.Grilleapp  '12/16/2012 Changed to call property directly rather than function because this had gone from 50 calls to 7000+ calls per BOM generation

        Dim lastvalue As String = String.Empty
        Dim rule As New BOMRule
        rule.Window = oWindow
        rule.Wrapping = oWrapping
        rule.GrilleApp = oGrille
        Dim rc As String = String.Empty

        Dim boolResult As Boolean

        'Script Begin -----------------------------------------------------------------------------------------------
        'Constant PID     Table Name 20   Disp Name 20  
        'PartID:69867     WP85            Fin Strip
        'No scripts needed.
        rc = "2"

        'Set Window Part Value and Add Log History
        lastvalue = rc
        AddHistoryLogEntryStandardValueRule(69867, lastvalue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetMultiples, BomHistoryTargets.Quantity, "2") 'Add Part BOM History

        Return (lastvalue)

    End Function
    ''' <summary>
    ''' Always returns "1", logged under 62339.
    ''' </summary>
    Private Function GetWindowPartValue_Case285(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrille As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping  '12/16/2012 Changed to call property directly rather than function because this had gone from 50 calls to 7000+ calls per BOM generation
        oGrille = oWindow.Grilleapp  '12/16/2012 Changed to call property directly rather than function because this had gone from 50 calls to 7000+ calls per BOM generation

        Dim lastvalue As String = String.Empty
        Dim rule As New BOMRule
        rule.Window = oWindow
        rule.Wrapping = oWrapping
        rule.GrilleApp = oGrille
        Dim rc As String = String.Empty

        Dim boolResult As Boolean

        'Script Begin -----------------------------------------------------------------------------------------------
        'Dim_10_Wide_Angle_Bracket__Qty.
        'Set Window Part Value and Add Log History
        rc = "1"
        lastvalue = rc
        ' The history entry for 62339 is written on every call.
        AddHistoryLogEntryStandardValueRule(62339, lastvalue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetMultiples, BomHistoryTargets.Quantity, "1") 'Add Part BOM History

        Return (lastvalue)

    End Function
    ''' <summary>
    ''' Always returns "1", logged under 60729. The staining-kit answer named in the header is
    ''' not read.
    ''' </summary>
    Private Function GetWindowPartValue_Case295(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrille As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping  '12/16/2012 Changed to call property directly rather than function because this had gone from 50 calls to 7000+ calls per BOM generation
        oGrille = oWindow.Grilleapp  '12/16/2012 Changed to call property directly rather than function because this had gone from 50 calls to 7000+ calls per BOM generation

        Dim lastvalue As String = String.Empty
        Dim rule As New BOMRule
        rule.Window = oWindow
        rule.Wrapping = oWrapping
        rule.GrilleApp = oGrille
        Dim rc As String = String.Empty

        Dim boolResult As Boolean

        'Script Begin -----------------------------------------------------------------------------------------------
        'Constant PID     Table Name 20   Disp Name 20         Table Name 245   Disp Name 245
        'PartID:60729     WP20            Sash Plastic Panel   WNPV245         QV2_ColorFinish_StainingKitQuantityAnswer
        'No scripting needed.
        ''Set Window Part Value and Add Log History
        rc = "1"
        lastvalue = rc
        ' The history entry for 60729 is written on every call.
        AddHistoryLogEntryStandardValueRule(60729, lastvalue, AssemblyID, -1, PartID, -1, BomHistoryActions.SetMultiples, BomHistoryTargets.Quantity, "1") 'Add Part BOM History

        Return (lastvalue)

    End Function
    Private Function GetWindowPartValue_Case296(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        ' The function name doubles as the result variable. It starts empty and is passed
        ' ByVal into a helper, whose return value replaces it.
        GetWindowPartValue_Case296 = String.Empty

        Dim oLookupAttributes As BOMLookupRoutineAttributes
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrille As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping  '12/16/2012 Changed to call property directly rather than function because this had gone from 50 calls to 7000+ calls per BOM generation
        oGrille = oWindow.Grilleapp  '12/16/2012 Changed to call property directly rather than function because this had gone from 50 calls to 7000+ calls per BOM generation

        Dim rule As New BOMRule
        rule.Window = oWindow
        rule.Wrapping = oWrapping
        rule.GrilleApp = oGrille

        Dim boolResult As Boolean

        ' Supplies iSeriesID and DV1_FrameWidthValue for the branch tests below and in the
        ' helpers.
        Dim winProps As New WindowInfo_WNPV296(oWindow)

        ' Built from SourceWindow and AssemblyID. The formula helpers read the "Frame Width"
        ' dimension through it.
        oLookupAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        'Script Begin -----------------------------------------------------------------------------------------------
        'Case 21: 10101 = 'PER 3/3 INSTALLED'
        'Case 22: 10102 = 'PER 2/2 INSTALLED'
        'Case 23: 10103 = 'PER 3/1 INSTALLED'
        'Case 24: 10104 = 'PER 1/3 INSTALLED'
        ''Constant PID     Table Name 20   Disp Name 20  Table Name 8   Disp Name 8       Table Name 206   Disp Name 206
        ''PartID:60678    WP43            Screen Pivot  WNPV8          DV1_CNONLITE         WNPV206          DV1_FrameWidthValue

        If Not winProps.iSeriesID = 21 AndAlso Not winProps.iSeriesID = 22 AndAlso Not winProps.iSeriesID = 23 AndAlso Not winProps.iSeriesID = 24 Then
            ' Series other than 21, 22, 23 and 24 use the 68.5 width threshold.
            GetWindowPartValue_Case296 = GetWindowPartValue_Case296_R89020(AssemblyID, PartID, GetWindowPartValue_Case296, rule, winProps, oLookupAttributes)
        End If

        ' This condition is the exact opposite of the previous one, so exactly one of the two
        ' helpers sets the result.
        If winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 Then
            GetWindowPartValue_Case296 = GetWindowPartValue_Case296_R89021(AssemblyID, PartID, GetWindowPartValue_Case296, rule, winProps, oLookupAttributes)
        End If

        Return (GetWindowPartValue_Case296)

    End Function
    Private Function GetWindowPartValue_Case296_R89020(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPV296, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' The branch is chosen from winProps.DV1_FrameWidthValue, while R88081 computes the
        ' quantity from the "Frame Width" dimension read through oAttributes. The thresholds
        ' only line up with the formula when both reads give the same width. A width of
        ' exactly 68.5 takes the fixed quantity of 1.
        If winProps.DV1_FrameWidthValue <= 68.5F Then
            rc = GetWindowPartValue_Case296_R88083(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        ' This test is the exact complement of the one above, so exactly one helper runs and
        ' rc is always replaced. Just above the threshold the formula gives about 1.06 rather
        ' than 1: (68.5 - 2.375) / 68.5 * 1.1 ≈ 1.062.
        If winProps.DV1_FrameWidthValue > 68.5F Then
            rc = GetWindowPartValue_Case296_R88081(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Fixed quantity of 1 for frames up to 68.5. The history entry is recorded under rule
    ''' 88082.
    ''' </summary>
    Private Function GetWindowPartValue_Case296_R88083(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPV296, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sVal1 As String = String.Empty

        'Command "Set Equal To Value"
        'Source Object PartID: 60678 Table Name Screen Pivot Display Name WP43
        'Dimension ConstantPartID: 60678, VP Table Name : WP43, VP Display Name : Screen Pivot, ConstantPartID : 60678
        If True Then
            ' The constant is logged as SetMultiples with the same text it returns.
            sVal1 = "1"
            rc = sVal1

            AddHistoryLogEntryStandardValueRule(88082, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetMultiples, BomHistoryTargets.Quantity, "1")
        End If

        Return rc
    End Function
    'Command "Set Equal To Dimension Value"
    Private Function GetWindowPartValue_Case296_R88081(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPV296, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sVal1 As String = String.Empty
        Dim sngValue1 As Single = 0
        Dim sngValue2 As Single = 0
        'Calculate command "Set Equal To Dimension Value"
        'Source Object PartID: 60678 Table Name Screen Pivot Display Name WP43
        'Dimension ConstantPartID: 60678, VP Table Name : WP43, VP Display Name : Screen Pivot, ConstantPartID : 60678
        If True Then
            'start subtract from "Subtract Value From Value"
            sVal1 = GetWindowDimensionValue(oAttributes, "Frame Width")
            ' Whatever the dimension lookup returns, including empty or non-numeric text,
            ' becomes the starting value and is logged before any arithmetic.
            rc = sVal1

            AddHistoryLogEntryVirtualFunctionRule(88072, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetMultiples, BomHistoryTargets.Quantity, "Get Dimension Value (Window)", "Frame Width")

            sVal1 = "2.375"
            ' Arithmetic runs only when rc parses as a Single. If rc is empty, it is replaced
            ' by the m_sError message naming rule 88074. Any other text that does not parse is
            ' left untouched and flows through every later step as the result.
            If FormatAsSingle(rc, sngValue1) Then
                If FormatAsSingle(sVal1, sngValue2) Then
                    sngValue1 = sngValue1 - sngValue2
                    rc = SingleToString(sngValue1)
                Else
                    rc = sVal1
                End If
            Else
                ' Only empty text is turned into an error message here.
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "88074", "subtract from")
                End If
            End If

            ' This history entry is written whether or not the subtraction happened, so the
            ' log shows rc as it now stands.
            AddHistoryLogEntryStandardValueRule(88074, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.DecreaseByValue, BomHistoryTargets.Quantity, "2.375")
            'end subtract from "Subtract Value From Value"
            'start divide by "Divide Value By Value"
            sVal1 = "68.5"
            ' If the subtraction left unparsable text in rc, this step passes it on unchanged.
            ' Empty text is the only case where the text is replaced.
            If FormatAsSingle(rc, sngValue1) Then
                If FormatAsSingle(sVal1, sngValue2) Then
                    ' The divisor is the constant 68.5 and is never zero, so there is no
                    ' zero-division case.
                    sngValue1 = sngValue1 / sngValue2
                    rc = SingleToString(sngValue1)
                Else
                    rc = sVal1
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "88075", "divide by")
                End If
            End If

            ' The log shows the divided value or the passed-through text, whichever rc now
            ' holds.
            AddHistoryLogEntryStandardValueRule(88075, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.DivideByValue, BomHistoryTargets.Quantity, "68.5")
            'end divide by "Divide Value By Value"
            'start multiply by "Multiply Value By Value"
            sVal1 = "1.1"
            If FormatAsSingle(rc, sngValue1) Then
                If FormatAsSingle(sVal1, sngValue2) Then
                    sngValue1 = sngValue1 * sngValue2
                    rc = SingleToString(sngValue1)
                Else
                    rc = sVal1
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "88076", "multiply by")
                End If
            End If

            ' The value returned after this entry is not rounded, so callers receive a
            ' fractional quantity.
            AddHistoryLogEntryStandardValueRule(88076, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.IncreaseByValue, BomHistoryTargets.Quantity, "1.1")
            'end multiply by "Multiply Value By Value"
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Series 21 to 24 use a wider threshold and slightly different constants than R89020.
    ''' </summary>
    Private Function GetWindowPartValue_Case296_R89021(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPV296, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' A width of exactly 70.25 takes the fixed quantity of 1. Just above it the formula
        ' applies: (70.25 - 2.5) / 68.75 * 1.1 ≈ 1.084.
        If winProps.DV1_FrameWidthValue <= 70.25F Then
            rc = GetWindowPartValue_Case296_R89022(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        ' Complement of the test above, so one helper always runs.
        If winProps.DV1_FrameWidthValue > 70.25F Then
            rc = GetWindowPartValue_Case296_R89023(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Fixed quantity of 1 for frames up to 70.25, logged under rule 89019.
    ''' </summary>
    Private Function GetWindowPartValue_Case296_R89022(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPV296, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sVal1 As String = String.Empty

        'Command "Set Equal To Value"
        'Source Object PartID: 60678 Table Name Screen Pivot Display Name WP43
        'Dimension ConstantPartID: 60678, VP Table Name : WP43, VP Display Name : Screen Pivot, ConstantPartID : 60678
        If True Then
            ' The constant is logged as SetMultiples with the same text it returns.
            sVal1 = "1"
            rc = sVal1

            AddHistoryLogEntryStandardValueRule(89019, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetMultiples, BomHistoryTargets.Quantity, "1")
        End If

        Return rc
    End Function
    'Command "Set Equal To Dimension Value"
    Private Function GetWindowPartValue_Case296_R89023(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPV296, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sVal1 As String = String.Empty
        Dim sngValue1 As Single = 0
        Dim sngValue2 As Single = 0
        'Calculate command "Set Equal To Dimension Value"
        'Source Object PartID: 60678 Table Name Screen Pivot Display Name WP43
        'Dimension ConstantPartID: 60678, VP Table Name : WP43, VP Display Name : Screen Pivot, ConstantPartID : 60678
        If True Then
            'start subtract from "Subtract Value From Value"
            sVal1 = GetWindowDimensionValue(oAttributes, "Frame Width")
            ' As in R88081, the width here comes from oAttributes, not from the winProps value
            ' that chose this branch.
            rc = sVal1

            AddHistoryLogEntryVirtualFunctionRule(89024, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.SetMultiples, BomHistoryTargets.Quantity, "Get Dimension Value (Window)", "Frame Width")

            sVal1 = "2.5"
            ' Same parse rules as R88081. Only a parsable rc is changed, and an empty rc
            ' becomes the m_sError message for rule 89025. Any other text passes through all
            ' three steps.
            If FormatAsSingle(rc, sngValue1) Then
                If FormatAsSingle(sVal1, sngValue2) Then
                    sngValue1 = sngValue1 - sngValue2
                    rc = SingleToString(sngValue1)
                Else
                    rc = sVal1
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "89025", "subtract from")
                End If
            End If

            AddHistoryLogEntryStandardValueRule(89025, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.DecreaseByValue, BomHistoryTargets.Quantity, "2.5")
            'end subtract from "Subtract Value From Value"
            'start divide by "Divide Value By Value"
            sVal1 = "68.75"
            If FormatAsSingle(rc, sngValue1) Then
                If FormatAsSingle(sVal1, sngValue2) Then
                    ' The divisor 68.75 is a constant, so this cannot divide by zero.
                    sngValue1 = sngValue1 / sngValue2
                    rc = SingleToString(sngValue1)
                Else
                    rc = sVal1
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "89026", "divide by")
                End If
            End If

            ' The log shows the divided value or the passed-through text, whichever rc now
            ' holds.
            AddHistoryLogEntryStandardValueRule(89026, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.DivideByValue, BomHistoryTargets.Quantity, "68.75")
            'end divide by "Divide Value By Value"
            'start multiply by "Multiply Value By Value"
            sVal1 = "1.1"
            If FormatAsSingle(rc, sngValue1) Then
                If FormatAsSingle(sVal1, sngValue2) Then
                    sngValue1 = sngValue1 * sngValue2
                    rc = SingleToString(sngValue1)
                Else
                    rc = sVal1
                End If
            Else
                If rc.Length = 0 Then
                    rc = String.Format(m_sError, "89027", "multiply by")
                End If
            End If

            ' The final logged rc is also what the function returns.
            AddHistoryLogEntryStandardValueRule(89027, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.IncreaseByValue, BomHistoryTargets.Quantity, "1.1")
            'end multiply by "Multiply Value By Value"
        End If

        Return rc
    End Function

#End Region

#End Region

End Class
