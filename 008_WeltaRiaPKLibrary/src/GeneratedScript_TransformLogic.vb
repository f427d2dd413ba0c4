Imports WeltaRia

''' <summary>
''' Switches a window's product type to the sidelite type 39 when its operation/venting answer names
''' a sidelite style.
''' </summary>
Public Class GeneratedScript_TransformLogic
    Inherits GeneratedScript_WrappingQuestionFiltering
#Region "Class WindowInfo-WNT"
    'This class is a 'cache'/store of initialized objects for a given window.

    Private Class WindowInfo_WNT
        Public oWindow As AWindow
        Public iBasePType As ProductTypes = Nothing
        Public Group1_UnitType As QuestionGroup
        Public Q2_UnitType_OperationVenting As Question
        Public QV2_UnitType_OperationVentingAnswer As String
#Region "JIT-INIT for WindowInfo-WNT"

        <JitInPKCaching()> _
        Private Sub InitOtherFields()
            If Me.oWindow Is Nothing Then Return
            ' Rules are keyed on the base product type rather than the current one, so a window
            ' that has already been switched to 39 is still matched on its base type when the
            ' rules run again.
            iBasePType = oWindow.BaseProductType
        End Sub
        <JitInPKCaching()> _
        Private Sub InitQuestions1()
            If Me.oWindow Is Nothing Then Return
            Group1_UnitType = Me.oWindow.QuestionGroups("Unit Type")
            If Not Group1_UnitType Is Nothing Then
                Q2_UnitType_OperationVenting = Group1_UnitType.Questions("Operation / Venting")
            End If
            If Not Me.oWindow.ParentWindow Is Nothing Then
                Dim oTempGroup As QuestionGroup = Nothing
                ' The question is looked up in the parent window only when the window's own "Unit
                ' Type" group did not supply it.
                If Q2_UnitType_OperationVenting Is Nothing Then Me.oWindow.ParentWindow.FindQuestion("Unit Type", "Operation / Venting", oTempGroup, Q2_UnitType_OperationVenting)
            End If

            If Not Q2_UnitType_OperationVenting Is Nothing Then
                ' The answer is read once, when this object is built. If the question is not
                ' found, the answer stays Nothing, no comparison below matches, and the product
                ' type is left unchanged.
                QV2_UnitType_OperationVentingAnswer = Q2_UnitType_OperationVenting.CurrentAnswerBackendName
            End If
        End Sub
#End Region
#Region "CTOR for WindowInfo-WNT"
        <JitInPKCaching()> _
        Public Sub New(ByVal oWindow As AWindow)
            Me.oWindow = oWindow
            InitOtherFields()
            InitQuestions1()
        End Sub
#End Region
    End Class
#End Region

    <JitInPKCaching()> _
    Overrides Sub WindowTransformRules(ByVal SourceWindow As AWindow)
        ' Base-class rules run first, even when SourceWindow is Nothing, so any product type set
        ' below overrides theirs.
        MyBase.WindowTransformRules(SourceWindow)
        'No changes are allowed if SourceWindow is Nothing.
        If SourceWindow Is Nothing Then Exit Sub
        Dim oSourceWindow As AWindow = SourceWindow
        Dim oWinLoc As New WindowInfo_WNT(oSourceWindow)
        '********************************************************************************
        'Sidelite
        '********************************************************************************
        'If Script to transform product types is modified then Notation Script is to be synchronized.
        'If Script to transform product is modified  then Work Item should be created to modify Notation Script.
        'In the unit type window if operations/venting answer is selected as "Fixed Sidelite" then transform product into "Sidelite".
        If (oWinLoc.iBasePType = 30) AndAlso oWinLoc.QV2_UnitType_OperationVentingAnswer = "Fixed Sidelite" Then
            oWinLoc.oWindow.ProductType = 39
        End If
        'In the unit type window if operations/venting answer is selected as "Left Venting Sidelite" then transform product into "Sidelite".
        If (oWinLoc.iBasePType = 30) AndAlso oWinLoc.QV2_UnitType_OperationVentingAnswer = "Left Venting Sidelite" Then
            oWinLoc.oWindow.ProductType = 39
        End If
        'In the unit type window if operations/venting answer is selected as "Right Venting Sidelite" then transform product into "Sidelite".
        If (oWinLoc.iBasePType = 30) AndAlso oWinLoc.QV2_UnitType_OperationVentingAnswer = "Right Venting Sidelite" Then
            oWinLoc.oWindow.ProductType = 39
        End If
        'In the unit type window if operations/venting answer is selected as "Semi Operational Sidelite" then transform product into "Sidelite".
        If (oWinLoc.iBasePType = 30) AndAlso oWinLoc.QV2_UnitType_OperationVentingAnswer = "Semi Operational Sidelite" Then
            oWinLoc.oWindow.ProductType = 39
        End If
        'In the unit type window if operations/venting answer is selected as "Fixed Sidelite" then transform product into "Sidelite".
        If (oWinLoc.iBasePType = 28) AndAlso oWinLoc.QV2_UnitType_OperationVentingAnswer = "Fixed Sidelite" Then
            oWinLoc.oWindow.ProductType = 39
        End If
        'In the unit type window if operations/venting answer is selected as "Left Venting Sidelite" then transform product into "Sidelite".
        If (oWinLoc.iBasePType = 28) AndAlso oWinLoc.QV2_UnitType_OperationVentingAnswer = "Left Venting Sidelite" Then
            oWinLoc.oWindow.ProductType = 39
        End If
        'In the unit type window if operations/venting answer is selected as "Right Venting Sidelite" then transform product into "Sidelite".
        If (oWinLoc.iBasePType = 28) AndAlso oWinLoc.QV2_UnitType_OperationVentingAnswer = "Right Venting Sidelite" Then
            oWinLoc.oWindow.ProductType = 39
        End If
        'In the unit type window if operations/venting answer is selected as "Semi Operational Sidelite" then transform product into "Sidelite".
        If (oWinLoc.iBasePType = 28) AndAlso oWinLoc.QV2_UnitType_OperationVentingAnswer = "Semi Operational Sidelite" Then
            oWinLoc.oWindow.ProductType = 39
        End If
        'In the unit type window if operations/venting answer is selected as "Fixed Sidelite" or "Direct Set Sidelite" or "Semi Operational Sidelite" then transform product into "Sidelite"
        If oWinLoc.QV2_UnitType_OperationVentingAnswer = "Fixed Sidelite" OrElse oWinLoc.QV2_UnitType_OperationVentingAnswer = "Direct Set Sidelite" OrElse oWinLoc.QV2_UnitType_OperationVentingAnswer = "Semi Operational Sidelite" Then
            ' This branch ignores the base product type, so "Fixed Sidelite", "Semi Operational
            ' Sidelite" and "Direct Set Sidelite" always switch to product type 39, while the left
            ' and right venting answers switch only when the base type is 28 or 30.
            oWinLoc.oWindow.ProductType = 39
        End If
    End Sub
End Class 'Class GeneratedScript_TransformLogic
